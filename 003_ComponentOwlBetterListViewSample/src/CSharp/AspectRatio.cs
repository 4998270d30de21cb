/*
 * Enumerates five screen aspect ratios, such as 4:3 and 16:9.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    internal enum AspectRatio { Ratio5_4, Ratio4_3, Ratio5_3, Ratio8_5, Ratio16_9}
}
