using System;

namespace ComponentOwl.Samples {
    /// <summary>
    /// Values are distinct bits, so options combine with bitwise OR, and None means no flag set.
    /// </summary>
    [Flags]
    public enum SampleOptions {
        None = 0x0,
        FullVersionOnly = 0x1,
        Featured = 0x2,
        DefaultSample = 0x4,
    }
}
