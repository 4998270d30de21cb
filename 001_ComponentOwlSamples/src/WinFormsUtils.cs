using System.Drawing;

namespace ComponentOwl.Samples {
    /// <summary>
    /// Creates the samples' fonts: the system's message font at the default sample size unless given.
    /// </summary>
    public static class WinFormsUtils {
        private const float DefaultFontSize = 9f;

        public static Font CreateFont() {
            return CreateFont(DefaultFontSize, FontStyle.Regular);
        }

        public static Font CreateFont(float size) {
            return CreateFont(size, FontStyle.Regular);
        }

        public static Font CreateFont(FontStyle style) {
            return CreateFont(DefaultFontSize, style);
        }

        public static Font CreateFont(float size, FontStyle style) {
            return new Font(SystemFonts.MessageBoxFont.FontFamily, size, style);
        }
    }
}
