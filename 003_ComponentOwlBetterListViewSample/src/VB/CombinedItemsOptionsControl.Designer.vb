Namespace ComponentOwl.BetterListView.Samples.VB
   Partial Friend Class CombinedItemsOptionsControl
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
         Me.checkBoxCombineItems = New System.Windows.Forms.CheckBox()
         Me.checkBoxShowGridLines = New System.Windows.Forms.CheckBox()
         Me.SuspendLayout()
         '
         'checkBoxCombineItems
         '
         Me.checkBoxCombineItems.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.checkBoxCombineItems.Location = New System.Drawing.Point(0, 0)
         Me.checkBoxCombineItems.Name = "checkBoxCombineItems"
         Me.checkBoxCombineItems.Size = New System.Drawing.Size(120, 24)
         Me.checkBoxCombineItems.TabIndex = 0
         Me.checkBoxCombineItems.Text = "Combine items"
         Me.checkBoxCombineItems.UseVisualStyleBackColor = True
         '
         'checkBoxShowGridLines
         '
         Me.checkBoxShowGridLines.FlatStyle = System.Windows.Forms.FlatStyle.System
         Me.checkBoxShowGridLines.Location = New System.Drawing.Point(0, 24)
         Me.checkBoxShowGridLines.Name = "checkBoxShowGridLines"
         Me.checkBoxShowGridLines.Size = New System.Drawing.Size(120, 24)
         Me.checkBoxShowGridLines.TabIndex = 1
         Me.checkBoxShowGridLines.Text = "Show grid lines"
         Me.checkBoxShowGridLines.UseVisualStyleBackColor = True
         '
         'CombinedItemsOptionsControl
         '
         Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
         Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
         Me.Controls.Add(Me.checkBoxShowGridLines)
         Me.Controls.Add(Me.checkBoxCombineItems)
         Me.Name = "CombinedItemsOptionsControl"
         Me.Size = New System.Drawing.Size(120, 48)
         Me.ResumeLayout(False)

      End Sub

      Private WithEvents checkBoxCombineItems As System.Windows.Forms.CheckBox
      Private WithEvents checkBoxShowGridLines As System.Windows.Forms.CheckBox

#End Region

   End Class
End Namespace
