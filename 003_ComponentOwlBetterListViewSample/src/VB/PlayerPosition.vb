Namespace ComponentOwl.BetterListView.Samples.VB

  ''' <summary>
  '''  Position of a player.
  ''' </summary>
  Friend Enum PlayerPosition
    Centre
    Defenceman
    Forward
    Goaltender
    LeftWing
    RightWing
  End Enum

End Namespace
