Partial Class FWorkspace
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents imglstToolBar As System.Windows.Forms.ImageList
    Friend WithEvents pnlTabBase As System.Windows.Forms.Panel
    Friend WithEvents tabWorkspace As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents picAnswerKeyImage As System.Windows.Forms.PictureBox
    Friend WithEvents picHeaderDefaultImage As System.Windows.Forms.PictureBox
    Friend WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents DotNetBarManager As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents pnlHideLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlHideLeftTitleBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlHideLeftTitle As System.Windows.Forms.Panel
    Friend WithEvents tipToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents imglstTreeView As System.Windows.Forms.ImageList
    Friend WithEvents picShowActivities As System.Windows.Forms.PictureBox
    Friend WithEvents splLeft As System.Windows.Forms.Splitter
    Friend WithEvents imgActivitiesToolbar As System.Windows.Forms.ImageList
    Friend WithEvents trviewActivities As System.Windows.Forms.TreeView
    Friend WithEvents pnlArrowStage As System.Windows.Forms.Panel
    Friend WithEvents pnlTreeBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlToolbarStage As System.Windows.Forms.Panel
    Friend WithEvents pnlLine2 As System.Windows.Forms.Panel
    Friend WithEvents lblActivities As System.Windows.Forms.Label
    Friend WithEvents picHideActivities As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tbrActivities As System.Windows.Forms.ToolBar
    Friend WithEvents btnToolbarExpandAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarCollapseAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents imgToolbarLarge As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FWorkspace))
        Me.imglstToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlTabBase = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.tabWorkspace = New Crownwood.DotNetMagic.Controls.TabControl
        Me.splLeft = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.pnlTreeBorder = New System.Windows.Forms.Panel
        Me.pnlToolbarStage = New System.Windows.Forms.Panel
        Me.trviewActivities = New System.Windows.Forms.TreeView
        Me.imglstTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlLine2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblActivities = New System.Windows.Forms.Label
        Me.tbrActivities = New System.Windows.Forms.ToolBar
        Me.btnToolbarCollapseAll = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarExpandAll = New System.Windows.Forms.ToolBarButton
        Me.imgActivitiesToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlArrowStage = New System.Windows.Forms.Panel
        Me.picHideActivities = New System.Windows.Forms.PictureBox
        Me.pnlHideLeft = New System.Windows.Forms.Panel
        Me.pnlHideLeftTitleBorder = New System.Windows.Forms.Panel
        Me.picShowActivities = New System.Windows.Forms.PictureBox
        Me.pnlHideLeftTitle = New System.Windows.Forms.Panel
        Me.picAnswerKeyImage = New System.Windows.Forms.PictureBox
        Me.picHeaderDefaultImage = New System.Windows.Forms.PictureBox
        Me.DotNetBarManager = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite
        Me.barLeftDockSite = New DevComponents.DotNetBar.DockSite
        Me.barRightDockSite = New DevComponents.DotNetBar.DockSite
        Me.barTopDockSite = New DevComponents.DotNetBar.DockSite
        Me.tipToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgToolbarLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlTabBase.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlTreeBorder.SuspendLayout()
        Me.pnlToolbarStage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlArrowStage.SuspendLayout()
        Me.pnlHideLeft.SuspendLayout()
        Me.pnlHideLeftTitleBorder.SuspendLayout()
        Me.SuspendLayout()
        '
        'imglstToolBar
        '
        Me.imglstToolBar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imglstToolBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstToolBar.ImageStream = CType(resources.GetObject("imglstToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstToolBar.TransparentColor = System.Drawing.Color.Magenta
        '
        'pnlTabBase
        '
        Me.pnlTabBase.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTabBase.Controls.Add(Me.Panel2)
        Me.pnlTabBase.Controls.Add(Me.tabWorkspace)
        Me.pnlTabBase.Controls.Add(Me.splLeft)
        Me.pnlTabBase.Controls.Add(Me.pnlLeft)
        Me.pnlTabBase.Controls.Add(Me.pnlHideLeft)
        Me.pnlTabBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTabBase.Location = New System.Drawing.Point(0, 0)
        Me.pnlTabBase.Name = "pnlTabBase"
        Me.pnlTabBase.Size = New System.Drawing.Size(1284, 966)
        Me.pnlTabBase.TabIndex = 20
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(209, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1, 966)
        Me.Panel2.TabIndex = 1
        '
        'tabWorkspace
        '
        Me.tabWorkspace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabWorkspace.Location = New System.Drawing.Point(209, 0)
        Me.tabWorkspace.Multiline = True
        Me.tabWorkspace.Name = "tabWorkspace"
        Me.tabWorkspace.OfficeDockSides = False
        Me.tabWorkspace.PositionTop = True
        Me.tabWorkspace.ShowClose = True
        Me.tabWorkspace.Size = New System.Drawing.Size(1075, 966)
        Me.tabWorkspace.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE
        Me.tabWorkspace.TabIndex = 2
        Me.tabWorkspace.TextTips = True
        '
        'splLeft
        '
        Me.splLeft.BackColor = System.Drawing.SystemColors.Control
        Me.splLeft.Location = New System.Drawing.Point(204, 0)
        Me.splLeft.MinExtra = 0
        Me.splLeft.MinSize = 115
        Me.splLeft.Name = "splLeft"
        Me.splLeft.Size = New System.Drawing.Size(5, 966)
        Me.splLeft.TabIndex = 0
        Me.splLeft.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.Controls.Add(Me.pnlTreeBorder)
        Me.pnlLeft.Controls.Add(Me.pnlArrowStage)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.DockPadding.Left = 1
        Me.pnlLeft.DockPadding.Top = 1
        Me.pnlLeft.Location = New System.Drawing.Point(21, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(183, 966)
        Me.pnlLeft.TabIndex = 23
        '
        'pnlTreeBorder
        '
        Me.pnlTreeBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlTreeBorder.Controls.Add(Me.pnlToolbarStage)
        Me.pnlTreeBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTreeBorder.DockPadding.All = 1
        Me.pnlTreeBorder.Location = New System.Drawing.Point(1, 16)
        Me.pnlTreeBorder.Name = "pnlTreeBorder"
        Me.pnlTreeBorder.Size = New System.Drawing.Size(182, 950)
        Me.pnlTreeBorder.TabIndex = 21
        '
        'pnlToolbarStage
        '
        Me.pnlToolbarStage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlToolbarStage.Controls.Add(Me.trviewActivities)
        Me.pnlToolbarStage.Controls.Add(Me.pnlLine2)
        Me.pnlToolbarStage.Controls.Add(Me.Panel1)
        Me.pnlToolbarStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlToolbarStage.Location = New System.Drawing.Point(1, 1)
        Me.pnlToolbarStage.Name = "pnlToolbarStage"
        Me.pnlToolbarStage.Size = New System.Drawing.Size(180, 948)
        Me.pnlToolbarStage.TabIndex = 26
        '
        'trviewActivities
        '
        Me.trviewActivities.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.trviewActivities.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trviewActivities.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trviewActivities.ImageIndex = 1
        Me.trviewActivities.ImageList = Me.imglstTreeView
        Me.trviewActivities.Location = New System.Drawing.Point(0, 25)
        Me.trviewActivities.Name = "trviewActivities"
        Me.trviewActivities.SelectedImageIndex = 1
        Me.trviewActivities.Size = New System.Drawing.Size(180, 923)
        Me.trviewActivities.Sorted = True
        Me.trviewActivities.TabIndex = 1
        '
        'imglstTreeView
        '
        Me.imglstTreeView.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imglstTreeView.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglstTreeView.ImageStream = CType(resources.GetObject("imglstTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstTreeView.TransparentColor = System.Drawing.Color.Magenta
        '
        'pnlLine2
        '
        Me.pnlLine2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLine2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLine2.Location = New System.Drawing.Point(0, 24)
        Me.pnlLine2.Name = "pnlLine2"
        Me.pnlLine2.Size = New System.Drawing.Size(180, 1)
        Me.pnlLine2.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblActivities)
        Me.Panel1.Controls.Add(Me.tbrActivities)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(180, 24)
        Me.Panel1.TabIndex = 0
        '
        'lblActivities
        '
        Me.lblActivities.AutoSize = True
        Me.lblActivities.Location = New System.Drawing.Point(0, 4)
        Me.lblActivities.Name = "lblActivities"
        Me.lblActivities.Size = New System.Drawing.Size(64, 16)
        Me.lblActivities.TabIndex = 0
        Me.lblActivities.Text = "Worksheets"
        Me.lblActivities.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbrActivities
        '
        Me.tbrActivities.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbrActivities.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrActivities.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnToolbarCollapseAll, Me.btnToolbarExpandAll})
        Me.tbrActivities.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrActivities.Divider = False
        Me.tbrActivities.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrActivities.DropDownArrows = True
        Me.tbrActivities.ImageList = Me.imgActivitiesToolbar
        Me.tbrActivities.Location = New System.Drawing.Point(133, 1)
        Me.tbrActivities.Name = "tbrActivities"
        Me.tbrActivities.ShowToolTips = True
        Me.tbrActivities.Size = New System.Drawing.Size(48, 26)
        Me.tbrActivities.TabIndex = 1
        '
        'btnToolbarCollapseAll
        '
        Me.btnToolbarCollapseAll.ImageIndex = 1
        Me.btnToolbarCollapseAll.ToolTipText = "Collapse All Items"
        '
        'btnToolbarExpandAll
        '
        Me.btnToolbarExpandAll.ImageIndex = 0
        Me.btnToolbarExpandAll.ToolTipText = "Expand All Items"
        '
        'imgActivitiesToolbar
        '
        Me.imgActivitiesToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imgActivitiesToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgActivitiesToolbar.ImageStream = CType(resources.GetObject("imgActivitiesToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgActivitiesToolbar.TransparentColor = System.Drawing.Color.Magenta
        '
        'pnlArrowStage
        '
        Me.pnlArrowStage.Controls.Add(Me.picHideActivities)
        Me.pnlArrowStage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlArrowStage.Location = New System.Drawing.Point(1, 1)
        Me.pnlArrowStage.Name = "pnlArrowStage"
        Me.pnlArrowStage.Size = New System.Drawing.Size(182, 15)
        Me.pnlArrowStage.TabIndex = 0
        '
        'picHideActivities
        '
        Me.picHideActivities.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picHideActivities.Dock = System.Windows.Forms.DockStyle.Right
        Me.picHideActivities.Image = CType(resources.GetObject("picHideActivities.Image"), System.Drawing.Image)
        Me.picHideActivities.Location = New System.Drawing.Point(153, 0)
        Me.picHideActivities.Name = "picHideActivities"
        Me.picHideActivities.Size = New System.Drawing.Size(29, 15)
        Me.picHideActivities.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picHideActivities.TabIndex = 1
        Me.picHideActivities.TabStop = False
        Me.tipToolTips.SetToolTip(Me.picHideActivities, "Hide Worksheets Pane")
        '
        'pnlHideLeft
        '
        Me.pnlHideLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHideLeft.Controls.Add(Me.pnlHideLeftTitleBorder)
        Me.pnlHideLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlHideLeft.DockPadding.Left = 1
        Me.pnlHideLeft.DockPadding.Right = 1
        Me.pnlHideLeft.DockPadding.Top = 1
        Me.pnlHideLeft.ForeColor = System.Drawing.SystemColors.Desktop
        Me.pnlHideLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlHideLeft.Name = "pnlHideLeft"
        Me.pnlHideLeft.Size = New System.Drawing.Size(21, 966)
        Me.pnlHideLeft.TabIndex = 22
        Me.pnlHideLeft.Visible = False
        '
        'pnlHideLeftTitleBorder
        '
        Me.pnlHideLeftTitleBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlHideLeftTitleBorder.Controls.Add(Me.picShowActivities)
        Me.pnlHideLeftTitleBorder.Controls.Add(Me.pnlHideLeftTitle)
        Me.pnlHideLeftTitleBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHideLeftTitleBorder.DockPadding.All = 1
        Me.pnlHideLeftTitleBorder.Location = New System.Drawing.Point(1, 1)
        Me.pnlHideLeftTitleBorder.Name = "pnlHideLeftTitleBorder"
        Me.pnlHideLeftTitleBorder.Size = New System.Drawing.Size(19, 110)
        Me.pnlHideLeftTitleBorder.TabIndex = 0
        '
        'picShowActivities
        '
        Me.picShowActivities.BackColor = System.Drawing.SystemColors.Control
        Me.picShowActivities.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picShowActivities.Dock = System.Windows.Forms.DockStyle.Top
        Me.picShowActivities.Image = CType(resources.GetObject("picShowActivities.Image"), System.Drawing.Image)
        Me.picShowActivities.Location = New System.Drawing.Point(1, 1)
        Me.picShowActivities.Name = "picShowActivities"
        Me.picShowActivities.Size = New System.Drawing.Size(17, 35)
        Me.picShowActivities.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picShowActivities.TabIndex = 8
        Me.picShowActivities.TabStop = False
        Me.tipToolTips.SetToolTip(Me.picShowActivities, "Show Worksheets Pane")
        '
        'pnlHideLeftTitle
        '
        Me.pnlHideLeftTitle.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHideLeftTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHideLeftTitle.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlHideLeftTitle.Location = New System.Drawing.Point(1, 1)
        Me.pnlHideLeftTitle.Name = "pnlHideLeftTitle"
        Me.pnlHideLeftTitle.Size = New System.Drawing.Size(17, 108)
        Me.pnlHideLeftTitle.TabIndex = 0
        '
        'picAnswerKeyImage
        '
        Me.picAnswerKeyImage.Image = CType(resources.GetObject("picAnswerKeyImage.Image"), System.Drawing.Image)
        Me.picAnswerKeyImage.Location = New System.Drawing.Point(575, 579)
        Me.picAnswerKeyImage.Name = "picAnswerKeyImage"
        Me.picAnswerKeyImage.Size = New System.Drawing.Size(70, 70)
        Me.picAnswerKeyImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picAnswerKeyImage.TabIndex = 3
        Me.picAnswerKeyImage.TabStop = False
        Me.picAnswerKeyImage.Visible = False
        '
        'picHeaderDefaultImage
        '
        Me.picHeaderDefaultImage.Image = CType(resources.GetObject("picHeaderDefaultImage.Image"), System.Drawing.Image)
        Me.picHeaderDefaultImage.Location = New System.Drawing.Point(649, 519)
        Me.picHeaderDefaultImage.Name = "picHeaderDefaultImage"
        Me.picHeaderDefaultImage.Size = New System.Drawing.Size(58, 44)
        Me.picHeaderDefaultImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picHeaderDefaultImage.TabIndex = 3
        Me.picHeaderDefaultImage.TabStop = False
        Me.picHeaderDefaultImage.Visible = False
        '
        'DotNetBarManager
        '
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType(System.Windows.Forms.Keys.F1, DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType(System.Windows.Forms.Keys.Delete, DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.AutoDispatchShortcuts.Add(CType(System.Windows.Forms.Keys.Insert, DevComponents.DotNetBar.eShortcut))
        Me.DotNetBarManager.BottomDockSite = Me.barBottomDockSite
        Me.DotNetBarManager.DefinitionName = ""
        Me.DotNetBarManager.LeftDockSite = Me.barLeftDockSite
        Me.DotNetBarManager.ParentForm = Me
        Me.DotNetBarManager.RightDockSite = Me.barRightDockSite
        Me.DotNetBarManager.TopDockSite = Me.barTopDockSite
        '
        'barBottomDockSite
        '
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barBottomDockSite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barBottomDockSite.Location = New System.Drawing.Point(0, 966)
        Me.barBottomDockSite.Name = "barBottomDockSite"
        Me.barBottomDockSite.Size = New System.Drawing.Size(1284, 0)
        Me.barBottomDockSite.TabIndex = 24
        Me.barBottomDockSite.TabStop = False
        '
        'barLeftDockSite
        '
        Me.barLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barLeftDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barLeftDockSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.barLeftDockSite.Location = New System.Drawing.Point(0, 0)
        Me.barLeftDockSite.Name = "barLeftDockSite"
        Me.barLeftDockSite.Size = New System.Drawing.Size(0, 966)
        Me.barLeftDockSite.TabIndex = 21
        Me.barLeftDockSite.TabStop = False
        '
        'barRightDockSite
        '
        Me.barRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barRightDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barRightDockSite.Dock = System.Windows.Forms.DockStyle.Right
        Me.barRightDockSite.Location = New System.Drawing.Point(1284, 0)
        Me.barRightDockSite.Name = "barRightDockSite"
        Me.barRightDockSite.Size = New System.Drawing.Size(0, 966)
        Me.barRightDockSite.TabIndex = 22
        Me.barRightDockSite.TabStop = False
        '
        'barTopDockSite
        '
        Me.barTopDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barTopDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barTopDockSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.barTopDockSite.Location = New System.Drawing.Point(0, 0)
        Me.barTopDockSite.Name = "barTopDockSite"
        Me.barTopDockSite.Size = New System.Drawing.Size(1284, 0)
        Me.barTopDockSite.TabIndex = 23
        Me.barTopDockSite.TabStop = False
        '
        'imgToolbarLarge
        '
        Me.imgToolbarLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imgToolbarLarge.ImageSize = New System.Drawing.Size(24, 24)
        Me.imgToolbarLarge.ImageStream = CType(resources.GetObject("imgToolbarLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbarLarge.TransparentColor = System.Drawing.Color.Magenta
        '
        'FWorkspace
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1284, 966)
        Me.Controls.Add(Me.pnlTabBase)
        Me.Controls.Add(Me.barLeftDockSite)
        Me.Controls.Add(Me.barRightDockSite)
        Me.Controls.Add(Me.barTopDockSite)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FWorkspace"
        Me.Text = "Vocabulary Worksheet Factory 3"
        Me.pnlTabBase.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlTreeBorder.ResumeLayout(False)
        Me.pnlToolbarStage.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlArrowStage.ResumeLayout(False)
        Me.pnlHideLeft.ResumeLayout(False)
        Me.pnlHideLeftTitleBorder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
