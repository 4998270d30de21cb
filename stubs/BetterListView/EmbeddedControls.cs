// Stand-in for the BetterListView library: in-place editors (embedded controls) for label editing.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    // The editor contract: exactly these six members (VB implementations pin the set).
    public interface IBetterListViewEmbeddedControl {
        // The edited value as text (the label reported by the edit events).
        string LabelText { get; }

        // Loads the editor from the sub-item.
        void GetData(BetterListViewSubItem subItem, string label);

        // Stores the edited value into the sub-item.
        void SetData(BetterListViewSubItem subItem, string label);

        // Sizes the editor for the cell.
        void SetSize(BetterListViewSubItem subItem, BetterListViewEmbeddedControlPlacement placement);

        event EventHandler RequestAccept;

        event EventHandler RequestCancel;
    }

    // Where an editor goes: the text area and the whole cell of the edited sub-item.
    public class BetterListViewEmbeddedControlPlacement {
        public BetterListViewEmbeddedControlPlacement(Rectangle boundsText, Rectangle boundsCell, bool useAlignment, ContentAlignment alignment) {
            BoundsText = boundsText;
            BoundsCell = boundsCell;
            UseAlignment = useAlignment;
            Alignment = alignment;
        }

        public Rectangle BoundsText { get; private set; }

        public Rectangle BoundsCell { get; private set; }

        // True: the editor keeps its own size and is aligned in the cell by Alignment;
        // false: it is stretched over the text area.
        internal bool UseAlignment { get; private set; }

        internal ContentAlignment Alignment { get; private set; }

        // Bounds of an editor of the given preferred size.
        internal Rectangle GetBounds(Size preferredSize) {
            if (!UseAlignment) {
                return new Rectangle(BoundsText.Left, BoundsText.Top, Math.Max(BoundsText.Width, 16), Math.Max(BoundsText.Height, preferredSize.Height));
            }
            int width = Math.Min(preferredSize.Width, BoundsCell.Width);
            int height = preferredSize.Height;
            int left = BoundsCell.Left;
            int top = BoundsCell.Top;
            switch (Alignment) {
                case ContentAlignment.TopCenter:
                case ContentAlignment.MiddleCenter:
                case ContentAlignment.BottomCenter:
                    left += (BoundsCell.Width - width) / 2;
                    break;
                case ContentAlignment.TopRight:
                case ContentAlignment.MiddleRight:
                case ContentAlignment.BottomRight:
                    left += BoundsCell.Width - width;
                    break;
            }
            switch (Alignment) {
                case ContentAlignment.MiddleLeft:
                case ContentAlignment.MiddleCenter:
                case ContentAlignment.MiddleRight:
                    top += (BoundsCell.Height - height) / 2;
                    break;
                case ContentAlignment.BottomLeft:
                case ContentAlignment.BottomCenter:
                case ContentAlignment.BottomRight:
                    top += BoundsCell.Height - height;
                    break;
            }
            return new Rectangle(left, top, width, height);
        }
    }

    // Enter accepts, Escape cancels, leaving the editor accepts.
    public class BetterListViewTextBoxEmbeddedControl : TextBox, IBetterListViewEmbeddedControl {
        public event EventHandler RequestAccept;

        public event EventHandler RequestCancel;

        public string LabelText {
            get { return Text; }
        }

        public void GetData(BetterListViewSubItem subItem, string label) {
            Text = label ?? subItem.Text;
            SelectAll();
        }

        public void SetData(BetterListViewSubItem subItem, string label) {
            subItem.Text = label ?? Text;
        }

        public void SetSize(BetterListViewSubItem subItem, BetterListViewEmbeddedControlPlacement placement) {
            Bounds = placement.GetBounds(new Size(Math.Max(placement.BoundsText.Width, PreferredSize.Width), PreferredSize.Height));
        }

        protected override bool IsInputKey(Keys keyData) {
            return keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e) {
            base.OnKeyDown(e);
            EmbeddedControlKeys.Handle(this, e, RequestAccept, RequestCancel);
        }

        protected override void OnLostFocus(EventArgs e) {
            base.OnLostFocus(e);
            EmbeddedControlKeys.Raise(this, RequestAccept);
        }
    }

    public class BetterListViewComboBoxEmbeddedControl : ComboBox, IBetterListViewEmbeddedControl {
        public event EventHandler RequestAccept;

        public event EventHandler RequestCancel;

        public string LabelText {
            get { return SelectedItem != null ? Convert.ToString(SelectedItem, CultureInfo.CurrentCulture) : Text; }
        }

        // Selects the entry whose text is the label.
        public virtual void GetData(BetterListViewSubItem subItem, string label) {
            string text = label ?? subItem.Text;
            for (int index = 0; index < Items.Count; index++) {
                if (string.Equals(Convert.ToString(Items[index], CultureInfo.CurrentCulture), text, StringComparison.Ordinal)) {
                    SelectedIndex = index;
                    return;
                }
            }
            if (DropDownStyle != ComboBoxStyle.DropDownList) {
                Text = text;
            }
        }

        public virtual void SetData(BetterListViewSubItem subItem, string label) {
            subItem.Text = label ?? LabelText;
        }

        public void SetSize(BetterListViewSubItem subItem, BetterListViewEmbeddedControlPlacement placement) {
            Bounds = placement.GetBounds(new Size(Math.Max(placement.BoundsText.Width, PreferredSize.Width), PreferredSize.Height));
        }

        protected override bool IsInputKey(Keys keyData) {
            return keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e) {
            base.OnKeyDown(e);
            EmbeddedControlKeys.Handle(this, e, RequestAccept, RequestCancel);
        }

        protected override void OnLostFocus(EventArgs e) {
            base.OnLostFocus(e);
            if (!DroppedDown) {
                EmbeddedControlKeys.Raise(this, RequestAccept);
            }
        }
    }

    // The label is the date as short date text (DateTime.Parse reads it back).
    public class BetterListViewDateTimePickerEmbeddedControl : DateTimePicker, IBetterListViewEmbeddedControl {
        private bool calendarShown;   // the focus is in the drop-down calendar, not gone

        public BetterListViewDateTimePickerEmbeddedControl() {
            Format = DateTimePickerFormat.Short;
        }

        public event EventHandler RequestAccept;

        public event EventHandler RequestCancel;

        public string LabelText {
            get { return Value.ToShortDateString(); }
        }

        public void GetData(BetterListViewSubItem subItem, string label) {
            DateTime value;
            if (subItem.Key is DateTime) {
                value = (DateTime)subItem.Key;
            }
            else if (!DateTime.TryParse(label ?? subItem.Text, out value)) {
                value = DateTime.Today;
            }
            if (value < MinDate) {
                value = MinDate;
            }
            if (value > MaxDate) {
                value = MaxDate;
            }
            Value = value;
        }

        public void SetData(BetterListViewSubItem subItem, string label) {
            subItem.Text = label ?? LabelText;
        }

        public void SetSize(BetterListViewSubItem subItem, BetterListViewEmbeddedControlPlacement placement) {
            Bounds = placement.GetBounds(new Size(Math.Max(placement.BoundsText.Width, PreferredSize.Width), PreferredSize.Height));
        }

        protected override bool IsInputKey(Keys keyData) {
            return keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e) {
            base.OnKeyDown(e);
            EmbeddedControlKeys.Handle(this, e, RequestAccept, RequestCancel);
        }

        // A press on the drop-down button opens the calendar (Mono raises no DropDown).
        protected override void OnMouseDown(MouseEventArgs e) {
            if (e.Button == MouseButtons.Left && e.X >= Width - Math.Max(SystemInformation.VerticalScrollBarWidth, Height)) {
                calendarShown = true;
            }
            base.OnMouseDown(e);
        }

        protected override void OnGotFocus(EventArgs e) {
            calendarShown = false;
            base.OnGotFocus(e);
        }

        protected override void OnDropDown(EventArgs eventargs) {
            calendarShown = true;
            base.OnDropDown(eventargs);
        }

        protected override void OnCloseUp(EventArgs eventargs) {
            calendarShown = false;
            base.OnCloseUp(eventargs);
        }

        protected override void OnLostFocus(EventArgs e) {
            base.OnLostFocus(e);
            if (!calendarShown) {
                EmbeddedControlKeys.Raise(this, RequestAccept);
            }
        }
    }

    internal static class EmbeddedControlKeys {
        internal static void Handle(object sender, KeyEventArgs e, EventHandler accept, EventHandler cancel) {
            if (e.KeyCode == Keys.Enter) {
                e.Handled = true;
                e.SuppressKeyPress = true;
                Raise(sender, accept);
            }
            else if (e.KeyCode == Keys.Escape) {
                e.Handled = true;
                e.SuppressKeyPress = true;
                Raise(sender, cancel);
            }
        }

        internal static void Raise(object sender, EventHandler handler) {
            if (handler != null) {
                handler(sender, EventArgs.Empty);
            }
        }
    }
}
