Imports System

Namespace ComponentOwl.BetterListView.Samples.VB
Partial Class TeaGradeControl
  ''' <summary> 
  ''' Required designer variable.
  ''' </summary>
  Private components As System.ComponentModel.IContainer = Nothing

  ''' <summary> 
  ''' Clean up any resources being used.
  ''' </summary>
  ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
  Protected Overrides Sub Dispose(disposing As Boolean)
    If disposing AndAlso (Not components Is Nothing) Then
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
    Me.checkBoxFinest = New System.Windows.Forms.CheckBox()
    Me.checkBoxTippy = New System.Windows.Forms.CheckBox()
    Me.checkBoxGolden = New System.Windows.Forms.CheckBox()
    Me.checkBoxFlowery = New System.Windows.Forms.CheckBox()
    Me.checkBoxOrange = New System.Windows.Forms.CheckBox()
    Me.checkBoxPekoe = New System.Windows.Forms.CheckBox()
    Me.buttonSubmit = New System.Windows.Forms.Button()
    Me.buttonCancel = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    ' 
    ' checkBoxFinest
    ' 
    Me.checkBoxFinest.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.checkBoxFinest.Location = New System.Drawing.Point(8, 8)
    Me.checkBoxFinest.Name = "checkBoxFinest"
    Me.checkBoxFinest.Size = New System.Drawing.Size(72, 24)
    Me.checkBoxFinest.TabIndex = 0
    Me.checkBoxFinest.Text = "Finest"
    Me.checkBoxFinest.UseVisualStyleBackColor = True
    ' 
    ' checkBoxTippy
    ' 
    Me.checkBoxTippy.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.checkBoxTippy.Location = New System.Drawing.Point(8, 32)
    Me.checkBoxTippy.Name = "checkBoxTippy"
    Me.checkBoxTippy.Size = New System.Drawing.Size(72, 24)
    Me.checkBoxTippy.TabIndex = 1
    Me.checkBoxTippy.Text = "Tippy"
    Me.checkBoxTippy.UseVisualStyleBackColor = True
    ' 
    ' checkBoxGolden
    ' 
    Me.checkBoxGolden.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.checkBoxGolden.Location = New System.Drawing.Point(8, 56)
    Me.checkBoxGolden.Name = "checkBoxGolden"
    Me.checkBoxGolden.Size = New System.Drawing.Size(72, 24)
    Me.checkBoxGolden.TabIndex = 2
    Me.checkBoxGolden.Text = "Golden"
    Me.checkBoxGolden.UseVisualStyleBackColor = True
    ' 
    ' checkBoxFlowery
    ' 
    Me.checkBoxFlowery.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.checkBoxFlowery.Location = New System.Drawing.Point(8, 80)
    Me.checkBoxFlowery.Name = "checkBoxFlowery"
    Me.checkBoxFlowery.Size = New System.Drawing.Size(72, 24)
    Me.checkBoxFlowery.TabIndex = 3
    Me.checkBoxFlowery.Text = "Flowery"
    Me.checkBoxFlowery.UseVisualStyleBackColor = True
    ' 
    ' checkBoxOrange
    ' 
    Me.checkBoxOrange.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.checkBoxOrange.Location = New System.Drawing.Point(8, 104)
    Me.checkBoxOrange.Name = "checkBoxOrange"
    Me.checkBoxOrange.Size = New System.Drawing.Size(72, 24)
    Me.checkBoxOrange.TabIndex = 4
    Me.checkBoxOrange.Text = "Orange"
    Me.checkBoxOrange.UseVisualStyleBackColor = True
    ' 
    ' checkBoxPekoe
    ' 
    Me.checkBoxPekoe.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.checkBoxPekoe.Location = New System.Drawing.Point(8, 128)
    Me.checkBoxPekoe.Name = "checkBoxPekoe"
    Me.checkBoxPekoe.Size = New System.Drawing.Size(72, 24)
    Me.checkBoxPekoe.TabIndex = 5
    Me.checkBoxPekoe.Text = "Pekoe"
    Me.checkBoxPekoe.UseVisualStyleBackColor = True
    ' 
    ' buttonSubmit
    ' 
    Me.buttonSubmit.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.buttonSubmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
    Me.buttonSubmit.Location = New System.Drawing.Point(8, 160)
    Me.buttonSubmit.Name = "buttonSubmit"
    Me.buttonSubmit.Size = New System.Drawing.Size(72, 23)
    Me.buttonSubmit.TabIndex = 6
    Me.buttonSubmit.Text = "Submit"
    Me.buttonSubmit.UseVisualStyleBackColor = True
    ' 
    ' buttonCancel
    ' 
    Me.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.buttonCancel.Location = New System.Drawing.Point(8, 184)
    Me.buttonCancel.Name = "buttonCancel"
    Me.buttonCancel.Size = New System.Drawing.Size(72, 23)
    Me.buttonCancel.TabIndex = 7
    Me.buttonCancel.Text = "Cancel"
    Me.buttonCancel.UseVisualStyleBackColor = True
    ' 
    ' TeaGradeControl
    ' 
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Controls.Add(Me.buttonCancel)
    Me.Controls.Add(Me.buttonSubmit)
    Me.Controls.Add(Me.checkBoxPekoe)
    Me.Controls.Add(Me.checkBoxOrange)
    Me.Controls.Add(Me.checkBoxFlowery)
    Me.Controls.Add(Me.checkBoxGolden)
    Me.Controls.Add(Me.checkBoxTippy)
    Me.Controls.Add(Me.checkBoxFinest)
    Me.Name = "TeaGradeControl"
    Me.Size = New System.Drawing.Size(86, 217)
    Me.ResumeLayout(False)
  End Sub
  #End Region

  Private WithEvents checkBoxFinest As System.Windows.Forms.CheckBox
  Private WithEvents checkBoxTippy As System.Windows.Forms.CheckBox
  Private WithEvents checkBoxGolden As System.Windows.Forms.CheckBox
  Private WithEvents checkBoxFlowery As System.Windows.Forms.CheckBox
  Private WithEvents checkBoxOrange As System.Windows.Forms.CheckBox
  Private WithEvents checkBoxPekoe As System.Windows.Forms.CheckBox
  Private WithEvents buttonSubmit As System.Windows.Forms.Button
  Private WithEvents buttonCancel As System.Windows.Forms.Button
End Class
End Namespace
