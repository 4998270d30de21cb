' Fills a BetterListView in Details view with a small folder tree loaded with icons from embedded
' resources: two top-level folders, two subfolders under the first, and documents at the lowest
' level. It then hands the list to an ItemHierarchyOptionsControl, which edits the expand buttons
' and indent of that same instance directly.
Imports System.Reflection
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

<System.ComponentModel.ToolboxItem(False)> _
<SampleControl("Item Hierarchy", "Main features", _
    "Working with items in a tree structure.", SampleOptions.Default Or SampleOptions.Highlighted)> _
Friend NotInheritable Class ItemHierarchySampleControl
    Inherits SampleControl

    '
    ' Constants
    '

    Private Const PathImageDocument1 As String = "ComponentOwl.BetterListView.Samples.VB.itemhierarchy-icon-document1.png"
    ''' <summary>
    ''' Manifest resource names are the namespace followed by the file name. If a name does not
    ''' match, GetManifestResourceStream returns Nothing and Image.FromStream below throws.
    ''' </summary>
    Private Const PathImageDocument2 As String = "ComponentOwl.BetterListView.Samples.VB.itemhierarchy-icon-document2.png"
    Private Const PathImageFolder As String = "ComponentOwl.BetterListView.Samples.VB.itemhierarchy-icon-folder.png"
    Private Const PathImageFolderDocument As String = "ComponentOwl.BetterListView.Samples.VB.itemhierarchy-icon-folder-document.png"

    '
    ' Constructors
    '

    Public Sub New()
        Dim listView As New BetterListView()
        listView.BeginUpdate()

        ' Load images from embedded resources
        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' Each image is loaded once and the same Image object is shared by every item that shows
        ' it.
        Dim imageDocument1 As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageDocument1))
        Dim imageDocument2 As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageDocument2))
        Dim imageFolder As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageFolder))
        Dim imageFolderDocument As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageFolderDocument))

        ' Setup items
        listView.Items.AddRange(New BetterListViewItem() { _
                New BetterListViewItem(imageFolder, "Documents"), _
                New BetterListViewItem(imageFolder, "Notes") _
            })
        ' The first top-level folder gets two subfolders with folder-document icons. The second
        ' top-level folder holds documents directly.
        listView.Items(0).ChildItems.AddRange(New BetterListViewItem() { _
                New BetterListViewItem(imageFolderDocument, "Alice's Documents"), _
                New BetterListViewItem(imageFolderDocument, "Bob's Documents") _
            })
        ' Documents three levels deep: top-level folder, then subfolder, then file.
        listView.Items(0).ChildItems(0).ChildItems.AddRange(New BetterListViewItem() { _
                New BetterListViewItem(imageDocument1, "How to deal with Bob in 13 easy steps.pdf"), _
                New BetterListViewItem(imageDocument1, "Driving an electric SUV.pdf"), _
                New BetterListViewItem(imageDocument1, "Guidelines for space hotel visitors.pdf") _
            })
        listView.Items(0).ChildItems(1).ChildItems.AddRange(New BetterListViewItem() { _
                New BetterListViewItem(imageDocument1, "How to deal with Alice in 10 super-easy steps.pdf"), _
                New BetterListViewItem(imageDocument1, "Cooking for fools.pdf"), _
                New BetterListViewItem(imageDocument2, "Mastering the drunken boxing.pdf") _
            })
        listView.Items(1).ChildItems.AddRange(New BetterListViewItem() { _
                New BetterListViewItem(imageDocument2, "Riemann conjecture proof.txt"), _
                New BetterListViewItem(imageDocument2, "Component IQ test.txt"), _
                New BetterListViewItem(imageDocument1, "Top websites of 2012.txt") _
            })
        ' Only the second subfolder starts collapsed, so its three documents stay hidden until it
        ' is expanded.
        listView.Items(0).ChildItems(1).IsExpanded = False

        listView.AutoSizeItemsInDetailsView = True
        listView.Font = WinFormsUtils.CreateFont()
        listView.View = BetterListViewView.Details
        listView.EndUpdate()

        ' The options control's constructor applies its defaults to this list right away.
        SetControls(listView, Nothing, New ItemHierarchyOptionsControl(listView))
    End Sub

End Class

End Namespace
