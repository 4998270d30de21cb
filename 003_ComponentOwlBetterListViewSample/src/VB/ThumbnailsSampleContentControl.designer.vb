Namespace ComponentOwl.BetterListView.Samples.VB
Partial Class ThumbnailsSampleContentControl
	''' <summary> 
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Component Designer generated code"

	Private Sub InitializeComponent()
		Me.listView = New BetterListView()
		Me.label1 = New System.Windows.Forms.Label()
		DirectCast(Me.listView, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' listView
		' 
		Me.listView.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right)
		Me.listView.Location = New System.Drawing.Point(0, 0)
		Me.listView.Name = "listView"
		Me.listView.Size = New System.Drawing.Size(256, 256)
		Me.listView.TabIndex = 0
		' 
		' label1
		' 
		Me.label1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.label1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.label1.Location = New System.Drawing.Point(0, 264)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(256, 23)
		Me.label1.TabIndex = 1
		Me.label1.Text = "Use Control+Wheel to scale thumbnails"
		' 
		' ThumbnailsSampleContentControl
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.listView)
		Me.Name = "ThumbnailsSampleContentControl"
		Me.Size = New System.Drawing.Size(256, 288)
		DirectCast(Me.listView, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	#End Region

	Private listView As BetterListView
	Private label1 As System.Windows.Forms.Label
End Class
End Namespace
