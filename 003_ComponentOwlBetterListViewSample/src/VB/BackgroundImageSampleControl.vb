' Builds a list view of recipe ingredients with an embedded PNG as its background. It hands that
' list view to the SampleControl base, together with a BackgroundImageOptionsControl bound to the
' same list view.
Imports System.Reflection
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB
<SampleControlAttribute("Background Image", "Other features", "How to display semi-transparent image on background.", SampleOptions.None)> _
<System.ComponentModel.ToolboxItem(False)> _
Friend NotInheritable Class BackgroundImageSampleControl
    Inherits SampleControl

    ''' <summary>
    ''' Manifest resource name, qualified by the root namespace. If it matches no embedded resource,
    ''' GetManifestResourceStream returns Nothing and the background image cannot be loaded.
    ''' </summary>
    Private Const PathImage As String = "ComponentOwl.BetterListView.Samples.VB.background.png"

    Public Sub New()
        Dim listView = New BetterListView()
        listView.BeginUpdate()

        ' Load and set background image from embedded resources.
        listView.BackgroundImage = Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream(PathImage), False, True)

        listView.View = BetterListViewView.Tiles
        listView.Items.Add("groundnut oil")
        listView.Items.Add("1 tsp mustard seeds")
        listView.Items.Add("20 curry leaves ")
        listView.Items.Add("6 shallots, finely sliced")
        listView.Items.Add("4 garlic cloves, finely sliced")
        listView.Items.Add("1 x 2.5cm piece of ginger, finely sliced")
        listView.Items.Add("1 green chilli, finely sliced")
        listView.Items.Add("1 tbsp chilli powder")
        listView.Items.Add("1 tsp turmeric")
        listView.Items.Add("750g firm white fish cut into chunks")
        listView.Items.Add("1 x 400ml tin coconut milk")
        listView.Items.Add("1 x 400g tin of chopped tomatoes")
        listView.Items.Add("chopped coriander, basmati rice and naan bread")
        listView.AutoSizeItemsInDetailsView = True
        listView.Font = WinFormsUtils.CreateFont(12)
        listView.View = BetterListViewView.Details

        listView.EndUpdate()

        ' The options control's constructor immediately applies its default alignment, layout and
        ' opacity to this list view, replacing whatever values the list view had.
        MyBase.SetControls(listView, Nothing, New BackgroundImageOptionsControl(listView))
    End Sub

End Class
End Namespace
