Namespace ComponentOwl.BetterListView.Samples.VB
   Partial Friend Class ColumnReorderOptionsControl
      Inherits System.Windows.Forms.UserControl

      ''' <summary> 
      ''' Required designer variable.
      ''' </summary>
      Private components As System.ComponentModel.IContainer = Nothing

      ''' <summary> 
      ''' Clean up any resources being used.
      ''' </summary>
      ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
      Protected Overrides Sub Dispose(disposing As Boolean)
         If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
         End If
         MyBase.Dispose(disposing)
      End Sub

#Region " Component Designer generated code "

      ''' <summary> 
      ''' Required method for Designer support - do not modify 
      ''' the contents of this method with the code editor.
      ''' </summary>
      Private Sub InitializeComponent()
         Me.label1 = New System.Windows.Forms.Label()
         Me.comboBoxReorderMode = New System.Windows.Forms.ComboBox()
         Me.checkBoxMinimumWidth = New System.Windows.Forms.CheckBox()
         Me.checkBoxMaximumWidth = New System.Windows.Forms.CheckBox()
         Me.checkBoxAllowResize = New System.Windows.Forms.CheckBox()
         Me.checkBoxMakeClickable = New System.Windows.Forms.CheckBox()
         Me.SuspendLayout()
         '
         'label1
         '
         Me.label1.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.label1.Location = New System.Drawing.Point(0, 0)
         Me.label1.Name = "label1"
         Me.label1.Size = New System.Drawing.Size(192, 23)
         Me.label1.TabIndex = 0
         Me.label1.Text = "Column reorder mode:"
         '
         'comboBoxReorderMode
         '
         Me.comboBoxReorderMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
         Me.comboBoxReorderMode.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.comboBoxReorderMode.FormattingEnabled = True
         Me.comboBoxReorderMode.Location = New System.Drawing.Point(0, 24)
         Me.comboBoxReorderMode.Name = "comboBoxReorderMode"
         Me.comboBoxReorderMode.Size = New System.Drawing.Size(192, 21)
         Me.comboBoxReorderMode.TabIndex = 1
         '
         'checkBoxMinimumWidth
         '
         Me.checkBoxMinimumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.checkBoxMinimumWidth.Location = New System.Drawing.Point(24, 128)
         Me.checkBoxMinimumWidth.Name = "checkBoxMinimumWidth"
         Me.checkBoxMinimumWidth.Size = New System.Drawing.Size(168, 24)
         Me.checkBoxMinimumWidth.TabIndex = 2
         Me.checkBoxMinimumWidth.Text = "Set minimum width"
         Me.checkBoxMinimumWidth.UseVisualStyleBackColor = True
         '
         'checkBoxMaximumWidth
         '
         Me.checkBoxMaximumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.checkBoxMaximumWidth.Location = New System.Drawing.Point(24, 152)
         Me.checkBoxMaximumWidth.Name = "checkBoxMaximumWidth"
         Me.checkBoxMaximumWidth.Size = New System.Drawing.Size(168, 24)
         Me.checkBoxMaximumWidth.TabIndex = 3
         Me.checkBoxMaximumWidth.Text = "Set maximum width"
         Me.checkBoxMaximumWidth.UseVisualStyleBackColor = True
         '
         'checkBoxAllowResize
         '
         Me.checkBoxAllowResize.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.checkBoxAllowResize.Location = New System.Drawing.Point(0, 104)
         Me.checkBoxAllowResize.Name = "checkBoxAllowResize"
         Me.checkBoxAllowResize.Size = New System.Drawing.Size(192, 24)
         Me.checkBoxAllowResize.TabIndex = 4
         Me.checkBoxAllowResize.Text = "Allow resizing columns"
         Me.checkBoxAllowResize.UseVisualStyleBackColor = True
         '
         'checkBoxMakeClickable
         '
         Me.checkBoxMakeClickable.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.checkBoxMakeClickable.Location = New System.Drawing.Point(0, 72)
         Me.checkBoxMakeClickable.Name = "checkBoxMakeClickable"
         Me.checkBoxMakeClickable.Size = New System.Drawing.Size(192, 24)
         Me.checkBoxMakeClickable.TabIndex = 5
         Me.checkBoxMakeClickable.Text = "Make the columns clickable"
         Me.checkBoxMakeClickable.UseVisualStyleBackColor = True
         '
         'ColumnReorderOptionsControl
         '
         Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
         Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
         Me.Controls.Add(Me.checkBoxMakeClickable)
         Me.Controls.Add(Me.checkBoxAllowResize)
         Me.Controls.Add(Me.checkBoxMaximumWidth)
         Me.Controls.Add(Me.checkBoxMinimumWidth)
         Me.Controls.Add(Me.comboBoxReorderMode)
         Me.Controls.Add(Me.label1)
         Me.Name = "ColumnReorderOptionsControl"
         Me.Size = New System.Drawing.Size(192, 184)
         Me.ResumeLayout(False)

      End Sub

      Private label1 As System.Windows.Forms.Label
      Private WithEvents comboBoxReorderMode As System.Windows.Forms.ComboBox
      Private WithEvents checkBoxMinimumWidth As System.Windows.Forms.CheckBox
      Private WithEvents checkBoxMaximumWidth As System.Windows.Forms.CheckBox
      Private WithEvents checkBoxAllowResize As System.Windows.Forms.CheckBox
      Private WithEvents checkBoxMakeClickable As System.Windows.Forms.CheckBox

#End Region

   End Class
End Namespace
