Imports System.ComponentModel

Namespace ComponentOwl.BetterListView.Samples.VB

Partial Class ItemFormatOptionsControl

    '
    ' Variables
    '

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", Justification:="False positive.")> _
    Private WithEvents checkBoxFormat As CheckBox

    Private components As IContainer = Nothing

    '
    ' Methods
    '

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.checkBoxFormat = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'checkBoxFormat
        '
        Me.checkBoxFormat.Checked = True
        Me.checkBoxFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxFormat.Location = New System.Drawing.Point(8, 8)
        Me.checkBoxFormat.Name = "checkBoxFormat"
        Me.checkBoxFormat.Size = New System.Drawing.Size(144, 24)
        Me.checkBoxFormat.TabIndex = 0
        Me.checkBoxFormat.Text = "Enable formatting"
        Me.checkBoxFormat.UseVisualStyleBackColor = True
        '
        'ItemFormatOptionsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.checkBoxFormat)
        Me.Name = "ItemFormatOptionsControl"
        Me.Size = New System.Drawing.Size(160, 40)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
