using System;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Specifies grade of a tea. Grades are combined into bitmask.</summary>
    /// <remarks>Type of tea definitions.<br />
    /// Chiná (C) indicates area of origin (denominations C = China, I = India, S = Sri Lanka).<br />
    /// (fB) indicates that only first two types of grading style are valid.<br />
    /// B=Broken-Leaf Tea, F= Fanning's, D= Dust.<br />
    /// (fl) indicates that first three letters of this and all of the following types have to be present.<br />
    /// F = Fine, G = Good, G = Good, L = Liquoring, C = Choice, C = Choice, C = Choice, S = Superior or Special
    /// E = Extra, E = Extra, E = Extra<br />
    /// O = Orange, O = Orange, O = Orange, O = Orange, O = Orange, O = Orange, O = Orange, O = Orange, O = Orange,
    /// O = Orange, O = Orange, O = Orange, O = Orange<br />
    /// P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe, P = Pekoe,
    /// P = Pekoe<br />
    /// S = Souchong, S = Souchong, S = Souchong, S = Souchong, S = Souchong, S = Souchong, S = Souchong, S = Souchong, S =
    /// Souchong<br />
    /// B = Broken, B = Broken, B = Broken</remarks>
    [Flags] internal enum TeaGrade {
        /// <summary>China (C).Tea grade not known.</summary>
        Unknown = 0,
        /// <summary>India (I), Ceylon (S, fB), Broken-Leaf Tea (B, fl), Souchong (S), Orange (O, fl), Pekoe (P), Fanning's (F, fB, fl), Dust (D, fB), Broken (B)</summary>
        Finest =   1 << 0,
        /// <summary>China (C).</summary>
        Tippy =   1 << 1,
        /// <summary>China (C, fl).</summary>
        Golden =   1 << 2,
        /// <summary>China (C, fl), India (I, fl), Ceylon (S, fl), Fanning's (F, fl).</summary>
        Flowery =  1 << 3,
        /// <summary>China (C, fl), India (I, fl), Ceylon (S, fl), Fanning's (F, fl).</summary>
        Orange =  1 << 4,
        /// <summary>China (C, fl), India (I, fl), Ceylon (S, fl), Broken-Leaf Tea (B, fl), Orange (O, fl), Pekoe (P), Fanning's (F, fl).</summary>
        Pekoe =  1 << 5 }
}
