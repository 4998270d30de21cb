/*
 * Exposes a single check box as the EnableFormatting flag and forwards its CheckedChanged event to
 * subscribers of EnableFormattingChanged, with this control as the sender.
 */
using System;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
	[System.ComponentModel.ToolboxItem(false)]
	internal sealed partial class ItemFormatOptionsControl: UserControl {

		#region Fields
		/// <summary>
		/// Backing delegate for the explicit add and remove accessors of EnableFormattingChanged;
		/// it stays null while nobody subscribes.
		/// </summary>
		private EventHandler						enableFormattingChanged;
		#endregion

		#region Properties
		/// <summary>
		/// Gets a boolean value indicating whether to enable formatting.
		/// </summary>
		public bool EnableFormatting {
			get { return this.checkBoxFormat.Checked; }
		}
		#endregion

		#region Events
		/// <summary>
		/// Occurs when enable style setting was changed.
		/// </summary>
		public event EventHandler EnableFormattingChanged {
			add { this.enableFormattingChanged += value; }
			remove { this.enableFormattingChanged -= value; }
		}
		#endregion

		#region Constructors
		public ItemFormatOptionsControl() {
			this.InitializeComponent();
		}
		#endregion // Constructors

		#region Event handlers
		/// <summary>
		/// Does nothing when no handler is attached; otherwise it passes the check box's EventArgs
		/// through unchanged.
		/// </summary>
		private void CheckBoxFormatCheckedChanged(object sender, EventArgs e) {
			if( this.enableFormattingChanged != null )
				this.enableFormattingChanged(this, e);
		}
		#endregion // Event handlers
	}
}
