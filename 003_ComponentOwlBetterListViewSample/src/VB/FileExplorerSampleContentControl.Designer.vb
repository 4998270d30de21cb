Namespace ComponentOwl.BetterListView.Samples.VB
Partial Class FileExplorerSampleContentControl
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

#Region "Windows Form Designer generated code"

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(FileExplorerSampleContentControl))
        Me.folderListView = New FolderListView()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.fileListView = New FileListView()
        Me.radioButtonViewList = New System.Windows.Forms.RadioButton()
        Me.radioButtonViewDetails = New System.Windows.Forms.RadioButton()
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        DirectCast(Me.folderListView, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.fileListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        ' 
        '  folderListView
        ' 
        Me.folderListView.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.folderListView.AutoSizeItemsInDetailsView = True
        Me.folderListView.Location = New System.Drawing.Point(8, 48)
        Me.folderListView.Name = "folderListView"
        Me.folderListView.SelectedDirectory = Nothing
        Me.folderListView.Size = New System.Drawing.Size(256, 464)
        Me.folderListView.TabIndex = 0
        ' 
        '  label1
        ' 
        Me.label1.Location = New System.Drawing.Point(8, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(256, 32)
        Me.label1.TabIndex = 1
        Me.label1.Text = "FolderListView as BetterListView"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        ' 
        '  label2
        ' 
        Me.label2.Location = New System.Drawing.Point(272, 8)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(224, 32)
        Me.label2.TabIndex = 2
        Me.label2.Text = "FileListView as BetterListView"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        ' 
        '  fileListView
        ' 
        Me.fileListView.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.fileListView.Location = New System.Drawing.Point(272, 48)
        Me.fileListView.Name = "fileListView"
        Me.fileListView.Size = New System.Drawing.Size(480, 464)
        Me.fileListView.TabIndex = 3
        ' 
        '  radioButtonViewList
        ' 
        Me.radioButtonViewList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.radioButtonViewList.Appearance = System.Windows.Forms.Appearance.Button
        Me.radioButtonViewList.Image = (DirectCast(resources.GetObject("radioButtonViewList.Image"), System.Drawing.Image))
        Me.radioButtonViewList.Location = New System.Drawing.Point(720, 8)
        Me.radioButtonViewList.Name = "radioButtonViewList"
        Me.radioButtonViewList.Size = New System.Drawing.Size(32, 32)
        Me.radioButtonViewList.TabIndex = 7
        Me.radioButtonViewList.TabStop = True
        Me.toolTip.SetToolTip(Me.radioButtonViewList, "List view")
        Me.radioButtonViewList.UseVisualStyleBackColor = True
        AddHandler Me.radioButtonViewList.Click, New System.EventHandler(AddressOf Me.RadioButtonViewListOnClick)
        ' 
        '  radioButtonViewDetails
        ' 
        Me.radioButtonViewDetails.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.radioButtonViewDetails.Appearance = System.Windows.Forms.Appearance.Button
        Me.radioButtonViewDetails.Image = (DirectCast(resources.GetObject("radioButtonViewDetails.Image"), System.Drawing.Image))
        Me.radioButtonViewDetails.Location = New System.Drawing.Point(680, 8)
        Me.radioButtonViewDetails.Name = "radioButtonViewDetails"
        Me.radioButtonViewDetails.Size = New System.Drawing.Size(32, 32)
        Me.radioButtonViewDetails.TabIndex = 6
        Me.radioButtonViewDetails.TabStop = True
        Me.toolTip.SetToolTip(Me.radioButtonViewDetails, "Detailed view")
        Me.radioButtonViewDetails.UseVisualStyleBackColor = True
        AddHandler Me.radioButtonViewDetails.Click, New System.EventHandler(AddressOf Me.RadioButtonViewDetailsOnClick)
        ' 
        '  FileExplorerSampleContentControl
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.radioButtonViewList)
        Me.Controls.Add(Me.radioButtonViewDetails)
        Me.Controls.Add(Me.fileListView)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.folderListView)
        Me.Name = "FileExplorerSampleContentControl"
        Me.Size = New System.Drawing.Size(760, 520)
        DirectCast(Me.folderListView, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.fileListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
    Private folderListView As FolderListView
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private fileListView As FileListView
    Private WithEvents radioButtonViewList As System.Windows.Forms.RadioButton
    Private WithEvents radioButtonViewDetails As System.Windows.Forms.RadioButton
    Private toolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
