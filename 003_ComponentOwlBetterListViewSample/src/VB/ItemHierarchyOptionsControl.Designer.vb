Imports System.ComponentModel

Namespace ComponentOwl.BetterListView.Samples.VB

Partial Class ItemHierarchyOptionsControl

    Private WithEvents checkBoxExpandButtons As CheckBox
    Private WithEvents checkBoxCustomIndent As CheckBox
    Private WithEvents trackBarIndent As TrackBar

    Private components As IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.checkBoxExpandButtons = New CheckBox()
        Me.checkBoxCustomIndent = New CheckBox()
        Me.trackBarIndent = New TrackBar()
        CType(Me.trackBarIndent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'checkBoxExpandButtons
        '
        Me.checkBoxExpandButtons.FlatStyle = FlatStyle.System
        Me.checkBoxExpandButtons.Location = New Point(0, 0)
        Me.checkBoxExpandButtons.Name = "checkBoxExpandButtons"
        Me.checkBoxExpandButtons.Size = New Size(160, 24)
        Me.checkBoxExpandButtons.TabIndex = 0
        Me.checkBoxExpandButtons.Text = "Show expand buttons"
        Me.checkBoxExpandButtons.UseVisualStyleBackColor = True
        AddHandler Me.checkBoxExpandButtons.CheckedChanged, AddressOf CheckBoxExpandButtonsOnCheckedChanged
        '
        'checkBoxCustomIndent
        '
        Me.checkBoxCustomIndent.FlatStyle = FlatStyle.System
        Me.checkBoxCustomIndent.Location = New Point(0, 32)
        Me.checkBoxCustomIndent.Name = "checkBoxCustomIndent"
        Me.checkBoxCustomIndent.Size = New Size(160, 24)
        Me.checkBoxCustomIndent.TabIndex = 1
        Me.checkBoxCustomIndent.Text = "Custom indent:"
        Me.checkBoxCustomIndent.UseVisualStyleBackColor = True
        AddHandler Me.checkBoxCustomIndent.CheckedChanged, AddressOf CheckBoxCustomOnCheckedChanged
        '
        'trackBarIndent
        '
        Me.trackBarIndent.Location = New Point(24, 64)
        Me.trackBarIndent.Maximum = 64
        Me.trackBarIndent.Name = "trackBarIndent"
        Me.trackBarIndent.Size = New Size(136, 45)
        Me.trackBarIndent.TabIndex = 2
        Me.trackBarIndent.TickFrequency = 4
        Me.trackBarIndent.TickStyle = TickStyle.Both
        AddHandler Me.trackBarIndent.ValueChanged, AddressOf TrackBarIndentOnValueChanged
        '
        'ItemHierarchyOptionsControl
        '
        Me.AutoScaleDimensions = New SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(trackBarIndent)
        Me.Controls.Add(checkBoxCustomIndent)
        Me.Controls.Add(checkBoxExpandButtons)
        Me.Name = "ItemHierarchyOptionsControl"
        Me.Size = New Size(160, 112)
        CType(Me.trackBarIndent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

End Namespace
