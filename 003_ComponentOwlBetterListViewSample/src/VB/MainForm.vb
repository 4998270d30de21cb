Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

  ''' <summary>
  '''  The Visual Basic samples gallery: the same form as the C# one, with the language "VB".
  ''' </summary>
  <SamplesForm("Better ListView", False, "VB", _
    "http://www.productvendor.example/better-listview", _
    "Learn more about Better ListView on productvendor.example and our blog.")> _
  Public NotInheritable Class MainForm
    Inherits SamplesForm

    <STAThread()> _
    Public Shared Sub Main()
      Application.EnableVisualStyles()
      Application.SetCompatibleTextRenderingDefault(False)
      Application.Run(New MainForm())
    End Sub

  End Class

End Namespace
