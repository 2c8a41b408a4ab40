Partial Class UActivityUIS
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents picPage As System.Windows.Forms.PictureBox
    Friend WithEvents pnlHideRight As System.Windows.Forms.Panel
    Friend WithEvents pnlHideRightTitleBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlHideRightTitle As System.Windows.Forms.Panel
    Friend WithEvents splRight As System.Windows.Forms.Splitter
    Friend WithEvents picShowSettings As System.Windows.Forms.PictureBox
    Friend WithEvents tipToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents pnlFiles As System.Windows.Forms.Panel
    Friend WithEvents pnlFilesLeftBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlFilesLeft As System.Windows.Forms.Panel
    Friend WithEvents imgToolbars As System.Windows.Forms.ImageList
    Friend WithEvents pnlFilesLeftToolbarStage As System.Windows.Forms.Panel
    Friend WithEvents pnlLine1 As System.Windows.Forms.Panel
    Friend WithEvents PropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picHideSettings As System.Windows.Forms.PictureBox
    Friend WithEvents pnlArrowStage As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents tbrSettings As System.Windows.Forms.ToolBar
    Friend WithEvents btnToolbarExpandAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarCollapseAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lstSentenceCollections As System.Windows.Forms.ListBox
    Friend WithEvents btnToolbarOpenSentenceCollectionsFolder As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarRefreshSentenceCollections As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarSentenceCollectionsEditor As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSentenceCollections As System.Windows.Forms.ToolBar

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UActivityUIS))
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlFiles = New System.Windows.Forms.Panel
        Me.pnlFilesLeft = New System.Windows.Forms.Panel
        Me.pnlFilesLeftBorder = New System.Windows.Forms.Panel
        Me.pnlFilesLeftToolbarStage = New System.Windows.Forms.Panel
        Me.lstSentenceCollections = New System.Windows.Forms.ListBox
        Me.pnlLine1 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbrSentenceCollections = New System.Windows.Forms.ToolBar
        Me.btnToolbarOpenSentenceCollectionsFolder = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarRefreshSentenceCollections = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarSentenceCollectionsEditor = New System.Windows.Forms.ToolBarButton
        Me.imgToolbars = New System.Windows.Forms.ImageList(Me.components)
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.PropertyGrid = New System.Windows.Forms.PropertyGrid
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblSettings = New System.Windows.Forms.Label
        Me.tbrSettings = New System.Windows.Forms.ToolBar
        Me.btnToolbarCollapseAll = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarExpandAll = New System.Windows.Forms.ToolBarButton
        Me.pnlArrowStage = New System.Windows.Forms.Panel
        Me.picHideSettings = New System.Windows.Forms.PictureBox
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.picPage = New System.Windows.Forms.PictureBox
        Me.splRight = New System.Windows.Forms.Splitter
        Me.pnlHideRight = New System.Windows.Forms.Panel
        Me.pnlHideRightTitleBorder = New System.Windows.Forms.Panel
        Me.picShowSettings = New System.Windows.Forms.PictureBox
        Me.pnlHideRightTitle = New System.Windows.Forms.Panel
        Me.tipToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.pnlRight.SuspendLayout()
        Me.pnlFiles.SuspendLayout()
        Me.pnlFilesLeft.SuspendLayout()
        Me.pnlFilesLeftBorder.SuspendLayout()
        Me.pnlFilesLeftToolbarStage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlArrowStage.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlHideRight.SuspendLayout()
        Me.pnlHideRightTitleBorder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.pnlFiles)
        Me.pnlRight.Controls.Add(Me.splHorizontal)
        Me.pnlRight.Controls.Add(Me.pnlSettings)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.DockPadding.Right = 1
        Me.pnlRight.Location = New System.Drawing.Point(275, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(344, 544)
        Me.pnlRight.TabIndex = 0
        '
        'pnlFiles
        '
        Me.pnlFiles.Controls.Add(Me.pnlFilesLeft)
        Me.pnlFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFiles.Location = New System.Drawing.Point(0, 261)
        Me.pnlFiles.Name = "pnlFiles"
        Me.pnlFiles.Size = New System.Drawing.Size(343, 283)
        Me.pnlFiles.TabIndex = 8
        '
        'pnlFilesLeft
        '
        Me.pnlFilesLeft.Controls.Add(Me.pnlFilesLeftBorder)
        Me.pnlFilesLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlFilesLeft.Name = "pnlFilesLeft"
        Me.pnlFilesLeft.Size = New System.Drawing.Size(343, 283)
        Me.pnlFilesLeft.TabIndex = 5
        '
        'pnlFilesLeftBorder
        '
        Me.pnlFilesLeftBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlFilesLeftBorder.Controls.Add(Me.pnlFilesLeftToolbarStage)
        Me.pnlFilesLeftBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesLeftBorder.DockPadding.All = 1
        Me.pnlFilesLeftBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlFilesLeftBorder.Name = "pnlFilesLeftBorder"
        Me.pnlFilesLeftBorder.Size = New System.Drawing.Size(343, 283)
        Me.pnlFilesLeftBorder.TabIndex = 0
        '
        'pnlFilesLeftToolbarStage
        '
        Me.pnlFilesLeftToolbarStage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFilesLeftToolbarStage.Controls.Add(Me.lstSentenceCollections)
        Me.pnlFilesLeftToolbarStage.Controls.Add(Me.pnlLine1)
        Me.pnlFilesLeftToolbarStage.Controls.Add(Me.Panel1)
        Me.pnlFilesLeftToolbarStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesLeftToolbarStage.Location = New System.Drawing.Point(1, 1)
        Me.pnlFilesLeftToolbarStage.Name = "pnlFilesLeftToolbarStage"
        Me.pnlFilesLeftToolbarStage.Size = New System.Drawing.Size(341, 281)
        Me.pnlFilesLeftToolbarStage.TabIndex = 5
        '
        'lstSentenceCollections
        '
        Me.lstSentenceCollections.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lstSentenceCollections.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstSentenceCollections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSentenceCollections.IntegralHeight = False
        Me.lstSentenceCollections.Location = New System.Drawing.Point(0, 25)
        Me.lstSentenceCollections.Name = "lstSentenceCollections"
        Me.lstSentenceCollections.Size = New System.Drawing.Size(341, 256)
        Me.lstSentenceCollections.Sorted = True
        Me.lstSentenceCollections.TabIndex = 1
        '
        'pnlLine1
        '
        Me.pnlLine1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLine1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLine1.Location = New System.Drawing.Point(0, 24)
        Me.pnlLine1.Name = "pnlLine1"
        Me.pnlLine1.Size = New System.Drawing.Size(341, 1)
        Me.pnlLine1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.tbrSentenceCollections)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(341, 24)
        Me.Panel1.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Sentence Collections"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbrSentenceCollections
        '
        Me.tbrSentenceCollections.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbrSentenceCollections.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrSentenceCollections.AutoSize = False
        Me.tbrSentenceCollections.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnToolbarOpenSentenceCollectionsFolder, Me.btnToolbarRefreshSentenceCollections, Me.btnToolbarSentenceCollectionsEditor})
        Me.tbrSentenceCollections.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrSentenceCollections.Divider = False
        Me.tbrSentenceCollections.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrSentenceCollections.DropDownArrows = True
        Me.tbrSentenceCollections.ImageList = Me.imgToolbars
        Me.tbrSentenceCollections.Location = New System.Drawing.Point(294, 1)
        Me.tbrSentenceCollections.Name = "tbrSentenceCollections"
        Me.tbrSentenceCollections.ShowToolTips = True
        Me.tbrSentenceCollections.Size = New System.Drawing.Size(46, 25)
        Me.tbrSentenceCollections.TabIndex = 8
        '
        'btnToolbarOpenSentenceCollectionsFolder
        '
        Me.btnToolbarOpenSentenceCollectionsFolder.ImageIndex = 2
        Me.btnToolbarOpenSentenceCollectionsFolder.ToolTipText = "Open Sentence Collections Folder"
        '
        'btnToolbarRefreshSentenceCollections
        '
        Me.btnToolbarRefreshSentenceCollections.ImageIndex = 3
        Me.btnToolbarRefreshSentenceCollections.ToolTipText = "Refresh Sentence Collections"
        Me.btnToolbarRefreshSentenceCollections.Visible = False
        '
        'btnToolbarSentenceCollectionsEditor
        '
        Me.btnToolbarSentenceCollectionsEditor.ImageIndex = 4
        Me.btnToolbarSentenceCollectionsEditor.ToolTipText = "Sentence Collection Editor"
        '
        'imgToolbars
        '
        Me.imgToolbars.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imgToolbars.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgToolbars.ImageStream = CType(resources.GetObject("imgToolbars.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbars.TransparentColor = System.Drawing.Color.Magenta
        '
        'splHorizontal
        '
        Me.splHorizontal.BackColor = System.Drawing.SystemColors.Control
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Top
        Me.splHorizontal.Location = New System.Drawing.Point(0, 256)
        Me.splHorizontal.MinExtra = 100
        Me.splHorizontal.MinSize = 150
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(343, 5)
        Me.splHorizontal.TabIndex = 5
        Me.splHorizontal.TabStop = False
        '
        'pnlSettings
        '
        Me.pnlSettings.Controls.Add(Me.PropertyGrid)
        Me.pnlSettings.Controls.Add(Me.Panel4)
        Me.pnlSettings.Controls.Add(Me.pnlArrowStage)
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSettings.Location = New System.Drawing.Point(0, 0)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(343, 256)
        Me.pnlSettings.TabIndex = 7
        '
        'PropertyGrid
        '
        Me.PropertyGrid.CommandsVisibleIfAvailable = True
        Me.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid.LargeButtons = False
        Me.PropertyGrid.LineColor = System.Drawing.SystemColors.Control
        Me.PropertyGrid.Location = New System.Drawing.Point(0, 41)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.PropertyGrid.Size = New System.Drawing.Size(343, 215)
        Me.PropertyGrid.TabIndex = 13
        Me.PropertyGrid.Text = "PropertyGrid1"
        Me.PropertyGrid.ToolbarVisible = False
        Me.PropertyGrid.ViewBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PropertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel4.Controls.Add(Me.Panel3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.DockPadding.Left = 1
        Me.Panel4.DockPadding.Right = 1
        Me.Panel4.DockPadding.Top = 1
        Me.Panel4.Location = New System.Drawing.Point(0, 16)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(343, 25)
        Me.Panel4.TabIndex = 19
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.lblSettings)
        Me.Panel3.Controls.Add(Me.tbrSettings)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(1, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(341, 24)
        Me.Panel3.TabIndex = 19
        '
        'lblSettings
        '
        Me.lblSettings.AutoSize = True
        Me.lblSettings.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettings.Location = New System.Drawing.Point(0, 4)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(43, 16)
        Me.lblSettings.TabIndex = 8
        Me.lblSettings.Text = "Options"
        Me.lblSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbrSettings
        '
        Me.tbrSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbrSettings.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrSettings.AutoSize = False
        Me.tbrSettings.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnToolbarCollapseAll, Me.btnToolbarExpandAll})
        Me.tbrSettings.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrSettings.Divider = False
        Me.tbrSettings.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrSettings.DropDownArrows = True
        Me.tbrSettings.ImageList = Me.imgToolbars
        Me.tbrSettings.Location = New System.Drawing.Point(294, 1)
        Me.tbrSettings.Name = "tbrSettings"
        Me.tbrSettings.ShowToolTips = True
        Me.tbrSettings.Size = New System.Drawing.Size(48, 25)
        Me.tbrSettings.TabIndex = 10
        '
        'btnToolbarCollapseAll
        '
        Me.btnToolbarCollapseAll.ImageIndex = 0
        Me.btnToolbarCollapseAll.ToolTipText = "Collapse All Items"
        '
        'btnToolbarExpandAll
        '
        Me.btnToolbarExpandAll.ImageIndex = 1
        Me.btnToolbarExpandAll.Tag = "Expand All"
        Me.btnToolbarExpandAll.ToolTipText = "Expand All Items"
        '
        'pnlArrowStage
        '
        Me.pnlArrowStage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlArrowStage.Controls.Add(Me.picHideSettings)
        Me.pnlArrowStage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlArrowStage.Location = New System.Drawing.Point(0, 0)
        Me.pnlArrowStage.Name = "pnlArrowStage"
        Me.pnlArrowStage.Size = New System.Drawing.Size(343, 16)
        Me.pnlArrowStage.TabIndex = 14
        '
        'picHideSettings
        '
        Me.picHideSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picHideSettings.Dock = System.Windows.Forms.DockStyle.Left
        Me.picHideSettings.Image = CType(resources.GetObject("picHideSettings.Image"), System.Drawing.Image)
        Me.picHideSettings.Location = New System.Drawing.Point(0, 0)
        Me.picHideSettings.Name = "picHideSettings"
        Me.picHideSettings.Size = New System.Drawing.Size(29, 16)
        Me.picHideSettings.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picHideSettings.TabIndex = 0
        Me.picHideSettings.TabStop = False
        Me.tipToolTips.SetToolTip(Me.picHideSettings, "Hide Options Pane")
        '
        'pnlLeft
        '
        Me.pnlLeft.AutoScroll = True
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLeft.Controls.Add(Me.picPage)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(269, 544)
        Me.pnlLeft.TabIndex = 1
        '
        'picPage
        '
        Me.picPage.BackColor = System.Drawing.Color.White
        Me.picPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPage.Location = New System.Drawing.Point(10, 10)
        Me.picPage.Name = "picPage"
        Me.picPage.Size = New System.Drawing.Size(390, 478)
        Me.picPage.TabIndex = 0
        Me.picPage.TabStop = False
        Me.picPage.Visible = False
        '
        'splRight
        '
        Me.splRight.BackColor = System.Drawing.SystemColors.Control
        Me.splRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.splRight.Location = New System.Drawing.Point(270, 0)
        Me.splRight.MinExtra = 200
        Me.splRight.MinSize = 260
        Me.splRight.Name = "splRight"
        Me.splRight.Size = New System.Drawing.Size(5, 544)
        Me.splRight.TabIndex = 2
        Me.splRight.TabStop = False
        '
        'pnlHideRight
        '
        Me.pnlHideRight.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHideRight.Controls.Add(Me.pnlHideRightTitleBorder)
        Me.pnlHideRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlHideRight.DockPadding.Left = 1
        Me.pnlHideRight.DockPadding.Right = 1
        Me.pnlHideRight.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlHideRight.Location = New System.Drawing.Point(619, 0)
        Me.pnlHideRight.Name = "pnlHideRight"
        Me.pnlHideRight.Size = New System.Drawing.Size(21, 544)
        Me.pnlHideRight.TabIndex = 15
        Me.pnlHideRight.Visible = False
        '
        'pnlHideRightTitleBorder
        '
        Me.pnlHideRightTitleBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlHideRightTitleBorder.Controls.Add(Me.picShowSettings)
        Me.pnlHideRightTitleBorder.Controls.Add(Me.pnlHideRightTitle)
        Me.pnlHideRightTitleBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHideRightTitleBorder.DockPadding.Bottom = 1
        Me.pnlHideRightTitleBorder.DockPadding.Left = 1
        Me.pnlHideRightTitleBorder.DockPadding.Right = 1
        Me.pnlHideRightTitleBorder.DockPadding.Top = 1
        Me.pnlHideRightTitleBorder.Location = New System.Drawing.Point(1, 0)
        Me.pnlHideRightTitleBorder.Name = "pnlHideRightTitleBorder"
        Me.pnlHideRightTitleBorder.Size = New System.Drawing.Size(19, 100)
        Me.pnlHideRightTitleBorder.TabIndex = 0
        '
        'picShowSettings
        '
        Me.picShowSettings.BackColor = System.Drawing.SystemColors.Control
        Me.picShowSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picShowSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.picShowSettings.Image = CType(resources.GetObject("picShowSettings.Image"), System.Drawing.Image)
        Me.picShowSettings.Location = New System.Drawing.Point(1, 1)
        Me.picShowSettings.Name = "picShowSettings"
        Me.picShowSettings.Size = New System.Drawing.Size(17, 40)
        Me.picShowSettings.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picShowSettings.TabIndex = 8
        Me.picShowSettings.TabStop = False
        Me.tipToolTips.SetToolTip(Me.picShowSettings, "Show Options Pane")
        '
        'pnlHideRightTitle
        '
        Me.pnlHideRightTitle.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHideRightTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHideRightTitle.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlHideRightTitle.Location = New System.Drawing.Point(1, 1)
        Me.pnlHideRightTitle.Name = "pnlHideRightTitle"
        Me.pnlHideRightTitle.Size = New System.Drawing.Size(17, 98)
        Me.pnlHideRightTitle.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(269, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1, 544)
        Me.Panel5.TabIndex = 16
        '
        'UActivityUIS
        '
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.splRight)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlHideRight)
        Me.Name = "UActivityUIS"
        Me.Size = New System.Drawing.Size(640, 544)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlFiles.ResumeLayout(False)
        Me.pnlFilesLeft.ResumeLayout(False)
        Me.pnlFilesLeftBorder.ResumeLayout(False)
        Me.pnlFilesLeftToolbarStage.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlSettings.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlArrowStage.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlHideRight.ResumeLayout(False)
        Me.pnlHideRightTitleBorder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
