Namespace ComponentOwl.BetterListView.Samples.VB

  ''' <summary>
  '''  Grade of a tea. Grades are combined into a bit mask.
  ''' </summary>
  <System.Flags()> _
  Friend Enum TeaGrade
    Unknown = 0
    Finest = 1 << 0
    Tippy = 1 << 1
    Golden = 1 << 2
    Flowery = 1 << 3
    Orange = 1 << 4
    Pekoe = 1 << 5
  End Enum

End Namespace
