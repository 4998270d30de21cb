' Builds a small to-do list in a BetterListView whose items start in different check states, one
' of them with radio-button appearance, and hands it to the sample host with a
' CheckBoxesOptionsControl bound to the same list view.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB
   ''' <summary>
   ''' Demonstrates three-state check boxes.
   ''' </summary>
   <SampleControl("Three-state Check Boxes", "Main features", _
      "Working with three-state check boxes. Check boxes can have a custom appearance.", SampleOptions.None)> _
   <System.ComponentModel.ToolboxItem(False)> _
   Friend NotInheritable Class CheckBoxesSampleControl
      Inherits SampleControl

      ''' <summary>
      ''' Initializes a new instance of the <see cref="CheckBoxesSampleControl"/> class.
      ''' </summary>
      Public Sub New()
         MyBase.New(256, 256, False)

         Dim listView As New BetterListView()

         ' Changes between BeginUpdate and EndUpdate are batched, so the list lays itself out once
         ' at the end.
         listView.BeginUpdate()

         With listView.Items
            ' Items stay unchecked unless CheckState is set; one starts Indeterminate to show the
            ' third state.
            .AddRange(New BetterListViewItem() _
              {New BetterListViewItem("fix Fred's tablet PC"), New BetterListViewItem("buy seven watermelons") With {.CheckState = CheckState.Checked}, _
               New BetterListViewItem("watch the Watchmen") With {.CheckState = CheckState.Indeterminate}, _
               New BetterListViewItem("set up RSS feed to get news"), New BetterListViewItem("call Mary"), _
               New BetterListViewItem("radio button appearance") With {.CheckBoxAppearance = BetterListViewCheckBoxAppearance.RadioButton}})
         End With

         listView.AutoSizeItemsInDetailsView = True
         listView.Font = WinFormsUtils.CreateFont()

         listView.EndUpdate()

         ' The options control gets this same list view instance, so its settings act on this list
         ' directly.
         Me.SetControls(listView, Nothing, New CheckBoxesOptionsControl(listView))
      End Sub

   End Class
End Namespace
