using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using ComponentOwl.BetterListView;
using System.Drawing;
using System.Drawing.Drawing2D;
namespace ComponentOwl.BetterListView.Samples.CSharp
{
	/// <summary>
	/// A <see cref="BetterListView"/> that will draw semi-transparent fill and contour in acessibility mode,
	/// when the screen reader has input focus.
	/// This helps people to understand which element is currently selected.
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	sealed class AccessibleListView : BetterListView
	{
		#region Constants

		/// <summary>
		/// The color <see cref="Color.FromArgb(Int32,Int32,Int32,Int32)"/> used to indicate accessibility selected object.
		/// </summary>
		public static readonly Color ColorAccessibilityFill = Color.FromArgb(128, Color.DarkGray);

		#endregion

		#region Fields

		/// <summary>
		/// The currently selected <see cref="AccessibleObject"/> (when switching to another screen reader cell/item).
		/// </summary>
		private AccessibleObject selectedAccessibleObject;

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the currently selected <see cref="AccessibleObject"/> (when switching to another screen reader cell/item).
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public AccessibleObject SelectedAccessibleObject
		{
			get
			{
				return this.selectedAccessibleObject;
			}
			set
			{
				this.selectedAccessibleObject = value;
				// Refresh repaints at once, so the outline follows each assignment; assigning null
				// clears it on that repaint.
				this.Refresh();
			}
		}

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="AccessibleListView"/> class.
		/// This method disables Optimized Invalidation to enable special painting.
		/// </summary>
		public AccessibleListView()
			: base()
		{
			// It is necessary to disable Optimized Invalidation to enable special painting.
			this.OptimizedInvalidation = false;
		}

		#endregion

		#region Methods

		/// <summary>
		/// Raises the <see cref="BetterListView.DrawingRedraw"/> event.
		/// </summary>
		/// <param name="graphics">The <see cref="Graphics"/> object for custom drawing.</param>
		protected override void DrawingRedrawCore(Graphics graphics)
		{
			// The base list is drawn first so the shading and outline lie on top of it.
			base.DrawingRedrawCore(graphics);

			if (this.selectedAccessibleObject != null)
			{
				// Accessible bounds are in screen coordinates; only the location is converted to
				// client space, and the size stays as is.
				Rectangle accessibleBounds = this.selectedAccessibleObject.Bounds;

				// Check boundaries.
				if (accessibleBounds.IsEmpty)
					return;
				else
					accessibleBounds.Location = this.PointToClient(accessibleBounds.Location);

				// Draw indicator rectangle.
				Brush colorBrush = new SolidBrush(AccessibleListView.ColorAccessibilityFill);
				// Excluding the element from the clip shades everything else in the inner client
				// area and leaves the element clear.
				graphics.SetClip(accessibleBounds, CombineMode.Exclude);
				graphics.FillRectangle(colorBrush, ClientRectangleInner);
				// The clip is reset first, otherwise the outline drawn along the excluded area
				// could be cut away.
				graphics.ResetClip();
				graphics.DrawRectangle(Pens.DimGray, accessibleBounds);
				colorBrush.Dispose();
			}
		}

		#endregion
	}
}
