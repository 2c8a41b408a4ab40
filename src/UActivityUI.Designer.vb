Partial Class UActivityUI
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
    Friend WithEvents CheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents pnlFiles As System.Windows.Forms.Panel
    Friend WithEvents splFiles As System.Windows.Forms.Splitter
    Friend WithEvents pnlFilesRightBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlFilesLeftBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlFilesRight As System.Windows.Forms.Panel
    Friend WithEvents pnlFilesLeft As System.Windows.Forms.Panel
    Friend WithEvents imgToolbars As System.Windows.Forms.ImageList
    Friend WithEvents lstWordLists As System.Windows.Forms.ListBox
    Friend WithEvents pnlFilesLeftToolbarStage As System.Windows.Forms.Panel
    Friend WithEvents pnlLine1 As System.Windows.Forms.Panel
    Friend WithEvents pnlLine2 As System.Windows.Forms.Panel
    Friend WithEvents tbrWords As System.Windows.Forms.ToolBar
    Friend WithEvents pnlFilesRightToolbarStage As System.Windows.Forms.Panel
    Friend WithEvents PropertyGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents picHideSettings As System.Windows.Forms.PictureBox
    Friend WithEvents btnToolbarCheckAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarUncheckAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlArrowStage As System.Windows.Forms.Panel
    Friend WithEvents tbrWordLists As System.Windows.Forms.ToolBar
    Friend WithEvents btnToolbarOpenWordListsFolder As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarRefreshWordLists As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents tbrSettings As System.Windows.Forms.ToolBar
    Friend WithEvents btnToolbarExpandAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarCollapseAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnToolbarWordListEditor As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UActivityUI))
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlFiles = New System.Windows.Forms.Panel
        Me.pnlFilesRight = New System.Windows.Forms.Panel
        Me.pnlFilesRightBorder = New System.Windows.Forms.Panel
        Me.pnlFilesRightToolbarStage = New System.Windows.Forms.Panel
        Me.CheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.pnlLine2 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbrWords = New System.Windows.Forms.ToolBar
        Me.btnToolbarCheckAll = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarUncheckAll = New System.Windows.Forms.ToolBarButton
        Me.imgToolbars = New System.Windows.Forms.ImageList(Me.components)
        Me.splFiles = New System.Windows.Forms.Splitter
        Me.pnlFilesLeft = New System.Windows.Forms.Panel
        Me.pnlFilesLeftBorder = New System.Windows.Forms.Panel
        Me.pnlFilesLeftToolbarStage = New System.Windows.Forms.Panel
        Me.lstWordLists = New System.Windows.Forms.ListBox
        Me.pnlLine1 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbrWordLists = New System.Windows.Forms.ToolBar
        Me.btnToolbarOpenWordListsFolder = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarRefreshWordLists = New System.Windows.Forms.ToolBarButton
        Me.btnToolbarWordListEditor = New System.Windows.Forms.ToolBarButton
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
        Me.pnlFilesRight.SuspendLayout()
        Me.pnlFilesRightBorder.SuspendLayout()
        Me.pnlFilesRightToolbarStage.SuspendLayout()
        Me.Panel2.SuspendLayout()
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
        Me.pnlFiles.Controls.Add(Me.pnlFilesRight)
        Me.pnlFiles.Controls.Add(Me.splFiles)
        Me.pnlFiles.Controls.Add(Me.pnlFilesLeft)
        Me.pnlFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFiles.Location = New System.Drawing.Point(0, 261)
        Me.pnlFiles.Name = "pnlFiles"
        Me.pnlFiles.Size = New System.Drawing.Size(343, 283)
        Me.pnlFiles.TabIndex = 8
        '
        'pnlFilesRight
        '
        Me.pnlFilesRight.Controls.Add(Me.pnlFilesRightBorder)
        Me.pnlFilesRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesRight.Location = New System.Drawing.Point(173, 0)
        Me.pnlFilesRight.Name = "pnlFilesRight"
        Me.pnlFilesRight.Size = New System.Drawing.Size(170, 283)
        Me.pnlFilesRight.TabIndex = 5
        '
        'pnlFilesRightBorder
        '
        Me.pnlFilesRightBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlFilesRightBorder.Controls.Add(Me.pnlFilesRightToolbarStage)
        Me.pnlFilesRightBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesRightBorder.DockPadding.All = 1
        Me.pnlFilesRightBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlFilesRightBorder.Name = "pnlFilesRightBorder"
        Me.pnlFilesRightBorder.Size = New System.Drawing.Size(170, 283)
        Me.pnlFilesRightBorder.TabIndex = 0
        '
        'pnlFilesRightToolbarStage
        '
        Me.pnlFilesRightToolbarStage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFilesRightToolbarStage.Controls.Add(Me.CheckedListBox)
        Me.pnlFilesRightToolbarStage.Controls.Add(Me.pnlLine2)
        Me.pnlFilesRightToolbarStage.Controls.Add(Me.Panel2)
        Me.pnlFilesRightToolbarStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesRightToolbarStage.Location = New System.Drawing.Point(1, 1)
        Me.pnlFilesRightToolbarStage.Name = "pnlFilesRightToolbarStage"
        Me.pnlFilesRightToolbarStage.Size = New System.Drawing.Size(168, 281)
        Me.pnlFilesRightToolbarStage.TabIndex = 7
        '
        'CheckedListBox
        '
        Me.CheckedListBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CheckedListBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CheckedListBox.CheckOnClick = True
        Me.CheckedListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBox.IntegralHeight = False
        Me.CheckedListBox.Location = New System.Drawing.Point(0, 25)
        Me.CheckedListBox.Name = "CheckedListBox"
        Me.CheckedListBox.Size = New System.Drawing.Size(168, 256)
        Me.CheckedListBox.TabIndex = 1
        '
        'pnlLine2
        '
        Me.pnlLine2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLine2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLine2.Location = New System.Drawing.Point(0, 24)
        Me.pnlLine2.Name = "pnlLine2"
        Me.pnlLine2.Size = New System.Drawing.Size(168, 1)
        Me.pnlLine2.TabIndex = 6
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.tbrWords)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(168, 24)
        Me.Panel2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Words"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbrWords
        '
        Me.tbrWords.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbrWords.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrWords.AutoSize = False
        Me.tbrWords.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnToolbarCheckAll, Me.btnToolbarUncheckAll})
        Me.tbrWords.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrWords.Divider = False
        Me.tbrWords.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrWords.DropDownArrows = True
        Me.tbrWords.ImageList = Me.imgToolbars
        Me.tbrWords.Location = New System.Drawing.Point(121, 1)
        Me.tbrWords.Name = "tbrWords"
        Me.tbrWords.ShowToolTips = True
        Me.tbrWords.Size = New System.Drawing.Size(48, 25)
        Me.tbrWords.TabIndex = 1
        '
        'btnToolbarCheckAll
        '
        Me.btnToolbarCheckAll.ImageIndex = 5
        Me.btnToolbarCheckAll.ToolTipText = "Select All Words"
        '
        'btnToolbarUncheckAll
        '
        Me.btnToolbarUncheckAll.ImageIndex = 6
        Me.btnToolbarUncheckAll.ToolTipText = "Deselect All Words"
        '
        'imgToolbars
        '
        Me.imgToolbars.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imgToolbars.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgToolbars.ImageStream = CType(resources.GetObject("imgToolbars.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbars.TransparentColor = System.Drawing.Color.Magenta
        '
        'splFiles
        '
        Me.splFiles.Location = New System.Drawing.Point(168, 0)
        Me.splFiles.MinExtra = 85
        Me.splFiles.MinSize = 110
        Me.splFiles.Name = "splFiles"
        Me.splFiles.Size = New System.Drawing.Size(5, 283)
        Me.splFiles.TabIndex = 0
        Me.splFiles.TabStop = False
        '
        'pnlFilesLeft
        '
        Me.pnlFilesLeft.Controls.Add(Me.pnlFilesLeftBorder)
        Me.pnlFilesLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlFilesLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlFilesLeft.Name = "pnlFilesLeft"
        Me.pnlFilesLeft.Size = New System.Drawing.Size(168, 283)
        Me.pnlFilesLeft.TabIndex = 4
        '
        'pnlFilesLeftBorder
        '
        Me.pnlFilesLeftBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlFilesLeftBorder.Controls.Add(Me.pnlFilesLeftToolbarStage)
        Me.pnlFilesLeftBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesLeftBorder.DockPadding.All = 1
        Me.pnlFilesLeftBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlFilesLeftBorder.Name = "pnlFilesLeftBorder"
        Me.pnlFilesLeftBorder.Size = New System.Drawing.Size(168, 283)
        Me.pnlFilesLeftBorder.TabIndex = 0
        '
        'pnlFilesLeftToolbarStage
        '
        Me.pnlFilesLeftToolbarStage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFilesLeftToolbarStage.Controls.Add(Me.lstWordLists)
        Me.pnlFilesLeftToolbarStage.Controls.Add(Me.pnlLine1)
        Me.pnlFilesLeftToolbarStage.Controls.Add(Me.Panel1)
        Me.pnlFilesLeftToolbarStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilesLeftToolbarStage.Location = New System.Drawing.Point(1, 1)
        Me.pnlFilesLeftToolbarStage.Name = "pnlFilesLeftToolbarStage"
        Me.pnlFilesLeftToolbarStage.Size = New System.Drawing.Size(166, 281)
        Me.pnlFilesLeftToolbarStage.TabIndex = 5
        '
        'lstWordLists
        '
        Me.lstWordLists.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lstWordLists.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstWordLists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstWordLists.IntegralHeight = False
        Me.lstWordLists.Location = New System.Drawing.Point(0, 25)
        Me.lstWordLists.Name = "lstWordLists"
        Me.lstWordLists.Size = New System.Drawing.Size(166, 256)
        Me.lstWordLists.Sorted = True
        Me.lstWordLists.TabIndex = 1
        '
        'pnlLine1
        '
        Me.pnlLine1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLine1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLine1.Location = New System.Drawing.Point(0, 24)
        Me.pnlLine1.Name = "pnlLine1"
        Me.pnlLine1.Size = New System.Drawing.Size(166, 1)
        Me.pnlLine1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.tbrWordLists)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(166, 24)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Word Lists"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbrWordLists
        '
        Me.tbrWordLists.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbrWordLists.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrWordLists.AutoSize = False
        Me.tbrWordLists.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnToolbarOpenWordListsFolder, Me.btnToolbarRefreshWordLists, Me.btnToolbarWordListEditor})
        Me.tbrWordLists.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrWordLists.Divider = False
        Me.tbrWordLists.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrWordLists.DropDownArrows = True
        Me.tbrWordLists.ImageList = Me.imgToolbars
        Me.tbrWordLists.Location = New System.Drawing.Point(119, 1)
        Me.tbrWordLists.Name = "tbrWordLists"
        Me.tbrWordLists.ShowToolTips = True
        Me.tbrWordLists.Size = New System.Drawing.Size(64, 25)
        Me.tbrWordLists.TabIndex = 1
        '
        'btnToolbarOpenWordListsFolder
        '
        Me.btnToolbarOpenWordListsFolder.ImageIndex = 2
        Me.btnToolbarOpenWordListsFolder.ToolTipText = "Open Word Lists Folder"
        '
        'btnToolbarRefreshWordLists
        '
        Me.btnToolbarRefreshWordLists.ImageIndex = 3
        Me.btnToolbarRefreshWordLists.ToolTipText = "Refresh Word Lists"
        Me.btnToolbarRefreshWordLists.Visible = False
        '
        'btnToolbarWordListEditor
        '
        Me.btnToolbarWordListEditor.ImageIndex = 4
        Me.btnToolbarWordListEditor.ToolTipText = "Word List Editor"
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
        Me.splHorizontal.TabIndex = 0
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
        Me.PropertyGrid.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PropertyGrid.CommandsBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PropertyGrid.CommandsVisibleIfAvailable = True
        Me.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid.LargeButtons = False
        Me.PropertyGrid.LineColor = System.Drawing.SystemColors.Control
        Me.PropertyGrid.Location = New System.Drawing.Point(0, 41)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.PropertyGrid.Size = New System.Drawing.Size(343, 215)
        Me.PropertyGrid.TabIndex = 1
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
        Me.Panel3.TabIndex = 0
        '
        'lblSettings
        '
        Me.lblSettings.AutoSize = True
        Me.lblSettings.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettings.Location = New System.Drawing.Point(0, 4)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(43, 16)
        Me.lblSettings.TabIndex = 0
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
        Me.tbrSettings.TabIndex = 1
        '
        'btnToolbarCollapseAll
        '
        Me.btnToolbarCollapseAll.ImageIndex = 1
        Me.btnToolbarCollapseAll.ToolTipText = "Collapse All Items"
        '
        'btnToolbarExpandAll
        '
        Me.btnToolbarExpandAll.ImageIndex = 0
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
        Me.pnlArrowStage.TabIndex = 0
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
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.Controls.Add(Me.picPage)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(269, 544)
        Me.pnlLeft.TabIndex = 0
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
        Me.Panel5.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(269, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1, 544)
        Me.Panel5.TabIndex = 1
        '
        'UActivityUI
        '
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.splRight)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlHideRight)
        Me.Name = "UActivityUI"
        Me.Size = New System.Drawing.Size(640, 544)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlFiles.ResumeLayout(False)
        Me.pnlFilesRight.ResumeLayout(False)
        Me.pnlFilesRightBorder.ResumeLayout(False)
        Me.pnlFilesRightToolbarStage.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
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
