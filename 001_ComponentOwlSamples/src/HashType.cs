/*
 * Names two hash algorithms with fixed integer values 0 and 1.
 */
namespace ComponentOwl.Samples {
    public enum HashType {
        Md5 = 0,
        Sha1 = 1,
    }
}
