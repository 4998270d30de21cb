// Stand-in for the BetterListView library: layout settings of items, groups and columns (plain
// data; the layout code reads them) and image slot sizes.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    // Size of an image slot; the layout reads only the maximum (a single size gives it).
    public class BetterListViewImageSize {
        public BetterListViewImageSize(int size)
            : this(new Size(size, size)) {
        }

        public BetterListViewImageSize(int minimumSize, int maximumSize) {
            MaximumSize = new Size(maximumSize, maximumSize);
        }

        public BetterListViewImageSize(Size size) {
            MaximumSize = size;
        }

        internal Size MaximumSize { get; private set; }
    }

    // Item layout of one view (LayoutItemsDetails, LayoutItemsThumbnails, ...).
    public class BetterListViewLayoutItems {
        private readonly BetterListView owner;
        private bool autoSizeImages = true;
        private TextTrimming defaultTextTrimming = TextTrimming.EllipsisCharacter;
        private Padding elementInnerPadding = new Padding(2);
        private Size elementOuterPadding = new Size(2, 2);
        private int imageBorderThickness;
        private ImageBorderType imageBorderType = ImageBorderType.None;
        private Padding imagePadding = new Padding(2);
        private BetterListViewImageSize imageSize;
        private int itemHeight;
        private int itemWidth;
        private int maximumTextLines = 1;
        private BetterListViewImageSize[] subItemImageSizes = new BetterListViewImageSize[0];
        private Padding textPadding = new Padding(2);

        internal BetterListViewLayoutItems(BetterListView owner, BetterListViewView view) {
            this.owner = owner;
            switch (view) {
                case BetterListViewView.LargeIcon:
                    imageSize = new BetterListViewImageSize(32);
                    itemWidth = 96;
                    itemHeight = 80;
                    maximumTextLines = 2;
                    break;
                case BetterListViewView.Tiles:
                    imageSize = new BetterListViewImageSize(48);
                    itemWidth = 224;
                    itemHeight = 56;
                    maximumTextLines = 3;
                    break;
                case BetterListViewView.Thumbnails:
                    imageSize = new BetterListViewImageSize(128);
                    itemWidth = 160;
                    itemHeight = 176;
                    maximumTextLines = 2;
                    imageBorderType = ImageBorderType.GlowShadow;
                    imageBorderThickness = 4;
                    imagePadding = new Padding(8);
                    break;
                case BetterListViewView.SmallIcon:
                case BetterListViewView.List:
                    imageSize = new BetterListViewImageSize(16);
                    itemWidth = 160;
                    itemHeight = 20;
                    break;
                default:
                    // Details: item width from the columns, height from font and image (0 = automatic).
                    imageSize = new BetterListViewImageSize(16);
                    break;
            }
        }

        public bool AutoSizeImages {
            get { return autoSizeImages; }
            set { autoSizeImages = value; Changed(); }
        }

        public TextTrimming DefaultTextTrimming {
            get { return defaultTextTrimming; }
            set { defaultTextTrimming = value; Changed(); }
        }

        public Padding ElementInnerPadding {
            get { return elementInnerPadding; }
            set { elementInnerPadding = value; Changed(); }
        }

        public Size ElementOuterPadding {
            get { return elementOuterPadding; }
            set { elementOuterPadding = value; Changed(); }
        }

        public int ImageBorderThickness {
            get { return imageBorderThickness; }
            set { imageBorderThickness = value; Changed(); }
        }

        public ImageBorderType ImageBorderType {
            get { return imageBorderType; }
            set { imageBorderType = value; Changed(); }
        }

        public Padding ImagePadding {
            get { return imagePadding; }
            set { imagePadding = value; Changed(); }
        }

        public BetterListViewImageSize ImageSize {
            get { return imageSize; }
            set { imageSize = value; Changed(); }
        }

        // 0: automatic.
        public int ItemHeight {
            get { return itemHeight; }
            set { itemHeight = value; Changed(); }
        }

        // 0: automatic.
        public int ItemWidth {
            get { return itemWidth; }
            set { itemWidth = value; Changed(); }
        }

        public int MaximumTextLines {
            get { return maximumTextLines; }
            set { maximumTextLines = value; Changed(); }
        }

        // Image slot sizes by sub-item index (the last one holds for the rest); empty: ImageSize.
        public BetterListViewImageSize[] SubItemImageSizes {
            get { return subItemImageSizes; }
            set { subItemImageSizes = value ?? new BetterListViewImageSize[0]; Changed(); }
        }

        public Padding TextPadding {
            get { return textPadding; }
            set { textPadding = value; Changed(); }
        }

        private void Changed() {
            owner.RefreshView();
        }
    }

    // Group header layout of one view.
    public class BetterListViewLayoutGroups {
        private readonly BetterListView owner;
        private Padding elementInnerPadding = new Padding(4);
        private Padding imagePadding = new Padding(2);
        private Size minimumSize = new Size(0, 24);
        private Padding textPadding = new Padding(2);

        internal BetterListViewLayoutGroups(BetterListView owner) {
            this.owner = owner;
        }

        public Padding ElementInnerPadding {
            get { return elementInnerPadding; }
        }

        public Padding ImagePadding {
            get { return imagePadding; }
        }

        public Size MinimumSize {
            get { return minimumSize; }
            set { minimumSize = value; Changed(); }
        }

        public Padding TextPadding {
            get { return textPadding; }
            set { textPadding = value; Changed(); }
        }

        private void Changed() {
            owner.RefreshView();
        }
    }

    // Column header layout.
    public class BetterListViewLayoutColumns {
        private readonly BetterListView owner;
        private int maximumTextLines = 1;
        private int minimumTextHeight;

        internal BetterListViewLayoutColumns(BetterListView owner) {
            this.owner = owner;
        }

        public int MaximumTextLines {
            get { return maximumTextLines; }
            set { maximumTextLines = value; Changed(); }
        }

        // 0: from the font.
        public int MinimumTextHeight {
            get { return minimumTextHeight; }
            set { minimumTextHeight = value; Changed(); }
        }

        private void Changed() {
            owner.RefreshView();
        }
    }
}
