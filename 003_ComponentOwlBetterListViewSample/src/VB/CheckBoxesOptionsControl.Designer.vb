Namespace ComponentOwl.BetterListView.Samples.VB
Partial Class CheckBoxesOptionsControl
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

#Region "Component Designer generated code"

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.checkBoxThreeState = New System.Windows.Forms.CheckBox()
        Me.checkBoxHide = New System.Windows.Forms.CheckBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.comboBoxView = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        ' 
        ' checkBoxThreeState
        ' 
        Me.checkBoxThreeState.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkBoxThreeState.Location = New System.Drawing.Point(0, 64)
        Me.checkBoxThreeState.Name = "checkBoxThreeState"
        Me.checkBoxThreeState.Size = New System.Drawing.Size(184, 24)
        Me.checkBoxThreeState.TabIndex = 2
        Me.checkBoxThreeState.Text = "Three state check boxes"
        Me.checkBoxThreeState.UseVisualStyleBackColor = True
        ' 
        ' checkBoxHide
        ' 
        Me.checkBoxHide.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkBoxHide.Location = New System.Drawing.Point(0, 88)
        Me.checkBoxHide.Name = "checkBoxHide"
        Me.checkBoxHide.Size = New System.Drawing.Size(184, 24)
        Me.checkBoxHide.TabIndex = 3
        Me.checkBoxHide.Text = "Hide some check boxes"
        Me.checkBoxHide.UseVisualStyleBackColor = True
        ' 
        ' label1
        ' 
        Me.label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.label1.Location = New System.Drawing.Point(0, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(184, 23)
        Me.label1.TabIndex = 0
        Me.label1.Text = "View:"
        ' 
        ' comboBoxView
        ' 
        Me.comboBoxView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxView.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comboBoxView.FormattingEnabled = True
        Me.comboBoxView.Location = New System.Drawing.Point(0, 24)
        Me.comboBoxView.Name = "comboBoxView"
        Me.comboBoxView.Size = New System.Drawing.Size(184, 21)
        Me.comboBoxView.TabIndex = 1
        ' 
        ' CheckBoxesOptionsControl
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.comboBoxView)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.checkBoxHide)
        Me.Controls.Add(Me.checkBoxThreeState)
        Me.Name = "CheckBoxesOptionsControl"
        Me.Size = New System.Drawing.Size(184, 112)
        Me.ResumeLayout(False)
    End Sub

#End Region

    Private WithEvents checkBoxThreeState As System.Windows.Forms.CheckBox
    Private WithEvents checkBoxHide As System.Windows.Forms.CheckBox
    Private label1 As System.Windows.Forms.Label
    Private WithEvents comboBoxView As System.Windows.Forms.ComboBox
End Class
End Namespace
