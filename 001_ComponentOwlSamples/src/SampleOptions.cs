/*
 * Bit flags describing a sample, where each of the 26 non-zero members is a distinct bit from 0x1
 * to 0x2000000, so members combine with bitwise OR within an int.
 */
using System;

namespace ComponentOwl.Samples {
    [Flags]
    public enum SampleOptions {
        /// <summary>
        /// Zero means no flag is set, and HasFlag(None) is always true.
        /// </summary>
        None = 0x0,
        FullVersionOnly = 0x1,
        Featured = 0x2,
        DefaultSample = 0x4,
        CheckBoxesContextMenu = 0x8,
        /// <summary>
        /// Default is its own bit, separate from DefaultSample at 0x4.
        /// </summary>
        Default = 0x10,
        HasLargeList = 0x20,
        HasOptions = 0x40,
        HideCode = 0x80,
        Highlighted = 0x100,
        Horizontal = 0x200,
        Mainstream = 0x400,
        Newest = 0x800,
        NoHorizontalScrollBars = 0x1000,
        NoScroll = 0x2000,
        Recommended = 0x4000,
        RecommendedOnly = 0x8000,
        RequiresListViewNotVirtual = 0x10000,
        Resizable = 0x20000,
        ShowDotNetImages = 0x40000,
        ShowIcons = 0x80000,
        SkinRelatedPart = 0x100000,
        SkipControlsTree = 0x200000,
        Text = 0x400000,
        UseLargeSize = 0x800000,
        UseVerticalPadding = 0x1000000,
        ViewSwitch = 0x2000000,
    }
}
