Partial Class FWordListSearch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents grpFiles As System.Windows.Forms.GroupBox
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents grpCriteria As System.Windows.Forms.GroupBox
    Friend WithEvents txtClassification As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtWord As System.Windows.Forms.TextBox
    Friend WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblHelpBalloon As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblClassification As System.Windows.Forms.Label
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lblWord As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FWordListSearch))
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.grpCriteria = New System.Windows.Forms.GroupBox()
        Me.lblHelpBalloon = New System.Windows.Forms.Label()
        Me.lblClassification = New System.Windows.Forms.Label()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.lblWord = New System.Windows.Forms.Label()
        Me.txtClassification = New System.Windows.Forms.TextBox()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.txtWord = New System.Windows.Forms.TextBox()
        Me.ToolBar2 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.grpCriteria.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(400, 240)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(90, 22)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "Help"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(304, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 22)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Close"
        '
        'btnFind
        '
        Me.btnFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFind.Location = New System.Drawing.Point(208, 240)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(90, 22)
        Me.btnFind.TabIndex = 6
        Me.btnFind.Text = "&Retrieve"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        '
        'lstFiles
        '
        Me.lstFiles.Location = New System.Drawing.Point(8, 64)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFiles.Size = New System.Drawing.Size(187, 160)
        Me.lstFiles.TabIndex = 4
        '
        'lblFolder
        '
        Me.lblFolder.Location = New System.Drawing.Point(8, 5)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(116, 13)
        Me.lblFolder.TabIndex = 0
        Me.lblFolder.Text = "Word Lists Folder:"
        '
        'lblSelect
        '
        Me.lblSelect.Location = New System.Drawing.Point(6, 48)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(149, 12)
        Me.lblSelect.TabIndex = 3
        Me.lblSelect.Text = "Select Word Lists to Search:"
        '
        'grpCriteria
        '
        Me.grpCriteria.Controls.Add(Me.lblHelpBalloon)
        Me.grpCriteria.Controls.Add(Me.lblClassification)
        Me.grpCriteria.Controls.Add(Me.lblLevel)
        Me.grpCriteria.Controls.Add(Me.lblWord)
        Me.grpCriteria.Controls.Add(Me.txtClassification)
        Me.grpCriteria.Controls.Add(Me.txtLevel)
        Me.grpCriteria.Controls.Add(Me.txtWord)
        Me.grpCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCriteria.Location = New System.Drawing.Point(202, 58)
        Me.grpCriteria.Name = "grpCriteria"
        Me.grpCriteria.Size = New System.Drawing.Size(289, 167)
        Me.grpCriteria.TabIndex = 5
        Me.grpCriteria.TabStop = False
        Me.grpCriteria.Text = "Search Criteria"
        '
        'lblHelpBalloon
        '
        Me.lblHelpBalloon.ImageIndex = 1
        Me.lblHelpBalloon.ImageList = Me.ImageList1
        Me.lblHelpBalloon.Location = New System.Drawing.Point(262, 25)
        Me.lblHelpBalloon.Name = "lblHelpBalloon"
        Me.lblHelpBalloon.Size = New System.Drawing.Size(20, 18)
        Me.lblHelpBalloon.TabIndex = 2
        '
        'lblClassification
        '
        Me.lblClassification.Location = New System.Drawing.Point(8, 82)
        Me.lblClassification.Name = "lblClassification"
        Me.lblClassification.Size = New System.Drawing.Size(79, 14)
        Me.lblClassification.TabIndex = 5
        Me.lblClassification.Text = "Classification:"
        '
        'lblLevel
        '
        Me.lblLevel.Location = New System.Drawing.Point(8, 54)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(63, 14)
        Me.lblLevel.TabIndex = 3
        Me.lblLevel.Text = "Level:"
        '
        'lblWord
        '
        Me.lblWord.Location = New System.Drawing.Point(8, 28)
        Me.lblWord.Name = "lblWord"
        Me.lblWord.Size = New System.Drawing.Size(63, 14)
        Me.lblWord.TabIndex = 0
        Me.lblWord.Text = "Word:"
        '
        'txtClassification
        '
        Me.txtClassification.Location = New System.Drawing.Point(88, 80)
        Me.txtClassification.Name = "txtClassification"
        Me.txtClassification.Size = New System.Drawing.Size(170, 20)
        Me.txtClassification.TabIndex = 6
        Me.txtClassification.Text = ""
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(88, 52)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(170, 20)
        Me.txtLevel.TabIndex = 4
        Me.txtLevel.Text = ""
        '
        'txtWord
        '
        Me.txtWord.Location = New System.Drawing.Point(88, 24)
        Me.txtWord.Name = "txtWord"
        Me.txtWord.Size = New System.Drawing.Size(170, 20)
        Me.txtWord.TabIndex = 1
        Me.txtWord.Text = ""
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.AutoSize = False
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton2})
        Me.ToolBar2.Divider = False
        Me.ToolBar2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.ImageList = Me.ImageList1
        Me.ToolBar2.Location = New System.Drawing.Point(462, 19)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(24, 24)
        Me.ToolBar2.TabIndex = 2
        Me.ToolBar2.Wrappable = False
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 0
        '
        'txtFolder
        '
        Me.txtFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtFolder.Location = New System.Drawing.Point(8, 20)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.Size = New System.Drawing.Size(451, 20)
        Me.txtFolder.TabIndex = 1
        Me.txtFolder.Text = ""
        Me.txtFolder.WordWrap = False
        '
        'FWordListSearch
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(499, 273)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.ToolBar2)
        Me.Controls.Add(Me.grpCriteria)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FWordListSearch"
        Me.ShowInTaskbar = False
        Me.Text = "Search and Retrieve"
        Me.grpCriteria.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
