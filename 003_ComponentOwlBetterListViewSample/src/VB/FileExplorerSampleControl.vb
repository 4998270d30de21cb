' Registers the file explorer as a sample under "Use cases" and hosts
' FileExplorerSampleContentControl, handing the base class its file list and the content control
' itself.
#Region "Using directives"
Imports System.ComponentModel
Imports ComponentOwl.Samples
#End Region

Namespace ComponentOwl.BetterListView.Samples.VB
	<SampleControlAttribute("File Explorer", "Use cases", "Using Better ListView to create navigator pane and an explorer pane to create a Windows Explorer-like application.", SampleOptions.UseVerticalPadding)>
	<ToolboxItem(False)>
	Friend NotInheritable Class FileExplorerSampleControl
		Inherits SampleControl

#Region "Constructors"

		Public Sub New()
            MyBase.New(720, 512, False)
            Dim content As New FileExplorerSampleContentControl()
            Me.SetControls(content.ListView, content, Nothing)
		End Sub

#End Region

	End Class
End Namespace
