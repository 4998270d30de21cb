Namespace ComponentOwl.BetterListView.Samples.VB

  Partial Friend NotInheritable Class EmbeddedControlSampleContentControl

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing AndAlso (Not (components) Is Nothing) Then
        components.Dispose()
      End If
      MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
      Me.listView = New ComponentOwl.BetterListView.BetterListView()
      Me.label1 = New System.Windows.Forms.Label()
      CType(Me.listView,System.ComponentModel.ISupportInitialize).BeginInit
      Me.SuspendLayout
      '
      'listView
      '
      Me.listView.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right)
      Me.listView.Location = New System.Drawing.Point(0, 0)
      Me.listView.Name = "listView"
      Me.listView.Size = New System.Drawing.Size(512, 320)
      Me.listView.TabIndex = 0
      '
      'label1
      '
      Me.label1.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right)
      Me.label1.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.label1.Location = New System.Drawing.Point(0, 334)
      Me.label1.Name = "label1"
      Me.label1.Size = New System.Drawing.Size(512, 23)
      Me.label1.TabIndex = 1
      Me.label1.Text = "Click on a selected sub-item or press F2 key to edit its grade, origin or date"
      '
      'EmbeddedControlSampleContentControl
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.Controls.Add(Me.label1)
      Me.Controls.Add(Me.listView)
      Me.Name = "EmbeddedControlSampleContentControl"
      Me.Size = New System.Drawing.Size(512, 360)
      CType(Me.listView,System.ComponentModel.ISupportInitialize).EndInit
      Me.ResumeLayout(false)
    End Sub
    Private listView As BetterListView
    Private label1 As System.Windows.Forms.Label
  End Class

End Namespace
