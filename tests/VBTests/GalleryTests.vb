Imports ComponentOwl.Samples
Imports Xunit

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  Public Class GalleryTests

    ''' <summary>
    '''  The gallery lists each of the 21 samples once, under its group, and opening one shows its
    '''  list view with the items the sample builds.
    ''' </summary>
    <Fact()> _
    Public Sub MainFormListsAndOpensEverySample()
      RunOnStaThread(AddressOf ListAndOpenEverySample)
    End Sub

    Private Shared Sub ListAndOpenEverySample()
      Using form As New MainForm()
        form.Show()
        Application.DoEvents()
        ' Takes the first TreeView in the depth-first order of FindControls; a form without one
        ' makes the index throw.
        Dim tree As TreeView = FindControls(Of TreeView)(form)(0)
        Dim sampleNodes As New List(Of TreeNode)
        CollectSampleNodes(tree.Nodes, sampleNodes)
        ' Only nodes whose Tag holds a Type are counted, at any depth, so group nodes without such
        ' a tag never add to the 21.
        Assert.Equal(21, sampleNodes.Count)

        Dim shownTypes As New HashSet(Of Type)
        For Each node As TreeNode In sampleNodes
          Dim type As Type = CType(node.Tag, Type)
          Dim attribute = CType(System.Attribute.GetCustomAttribute(type, GetType(SampleControlAttribute)), SampleControlAttribute)
          ' HashSet.Add returns False for a type already seen, so two nodes for one sample fail
          ' here.
          Assert.True(shownTypes.Add(type))
          Assert.Equal(attribute.Name, node.Text)
          ' A sample node at the tree's top level must carry an empty group name.
          Assert.Equal(attribute.Group, If(node.Parent Is Nothing, String.Empty, node.Parent.Text))

          tree.SelectedNode = node
          Application.DoEvents()
          ' A fresh instance tells what the sample builds; the form must show a list view just like it.
          Dim built = CType(CType(Activator.CreateInstance(type), SampleControl).Component, BetterListView)
          ' Matching is by exact runtime type, so a subclass does not match; Find yields Nothing
          ' when none matches, which NotNull then reports.
          Dim shown As BetterListView = FindControls(Of BetterListView)(form).Find(Function(c) c.GetType() Is built.GetType())
          Assert.NotNull(shown)
          Assert.True(shown.Visible, attribute.Name)
          ' Lists compare element by element in order, so the shown list needs the same texts in
          ' the same order as the fresh build.
          Assert.Equal(ItemTexts(built), ItemTexts(shown))
          ' Only the sample named "Empty Text" may show no items.
          Assert.True(shown.Items.Count > 0 OrElse attribute.Name = "Empty Text", attribute.Name)
        Next
      End Using
    End Sub

    ''' <summary>
    ''' Depth-first and parent first; a tagged node is added and its children are still searched.
    ''' </summary>
    Private Shared Sub CollectSampleNodes(ByVal nodes As TreeNodeCollection, ByVal result As List(Of TreeNode))
      For Each node As TreeNode In nodes
        If TypeOf node.Tag Is Type Then
          result.Add(node)
        End If
        CollectSampleNodes(node.Nodes, result)
      Next
    End Sub

    ''' <summary>
    ''' Pre-order search that returns matches at any depth below the parent, each before its own
    ''' descendants, but never the parent itself.
    ''' </summary>
    Private Shared Function FindControls(Of T As Control)(ByVal parent As Control) As List(Of T)
      Dim result As New List(Of T)
      For Each child As Control In parent.Controls
        If TypeOf child Is T Then
          result.Add(CType(child, T))
        End If
        result.AddRange(FindControls(Of T)(child))
      Next
      Return result
    End Function

    Private Shared Function ItemTexts(ByVal listView As BetterListView) As List(Of String)
      Dim result As New List(Of String)
      For Each item As BetterListViewItem In listView.Items
        result.Add(item.Text)
      Next
      Return result
    End Function

  End Class

End Namespace
