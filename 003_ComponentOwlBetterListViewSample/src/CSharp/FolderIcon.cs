namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represents Shell32 folder icons.</summary>
    /// <remarks>Value order imitates order of icons in Shell32.dll.</remarks>
    internal enum FolderIcon {
        /// <summary>Closed directory icon.</summary>
        DirectoryClosed,
        /// <summary>Opened directory icon.</summary>
        DirectoryOpened,
        /// <summary>Removable disk icon (unused).</summary>
        RemovableDisk1,
        /// <summary>Compact flash removable disk icon.</summary>
        RemovableDisk2,
        /// <summary>Local disk icon.</summary>
        LocalDisk,
        /// <summary>Network drive icon.</summary>
        NetworkDrive,
        /// <summary>Compact disk icon.</summary>
        CompactDisk,
        /// <summary>RAM disk icon.</summary>
        RamDisk,
        /// <summary>Desktop icon.</summary>
        Desktop,
        /// <summary>My favorites icon.</summary>
        Favorites,
        /// <summary>My music icon.</summary>
        MyMusic,
        /// <summary>My pictures icon.</summary>
        MyPictures,
        /// <summary>My documents icon.</summary>
        Personal,
        /// <summary>Undefined icon.</summary>
        Undefined }
}
