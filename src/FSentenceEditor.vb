' Provides a window for building sentence collections: a single-column grid where each row holds
' one sentence, with menu, toolbar and task-bar commands to create, open, import, combine, edit,
' spell-check, print and save them. Every bar item click goes through DotNetBarManager_ItemClick,
' which switches on the item's Name, so menu, toolbar and task-bar items that share a name run the
' same command. NewList, EditList, ImportList and CombineLists rebuild the grid through
' PrepareGridControl before filling it, and SaveList or SaveListAs write the rows to an XML .vsc
' file through SaveData. Three shared flags tie these together: m_blnIsDirty drives the save
' prompt in CheckIsDirty, m_blnBlockGridEvents silences the grid handlers while the grid is
' rebuilt or written, and m_blnCombiningLists decides whether a loaded collection replaces or
' extends the current one.
Imports Xceed.Grid
Imports Xceed.Utils
Imports System
Imports System.Data
Imports System.Drawing
Imports System.ComponentModel

Public Class FSentenceEditor
    ''' <summary>
    ''' Created in code rather than on the form. InitiateGridControl docks it into Panel1 once, and
    ''' PrepareGridControl rebuilds its rows, columns and header and footer rows for each new
    ''' collection.
    ''' </summary>
    Friend WithEvents GridControl1 As New Xceed.Grid.GridControl()
    ''' <summary>
    ''' Tracks the grid's current cell so that its EnteringEdit, LeavingEdit and ValueChanging
    ''' events reach this form. Because the field is declared WithEvents, each assignment in
    ''' GridControl1_CurrentCellChanged moves the handlers from the old cell to the new one.
    ''' </summary>
    Friend WithEvents CurrentCell As Xceed.Grid.Cell
    ''' <summary>
    ''' The footer row where new sentences are typed. PrepareGridControl replaces it on every
    ''' rebuild, and the WithEvents declaration moves EditBegun and EditEnded handling to the new
    ''' instance.
    ''' </summary>
    Friend WithEvents insertionRow As Xceed.Grid.InsertionRow
    Friend WithEvents m_objComboBox As New System.Windows.Forms.ComboBox
    Friend WithEvents m_objListBox As New System.Windows.Forms.ListBox
    ''' <summary>
    ''' A single spell-check form is kept for the life of this editor. Load sets it up once, and
    ''' each check first makes this form its owner.
    ''' </summary>
    Private frmSpellCheck As New FSpellCheck
    ''' <summary>
    ''' Replaced by NewGridTable, EditList and CombineLists. After a new or opened collection, the
    ''' grid is bound to the default view of this DataSet's first table.
    ''' </summary>
    Private objDataSet As DataSet
    Private m_blnFormLoading As Boolean = False
    Private m_blnBlockClickEvent As Boolean = False
    ''' <summary>
    ''' While True, the grid and insertion-row handlers return at once, so rebuilding the grid or
    ''' writing the file does not mark the collection dirty or change button states.
    ''' PrepareGridControl and SaveData set it and clear it themselves, and SaveList and SaveListAs
    ''' clear it again in their Finally blocks.
    ''' </summary>
    Private m_blnBlockGridEvents As Boolean = False
    ''' <summary>
    ''' False after each PrepareGridControl. CombineLists sets it once a collection has been loaded
    ''' or the user agrees to combine, and from then on further CombineLists calls append rows
    ''' instead of replacing the grid.
    ''' </summary>
    Private m_blnCombiningLists As Boolean = False
    ''' <summary>
    ''' Set to True when rows are added, removed or edited outside a rebuild. CheckIsDirty reads it
    ''' to decide whether to offer a save before the collection is replaced or the form closes.
    ''' </summary>
    Private m_blnIsDirty As Boolean = False
    ''' <summary>
    ''' An empty value means the collection has no file yet, which makes SaveList hand off to
    ''' SaveListAs. ImportList and a replacing CombineLists clear it, so the next Save asks for a
    ''' name rather than writing to the file that was read.
    ''' </summary>
    Private m_strFilePath As String = String.Empty

    Private mstrInsertionText As String = String.Empty

    ''' <summary>
    ''' SetupBars assigns these to the File menu items. The toolbar's own Save item is created later
    ''' from the reused local variable and is not stored here.
    ''' </summary>
    Private m_btnSave As DevComponents.DotNetBar.ButtonItem
    Private m_btnSaveAs As DevComponents.DotNetBar.ButtonItem
    Private m_btnPrint As DevComponents.DotNetBar.ButtonItem
    Private m_btnPrintPreview As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' SetupBars reassigns all of these. Cut, Copy, Paste and Add Item end up holding the toolbar
    ''' items, while Spell Check, Auto Spell Check and both delete commands hold the menu items.
    ''' </summary>
    Private m_btnCopy As New DevComponents.DotNetBar.ButtonItem
    Private m_btnCut As New DevComponents.DotNetBar.ButtonItem
    Private m_btnPaste As New DevComponents.DotNetBar.ButtonItem
    Private m_btnAutoSpellCheck As New DevComponents.DotNetBar.ButtonItem
    Private m_btnSpellCheck As New DevComponents.DotNetBar.ButtonItem
    Private m_btnDeleteSelectedRows As New DevComponents.DotNetBar.ButtonItem
    Private m_btnDeleteNonSelectedRows As New DevComponents.DotNetBar.ButtonItem
    Private m_btnAddItem As New DevComponents.DotNetBar.ButtonItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Form Load "

    ''' <summary>
    ''' Sizes the form from stored settings, centres it over the workspace window, builds the bars
    ''' and the grid, and starts an empty collection. It then restores the auto-spell setting and
    ''' prepares the spell checker. Centring example: a workspace at Left 100 with Width 1000 and a
    ''' form 600 wide gives Left = 100 + 500 - 300 = 300.
    ''' </summary>
    Private Sub FSentenceEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_blnFormLoading = True
            ' As the form loads
            Me.Height = MStart.Workspace.AppSettings.SentenceEditorSize.Height
            Me.Width = MStart.Workspace.AppSettings.SentenceEditorSize.Width
            Me.Left = MStart.Workspace.Left + CInt(MStart.Workspace.Width / 2) - CInt(Me.Width / 2) ' Center within Workspace
            Me.Top = MStart.Workspace.Top + CInt(MStart.Workspace.Height / 2) - CInt(Me.Height / 2) ' Center within Workspace
            ' Setup toolbar commands
            Call SetupBars()
            ' Initiate the Grid Control
            Call InitiateGridControl()
            ' Create a new list
            Call NewList()
            ' This line must run after SetupBars, because until then m_btnAutoSpellCheck holds the
            ' item created by its field initializer rather than the Tools menu item. NewList has
            ' just run its save check with m_blnIsDirty still False, so no prompt appears at
            ' startup.
            m_btnAutoSpellCheck.Checked = MStart.Workspace.AppSettings.SentenceEditorAutoSpell
            frmSpellCheck.SetupSpellChecker()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub FSentenceEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        m_blnFormLoading = False
    End Sub

    ''' <summary>
    ''' Cancels the close when CheckIsDirty returns True, which means the user chose Cancel or a
    ''' requested save did not complete. The auto-spell choice is stored even when the close is
    ''' cancelled.
    ''' </summary>
    Private Sub FSentenceEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' If there is text in the Sentence Editor then continue...
            If CheckIsDirty() Then
                ' Cancel the closing of the Sentence Editor
                e.Cancel = True
            End If
            MStart.Workspace.AppSettings.SentenceEditorAutoSpell = m_btnAutoSpellCheck.Checked
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the size only in the Normal window state, so the size of a maximised or minimised
    ''' window never replaces the remembered one.
    ''' </summary>
    Private Sub FSentenceEditor_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            ' If the form is NOT maximized then...
            If Me.WindowState = FormWindowState.Normal Then
                ' Save the size
                MStart.Workspace.AppSettings.SentenceEditorSize.Height = Me.Height
                MStart.Workspace.AppSettings.SentenceEditorSize.Width = Me.Width
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " Toolbar Commands "

    ''' <summary>
    ''' Builds three bars: a menu bar, a Standard toolbar below it, and a task bar docked on the
    ''' left. Many commands exist as separate items on several bars but share a Name, and the click
    ''' handler switches on that Name. A copy of most items is also added to the manager's Items
    ''' collection. Commands that need a collection or an active edit start disabled, and
    ''' EnableToolbarButtons, EnableEditButtons and the insertion-row handlers enable them later.
    ''' </summary>
    Private Sub SetupBars()
        Try
            ' Setup the Browsers toolbar
            DotNetBarManager.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
            DotNetBarManager.Images = Me.imglstToolBar
            DotNetBarManager.AllowUserBarCustomize = False
            DotNetBarManager.ShowCustomizeContextMenu = False
            DotNetBarManager.ShowShortcutKeysInToolTips = True

            ' *******************************************************
            ' Add a menu bar
            ' *******************************************************
            Dim menubar1 As New DevComponents.DotNetBar.Bar("Menu Bar")
            menubar1.MenuBar = True
            menubar1.Stretch = True
            menubar1.CanCustomize = False
            menubar1.CustomBar = False
            menubar1.WrapItemsDock = True
            menubar1.DisplayMoreItemsOnMenu = True
            Me.DotNetBarManager.Bars.Add(menubar1)
            ' Dock the MenuBar at the top
            menubar1.DockSide = DevComponents.DotNetBar.eDockSide.Top
            '*****************************************************************************
            Dim btnFile As New DevComponents.DotNetBar.ButtonItem("btnFile", "File")
            menubar1.Items.Add(btnFile)
            Dim btnNewList As New DevComponents.DotNetBar.ButtonItem("btnNewList", "New...")
            btnNewList.ImageIndex = 0
            btnNewList.Category = "File"
            btnFile.SubItems.Add(btnNewList)
            Me.DotNetBarManager.Items.Add(btnNewList.Copy)
            '*****************************************************************************
            Dim btnEditList As New DevComponents.DotNetBar.ButtonItem("btnEditList", "Open...")
            btnEditList.ImageIndex = 1
            btnEditList.Category = "File"
            btnFile.SubItems.Add(btnEditList)
            Me.DotNetBarManager.Items.Add(btnEditList.Copy)
            '*****************************************************************************
            Dim btnSave As New DevComponents.DotNetBar.ButtonItem("btnSave", "Save")
            btnSave.ImageIndex = 2
            btnSave.Enabled = False
            btnSave.BeginGroup = True
            btnFile.SubItems.Add(btnSave)
            Me.DotNetBarManager.Items.Add(btnSave.Copy)
            m_btnSave = btnSave
            '*****************************************************************************
            Dim btnSaveAs As New DevComponents.DotNetBar.ButtonItem("btnSaveAs", "Save As...")
            btnSaveAs.Category = "File"
            btnSaveAs.Enabled = False
            btnFile.SubItems.Add(btnSaveAs)
            Me.DotNetBarManager.Items.Add(btnSaveAs.Copy)
            m_btnSaveAs = btnSaveAs
            '*****************************************************************************
            Dim btnPrint As New DevComponents.DotNetBar.ButtonItem("btnPrint", "Print...")
            btnPrint.ImageIndex = 3
            btnPrint.Enabled = False
            btnPrint.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlP)
            btnPrint.BeginGroup = True
            btnFile.SubItems.Add(btnPrint)
            Me.DotNetBarManager.Items.Add(btnPrint.Copy)
            m_btnPrint = btnPrint
            '*****************************************************************************
            Dim btnPrintPreview As New DevComponents.DotNetBar.ButtonItem("btnPrintPreview", "Print Preview...")
            btnPrintPreview.ImageIndex = 4
            btnPrintPreview.Enabled = False
            btnFile.SubItems.Add(btnPrintPreview)
            Me.DotNetBarManager.Items.Add(btnPrintPreview.Copy)
            m_btnPrintPreview = btnPrintPreview
            '*****************************************************************************
            Dim btnExit As New DevComponents.DotNetBar.ButtonItem("btnExit", "Exit")
            btnExit.BeginGroup = True
            btnExit.Category = "File"
            btnFile.SubItems.Add(btnExit)
            Me.DotNetBarManager.Items.Add(btnExit.Copy)

            Dim btnEdit As New DevComponents.DotNetBar.ButtonItem("btnEdit", "Edit")
            menubar1.Items.Add(btnEdit)
            Dim btnAddItem As New DevComponents.DotNetBar.ButtonItem("btnAddItem", "&Add Item")
            btnAddItem.BeginGroup = True
            btnAddItem.ImageIndex = 22
            btnAddItem.Enabled = False
            btnAddItem.Category = "Edit"
            btnEdit.SubItems.Add(btnAddItem)
            Me.DotNetBarManager.Items.Add(btnAddItem.Copy)
            '*****************************************************************************
            Dim btnDeleteSelectedRows As New DevComponents.DotNetBar.ButtonItem("btnDeleteSelectedRows", "Delete Selected Rows")
            btnDeleteSelectedRows.ImageIndex = 11
            btnDeleteSelectedRows.Enabled = False
            btnDeleteSelectedRows.BeginGroup = True
            btnDeleteSelectedRows.Category = "Edit"
            btnEdit.SubItems.Add(btnDeleteSelectedRows)
            Me.DotNetBarManager.Items.Add(btnDeleteSelectedRows.Copy)
            ' The field keeps this Edit menu instance. The toolbar items created later under the
            ' same names, for both delete commands, are not stored in these fields.
            m_btnDeleteSelectedRows = btnDeleteSelectedRows
            '*****************************************************************************
            Dim btnDeleteNonSelectedRows As New DevComponents.DotNetBar.ButtonItem("btnDeleteNonSelectedRows", "Delete Non-Selected Rows")
            btnDeleteNonSelectedRows.ImageIndex = 13
            btnDeleteNonSelectedRows.Category = "Edit"
            btnDeleteNonSelectedRows.Enabled = False
            btnEdit.SubItems.Add(btnDeleteNonSelectedRows)
            Me.DotNetBarManager.Items.Add(btnDeleteNonSelectedRows.Copy)
            m_btnDeleteNonSelectedRows = btnDeleteNonSelectedRows
            '*****************************************************************************
            Dim btnTools As New DevComponents.DotNetBar.ButtonItem("btnTools", "Tools")
            menubar1.Items.Add(btnTools)
            '*****************************************************************************
            Dim btnSpellCheck As New DevComponents.DotNetBar.ButtonItem("btnSpellCheck", "Spell Checker")
            btnSpellCheck.ImageIndex = 17
            btnSpellCheck.Enabled = False
            btnSpellCheck.Category = "Tools"
            btnSpellCheck.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F7)
            btnTools.SubItems.Add(btnSpellCheck)
            Me.DotNetBarManager.Items.Add(btnSpellCheck.Copy())
            ' This field holds the Tools menu item, which insertionRow_EditBegun enables. The
            ' toolbar's btnSpellCheck2 is a separate item with the same name.
            m_btnSpellCheck = btnSpellCheck
            '*****************************************************************************
            Dim btnAutoSpellCheck As New DevComponents.DotNetBar.ButtonItem("btnAutoSpellCheck", "Auto Spell Checker")
            btnAutoSpellCheck.Category = "Tools"
            btnAutoSpellCheck.Checked = False
            btnTools.SubItems.Add(btnAutoSpellCheck)
            Me.DotNetBarManager.Items.Add(btnAutoSpellCheck.Copy)
            ' Toggled by hand in the click handler. Load overwrites this initial False with the
            ' stored setting, and Closing writes the current state back.
            m_btnAutoSpellCheck = btnAutoSpellCheck
            '*****************************************************************************
            Dim btnImportList As New DevComponents.DotNetBar.ButtonItem("btnImportList", "Import Collection from Text File...")
            btnImportList.BeginGroup = True
            btnImportList.Category = "Import"
            btnTools.SubItems.Add(btnImportList)
            Me.DotNetBarManager.Items.Add(btnImportList.Copy)
            '*****************************************************************************
            Dim btnCombineLists As New DevComponents.DotNetBar.ButtonItem("btnCombineLists", "Combine Collections...")
            btnCombineLists.ImageIndex = 15
            btnCombineLists.Category = "Tools"
            btnTools.SubItems.Add(btnCombineLists)
            Me.DotNetBarManager.Items.Add(btnCombineLists.Copy)

            '*****************************************************************************
            Dim btnHelp As New DevComponents.DotNetBar.ButtonItem("btnHelp", "Help")
            menubar1.Items.Add(btnHelp)
            '*****************************************************************************
            Dim btnHelpContents As New DevComponents.DotNetBar.ButtonItem("btnHelpContents", "Help...")
            btnHelpContents.Category = "Help"
            Dim shortcut As DevComponents.DotNetBar.eShortcut = DevComponents.DotNetBar.eShortcut.F1
            btnHelpContents.Shortcuts.Add(shortcut)
            btnHelp.SubItems.Add(btnHelpContents)
            Me.DotNetBarManager.Items.Add(btnHelpContents.Copy)


            ' *******************************************************
            ' Add a standard toolbar
            ' *******************************************************
            Dim toolbar2 As New DevComponents.DotNetBar.Bar("Standard")
            toolbar2.LayoutType = DevComponents.DotNetBar.eLayoutType.Toolbar
            toolbar2.DockLine = 1
            toolbar2.CanHide = False
            toolbar2.WrapItemsDock = True
            toolbar2.CanCustomize = False
            toolbar2.CustomBar = False
            toolbar2.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.None
            toolbar2.Stretch = True
            Me.DotNetBarManager.Bars.Add(toolbar2)
            ' Dock the toolbar below the top menubar
            toolbar2.DockSide = DevComponents.DotNetBar.eDockSide.Top
            '*****************************************************************************
            btnSave = New DevComponents.DotNetBar.ButtonItem("btnSave")
            btnSave.ImageIndex = 2
            btnSave.Enabled = False
            btnSave.Category = "Standard"
            btnSave.Tooltip = "Save"
            toolbar2.Items.Add(btnSave)
            '*****************************************************************************
            Dim btnCut As New DevComponents.DotNetBar.ButtonItem("btnCut")
            btnCut.ImageIndex = 5
            btnCut.Enabled = False
            btnCut.BeginGroup = True
            btnCut.Category = "Standard"
            btnCut.Tooltip = "Cut  Ctrl+X"
            toolbar2.Items.Add(btnCut)
            Me.DotNetBarManager.Items.Add(btnCut.Copy)
            ' From here the Cut, Copy and Paste fields refer to these toolbar items.
            ' EnableEditButtons switches them on only while a cell is in edit mode.
            m_btnCut = btnCut
            '*****************************************************************************
            Dim btnCopy As New DevComponents.DotNetBar.ButtonItem("btnCopy")
            btnCopy.ImageIndex = 7
            btnCopy.Enabled = False
            btnCopy.Category = "Standard"
            btnCopy.Tooltip = "Copy  Ctrl+C"
            toolbar2.Items.Add(btnCopy)
            Me.DotNetBarManager.Items.Add(btnCopy.Copy)
            m_btnCopy = btnCopy
            '*****************************************************************************
            Dim btnPaste As New DevComponents.DotNetBar.ButtonItem("btnPaste")
            btnPaste.ImageIndex = 9
            btnPaste.Enabled = False
            btnPaste.Category = "Standard"
            btnPaste.Tooltip = "Paste  Ctrl+V"
            toolbar2.Items.Add(btnPaste)
            Me.DotNetBarManager.Items.Add(btnPaste.Copy)
            m_btnPaste = btnPaste
            '*****************************************************************************
            btnDeleteSelectedRows = New DevComponents.DotNetBar.ButtonItem("btnDeleteSelectedRows")
            btnDeleteSelectedRows.ImageIndex = 11
            btnDeleteSelectedRows.BeginGroup = True
            btnDeleteSelectedRows.Enabled = False
            btnDeleteSelectedRows.Category = "Standard"
            btnDeleteSelectedRows.Tooltip = "Delete Selected Rows"
            toolbar2.Items.Add(btnDeleteSelectedRows)
            '*****************************************************************************
            btnDeleteNonSelectedRows = New DevComponents.DotNetBar.ButtonItem("btnDeleteNonSelectedRows")
            btnDeleteNonSelectedRows.ImageIndex = 13
            btnDeleteNonSelectedRows.Enabled = False
            btnDeleteNonSelectedRows.Category = "Standard"
            btnDeleteNonSelectedRows.Tooltip = "Delete Non-Selected Rows"
            toolbar2.Items.Add(btnDeleteNonSelectedRows)
            '*****************************************************************************
            Dim btnSpellCheck2 As New DevComponents.DotNetBar.ButtonItem("btnSpellCheck")
            btnSpellCheck2.ImageIndex = 17
            btnSpellCheck2.Enabled = False
            btnSpellCheck2.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F7)
            btnSpellCheck2.BeginGroup = True
            btnSpellCheck2.Category = "Standard"
            btnSpellCheck2.Tooltip = "Spell Checker"
            toolbar2.Items.Add(btnSpellCheck2)
            '*****************************************************************************
            btnAddItem = New DevComponents.DotNetBar.ButtonItem("btnAddItem")
            btnAddItem.ImageIndex = 22
            btnAddItem.Enabled = False
            btnAddItem.BeginGroup = True
            btnAddItem.Category = "Standard"
            btnAddItem.Tooltip = "Add Item (Enter)"
            toolbar2.Items.Add(btnAddItem)
            m_btnAddItem = btnAddItem

            ' *******************************************************
            ' Add a TaskBar
            ' *******************************************************
            Dim TaskBar As New DevComponents.DotNetBar.Bar("TaskBar")
            Me.DotNetBarManager.Bars.Add(TaskBar)
            TaskBar.LayoutType = DevComponents.DotNetBar.eLayoutType.TaskList
            TaskBar.Stretch = True
            TaskBar.EqualButtonSize = True
            TaskBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
            TaskBar.Text = "Tasks"
            TaskBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
            TaskBar.CanDockBottom = False
            TaskBar.CanDockTop = False
            TaskBar.CanUndock = False
            TaskBar.CanCustomize = False
            TaskBar.CustomBar = False
            TaskBar.AutoHideVisible = False
            TaskBar.CanAutoHide = False
            TaskBar.CanHide = False
            TaskBar.DockedBorderStyle = DevComponents.DotNetBar.eBorderType.SingleLine
            ' Dock the TaskBar on the left
            TaskBar.DockSide = DevComponents.DotNetBar.eDockSide.Left
            '*****************************************************************************
            ' Create all avaliable Tasks
            '*****************************************************************************
            btnNewList = New DevComponents.DotNetBar.ButtonItem("btnNewList")
            btnNewList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            btnNewList.ForeColor = System.Drawing.Color.Blue
            btnNewList.HotFontUnderline = True
            btnNewList.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
            btnNewList.ImageIndex = 0
            btnNewList.Category = "TaskBar"
            btnNewList.Text = "Create a New Collection"
            btnNewList.Tooltip = "Create a new sentence collection."
            TaskBar.Items.Add(btnNewList)
            '*****************************************************************************
            btnEditList = New DevComponents.DotNetBar.ButtonItem("btnEditList")
            btnEditList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            btnEditList.ForeColor = System.Drawing.Color.Blue
            btnEditList.Stretch = True
            btnEditList.HotFontUnderline = True
            btnEditList.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
            btnEditList.ImageIndex = 1
            btnEditList.Category = "TaskBar"
            btnEditList.Text = "Open a Collection"
            btnEditList.Tooltip = "Open a collection for editing."
            btnEditList.BeginGroup = True
            TaskBar.Items.Add(btnEditList)
            '*****************************************************************************
            btnCombineLists = New DevComponents.DotNetBar.ButtonItem("btnCombineLists")
            btnCombineLists.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            btnCombineLists.ForeColor = System.Drawing.Color.Blue
            btnCombineLists.HotFontUnderline = True
            btnCombineLists.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
            btnCombineLists.ImageIndex = 15
            btnCombineLists.Category = "TaskBar"
            btnCombineLists.Text = "Combine  Collections"
            btnCombineLists.Tooltip = "Combine sentence collections."
            btnCombineLists.BeginGroup = True
            TaskBar.Items.Add(btnCombineLists)

            ' **********************************************************************************
            ' Add a spacer label below the buttons
            ' ********************************************************************************** 
            Dim btnItem1 As New DevComponents.DotNetBar.LabelItem("btnItem1")
            btnItem1.Category = "TaskBar"
            btnItem1.SingleLineColor = System.Drawing.SystemColors.ControlDark
            btnItem1.BeginGroup = True
            btnItem1.Width = 160
            TaskBar.Items.Add(btnItem1)
            Me.DotNetBarManager.Items.Add(btnItem1.Copy)

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches each bar item click by the item's Name, so duplicate items on the menu, toolbar
    ''' and task bar run one command. A click on a top-level menu turns Cut, Copy and Paste off.
    ''' They come back through CurrentCell_EnteringEdit when a cell next enters edit mode.
    ''' </summary>
    Private Sub DotNetBarManager_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager.ItemClick
        Try
            Dim btnClicked As DevComponents.DotNetBar.BaseItem
            btnClicked = CType(sender, DevComponents.DotNetBar.BaseItem)

            Select Case btnClicked.Name
                Case "btnFile"
                    Call EnableEditButtons(False)
                Case "btnEdit"
                    Call EnableEditButtons(False)
                Case "btnTools"
                    Call EnableEditButtons(False)
                Case "btnHelp"
                    Call EnableEditButtons(False)
                Case "btnExit"
                    Me.Close()
                Case "btnSave"
                    If Not SaveList() Then
                        Exit Sub
                    End If
                Case "btnSaveAs"
                    Call SaveListAs()
                Case "btnPrintPreview"
                    GridControl1.PrintPreview()
                Case "btnPrint"
                    GridControl1.Print()
                Case "btnCut"
                    Call TextEdit("Cut")
                Case "btnCopy"
                    Call TextEdit("Copy")
                Case "btnPaste"
                    Call TextEdit("Paste")
                Case "btnDeleteSelectedRows"
                    Call DeleteSelectedRows()
                Case "btnDeleteNonSelectedRows"
                    Call DeleteNonSelectedRows()
                Case "btnNewList"
                    Call NewList()
                Case "btnEditList"
                    Call EditList()
                Case "btnCombineLists"
                    Call CombineLists()
                Case "btnImportList"
                    Call ImportList()
                Case "btnSpellCheck"
                    Call CheckSpelling()
                Case "btnAddItem"
                    ' Committing the insertion row raises its EditEnded event. That handler runs
                    ' the auto spell check and widens the row selector if needed.
                    insertionRow.EndEdit()
                Case "btnAutoSpellCheck"
                    ' Flips the check state. Closing stores the result in the application
                    ' settings.
                    If m_btnAutoSpellCheck.Checked Then
                        m_btnAutoSpellCheck.Checked = False
                    Else
                        m_btnAutoSpellCheck.Checked = True
                    End If
                Case "btnHelpContents"
                    Call ShowHelp()
            End Select

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the current cell is in edit mode, passing Cut, Copy or Paste to its text-box
    ''' editor. Any other strEdit value, or no cell being edited, does nothing. If the active editor
    ''' is not a GridTextBox, CType throws and the exception handler reports it.
    ''' </summary>
    Private Sub TextEdit(ByVal strEdit As String)
        Dim gtb As Xceed.Grid.Editors.GridTextBox

        Try
            If Not GridControl1.CurrentCell Is Nothing Then
                If GridControl1.CurrentCell.IsBeingEdited Then
                    gtb = CType(GridControl1.CurrentCell.CurrentEditor, Xceed.Grid.Editors.GridTextBox)
                    Select Case strEdit
                        Case "Cut"
                            gtb.Cut()
                        Case "Copy"
                            gtb.Copy()
                        Case "Paste"
                            gtb.Paste()
                        Case Else

                    End Select
                End If
            End If

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the delete, save, save-as, print and preview items together.
    ''' GridControl1_DataRowsChanged turns them on when rows exist and off when the grid is empty,
    ''' and NewGridTable turns them off for a new collection.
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
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Sentence_Collection_Editor topic in the workspace help file. The path is the
    ''' startup folder joined directly to MStart.Workspace.HelpFile, with no separator added.
    ''' </summary>
    Private Sub ShowHelp()
        Try
            Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Sentence_Collection_Editor.htm")
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enabled by CurrentCell_EnteringEdit, and disabled by CurrentCell_LeavingEdit and by clicks
    ''' on the top-level menus.
    ''' </summary>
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
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " Spell Checker Commands "

    ''' <summary>
    ''' Chooses between two checks. If the tracked current cell is being edited, only its text-box
    ''' editor is checked. If a cell is current but not being edited, the whole grid is checked as
    ''' long as it has rows. With no current cell, nothing is checked.
    ''' </summary>
    Private Sub CheckSpelling()
        Dim gtb As Xceed.Grid.Editors.GridTextBox
        Try
            Me.frmSpellCheck.Owner = Me

            If Not Me.CurrentCell Is Nothing Then
                If Me.CurrentCell.IsBeingEdited Then
                    gtb = CType(Me.GridControl1.CurrentCell.CellEditor, Xceed.Grid.Editors.GridTextBox)
                    Me.frmSpellCheck.SpellCheckGridTextBox(gtb)
                Else
                    If Me.GridControl1.DataRows.Count > 0 Then
                        Me.frmSpellCheck.SpellCheckGrid(Me.GridControl1)
                    End If
                End If
            End If

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called after an insertion-row edit ends, when auto spell is checked. It checks only the last
    ''' data row, passing True as the second argument to SpellCheckGridRow.
    ''' </summary>
    Private Sub CheckAutoSpelling()
        Try
            Dim dr As Xceed.Grid.DataRow = Me.GridControl1.DataRows(Me.GridControl1.DataRows.Count - 1)
            If Not dr Is Nothing Then
                frmSpellCheck.Owner = Me
                frmSpellCheck.SpellCheckGridRow(dr, True)
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " Initiate Grid Control "

    ''' <summary>
    ''' Runs once from Load. Columns, rows and data binding are set up later by PrepareGridControl
    ''' and the list-loading methods.
    ''' </summary>
    Private Sub InitiateGridControl()
        Try
            Me.Panel1.Controls.Add(Me.GridControl1)
            Me.GridControl1.Dock = DockStyle.Fill
            Me.GridControl1.BorderStyle = BorderStyle.None
            Me.GridControl1.Name = "GridControl1"
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tears down and rebuilds the grid layout before every new, opened, imported or replacing
    ''' collection. It ends any insertion edit, clears rows, columns and header and footer rows,
    ''' then adds a column-manager header, a fresh insertion row and a data-row template with a
    ''' numbered row selector. Grid events are blocked throughout so the teardown does not mark the
    ''' collection dirty, and combine mode is reset at the end.
    ''' </summary>
    Private Sub PrepareGridControl()
        Try
            ' Block Grid events
            m_blnBlockGridEvents = True

            ' If the insertion row has edits outstanding then end the edit
            Try
                ' Ends the pending insertion edit before the footer row holding it is cleared. Its
                ' EditEnded handler exits at once because the block flag is already set.
                If Not Me.insertionRow Is Nothing Then
                    Me.insertionRow.EndEdit()
                End If
            Catch ex As Exception
            End Try

            ' If there is currently a GridControl1 then clear it out
            Try
                ' Each clearing step has its own empty Catch, so a failure in one step does not
                ' stop the remaining steps.
                Me.GridControl1.Clear()
            Catch ex As Exception
            End Try
            Try
                Me.GridControl1.DataRows.Clear()
            Catch ex As Exception
            End Try
            Try
                Me.GridControl1.Columns.Clear()
            Catch ex As Exception
            End Try
            Try
                Me.GridControl1.FixedHeaderRows.Clear()
            Catch ex As Exception
            End Try
            Try
                Me.GridControl1.FooterRows.Clear()
            Catch ex As Exception
            End Try

            Me.GridControl1.BackColor = SystemColors.ControlLightLight

            ' ******************************************************************************
            ' Add a ColumnManagerRow to the FixedHeaderRows of the grid.
            ' ******************************************************************************
            Dim cmr As New Xceed.Grid.ColumnManagerRow
            Me.GridControl1.FixedHeaderRows.Add(cmr)

            ' ******************************************************************************
            ' Add the insertion row to the grid as a fixed footer row
            ' ******************************************************************************
            insertionRow = New Xceed.Grid.InsertionRow
            insertionRow.BackColor = Color.Lavender
            Me.GridControl1.FooterRows.Add(insertionRow)

            ' ******************************************************************************
            ' Create & assign  an instance of the new row selector to the Grid
            ' ******************************************************************************
            Dim rsNew As New NumberedRowSelector(IndexTypeEnum.DataSourceIndex)
            ' Row selectors are built from NumberedRowSelector and right-aligned.
            ' SetRowSelectorWidth widens the selector pane when the row count needs more digits.
            rsNew.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right

            ' Assign the row selector to the DataRow of the Grid
            Dim drNew As New Xceed.Grid.DataRow(rsNew)

            ' Set the Grid Properties
            ' Set the mode of the DataRow AutoHeightMode
            drNew.WordWrap = True
            ' Word wrap with minimum auto-height lets a long sentence take extra lines within the
            ' single column.
            drNew.AutoHeightMode = AutoHeightMode.Minimum
            ' Rows added afterwards are created from this template, so its selector and wrapping
            ' apply to every data row.
            Me.GridControl1.DataRowTemplate = drNew

            'Add a vertical scrollbar
            Me.GridControl1.ScrollBars = GridScrollBars.Vertical

            ' ******************************************************************************
            ' Make the GridControl visible
            ' ******************************************************************************
            Me.GridControl1.Visible = True
            ' Resets to replace mode. The next CombineLists then treats a loaded collection as a
            ' replacement unless the user agrees to combine.
            m_blnCombiningLists = False
            m_blnBlockGridEvents = False
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every selected row after confirmation, and is also reached by releasing the Delete
    ''' key. With nothing selected, no prompt is shown.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Try
            Dim dr As Xceed.Grid.DataRow

            If Me.GridControl1.SelectedRows.Count > 0 Then
                If MessageBox.Show("Are you sure you want to delete the selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    ' Always removes SelectedRows(0), because each removal shrinks the selection
                    ' collection. The loop stops when that collection is empty.
                    While Me.GridControl1.SelectedRows.Count > 0
                        Me.GridControl1.SelectedRows(0).Remove()
                    End While
                    m_blnIsDirty = True
                    m_btnSave.Enabled = True
                End If
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the selected rows after confirmation. At least one row must be selected, so an
    ''' unselected grid is never emptied by this command.
    ''' </summary>
    Private Sub DeleteNonSelectedRows()
        Try
            If Me.GridControl1.SelectedRows.Count > 0 Then
                If MessageBox.Show("Are you sure you want to delete the non-selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    Dim drng As Integer
                    ' Runs from the last index down, so removing a row does not shift the rows not
                    ' yet visited. With four rows and only row 1 selected, indexes 3, 2 and 0 are
                    ' removed and one row remains.
                    For drng = Me.GridControl1.DataRows.Count - 1 To 0 Step -1
                        If Not Me.GridControl1.DataRows.Item(drng).IsSelected Then
                            Me.GridControl1.DataRows.Item(drng).Remove()
                        End If
                    Next
                    m_blnIsDirty = True
                    m_btnSave.Enabled = True
                End If
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stretches the single column to the grid width, less the row-selector pane and a further 18
    ''' pixels. For a 500-pixel grid with a 30-pixel selector, the column becomes 452 pixels wide.
    ''' Errors are ignored, such as when no column exists yet and Columns(0) fails.
    ''' </summary>
    Private Sub ResizeGrid()
        Try
            ' Resize the grid column to fill the grid
            Me.GridControl1.Columns(0).Width = Me.GridControl1.Width - Me.GridControl1.RowSelectorPane.Width - 18
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " GridControl1 Commands "

    ''' <summary>
    ''' Any row added or removed outside a rebuild marks the collection dirty and enables Save. It
    ''' also switches the delete, save and print items on or off depending on whether rows remain.
    ''' </summary>
    Private Sub GridControl1_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.DataRowsChanged
        Try
            If m_blnBlockGridEvents Then Exit Sub

            m_blnIsDirty = True
            m_btnSave.Enabled = True

            If Me.GridControl1.DataRows.Count > 0 Then
                Call EnableToolbarButtons(True)
            Else
                Call EnableToolbarButtons(False)
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the grid's current cell into the WithEvents CurrentCell field, so the edit and value
    ''' handlers follow the cell the user is on. Skipped while events are blocked, and errors are
    ''' ignored.
    ''' </summary>
    Private Sub GridControl1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.CurrentCellChanged
        Try
            If m_blnBlockGridEvents Then Exit Sub

            Me.CurrentCell = Me.GridControl1.CurrentCell
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the column filling the grid when the grid is resized. Skipped during a rebuild.
    ''' </summary>
    Private Sub GridControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.Resize
        If m_blnBlockGridEvents Then Exit Sub

        Call ResizeGrid()
    End Sub

#End Region

#Region " Current Cell Commands "

    ''' <summary>
    ''' Cut, Copy and Paste are enabled only while a cell is being edited. This matches TextEdit,
    ''' which does nothing otherwise.
    ''' </summary>
    Private Sub CurrentCell_EnteringEdit(ByVal sender As Object, ByVal e As Xceed.Grid.EnteringEditEventArgs) Handles CurrentCell.EnteringEdit
        Try
            Me.EnableEditButtons(True)
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub CurrentCell_LeavingEdit(ByVal sender As Object, ByVal e As Xceed.Grid.LeavingEditEventArgs) Handles CurrentCell.LeavingEdit
        Try
            Me.EnableEditButtons(False)
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Typing in the insertion row does not mark the collection dirty; only edits to existing rows
    ''' do. A new row is counted when it is committed and the row count changes, through
    ''' GridControl1_DataRowsChanged.
    ''' </summary>
    Private Sub CurrentCell_ValueChanging(ByVal sender As Object, ByVal e As Xceed.Grid.ValueChangingEventArgs) Handles CurrentCell.ValueChanging
        Try
            If m_blnBlockGridEvents Then Exit Sub

            If Not insertionRow.IsCurrent Then
                m_blnIsDirty = True
                m_btnSave.Enabled = True
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starting to type a new item enables Spell Check and Add Item. It then shows an advice dialog
    ''' about pressing Enter, unless FPopTips.ShowTip returns False. The dialog is disposed whether
    ''' or not it was shown.
    ''' </summary>
    Private Sub insertionRow_EditBegun(ByVal sender As Object, ByVal e As System.EventArgs) Handles insertionRow.EditBegun
        Dim fp As FPopTips

        Try
            If m_blnBlockGridEvents Then Exit Sub

            m_btnSpellCheck.Enabled = True
            m_btnAddItem.Enabled = True

            fp = New FPopTips(BalloonTipType.Insert, "To add a completed item to the collection, simply press the Enter key on your keyboard. " & _
                                                     "Items can also be edited after they have been added to the collection.")
            If fp.ShowTip Then
                fp.ShowDialog()
            End If
            fp.Dispose()

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When the insertion edit ends, runs the auto spell check on the last row if that option is
    ''' checked. It then widens the row-selector pane if the count needs it and disables Add Item
    ''' until the next edit begins.
    ''' </summary>
    Private Sub insertionRow_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles insertionRow.EditEnded

        Try
            If m_blnBlockGridEvents Then Exit Sub

            If m_btnAutoSpellCheck.Checked Then
                Call CheckAutoSpelling()
            End If

            SetRowSelectorWidth()

            m_btnAddItem.Enabled = False
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the row count as text with an auto-sized label and adds 4 pixels. The pane only
    ''' ever grows: going from 99 to 100 rows adds a digit and may widen it, but deleting rows never
    ''' shrinks it. When it grows, ResizeGrid narrows the column to match.
    ''' </summary>
    Private Sub SetRowSelectorWidth()
        Try
            Dim lblTest As New Label
            lblTest.AutoSize = True
            lblTest.Text = Me.GridControl1.DataRows.Count.ToString()
            ' Only re-size the row selector column if the new width is LARGER than the current width!
            If lblTest.Width + 4 > Me.GridControl1.RowSelectorPane.Width Then
                Me.GridControl1.RowSelectorPane.Width = lblTest.Width + 4
                Call ResizeGrid()
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " GridControl1 KeyUp  "

    ''' <summary>
    ''' Releasing Delete in the grid runs the same confirm-and-delete as the Delete Selected Rows
    ''' command. With no rows selected, it does nothing.
    ''' </summary>
    Private Sub GridControl1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridControl1.KeyUp
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    Call DeleteSelectedRows()
                Case Else

            End Select
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try

    End Sub

#End Region

#Region " Save List Commands "

    ''' <summary>
    ''' Returns True only when data was written. It needs a visible grid and at least one non-blank
    ''' sentence. With no stored path it defers to SaveListAs; otherwise it rewrites m_strFilePath
    ''' and calls RefreshDataFiles on every workspace activity. All other paths return the
    ''' Function's default False, which CheckIsDirty treats as a save that did not complete.
    ''' </summary>
    Private Function SaveList() As Boolean
        Dim objActivity As CActivity
        Try
            If Me.GridControl1.Visible Then
                ' Check that there is data in the Sentence Editor...
                If Me.CheckForData Then
                    ' If the filepath has never been set then the user has not specified where the file should be saved, as 
                    ' Such force the user to use the SaveAs command 
                    If m_strFilePath = String.Empty Then
                        ' Get the file path from the user
                        If Me.SaveListAs() Then
                            Return True
                        End If
                    Else
                        'Save the data
                        If SaveData() Then
                            For Each objActivity In MStart.Workspace.Activities
                                objActivity.RefreshDataFiles()
                            Next
                            m_btnSave.Enabled = False
                            Return True 'Finished with the Save command
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            ' Clears the block flag and restores the workspace cursor on every path, including the
            ' early returns.
            m_blnBlockGridEvents = False
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Always asks for a file name, even when one is stored, starting in the configured collections
    ''' folder. Cancelling the dialog returns False without writing. On success, activities refresh
    ''' their data files and Save is disabled, as in SaveList.
    ''' </summary>
    Private Function SaveListAs() As Boolean
        Dim objActivity As CActivity
        Try
            If Me.GridControl1.Visible Then
                If Me.CheckForData Then
                    ' Get the file path from the user
                    Dim objSaveDialog As New System.Windows.Forms.SaveFileDialog
                    objSaveDialog.AddExtension = True
                    objSaveDialog.Filter = "Sentence Collection (*.vsc)|*.vsc"
                    objSaveDialog.InitialDirectory = MStart.Workspace.AppSettings.SentenceCollectionsFolder
                    If objSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' Stored before SaveData runs, so a failed write still leaves this name as
                        ' the target for the next Save.
                        m_strFilePath = objSaveDialog.FileName
                        If m_strFilePath Is Nothing Then
                            Exit Function
                        End If
                    Else
                        objSaveDialog.Dispose()
                        Exit Function
                    End If
                    objSaveDialog.Dispose()
                    Call MUtilities.PauseForEvents(100)
                    ' Save the list to the new file...
                    If SaveData() Then
                        For Each objActivity In MStart.Workspace.Activities
                            objActivity.RefreshDataFiles()
                        Next
                        m_btnSave.Enabled = False
                        Return True 'Finished with the SaveAs command
                    End If
                End If
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            m_blnBlockGridEvents = False
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Writes the grid to m_strFilePath as indented UTF-16 XML: a declaration, three comment lines,
    ''' and a namespaced Sentences root holding one Item element per row. Rows whose first cell is
    ''' empty, whitespace or Nothing are skipped, and written text is not trimmed. For rows "Hi", "
    ''' " and "Bye" the file holds two Item elements. On failure the writer is closed, the error is
    ''' reported and the default False is returned.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim rownumber As Integer
        Dim col As Xceed.Grid.Column
        Dim dr As Xceed.Grid.DataRow

        Try
            ' Write the contents of the Sentence Editor to the file specified by m_strFilePath

            Dim objXmlWriter As System.Xml.XmlTextWriter = Nothing
            Dim strWord As String

            Try
                MStart.Workspace.Cursor = Cursors.WaitCursor
                System.Windows.Forms.Cursor.Show()
                m_blnBlockGridEvents = True

                '  Create a new instance of the stream writer object
                objXmlWriter = New System.Xml.XmlTextWriter(m_strFilePath, System.Text.Encoding.Unicode)

                ' Set the formatting of the XML file
                objXmlWriter.Formatting = System.Xml.Formatting.Indented
                objXmlWriter.Indentation = 4

                ' Write a global comment to the top of the file
                objXmlWriter.WriteStartDocument()
                objXmlWriter.WriteComment("Company Website: http://www.brightpath.example")
                objXmlWriter.WriteComment("Company E-mail: support@brightpath.example")
                objXmlWriter.WriteComment("Modifying this generated file will probably render it invalid.")

                ' Write the opening document tag (1st Level Node)
                objXmlWriter.WriteStartElement("Sentences", "Brightpath Learning")

                ' Write all the Item Groups (2nd Level Node)
                For rownumber = 0 To Me.GridControl1.DataRows.Count - 1

                    Try
                        ' A Nothing value makes ToString throw, and the Catch turns that into an
                        ' empty string so the row is skipped. A DBNull value gives an empty string
                        ' directly.
                        strWord = Me.GridControl1.DataRows(rownumber).Cells(0).Value.ToString()
                    Catch ex As Exception
                        strWord = String.Empty
                    End Try

                    If strWord.Trim <> String.Empty Then
                        objXmlWriter.WriteElementString("Item", Me.GridControl1.DataRows(rownumber).Cells(0).Value.ToString())
                    End If

                Next

                ' Write the closing document tag
                objXmlWriter.WriteEndElement()
                objXmlWriter.WriteEndDocument()
                objXmlWriter.Flush()
                objXmlWriter.Close()

                ' Clears the dirty flag only after the file is closed. The outer Finally then
                ' restores the cursor and unblocks grid events.
                m_blnIsDirty = False
                m_btnSave.Enabled = False

                Return True
            Catch ex As Exception
                Try
                    If Not objXmlWriter Is Nothing Then objXmlWriter.Close()
                Catch
                End Try
                Call MExceptionHandler.HandleException(Me.Name, ex)
            End Try

        Finally
            m_blnBlockGridEvents = False
            MStart.Workspace.Cursor = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Returns True when at least one row has non-blank text in its first cell, using the same
    ''' blank test as SaveData. Otherwise it warns that there is nothing to save and clears
    ''' m_blnIsDirty, so closing or replacing the collection afterwards does not prompt again. An
    ''' exception leads to the default False.
    ''' </summary>
    Private Function CheckForData() As Boolean
        Try
            'Do not allow an empty file to be saved
            If Me.GridControl1.DataRows.Count < 1 Then
                MessageBox.Show("There are no words to save.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_blnIsDirty = False
                Return False
            Else
                Dim blnHasData As Boolean = False
                Dim dr As Xceed.Grid.DataRow
                Dim strWord As String
                For Each dr In Me.GridControl1.DataRows
                    Try
                        strWord = dr.Cells(0).Value.ToString()
                    Catch ex As Exception
                        strWord = String.Empty
                    End Try
                    If strWord.Trim <> String.Empty Then
                        blnHasData = True
                    End If
                Next
                If blnHasData Then
                    Return True
                Else
                    MessageBox.Show("There are no words to save.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    m_blnIsDirty = False
                    Return False
                End If
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the caller must stop: the user chose Cancel, or chose Yes and the save did
    ''' not complete. It returns False when nothing is dirty, when the user chose No, or when Yes
    ''' led to a successful save, since that case falls through to the Function's default False.
    ''' </summary>
    Private Function CheckIsDirty() As Boolean
        Try
            ' Command to check if the Sentence Editor is "dirty" (i.e. contains items)
            If m_blnIsDirty Then
                Select Case MessageBox.Show("Do you want to save the changes made to the current list?", MStart.Workspace.ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case System.Windows.Forms.DialogResult.Yes
                        ' The user want to save the current list before starting a new list...
                        If Not SaveList() Then ' Try to save the current list
                            Return True
                        End If
                    Case System.Windows.Forms.DialogResult.No
                        ' The user does not want to save the current list
                        Return False
                    Case System.Windows.Forms.DialogResult.Cancel
                        ' The user no longer wants to create a new list
                        Return True
                End Select
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Function

#End Region

#Region " Create a New List "

    ''' <summary>
    ''' Replaces the current collection with an empty one after the save check. The blank table from
    ''' NewGridTable is bound, the file path is cleared so the next Save goes through Save As, and
    ''' the dirty flag is reset after binding.
    ''' </summary>
    Private Sub NewList()
        Try
            If CheckIsDirty() Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            Me.m_objComboBox.Visible = False
            Call PrepareGridControl()
            Call NewGridTable()
            m_strFilePath = String.Empty
            m_blnIsDirty = False
            Me.GridControl1.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a DataSet named List with one table, Item, holding a single Sentences column, and
    ''' binds the grid to the table's default view. Binding creates the grid's column 0, whose title
    ''' is then set. EditList and CombineLists also use this method as a fallback when loading
    ''' fails.
    ''' </summary>
    Private Sub NewGridTable()
        Try
            Dim objColumn As DataColumn
            Dim objTable As DataTable

            objDataSet = New DataSet("List")
            objTable = New DataTable("Item")

            objColumn = New DataColumn("Sentences")
            objColumn.Caption = "Sentences"
            objTable.Columns.Add(objColumn)

            objDataSet.Tables.Add(objTable)

            Me.GridControl1.DataSource = objDataSet.Tables(0).DefaultView
            Me.GridControl1.Columns(0).Title = "Sentences"
            Call EnableToolbarButtons(False)
            Call ResizeGrid()

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " Edit an Existing List "

    ''' <summary>
    ''' Opens a .vsc file chosen by the user; cancelling the dialog leaves the current collection
    ''' untouched. The file is read into a new DataSet through an XmlReader that ignores DTDs and
    ''' has no resolver, so no external resources are fetched while reading. The grid is then
    ''' rebuilt and bound to the first table.
    ''' </summary>
    Private Sub EditList()
        Try
            ' Show an open file dialog...
            If CheckIsDirty() Then Exit Sub
            Dim strFilePath As String = String.Empty
            Dim objOpenDialog As New System.Windows.Forms.OpenFileDialog
            objOpenDialog.InitialDirectory = MStart.Workspace.AppSettings.SentenceCollectionsFolder
            objOpenDialog.Filter = "Sentence Collection (*.vsc)|*.vsc"
            If objOpenDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strFilePath = objOpenDialog.FileName
                If strFilePath Is Nothing Then
                    Exit Sub
                End If
            Else
                objOpenDialog.Dispose()
                Exit Sub
            End If
            objOpenDialog.Dispose()
            Call MUtilities.PauseForEvents(100)
            Me.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            ' Load the list...
            objDataSet = New DataSet
            Dim objReaderSettings As New System.Xml.XmlReaderSettings
            objReaderSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
            objReaderSettings.XmlResolver = Nothing
            Using objXmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFilePath, objReaderSettings)
                objDataSet.ReadXml(objXmlReader)
            End Using
            ' The path is stored only after the file has been read, so a read failure leaves the
            ' previous path in place.
            m_strFilePath = strFilePath
            Me.m_objComboBox.Visible = False
            Call PrepareGridControl()
            Try
                ' Tables(0) throws when the file produced no table, and the Catch then falls back
                ' to an empty collection.
                Me.GridControl1.DataSource = objDataSet.Tables(0).DefaultView
                Me.GridControl1.Columns(0).Title = "Sentences"
                Call ResizeGrid()
            Catch ex As Exception
                Call NewGridTable()
            End Try
            Call SetRowSelectorWidth()
            Call ResizeGrid()
            Me.GridControl1.Focus()
            ' Reset last because binding happens after PrepareGridControl has unblocked grid
            ' events, so change events raised while loading could otherwise leave the opened file
            ' marked as changed.
            m_blnIsDirty = False
            m_btnSave.Enabled = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " Import a Sentence Collection from a Text File "

    ''' <summary>
    ''' Builds a new, unsaved collection from a text file, one row per non-empty line. The grid is
    ''' rebuilt before the file is opened, so a file that cannot be opened leaves an empty grid. The
    ''' result is marked dirty with no path, so saving goes through Save As.
    ''' </summary>
    Private Sub ImportList()
        Try
            Dim dr As Xceed.Grid.DataRow
            Dim intCount As Integer = 0

            If CheckIsDirty() Then Exit Sub


            '*************************************************************************
            'Get the file path from the user
            '*************************************************************************
            Dim strFilePath As String = String.Empty

            Dim objOpenDlg As New System.Windows.Forms.OpenFileDialog
            objOpenDlg.InitialDirectory = MStart.Workspace.AppSettings.SentenceCollectionsFolder
            objOpenDlg.Filter = "Text (*.txt)|*.txt"
            If objOpenDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strFilePath = objOpenDlg.FileName
                If strFilePath Is Nothing Then
                    Return
                End If
            Else
                objOpenDlg.Dispose()
                Return
            End If
            objOpenDlg.Dispose()

            '*************************************************************************
            'Import the file from the text file
            '*************************************************************************
            Call MUtilities.PauseForEvents(100)
            Me.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            Call PrepareGridControl()

            Dim arrWords() As String
            Dim objTextReader As System.IO.StreamReader
            Dim strLine As String = String.Empty
            Dim intLineCount As Integer = 0

            Try
                ' Decodes the file with the system default encoding unless a byte-order mark
                ' indicates another.
                objTextReader = New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default, True)
            Catch ex As Exception
                MessageBox.Show("File cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try

            Do
                strLine = objTextReader.ReadLine
                ' ReadLine returns Nothing at end of file, and VB treats Nothing as equal to
                ' String.Empty, so that final value and blank lines are both skipped. Lines
                ' containing only spaces are kept.
                If strLine <> String.Empty Then
                    ' Grows the array to upper bound intLineCount + 1, always at least one slot
                    ' past the line being stored; only indexes below intLineCount are read later.
                    ' For the lines "One", "" and "Two", the array holds One and Two and
                    ' intLineCount ends at 2. An empty file leaves the array unset, and it is
                    ' never read because the loop below does not run.
                    ReDim Preserve arrWords(intLineCount + 1)
                    arrWords(intLineCount) = strLine
                    intLineCount += 1
                End If
            Loop While Not strLine Is Nothing
            objTextReader.Close()

            ' PrepareGridControl removed all columns, so an unbound String column is added here
            ' and rows are filled directly rather than through a DataSet.
            Me.GridControl1.Columns.Add(New Xceed.Grid.Column("Sentences", GetType(String)))
            Me.GridControl1.Columns(0).Title = "Sentences"

            For intCount = 0 To intLineCount - 1
                If arrWords(intCount) <> String.Empty Then
                    ' Each new row gets the line's text and is committed with EndEdit before the
                    ' next AddNew.
                    dr = Me.GridControl1.DataRows.AddNew()
                    dr.Cells(0).Value = arrWords(intCount)
                    dr.EndEdit()
                End If
            Next

            Call SetRowSelectorWidth()
            Call ResizeGrid()

            m_strFilePath = String.Empty
            m_blnIsDirty = True
            m_btnSave.Enabled = True
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " Combine Sentence Collections "

    ''' <summary>
    ''' Loads a .vsc collection either as a replacement or appended to the current rows. In replace
    ''' mode with rows present, the user is asked: Yes switches to append mode, while No runs the
    ''' save check and replaces. With an empty grid in replace mode, no question is asked. Once a
    ''' replacement has loaded, the mode flips to append, so repeated calls keep adding collections
    ''' until another command rebuilds the grid.
    ''' </summary>
    Private Sub CombineLists()
        Try
            Dim intRow As Integer
            Dim dc As DataColumn
            Dim dr As Xceed.Grid.DataRow

            If Not m_blnCombiningLists Then
                If Me.GridControl1.DataRows.Count > 0 Then
                    Dim result As DialogResult = MessageBox.Show("Do want to combine a sentence collection with the current sentence collection?", MStart.Workspace.ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If result = System.Windows.Forms.DialogResult.Yes Then
                        m_blnCombiningLists = True
                    Else
                        If CheckIsDirty() Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            'Get the name of the list to open from the user
            Dim strFileName As String = String.Empty
            Dim intListID As Integer = 0
            Dim objOpenDlg As New System.Windows.Forms.OpenFileDialog
            objOpenDlg.InitialDirectory = MStart.Workspace.AppSettings.SentenceCollectionsFolder
            objOpenDlg.Filter = "Sentence Collection (*.vsc)|*.vsc"
            If objOpenDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strFileName = objOpenDlg.FileName
                If strFileName Is Nothing Then
                    Exit Sub
                End If
            Else
                objOpenDlg.Dispose()
                Exit Sub
            End If
            objOpenDlg.Dispose()

            Call MUtilities.PauseForEvents(100)
            Me.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()

            'Create a new dataset
            objDataSet = New DataSet
            Dim dt As DataTable

            'Load the XML file
            Try
                Dim objReaderSettings As New System.Xml.XmlReaderSettings
                objReaderSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Using objXmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFileName, objReaderSettings)
                    objDataSet.ReadXml(objXmlReader)
                End Using
                dt = objDataSet.Tables(0)
            Catch ex As Exception
                'There was a problem reading the file 
                MessageBox.Show("List cannot be opened.")
                ' In append mode, the existing rows survive a file that cannot be read. In replace
                ' mode, the grid is reset to a new empty table.
                If Not m_blnCombiningLists Then Call NewGridTable()
                Exit Sub
            End Try

            ' Only single-column collections are accepted. Anything else resets the grid to a new,
            ' empty table unless a combine is in progress.
            If dt.Columns.Count <> 1 Then
                MessageBox.Show("List is in wrong format.")
                If Not m_blnCombiningLists Then Call NewGridTable()
                Exit Sub
            End If

            ' Assign (rebind) the grid to the DataTable object of the DataSet
            Me.m_objComboBox.Visible = False

            ' Replace mode rebuilds the grid, clears the path and adds one unbound String column
            ' per file column, which is one after the check above. The flag is then set, so later
            ' calls append.
            If Not m_blnCombiningLists Then
                Call PrepareGridControl()
                m_strFilePath = String.Empty
                'Add the columns to the DataSet
                For Each dc In dt.Columns
                    Me.GridControl1.Columns.Add(New Xceed.Grid.Column(dc.ColumnName, GetType(String)))
                Next
                m_blnCombiningLists = True
            End If

            Try
                ' Copies each file row into a new grid row cell by cell, by position: dc only
                ' drives the loop, and intRow indexes both the source and the target. In append
                ' mode, the file's single column fills cell 0 of new rows alongside the existing
                ' ones.
                For Each drData As System.Data.DataRow In dt.Rows
                    dr = Me.GridControl1.DataRows.AddNew
                    intRow = 0
                    For Each dc In dt.Columns
                        ' ToString turns DBNull into an empty string, so missing values become
                        ' blank rows rather than errors.
                        dr.Cells(intRow).Value = CStr(drData.Item(intRow).ToString())
                        intRow = intRow + 1
                    Next
                    dr.EndEdit()
                Next
            Catch ex As Exception
                ' A failure while copying rebinds the grid to a new empty table, which discards
                ' the rows already present, including those from before an append.
                Call NewGridTable()
            End Try

            Me.GridControl1.Columns(0).Title = "Sentences"
            Call SetRowSelectorWidth()
            Call ResizeGrid()
            Me.GridControl1.Focus()
            ' m_strFilePath was cleared by the first combine, so Save asks for a name through
            ' Save As.
            m_blnIsDirty = True
            Me.m_btnSave.Enabled = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Call MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
