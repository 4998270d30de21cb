/*
 * Lets a user edit a tea grade inside a BetterListView subitem as a combination of six flags, one
 * check box each. GetData loads the subitem's Tag into the check boxes, and SetData writes the
 * combined flags back as Tag and a letter code as Text. Enter, the Submit button, or focus leaving
 * the whole control raises RequestAccept. Escape or the Cancel button raises RequestCancel.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[
	ToolboxItem(false)
	]
	sealed internal class TeaGradeControl : UserControl, IBetterListViewEmbeddedControl
	{
		#region Events
		/// <summary>
		/// Raised only through PerformRequestAccept and PerformRequestCancel.
		/// </summary>
		public event EventHandler RequestAccept;
		public event EventHandler RequestCancel;
		#endregion

		#region Properties
		/// <summary>
		/// Derived from the check boxes as they are now, not from the subitem being edited.
		/// </summary>
		public string LabelText
		{
			get
			{
				return TeaGradeToString(this.CurrentTeaGrade);
			}
		}

		/// <summary>
		/// Starts from Unknown and ORs in one flag for each checked box. With Finest and Pekoe
		/// checked, the result is Finest|Pekoe. With no box checked, Unknown is returned unchanged.
		/// </summary>
		TeaGrade CurrentTeaGrade
		{
			get
			{
				var teaGrade = TeaGrade.Unknown;
				if (this.checkBoxFinest.Checked)
				{
					teaGrade |= TeaGrade.Finest;
				}
				if (this.checkBoxTippy.Checked)
				{
					teaGrade |= TeaGrade.Tippy;
				}
				if (this.checkBoxGolden.Checked)
				{
					teaGrade |= TeaGrade.Golden;
				}
				if (this.checkBoxFlowery.Checked)
				{
					teaGrade |= TeaGrade.Flowery;
				}
				if (this.checkBoxOrange.Checked)
				{
					teaGrade |= TeaGrade.Orange;
				}
				if (this.checkBoxPekoe.Checked)
				{
					teaGrade |= TeaGrade.Pekoe;
				}

				return teaGrade;
			}
		}
		#endregion

		#region  Construction
		public TeaGradeControl()
		{
			this.InitializeComponent();
			// At run time, every child's LostFocus is hooked so that leaving the editor counts as
			// accepting it.
			if(LicenseManager.UsageMode != LicenseUsageMode.Designtime)
			{
				this.CausesValidation = false;
				foreach (Control childControl in this.Controls)
				{
					childControl.LostFocus += this.ControlOnLostFocus;
				}
			}
		}
		#endregion

		#region Class methods
		/// <summary>
		/// Letters are appended in a fixed order: F, T, G, F, O, P. Finest and Flowery both give
		/// 'F'. For example, Tippy|Golden|Flowery|Orange|Pekoe gives "TGFOP", and Finest|Flowery
		/// gives "FF".
		/// </summary>
		public static string TeaGradeToString(TeaGrade teaGrade)
		{
			if (teaGrade == TeaGrade.Unknown)
			{
				return "unknown";
			}

			var grade = new StringBuilder();
			if ((teaGrade & TeaGrade.Finest) == TeaGrade.Finest)
			{
				grade.Append('F');
			}
			if ((teaGrade & TeaGrade.Tippy) == TeaGrade.Tippy)
			{
				grade.Append('T');
			}
			if ((teaGrade & TeaGrade.Golden) == TeaGrade.Golden)
			{
				grade.Append('G');
			}
			if ((teaGrade & TeaGrade.Flowery) == TeaGrade.Flowery)
			{
				grade.Append('F');
			}
			if ((teaGrade & TeaGrade.Orange) == TeaGrade.Orange)
			{
				grade.Append('O');
			}
			if ((teaGrade & TeaGrade.Pekoe) == TeaGrade.Pekoe)
			{
				grade.Append('P');
			}

			return grade.ToString();
		}
		#endregion

		#region Instance methods
		public void GetData(BetterListViewSubItem subItem, string label)
		{
			// A Tag that is null or not a TeaGrade is treated as Unknown.
			var teaGrade = subItem.Tag is TeaGrade ? (TeaGrade)subItem.Tag : TeaGrade.Unknown;
			this.checkBoxFinest.Checked = ((teaGrade & TeaGrade.Finest) == TeaGrade.Finest);
			this.checkBoxTippy.Checked = ((teaGrade & TeaGrade.Tippy) == TeaGrade.Tippy);
			this.checkBoxGolden.Checked = ((teaGrade & TeaGrade.Golden) == TeaGrade.Golden);
			this.checkBoxFlowery.Checked = ((teaGrade & TeaGrade.Flowery) == TeaGrade.Flowery);
			this.checkBoxOrange.Checked = ((teaGrade & TeaGrade.Orange) == TeaGrade.Orange);
			this.checkBoxPekoe.Checked = ((teaGrade & TeaGrade.Pekoe) == TeaGrade.Pekoe);
		}
		
		public void SetData(BetterListViewSubItem subItem, string label)
		{
			// Text and Tag come from the same value, so a later GetData restores exactly these
			// boxes.
			var teaGrade = this.CurrentTeaGrade;
			subItem.Text = TeaGradeToString(teaGrade);
			subItem.Tag = teaGrade;
		}

		public void SetSize(BetterListViewSubItem subItem, BetterListViewEmbeddedControlPlacement placement)
		{
		}
		#endregion

		#region Event handlers
		protected override void OnKeyDown(KeyEventArgs eventArgs)
		{
			// Enter accepts and Escape cancels, then normal key handling continues.
			if (eventArgs.KeyCode == Keys.Return)
			{
				this.PerformRequestAccept();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				this.PerformRequestCancel();
			}

			base.OnKeyDown(eventArgs);
		}
		
		/// <summary>
		/// Runs whenever any child loses focus. Accept is requested only when neither this control
		/// nor any of its children holds focus, so moving between check boxes does not end the
		/// edit.
		/// </summary>
		void ControlOnLostFocus(object sender, EventArgs eventArgs)
		{
			var hasFocus = this.Focused;
			if (!hasFocus)
			{
				foreach (Control childControl in this.Controls)
				{
					if (childControl.Focused)
					{
						hasFocus = true;
						break;
					}
				}
			}

			if (!hasFocus)
			{
				this.PerformRequestAccept();
			}
		}

		void ButtonSubmitOnClick(object sender, EventArgs eventArgs)
		{
			this.PerformRequestAccept();
		}
		
		void ButtonCancelOnClick(object sender, EventArgs eventArgs)
		{
			this.PerformRequestCancel();
		}
		
		/// <summary>
		/// Key presses go to the focused check box, so the check boxes repeat the Enter and Escape
		/// handling of OnKeyDown.
		/// </summary>
		void CheckBoxOnKeyDown(object obj, KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				this.PerformRequestAccept();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				this.PerformRequestCancel();
			}
		}
		#endregion

		#region Methods
		void PerformRequestAccept()
		{
			// With no subscriber the event is null, and nothing is raised.
			if (this.RequestAccept != null)
			{
				this.RequestAccept(this, EventArgs.Empty);
			}
		}
		
		void PerformRequestCancel()
		{
			if (this.RequestCancel != null)
			{
				this.RequestCancel(this, EventArgs.Empty);
			}
		}
		#endregion

		#region Base class overrides
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.checkBoxFinest = new CheckBox();
			this.checkBoxTippy = new CheckBox();
			this.checkBoxGolden = new CheckBox();
			this.checkBoxFlowery = new CheckBox();
			this.checkBoxOrange = new CheckBox();
			this.checkBoxPekoe = new CheckBox();
			this.buttonSubmit = new Button();
			this.buttonCancel = new Button();
			this.SuspendLayout();
			// 
			// checkBoxFinest
			// 
			this.checkBoxFinest.FlatStyle = FlatStyle.System;
			this.checkBoxFinest.Location = new Point(8, 8);
			this.checkBoxFinest.Name = "checkBoxFinest";
			this.checkBoxFinest.Size = new Size(72, 24);
			this.checkBoxFinest.TabIndex = 0;
			this.checkBoxFinest.Text = "Finest";
			this.checkBoxFinest.UseVisualStyleBackColor = true;
			this.checkBoxFinest.KeyDown += this.CheckBoxOnKeyDown;
			// 
			// checkBoxTippy
			// 
			this.checkBoxTippy.FlatStyle = FlatStyle.System;
			this.checkBoxTippy.Location = new Point(8, 32);
			this.checkBoxTippy.Name = "checkBoxTippy";
			this.checkBoxTippy.Size = new Size(72, 24);
			this.checkBoxTippy.TabIndex = 1;
			this.checkBoxTippy.Text = "Tippy";
			this.checkBoxTippy.UseVisualStyleBackColor = true;
			this.checkBoxTippy.KeyDown += this.CheckBoxOnKeyDown;
			// 
			// checkBoxGolden
			// 
			this.checkBoxGolden.FlatStyle = FlatStyle.System;
			this.checkBoxGolden.Location = new Point(8, 56);
			this.checkBoxGolden.Name = "checkBoxGolden";
			this.checkBoxGolden.Size = new Size(72, 24);
			this.checkBoxGolden.TabIndex = 2;
			this.checkBoxGolden.Text = "Golden";
			this.checkBoxGolden.UseVisualStyleBackColor = true;
			this.checkBoxGolden.KeyDown += this.CheckBoxOnKeyDown;
			// 
			// checkBoxFlowery
			// 
			this.checkBoxFlowery.FlatStyle = FlatStyle.System;
			this.checkBoxFlowery.Location = new Point(8, 80);
			this.checkBoxFlowery.Name = "checkBoxFlowery";
			this.checkBoxFlowery.Size = new Size(72, 24);
			this.checkBoxFlowery.TabIndex = 3;
			this.checkBoxFlowery.Text = "Flowery";
			this.checkBoxFlowery.UseVisualStyleBackColor = true;
			this.checkBoxFlowery.KeyDown += this.CheckBoxOnKeyDown;
			// 
			// checkBoxOrange
			// 
			this.checkBoxOrange.FlatStyle = FlatStyle.System;
			this.checkBoxOrange.Location = new Point(8, 104);
			this.checkBoxOrange.Name = "checkBoxOrange";
			this.checkBoxOrange.Size = new Size(72, 24);
			this.checkBoxOrange.TabIndex = 4;
			this.checkBoxOrange.Text = "Orange";
			this.checkBoxOrange.UseVisualStyleBackColor = true;
			this.checkBoxOrange.KeyDown += this.CheckBoxOnKeyDown;
			// 
			// checkBoxPekoe
			// 
			this.checkBoxPekoe.FlatStyle = FlatStyle.System;
			this.checkBoxPekoe.Location = new Point(8, 128);
			this.checkBoxPekoe.Name = "checkBoxPekoe";
			this.checkBoxPekoe.Size = new Size(72, 24);
			this.checkBoxPekoe.TabIndex = 5;
			this.checkBoxPekoe.Text = "Pekoe";
			this.checkBoxPekoe.UseVisualStyleBackColor = true;
			this.checkBoxPekoe.KeyDown += this.CheckBoxOnKeyDown;
			// 
			// buttonSubmit
			// 
			this.buttonSubmit.FlatStyle = FlatStyle.System;
			this.buttonSubmit.Font = new Font("Microsoft Sans Serif", 8.25F,
			FontStyle.Bold,
			GraphicsUnit.Point, ((Byte)(238)));
			this.buttonSubmit.Location = new Point(8, 160);
			this.buttonSubmit.Name = "buttonSubmit";
			this.buttonSubmit.Size = new Size(72, 23);
			this.buttonSubmit.TabIndex = 6;
			this.buttonSubmit.Text = "Submit";
			this.buttonSubmit.UseVisualStyleBackColor = true;
			this.buttonSubmit.Click += this.ButtonSubmitOnClick;
			// 
			// buttonCancel
			// 
			this.buttonCancel.FlatStyle = FlatStyle.System;
			this.buttonCancel.Location = new Point(8, 184);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new Size(72, 23);
			this.buttonCancel.TabIndex = 7;
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.buttonCancel.Click += this.ButtonCancelOnClick;
			// 
			// TeaGradeControl
			// 
			this.AutoScaleDimensions = new SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.BorderStyle = BorderStyle.FixedSingle;
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonSubmit);
			this.Controls.Add(this.checkBoxPekoe);
			this.Controls.Add(this.checkBoxOrange);
			this.Controls.Add(this.checkBoxFlowery);
			this.Controls.Add(this.checkBoxGolden);
			this.Controls.Add(this.checkBoxTippy);
			this.Controls.Add(this.checkBoxFinest);
			this.Name = "TeaGradeControl";
			this.Size = new Size(86, 217);
			this.ResumeLayout(false);
		}
		#endregion

		#region Private fields
		IContainer components;
		CheckBox checkBoxFinest;
		CheckBox checkBoxTippy;
		CheckBox checkBoxGolden;
		CheckBox checkBoxFlowery;
		CheckBox checkBoxOrange;
		CheckBox checkBoxPekoe;
		Button buttonSubmit;
		Button buttonCancel;
		#endregion
	}
}
