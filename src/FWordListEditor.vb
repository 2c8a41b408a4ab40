' Edits a word list of four columns (Word, Level, Classification, Clue) in a grid that is built in
' code, and saves it as an indented UTF-16 XML file with a .vwl extension. On load the form reads
' a pipe-delimited dictionary into mastrDictionary, builds the DotNetBar menus and toolbars,
' creates the grid and starts an empty list. Menu and toolbar clicks are dispatched by item name
' in DotNetBarManager_ItemClick. New, open, combine, import, distill and close all call
' CheckIsDirty first, and every path that rebuilds the list goes through PrepareGridControl. Three
' shared fields hold the editor's state: m_blnBlockGridEvents silences the grid handlers during
' rebuilds and saves, m_blnIsDirty together with m_btnSave tracks unsaved changes, and
' m_strFilePath holds the current file.
Imports System.Xml

Public Class FWordListEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Declarations "

    ''' <summary>
    ''' The grid is created by InitiateGridControl, not by the designer. Because the field is
    ''' WithEvents, assigning it attaches the grdWordList_* handlers below.
    ''' </summary>
    Public WithEvents grdWordList As Xceed.Grid.GridControl
    ''' <summary>
    ''' Mirrors the grid's current cell and is set in grdWordList_CurrentCellChanged. Because it is
    ''' WithEvents, each reassignment moves the EnteringEdit, LeavingEdit and ValueChanging handlers
    ''' from the old cell to the new one.
    ''' </summary>
    Friend WithEvents CurrentCell As Xceed.Grid.Cell
    ''' <summary>
    ''' PrepareGridControl replaces this footer row on every rebuild. The WithEvents binding then
    ''' moves EditBegun and EditEnded to the new instance.
    ''' </summary>
    Friend WithEvents insertionRow As Xceed.Grid.InsertionRow
    Friend WithEvents numberedRowSelector As Xceed.Grid.RowSelector

    ''' <summary>
    ''' A single spell-check form is reused for every check. Load calls its SetupSpellChecker once,
    ''' and each check sets its Owner to this form.
    ''' </summary>
    Private frmSpellCheck As New FSpellCheck
    Friend WithEvents m_objListBox As System.Windows.Forms.ListBox = New System.Windows.Forms.ListBox

    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 65843 rows by 3 columns. OpenDictionary fills
    ''' columns 0 and 1 of each row, one row per line of the dictionary file. The whole array is
    ''' passed to FDictionary.
    ''' </summary>
    Public mastrDictionary(65842, 2) As String
    Private m_blnFormLoading As Boolean = False
    Private m_blnBlockClickEvents As Boolean = False
    ''' <summary>
    ''' While True, the grid event handlers return at once, so bulk rebuilds and saves neither mark
    ''' the list dirty nor trigger auto spell or dictionary. PrepareGridControl and SaveData raise
    ''' the flag and clear it again when they finish.
    ''' </summary>
    Private m_blnBlockGridEvents As Boolean = False
    ''' <summary>
    ''' Once True, later CombineWordLists calls append to the grid without rebuilding it.
    ''' PrepareGridControl resets it, so New, Open, Import and Distill all end combining mode.
    ''' </summary>
    Private m_blnCombiningLists As Boolean = False
    Public m_blnIsDirty As Boolean = False
    ''' <summary>
    ''' An empty value means the list has never been saved, so SaveWordList falls through to
    ''' SaveWordListAs.
    ''' </summary>
    Private m_strFilePath As String = String.Empty
    Private m_strDatabaseFilePath As String = String.Empty
    ''' <summary>
    ''' Set in SetupBars to the status-bar progress item. ConvertDatabaseLists advances it once per
    ''' converted list.
    ''' </summary>
    Public ProgressBar As DevComponents.DotNetBar.ProgressBarItem
    ''' <summary>
    ''' Holds the File-menu Save item. The toolbar Save button created later in SetupBars is a
    ''' separate object that shares only its name.
    ''' </summary>
    Private m_btnSave As DevComponents.DotNetBar.ButtonItem
    Private m_btnSaveAs As DevComponents.DotNetBar.ButtonItem
    Private m_btnPrint As DevComponents.DotNetBar.ButtonItem
    Private m_btnPrintPreview As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' These New instances are placeholders. SetupBars replaces each of them with the item it
    ''' actually places on a bar.
    ''' </summary>
    Private m_btnCopy As New DevComponents.DotNetBar.ButtonItem
    Private m_btnCut As New DevComponents.DotNetBar.ButtonItem
    Private m_btnPaste As New DevComponents.DotNetBar.ButtonItem
    Private m_btnAutoSpellCheck As New DevComponents.DotNetBar.ButtonItem
    Private m_btnAutoDictionary As New DevComponents.DotNetBar.ButtonItem
    Private m_btnSpellCheck As New DevComponents.DotNetBar.ButtonItem
    Private m_btnDeleteSelectedRows As New DevComponents.DotNetBar.ButtonItem
    Private m_btnDeleteNonSelectedRows As New DevComponents.DotNetBar.ButtonItem
    Private m_btnAddItem As New DevComponents.DotNetBar.ButtonItem

#End Region

#Region " Routines "

#Region " Main Form "

    ''' <summary>
    ''' The order of the steps matters. SetupBars must run before NewGridTable, because
    ''' EnableToolbarButtons writes to m_btnSave and its siblings, which are Nothing until SetupBars
    ''' assigns them. InitiateGridControl must run before NewGridTable, because PrepareGridControl
    ''' works on grdWordList.
    ''' </summary>
    Private Sub FWordListEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Cursor.Current = Cursors.WaitCursor
            m_blnFormLoading = True

            'Populate spell-check dictionary.
            Call OpenDictionary()

            'Position the form on the screen.
            Me.Height = MStart.Workspace.AppSettings.EditorSize.Height
            Me.Width = MStart.Workspace.AppSettings.EditorSize.Width
            ' Centers the form over the workspace. For example, with a workspace Left of 100 and
            ' Width of 1000 and a form Width of 600, Left becomes 100 + 500 - 300 = 400.
            Me.Left = MStart.Workspace.Left + CInt(MStart.Workspace.Width / 2) - CInt(Me.Width / 2)
            Me.Top = MStart.Workspace.Top + CInt(MStart.Workspace.Height / 2) - CInt(Me.Height / 2)

            Call SetupBars()
            Call InitiateGridControl()
            Call NewGridTable()
            Call ResizeGrid()

            ' The saved auto-check states are restored here, after SetupBars, which creates both
            ' items with Checked = False.
            m_btnAutoSpellCheck.Checked = MStart.Workspace.AppSettings.WordListEditorAutoSpell
            m_btnAutoDictionary.Checked = MStart.Workspace.AppSettings.WordListEditorAutoDict
            frmSpellCheck.SetupSpellChecker()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            Cursor.Current = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Runs on every activation, not just the first, so the loading flag stays True only until the
    ''' form is first shown.
    ''' </summary>
    Private Sub FWordListEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        m_blnFormLoading = False
    End Sub

    Private Sub FWordListEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            ' CheckIsDirty returns True when the user cancels or when the save fails, and either
            ' case keeps the form open. The two auto settings below are stored even when closing
            ' is cancelled.
            If CheckIsDirty() Then e.Cancel = True 'User hits <Cancel>.
            MStart.Workspace.AppSettings.WordListEditorAutoSpell = m_btnAutoSpellCheck.Checked
            MStart.Workspace.AppSettings.WordListEditorAutoDict = m_btnAutoDictionary.Checked

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' The size is saved only in the Normal window state, so the maximized or minimized dimensions
    ''' never replace the stored editor size.
    ''' </summary>
    Private Sub FWordListEditor_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Try
            If Me.WindowState = FormWindowState.Normal Then
                MStart.Workspace.AppSettings.EditorSize.Height = Me.Height
                MStart.Workspace.AppSettings.EditorSize.Width = Me.Width
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Builds four bars in this order: menu bar (index 0), standard toolbar (1), task pane (2) and
    ''' status bar (3). FWordListEditor_Resize relies on the status bar being index 3. Each item
    ''' placed on a bar is a different object from the copy registered in the manager's Items
    ''' collection. Clicks are routed by item Name, so a menu item and a toolbar button with the
    ''' same name run the same action.
    ''' </summary>
    Private Sub SetupBars()

        'Description: Set menu bar properties.
        Try
            With DotNetBarManager
                DotNetBarManager.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
                .Images = imglstToolBar
                .AllowUserBarCustomize = False
                .ShowCustomizeContextMenu = False
                .ShowShortcutKeysInToolTips = True

                Dim barMenuBar As New DevComponents.DotNetBar.Bar("Menu Bar")
                barMenuBar.MenuBar = True
                barMenuBar.Stretch = True
                barMenuBar.WrapItemsDock = True
                barMenuBar.CanCustomize = False
                barMenuBar.CustomBar = False
                barMenuBar.DisplayMoreItemsOnMenu = True
                .Bars.Add(barMenuBar)
                barMenuBar.DockSide = DevComponents.DotNetBar.eDockSide.Top

                'File
                Dim btnMenuItem As New DevComponents.DotNetBar.ButtonItem("btnFile", "File")
                barMenuBar.Items.Add(btnMenuItem)

                Dim btnNew As New DevComponents.DotNetBar.ButtonItem("btnNewWordList", "New...")
                btnNew.ImageIndex = 0
                btnNew.Category = "File"
                btnMenuItem.SubItems.Add(btnNew)
                ' The manager receives a copy, so later changes to the bar item, such as Enabled,
                ' do not affect this registered copy.
                .Items.Add(btnNew.Copy)

                Dim btnOpen As New DevComponents.DotNetBar.ButtonItem("btnEditWordList", "Open...")
                btnOpen.ImageIndex = 1
                btnOpen.Category = "File"
                btnMenuItem.SubItems.Add(btnOpen)
                .Items.Add(btnOpen.Copy)

                Dim btnSave As New DevComponents.DotNetBar.ButtonItem("btnSave", "Save")
                btnSave.ImageIndex = 2
                btnSave.BeginGroup = True
                btnSave.Enabled = False
                btnMenuItem.SubItems.Add(btnSave)
                .Items.Add(btnSave.Copy)
                ' Only the menu instance is kept in the field, so EnableToolbarButtons and the
                ' save routines toggle this menu item.
                m_btnSave = btnSave

                Dim btnSaveAs As New DevComponents.DotNetBar.ButtonItem("btnSaveAs", "Save As...")
                btnSaveAs.Category = "File"
                btnSaveAs.Enabled = False
                btnMenuItem.SubItems.Add(btnSaveAs)
                .Items.Add(btnSaveAs.Copy)
                m_btnSaveAs = btnSaveAs

                Dim btnPrint As New DevComponents.DotNetBar.ButtonItem("btnPrint", "Print...")
                btnPrint.ImageIndex = 3
                btnPrint.Enabled = False
                btnPrint.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlP)
                btnPrint.BeginGroup = True
                btnMenuItem.SubItems.Add(btnPrint)
                .Items.Add(btnPrint.Copy)
                m_btnPrint = btnPrint

                Dim btnPrintPreview As New DevComponents.DotNetBar.ButtonItem("btnPrintPreview", "Print Preview...")
                btnPrintPreview.ImageIndex = 4
                btnPrintPreview.Enabled = False
                btnMenuItem.SubItems.Add(btnPrintPreview)
                .Items.Add(btnPrintPreview.Copy)
                m_btnPrintPreview = btnPrintPreview

                Dim btnExit As New DevComponents.DotNetBar.ButtonItem("btnExit", "Exit")
                btnExit.BeginGroup = True
                btnExit.Category = "File"
                btnMenuItem.SubItems.Add(btnExit)
                .Items.Add(btnExit.Copy)

                'Edit
                btnMenuItem = New DevComponents.DotNetBar.ButtonItem("btnEdit", "Edit")
                barMenuBar.Items.Add(btnMenuItem)

                Dim btnAdd As New DevComponents.DotNetBar.ButtonItem("btnAddItem", "&Add Item")
                btnAdd.BeginGroup = True
                btnAdd.ImageIndex = 26
                btnAdd.Enabled = False
                btnAdd.Category = "Edit"
                btnMenuItem.SubItems.Add(btnAdd)
                .Items.Add(btnAdd.Copy)

                Dim btnDelete As New DevComponents.DotNetBar.ButtonItem("btnDeleteSelectedRows", "Delete &Selected Rows")
                btnDelete.BeginGroup = True
                btnDelete.ImageIndex = 11
                btnDelete.Enabled = False
                btnDelete.Category = "Edit"
                btnMenuItem.SubItems.Add(btnDelete)
                .Items.Add(btnDelete.Copy)
                m_btnDeleteSelectedRows = btnDelete

                btnDelete = New DevComponents.DotNetBar.ButtonItem("btnDeleteNonSelectedRows", "Delete Non-Selected Rows")
                btnDelete.ImageIndex = 13
                btnDelete.Enabled = False
                btnDelete.Category = "Edit"
                btnMenuItem.SubItems.Add(btnDelete)
                .Items.Add(btnDelete.Copy)
                m_btnDeleteNonSelectedRows = btnDelete

                'Tools
                btnMenuItem = New DevComponents.DotNetBar.ButtonItem("btnTools", "Tools")
                barMenuBar.Items.Add(btnMenuItem)

                Dim btnSpellCheck As New DevComponents.DotNetBar.ButtonItem("btnSpellCheck", "Spell Checker")
                btnSpellCheck.ImageIndex = 18
                btnSpellCheck.Enabled = False
                btnSpellCheck.Category = "Tools"
                btnSpellCheck.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F7)
                btnMenuItem.SubItems.Add(btnSpellCheck)
                .Items.Add(btnSpellCheck.Copy)
                m_btnSpellCheck = btnSpellCheck

                ' A checkable item. DotNetBarManager_ItemClick flips its Checked state by hand on
                ' every click.
                Dim btnAutoSpell As New DevComponents.DotNetBar.ButtonItem("btnAutoSpellCheck", "Auto Spell Checker")
                btnAutoSpell.Category = "Tools"
                btnAutoSpell.Checked = False
                btnMenuItem.SubItems.Add(btnAutoSpell)
                .Items.Add(btnAutoSpell.Copy)
                m_btnAutoSpellCheck = btnAutoSpell

                Dim btnDictionary As New DevComponents.DotNetBar.ButtonItem("btnDictionary", "Dictionary...")
                btnDictionary.ImageIndex = 21
                btnDictionary.Enabled = True
                btnDictionary.Category = "Tools"
                btnDictionary.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
                btnDictionary.BeginGroup = True
                btnMenuItem.SubItems.Add(btnDictionary)
                .Items.Add(btnDictionary.Copy)

                Dim btnAutoDictionary As New DevComponents.DotNetBar.ButtonItem("btnAutoDictionary", "Auto Dictionary")
                btnAutoDictionary.Category = "Tools"
                btnAutoDictionary.Checked = False
                btnMenuItem.SubItems.Add(btnAutoDictionary)
                .Items.Add(btnAutoDictionary.Copy)
                m_btnAutoDictionary = btnAutoDictionary

                Dim btnConvertDB As New DevComponents.DotNetBar.ButtonItem("btnConvertDB", "Convert Legacy Database...")
                btnConvertDB.BeginGroup = True
                btnConvertDB.Category = "Tools"
                btnMenuItem.SubItems.Add(btnConvertDB)
                .Items.Add(btnConvertDB.Copy)

                Dim btnMagicDistiller As New DevComponents.DotNetBar.ButtonItem("btnMagicDistiller", "Magic Text Distiller...")
                btnMagicDistiller.Category = "Tools"
                btnMenuItem.SubItems.Add(btnMagicDistiller)
                .Items.Add(btnMagicDistiller.Copy)

                Dim btnImport As New DevComponents.DotNetBar.ButtonItem("btnImportDelimitedText", "Import List from Delimited Text File...")
                btnImport.Category = "Import"
                btnMenuItem.SubItems.Add(btnImport)
                .Items.Add(btnImport.Copy)

                Dim btnSearch As New DevComponents.DotNetBar.ButtonItem("btnSearch", "Search and Retrieve...")
                btnSearch.ImageIndex = 20
                btnSearch.Enabled = True
                btnSearch.Category = "Tools"
                btnSearch.BeginGroup = True
                btnMenuItem.SubItems.Add(btnSearch)
                .Items.Add(btnSearch.Copy)

                Dim btnCombine As New DevComponents.DotNetBar.ButtonItem("btnCombineWordLists", "Combine Lists...")
                btnCombine.ImageIndex = 15
                btnCombine.Category = "Tools"
                btnMenuItem.SubItems.Add(btnCombine)
                .Items.Add(btnCombine.Copy)

                'Options
                Dim btnOptions As New DevComponents.DotNetBar.ButtonItem("btnOptions", "Options...")
                btnOptions.Category = "Tools"
                btnOptions.BeginGroup = True
                btnMenuItem.SubItems.Add(btnOptions)
                .Items.Add(btnOptions.Copy)

                'Help
                btnMenuItem = New DevComponents.DotNetBar.ButtonItem("btnHelp", "Help")
                barMenuBar.Items.Add(btnMenuItem)

                Dim btnHelpContents As New DevComponents.DotNetBar.ButtonItem("btnHelpContents", "Help...")
                btnHelpContents.Category = "Help"
                btnHelpContents.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
                btnMenuItem.SubItems.Add(btnHelpContents)
                .Items.Add(btnHelpContents.Copy)

                'Standard Bar
                Dim barStandardToolbar As New DevComponents.DotNetBar.Bar("Standard")
                barStandardToolbar.LayoutType = DevComponents.DotNetBar.eLayoutType.Toolbar
                barStandardToolbar.DockLine = 1
                barStandardToolbar.CanHide = False
                barStandardToolbar.CanCustomize = False
                barStandardToolbar.CustomBar = False
                barStandardToolbar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.None
                barStandardToolbar.Stretch = True
                barStandardToolbar.WrapItemsDock = True
                .Bars.Add(barStandardToolbar)
                barStandardToolbar.DockSide = DevComponents.DotNetBar.eDockSide.Top

                ' Toolbar buttons are new objects reusing the menu names, so
                ' DotNetBarManager_ItemClick dispatches them the same way. Only Cut, Copy, Paste
                ' and Add Item are kept in fields here. The toolbar Save, Delete and Spell Checker
                ' buttons are not the objects held in m_btnSave, m_btnDeleteSelectedRows or
                ' m_btnSpellCheck.
                btnSave = New DevComponents.DotNetBar.ButtonItem("btnSave")
                btnSave.ImageIndex = 2
                btnSave.Enabled = False
                btnSave.Category = "Standard"
                btnSave.Tooltip = "Save"
                barStandardToolbar.Items.Add(btnSave)

                Dim btnCut As New DevComponents.DotNetBar.ButtonItem("btnCut")
                btnCut.ImageIndex = 5
                btnCut.Enabled = False
                btnCut.BeginGroup = True
                btnCut.Category = "Standard"
                btnCut.Tooltip = "Cut  Ctrl+X"
                barStandardToolbar.Items.Add(btnCut)
                m_btnCut = btnCut

                Dim btnCopy As New DevComponents.DotNetBar.ButtonItem("btnCopy")
                btnCopy.ImageIndex = 7
                btnCopy.Enabled = False
                btnCopy.Category = "Standard"
                btnCopy.Tooltip = "Copy  Ctrl+C"
                barStandardToolbar.Items.Add(btnCopy)
                m_btnCopy = btnCopy

                Dim btnPaste As New DevComponents.DotNetBar.ButtonItem("btnPaste")
                btnPaste.ImageIndex = 9
                btnPaste.Enabled = False
                btnPaste.Category = "Standard"
                btnPaste.Tooltip = "Paste  Ctrl+V"
                barStandardToolbar.Items.Add(btnPaste)
                m_btnPaste = btnPaste

                btnDelete = New DevComponents.DotNetBar.ButtonItem("btnDeleteSelectedRows")
                btnDelete.ImageIndex = 11
                btnDelete.BeginGroup = True
                btnDelete.Enabled = False
                btnDelete.Category = "Standard"
                btnDelete.Tooltip = "Delete Selected Rows"
                barStandardToolbar.Items.Add(btnDelete)
                btnDelete = New DevComponents.DotNetBar.ButtonItem("btnDeleteNonSelectedRows")
                btnDelete.ImageIndex = 13
                btnDelete.Enabled = False
                btnDelete.Category = "Standard"
                btnDelete.Tooltip = "Delete Non-Selected Rows"
                barStandardToolbar.Items.Add(btnDelete)

                btnSpellCheck = New DevComponents.DotNetBar.ButtonItem("btnSpellCheck")
                btnSpellCheck.ImageIndex = 18
                btnSpellCheck.Enabled = False
                btnSpellCheck.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F7)
                btnSpellCheck.BeginGroup = True
                btnSpellCheck.Category = "Standard"
                btnSpellCheck.Tooltip = "Spell Checker"
                barStandardToolbar.Items.Add(btnSpellCheck)

                btnAdd = New DevComponents.DotNetBar.ButtonItem("btnAddItem")
                btnAdd.ImageIndex = 26
                btnAdd.Enabled = False
                btnAdd.BeginGroup = True
                btnAdd.Category = "Standard"
                btnAdd.Tooltip = "Add Item (Enter)"
                barStandardToolbar.Items.Add(btnAdd)
                m_btnAddItem = btnAdd

                'TaskBar
                Dim barTaskBar As New DevComponents.DotNetBar.Bar("TaskBar")
                .Bars.Add(barTaskBar)
                barTaskBar.LayoutType = DevComponents.DotNetBar.eLayoutType.TaskList
                barTaskBar.Stretch = True
                barTaskBar.EqualButtonSize = True
                barTaskBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
                barTaskBar.Text = "Tasks"
                barTaskBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
                barTaskBar.CanDockBottom = False
                barTaskBar.CanDockTop = False
                barTaskBar.CanUndock = False
                barTaskBar.CanCustomize = False
                barTaskBar.CustomBar = False
                barTaskBar.AutoHideVisible = False
                barTaskBar.CanAutoHide = False
                barTaskBar.CanHide = False
                barTaskBar.DockedBorderStyle = DevComponents.DotNetBar.eBorderType.SingleLine
                barTaskBar.DockSide = DevComponents.DotNetBar.eDockSide.Left

                btnNew = New DevComponents.DotNetBar.ButtonItem("btnNewWordList")
                btnNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                btnNew.ForeColor = System.Drawing.Color.Blue
                btnNew.HotFontUnderline = True
                btnNew.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                btnNew.ImageIndex = 0
                btnNew.Category = "TaskBar"
                btnNew.Text = "Create a New List"
                btnNew.Tooltip = "Create a new word list."
                barTaskBar.Items.Add(btnNew)

                btnOpen = New DevComponents.DotNetBar.ButtonItem("btnEditWordList")
                btnOpen.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                btnOpen.ForeColor = System.Drawing.Color.Blue
                btnOpen.Stretch = True
                btnOpen.HotFontUnderline = True
                btnOpen.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                btnOpen.ImageIndex = 1
                btnOpen.Category = "TaskBar"
                btnOpen.Text = "Open a List"
                btnOpen.Tooltip = "Open a list for editing."
                btnOpen.BeginGroup = True
                barTaskBar.Items.Add(btnOpen)

                btnDictionary = New DevComponents.DotNetBar.ButtonItem("btnDictionary")
                btnDictionary.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                btnDictionary.ForeColor = System.Drawing.Color.Blue
                btnDictionary.HotFontUnderline = True
                btnDictionary.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                btnDictionary.ImageIndex = 21
                btnDictionary.Category = "TaskBar"
                btnDictionary.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
                btnDictionary.Text = "Dictionary"
                btnDictionary.Tooltip = "Find definitions in the dictionary."
                btnDictionary.BeginGroup = True
                barTaskBar.Items.Add(btnDictionary)

                btnSearch = New DevComponents.DotNetBar.ButtonItem("btnSearch")
                btnSearch.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                btnSearch.ForeColor = System.Drawing.Color.Blue
                btnSearch.HotFontUnderline = True
                btnSearch.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                btnSearch.ImageIndex = 20
                btnSearch.Category = "TaskBar"
                btnSearch.Text = "Search and Retrieve"
                btnSearch.Tooltip = "Search for and retrieve words from list files."
                btnSearch.BeginGroup = True
                barTaskBar.Items.Add(btnSearch)

                btnCombine = New DevComponents.DotNetBar.ButtonItem("btnCombineWordLists")
                btnCombine.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                btnCombine.ForeColor = System.Drawing.Color.Blue
                btnCombine.HotFontUnderline = True
                btnCombine.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                btnCombine.ImageIndex = 15
                btnCombine.Category = "TaskBar"
                btnCombine.Text = "Combine Lists"
                btnCombine.Tooltip = "Combine word lists."
                btnCombine.BeginGroup = True
                barTaskBar.Items.Add(btnCombine)

                Dim lblItem As New DevComponents.DotNetBar.LabelItem("btnItem1")
                lblItem.Category = "TaskBar"
                lblItem.SingleLineColor = System.Drawing.SystemColors.ControlDark
                lblItem.BeginGroup = True
                lblItem.Width = 150
                barTaskBar.Items.Add(lblItem)
                .Items.Add(lblItem.Copy)

                'Status Bar
                Dim barStatusBar As New DevComponents.DotNetBar.Bar("StatusBar")
                barStatusBar.ItemSpacing = 2
                barStatusBar.Stretch = True
                barStatusBar.DockLine = 1
                barStatusBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
                barStatusBar.LockDockPosition = True
                barStatusBar.WrapItemsDock = True
                barStatusBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.None
                .Bars.Add(barStatusBar)
                barStatusBar.DockSide = DevComponents.DotNetBar.eDockSide.Bottom

                lblItem = New DevComponents.DotNetBar.LabelItem("lblSpacer1")
                lblItem.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
                lblItem.SingleLineColor = System.Drawing.SystemColors.ControlDark
                lblItem.Text = ""
                lblItem.Stretch = True
                barStatusBar.Items.Add(lblItem)
                .Items.Add(lblItem.Copy)

                Dim barProgress As New DevComponents.DotNetBar.ProgressBarItem("ProgressBar")
                barProgress.Width = 120
                barProgress.Height = 18
                barStatusBar.Items.Add(barProgress)
                .Items.Add(barProgress.Copy)
                ProgressBar = barProgress

            End With

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name, not on the object, so every menu, toolbar and
    ''' task-pane item sharing a name runs the same case. Opening any top-level menu title disables
    ''' Cut, Copy and Paste, and only CurrentCell_EnteringEdit turns them back on. Names without a
    ''' case are ignored.
    ''' </summary>
    Private Sub DotNetBarManager_ItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles DotNetBarManager.ItemClick

        Try
            Dim btnItem As DevComponents.DotNetBar.BaseItem = DirectCast(sender, DevComponents.DotNetBar.BaseItem)
            Select Case btnItem.Name
                Case "btnFile" : Call EnableEditButtons(False)
                Case "btnExit" : Me.Close()
                Case "btnEdit" : Call EnableEditButtons(False)
                Case "btnTools" : Call EnableEditButtons(False)
                Case "btnHelp" : Call EnableEditButtons(False)

                Case "btnSave" : Call SaveWordList()
                Case "btnSaveAs" : Call SaveWordListAs()
                Case "btnPrintPreview" : grdWordList.PrintPreview()
                Case "btnPrint" : grdWordList.Print()
                Case "btnCut" : Call TextEdit("Cut")
                Case "btnCopy" : Call TextEdit("Copy")
                Case "btnPaste" : Call TextEdit("Paste")
                Case "btnDeleteSelectedRows" : Call DeleteSelectedRows()
                Case "btnDeleteNonSelectedRows" : Call DeleteNonSelectedRows()
                Case "btnNewWordList" : Call NewWordList()
                Case "btnEditWordList" : Call EditWordList()
                Case "btnCombineWordLists" : Call CombineWordLists()
                Case "btnImportDelimitedText" : Call ImportDelimitedTextFile()
                Case "btnConvertDB" : Call ConvertDatabaseLists()
                Case "btnSpellCheck" : Call CheckSpelling()
                ' Ending the insertion row's edit commits its values as a new data row and raises
                ' insertionRow_EditEnded, the same as pressing Enter in the row.
                Case "btnAddItem" : insertionRow.EndEdit()
                Case "btnDictionary" : Call ShowDictionary()

                Case "btnOptions"
                    Dim frmEditorOptions As New FEditorOptions
                    frmEditorOptions.ShowDialog()

                Case "btnSearch"
                    ' The search form is modeless and receives this editor in its constructor.
                    Dim frmSearch As New FWordListSearch(Me)
                    frmSearch.Owner = Me
                    frmSearch.Show()

                ' Inverts the check mark. The stored setting is written from it in
                ' FWordListEditor_Closing.
                Case "btnAutoSpellCheck"
                    If m_btnAutoSpellCheck.Checked Then
                        m_btnAutoSpellCheck.Checked = False
                    Else
                        m_btnAutoSpellCheck.Checked = True
                    End If

                Case "btnAutoDictionary"
                    If m_btnAutoDictionary.Checked Then
                        m_btnAutoDictionary.Checked = False
                    Else
                        m_btnAutoDictionary.Checked = True
                    End If

                Case "btnMagicDistiller"
                    Call MagicDistiller()

                Case "btnHelpContents" : Call ShowHelp()

                Case Else
            End Select


        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Acts only while the grid's current cell is in edit mode. It then forwards the command to
    ''' that cell's editor, which is used as a GridTextBox. If the editor is of another type, the
    ''' conversion throws and the exception goes to the handler.
    ''' </summary>
    Private Sub TextEdit(ByVal strEdit As String)

        Try
            If Not grdWordList.CurrentCell Is Nothing Then
                If grdWordList.CurrentCell.IsBeingEdited Then
                    Dim objTextBox As Xceed.Grid.Editors.GridTextBox = grdWordList.CurrentCell.CurrentEditor
                    Select Case strEdit
                        Case "Cut" : objTextBox.Cut()
                        Case "Copy" : objTextBox.Copy()
                        Case "Paste" : objTextBox.Paste()
                    End Select
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub EnableEditButtons(ByVal blnEnable As Boolean)

        Try
            If blnEnable Then
                m_btnCut.Enabled = True
                m_btnCopy.Enabled = True
                m_btnPaste.Enabled = True
            Else
                m_btnCut.Enabled = False
                m_btnCopy.Enabled = False
                m_btnPaste.Enabled = False
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Switches the row-delete, Save, Save As, Print and Print Preview items together. Add Item and
    ''' Spell Checker are handled by the insertion-row events instead.
    ''' </summary>
    Private Sub EnableToolbarButtons(ByVal blnEnable As Boolean)

        Try
            If Not blnEnable Then
                m_btnDeleteSelectedRows.Enabled = False
                m_btnDeleteNonSelectedRows.Enabled = False
                m_btnSave.Enabled = False
                m_btnSaveAs.Enabled = False
                m_btnPrint.Enabled = False
                m_btnPrintPreview.Enabled = False
            Else
                m_btnDeleteSelectedRows.Enabled = True
                m_btnDeleteNonSelectedRows.Enabled = True
                m_btnSave.Enabled = True
                m_btnSaveAs.Enabled = True
                m_btnPrint.Enabled = True
                m_btnPrintPreview.Enabled = True
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub ShowHelp()

        Try
            ' HelpFile is appended to the startup path with no separator added, then the editor's
            ' topic is opened in it.
            Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Word_List_Editor.htm")

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

#End Region

#Region " Spell Checker, Dictionary, and Convert Miscellaneous Words "

    ''' <summary>
    ''' Reads the CurrentCell field, not the grid, so nothing happens until some cell has become
    ''' current. A cell in edit mode has only its editor text checked. Otherwise the whole grid is
    ''' checked, provided it has at least one data row.
    ''' </summary>
    Private Sub CheckSpelling()

        Try
            frmSpellCheck.Owner = Me
            If Not CurrentCell Is Nothing Then
                If CurrentCell.IsBeingEdited Then
                    Dim objEditText As Xceed.Grid.Editors.GridTextBox = grdWordList.CurrentCell.CellEditor
                    frmSpellCheck.SpellCheckGridTextBox(objEditText)
                Else
                    If grdWordList.DataRows.Count > 0 Then
                        frmSpellCheck.SpellCheckGrid(grdWordList)
                    End If
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Checks only the last entry of DataRows, which insertionRow_EditEnded treats as the row just
    ''' added. With zero rows the index is -1, and the resulting exception goes to the handler.
    ''' </summary>
    Private Sub CheckAutoSpelling()

        Try
            Dim objRow As Xceed.Grid.DataRow = grdWordList.DataRows(grdWordList.DataRows.Count - 1)
            If Not objRow Is Nothing Then
                frmSpellCheck.Owner = Me
                frmSpellCheck.SpellCheckGridRow(objRow, True)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the dictionary with no preset word. A definition returned with OK is passed to
    ''' InsertClue unless it is empty or whitespace.
    ''' </summary>
    Private Sub ShowDictionary()

        Try
            Dim frmDictionary As New FDictionary(mastrDictionary)
            Dim enuDialogResult As DialogResult = frmDictionary.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                If Not frmDictionary.Definition.Trim = String.Empty Then
                    Call InsertClue(frmDictionary.Definition)
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Same as the overload above, but the dialog opens on the given word.
    ''' grdWordList_CurrentColumnChanged calls this with the insertion row's Word text.
    ''' </summary>
    Private Sub ShowDictionary(ByVal word As String)

        Try
            Dim frmDictionary As New FDictionary(word, mastrDictionary)
            Dim enuDialogResult As DialogResult = frmDictionary.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                If Not frmDictionary.Definition.Trim = String.Empty Then
                    Call InsertClue(frmDictionary.Definition)
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Writes a clue into column 3. It targets the insertion row when that row is being edited;
    ''' otherwise it targets the current data row, provided the list has rows and the insertion row
    ''' is not current. In every other case it explains with a message. It does nothing if the grid
    ''' is hidden or has no columns.
    ''' </summary>
    Public Sub InsertClue(ByVal strClue As String)

        Try
            If grdWordList.Visible = False Or grdWordList.Columns.Count = 0 Then Exit Sub
            If insertionRow.IsBeingEdited Then
                insertionRow.Cells(3).Value = strClue
            Else
                If grdWordList.DataRows.Count > 0 Then
                    If Not insertionRow.IsCurrent Then
                        Dim objDataRow As Xceed.Grid.DataRow = grdWordList.CurrentRow
                        ' A list opened by EditWordList takes its columns from the file, so the
                        ' count is checked before cell 3 is written. Rows with another column
                        ' count fall through to the message.
                        If objDataRow.Cells.Count = 4 Then
                            objDataRow.Cells(3).Value = strClue
                            Return
                        End If
                    End If
                End If
                MessageBox.Show("The insertion row must be in edit mode or a data row must be selected before a definition can be added.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

#End Region

#Region " Xceed Grid Control "

    ''' <summary>
    ''' Runs once, at load. It creates the grid, fills pnlGrid with it, and assigns it to the
    ''' WithEvents field, which connects the grid handlers.
    ''' </summary>
    Private Sub InitiateGridControl()

        Try
            grdWordList = New Xceed.Grid.GridControl
            pnlGrid.Controls.Add(grdWordList)
            grdWordList.Dock = DockStyle.Fill
            grdWordList.BorderStyle = BorderStyle.None
            grdWordList.BackColor = SystemColors.ControlLightLight
            grdWordList.Name = "grdWordList"

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Resets the grid to an empty state with no columns. Callers must then add columns
    ''' (NewGridTable) or bind a DataSource (EditWordList). Event handling is blocked for the whole
    ''' reset. The reset ends by rebuilding the column header row, a fresh insertion row and a
    ''' numbered-row data template, and by leaving combining mode.
    ''' </summary>
    Public Sub PrepareGridControl()

        Try
            m_blnBlockGridEvents = True
            Try
                ' Each clearing step has its own empty Catch, so a failure in one step does not
                ' stop the others. The insertion row's edit is ended while events are blocked, so
                ' insertionRow_EditEnded returns early and no auto spell check runs.
                If Not insertionRow Is Nothing Then insertionRow.EndEdit()
            Catch exException As Exception
            End Try
            Try
                grdWordList.Clear()
            Catch exException As Exception
            End Try
            Try
                grdWordList.DataRows.Clear()
            Catch exException As Exception
            End Try
            Try
                grdWordList.Columns.Clear()
            Catch exException As Exception
            End Try
            Try
                grdWordList.FixedHeaderRows.Clear()
            Catch exException As Exception
            End Try
            Try
                grdWordList.FooterRows.Clear()
            Catch exException As Exception
            End Try
            grdWordList.BackColor = SystemColors.ControlLightLight
            Dim objColumnManagerRow As Xceed.Grid.ColumnManagerRow
            objColumnManagerRow = New Xceed.Grid.ColumnManagerRow
            grdWordList.FixedHeaderRows.Add(objColumnManagerRow)
            ' A new insertion row replaces the old one. Because the field is WithEvents, EditBegun
            ' and EditEnded follow the new instance.
            insertionRow = New Xceed.Grid.InsertionRow
            insertionRow.BackColor = System.Drawing.Color.Lavender
            grdWordList.FooterRows.Add(insertionRow)
            ' Built with IndexTypeEnum.DataSourceIndex and right-aligned. It goes into the data
            ' row template below, so every data row created afterwards uses it.
            numberedRowSelector = New NumberedRowSelector(IndexTypeEnum.DataSourceIndex)
            numberedRowSelector.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
            Dim objDatarow As New Xceed.Grid.DataRow(numberedRowSelector)
            objDatarow.AutoHeightMode = Xceed.Grid.AutoHeightMode.DisplayLines
            ' Rows added later, by AddNew or by data binding, copy this template, including its
            ' selector and its DisplayLines auto height.
            grdWordList.DataRowTemplate = objDatarow
            grdWordList.ScrollBars = Xceed.Grid.GridScrollBars.Vertical
            grdWordList.Visible = True
            m_blnCombiningLists = False
            m_blnBlockGridEvents = False

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, repeatedly removes SelectedRows(0) until none remain. Removing a row
    ''' shrinks the collection, so index 0 always names a row that has not yet been removed. The
    ''' Delete key reaches this method through grdWordList_KeyUp.
    ''' </summary>
    Private Sub DeleteSelectedRows()

        Try
            If grdWordList.SelectedRows.Count > 0 Then
                Dim enuDialogResult As DialogResult = MessageBox.Show("Are you sure you want to delete the selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If enuDialogResult = Windows.Forms.DialogResult.Yes Then
                    Do While grdWordList.SelectedRows.Count > 0
                        grdWordList.SelectedRows(0).Remove()
                    Loop
                    m_blnIsDirty = True
                    m_btnSave.Enabled = True
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub DeleteNonSelectedRows()

        Dim intRow As Integer
        Try
            ' Requires at least one selected row. With no selection nothing happens, rather than
            ' every row being deleted.
            If grdWordList.SelectedRows.Count > 0 Then
                Dim enuDialogResult As DialogResult = MessageBox.Show("Are you sure you want to delete the non-selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If enuDialogResult = Windows.Forms.DialogResult.Yes Then
                    ' Walks backwards so that removing a row does not shift the indexes still to
                    ' be visited. For example, with rows 0 to 4 and only row 2 selected, rows 4,
                    ' 3, 1 and 0 are removed.
                    For intRow = grdWordList.DataRows.Count - 1 To 0 Step -1
                        If Not grdWordList.DataRows(intRow).IsSelected Then grdWordList.DataRows(intRow).Remove()
                    Next
                    m_blnIsDirty = True
                    m_btnSave.Enabled = True
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Gives the Clue column whatever width remains after the row selector and the first three
    ''' columns. For example, with a grid 800 wide, a selector of 30 and three columns of 100, the
    ''' used width is 330. That is less than 700, so Clue becomes 800 - 330 - 18 = 452. When the
    ''' used width is within 100 of the grid width, Clue is left unchanged.
    ''' </summary>
    Public Sub ResizeGrid()

        Dim intCol As Integer

        Try
            'setup column widths
            Dim sngWidth As Single = grdWordList.RowSelectorPane.Width + grdWordList.Columns(0).Width + grdWordList.Columns(1).Width + grdWordList.Columns(2).Width
            If sngWidth < grdWordList.Width - 100 Then grdWordList.Columns(3).Width = CInt(grdWordList.Width - sngWidth - 18)

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Raised when data rows are added or removed. Unless events are blocked, it marks the list
    ''' dirty and enables the row and file actions only while at least one row exists.
    ''' </summary>
    Private Sub grdWordList_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdWordList.DataRowsChanged

        Try
            If m_blnBlockGridEvents Then Exit Sub

            'Enable the save control button when the text changes.
            m_blnIsDirty = True
            m_btnSave.Enabled = True

            If grdWordList.DataRows.Count > 0 Then
                Call EnableToolbarButtons(True)
            Else
                Call EnableToolbarButtons(False)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub grdWordList_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdWordList.CurrentCellChanged

        Try
            If m_blnBlockGridEvents Then Exit Sub
            ' Copying the cell into the WithEvents field moves the cell-level edit handlers onto
            ' the new current cell. While events are blocked, the field keeps pointing at the
            ' previous cell.
            CurrentCell = grdWordList.CurrentCell

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' With Auto Dictionary on, moving into column 3 of the insertion row opens the dictionary for
    ''' the Word typed in column 0. An OK result then fills the clue through InsertClue. A null or
    ''' empty Word opens nothing.
    ''' </summary>
    Private Sub grdWordList_CurrentColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdWordList.CurrentColumnChanged

        Try
            If m_blnBlockGridEvents Then Exit Sub
            'Show the dictionary if the CurrentColumn is the last one.
            If m_btnAutoDictionary.Checked Then
                If grdWordList.CurrentColumn.Index = 3 Then
                    If insertionRow.IsCurrent Then
                        Dim strContent As String = String.Empty
                        If Not IsNothing(insertionRow.Cells(0).Value) Then
                            strContent = insertionRow.Cells(0).Value.ToString
                            If Not strContent = String.Empty Then
                                ShowDictionary(strContent)
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub grdWordList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdWordList.Resize

        If m_blnBlockGridEvents Then Exit Sub
        Call ResizeGrid()

    End Sub

    ''' <summary>
    ''' Cut, Copy and Paste are enabled only while a cell's editor is open. CurrentCell_LeavingEdit
    ''' disables them again.
    ''' </summary>
    Private Sub CurrentCell_EnteringEdit(ByVal sender As Object, ByVal e As Xceed.Grid.EnteringEditEventArgs) Handles CurrentCell.EnteringEdit

        Try
            Call EnableEditButtons(True)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub CurrentCell_LeavingEdit(ByVal sender As Object, ByVal e As Xceed.Grid.LeavingEditEventArgs) Handles CurrentCell.LeavingEdit

        Try
            Call EnableEditButtons(False)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Typing in the insertion row does not mark the list dirty. A new item counts as a change only
    ''' once it is committed, through grdWordList_DataRowsChanged.
    ''' </summary>
    Private Sub CurrentCell_ValueChanging(ByVal sender As Object, ByVal e As Xceed.Grid.ValueChangingEventArgs) Handles CurrentCell.ValueChanging

        Try
            If m_blnBlockGridEvents Then Exit Sub
            If Not insertionRow.IsCurrent Then
                m_blnIsDirty = True
                m_btnSave.Enabled = True
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Starting an entry in the insertion row enables Add Item and Spell Checker.
    ''' insertionRow_EditEnded turns Add Item off again but leaves Spell Checker on. The tip dialog
    ''' appears only when FPopTips.ShowTip is True, and the FPopTips object is disposed in both
    ''' cases.
    ''' </summary>
    Private Sub insertionRow_EditBegun(ByVal sender As Object, ByVal e As EventArgs) Handles insertionRow.EditBegun

        Try
            If m_blnBlockGridEvents Then Exit Sub
            m_btnSpellCheck.Enabled = True
            m_btnAddItem.Enabled = True

            Dim objPopTips As New FPopTips(BalloonTipType.WordList, "To add a completed word item to the word list, simply press the Enter key on your keyboard. Word items can also be edited after they have been added to the word list.")
            If objPopTips.ShowTip Then
                objPopTips.ShowDialog()
            End If
            objPopTips.Dispose()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' After an item is committed, the optional auto spell check runs on the last data row. The row
    ''' selector is then widened if the row count gained a digit.
    ''' </summary>
    Private Sub insertionRow_EditEnded(ByVal sender As Object, ByVal e As EventArgs) Handles insertionRow.EditEnded

        Try
            If m_blnBlockGridEvents Then Exit Sub
            If m_btnAutoSpellCheck.Checked Then CheckAutoSpelling()
            Call SetRowSelectorWidth()
            m_btnAddItem.Enabled = False

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Measures the row-count text with an unparented auto-size Label and widens the selector pane
    ''' to that width plus 4 when needed. The pane only ever grows; it never shrinks back when rows
    ''' are removed. ResizeGrid then runs so that Clue absorbs the change.
    ''' </summary>
    Public Sub SetRowSelectorWidth()

        Dim TestLabel As Label
        Try
            TestLabel = New Label
            TestLabel.AutoSize = True
            TestLabel.Text = grdWordList.DataRows.Count.ToString
            If TestLabel.Width + 4 > grdWordList.RowSelectorPane.Width Then
                grdWordList.RowSelectorPane.Width = TestLabel.Width + 4
                Call ResizeGrid()
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    Private Sub grdWordList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdWordList.KeyUp

        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Delete : Call DeleteSelectedRows()
            End Select

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
        End Try

    End Sub

#End Region

#Region " Save, Open, New, Combine, Import, Convert, Delete, and Spell Check "

    ''' <summary>
    ''' Returns True only when a file was written. With no path yet it defers to SaveWordListAs.
    ''' After a successful write, every activity in MStart.Workspace.Activities is asked to refresh
    ''' its data files. The GoTo jumps past the success path, so the function returns its default of
    ''' False. The Finally block clears the block flag in every case.
    ''' </summary>
    Private Function SaveWordList() As Boolean

        Try
            ' If the grid is hidden or CheckForData finds no words, the result is False.
            ' CheckIsDirty's Yes branch then keeps the form open. CheckForData has already cleared
            ' m_blnIsDirty, so a second close attempt proceeds without asking.
            If Not grdWordList.Visible Then GoTo FUNCTION_ERROR
            If Not CheckForData() Then GoTo FUNCTION_ERROR

            If m_strFilePath = String.Empty Then
                'Enter a filename since we currently don't have one.
                If SaveWordListAs() Then Return True
            Else
                If SaveData() Then
                    Dim frmActivity As CActivity
                    For Each frmActivity In MStart.Workspace.Activities
                        frmActivity.RefreshDataFiles()
                    Next
                    m_btnSave.Enabled = False
                    Return True
                End If
            End If

FUNCTION_ERROR:
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            m_blnBlockGridEvents = False
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Asks for a .vwl name starting in the word-lists folder. m_strFilePath is updated before
    ''' SaveData runs, so the new path is kept even if the write then fails. Cancelling the dialog
    ''' returns False.
    ''' </summary>
    Private Function SaveWordListAs() As Boolean

        Try
            If Not grdWordList.Visible Then GoTo FUNCTION_ERROR
            If Not CheckForData() Then GoTo FUNCTION_ERROR

            'Show dialog and get a new file name.
            Dim objFileDialog As New SaveFileDialog
            objFileDialog.AddExtension = True
            objFileDialog.InitialDirectory = MStart.Workspace.AppSettings.WordListsFolder
            objFileDialog.Filter = "Word List (*.vwl)|*.vwl"
            Dim enuDialogResult As DialogResult = objFileDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                m_strFilePath = objFileDialog.FileName
                If m_strFilePath Is Nothing Then GoTo FUNCTION_ERROR
            Else
                GoTo FUNCTION_ERROR
            End If
            objFileDialog.Dispose()

            'Save the file with the new file name.
            MUtilities.PauseForEvents(100)
            If SaveData() Then
                Dim frmActivity As CActivity
                For Each frmActivity In MStart.Workspace.Activities
                    frmActivity.RefreshDataFiles()
                Next
                m_btnSave.Enabled = False
                Return True
            End If

FUNCTION_ERROR:
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            m_blnBlockGridEvents = False
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Writes one Item element per grid row, with Word, Level, Classification and Clue child
    ''' elements, under a WordList root that declares a namespace. Rows whose Word is null or blank
    ''' are skipped. A null in another cell makes ToString throw, and that cell is written as an
    ''' empty element. For example, ("cat", null, "noun", "a pet") becomes Item{Word=cat, Level=,
    ''' Classification=noun, Clue=a pet}.
    ''' </summary>
    Private Function SaveData() As Boolean

        Dim objXmlTextWriter As XmlTextWriter
        Dim objDataRow As Xceed.Grid.DataRow
        Dim objColumn As Xceed.Grid.Column
        Dim strWord As String

        Try
            Cursor.Current = Cursors.WaitCursor
            m_blnBlockGridEvents = True

            ' The file is created or overwritten at m_strFilePath using UTF-16 encoding.
            objXmlTextWriter = New XmlTextWriter(m_strFilePath, System.Text.Encoding.Unicode)
            objXmlTextWriter.Formatting = Formatting.Indented
            objXmlTextWriter.Indentation = 4
            objXmlTextWriter.WriteStartDocument()
            objXmlTextWriter.WriteComment("Company Website: http://www.northwind-learning.example")
            objXmlTextWriter.WriteComment("Company E-mail: support@northwind-learning.example")
            objXmlTextWriter.WriteComment("Modifying this generated file will probably render it invalid.")

            objXmlTextWriter.WriteStartElement("WordList", "Northwind Learning")
            For Each objDataRow In grdWordList.DataRows
                Try
                    strWord = objDataRow.Cells(0).Value.ToString
                Catch ex As Exception
                    strWord = String.Empty
                End Try

                ' Trimming is used only for this test. The Word element below is written with the
                ' cell's untrimmed text.
                If Not strWord.Trim = String.Empty Then
                    objXmlTextWriter.WriteStartElement("Item")
                    Try
                        objXmlTextWriter.WriteElementString("Word", objDataRow.Cells(0).Value.ToString)
                    Catch ex As Exception
                        objXmlTextWriter.WriteElementString("Word", "")
                    End Try
                    Try
                        objXmlTextWriter.WriteElementString("Level", objDataRow.Cells(1).Value.ToString)
                    Catch ex As Exception
                        objXmlTextWriter.WriteElementString("Level", "")
                    End Try
                    Try
                        objXmlTextWriter.WriteElementString("Classification", objDataRow.Cells(2).Value.ToString)
                    Catch ex As Exception
                        objXmlTextWriter.WriteElementString("Classification", "")
                    End Try
                    Try
                        objXmlTextWriter.WriteElementString("Clue", objDataRow.Cells(3).Value.ToString)
                    Catch ex As Exception
                        objXmlTextWriter.WriteElementString("Clue", "")
                    End Try
                    objXmlTextWriter.WriteEndElement()
                End If

            Next


            objXmlTextWriter.WriteEndElement()

            objXmlTextWriter.WriteEndDocument()
            objXmlTextWriter.Flush()
            objXmlTextWriter.Close()
            ' Setting the writer to Nothing keeps the Finally block from closing it a second time.
            ' If an exception occurs before this line, the writer is still set and the Finally
            ' block closes it.
            objXmlTextWriter = Nothing

            m_btnSave.Enabled = False
            ' Only a complete write clears the dirty state. On an exception the handler reports
            ' it, and the function returns its default of False.
            m_blnIsDirty = False
            Return True

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            If Not objXmlTextWriter Is Nothing Then
                Try
                    objXmlTextWriter.Close()
                Catch
                End Try
            End If
            m_blnBlockGridEvents = False
            Cursor.Current = Cursors.Default

        End Try

    End Function

    ''' <summary>
    ''' Returns True as soon as the scan finds at least one row with a non-blank Word. Otherwise it
    ''' warns the user and clears m_blnIsDirty, so an empty list is not offered for saving again. An
    ''' unexpected exception gives False.
    ''' </summary>
    Private Function CheckForData() As Boolean

        'Return true if there is data to save.
        'Return false if there is no data to save (except for the insertionrow's 1 blank record).

        Try
            If grdWordList.DataRows.Count < 1 Then
                MessageBox.Show("There are no words to save.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_blnIsDirty = False
                Return False
            End If

            Dim blnHasWord As Boolean = False
            Dim strWord As String
            For Each objDataRow As Xceed.Grid.DataRow In CType(grdWordList.DataRows, IEnumerable)
                Try
                    strWord = objDataRow.Cells(0).Value.ToString
                Catch ex As Exception
                    strWord = String.Empty
                End Try
                If Not strWord.Trim = String.Empty Then blnHasWord = True
            Next
            If blnHasWord Then
                Return True
            Else
                MessageBox.Show("There are no words to save.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_blnIsDirty = False
                Return False
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Function

    ''' <summary>
    ''' A True result tells the caller to stop, whether the user chose Cancel or a Yes-save failed.
    ''' A clean list, No, a successful Yes-save and an exception all give the default of False.
    ''' </summary>
    Public Function CheckIsDirty() As Boolean

        Try
            If m_blnIsDirty Then

                Select Case MessageBox.Show("Do you want to save the changes made to the current word list?", MStart.Workspace.ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Yes
                        If Not SaveWordList() Then
                            Return True 'Cancel closing.
                        End If
                    Case Windows.Forms.DialogResult.No : Return False 'Proceed with closing.
                    Case Windows.Forms.DialogResult.Cancel : Return True 'Cancel closing.
                End Select

            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Function

    ''' <summary>
    ''' Once any unsaved changes have been settled, rebuilds the empty four-column table, forgets
    ''' the file path, and places the cursor in the insertion row's Word cell. The rebuild runs with
    ''' events blocked, so the list starts clean.
    ''' </summary>
    Private Sub NewWordList()

        Try
            If CheckIsDirty() Then 'User hits <Cancel>.
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor
            MUtilities.PauseForEvents(100)
            NewGridTable()
            m_strFilePath = String.Empty
            m_blnIsDirty = False
            Cursor = Cursors.Default
            grdWordList.Focus()

            'Select the first cell on the insertion row after creating a new list.
            grdWordList.CurrentCell = insertionRow.Cells(0)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Creates the fixed column order: Word, Level, Classification, Clue. SaveData, InsertClue,
    ''' ResizeGrid and the import routines all address these columns by index 0 to 3. Toolbar
    ''' actions start disabled because the new table has no rows.
    ''' </summary>
    Private Sub NewGridTable()

        Try
            PrepareGridControl()
            Dim objColumn As Xceed.Grid.Column
            objColumn = New Xceed.Grid.Column("Word")
            grdWordList.Columns.Add(objColumn)
            objColumn = New Xceed.Grid.Column("Level")
            grdWordList.Columns.Add(objColumn)
            objColumn = New Xceed.Grid.Column("Classification")
            grdWordList.Columns.Add(objColumn)
            objColumn = New Xceed.Grid.Column("Clue")
            grdWordList.Columns.Add(objColumn)
            Call EnableToolbarButtons(False)
            Call ResizeGrid()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

    ''' <summary>
    ''' DTD processing is ignored and no resolver is set, so the reader never fetches external
    ''' references. ReadXml infers the schema from the elements. For a file written by SaveData,
    ''' table 0 is the Item table, with its child elements as columns in the order they first
    ''' appear.
    ''' </summary>
    Private Sub ReadWordListXml(ByVal objDataSet As DataSet, ByVal strPath As String)

        Dim objXmlSettings As New XmlReaderSettings
        objXmlSettings.DtdProcessing = DtdProcessing.Ignore
        objXmlSettings.XmlResolver = Nothing
        objXmlSettings.IgnoreWhitespace = True
        Using objXmlReader As XmlReader = XmlReader.Create(strPath, objXmlSettings)
            objDataSet.ReadXml(objXmlReader)
        End Using

    End Sub

    ''' <summary>
    ''' The file is read into a DataSet before the grid is cleared, so an unreadable file leaves the
    ''' current list untouched. The grid is then bound to the table's DefaultView, so its columns
    ''' come from the file rather than from NewGridTable.
    ''' </summary>
    Private Sub EditWordList()

        Try
            If CheckIsDirty() Then 'User hits <Cancel>.
                Exit Sub
            End If

            Dim strPathAndFileName As String = String.Empty
            Dim objFileDialog As New OpenFileDialog
            objFileDialog.InitialDirectory = MStart.Workspace.AppSettings.WordListsFolder
            objFileDialog.Filter = "Word List (*.vwl)|*.vwl"
            Dim enuDialogResult As DialogResult = objFileDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                strPathAndFileName = objFileDialog.FileName
                If strPathAndFileName Is Nothing Then Exit Sub
            Else
                objFileDialog.Dispose()
                Exit Sub
            End If
            objFileDialog.Dispose()

            MUtilities.PauseForEvents(100)
            Cursor = Cursors.WaitCursor

            Dim objDataSet As New DataSet
            Dim objDataTable As DataTable

            Try
                ReadWordListXml(objDataSet, strPathAndFileName)
                ' A file that yields no tables throws here. It is reported with the same message
                ' as a parse failure.
                objDataTable = objDataSet.Tables(0)
            Catch ex As Exception
                MessageBox.Show("Unable to open " & strPathAndFileName & "." & vbCrLf & "It may be corrupt or in the wrong format.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            PrepareGridControl()

            ' EndInit runs in the Finally block even when binding fails. In that case the list is
            ' replaced by a new empty one.
            Try
                grdWordList.BeginInit()
                grdWordList.DataSource = objDataTable.DefaultView
            Catch ex As Exception
                MessageBox.Show("Unable to open " & strPathAndFileName & "." & vbCrLf & "It may be corrupt or in the wrong format.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                NewWordList()
                objDataSet.Dispose()
                Exit Sub
            Finally
                grdWordList.EndInit()
            End Try

            m_strFilePath = strPathAndFileName
            Call SetRowSelectorWidth()
            grdWordList.Focus()
            ' PrepareGridControl unblocked events before binding, so DataRowsChanged may have
            ' marked the list dirty. The dirty state and the Save item are therefore reset only
            ' after binding.
            m_blnIsDirty = False
            m_btnSave.Enabled = False
            ResizeGrid()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Converts a Jet .mdb into one .vwl file per list. The WordLists table supplies each list's id
    ''' (column 0, used as the output file name) and the name of the table holding its words (column
    ''' 1). Each list table is read with SELECT * and written in the same XML layout as SaveData.
    ''' One difference is that null fields are left out instead of being written empty. Existing
    ''' files with the same name are overwritten.
    ''' </summary>
    Private Sub ConvertDatabaseLists()

        Dim strFileName As String
        Dim strDatabasePath As String
        Dim strXmlPath As String
        Dim frmOpenFileDialog As New OpenFileDialog
        Dim frmFolderBrowserDialog As FolderBrowserDialog
        Dim enuDialogResult As DialogResult

        Try
            'Get the database file name.
            frmOpenFileDialog.Filter = "Vocabulary WF Database (*.mdb)|*.mdb"
            enuDialogResult = frmOpenFileDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                strDatabasePath = frmOpenFileDialog.FileName
            Else
                frmOpenFileDialog.Dispose()
                Exit Sub
            End If
            frmOpenFileDialog.Dispose()

            'Get the folder for all of the resulting xml lists.
            MUtilities.PauseForEvents(100)
            frmFolderBrowserDialog = New FolderBrowserDialog
            frmFolderBrowserDialog.Description = "Select the folder in which to save the database word lists."
            frmFolderBrowserDialog.SelectedPath = MStart.Workspace.AppSettings.WordListsFolder
            enuDialogResult = frmFolderBrowserDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                strXmlPath = frmFolderBrowserDialog.SelectedPath
            Else
                frmFolderBrowserDialog.Dispose()
                Exit Sub
            End If
            frmFolderBrowserDialog.Dispose()

            'Yield to allow the form to repaint.
            MUtilities.PauseForEvents(100)
            Cursor = Cursors.WaitCursor


            ' The Jet 4.0 OLE DB provider is only available to 32-bit processes, so this
            ' conversion needs the application to run as 32-bit.
            ' Mono has no OLE DB: its OleDbConnection throws from its constructor and again from
            ' its finalizer, which ends the program, so on Mono none is made.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException("OleDb is not implemented.")
            Dim strConnectString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDatabasePath
            Dim objDataAdapter As New System.Data.OleDb.OleDbDataAdapter
            Dim objConnection As New System.Data.OleDb.OleDbConnection
            Dim objCommand As New System.Data.OleDb.OleDbCommand

            objConnection.ConnectionString = strConnectString
            objConnection.Open()
            strFileName = "Select * from WordLists"
            objCommand.CommandText = strFileName
            objCommand.Connection = objConnection
            objDataAdapter.SelectCommand = objCommand

            Dim objDataSet As New DataSet("WordList")
            Try
                ' The connection is closed right after the index query. The later Fill calls still
                ' work, because Fill opens a closed connection itself and closes it again
                ' afterwards.
                objDataAdapter.Fill(objDataSet)
            Finally
                objConnection.Close()
            End Try

            Dim objDataTable As DataTable = objDataSet.Tables(0)
            Dim intRowCount As Integer = 0
            Dim strID As String
            ProgressBar.Minimum = 1
            ' The range runs from 1 to count + 1, and each list advances the bar by one, including
            ' lists that are skipped. For example, three lists give steps of 2, 3 and 4, ending at
            ' Maximum.
            ProgressBar.Maximum = objDataTable.Rows.Count + 1
            ProgressBar.Value = 1

            Dim grdConvert As New Xceed.Grid.GridControl
            For intRowCount = 0 To objDataTable.Rows.Count - 1
                strID = objDataTable.Rows(intRowCount).Item(0).ToString
                strFileName = objDataTable.Rows(intRowCount).Item(1).ToString
                ' The table name is bracket-quoted, and any closing bracket inside it is doubled.
                ' For example, a]b becomes [a]]b].
                strFileName = "Select * from [" & strFileName.Replace("]", "]]") & "]"

                objCommand.CommandText = strFileName
                objCommand.Connection = objConnection
                objDataAdapter.SelectCommand = objCommand
                objDataSet = New DataSet("WordList")

                objDataAdapter.Fill(objDataSet)
                Dim strPathToSaveXml As String = strXmlPath & "\" & strID & ".vwl"
                Dim objCheck As String
                Dim objXmlTextWriter As XmlTextWriter
                Dim objDataRow As DataRow

                ' If the output file cannot be created, that list is skipped. The jump still
                ' advances the progress bar.
                Try
                    objXmlTextWriter = New XmlTextWriter(strPathToSaveXml, System.Text.Encoding.Unicode)
                Catch ex As Exception
                    GoTo NEXT_LIST
                End Try

                objXmlTextWriter.Formatting = Formatting.Indented
                objXmlTextWriter.Indentation = 4
                objXmlTextWriter.WriteStartDocument()
                objXmlTextWriter.WriteComment("Company Website: http://www.northwind-learning.example")
                objXmlTextWriter.WriteComment("Company E-mail: support@northwind-learning.example")
                objXmlTextWriter.WriteComment("Modifying this generated file will probably render it invalid.")

                objXmlTextWriter.WriteStartElement("WordList", "Northwind Learning")
                For Each objDataRow In objDataSet.Tables(0).Rows
                    objXmlTextWriter.WriteStartElement("Item")
                    ' Each of the four fields is written only when it is not DBNull. Fields are
                    ' read by position 0 to 3, so the list tables must have their columns in Word,
                    ' Level, Classification, Clue order.
                    If Not objDataRow.IsNull(0) Then
                        objCheck = CType(objDataRow.Item(0), String)
                        objXmlTextWriter.WriteElementString("Word", objDataRow.Item(0))
                    End If
                    If Not objDataRow.IsNull(1) Then objXmlTextWriter.WriteElementString("Level", objDataRow.Item(1))
                    If Not objDataRow.IsNull(2) Then objXmlTextWriter.WriteElementString("Classification", objDataRow.Item(2))
                    If Not objDataRow.IsNull(3) Then
                        objCheck = objDataRow.Item(3)
                        objXmlTextWriter.WriteElementString("Clue", objDataRow.Item(3))
                    End If
                    objXmlTextWriter.WriteEndElement()
                Next
                objXmlTextWriter.WriteEndElement()

                objXmlTextWriter.WriteEndDocument()
                objXmlTextWriter.Flush()
                objXmlTextWriter.Close()
NEXT_LIST:
                ProgressBar.Value += 1
                MUtilities.PauseForEvents(1)
            Next

            ' The completion message appears after the last list. The Finally block resets the bar
            ' and cursor again, including after an exception.
            ProgressBar.Value = 0
            Cursor = Cursors.Default
            MessageBox.Show("Conversion is complete.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            ProgressBar.Value = 0
            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Appends the rows of a .vwl file to the grid. On the first combine with a non-empty grid, Yes
    ''' keeps the current rows. No offers to save and then replaces them with the file's rows. Later
    ''' combines append without asking, until PrepareGridControl ends combining mode. The combined
    ''' list has no file path and is always left marked dirty.
    ''' </summary>
    Private Sub CombineWordLists()

        Dim objDataSet As DataSet
        Dim objDataTable As DataTable
        Dim objDataRow As DataRow
        Dim objDataColumn As DataColumn
        Dim enuDialogResult As DialogResult
        Dim strFileName As String = String.Empty
        Dim intColumn As Integer = 0
        Dim objXceedDataRow As Xceed.Grid.DataRow

        Try
            'This is the first time the user combines word lists.
            If Not m_blnCombiningLists Then
                'Check if the grid has data.
                If grdWordList.DataRows.Count > 0 Then
                    'Ask the user if they'd like to combine the current list.
                    enuDialogResult = MessageBox.Show("Do want to combine a word list with the current word list?", MStart.Workspace.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If enuDialogResult = Windows.Forms.DialogResult.Yes Then
                        m_blnCombiningLists = True
                    Else
                        'Check to see if the current list needs to be saved before opening a list to combine.
                        If CheckIsDirty() Then
                            Exit Sub 'User hits <Cancel>.
                        Else
                            'The current list has been saved.
                            'User selects <Save> or <No>.
                        End If
                    End If
                End If
            Else
                'This is NOT the first time the user combines word lists.
            End If

            'Get the filename of the file to combine with the existing list.
            strFileName = String.Empty
            Dim objFileDialog As New OpenFileDialog
            objFileDialog.InitialDirectory = MStart.Workspace.AppSettings.WordListsFolder
            objFileDialog.Filter = "Word List (*.vwl)|*.vwl"
            enuDialogResult = objFileDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                strFileName = objFileDialog.FileName
                If strFileName Is Nothing Then Exit Sub
            Else
                objFileDialog.Dispose()
                Exit Sub
            End If
            objFileDialog.Dispose()

            MUtilities.PauseForEvents(100)
            Cursor = Cursors.WaitCursor
            MUtilities.PauseForEvents(100)

            'Read the combining list into a datatable.
            objDataSet = New DataSet
            Try
                ReadWordListXml(objDataSet, strFileName)
                objDataTable = objDataSet.Tables(0)
            Catch ex As Exception
                MessageBox.Show("Unable to open " & strFileName & "." & vbCrLf & "It may be corrupt or in the wrong format.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            'Combining list should have 4 columns.
            If objDataTable.Columns.Count <> 4 Then
                MessageBox.Show("Unable to open " & strFileName & "." & vbCrLf & "It may be corrupt or in the wrong format.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'Check for columns.
            If objDataTable.Columns.Item(0).ColumnName <> "Word" Or objDataTable.Columns.Item(1).ColumnName <> "Level" Or objDataTable.Columns.Item(2).ColumnName <> "Classification" Or objDataTable.Columns.Item(3).ColumnName <> "Clue" Then
                MessageBox.Show("Unable to open " & strFileName & "." & vbCrLf & "It may be corrupt or in the wrong format.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' When not combining, the grid is rebuilt with the file's columns typed as String, and
            ' combining mode is switched on. An empty path forces Save As on the next save.
            If Not m_blnCombiningLists Then
                'Prepare the current GridControl to receive the combined list.
                PrepareGridControl()
                grdWordList.BeginInit()
                For Each objDataColumn In objDataTable.Columns
                    grdWordList.Columns.Add(New Xceed.Grid.Column(objDataColumn.ColumnName, GetType(String)))
                Next
                grdWordList.EndInit()

                'Set the flag that determines whether the lists are being combined.
                m_blnCombiningLists = True

                'Blank the filename because the current list is new.
                m_strFilePath = String.Empty
            End If

            Try
                'Prepare the current GridControl to receive the combined list.
                grdWordList.BeginInit()
                For Each objDataRow In objDataTable.Rows
                    objXceedDataRow = grdWordList.DataRows.AddNew
                    intColumn = 0
                    For Each objDataColumn In objDataTable.Columns
                        ' Values are copied by position as strings, so a DBNull field becomes an
                        ' empty cell.
                        objXceedDataRow.Cells.Item(intColumn).Value = objDataRow.Item(intColumn).ToString
                        intColumn += 1
                    Next
                    objXceedDataRow.EndEdit()
                Next

            Catch ex As Exception
                'The current list is corrupt.
                NewGridTable()

            Finally
                grdWordList.EndInit()

            End Try

            Call SetRowSelectorWidth()
            Call ResizeGrid()

            grdWordList.Focus()
            m_blnIsDirty = True
            m_btnSave.Enabled = True

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Builds a new list from a text file in which each non-blank trimmed line is one item, split
    ''' on AppSettings.Delimiter. Fields are mapped by count. One field gives Word. Two give Word
    ''' and Clue. Three give Word, Classification and Clue. Four fill the columns in order. More
    ''' than four keep only the first four. For example, with a | delimiter, "cat|noun|a pet"
    ''' becomes Word cat, Classification noun, Clue a pet, Level empty.
    ''' </summary>
    Private Sub ImportDelimitedTextFile()

        Dim strWords() As String
        Dim intWord As Integer
        Dim intColumn As Integer
        Dim strRow() As String
        Dim objDataRow As Xceed.Grid.DataRow
        Dim frmOpenFileDialog As New OpenFileDialog

        Try
            Dim strPathAndFileName As String = String.Empty
            Dim intWordCount As Integer = 0
            Dim intReadWordCount As Integer = 0
            Dim objStreamReader As System.IO.StreamReader
            Dim strDelimiter As String
            Dim strInputLine As String = String.Empty

#Region " Read and validate the words. "

            'Check if the current list is dirty and handle it.
            If CheckIsDirty() Then
                'User hits <Cancel>.
                Exit Sub
            Else
                'User selected "Yes" or "No".
            End If

            'Get the path of a file to import.
            frmOpenFileDialog.InitialDirectory = MStart.Workspace.AppSettings.WordListsFolder
            frmOpenFileDialog.Filter = "Text File (*.txt)|*.txt"
            Dim enuDialogResult As DialogResult = frmOpenFileDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                strPathAndFileName = frmOpenFileDialog.FileName
                If strPathAndFileName Is Nothing Then Exit Sub
            Else
                frmOpenFileDialog.Dispose()
                Exit Sub
            End If
            frmOpenFileDialog.Dispose()

            MUtilities.PauseForEvents(100)
            Cursor = Cursors.WaitCursor

            Try
                ' Encoding.Default is used unless the file starts with a byte-order mark, which
                ' takes precedence because detection is on.
                objStreamReader = New System.IO.StreamReader(strPathAndFileName, System.Text.Encoding.Default, True)
            Catch ex As Exception
                MessageBox.Show("File cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Cursor = Cursors.Default
                Exit Sub
            End Try

            ' When ReadLine returns Nothing at end of file, Continue Do jumps to the Loop Until
            ' test, which ends the loop. Blank lines skip to the same test and continue.
            Do
                strInputLine = objStreamReader.ReadLine
                If strInputLine Is Nothing Then
                    Continue Do
                Else
                    strInputLine = strInputLine.Trim
                    If strInputLine = String.Empty Then
                        Continue Do
                    Else
                        ' The array is always kept one slot larger than the number of lines
                        ' stored, so UBound equals the line count. The loop from 0 to UBound - 1
                        ' therefore visits exactly the stored lines. For example, three lines end
                        ' with ReDim to (3), and the loop runs from 0 to 2.
                        ReDim Preserve strWords(intWordCount + 1)
                        strWords(intWordCount) = strInputLine
                        intWordCount += 1

                    End If
                End If
            Loop Until strInputLine Is Nothing
            objStreamReader.Close()

#End Region

            ' The grid is rebuilt only after the file has been read, so a file that cannot be
            ' opened leaves the current list untouched.
            NewGridTable()
            strDelimiter = MStart.Workspace.AppSettings.Delimiter

            grdWordList.BeginInit()
            For intWord = 0 To UBound(strWords) - 1
                strRow = Split(strWords(intWord), strDelimiter)
                objDataRow = grdWordList.DataRows.AddNew
                ' All four cells start as empty strings, so columns the mapping below does not
                ' fill are saved as empty elements rather than as nulls.
                objDataRow.Cells.Item(0).Value = String.Empty
                objDataRow.Cells.Item(1).Value = String.Empty
                objDataRow.Cells.Item(2).Value = String.Empty
                objDataRow.Cells.Item(3).Value = String.Empty
                Dim intColumnCount As Integer = UBound(strRow) + 1

                For intColumn = 0 To UBound(strRow)
                    'Set the values of the cells.
                    If intColumnCount > 4 Then
                        'treat 4th and subsequent columns as definition
                        If intColumn < 4 Then
                            objDataRow.Cells.Item(intColumn).Value = strRow(intColumn)
                        End If
                    End If

                    If intColumnCount = 4 Then
                        objDataRow.Cells.Item(intColumn).Value = strRow(intColumn)
                    End If

                    If intColumnCount = 3 Then
                        Select Case intColumn
                            Case 0 : objDataRow.Cells.Item(0).Value = strRow(intColumn)
                            Case 1 : objDataRow.Cells.Item(2).Value = strRow(intColumn)
                            Case 2 : objDataRow.Cells.Item(3).Value = strRow(intColumn)
                        End Select
                    End If

                    If intColumnCount = 2 Then
                        Select Case intColumn
                            Case 0 : objDataRow.Cells.Item(0).Value = strRow(intColumn)
                            Case 1 : objDataRow.Cells.Item(3).Value = strRow(intColumn)
                        End Select
                    End If

                    If intColumnCount = 1 Then
                        objDataRow.Cells.Item(0).Value = strRow(intColumn)
                    End If

                Next
                objDataRow.EndEdit()
            Next
            grdWordList.EndInit()
            Call SetRowSelectorWidth()
            Call ResizeGrid()

            ' The imported list has no file path yet and is marked dirty, so the first save asks
            ' for a name.
            m_strFilePath = String.Empty
            m_blnIsDirty = True
            m_btnSave.Enabled = True

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Builds a new list of unique words from a text file. All non-blank trimmed lines are joined,
    ''' split at spaces, common punctuation, quotes, tabs and line breaks, and lowercased. Only
    ''' words of at least AppSettings.MagicDistillerMinChars characters are kept. Each distinct word
    ''' becomes one row, filling only the Word column, in order of first appearance.
    ''' </summary>
    Private Sub MagicDistiller()

        Dim strFileName As String = String.Empty
        Dim strInputLine As String = String.Empty

        Try
            Dim blnIsFound As Boolean = False
            Dim intWordCount As Integer = 0
            Dim intSearchIndex As Integer = 0
            Dim intWordNo As Integer
            Dim intDistilledWordsCount As Integer = 0
            Dim intCharsPerWord As Integer
            Dim objRow As Xceed.Grid.DataRow
            Dim frmOpenFileDialog As New OpenFileDialog
            Dim objStreamReader As System.IO.StreamReader

            Dim intWordStartPosition As Integer = 0
            Dim strText As String = String.Empty
            Dim strContent As String = String.Empty
            ' This array uses the same spare-slot scheme as the import routine. UBound - 1 is the
            ' last stored word, so the search and output loops cover exactly the words kept.
            Dim strWords(1) As String

            'Check if the current list is dirty and handle it.
            If CheckIsDirty() Then
                'User hits <Cancel>.
                Exit Sub
            Else
                'User selected "Yes" or "No".
            End If

            'Get the path of a file to import.
            frmOpenFileDialog.InitialDirectory = MStart.Workspace.AppSettings.WordListsFolder
            frmOpenFileDialog.Filter = "Text File (*.txt)|*.txt"
            Dim enuDialogResult As DialogResult = frmOpenFileDialog.ShowDialog
            If enuDialogResult = Windows.Forms.DialogResult.OK Then
                strFileName = frmOpenFileDialog.FileName
                If strFileName Is Nothing Then Exit Sub
            Else
                frmOpenFileDialog.Dispose()
                Exit Sub
            End If
            frmOpenFileDialog.Dispose()

            MUtilities.PauseForEvents(100)
            Cursor = Cursors.WaitCursor

            Try
                objStreamReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default(), True)
            Catch ex As Exception
                MessageBox.Show("File cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Cursor = Cursors.Default
                Exit Sub
            End Try

            Do
                strInputLine = objStreamReader.ReadLine
                If strInputLine Is Nothing Then
                    Continue Do
                Else
                    strInputLine = strInputLine.Trim
                    If strInputLine = String.Empty Then
                        Continue Do
                    Else
                        ' Each line is prefixed with a comma, so line boundaries become
                        ' separators. For example, the lines "The cat." and "A dog" give ",The
                        ' cat.,A dog".
                        strText = strText & "," & strInputLine
                        intWordCount += 1
                    End If
                End If
            Loop Until strInputLine Is Nothing
            objStreamReader.Close()

            Dim enuEndWordChars() As Char = {" "c, ","c, "."c, ":"c, ";"c, "?"c, "!"c, ")"c, "("c, "&"c, Chr(34), vbTab, vbLf, vbCr}
            blnIsFound = False
            intWordStartPosition = 0
            intWordNo = 0
            intDistilledWordsCount = 0

            intCharsPerWord = MStart.Workspace.AppSettings.MagicDistillerMinChars
            ' Scans from intWordStartPosition to the next separator. If no separator remains, the
            ' end of the text closes the last word. Two separators in a row give an empty span,
            ' which is skipped. Tracing ",The cat." with a minimum of 3 gives an empty span at 0,
            ' then "the" (1 to 4), then "cat" (5 to 8), and the loop stops at 9.
            Do
                intWordNo = strText.IndexOfAny(enuEndWordChars, intWordStartPosition)
                If intWordNo = -1 Then
                    'End of text.
                    intWordNo = strText.Length
                End If
                If Not intWordNo = intWordStartPosition Then
                    'Get the word.
                    strContent = strText.Substring(intWordStartPosition, intWordNo - intWordStartPosition).ToLower
                    'Validate its size.
                    If strContent.Length >= intCharsPerWord Then
                        blnIsFound = False
                        ' Each candidate word is compared with every word kept so far. A match
                        ' only sets the flag, so duplicates are dropped while the first occurrence
                        ' keeps its place in the order.
                        For intSearchIndex = 0 To UBound(strWords) - 1
                            If strContent = strWords(intSearchIndex) Then
                                'Word was found in the collection.
                                blnIsFound = True
                            End If
                        Next
                        If Not blnIsFound Then
                            'Save the word in the collection if it wasn't already found above.
                            ReDim Preserve strWords(intDistilledWordsCount + 1)
                            strWords(intDistilledWordsCount) = strText.Substring(intWordStartPosition, intWordNo - intWordStartPosition).ToLower
                            intDistilledWordsCount += 1
                        End If
                    End If
                End If
                ' Resumes one character past the separator. The loop ends once that position
                ' reaches the end of the text.
                intWordStartPosition = intWordNo + 1
            Loop Until intWordStartPosition >= strText.Length

            NewGridTable()
            grdWordList.BeginInit()
            For intDistilledWordsCount = 0 To UBound(strWords) - 1
                objRow = grdWordList.DataRows.AddNew
                objRow.Cells.Item(0).Value = String.Empty
                objRow.Cells.Item(1).Value = String.Empty
                objRow.Cells.Item(2).Value = String.Empty
                objRow.Cells.Item(3).Value = String.Empty
                'Save list in designated column.
                objRow.Cells.Item(0).Value = strWords(intDistilledWordsCount)
                objRow.EndEdit()
            Next
            grdWordList.EndInit()
            Call SetRowSelectorWidth()
            Call ResizeGrid()

            m_strFilePath = String.Empty
            m_blnIsDirty = True
            m_btnSave.Enabled = True

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        Finally
            Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Load sets the form's Height and Width before SetupBars runs, which raises Resize while no
    ''' bars exist, hence the count check. Below 140 pixels wide, the status bar (Bars(3)) hides its
    ''' spacer label and lets the progress bar stretch. At wider sizes the spacer is restored.
    ''' </summary>
    Private Sub FWordListEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If DotNetBarManager.Bars.Count = 0 Then Exit Sub
        If Me.Width < 140 Then
            DotNetBarManager.Bars(3).Items(0).Visible = False
            DotNetBarManager.Bars(3).Items(1).Stretch = True
        Else
            DotNetBarManager.Bars(3).Items(0).Visible = True
            DotNetBarManager.Bars(3).Items(1).Stretch = False
        End If

    End Sub

    ''' <summary>
    ''' Reads dictionary.txt from the Dictionaries folder under the startup path. Each line is split
    ''' on |, with part 0 stored in column 0 and part 1 in column 1 of the next row. A line with no
    ''' | stores column 0 and then throws on part 1. That exception, and any line beyond the array's
    ''' last row, is swallowed by the per-line Catch. A missing file leaves the array empty and
    ''' shows a warning.
    ''' </summary>
    Private Sub OpenDictionary()

        Try
            Dim strPath As String
            Dim intRow As Integer
            Dim objStreamReader As System.IO.StreamReader
            Dim strDelimiter As String = "|"

            strPath = Application.StartupPath & "\Dictionaries\dictionary.txt"
            If IO.File.Exists(strPath) Then
                intRow = 0

                Dim strInputLine As String = String.Empty
                Try
                    objStreamReader = New System.IO.StreamReader(strPath, System.Text.Encoding.Default, True)
                Catch ex As Exception
                    MessageBox.Show("Dictionary cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try

                Do
                    Try
                        strInputLine = objStreamReader.ReadLine
                        Dim strContents() As String = Split(strInputLine, strDelimiter)
                        mastrDictionary(intRow, 0) = strContents(0)
                        mastrDictionary(intRow, 1) = strContents(1)
                    Catch ex As Exception

                    Finally
                        ' The row index advances in the Finally block, so every line read,
                        ' including one that failed, uses up exactly one row of mastrDictionary.
                        intRow += 1
                    End Try
                Loop Until strInputLine Is Nothing

                objStreamReader.Close()
            Else
                MessageBox.Show("Dictionary data file cannot be located.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)

        End Try

    End Sub

#End Region

#End Region

End Class
