Namespace ComponentOwl.BetterListView.Samples.VB
Partial Class BackgroundImageOptionsControl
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
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.radioButtonAlignmentBottomRight = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentBottomCenter = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentBottomLeft = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentMiddleRight = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentMiddleCenter = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentMiddleLeft = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentTopRight = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentTopCenter = New System.Windows.Forms.RadioButton()
        Me.radioButtonAlignmentTopLeft = New System.Windows.Forms.RadioButton()
        Me.label3 = New System.Windows.Forms.Label()
        Me.trackBarOpacity = New System.Windows.Forms.TrackBar()
        Me.label2 = New System.Windows.Forms.Label()
        Me.comboBoxLayout = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.groupBox1.SuspendLayout()
        CType(Me.trackBarOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        ' 
        ' groupBox1
        ' 
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentBottomRight)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentBottomCenter)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentBottomLeft)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentMiddleRight)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentMiddleCenter)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentMiddleLeft)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentTopRight)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentTopCenter)
        Me.groupBox1.Controls.Add(Me.radioButtonAlignmentTopLeft)
        Me.groupBox1.Location = New System.Drawing.Point(0, 24)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(120, 104)
        Me.groupBox1.TabIndex = 1
        Me.groupBox1.TabStop = False
        ' 
        ' radioButtonAlignmentBottomRight
        ' 
        Me.radioButtonAlignmentBottomRight.AutoSize = True
        Me.radioButtonAlignmentBottomRight.Location = New System.Drawing.Point(77, 72)
        Me.radioButtonAlignmentBottomRight.Name = "radioButtonAlignmentBottomRight"
        Me.radioButtonAlignmentBottomRight.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentBottomRight.TabIndex = 8
        Me.radioButtonAlignmentBottomRight.TabStop = True
        Me.radioButtonAlignmentBottomRight.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentBottomCenter
        ' 
        Me.radioButtonAlignmentBottomCenter.AutoSize = True
        Me.radioButtonAlignmentBottomCenter.Location = New System.Drawing.Point(53, 72)
        Me.radioButtonAlignmentBottomCenter.Name = "radioButtonAlignmentBottomCenter"
        Me.radioButtonAlignmentBottomCenter.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentBottomCenter.TabIndex = 7
        Me.radioButtonAlignmentBottomCenter.TabStop = True
        Me.radioButtonAlignmentBottomCenter.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentBottomLeft
        ' 
        Me.radioButtonAlignmentBottomLeft.AutoSize = True
        Me.radioButtonAlignmentBottomLeft.Location = New System.Drawing.Point(29, 72)
        Me.radioButtonAlignmentBottomLeft.Name = "radioButtonAlignmentBottomLeft"
        Me.radioButtonAlignmentBottomLeft.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentBottomLeft.TabIndex = 6
        Me.radioButtonAlignmentBottomLeft.TabStop = True
        Me.radioButtonAlignmentBottomLeft.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentMiddleRight
        ' 
        Me.radioButtonAlignmentMiddleRight.AutoSize = True
        Me.radioButtonAlignmentMiddleRight.Location = New System.Drawing.Point(77, 48)
        Me.radioButtonAlignmentMiddleRight.Name = "radioButtonAlignmentMiddleRight"
        Me.radioButtonAlignmentMiddleRight.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentMiddleRight.TabIndex = 5
        Me.radioButtonAlignmentMiddleRight.TabStop = True
        Me.radioButtonAlignmentMiddleRight.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentMiddleCenter
        ' 
        Me.radioButtonAlignmentMiddleCenter.AutoSize = True
        Me.radioButtonAlignmentMiddleCenter.Location = New System.Drawing.Point(53, 48)
        Me.radioButtonAlignmentMiddleCenter.Name = "radioButtonAlignmentMiddleCenter"
        Me.radioButtonAlignmentMiddleCenter.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentMiddleCenter.TabIndex = 4
        Me.radioButtonAlignmentMiddleCenter.TabStop = True
        Me.radioButtonAlignmentMiddleCenter.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentMiddleLeft
        ' 
        Me.radioButtonAlignmentMiddleLeft.AutoSize = True
        Me.radioButtonAlignmentMiddleLeft.Location = New System.Drawing.Point(29, 48)
        Me.radioButtonAlignmentMiddleLeft.Name = "radioButtonAlignmentMiddleLeft"
        Me.radioButtonAlignmentMiddleLeft.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentMiddleLeft.TabIndex = 3
        Me.radioButtonAlignmentMiddleLeft.TabStop = True
        Me.radioButtonAlignmentMiddleLeft.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentTopRight
        ' 
        Me.radioButtonAlignmentTopRight.AutoSize = True
        Me.radioButtonAlignmentTopRight.Location = New System.Drawing.Point(77, 24)
        Me.radioButtonAlignmentTopRight.Name = "radioButtonAlignmentTopRight"
        Me.radioButtonAlignmentTopRight.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentTopRight.TabIndex = 2
        Me.radioButtonAlignmentTopRight.TabStop = True
        Me.radioButtonAlignmentTopRight.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentTopCenter
        ' 
        Me.radioButtonAlignmentTopCenter.AutoSize = True
        Me.radioButtonAlignmentTopCenter.Location = New System.Drawing.Point(53, 24)
        Me.radioButtonAlignmentTopCenter.Name = "radioButtonAlignmentTopCenter"
        Me.radioButtonAlignmentTopCenter.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentTopCenter.TabIndex = 1
        Me.radioButtonAlignmentTopCenter.TabStop = True
        Me.radioButtonAlignmentTopCenter.UseVisualStyleBackColor = True
        ' 
        ' radioButtonAlignmentTopLeft
        ' 
        Me.radioButtonAlignmentTopLeft.AutoSize = True
        Me.radioButtonAlignmentTopLeft.Location = New System.Drawing.Point(29, 24)
        Me.radioButtonAlignmentTopLeft.Name = "radioButtonAlignmentTopLeft"
        Me.radioButtonAlignmentTopLeft.Size = New System.Drawing.Size(14, 13)
        Me.radioButtonAlignmentTopLeft.TabIndex = 0
        Me.radioButtonAlignmentTopLeft.TabStop = True
        Me.radioButtonAlignmentTopLeft.UseVisualStyleBackColor = True
        ' 
        ' label3
        ' 
        Me.label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.label3.Location = New System.Drawing.Point(0, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(120, 23)
        Me.label3.TabIndex = 0
        Me.label3.Text = "&Alignment:"
        ' 
        ' trackBarOpacity
        ' 
        Me.trackBarOpacity.LargeChange = 30
        Me.trackBarOpacity.Location = New System.Drawing.Point(0, 240)
        Me.trackBarOpacity.Maximum = 255
        Me.trackBarOpacity.Name = "trackBarOpacity"
        Me.trackBarOpacity.Size = New System.Drawing.Size(120, 45)
        Me.trackBarOpacity.SmallChange = 5
        Me.trackBarOpacity.TabIndex = 5
        Me.trackBarOpacity.TickFrequency = 16
        ' 
        ' label2
        ' 
        Me.label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.label2.Location = New System.Drawing.Point(0, 208)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(120, 23)
        Me.label2.TabIndex = 4
        Me.label2.Text = "&Opacity:"
        ' 
        ' comboBoxLayout
        ' 
        Me.comboBoxLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxLayout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.comboBoxLayout.FormattingEnabled = True
        Me.comboBoxLayout.Location = New System.Drawing.Point(0, 168)
        Me.comboBoxLayout.Name = "comboBoxLayout"
        Me.comboBoxLayout.Size = New System.Drawing.Size(121, 21)
        Me.comboBoxLayout.TabIndex = 3
        ' 
        ' label1
        ' 
        Me.label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.label1.Location = New System.Drawing.Point(0, 136)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(120, 23)
        Me.label1.TabIndex = 2
        Me.label1.Text = "&Layout:"
        ' 
        ' BackgroundImageOptionsControl
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.trackBarOpacity)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.comboBoxLayout)
        Me.Controls.Add(Me.label1)
        Me.Name = "BackgroundImageOptionsControl"
        Me.Size = New System.Drawing.Size(121, 288)
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        CType(Me.trackBarOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

#End Region

    Private groupBox1 As System.Windows.Forms.GroupBox
    Private radioButtonAlignmentBottomRight As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentBottomCenter As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentBottomLeft As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentMiddleRight As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentMiddleCenter As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentMiddleLeft As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentTopRight As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentTopCenter As System.Windows.Forms.RadioButton
    Private radioButtonAlignmentTopLeft As System.Windows.Forms.RadioButton
    Private label3 As System.Windows.Forms.Label
    Private trackBarOpacity As System.Windows.Forms.TrackBar
    Private label2 As System.Windows.Forms.Label
    Private comboBoxLayout As System.Windows.Forms.ComboBox
    Private label1 As System.Windows.Forms.Label
End Class
End Namespace
