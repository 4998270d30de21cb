' Shows one column, one group and one item in a details view and attaches four separate context
' menus: a shared one, and one each for column headers, items and groups. The constructor loads
' one embedded icon per menu and builds the list inside BeginUpdate and EndUpdate. It passes only
' the list to SetControls. Each menu holds two entries that carry its icon and have no click
' handlers attached.
Imports System.Drawing
Imports System.Windows.Forms
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples


Namespace ComponentOwl.BetterListView.Samples.VB

    <System.ComponentModel.ToolboxItem(False)> _
    <SampleControl("Context Menus", "Main features", "How to display context menus on every part of the control.")> _
    Friend NotInheritable Class ContextMenuSampleControl
        Inherits SampleControl

        Private Const PathIconCommon As String = "ComponentOwl.BetterListView.Samples.VB.contextmenusample-icon-common.png"

        Private Const PathIconItem As String = "ComponentOwl.BetterListView.Samples.VB.contextmenusample-icon-item.png"

        Private Const PathIconColumnHeader As String = "ComponentOwl.BetterListView.Samples.VB.contextmenusample-icon-column-header.png"

        Private Const PathIconGroup As String = "ComponentOwl.BetterListView.Samples.VB.contextmenusample-icon-group.png"


        Public Sub New()
            MyBase.New(512, 256, False)

            Dim assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim imageMenuCommon = Image.FromStream(assembly.GetManifestResourceStream(PathIconCommon))
            Dim imageMenuItem = Image.FromStream(assembly.GetManifestResourceStream(PathIconItem))
            Dim imageMenuColumn = Image.FromStream(assembly.GetManifestResourceStream(PathIconColumnHeader))
            Dim imageMenuGroup = Image.FromStream(assembly.GetManifestResourceStream(PathIconGroup))

            Dim listView = New BetterListView()
            listView.BeginUpdate()

            listView.Font = WinFormsUtils.CreateFont()

            listView.View = BetterListViewView.Details
            ' A width of 64 * 4 gives 256 pixels.
            listView.Columns.Add("Column Header with Context Menu", 64 * 4)
            listView.Groups.Add("Group with Context Menu")
            listView.Items.Add("Item with Context Menu")
            ' Placing the item in the group and turning on ShowGroups gives the group a visible
            ' header that the group menu can target.
            listView.Items(0).Group = listView.Groups(0)
            listView.ShowGroups = True

            Dim menuCommon = New ContextMenuStrip()
            menuCommon.Items.Add("Common Menu 1", imageMenuCommon)
            menuCommon.Items.Add("Common Menu 2", imageMenuCommon)
            ' The general ContextMenuStrip serves the areas that the three part-specific menus
            ' assigned below do not cover.
            listView.ContextMenuStrip = menuCommon

            Dim menuColumn = New ContextMenuStrip()
            menuColumn.Items.Add("Column Menu 1", imageMenuColumn)
            menuColumn.Items.Add("Column Menu 2", imageMenuColumn)
            listView.ContextMenuStripColumns = menuColumn

            Dim menuItem = New ContextMenuStrip()
            menuItem.Items.Add("Item Menu 1", imageMenuItem)
            menuItem.Items.Add("Item Menu 2", imageMenuItem)
            listView.ContextMenuStripItems = menuItem

            Dim menuGroup = New ContextMenuStrip()
            menuGroup.Items.Add("Group Menu 1", imageMenuGroup)
            menuGroup.Items.Add("Group Menu 2", imageMenuGroup)
            listView.ContextMenuStripGroups = menuGroup

            listView.EndUpdate()

            MyBase.SetControls(listView, Nothing, Nothing)
        End Sub

    End Class

End Namespace
