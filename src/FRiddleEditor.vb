' Edits a collection of quotations and riddles, held one item per row in the first column of a
' grid. At load the form builds its menu bar, standard toolbar and left task bar in code. One
' click dispatcher routes each item by name to the new, open, import, combine, save, print,
' clipboard, delete and spell-check routines. New, open, import and a first combine all reset the
' grid through PrepareGridControl before filling it, and saving writes the non-blank first-column
' cells to an XML file. A dirty flag is set by grid events and cleared by saving, new and open,
' and it drives the save-changes prompt. A block flag stops grid events from firing their handlers
' while the code itself rebuilds or saves the grid.
Option Explicit On

Option Strict On


Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Text.Encoding
Imports DevComponents.DotNetBar
Imports Xceed.Grid
Imports System.Windows.Forms


''' <summary>
''' Summary description for FRiddleEditor.
''' </summary>
Public Class FRiddleEditor
    Inherits System.Windows.Forms.Form

#Region " Class Variable Declarations "

    ''' <summary>
    ''' One spell-check form is created with the editor and reused for manual and automatic checks.
    ''' Its Owner is set to this form just before each use.
    ''' </summary>
    Private frmSpellCheck As New FSpellCheck
    ''' <summary>
    ''' Replaced by NewGridTable, EditList and CombineLists. After a new or opened list, the default
    ''' view of its first table is the grid's data source.
    ''' </summary>
    Private objDataSet As DataSet

    ''' <summary>
    ''' Set True at the start of Load and cleared by the Activated handler.
    ''' </summary>
    Private m_blnFormLoading As Boolean
    Private m_blnBlockClickEvent As Boolean
    ''' <summary>
    ''' While True, the grid, current-cell and insertion-row handlers return at once, so rebuilds
    ''' and saves run by the code do not mark the list dirty, toggle buttons or show the pop tip.
    ''' PrepareGridControl sets it and clears it again when it finishes, and SaveData sets it and
    ''' clears it in its Finally block.
    ''' </summary>
    Private m_blnBlockGridEvents As Boolean
    ''' <summary>
    ''' True once a combine has set up the grid's columns from its first file. Later combines then
    ''' append rows without prompting to save. PrepareGridControl sets it back to False, so new,
    ''' open and import end combine mode.
    ''' </summary>
    Private m_blnCombiningLists As Boolean
    ''' <summary>
    ''' Set by row changes, edits to existing cells, deletions, imports and combines. Cleared by a
    ''' successful save, by new and open, and by CheckForData when there is nothing to save.
    ''' </summary>
    Private m_blnIsDirty As Boolean
    ''' <summary>
    ''' Empty means the list has no file yet, so Save goes through Save As. Import and the first
    ''' file of a combine clear it, so saving the result asks for a new file name.
    ''' </summary>
    Private m_strFilePath As String = String.Empty

    Private mstrInsertionText As String = String.Empty

    ''' <summary>
    ''' These are assigned in SetupBars. Save, Save As, Print and Print Preview hold the File menu
    ''' items, not the toolbar Save button.
    ''' </summary>
    Private m_btnSave As ButtonItem
    Private m_btnSaveAs As ButtonItem
    Private m_btnPrint As ButtonItem
    Private m_btnPrintPreview As ButtonItem

    ''' <summary>
    ''' The New instances are replaced in SetupBars. Cut, Copy, Paste and Add Item end up holding
    ''' the toolbar buttons, while Delete Selected Rows, Delete Non-Selected Rows, Spell Checker and
    ''' Auto Spell Checker hold the menu items. Enabling one of these fields therefore changes the
    ''' one instance it holds.
    ''' </summary>
    Private m_btnCopy As New ButtonItem
    Private m_btnCut As New ButtonItem
    Private m_btnPaste As New ButtonItem

    Private m_btnAutoSpellCheck As New ButtonItem
    Private m_btnSpellCheck As New ButtonItem

    Private m_btnDeleteSelectedRows As New ButtonItem
    Private m_btnDeleteNonSelectedRows As New ButtonItem
    Private m_btnAddItem As New ButtonItem

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " GUI Elements and Events "

    ''' <summary>
    ''' Sizes the form from the saved settings and centres it over the workspace window. It then
    ''' builds the bars, hosts the grid, starts an empty list and restores the auto-spell option.
    ''' The order matters: buttons must exist before NewList and the auto-spell restore touch them.
    ''' </summary>
    Private Sub FRiddleEditor_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Try
            m_blnFormLoading = True

            Me.Height = MStart.Workspace.AppSettings.RiddleEditorSize.Height
            Me.Width = MStart.Workspace.AppSettings.RiddleEditorSize.Width

            ' Centres the form over the workspace window. For example, with the workspace at Left
            ' 100 and Width 1000 and this form 600 wide, Left = 100 + 500 - 300 = 300. Top is
            ' worked out the same way from the heights.
            Me.Left = MStart.Workspace.Left + CInt(MStart.Workspace.Width / 2) - _
                CInt(Me.Width / 2)
            Me.Top = MStart.Workspace.Top + CInt(MStart.Workspace.Height / 2) - _
                CInt(Me.Height / 2)

            Call SetupBars()

            Call InitiateGridControl()
            ' NewList first calls CheckIsDirty. The dirty flag is still False at this point, so no
            ' save prompt appears at load.
            Call NewList()

            ' Runs after SetupBars, because SetupBars replaces m_btnAutoSpellCheck with the menu
            ' item. Setting Checked earlier would only change the discarded placeholder.
            m_btnAutoSpellCheck.Checked = MStart.Workspace.AppSettings.RiddleEditorAutoSpell
            frmSpellCheck.SetupSpellChecker()

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Activated fires each time the form gains focus. Clearing the flag again on later activations
    ''' has no further effect.
    ''' </summary>
    Private Sub FRiddleEditor_Activated( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Activated
        m_blnFormLoading = False

    End Sub

    ''' <summary>
    ''' Cancels the close when CheckIsDirty reports that the user chose Cancel, or chose Yes and the
    ''' save did not complete. The auto-spell setting is stored even when the close is cancelled.
    ''' </summary>
    Private Sub FRiddleEditor_Closing( _
    ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles MyBase.Closing
        Try
            If CheckIsDirty() Then
                e.Cancel = True
            End If

            MStart.Workspace.AppSettings.RiddleEditorAutoSpell = _
                m_btnAutoSpellCheck.Checked

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' The size is stored only in the Normal window state, so a maximized or minimized size is not
    ''' kept as the size to restore next time.
    ''' </summary>
    Private Sub FRiddleEditor_Closed(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            If (Me.WindowState = FormWindowState.Normal) Then
                MStart.Workspace.AppSettings.RiddleEditorSize.Height = Me.Height
                MStart.Workspace.AppSettings.RiddleEditorSize.Width = Me.Width

            End If


        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

#Region " Menu and Toolbar Functionality "

    ''' <summary>
    ''' Builds three bars in code: the menu bar (File, Edit, Tools, Help), the standard toolbar and
    ''' a task list docked on the left. Items that do the same thing share one Name across the bars,
    ''' so the dispatcher runs the same action whichever copy is clicked. Image indexes refer to
    ''' imglstToolBar.
    ''' </summary>
    Private Sub SetupBars()
        Try
            DotNetBarManager.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003 'Office2003
            DotNetBarManager.Images = Me.imglstToolBar
            DotNetBarManager.AllowUserBarCustomize = False
            DotNetBarManager.ShowCustomizeContextMenu = False
            DotNetBarManager.ShowShortcutKeysInToolTips = True

            'Main Menu Bar
            Dim objMenuBar As New DevComponents.DotNetBar.Bar("Menu Bar")
            ' The menu bar stretches across the form and cannot be customised. Items that do not
            ' fit are shown on an overflow menu.
            With objMenuBar
                .MenuBar = True
                .Stretch = True
                .WrapItemsDock = True
                .CanCustomize = False
                .CustomBar = False
                .DisplayMoreItemsOnMenu = True
            End With
            DotNetBarManager.Bars.Add(objMenuBar)
            objMenuBar.DockSide = DevComponents.DotNetBar.eDockSide.Top

            'File menu

            Dim objFile As New DevComponents.DotNetBar.ButtonItem("btnFile", "File")
            objMenuBar.Items.Add(objFile)

            Dim newItem As New DevComponents.DotNetBar.ButtonItem("btnNewList", "New...")
            With newItem
                .ImageIndex = 0
                .Category = "File"

            End With
            objFile.SubItems.Add(newItem)
            ' The Copy of the item, not the item itself, goes into the manager's Items collection.
            ' Fields set below therefore refer to the instance placed on the menu.
            DotNetBarManager.Items.Add(newItem.Copy)


            newItem = New DevComponents.DotNetBar.ButtonItem("btnEditList", "Open...")
            With newItem
                .ImageIndex = 1
                .Category = "File"

            End With
            objFile.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)


            newItem = New DevComponents.DotNetBar.ButtonItem("btnSave", "Save")
            With newItem
                .ImageIndex = 2
                ' Save, Save As, Print and Print Preview start disabled. EnableToolbarButtons and
                ' the dirty-marking code enable them once the grid has rows or changes.
                .Enabled = False
                .BeginGroup = True


            End With
            objFile.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnSave = newItem

            newItem = New DevComponents.DotNetBar.ButtonItem("btnSaveAs", "Save As...")
            With newItem
                .Category = "File"
                .Enabled = False

            End With
            objFile.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnSaveAs = newItem

            newItem = New DevComponents.DotNetBar.ButtonItem("btnPrint", "Print...")
            With newItem
                .ImageIndex = 3
                .Enabled = False
                ' Ctrl+P is attached to the Print menu item. F7 is attached to both spell-check
                ' items and F1 to Help.
                .Shortcuts.Add(eShortcut.CtrlP)
                .BeginGroup = True

            End With
            objFile.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnPrint = newItem

            newItem = New DevComponents.DotNetBar.ButtonItem("btnPrintPreview", "Print Preview...")
            With newItem
                .ImageIndex = 4
                .Enabled = False

            End With
            objFile.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnPrintPreview = newItem


            newItem = New DevComponents.DotNetBar.ButtonItem("btnExit", "Exit")
            With newItem
                .BeginGroup = True

                .Category = "File"
            End With
            objFile.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)


            'Edit menu

            Dim objEdit As New DevComponents.DotNetBar.ButtonItem("btnEdit", "Edit")
            objMenuBar.Items.Add(objEdit)

            ' The ampersand makes A the access key. This menu copy is not stored; m_btnAddItem
            ' takes the toolbar copy further down.
            newItem = New DevComponents.DotNetBar.ButtonItem("btnAddItem", "&Add Item")
            With newItem
                .BeginGroup = True
                .ImageIndex = 22
                .Enabled = False
                .Category = "Edit"
            End With
            objEdit.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)

            newItem = New DevComponents.DotNetBar.ButtonItem("btnDeleteSelectedRows", "Delete Selected Rows")
            With newItem
                .ImageIndex = 11
                .Enabled = False
                .BeginGroup = True
                .Category = "Edit"
            End With

            objEdit.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnDeleteSelectedRows = newItem


            newItem = New DevComponents.DotNetBar.ButtonItem("btnDeleteNonSelectedRows", "Delete Non-Selected Rows")
            With newItem
                .ImageIndex = 13
                .Category = "Edit"
                .Enabled = False

            End With

            objEdit.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnDeleteNonSelectedRows = newItem

            Dim objTools As New DevComponents.DotNetBar.ButtonItem("btnTools", "Tools")
            objMenuBar.Items.Add(objTools)

            ' Spell Checker stays disabled until the insertion row begins an edit, which enables
            ' m_btnSpellCheck (this menu item).
            newItem = New DevComponents.DotNetBar.ButtonItem("btnSpellCheck", "Spell Checker")
            With newItem
                .ImageIndex = 17
                .Enabled = False
                .Category = "Tools"
                .Shortcuts.Add(eShortcut.F7)
            End With

            objTools.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnSpellCheck = newItem

            newItem = New DevComponents.DotNetBar.ButtonItem("btnAutoSpellCheck", "Auto Spell Checker")
            With newItem
                .Category = "Tools"
                ' Starts unchecked. Load then sets Checked from the saved setting, and the
                ' dispatcher toggles it on each click.
                .Checked = False
            End With

            objTools.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnAutoSpellCheck = newItem

            ' Import has no image and is the only item in the "Import" category. It starts a new
            ' list from a plain text file.
            newItem = New DevComponents.DotNetBar.ButtonItem("btnImportList", "Import Collection from Text File...")
            With newItem

                .BeginGroup = True
                .Category = "Import"
            End With
            objTools.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)

            newItem = New DevComponents.DotNetBar.ButtonItem("btnCombineLists", "Combine Collections...")
            With newItem

                .ImageIndex = 15
                .Category = "Tools"

            End With

            objTools.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)

            'Help Menu
            Dim objHelp As New DevComponents.DotNetBar.ButtonItem("btnHelp", "Help")
            objMenuBar.Items.Add(objHelp)

            newItem = New DevComponents.DotNetBar.ButtonItem("btnHelpContents", "Help...")
            With newItem
                .Category = "Help"
                .Shortcuts.Add(eShortcut.F1)
            End With

            objHelp.SubItems.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)


            'Main Toolbar

            Dim objStandardToolbar As New DevComponents.DotNetBar.Bar("Standard")
            With objStandardToolbar
                .LayoutType = DevComponents.DotNetBar.eLayoutType.Toolbar
                .DockLine = 1
                .CanHide = False
                .CanCustomize = False
                .WrapItemsDock = True
                .CustomBar = False
                .GrabHandleStyle = eGrabHandleStyle.None
                .Stretch = True

            End With

            DotNetBarManager.Bars.Add(objStandardToolbar)
            objStandardToolbar.DockSide = DevComponents.DotNetBar.eDockSide.Top

            ' The toolbar Save button is neither stored in a field nor added to the manager's
            ' Items collection, so m_btnSave refers to the File menu item and not to this button.
            newItem = New DevComponents.DotNetBar.ButtonItem("btnSave")
            With newItem
                .ImageIndex = 2
                .Enabled = False
                .Category = "Standard"
                .Tooltip = "Save"

            End With
            objStandardToolbar.Items.Add(newItem)

            ' Cut, Copy and Paste are stored in fields so EnableEditButtons can enable them only
            ' while a grid cell is in edit mode. Their tooltips name the usual clipboard
            ' shortcuts.
            newItem = New DevComponents.DotNetBar.ButtonItem("btnCut")
            With newItem
                .ImageIndex = 5
                .Enabled = False
                .BeginGroup = True
                .Category = "Standard"
                .Tooltip = "Cut  Ctrl+X"

            End With
            objStandardToolbar.Items.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnCut = newItem

            newItem = New DevComponents.DotNetBar.ButtonItem("btnCopy")
            With newItem
                .ImageIndex = 7
                .Enabled = False
                .Category = "Standard"
                .Tooltip = "Copy  Ctrl+C"

            End With
            objStandardToolbar.Items.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnCopy = newItem

            newItem = New DevComponents.DotNetBar.ButtonItem("btnPaste")
            With newItem
                .ImageIndex = 9
                .Enabled = False
                .Category = "Standard"
                .Tooltip = "Paste  Ctrl+V"

            End With
            objStandardToolbar.Items.Add(newItem)
            DotNetBarManager.Items.Add(newItem.Copy)
            m_btnPaste = newItem

            ' This toolbar copy is not kept, so m_btnDeleteSelectedRows keeps pointing at the Edit
            ' menu item. The same holds for the Non-Selected and Spell Checker buttons below.
            newItem = New DevComponents.DotNetBar.ButtonItem("btnDeleteSelectedRows")
            With newItem
                .ImageIndex = 11
                .BeginGroup = True
                .Enabled = False
                .Category = "Standard"
                .Tooltip = "Delete Selected Rows"

            End With
            objStandardToolbar.Items.Add(newItem)


            newItem = New DevComponents.DotNetBar.ButtonItem("btnDeleteNonSelectedRows")
            With newItem
                .ImageIndex = 13
                .Enabled = False
                .Category = "Standard"
                .Tooltip = "Delete Non-Selected Rows"

            End With
            objStandardToolbar.Items.Add(newItem)

            newItem = New DevComponents.DotNetBar.ButtonItem("btnSpellCheck")
            With newItem
                .ImageIndex = 17
                .Enabled = False
                .Shortcuts.Add(eShortcut.F7)
                .BeginGroup = True
                .Category = "Standard"
                .Tooltip = "Spell Checker"

            End With
            objStandardToolbar.Items.Add(newItem)


            newItem = New DevComponents.DotNetBar.ButtonItem("btnAddItem")
            With newItem
                .ImageIndex = 22
                .Enabled = False
                .BeginGroup = True
                .Category = "Standard"

                ' The tooltip mentions Enter because committing the insertion row with Enter has
                ' the same effect as this button, which calls insertionRow.EndEdit.
                .Tooltip = "Add Item (Enter)"

            End With
            objStandardToolbar.Items.Add(newItem)
            m_btnAddItem = newItem

            'Create Task Bar
            Dim objTaskBar As New DevComponents.DotNetBar.Bar("TaskBar")
            DotNetBarManager.Bars.Add(objTaskBar)

            With objTaskBar

                .LayoutType = DevComponents.DotNetBar.eLayoutType.TaskList
                .Stretch = True
                .EqualButtonSize = True
                .Style = eDotNetBarStyle.Office2003
                .Text = "Tasks"

                .GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Office2003
                .CanDockBottom = False
                .CanDockTop = False
                .CanUndock = False

                .CanCustomize = False
                .CustomBar = False
                .AutoHideVisible = False
                .CanAutoHide = False
                .CanHide = False
                .DockedBorderStyle = eBorderType.SingleLine
                .DockSide = DevComponents.DotNetBar.eDockSide.Left

            End With

            ' These task bar buttons reuse the names btnNewList, btnEditList and btnCombineLists,
            ' so the dispatcher runs the same routines as the matching menu items.
            newItem = New DevComponents.DotNetBar.ButtonItem("btnNewList")
            With newItem
                .ButtonStyle = eButtonStyle.ImageAndText
                .ForeColor = Drawing.Color.Blue
                .HotFontUnderline = True
                .HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                .ImageIndex = 0

                .Category = "TaskBar"
                .Text = "Create a New Collection"
                .Tooltip = "Create a new riddle/quotation collection."

            End With
            objTaskBar.Items.Add(newItem)


            newItem = New DevComponents.DotNetBar.ButtonItem("btnEditList")
            With newItem
                .ButtonStyle = eButtonStyle.ImageAndText
                .ForeColor = Drawing.Color.Blue
                .Stretch = True
                .HotFontUnderline = True

                .HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                .ImageIndex = 1
                .Category = "TaskBar"
                .Text = "Open a Collection"
                .Tooltip = "Open a collection for editing."
                .BeginGroup = True

            End With

            objTaskBar.Items.Add(newItem)

            newItem = New DevComponents.DotNetBar.ButtonItem("btnCombineLists")
            With newItem
                .ButtonStyle = eButtonStyle.ImageAndText
                .ForeColor = Drawing.Color.Blue
                .HotFontUnderline = True
                .HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
                .ImageIndex = 15
                .Category = "TaskBar"
                .Text = "Combine  Collections"
                .Tooltip = "Combine quotation/riddle collections."
                .BeginGroup = True

            End With
            objTaskBar.Items.Add(newItem)

            'Taskbar filler
            Dim newLabel As New DevComponents.DotNetBar.LabelItem("btnItem1")
            With newLabel
                .Category = "TaskBar"
                .SingleLineColor = Drawing.SystemColors.ControlDark
                .BeginGroup = True
                .Width = 160
            End With
            objTaskBar.Items.Add(newLabel)
            DotNetBarManager.Items.Add(newLabel.Copy)


        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name rather than its instance, so menu, toolbar and task
    ''' bar copies behave the same. Opening any top-level menu disables Cut, Copy and Paste; the
    ''' cell's EnteringEdit handler enables them again.
    ''' </summary>
    Private Sub DotNetBarManager_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager.ItemClick
        Dim btnButton As DevComponents.DotNetBar.BaseItem

        Try
            btnButton = CType(sender, DevComponents.DotNetBar.BaseItem)

            Select Case btnButton.Name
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
                    Call SaveList()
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
                    ' Commits the text in the insertion row as a new item. The EditEnded handler
                    ' then runs the optional auto spell check and widens the row selector.
                    insertionRow.EndEdit()

                Case "btnAutoSpellCheck"
                    ' Toggles the check mark by hand. The state is saved to the settings when the
                    ' form closes.
                    If m_btnAutoSpellCheck.Checked Then
                        m_btnAutoSpellCheck.Checked = False
                    Else
                        m_btnAutoSpellCheck.Checked = True
                    End If

                Case "btnHelpContents"
                    Call ShowHelp()

            End Select

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try


    End Sub
    ''' <summary>
    ''' Acts only while the current grid cell is in edit mode, and then on that cell's editor as a
    ''' text box. When no cell is current or none is being edited, nothing happens. An editor that
    ''' is not a GridTextBox makes the cast throw, and the handler below reports it.
    ''' </summary>
    Private Sub TextEdit(ByVal strEdit As String)
        Try
            If Not GridControl1.CurrentCell Is Nothing Then

                If GridControl1.CurrentCell.IsBeingEdited Then
                    If strEdit = "Cut" Then
                        Dim objTextBox As Xceed.Grid.Editors.GridTextBox
                        objTextBox = CType(GridControl1.CurrentCell.CurrentEditor, Xceed.Grid.Editors.GridTextBox)
                        objTextBox.Cut()

                    ElseIf strEdit = "Copy" Then
                        Dim objTextBox As Xceed.Grid.Editors.GridTextBox
                        objTextBox = CType(GridControl1.CurrentCell.CurrentEditor, Xceed.Grid.Editors.GridTextBox)
                        objTextBox.Copy()

                    ElseIf strEdit = "Paste" Then
                        Dim objTextBox As Xceed.Grid.Editors.GridTextBox
                        objTextBox = CType(GridControl1.CurrentCell.CurrentEditor, Xceed.Grid.Editors.GridTextBox)

                        objTextBox.Paste()
                    End If
                End If

            End If
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables row deletion, Save, Save As, Print and Print Preview together. It is
    ''' called with True when the grid has rows and with False for an empty grid or a new table.
    ''' </summary>
    Private Sub EnableToolbarButtons(ByVal blnEnable As Boolean)
        Try

            If blnEnable = False Then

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

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub
    ''' <summary>
    ''' The help file path is the startup folder joined directly to the HelpFile setting, with no
    ''' separator added. The setting must therefore supply any leading separator.
    ''' </summary>
    Private Sub ShowHelp()
        Try
            Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Quotation_and_Riddle_Editor.htm")

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Cut, Copy and Paste are enabled only while a cell is being edited, which matches the
    ''' edit-mode check in TextEdit.
    ''' </summary>
    Private Sub EnableEditButtons(ByVal blnEnable As Boolean)
        Try


            If blnEnable = True Then
                m_btnCut.Enabled = True
                m_btnCopy.Enabled = True
                m_btnPaste.Enabled = True
            Else
                m_btnCut.Enabled = False
                m_btnCopy.Enabled = False
                m_btnPaste.Enabled = False
            End If
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

#End Region

#End Region

#Region " Grid Control "

#Region " Spell Checking "

    ''' <summary>
    ''' If the recorded current cell is in edit mode, only its editor text is checked. Otherwise the
    ''' whole grid is checked when it has rows. If no current cell has been recorded yet, nothing is
    ''' checked. CurrentCell is the field set in CurrentCellChanged, not the grid property read on
    ''' each call.
    ''' </summary>
    Private Sub CheckSpelling()
        Try

            frmSpellCheck.Owner = Me
            If CurrentCell Is Nothing = False Then
                If CurrentCell.IsBeingEdited Then

                    Dim txtObject As Xceed.Grid.Editors.GridTextBox

                    txtObject = CType(GridControl1.CurrentCell.CellEditor, Xceed.Grid.Editors.GridTextBox)

                    frmSpellCheck.SpellCheckGridTextBox(txtObject)

                ElseIf GridControl1.DataRows.Count > 0 Then

                    frmSpellCheck.SpellCheckGrid(GridControl1)

                End If
            End If
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the insertion row commits an item, and checks the last data row, which is where
    ''' the newly added item is expected to be.
    ''' </summary>
    Private Sub CheckAutoSpelling()

        Try
            Dim dataRowToCheck As Xceed.Grid.DataRow
            dataRowToCheck = GridControl1.DataRows(GridControl1.DataRows.Count - 1)
            If dataRowToCheck Is Nothing = False Then
                frmSpellCheck.Owner = Me
                frmSpellCheck.SpellCheckGridRow(dataRowToCheck, True)

            End If

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

#End Region

#Region " Setup Grid "

    ''' <summary>
    ''' Places the grid in Panel1 and fills it without a border. It runs once at load, before
    ''' NewList sets up the grid's rows and columns.
    ''' </summary>
    Private Sub InitiateGridControl()
        Try

            Panel1.Controls.Add(GridControl1)

            GridControl1.Dock = DockStyle.Fill 'Makes control automatically take up entire client area
            GridControl1.BorderStyle = BorderStyle.None 'Makes control have no borders

            GridControl1.Name = "GridControl1" 'Sets the Grids name

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the grid to an empty default state. It ends any insertion-row edit, then clears
    ''' contents, data rows, columns, header rows and footer rows, each in its own Try so one
    ''' failing clear does not stop the rest. It then rebuilds the column manager row, the insertion
    ''' row and the data row template. Callers bind a data source or add columns afterwards.
    ''' </summary>
    Private Sub PrepareGridControl()
        Try
            m_blnBlockGridEvents = True

            Dim CMRow As ColumnManagerRow

            Dim objNewRow As Xceed.Grid.DataRow
            Dim objRowSelector As RowSelector

            Try
                If Not insertionRow Is Nothing Then
                    ' Ends any open edit in the old insertion row before the grid is cleared.
                    ' Errors here are ignored.
                    insertionRow.EndEdit()
                End If
            Catch exp As Exception
                ' Handle exceptions
            End Try

            Try
                GridControl1.Clear() 'Clears all CONTENTS in the grid (rows and columns in the datarows object
            Catch exp As Exception
                ' Handle exceptions
            End Try

            Try
                GridControl1.DataRows.Clear()
            Catch exp As Exception
                ' Handle exceptions
            End Try

            Try
                GridControl1.Columns.Clear()
            Catch exp As Exception
                ' Handle exceptions
            End Try

            Try
                GridControl1.FixedHeaderRows.Clear()
            Catch exp As Exception
                ' Handle exceptions
            End Try

            Try
                GridControl1.FooterRows.Clear()
            Catch exp As Exception
                ' Handle exceptions
            End Try
            ' The earlier Clear call also removes the grid's built-in rows, so the rows below are
            ' recreated by hand.
            GridControl1.BackColor = SystemColors.ControlLightLight

            'the following section of code imitates the default state of the grid directly after the control has been placed onto the form
            'this is neccessary since an earlier portion of code in this method calls GridControl1.Clear() which clears all of the CONTENTS in the grid
            'column manager row
            CMRow = New Xceed.Grid.ColumnManagerRow
            GridControl1.FixedHeaderRows.Add(CMRow)

            'fixed footer

            insertionRow = New Xceed.Grid.InsertionRow
            insertionRow.BackColor = System.Drawing.Color.Lavender

            GridControl1.FooterRows.Add(insertionRow)

            ' The row selector shows each row's data source index, right-aligned.
            ' SetRowSelectorWidth widens the pane as the count grows.
            objRowSelector = New NumberedRowSelector(IndexTypeEnum.DataSourceIndex) 'Determines what will go into the rowSelector column(left area of the grid) when new data is added
            objRowSelector.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
            objNewRow = New Xceed.Grid.DataRow(objRowSelector)


            ' Word wrap with height fitted to content lets long quotations show in full within the
            ' single column. The template applies to data rows created after it is set.
            objNewRow.WordWrap = True
            objNewRow.AutoHeightMode = AutoHeightMode.AllContent

            GridControl1.DataRowTemplate = objNewRow
            ' Only a vertical scroll bar is shown, since ResizeGrid sizes the single column to the
            ' grid's width.
            GridControl1.ScrollBars = Xceed.Grid.GridScrollBars.Vertical
            GridControl1.Visible = True

            ' Ends combine mode, so new, open and import each start a fresh combine next time.
            m_blnCombiningLists = False

            m_blnBlockGridEvents = False

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub
#End Region

#Region " Grid Manipulation "

#Region " Delete Rows from Grid "

    ''' <summary>
    ''' Asks for confirmation, then removes the first selected row until none are selected. Removing
    ''' a row shrinks the SelectedRows collection, so always taking index 0 visits each one. The
    ''' Delete key reaches here through KeyUp.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Try

            If GridControl1.SelectedRows.Count > 0 Then
                Dim Answer As DialogResult
                Answer = MessageBox.Show("Are you sure you want to delete the selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If Answer = Windows.Forms.DialogResult.Yes Then


                    While GridControl1.SelectedRows.Count > 0
                        GridControl1.SelectedRows(0).Remove()
                    End While

                    m_blnIsDirty = True
                    m_btnSave.Enabled = True
                End If
            End If

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when at least one row is selected, so it cannot empty the whole grid. Rows are
    ''' walked from last to first so removals do not shift indexes still to be visited. For example,
    ''' with rows 0 to 4 and row 2 selected, it removes rows 4, 3, 1 and 0.
    ''' </summary>
    Private Sub DeleteNonSelectedRows()
        Try

            If GridControl1.SelectedRows.Count > 0 Then
                Dim Answer As DialogResult
                Answer = MessageBox.Show("Are you sure you want to delete the non-selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If Answer = Windows.Forms.DialogResult.Yes Then

                    For i As Integer = GridControl1.DataRows.Count - 1 To 0 Step -1
                        If GridControl1.DataRows(i).IsSelected = False Then

                            GridControl1.DataRows(i).Remove()
                        End If
                    Next

                    m_blnIsDirty = True
                    m_btnSave.Enabled = True
                End If
            End If

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try

    End Sub

#End Region

#Region " Various Actions that Happen with the Grid (Events) "

    ''' <summary>
    ''' Sets the first column's width to the grid's width minus the row selector pane width minus a
    ''' further 18. For example, a grid 600 wide with a pane 30 wide gives 552. Any error, such as
    ''' the grid having no columns yet, is ignored.
    ''' </summary>
    Private Sub ResizeGrid()
        Try

            GridControl1.Columns(0).Width = GridControl1.Width - GridControl1.RowSelectorPane.Width - 18
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Outside blocked periods, any change to the data rows marks the list dirty. The file and
    ''' delete buttons are then enabled only while the grid still has rows.
    ''' </summary>
    Private Sub GridControl1_DataRowsChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles GridControl1.DataRowsChanged
        Try
            If m_blnBlockGridEvents = True Then Exit Sub

            m_blnIsDirty = True


            m_btnSave.Enabled = True

            If GridControl1.DataRows.Count > 0 Then
                Call EnableToolbarButtons(True)

            Else

                Call EnableToolbarButtons(False)
            End If
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub
#End Region

#Region " Cell Control on the Grid "


    ''' <summary>
    ''' Copies the grid's current cell into the WithEvents field, so the EnteringEdit, LeavingEdit
    ''' and ValueChanging handlers follow the cell the user moved to. While events are blocked, the
    ''' field keeps its previous cell.
    ''' </summary>
    Private Sub GridControl1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.CurrentCellChanged
        Try
            If m_blnBlockGridEvents = True Then Exit Sub

            CurrentCell = GridControl1.CurrentCell

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub


    ''' <summary>
    ''' Refits the column when the grid is resized, except while PrepareGridControl is rebuilding
    ''' it.
    ''' </summary>
    Private Sub GridControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl1.Resize
        If m_blnBlockGridEvents = True Then
            Exit Sub

        Else
            ResizeGrid()

        End If
    End Sub

    ''' <summary>
    ''' Clipboard buttons are enabled for as long as the current cell is in edit mode and disabled
    ''' again in LeavingEdit.
    ''' </summary>
    Private Sub CurrentCell_EnteringEdit( _
    ByVal sender As Object, _
    ByVal e As Xceed.Grid.EnteringEditEventArgs) Handles CurrentCell.EnteringEdit
        Try
            Call EnableEditButtons(True)

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub


    Private Sub CurrentCell_LeavingEdit( _
    ByVal sender As Object, _
    ByVal e As Xceed.Grid.LeavingEditEventArgs) _
    Handles CurrentCell.LeavingEdit
        Try
            Call EnableEditButtons(False)
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Editing a row that is already in the list marks it dirty right away. Typing in the insertion
    ''' row does not, because that text is not part of the list until it is committed.
    ''' </summary>
    Private Sub CurrentCell_ValueChanging(ByVal sender As Object, ByVal e As Xceed.Grid.ValueChangingEventArgs) Handles CurrentCell.ValueChanging
        Try
            If m_blnBlockGridEvents = True Then Exit Sub

            If insertionRow.IsCurrent = False Then
                m_blnIsDirty = True
                m_btnSave.Enabled = True
            End If

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

#End Region

#Region " Editing Grid Rows "

    ''' <summary>
    ''' Once the user starts typing a new item, Spell Checker and Add Item are enabled. A pop tip
    ''' about pressing Enter is shown as a modal dialog when FPopTips.ShowTip is True, and the tip
    ''' form is disposed either way.
    ''' </summary>
    Private Sub insertionRow_EditBegun(ByVal sender As Object, ByVal e As System.EventArgs) Handles insertionRow.EditBegun
        Try

            If m_blnBlockGridEvents = True Then Exit Sub

            m_btnSpellCheck.Enabled = True
            m_btnAddItem.Enabled = True

            Dim frpPopTip As New FPopTips(BalloonTipType.Riddle, "To add a completed item to the collection, simply press the Enter key on your keyboard. Items can also be edited after they have been added to the collection.")
            If frpPopTip.ShowTip Then

                frpPopTip.ShowDialog()
            End If
            frpPopTip.Dispose()

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' After the insertion row is committed, the new last row is spell-checked if Auto Spell
    ''' Checker is checked. The row selector is widened for the new count, and Add Item is disabled
    ''' until the next edit begins.
    ''' </summary>
    Private Sub insertionRow_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles insertionRow.EditEnded
        Try

            If m_blnBlockGridEvents = True Then Exit Sub

            If m_btnAutoSpellCheck.Checked = True Then
                Call CheckAutoSpelling()

            End If

            Call SetRowSelectorWidth()

            m_btnAddItem.Enabled = False

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the current row count as text with an auto-sized label and widens the row selector
    ''' pane to that width plus 4. It only grows the pane, never shrinks it, and refits the column
    ''' when it changes. For example, at 1000 rows a label 28 wide against a pane 25 wide gives a
    ''' pane 32 wide.
    ''' </summary>
    Private Sub SetRowSelectorWidth()
        Try



            Dim objLabel As New Windows.Forms.Label
            objLabel.AutoSize = True
            objLabel.Text = GridControl1.DataRows.Count.ToString

            If objLabel.Width + 4 > GridControl1.RowSelectorPane.Width Then
                GridControl1.RowSelectorPane.Width = objLabel.Width + 4
                ResizeGrid()
            End If

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

#End Region

#Region " Keypress events on the Grid "

    Private Sub GridControl1_KeyUp( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles GridControl1.KeyUp
        Try
            Select Case e.KeyCode
                ' Pressing Delete asks to remove the selected rows. Other keys are ignored.
                Case Keys.Delete
                    DeleteSelectedRows()
                Case Else

            End Select
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
        End Try
    End Sub

#End Region

#End Region

#End Region

#Region " Grid File Management "

#Region " Save Quotation/Riddle File "

    ''' <summary>
    ''' Returns True only when a file was written. Nothing is saved if the grid is hidden or holds
    ''' no non-blank item. Without a current path it hands over to SaveListAs, otherwise it
    ''' overwrites the current file. An exception leaves the result False.
    ''' </summary>
    Private Function SaveList() As Boolean

        Dim blnSaved As Boolean
        Try
            If GridControl1.Visible = False Then Exit Function
            If CheckForData() = False Then
                Exit Function
            End If

            If m_strFilePath = String.Empty Then
                If SaveListAs() Then
                    blnSaved = True
                End If


            Else
                If SaveData() = True Then
                    blnSaved = True
                End If
            End If

            Return blnSaved
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
            ' Resets the block flag and the cursor even when SaveData is never reached, for
            ' example when CheckForData stops the save.
            m_blnBlockGridEvents = False
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Asks for a .vqr file name and writes to it. Cancel returns False and leaves the current path
    ''' unchanged. On OK the path is stored before writing, so later Saves go to the new file even
    ''' if this write fails.
    ''' </summary>
    Private Function SaveListAs() As Boolean

        Dim blnSaved As Boolean
        Dim objSaveFileDialog As SaveFileDialog
        Try

            If GridControl1.Visible = False Then Exit Function
            If CheckForData() = False Then
                Exit Function
            End If
            objSaveFileDialog = New SaveFileDialog()
            objSaveFileDialog.AddExtension = True
            objSaveFileDialog.Filter = "Quotations and Riddles (*.vqr)|*.vqr"
            objSaveFileDialog.InitialDirectory = MStart.Workspace.AppSettings.RiddlesFolder
            If objSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                m_strFilePath = objSaveFileDialog.FileName
                If m_strFilePath Is Nothing Then Exit Function
            Else
                objSaveFileDialog.Dispose()
                Exit Function
            End If
            objSaveFileDialog.Dispose()

            Call MUtilities.PauseForEvents(100)

            If SaveData() = True Then
                blnSaved = True
            End If
            Return blnSaved
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
            m_blnBlockGridEvents = False
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Writes the list as UTF-16 XML indented by four spaces: a fixed root element holding one Item
    ''' element for each first-column cell that is not blank. Other columns are not written. Success
    ''' clears the dirty flag and disables Save. On an exception the writer is closed before the
    ''' error is reported, and the function returns False.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnSaved As Boolean
        Dim i As Integer
        Dim objColumn As Xceed.Grid.Column
        Dim objWriter As XmlTextWriter = Nothing

        Try


            Dim strItem As String

            MStart.Workspace.Cursor = Cursors.WaitCursor
            Cursor.Show()
            ' Blocks grid events while rows are read, so nothing marks the list dirty during the
            ' write.
            m_blnBlockGridEvents = True

            objWriter = New XmlTextWriter(m_strFilePath, Encoding.Unicode)

            With objWriter
                .Formatting = Formatting.Indented
                .Indentation = 4
                .WriteStartDocument()
                ' The three header comments are written anew on each save.
                .WriteComment("Company Website: http://www.contoso.example")
                .WriteComment("Company E-mail: support@contoso.example")
                .WriteComment("Modifying this generated file will probably render it invalid.")

                .WriteStartElement("QuotationsAndRiddles", "Contoso Ltd")

                Dim j As Integer
                For j = 0 To GridControl1.DataRows.Count - 1

                    Try
                        ' A cell with no value makes ToString throw, and it is then treated as
                        ' blank and skipped.
                        strItem = GridControl1.DataRows(j).Cells(0).Value.ToString
                    Catch exp As Exception
                        ' Handle exceptions

                        strItem = String.Empty
                    End Try

                    If strItem.Trim <> String.Empty Then
                        ' The test trims the text, but the value written is not trimmed. For
                        ' example, "  " is skipped while " Why? " is written with its spaces.
                        .WriteElementString("Item", GridControl1.DataRows(j).Cells(0).Value.ToString)
                    End If

                Next


                .WriteEndElement()
                .WriteEndDocument()
                .Flush() 'End

                .Close()

                'this section of code sets the control to no longer be categorized as "dirty" and disables the save toolbar button

                m_blnIsDirty = False
                m_btnSave.Enabled = False
                blnSaved = True

            End With
            Return blnSaved
        Catch exp As Exception
            ' Handle exceptions
            Try
                If Not objWriter Is Nothing Then objWriter.Close()
            Catch
            End Try
            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
            m_blnBlockGridEvents = False
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Returns True when at least one first-column cell holds non-blank text. Otherwise it warns
    ''' and clears the dirty flag, so the user is not prompted again to save a list with nothing in
    ''' it. An exception leaves the result False.
    ''' </summary>
    Private Function CheckForData() As Boolean

        Try
            Dim blnFPopulated As Boolean
            If GridControl1.DataRows.Count < 1 Then
                MessageBox.Show("There are no words to save.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_blnIsDirty = False
                Return False
            Else
                Dim strItem As String

                For Each objRow As Xceed.Grid.DataRow In GridControl1.DataRows
                    Try
                        strItem = objRow.Cells(0).Value.ToString
                    Catch exp As Exception
                        ' Handle exceptions

                        strItem = String.Empty
                    End Try

                    If strItem.Trim <> String.Empty Then
                        blnFPopulated = True
                    End If
                Next

                If blnFPopulated = True Then
                    Return True
                Else

                    MessageBox.Show("There are no words to save.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    m_blnIsDirty = False
                    Return False
                End If
            End If
        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try

    End Function

#End Region

#Region " New/Open etc Quotation/Riddle Collection "

    ''' <summary>
    ''' A True result tells the caller to abort. A clean list returns False without a prompt. Yes
    ''' saves, and returns True only if the save fails; a successful save returns False. No returns
    ''' False, so the caller goes on and discards the changes. Cancel returns True.
    ''' </summary>
    Private Function CheckIsDirty() As Boolean
        Try


            If m_blnIsDirty = True Then
                Dim Answer As DialogResult
                Answer = MessageBox.Show("Do you want to save the changes made to the current list?", MStart.Workspace.ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If Answer = Windows.Forms.DialogResult.Yes Then
                    If SaveList() = False Then Return True


                ElseIf Answer = Windows.Forms.DialogResult.No Then
                    Return False

                ElseIf Answer = Windows.Forms.DialogResult.Cancel Then
                    Return True
                End If

            End If

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Function

    ''' <summary>
    ''' Stops if the user cancels the save prompt. Otherwise it resets the grid and binds a fresh
    ''' empty table, then clears the path and the dirty flag so the new list starts clean.
    ''' </summary>
    Private Sub NewList()
        Try


            If CheckIsDirty() = True Then Exit Sub

            Me.Cursor = Cursors.WaitCursor
            Cursor.Show()
            m_objComboBox.Visible = False
            PrepareGridControl()
            NewGridTable()

            m_strFilePath = String.Empty
            m_blnIsDirty = False
            GridControl1.Focus()
            Me.Cursor = Cursors.Default

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a DataSet with one table and one column and binds the table's default view. The grid
    ''' creates its column from that binding, so Columns(0) exists for the title and ResizeGrid. It
    ''' is also the fallback whenever an opened or combined file cannot be shown.
    ''' </summary>
    Private Sub NewGridTable()
        Try
            objDataSet = New DataSet("List")

            Dim objDataTable As New DataTable("Item")
            Dim objColumn As DataColumn
            objColumn = New DataColumn("QuotationsAndRiddles")
            objColumn.Caption = "Quotations and Riddles"


            objDataTable.Columns.Add(objColumn)
            objDataSet.Tables.Add(objDataTable)
            GridControl1.DataSource = objDataSet.Tables(0).DefaultView

            GridControl1.Columns(0).Title = "Quotations and Riddles"

            ' The new table is empty, so the file and delete buttons are disabled until rows
            ' arrive.
            Call EnableToolbarButtons(False)

            ResizeGrid()

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a .vqr file into a new DataSet and shows its first table in the grid. DTDs are ignored
    ''' and no resolver is set, so the reader fetches no external resources. If binding fails, an
    ''' empty table is shown instead. Either way the opened path becomes current and the list starts
    ''' clean.
    ''' </summary>
    Private Sub EditList()
        Try
            If CheckIsDirty() = True Then Exit Sub
            Dim strFilePath As String = String.Empty
            Dim objOpenFileDialog As New OpenFileDialog
            objOpenFileDialog.InitialDirectory = MStart.Workspace.AppSettings.RiddlesFolder
            objOpenFileDialog.Filter = "Quotations and Riddles (*.vqr)|*.vqr"
            If objOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                strFilePath = objOpenFileDialog.FileName
                If strFilePath Is Nothing Then Exit Sub
            Else
                objOpenFileDialog.Dispose()
                Exit Sub
            End If
            objOpenFileDialog.Dispose()

            Call MUtilities.PauseForEvents(100)

            Me.Cursor = Cursors.WaitCursor

            Cursor.Show()
            objDataSet = New DataSet()
            Dim objReaderSettings As New XmlReaderSettings
            objReaderSettings.DtdProcessing = DtdProcessing.Ignore
            objReaderSettings.XmlResolver = Nothing
            Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                objDataSet.ReadXml(objReader)
            End Using
            ' The path is stored as soon as the XML has been read, before the grid is rebuilt.
            m_strFilePath = strFilePath

            m_objComboBox.Visible = False

            PrepareGridControl()

            Try
                ' A file that yields no table makes Tables(0) throw here, and the catch then shows
                ' an empty new table instead.
                GridControl1.DataSource = objDataSet.Tables(0).DefaultView
                GridControl1.Columns(0).Title = "Quotations and Riddles"
                ResizeGrid()
            Catch exp As Exception
                NewGridTable()
            End Try


            SetRowSelectorWidth()
            ResizeGrid()
            GridControl1.Focus()
            ' Rebinding can raise row events, so the dirty flag and Save are reset after all the
            ' grid work is done.
            m_blnIsDirty = False
            m_btnSave.Enabled = False
            Me.Cursor = Cursors.Default
        Catch exp As Exception
            ' Handle exceptions
            Me.Cursor = Cursors.Default
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

#End Region

#Region " Open/Combine Quotation/Riddle Collection "

    ''' <summary>
    ''' Starts a new list from a plain text file, one item per non-empty line, in a column added
    ''' straight to the grid rather than through a DataSet. The path is cleared so Save asks for a
    ''' .vqr name, and the result is marked dirty. For example, the lines "A", "" and "B" give two
    ''' rows.
    ''' </summary>
    Private Sub ImportList()
        Try


            If CheckIsDirty() = True Then Exit Sub

            Dim streamreader As StreamReader
            Dim strData As String
            Dim strFilePath As String = String.Empty
            Dim objOpenFileDialog As New OpenFileDialog
            objOpenFileDialog.InitialDirectory = MStart.Workspace.AppSettings.RiddlesFolder
            objOpenFileDialog.Filter = "Riddle and Quotations (*.txt)|*.txt"
            If objOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                strFilePath = objOpenFileDialog.FileName
                If strFilePath Is Nothing Then Exit Sub
            Else
                objOpenFileDialog.Dispose()
                Exit Sub
            End If
            objOpenFileDialog.Dispose()

            Call MUtilities.PauseForEvents(100)

            Me.Cursor = Cursors.WaitCursor
            Cursor.Show()

            ' The grid is cleared before the file is opened. If opening fails, the grid is left
            ' with no columns and the previous list is gone.
            PrepareGridControl()


            strData = ""
            Try
                ' Uses the system default encoding unless the file starts with a byte order mark,
                ' which then takes precedence.
                streamreader = New StreamReader(strFilePath, System.Text.Encoding.Default, True)

            Catch E As Exception

                MessageBox.Show("File cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
            Dim lngDataCount As Integer
            Dim strDataRows() As String
            ' ReadLine returns Nothing at the end of the file, and in VB Nothing equals the empty
            ' string, so both the end and blank lines are skipped. Lines of spaces are kept. ReDim
            ' Preserve grows the array one slot past the count, and that last slot is never read.
            Do
                strData = streamreader.ReadLine()
                If strData <> String.Empty Then
                    ReDim Preserve strDataRows(lngDataCount + 1)
                    strDataRows(lngDataCount) = strData
                    lngDataCount += 1
                End If

            Loop While strData Is Nothing = False


            'Clean up
            streamreader.Close()


            GridControl1.Columns.Add(New Xceed.Grid.Column("RiddlesQuotations", GetType(String)))

            GridControl1.Columns(0).Title = "Quotations and Riddles"
            Dim i As Integer
            Dim objNewRow As Xceed.Grid.DataRow
            For i = 0 To lngDataCount - 1
                If strDataRows(i) <> String.Empty Then
                    objNewRow = GridControl1.DataRows.AddNew
                    objNewRow.Cells(0).Value = strDataRows(i)
                    objNewRow.EndEdit()
                End If
            Next

            Call SetRowSelectorWidth()
            ResizeGrid()
            m_strFilePath = String.Empty
            m_blnIsDirty = True
            m_btnSave.Enabled = True
            Me.Cursor = Cursors.Default

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub


    ''' <summary>
    ''' The first call (outside combine mode) prompts to save, resets the grid and creates one
    ''' string column per source column. Later calls append the rows of each further file to the
    ''' same grid without a prompt. Each file's first table must have exactly one column. For
    ''' example, combining a file of 10 items and then one of 5 gives 15 rows, unsaved and with no
    ''' path.
    ''' </summary>
    Private Sub CombineLists()
        Try
            If m_blnCombiningLists = False Then

                If CheckIsDirty() = True Then Exit Sub
            End If

            Dim objOpenFileDialog As OpenFileDialog
            Dim strFilePath As String = String.Empty
            objOpenFileDialog = New OpenFileDialog()
            objOpenFileDialog.InitialDirectory = MStart.Workspace.AppSettings.RiddlesFolder
            objOpenFileDialog.Filter = "Quotations and Riddles (*.vqr)|*.vqr"
            If objOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                strFilePath = objOpenFileDialog.FileName
                If strFilePath Is Nothing Then Exit Sub
            Else
                objOpenFileDialog.Dispose()
                Exit Sub
            End If
            objOpenFileDialog.Dispose()

            Call MUtilities.PauseForEvents(100)


            Me.Cursor = Cursors.WaitCursor
            Cursor.Show()


            Dim k As Integer
            Dim objCombinedRow As Xceed.Grid.DataRow
            Dim objColumn As DataColumn
            Dim objRow As System.Data.DataRow
            Dim objTable As DataTable


            objDataSet = New DataSet()
            Try
                Dim objReaderSettings As New XmlReaderSettings
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objDataSet.ReadXml(objReader)
                End Using
                ' A file that cannot be read shows a message. Outside combine mode it also
                ' replaces the grid with an empty bound table. During a combine the rows already
                ' added are kept.
                objTable = objDataSet.Tables(0)
            Catch exp As Exception
                ' A file that cannot be read replaces the current grid with an empty new table,
                ' unless a combine is in progress.
                MessageBox.Show("List cannot be opened.")
                If Not m_blnCombiningLists Then NewGridTable()
                Exit Sub
            End Try

            ' Only single-column tables are accepted, which keeps each file lined up with the one
            ' grid column.
            If objTable.Columns.Count <> 1 Then

                MessageBox.Show("List is in wrong format.")
                If Not m_blnCombiningLists Then NewGridTable()
                Exit Sub

            End If
            m_objComboBox.Visible = False

            If m_blnCombiningLists = False Then
                ' Only the first file of a combine resets the grid and clears the path. Later
                ' files reuse the columns created here.
                PrepareGridControl()
                m_strFilePath = String.Empty

                For Each objColumn In objTable.Columns

                    GridControl1.Columns.Add(New Xceed.Grid.Column(objColumn.ColumnName, GetType(String)))
                Next
                m_blnCombiningLists = True

            End If
            Try

                For Each objRow In objTable.Rows

                    objCombinedRow = GridControl1.DataRows.AddNew
                    k = 0
                    For Each objColumn In objTable.Columns
                        ' Values are copied by column position. With one column checked above,
                        ' only index 0 is used.
                        objCombinedRow.Cells(k).Value = objRow(k).ToString
                        k += 1
                    Next
                    objCombinedRow.EndEdit()
                Next

            Catch exp As Exception
                ' If adding rows fails, the grid is replaced by an empty bound table, which drops
                ' the rows added by earlier files as well.
                NewGridTable()
            End Try



            ' The column takes its name from the first file, so the display title is set again
            ' after each combine.
            GridControl1.Columns(0).Title = "Quotations and Riddles"
            Call SetRowSelectorWidth()
            ResizeGrid()
            GridControl1.Focus()
            ' A combined list has no file of its own, so it is marked dirty and Save is enabled.
            m_blnIsDirty = True
            m_btnSave.Enabled = True
            Me.Cursor = Cursors.Default

        Catch exp As Exception
            ' Handle exceptions

            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
            Me.Cursor = Cursors.Default

        End Try


    End Sub


#End Region

#End Region

End Class
