Namespace ComponentOwl.BetterListView.Samples.VB

  ''' <summary>
  '''  Shell32 folder icons, in the order of the frames in Strip/FolderView.png.
  ''' </summary>
  Friend Enum FolderIcon
    DirectoryClosed
    DirectoryOpened
    RemovableDisk1
    RemovableDisk2
    LocalDisk
    NetworkDrive
    CompactDisk
    RamDisk
    Desktop
    Favorites
    MyMusic
    MyPictures
    Personal
    Undefined
  End Enum

End Namespace
