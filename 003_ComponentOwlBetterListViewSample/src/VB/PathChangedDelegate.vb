' Declares a callback type that takes a changed path as a string.
Namespace ComponentOwl.BetterListView.Samples.VB

  Friend Delegate Sub PathChangedDelegate(ByVal path As String)

End Namespace
