Namespace ComponentOwl.BetterListView.Samples.VB
  
  Partial Friend NotInheritable Class LabelEditContentControl
  
    ''' <summary>
    '''  Container for components.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing
    
    ''' <summary>
    '''  Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">
    '''  True if managed resources should be disposed; otherwise, false.
    ''' </param>
    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing AndAlso (Not (components) Is Nothing) Then
        components.Dispose()
      End If
      MyBase.Dispose(disposing)
    End Sub
    
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
      Me.listView = New ComponentOwl.BetterListView.BetterListView()
      Me.label1 = New System.Windows.Forms.Label()
      Me.label2 = New System.Windows.Forms.Label()
      CType(Me.listView,System.ComponentModel.ISupportInitialize).BeginInit
      Me.SuspendLayout
      '
      'listView
      '
      Me.listView.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right)
      Me.listView.HideSelectionMode = ComponentOwl.BetterListView.BetterListViewHideSelectionMode.Focus
      Me.listView.Location = New System.Drawing.Point(0, 0)
      Me.listView.Name = "listView"
      Me.listView.Size = New System.Drawing.Size(400, 256)
      Me.listView.TabIndex = 0
      '
      'label1
      '
      Me.label1.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right)
      Me.label1.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.label1.Location = New System.Drawing.Point(0, 272)
      Me.label1.Name = "label1"
      Me.label1.Size = New System.Drawing.Size(400, 23)
      Me.label1.TabIndex = 1
      Me.label1.Text = "Click on selected item/sub-item or press F2 key for label edit"
      '
      'label2
      '
      Me.label2.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right)
      Me.label2.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.label2.Location = New System.Drawing.Point(0, 304)
      Me.label2.Name = "label2"
      Me.label2.Size = New System.Drawing.Size(400, 23)
      Me.label2.TabIndex = 2
      Me.label2.Text = "Use left/right arrow keys to navigate through sub-items"
      '
      'LabelEditContentControl
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.Controls.Add(Me.label2)
      Me.Controls.Add(Me.label1)
      Me.Controls.Add(Me.listView)
      Me.Name = "LabelEditContentControl"
      Me.Size = New System.Drawing.Size(400, 328)
      CType(Me.listView,System.ComponentModel.ISupportInitialize).EndInit
      Me.ResumeLayout(false)
    End Sub
    Private listView As BetterListView
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
  End Class
  
End Namespace
