Partial Class FWizard
    Inherits Crownwood.DotNetMagic.Forms.WizardDialog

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

    Friend WithEvents Welcome As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents lblFinish As System.Windows.Forms.Label
    Friend WithEvents WordListCreate As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents WordListSelect As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents lblContinue As System.Windows.Forms.Label
    Friend WithEvents lblWordLists As System.Windows.Forms.Label
    Friend WithEvents lstWordListFiles As System.Windows.Forms.ListBox
    Friend WithEvents optCreateWordList As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectWordList As System.Windows.Forms.RadioButton
    Friend WithEvents lblWordList As System.Windows.Forms.Label
    Friend WithEvents lblWordListName As System.Windows.Forms.Label
    Friend WithEvents txtWordListName As System.Windows.Forms.TextBox
    Friend WithEvents grdWordList As Xceed.Grid.GridControl
    Friend WithEvents Column1 As Xceed.Grid.Column
    Friend WithEvents Column2 As Xceed.Grid.Column
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents celldataRowTemplate1Column1 As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Column2 As Xceed.Grid.DataCell
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents cellColumnManagerRow1Column1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Column2 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents Finish As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents InsertionRow1 As Xceed.Grid.InsertionRow
    Friend WithEvents cellInsertionRow1Column1 As Xceed.Grid.InsertionCell
    Friend WithEvents cellInsertionRow1Column2 As Xceed.Grid.InsertionCell
    Friend WithEvents pnlWorksheets As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents treWorksheets As System.Windows.Forms.TreeView
    Friend WithEvents TextCreate As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextSelect As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents SentenceSelect As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents WordListChoice As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Worksheets As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents SentenceChoice As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents SentenceCreate As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents TextChoice As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents optSelectSentence As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateSentence As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Column3 As Xceed.Grid.Column
    Friend WithEvents DataCell1 As Xceed.Grid.DataCell
    Friend WithEvents ColumnManagerCell1 As Xceed.Grid.ColumnManagerCell
    Friend WithEvents InsertionCell1 As Xceed.Grid.InsertionCell
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtTextSelection As System.Windows.Forms.TextBox
    Friend WithEvents pnlWordListFiles As System.Windows.Forms.Panel
    Friend WithEvents lblSentenceCollections As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlTextSelections As System.Windows.Forms.Panel
    Friend WithEvents lstTextSelections As System.Windows.Forms.ListBox
    Friend WithEvents pnlWordListGrid As System.Windows.Forms.Panel
    Friend WithEvents lblTipWordListEditor As System.Windows.Forms.Label
    Friend WithEvents lblAddWordItem As System.Windows.Forms.Label
    Friend WithEvents txtSentenceCollectionName As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtTextSelectionName As System.Windows.Forms.TextBox
    Friend WithEvents pnlSentenceCollections As System.Windows.Forms.Panel
    Friend WithEvents WorksheetOptions As Crownwood.DotNetMagic.Controls.WizardPage
    Friend WithEvents txtWorksheetTitle As System.Windows.Forms.TextBox
    Friend WithEvents optCreateText As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectText As System.Windows.Forms.RadioButton
    Friend WithEvents pnlGridSentenceCreate As System.Windows.Forms.Panel
    Friend WithEvents lblWorksheets As System.Windows.Forms.Label
    Friend WithEvents grdSentenceCreate As Xceed.Grid.GridControl
    Friend WithEvents DataRow1 As Xceed.Grid.DataRow
    Friend WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents InsertionRow2 As Xceed.Grid.InsertionRow
    Friend WithEvents lstSentenceCollections As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FWizard))
        Me.Welcome = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.PictureBox = New System.Windows.Forms.PictureBox
        Me.lblContinue = New System.Windows.Forms.Label
        Me.WordListSelect = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.lblWordLists = New System.Windows.Forms.Label
        Me.pnlWordListFiles = New System.Windows.Forms.Panel
        Me.lstWordListFiles = New System.Windows.Forms.ListBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Finish = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblFinish = New System.Windows.Forms.Label
        Me.WordListChoice = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.optCreateWordList = New System.Windows.Forms.RadioButton
        Me.optSelectWordList = New System.Windows.Forms.RadioButton
        Me.WordListCreate = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.pnlWordListGrid = New System.Windows.Forms.Panel
        Me.grdWordList = New Xceed.Grid.GridControl
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
        Me.InsertionRow1 = New Xceed.Grid.InsertionRow
        Me.lblTipWordListEditor = New System.Windows.Forms.Label
        Me.lblAddWordItem = New System.Windows.Forms.Label
        Me.lblWordList = New System.Windows.Forms.Label
        Me.lblWordListName = New System.Windows.Forms.Label
        Me.txtWordListName = New System.Windows.Forms.TextBox
        Me.Column1 = New Xceed.Grid.Column
        Me.Column2 = New Xceed.Grid.Column
        Me.celldataRowTemplate1Column1 = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1Column2 = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow1Column1 = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Column2 = New Xceed.Grid.ColumnManagerCell
        Me.cellInsertionRow1Column1 = New Xceed.Grid.InsertionCell
        Me.cellInsertionRow1Column2 = New Xceed.Grid.InsertionCell
        Me.Worksheets = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.lblWorksheets = New System.Windows.Forms.Label
        Me.pnlWorksheets = New System.Windows.Forms.Panel
        Me.treWorksheets = New System.Windows.Forms.TreeView
        Me.SentenceChoice = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.optCreateSentence = New System.Windows.Forms.RadioButton
        Me.optSelectSentence = New System.Windows.Forms.RadioButton
        Me.SentenceCreate = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.pnlGridSentenceCreate = New System.Windows.Forms.Panel
        Me.grdSentenceCreate = New Xceed.Grid.GridControl
        Me.DataRow1 = New Xceed.Grid.DataRow
        Me.ColumnManagerRow2 = New Xceed.Grid.ColumnManagerRow
        Me.InsertionRow2 = New Xceed.Grid.InsertionRow
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtSentenceCollectionName = New System.Windows.Forms.TextBox
        Me.Column3 = New Xceed.Grid.Column
        Me.DataCell1 = New Xceed.Grid.DataCell
        Me.ColumnManagerCell1 = New Xceed.Grid.ColumnManagerCell
        Me.InsertionCell1 = New Xceed.Grid.InsertionCell
        Me.TextChoice = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.optCreateText = New System.Windows.Forms.RadioButton
        Me.optSelectText = New System.Windows.Forms.RadioButton
        Me.TextCreate = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.txtTextSelection = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtTextSelectionName = New System.Windows.Forms.TextBox
        Me.TextSelect = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.Label6 = New System.Windows.Forms.Label
        Me.pnlTextSelections = New System.Windows.Forms.Panel
        Me.lstTextSelections = New System.Windows.Forms.ListBox
        Me.SentenceSelect = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.lblSentenceCollections = New System.Windows.Forms.Label
        Me.pnlSentenceCollections = New System.Windows.Forms.Panel
        Me.lstSentenceCollections = New System.Windows.Forms.ListBox
        Me.WorksheetOptions = New Crownwood.DotNetMagic.Controls.WizardPage
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtWorksheetTitle = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Welcome.SuspendLayout()
        Me.WordListSelect.SuspendLayout()
        Me.pnlWordListFiles.SuspendLayout()
        Me.Finish.SuspendLayout()
        Me.WordListChoice.SuspendLayout()
        Me.WordListCreate.SuspendLayout()
        Me.pnlWordListGrid.SuspendLayout()
        CType(Me.grdWordList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InsertionRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Worksheets.SuspendLayout()
        Me.pnlWorksheets.SuspendLayout()
        Me.SentenceChoice.SuspendLayout()
        Me.SentenceCreate.SuspendLayout()
        Me.pnlGridSentenceCreate.SuspendLayout()
        CType(Me.grdSentenceCreate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InsertionRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TextChoice.SuspendLayout()
        Me.TextCreate.SuspendLayout()
        Me.TextSelect.SuspendLayout()
        Me.pnlTextSelections.SuspendLayout()
        Me.SentenceSelect.SuspendLayout()
        Me.pnlSentenceCollections.SuspendLayout()
        Me.WorksheetOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'wizardControl.HeaderPanel
        '
        Me.wizardControl.HeaderPanel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.wizardControl.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.wizardControl.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.wizardControl.HeaderPanel.Name = "_panelTop"
        Me.wizardControl.HeaderPanel.Size = New System.Drawing.Size(568, 74)
        Me.wizardControl.HeaderPanel.TabIndex = 1
        Me.wizardControl.Name = "wizardControl"
        Me.wizardControl.Picture = CType(resources.GetObject("wizardControl.Picture"), System.Drawing.Image)
        Me.wizardControl.SelectedIndex = 0
        Me.wizardControl.ShowFinishButton = Crownwood.DotNetMagic.Controls.Status.No
        Me.wizardControl.Size = New System.Drawing.Size(568, 421)
        Me.wizardControl.Title = "Welcome to the Vocabulary Worksheet Wizard"
        '
        'wizardControl.TrailerPanel
        '
        Me.wizardControl.TrailerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.wizardControl.TrailerPanel.Location = New System.Drawing.Point(0, 377)
        Me.wizardControl.TrailerPanel.Name = "_panelBottom"
        Me.wizardControl.TrailerPanel.Size = New System.Drawing.Size(568, 44)
        Me.wizardControl.TrailerPanel.TabIndex = 2
        Me.WizardControl.WizardPages.AddRange(New Crownwood.DotNetMagic.Controls.WizardPage() {Me.Welcome, Me.Worksheets, Me.WordListChoice, Me.WordListCreate, Me.WordListSelect, Me.SentenceChoice, Me.SentenceCreate, Me.SentenceSelect, Me.TextChoice, Me.TextCreate, Me.TextSelect, Me.WorksheetOptions, Me.Finish})
        '
        'Welcome
        '
        Me.Welcome.CaptionTitle = "Welcome to the Vocabulary Worksheet Wizard"
        Me.Welcome.Controls.Add(Me.PictureBox)
        Me.Welcome.Controls.Add(Me.lblContinue)
        Me.Welcome.FullPage = False
        Me.Welcome.InactiveBackColor = System.Drawing.Color.Empty
        Me.Welcome.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.Welcome.InactiveTextColor = System.Drawing.Color.Empty
        Me.Welcome.Location = New System.Drawing.Point(0, 0)
        Me.Welcome.Name = "Welcome"
        Me.Welcome.SelectBackColor = System.Drawing.Color.Empty
        Me.Welcome.SelectTextBackColor = System.Drawing.Color.Empty
        Me.Welcome.SelectTextColor = System.Drawing.Color.Empty
        Me.Welcome.Size = New System.Drawing.Size(568, 302)
        Me.Welcome.SubTitle = "This wizard creates a vocabulary worksheet."
        Me.Welcome.TabIndex = 0
        Me.Welcome.Title = "Welcome to the Vocabulary Worksheet Wizard"
        Me.Welcome.ToolTip = "Page"
        '
        'PictureBox
        '
        Me.PictureBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox.Image = CType(resources.GetObject("PictureBox.Image"), System.Drawing.Image)
        Me.PictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(160, 302)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox.TabIndex = 2
        Me.PictureBox.TabStop = False
        '
        'lblContinue
        '
        Me.lblContinue.Location = New System.Drawing.Point(181, 16)
        Me.lblContinue.Name = "lblContinue"
        Me.lblContinue.Size = New System.Drawing.Size(224, 23)
        Me.lblContinue.TabIndex = 0
        Me.lblContinue.Text = "To continue, click Next."
        '
        'WordListSelect
        '
        Me.WordListSelect.CaptionTitle = ""
        Me.WordListSelect.Controls.Add(Me.lblWordLists)
        Me.WordListSelect.Controls.Add(Me.pnlWordListFiles)
        Me.WordListSelect.FullPage = False
        Me.WordListSelect.InactiveBackColor = System.Drawing.Color.Empty
        Me.WordListSelect.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.WordListSelect.InactiveTextColor = System.Drawing.Color.Empty
        Me.WordListSelect.Location = New System.Drawing.Point(0, 0)
        Me.WordListSelect.Name = "WordListSelect"
        Me.WordListSelect.SelectBackColor = System.Drawing.Color.Empty
        Me.WordListSelect.Selected = False
        Me.WordListSelect.SelectTextBackColor = System.Drawing.Color.Empty
        Me.WordListSelect.SelectTextColor = System.Drawing.Color.Empty
        Me.WordListSelect.Size = New System.Drawing.Size(568, 302)
        Me.WordListSelect.SubTitle = "Select a word list for the vocabulary."
        Me.WordListSelect.TabIndex = 4
        Me.WordListSelect.Title = ""
        Me.WordListSelect.ToolTip = "Page"
        '
        'lblWordLists
        '
        Me.lblWordLists.Location = New System.Drawing.Point(20, 16)
        Me.lblWordLists.Name = "lblWordLists"
        Me.lblWordLists.Size = New System.Drawing.Size(100, 16)
        Me.lblWordLists.TabIndex = 1
        Me.lblWordLists.Text = "Word Lists:"
        '
        'pnlWordListFiles
        '
        Me.pnlWordListFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWordListFiles.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlWordListFiles.Controls.Add(Me.lstWordListFiles)
        Me.pnlWordListFiles.DockPadding.All = 1
        Me.pnlWordListFiles.Location = New System.Drawing.Point(20, 33)
        Me.pnlWordListFiles.Name = "pnlWordListFiles"
        Me.pnlWordListFiles.Size = New System.Drawing.Size(526, 247)
        Me.pnlWordListFiles.TabIndex = 0
        '
        'lstWordListFiles
        '
        Me.lstWordListFiles.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lstWordListFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstWordListFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstWordListFiles.IntegralHeight = False
        Me.lstWordListFiles.Location = New System.Drawing.Point(1, 1)
        Me.lstWordListFiles.Name = "lstWordListFiles"
        Me.lstWordListFiles.Size = New System.Drawing.Size(524, 245)
        Me.lstWordListFiles.Sorted = True
        Me.lstWordListFiles.TabIndex = 3
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        '
        'Finish
        '
        Me.Finish.CaptionTitle = "(Page Title)"
        Me.Finish.Controls.Add(Me.PictureBox1)
        Me.Finish.Controls.Add(Me.lblFinish)
        Me.Finish.FullPage = False
        Me.Finish.InactiveBackColor = System.Drawing.Color.Empty
        Me.Finish.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.Finish.InactiveTextColor = System.Drawing.Color.Empty
        Me.Finish.Location = New System.Drawing.Point(0, 0)
        Me.Finish.Name = "Finish"
        Me.Finish.SelectBackColor = System.Drawing.Color.Empty
        Me.Finish.Selected = False
        Me.Finish.SelectTextBackColor = System.Drawing.Color.Empty
        Me.Finish.SelectTextColor = System.Drawing.Color.Empty
        Me.Finish.Size = New System.Drawing.Size(568, 302)
        Me.Finish.SubTitle = "(Page Description not defined)"
        Me.Finish.TabIndex = 9
        Me.Finish.ToolTip = "Page"
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 302)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'lblFinish
        '
        Me.lblFinish.Location = New System.Drawing.Point(175, 16)
        Me.lblFinish.Name = "lblFinish"
        Me.lblFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFinish.Size = New System.Drawing.Size(361, 29)
        Me.lblFinish.TabIndex = 0
        Me.lblFinish.Text = "Click Finish to generate your vocabulary worksheet with the selected options."
        '
        'WordListChoice
        '
        Me.WordListChoice.CaptionTitle = "(Page Title)"
        Me.WordListChoice.Controls.Add(Me.optCreateWordList)
        Me.WordListChoice.Controls.Add(Me.optSelectWordList)
        Me.WordListChoice.FullPage = False
        Me.WordListChoice.InactiveBackColor = System.Drawing.Color.Empty
        Me.WordListChoice.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.WordListChoice.InactiveTextColor = System.Drawing.Color.Empty
        Me.WordListChoice.Location = New System.Drawing.Point(0, 0)
        Me.WordListChoice.Name = "WordListChoice"
        Me.WordListChoice.SelectBackColor = System.Drawing.Color.Empty
        Me.WordListChoice.Selected = False
        Me.WordListChoice.SelectTextBackColor = System.Drawing.Color.Empty
        Me.WordListChoice.SelectTextColor = System.Drawing.Color.Empty
        Me.WordListChoice.Size = New System.Drawing.Size(568, 302)
        Me.WordListChoice.SubTitle = "Select a word list option."
        Me.WordListChoice.TabIndex = 0
        Me.WordListChoice.ToolTip = "Page"
        '
        'optCreateWordList
        '
        Me.optCreateWordList.Location = New System.Drawing.Point(20, 53)
        Me.optCreateWordList.Name = "optCreateWordList"
        Me.optCreateWordList.Size = New System.Drawing.Size(362, 27)
        Me.optCreateWordList.TabIndex = 1
        Me.optCreateWordList.TabStop = True
        Me.optCreateWordList.Text = "Create a new word list."
        '
        'optSelectWordList
        '
        Me.optSelectWordList.Location = New System.Drawing.Point(20, 16)
        Me.optSelectWordList.Name = "optSelectWordList"
        Me.optSelectWordList.Size = New System.Drawing.Size(406, 25)
        Me.optSelectWordList.TabIndex = 0
        Me.optSelectWordList.TabStop = True
        Me.optSelectWordList.Text = "Select a word list from a collection of existing word lists."
        '
        'WordListCreate
        '
        Me.WordListCreate.CaptionTitle = "(Page Title)"
        Me.WordListCreate.Controls.Add(Me.pnlWordListGrid)
        Me.WordListCreate.Controls.Add(Me.lblTipWordListEditor)
        Me.WordListCreate.Controls.Add(Me.lblAddWordItem)
        Me.WordListCreate.Controls.Add(Me.lblWordList)
        Me.WordListCreate.Controls.Add(Me.lblWordListName)
        Me.WordListCreate.Controls.Add(Me.txtWordListName)
        Me.WordListCreate.FullPage = False
        Me.WordListCreate.InactiveBackColor = System.Drawing.Color.Empty
        Me.WordListCreate.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.WordListCreate.InactiveTextColor = System.Drawing.Color.Empty
        Me.WordListCreate.Location = New System.Drawing.Point(0, 0)
        Me.WordListCreate.Name = "WordListCreate"
        Me.WordListCreate.SelectBackColor = System.Drawing.Color.Empty
        Me.WordListCreate.Selected = False
        Me.WordListCreate.SelectTextBackColor = System.Drawing.Color.Empty
        Me.WordListCreate.SelectTextColor = System.Drawing.Color.Empty
        Me.WordListCreate.Size = New System.Drawing.Size(568, 302)
        Me.WordListCreate.SubTitle = "Add words and clues."
        Me.WordListCreate.TabIndex = 11
        Me.WordListCreate.ToolTip = "Page"
        '
        'pnlWordListGrid
        '
        Me.pnlWordListGrid.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlWordListGrid.Controls.Add(Me.grdWordList)
        Me.pnlWordListGrid.DockPadding.All = 1
        Me.pnlWordListGrid.Location = New System.Drawing.Point(23, 63)
        Me.pnlWordListGrid.Name = "pnlWordListGrid"
        Me.pnlWordListGrid.Size = New System.Drawing.Size(521, 209)
        Me.pnlWordListGrid.TabIndex = 7
        '
        'grdWordList
        '
        Me.grdWordList.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.grdWordList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdWordList.DataRowTemplate = Me.dataRowTemplate1
        Me.grdWordList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdWordList.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.grdWordList.FooterRows.Add(Me.InsertionRow1)
        Me.grdWordList.Location = New System.Drawing.Point(1, 1)
        Me.grdWordList.Name = "grdWordList"
        Me.grdWordList.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.grdWordList.Size = New System.Drawing.Size(519, 207)
        Me.grdWordList.TabIndex = 1
        Me.grdWordList.Trimming = System.Drawing.StringTrimming.None
        '
        'dataRowTemplate1
        '
        Me.dataRowTemplate1.AutoHeightMode = Xceed.Grid.AutoHeightMode.AllContent
        Me.dataRowTemplate1.ClipPartialLine = False
        Me.dataRowTemplate1.FitHeightToEditors = True
        '
        'lblTipWordListEditor
        '
        Me.lblTipWordListEditor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTipWordListEditor.Location = New System.Drawing.Point(21, 280)
        Me.lblTipWordListEditor.Name = "lblTipWordListEditor"
        Me.lblTipWordListEditor.Size = New System.Drawing.Size(606, 16)
        Me.lblTipWordListEditor.TabIndex = 6
        Me.lblTipWordListEditor.Text = "Tip: You can also create word lists using the advanced featured Word List Editor."
        '
        'lblAddWordItem
        '
        Me.lblAddWordItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAddWordItem.Location = New System.Drawing.Point(218, 40)
        Me.lblAddWordItem.Name = "lblAddWordItem"
        Me.lblAddWordItem.Size = New System.Drawing.Size(328, 22)
        Me.lblAddWordItem.TabIndex = 5
        Me.lblAddWordItem.Text = "* Press the Enter key to add a word item to the list."
        Me.lblAddWordItem.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblWordList
        '
        Me.lblWordList.BackColor = System.Drawing.SystemColors.Control
        Me.lblWordList.Location = New System.Drawing.Point(20, 48)
        Me.lblWordList.Name = "lblWordList"
        Me.lblWordList.Size = New System.Drawing.Size(115, 12)
        Me.lblWordList.TabIndex = 4
        Me.lblWordList.Text = "Word List:"
        '
        'lblWordListName
        '
        Me.lblWordListName.BackColor = System.Drawing.SystemColors.Control
        Me.lblWordListName.Location = New System.Drawing.Point(20, 16)
        Me.lblWordListName.Name = "lblWordListName"
        Me.lblWordListName.Size = New System.Drawing.Size(105, 12)
        Me.lblWordListName.TabIndex = 3
        Me.lblWordListName.Text = "Word List Name:"
        '
        'txtWordListName
        '
        Me.txtWordListName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWordListName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtWordListName.Location = New System.Drawing.Point(127, 12)
        Me.txtWordListName.Name = "txtWordListName"
        Me.txtWordListName.Size = New System.Drawing.Size(418, 21)
        Me.txtWordListName.TabIndex = 2
        Me.txtWordListName.Text = "My Word List"
        '
        'Column1
        '
        Me.Column1.CanBeGrouped = False
        Me.Column1.CanBeSorted = False
        Me.Column1.SortDirection = Xceed.Grid.SortDirection.None
        Me.Column1.Title = "Words"
        Me.Column1.VisibleIndex = 0
        Me.Column1.Width = 119
        '
        'Column2
        '
        Me.Column2.CanBeGrouped = False
        Me.Column2.CanBeSorted = False
        Me.Column2.SortDirection = Xceed.Grid.SortDirection.None
        Me.Column2.Title = "Clues"
        Me.Column2.VisibleIndex = 1
        Me.Column2.Width = 368
        '
        'cellInsertionRow1Column1
        '
        Me.cellInsertionRow1Column1.BackColor = System.Drawing.Color.Lavender
        '
        'cellInsertionRow1Column2
        '
        Me.cellInsertionRow1Column2.BackColor = System.Drawing.Color.Lavender
        '
        'Worksheets
        '
        Me.Worksheets.CaptionTitle = "(Page Title)"
        Me.Worksheets.Controls.Add(Me.lblWorksheets)
        Me.Worksheets.Controls.Add(Me.pnlWorksheets)
        Me.Worksheets.FullPage = False
        Me.Worksheets.InactiveBackColor = System.Drawing.Color.Empty
        Me.Worksheets.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.Worksheets.InactiveTextColor = System.Drawing.Color.Empty
        Me.Worksheets.Location = New System.Drawing.Point(0, 0)
        Me.Worksheets.Name = "Worksheets"
        Me.Worksheets.SelectBackColor = System.Drawing.Color.Empty
        Me.Worksheets.Selected = False
        Me.Worksheets.SelectTextBackColor = System.Drawing.Color.Empty
        Me.Worksheets.SelectTextColor = System.Drawing.Color.Empty
        Me.Worksheets.Size = New System.Drawing.Size(568, 302)
        Me.Worksheets.SubTitle = "Select the type of worksheet you want to create."
        Me.Worksheets.TabIndex = 12
        Me.Worksheets.ToolTip = "Page"
        '
        'lblWorksheets
        '
        Me.lblWorksheets.Location = New System.Drawing.Point(22, 18)
        Me.lblWorksheets.Name = "lblWorksheets"
        Me.lblWorksheets.Size = New System.Drawing.Size(100, 15)
        Me.lblWorksheets.TabIndex = 1
        Me.lblWorksheets.Text = "Worksheets:"
        '
        'pnlWorksheets
        '
        Me.pnlWorksheets.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlWorksheets.Controls.Add(Me.treWorksheets)
        Me.pnlWorksheets.DockPadding.All = 1
        Me.pnlWorksheets.Location = New System.Drawing.Point(22, 35)
        Me.pnlWorksheets.Name = "pnlWorksheets"
        Me.pnlWorksheets.Size = New System.Drawing.Size(525, 245)
        Me.pnlWorksheets.TabIndex = 0
        '
        'treWorksheets
        '
        Me.treWorksheets.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.treWorksheets.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.treWorksheets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treWorksheets.HideSelection = False
        Me.treWorksheets.ImageIndex = -1
        Me.treWorksheets.Location = New System.Drawing.Point(1, 1)
        Me.treWorksheets.Name = "treWorksheets"
        Me.treWorksheets.SelectedImageIndex = -1
        Me.treWorksheets.Size = New System.Drawing.Size(523, 243)
        Me.treWorksheets.Sorted = True
        Me.treWorksheets.TabIndex = 9
        '
        'SentenceChoice
        '
        Me.SentenceChoice.CaptionTitle = "(Page Title)"
        Me.SentenceChoice.Controls.Add(Me.optCreateSentence)
        Me.SentenceChoice.Controls.Add(Me.optSelectSentence)
        Me.SentenceChoice.FullPage = False
        Me.SentenceChoice.InactiveBackColor = System.Drawing.Color.Empty
        Me.SentenceChoice.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.SentenceChoice.InactiveTextColor = System.Drawing.Color.Empty
        Me.SentenceChoice.Location = New System.Drawing.Point(0, 0)
        Me.SentenceChoice.Name = "SentenceChoice"
        Me.SentenceChoice.SelectBackColor = System.Drawing.Color.Empty
        Me.SentenceChoice.Selected = False
        Me.SentenceChoice.SelectTextBackColor = System.Drawing.Color.Empty
        Me.SentenceChoice.SelectTextColor = System.Drawing.Color.Empty
        Me.SentenceChoice.Size = New System.Drawing.Size(568, 302)
        Me.SentenceChoice.SubTitle = "(Page Description not defined)"
        Me.SentenceChoice.TabIndex = 13
        Me.SentenceChoice.ToolTip = "Page"
        '
        'optCreateSentence
        '
        Me.optCreateSentence.Location = New System.Drawing.Point(19, 56)
        Me.optCreateSentence.Name = "optCreateSentence"
        Me.optCreateSentence.Size = New System.Drawing.Size(362, 27)
        Me.optCreateSentence.TabIndex = 3
        Me.optCreateSentence.TabStop = True
        Me.optCreateSentence.Text = "Create a new sentence collection."
        '
        'optSelectSentence
        '
        Me.optSelectSentence.Location = New System.Drawing.Point(19, 19)
        Me.optSelectSentence.Name = "optSelectSentence"
        Me.optSelectSentence.Size = New System.Drawing.Size(406, 25)
        Me.optSelectSentence.TabIndex = 2
        Me.optSelectSentence.TabStop = True
        Me.optSelectSentence.Text = "Select a sentence collection from existing collections."
        '
        'SentenceCreate
        '
        Me.SentenceCreate.CaptionTitle = "(Page Title)"
        Me.SentenceCreate.Controls.Add(Me.pnlGridSentenceCreate)
        Me.SentenceCreate.Controls.Add(Me.Label1)
        Me.SentenceCreate.Controls.Add(Me.Label2)
        Me.SentenceCreate.Controls.Add(Me.Label3)
        Me.SentenceCreate.Controls.Add(Me.Label4)
        Me.SentenceCreate.Controls.Add(Me.txtSentenceCollectionName)
        Me.SentenceCreate.FullPage = False
        Me.SentenceCreate.InactiveBackColor = System.Drawing.Color.Empty
        Me.SentenceCreate.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.SentenceCreate.InactiveTextColor = System.Drawing.Color.Empty
        Me.SentenceCreate.Location = New System.Drawing.Point(0, 0)
        Me.SentenceCreate.Name = "SentenceCreate"
        Me.SentenceCreate.SelectBackColor = System.Drawing.Color.Empty
        Me.SentenceCreate.Selected = False
        Me.SentenceCreate.SelectTextBackColor = System.Drawing.Color.Empty
        Me.SentenceCreate.SelectTextColor = System.Drawing.Color.Empty
        Me.SentenceCreate.Size = New System.Drawing.Size(568, 302)
        Me.SentenceCreate.SubTitle = "(Page Description not defined)"
        Me.SentenceCreate.TabIndex = 3
        Me.SentenceCreate.ToolTip = "Page"
        '
        'pnlGridSentenceCreate
        '
        Me.pnlGridSentenceCreate.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlGridSentenceCreate.Controls.Add(Me.grdSentenceCreate)
        Me.pnlGridSentenceCreate.DockPadding.All = 1
        Me.pnlGridSentenceCreate.Location = New System.Drawing.Point(23, 56)
        Me.pnlGridSentenceCreate.Name = "pnlGridSentenceCreate"
        Me.pnlGridSentenceCreate.Size = New System.Drawing.Size(521, 209)
        Me.pnlGridSentenceCreate.TabIndex = 5
        '
        'grdSentenceCreate
        '
        Me.grdSentenceCreate.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.grdSentenceCreate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdSentenceCreate.DataRowTemplate = Me.DataRow1
        Me.grdSentenceCreate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSentenceCreate.FixedHeaderRows.Add(Me.ColumnManagerRow2)
        Me.grdSentenceCreate.FooterRows.Add(Me.InsertionRow2)
        Me.grdSentenceCreate.Location = New System.Drawing.Point(1, 1)
        Me.grdSentenceCreate.Name = "grdSentenceCreate"
        Me.grdSentenceCreate.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.grdSentenceCreate.Size = New System.Drawing.Size(519, 207)
        Me.grdSentenceCreate.TabIndex = 3
        Me.grdSentenceCreate.Trimming = System.Drawing.StringTrimming.None
        '
        'DataRow1
        '
        Me.DataRow1.AutoHeightMode = Xceed.Grid.AutoHeightMode.AllContent
        Me.DataRow1.ClipPartialLine = False
        Me.DataRow1.FitHeightToEditors = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(21, 272)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(528, 27)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Tip: You can also create sentence collections using the advanced featured Sentence" & _
            " Collection Editor."
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(216, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(328, 22)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "* Press the Enter key to add a sentence to the list."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Location = New System.Drawing.Point(21, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Sentence Collection:"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Location = New System.Drawing.Point(21, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(157, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Sentence Collection Name:"
        '
        'txtSentenceCollectionName
        '
        Me.txtSentenceCollectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSentenceCollectionName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtSentenceCollectionName.Location = New System.Drawing.Point(199, 8)
        Me.txtSentenceCollectionName.Name = "txtSentenceCollectionName"
        Me.txtSentenceCollectionName.Size = New System.Drawing.Size(343, 21)
        Me.txtSentenceCollectionName.TabIndex = 1
        Me.txtSentenceCollectionName.Text = "My Sentence Collection"
        '
        'Column3
        '
        Me.Column3.CanBeGrouped = False
        Me.Column3.CanBeSorted = False
        Me.Column3.SortDirection = Xceed.Grid.SortDirection.None
        Me.Column3.Title = "Sentences"
        Me.Column3.VisibleIndex = 0
        Me.Column3.Width = 484
        '
        'InsertionCell1
        '
        Me.InsertionCell1.BackColor = System.Drawing.Color.Lavender
        '
        'TextChoice
        '
        Me.TextChoice.CaptionTitle = "(Page Title)"
        Me.TextChoice.Controls.Add(Me.optCreateText)
        Me.TextChoice.Controls.Add(Me.optSelectText)
        Me.TextChoice.FullPage = False
        Me.TextChoice.InactiveBackColor = System.Drawing.Color.Empty
        Me.TextChoice.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TextChoice.InactiveTextColor = System.Drawing.Color.Empty
        Me.TextChoice.Location = New System.Drawing.Point(0, 0)
        Me.TextChoice.Name = "TextChoice"
        Me.TextChoice.SelectBackColor = System.Drawing.Color.Empty
        Me.TextChoice.Selected = False
        Me.TextChoice.SelectTextBackColor = System.Drawing.Color.Empty
        Me.TextChoice.SelectTextColor = System.Drawing.Color.Empty
        Me.TextChoice.Size = New System.Drawing.Size(568, 302)
        Me.TextChoice.SubTitle = "(Page Description not defined)"
        Me.TextChoice.TabIndex = 15
        Me.TextChoice.ToolTip = "Page"
        '
        'optCreateText
        '
        Me.optCreateText.Location = New System.Drawing.Point(17, 54)
        Me.optCreateText.Name = "optCreateText"
        Me.optCreateText.Size = New System.Drawing.Size(362, 27)
        Me.optCreateText.TabIndex = 3
        Me.optCreateText.TabStop = True
        Me.optCreateText.Text = "Create a new text selection."
        '
        'optSelectText
        '
        Me.optSelectText.Location = New System.Drawing.Point(17, 17)
        Me.optSelectText.Name = "optSelectText"
        Me.optSelectText.Size = New System.Drawing.Size(406, 25)
        Me.optSelectText.TabIndex = 2
        Me.optSelectText.TabStop = True
        Me.optSelectText.Text = "Select  a text selection from existing selections."
        '
        'TextCreate
        '
        Me.TextCreate.CaptionTitle = "(Page Title)"
        Me.TextCreate.Controls.Add(Me.txtTextSelection)
        Me.TextCreate.Controls.Add(Me.Label5)
        Me.TextCreate.Controls.Add(Me.Label7)
        Me.TextCreate.Controls.Add(Me.Label8)
        Me.TextCreate.Controls.Add(Me.txtTextSelectionName)
        Me.TextCreate.FullPage = False
        Me.TextCreate.InactiveBackColor = System.Drawing.Color.Empty
        Me.TextCreate.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TextCreate.InactiveTextColor = System.Drawing.Color.Empty
        Me.TextCreate.Location = New System.Drawing.Point(0, 0)
        Me.TextCreate.Name = "TextCreate"
        Me.TextCreate.SelectBackColor = System.Drawing.Color.Empty
        Me.TextCreate.Selected = False
        Me.TextCreate.SelectTextBackColor = System.Drawing.Color.Empty
        Me.TextCreate.SelectTextColor = System.Drawing.Color.Empty
        Me.TextCreate.Size = New System.Drawing.Size(568, 302)
        Me.TextCreate.SubTitle = "(Page Description not defined)"
        Me.TextCreate.TabIndex = 16
        Me.TextCreate.ToolTip = "Page"
        '
        'txtTextSelection
        '
        Me.txtTextSelection.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtTextSelection.Location = New System.Drawing.Point(21, 59)
        Me.txtTextSelection.Multiline = True
        Me.txtTextSelection.Name = "txtTextSelection"
        Me.txtTextSelection.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTextSelection.Size = New System.Drawing.Size(528, 198)
        Me.txtTextSelection.TabIndex = 17
        Me.txtTextSelection.Text = ""
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(16, 275)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(528, 20)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Tip: You can also create text selections using the advanced featured Text Editor."
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Location = New System.Drawing.Point(19, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(115, 12)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Text Selection:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Location = New System.Drawing.Point(19, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(157, 12)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Text Selection Name:"
        '
        'txtTextSelectionName
        '
        Me.txtTextSelectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextSelectionName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtTextSelectionName.Location = New System.Drawing.Point(199, 7)
        Me.txtTextSelectionName.Name = "txtTextSelectionName"
        Me.txtTextSelectionName.Size = New System.Drawing.Size(353, 21)
        Me.txtTextSelectionName.TabIndex = 12
        Me.txtTextSelectionName.Text = "My Text Selection"
        '
        'TextSelect
        '
        Me.TextSelect.CaptionTitle = "(Page Title)"
        Me.TextSelect.Controls.Add(Me.Label6)
        Me.TextSelect.Controls.Add(Me.pnlTextSelections)
        Me.TextSelect.FullPage = False
        Me.TextSelect.InactiveBackColor = System.Drawing.Color.Empty
        Me.TextSelect.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TextSelect.InactiveTextColor = System.Drawing.Color.Empty
        Me.TextSelect.Location = New System.Drawing.Point(0, 0)
        Me.TextSelect.Name = "TextSelect"
        Me.TextSelect.SelectBackColor = System.Drawing.Color.Empty
        Me.TextSelect.Selected = False
        Me.TextSelect.SelectTextBackColor = System.Drawing.Color.Empty
        Me.TextSelect.SelectTextColor = System.Drawing.Color.Empty
        Me.TextSelect.Size = New System.Drawing.Size(568, 302)
        Me.TextSelect.SubTitle = "(Page Description not defined)"
        Me.TextSelect.TabIndex = 17
        Me.TextSelect.ToolTip = "Page"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(21, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(180, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Text Selections:"
        '
        'pnlTextSelections
        '
        Me.pnlTextSelections.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTextSelections.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlTextSelections.Controls.Add(Me.lstTextSelections)
        Me.pnlTextSelections.DockPadding.All = 1
        Me.pnlTextSelections.Location = New System.Drawing.Point(21, 36)
        Me.pnlTextSelections.Name = "pnlTextSelections"
        Me.pnlTextSelections.Size = New System.Drawing.Size(526, 247)
        Me.pnlTextSelections.TabIndex = 3
        '
        'lstTextSelections
        '
        Me.lstTextSelections.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lstTextSelections.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstTextSelections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTextSelections.IntegralHeight = False
        Me.lstTextSelections.Location = New System.Drawing.Point(1, 1)
        Me.lstTextSelections.Name = "lstTextSelections"
        Me.lstTextSelections.Size = New System.Drawing.Size(524, 245)
        Me.lstTextSelections.Sorted = True
        Me.lstTextSelections.TabIndex = 3
        '
        'SentenceSelect
        '
        Me.SentenceSelect.CaptionTitle = "(Page Title)"
        Me.SentenceSelect.Controls.Add(Me.lblSentenceCollections)
        Me.SentenceSelect.Controls.Add(Me.pnlSentenceCollections)
        Me.SentenceSelect.FullPage = False
        Me.SentenceSelect.InactiveBackColor = System.Drawing.Color.Empty
        Me.SentenceSelect.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.SentenceSelect.InactiveTextColor = System.Drawing.Color.Empty
        Me.SentenceSelect.Location = New System.Drawing.Point(0, 0)
        Me.SentenceSelect.Name = "SentenceSelect"
        Me.SentenceSelect.SelectBackColor = System.Drawing.Color.Empty
        Me.SentenceSelect.Selected = False
        Me.SentenceSelect.SelectTextBackColor = System.Drawing.Color.Empty
        Me.SentenceSelect.SelectTextColor = System.Drawing.Color.Empty
        Me.SentenceSelect.Size = New System.Drawing.Size(568, 302)
        Me.SentenceSelect.SubTitle = "(Page Description not defined)"
        Me.SentenceSelect.TabIndex = 18
        Me.SentenceSelect.ToolTip = "Page"
        '
        'lblSentenceCollections
        '
        Me.lblSentenceCollections.Location = New System.Drawing.Point(21, 16)
        Me.lblSentenceCollections.Name = "lblSentenceCollections"
        Me.lblSentenceCollections.Size = New System.Drawing.Size(180, 16)
        Me.lblSentenceCollections.TabIndex = 2
        Me.lblSentenceCollections.Text = "Sentence Collections:"
        '
        'pnlSentenceCollections
        '
        Me.pnlSentenceCollections.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSentenceCollections.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlSentenceCollections.Controls.Add(Me.lstSentenceCollections)
        Me.pnlSentenceCollections.DockPadding.All = 1
        Me.pnlSentenceCollections.Location = New System.Drawing.Point(21, 32)
        Me.pnlSentenceCollections.Name = "pnlSentenceCollections"
        Me.pnlSentenceCollections.Size = New System.Drawing.Size(526, 247)
        Me.pnlSentenceCollections.TabIndex = 1
        '
        'lstSentenceCollections
        '
        Me.lstSentenceCollections.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lstSentenceCollections.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstSentenceCollections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSentenceCollections.IntegralHeight = False
        Me.lstSentenceCollections.Location = New System.Drawing.Point(1, 1)
        Me.lstSentenceCollections.Name = "lstSentenceCollections"
        Me.lstSentenceCollections.Size = New System.Drawing.Size(524, 245)
        Me.lstSentenceCollections.Sorted = True
        Me.lstSentenceCollections.TabIndex = 3
        '
        'WorksheetOptions
        '
        Me.WorksheetOptions.CaptionTitle = "(Page Title)"
        Me.WorksheetOptions.Controls.Add(Me.Label11)
        Me.WorksheetOptions.Controls.Add(Me.txtWorksheetTitle)
        Me.WorksheetOptions.FullPage = False
        Me.WorksheetOptions.InactiveBackColor = System.Drawing.Color.Empty
        Me.WorksheetOptions.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.WorksheetOptions.InactiveTextColor = System.Drawing.Color.Empty
        Me.WorksheetOptions.Location = New System.Drawing.Point(0, 0)
        Me.WorksheetOptions.Name = "WorksheetOptions"
        Me.WorksheetOptions.SelectBackColor = System.Drawing.Color.Empty
        Me.WorksheetOptions.Selected = False
        Me.WorksheetOptions.SelectTextBackColor = System.Drawing.Color.Empty
        Me.WorksheetOptions.SelectTextColor = System.Drawing.Color.Empty
        Me.WorksheetOptions.Size = New System.Drawing.Size(568, 302)
        Me.WorksheetOptions.SubTitle = "(Page Description not defined)"
        Me.WorksheetOptions.TabIndex = 21
        Me.WorksheetOptions.ToolTip = "Page"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(21, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 23)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Title:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWorksheetTitle
        '
        Me.txtWorksheetTitle.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtWorksheetTitle.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(0, Byte))
        Me.txtWorksheetTitle.Location = New System.Drawing.Point(72, 21)
        Me.txtWorksheetTitle.Name = "txtWorksheetTitle"
        Me.txtWorksheetTitle.Size = New System.Drawing.Size(467, 21)
        Me.txtWorksheetTitle.TabIndex = 5
        Me.txtWorksheetTitle.Text = "Vocabulary Challenge"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Location = New System.Drawing.Point(23, 63)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(521, 209)
        Me.Panel1.TabIndex = 7
        '
        'FWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(568, 421)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Vocabulary Wizard"
        Me.TitleMode = Crownwood.DotNetMagic.Forms.WizardDialog.TitleModes.None
        Me.Welcome.ResumeLayout(False)
        Me.WordListSelect.ResumeLayout(False)
        Me.pnlWordListFiles.ResumeLayout(False)
        Me.Finish.ResumeLayout(False)
        Me.WordListChoice.ResumeLayout(False)
        Me.WordListCreate.ResumeLayout(False)
        Me.pnlWordListGrid.ResumeLayout(False)
        CType(Me.grdWordList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InsertionRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Worksheets.ResumeLayout(False)
        Me.pnlWorksheets.ResumeLayout(False)
        Me.SentenceChoice.ResumeLayout(False)
        Me.SentenceCreate.ResumeLayout(False)
        Me.pnlGridSentenceCreate.ResumeLayout(False)
        CType(Me.grdSentenceCreate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InsertionRow2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TextChoice.ResumeLayout(False)
        Me.TextCreate.ResumeLayout(False)
        Me.TextSelect.ResumeLayout(False)
        Me.pnlTextSelections.ResumeLayout(False)
        Me.SentenceSelect.ResumeLayout(False)
        Me.pnlSentenceCollections.ResumeLayout(False)
        Me.WorksheetOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
