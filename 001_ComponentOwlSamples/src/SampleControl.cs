using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.Samples {
    /// <summary>
    /// Base of every sample: holds the sample's component, its content area and its options panel, and the
    /// size the sample prefers for its area (empty when the sample gives none).
    /// </summary>
    public class SampleControl : Control, ISampleControl {
        private Control component;
        private Control contentControl;
        private Control optionsControl;

        public SampleControl() {
        }

        /// <summary>
        /// The third argument is false in every sample and changes nothing here.
        /// </summary>
        public SampleControl(int width, int height, bool reserved) {
            Size = new Size(width, height);
        }

        public Control Component {
            get { return component; }
        }

        public Control ContentControl {
            get { return contentControl; }
        }

        public Control OptionsControl {
            get { return optionsControl; }
        }

        public virtual void OnDisplayed() {
        }

        public virtual void OnHidden() {
        }

        protected void SetControls(Control component, Control contentControl = null, Control optionsControl = null) {
            this.component = component;
            this.contentControl = contentControl;
            this.optionsControl = optionsControl;
        }
    }
}
