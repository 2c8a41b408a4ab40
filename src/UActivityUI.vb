''' <summary>
''' A user control that lists the ".vwl" word-list files in a chosen folder, loads the chosen one as
''' XML into a DataSet, and turns its rows into both a numbered checked list and the WordList
''' collection, all checked, before raising LoadActivityWordList. Control runs from the toolbar
''' (OpenFolder or RefreshFiles) into ShowFiles, which fills lstWordLists and records the folder in
''' mstrDirectory. A double-click, Enter or SelectDataFile then goes through SetWordListPath, which
''' joins that folder with the selected name, to LoadWordList. The right pane's width is written to
''' the application settings on invalidation and restored on load, and errors are passed to
''' MExceptionHandler with the control's name.
''' </summary>
Public Class UActivityUI
    Inherits System.Windows.Forms.UserControl


#Region "Class Level Declarations "
    ''' <summary>
    ''' Raised only after LoadWordList has rebuilt both lists without error; the arguments carry no
    ''' data, so handlers must read WordList or WordListDataSet.
    ''' </summary>
    Public Event LoadActivityWordList(ByVal sender As Object, ByVal e As LoadActivityWordListEventArgs)
    Private m_strModuleName As String = "UWordLists"
    ''' <summary>
    ''' True only during LoadWordList's add-and-check loop, and reset in that loop's Finally even if
    ''' a row fails.
    ''' </summary>
    Public BlockClickEvents As Boolean = False
    ''' <summary>
    ''' Replaced by a new DataSet on each load of an existing file, before parsing, so after a
    ''' failed parse it holds an empty DataSet while WordList still holds the previous words.
    ''' </summary>
    Public WordListDataSet As System.Data.DataSet
    ''' <summary>
    ''' Holds one CWordItem per row in the same order as the CheckedListBox items, so index i in one
    ''' matches index i in the other.
    ''' </summary>
    Public WordList As New CWordList
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            ' Any failure setting the colour is ignored so construction still completes.
            Dim d As Color = Color.FromArgb(186, 206, 214)
            pnlLeft.BackColor = d
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UActivityUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A 1-pixel panel docked to the top draws a dark line across the top of the left
            ' panel.
            Dim spacer As New Panel
            spacer.Height = 1
            spacer.Dock = DockStyle.Top
            spacer.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
            pnlLeft.Controls.Add(spacer)

            lstWordLists.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            CheckedListBox.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            PropertyGrid.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            ' Restores the right pane width saved by SavePositioning.
            SetPositioning()
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Invalidated fires on every repaint request, so the width is written to the settings often,
    ''' not only when the control closes.
    ''' </summary>
    Private Sub UActivityUI_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated
        SavePositioning()
    End Sub


    Private Sub pnlHideRightTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHideRightTitle.Paint
        MUtilities.CatchFontError()
        Try
            ' After a 90-degree rotation a drawing point (x, y) lands at screen (-y, x), so (45,
            ' -17) starts the text 17 pixels from the left and 45 from the top, reading downward
            ' along the narrow collapsed strip.
            e.Graphics.RotateTransform(90)
            Using fnt As New Font(pnlHideRightTitle.Font, FontStyle.Regular), br As New SolidBrush(pnlHideRightTitle.ForeColor)
                e.Graphics.DrawString("Options", fnt, br, 45, -17)
            End Using
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub picHideSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHideSettings.Click
        Try
            ' Collapses the right pane to the thin strip; picShowSettings_Click reverses exactly
            ' these three settings.
            pnlRight.Visible = False
            splRight.Visible = False
            pnlHideRight.Visible = True
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub picShowSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picShowSettings.Click
        Try
            pnlRight.Visible = True
            splRight.Visible = True
            pnlHideRight.Visible = False
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub


    Private Sub OpenFolder()
        Try
            Dim fo As New FolderBrowserDialog
            fo.Description = "Select the folder in which your word lists are saved."
            ' The dialog opens on the saved folder.
            fo.SelectedPath = MStart.Workspace.AppSettings.WordListsFolder
            Dim strFolder As String

            If fo.ShowDialog() = DialogResult.OK Then
                strFolder = fo.SelectedPath
            Else
                ' On cancel the saved folder and the current list stay unchanged.
                fo.Dispose()
                Exit Sub 'user hit cancel
            End If
            fo.Dispose()
            MUtilities.PauseForEvents(100)
            ' The folder is saved before listing so a later RefreshFiles lists the same folder.
            MStart.Workspace.AppSettings.WordListsFolder = strFolder

            ShowFiles(strFolder)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Public Sub RefreshFiles()
        Try
            Dim strFolder As String = MStart.Workspace.AppSettings.WordListsFolder
            ' A missing or empty folder setting leaves the current list as it is instead of
            ' clearing it.
            If System.IO.Directory.Exists(strFolder) Then
                ShowFiles(strFolder)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub


    Private mstrDirectory As String = String.Empty
    Public Sub ShowFiles(ByVal strDirectory As String)
        Try
            Dim FileCollection() As System.IO.FileInfo

            Dim Dir As System.IO.DirectoryInfo
            Dim file As System.IO.FileInfo


            'load the items and list in the listbox
            Try
                Cursor.Current = Cursors.WaitCursor
                ' Recorded before the folder is read, so later paths are built from this folder
                ' even if reading it fails.
                mstrDirectory = strDirectory

                ' Cleared first, so an unreadable folder leaves an empty list.
                lstWordLists.Items.Clear()

                Dir = New System.IO.DirectoryInfo(strDirectory)

                ' If the folder cannot be read, the error is reported and the list stays empty. The
                ' outer Finally still restores the cursor.
                Try
                    FileCollection = Dir.GetFiles
                Catch FNF As Exception
                    MExceptionHandler.HandleException(Me.Name, FNF)
                    Return
                End Try
                For Each file In FileCollection
                    If file.Extension = ".vwl" Then
                        ' Only the bare file name is shown; SetWordListPath joins it back onto
                        ' mstrDirectory.
                        lstWordLists.Items.Add(file.Name)
                    End If
                Next file
                Dir = Nothing

            Catch ex As Exception
                MExceptionHandler.HandleException(Me.Name, ex)
            End Try
        Finally
            ' Runs on every exit, including the early Return after a failed read, so the wait
            ' cursor never stays on.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub lstWordLists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstWordLists.DoubleClick
        SetWordListPath()
    End Sub

    Private Sub lstWordLists_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstWordLists.KeyPress
        Try
            Select Case e.KeyChar
                Case ChrW(Keys.Enter)
                    ' Marking Enter handled stops further key processing; Enter then acts like a
                    ' double-click.
                    e.Handled = True
                    SetWordListPath()
                Case Else
                    e.Handled = False
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub


    Private Sub SetWordListPath()
        Dim strTemp As String
        Dim strPath As String
        Try
            ' Throws when nothing is selected, which is caught and reported; a folder Lists and
            ' the item animals.vwl give Lists\animals.vwl.
            strTemp = mstrDirectory & "\" & lstWordLists.SelectedItems(0)
            strPath = strTemp
            ' A file deleted since listing is skipped silently.
            If System.IO.File.Exists(strPath) Then
                LoadWordList(strPath)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Public Sub FireLoadActivityWordList()
        RaiseEvent LoadActivityWordList(Me, New LoadActivityWordListEventArgs())
    End Sub

    Public Sub LoadWordList(ByVal strPath As String)
        Dim intWordCounter As Integer
        Try
            Cursor.Current = Cursors.WaitCursor
            ' A missing path returns without touching the current lists.
            If System.IO.File.Exists(strPath) = True Then
                WordListDataSet = New DataSet
                Try
                    WordListDataSet.ReadXml(strPath)
                Catch ex As Exception
                    MessageBox.Show("The word list cannot be opened. The file may be corrupt or in use by another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Cursor.Current = Cursors.Default
                    Return
                End Try
            Else
                Return
            End If

            Dim objWordsTable As System.Data.DataTable
            Try
                ' Throws if the XML yields no tables, which gets the same warning as a parse
                ' failure.
                objWordsTable = WordListDataSet.Tables(0)
            Catch ex As Exception
                MessageBox.Show("The word list cannot be opened. The file may be corrupt or in use by another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Cursor.Current = Cursors.Default
                Return
            End Try

            ' The old words are cleared only after the file has parsed and has a table, so a bad
            ' file leaves the previous list showing.
            WordList.Clear()
            CheckedListBox.Items.Clear()
            Dim i As Integer
            Dim mstrWord As String = String.Empty
            Dim k As Integer = 1
            ' Set only while items are added and checked by code, and cleared once adding ends,
            ' whether or not the list was fully built.
            BlockClickEvents = True

            CheckedListBox.BeginUpdate()
            Try
            For i = 0 To objWordsTable.Rows.Count - 1
                Dim objRow As DataRow = objWordsTable.Rows(i)

                Dim objWord As New CWordItem
                ' Column 0 is the word and column 3 the clue; a row with fewer than four columns
                ' throws, leaving a partial list and no event raised.
                objWord.Word = objRow.Item(0).ToString
                objWord.Clue = objRow.Item(3).ToString

                intWordCounter = i + 1
                ' Numbering starts at 1, so row 0 holding "cat" shows as "1. cat".
                mstrWord = intWordCounter.ToString & ". " & objRow.Item(0).ToString
                CheckedListBox.Items.Add(mstrWord.ToString)
                ' The item just added sits at index i because the list was cleared before the
                ' loop.
                CheckedListBox.SetItemChecked(i, True)
                objWord.Selected = True
                WordList.Add(objWord)
            Next
            Finally
                CheckedListBox.EndUpdate()
                BlockClickEvents = False
            End Try

            CheckedListBox.Refresh()
            MUtilities.PauseForEvents(100)

            ' Reached only when every row was added without error.
            FireLoadActivityWordList()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Public Sub SelectDataFile(ByVal name As String)
        Try
            ' FindString matches the first item that starts with the text, ignoring case, so
            ' "anim" selects "animals.vwl".
            Dim intIndex As Integer = lstWordLists.FindString(name)
            If intIndex = -1 Then 'not found
                ' The message box has no caption, unlike the load warnings.
                MessageBox.Show("Wordlist is not available.")
            Else
                lstWordLists.SetSelected(intIndex, True)
                SetWordListPath()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub


    Private Sub SelectAll()
        Dim q As Integer
        Try
            For q = 0 To CheckedListBox.Items.Count - 1
                ' Changes only the check marks; the Selected flags in WordList are not touched
                ' here, and BlockClickEvents stays False.
                CheckedListBox.SetItemChecked(q, True)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub DeselectAll()
        Dim q As Integer
        Try
            For q = 0 To CheckedListBox.Items.Count - 1
                CheckedListBox.SetItemChecked(q, False)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub splRight_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splRight.SplitterMoving
        Try
            ' Keeps the splitter at least 260 pixels from the workspace's right edge: with a width
            ' of 1000, a drag to 800 is held at 740.
            If e.X > MStart.Workspace.Width - 260 Then
                e.SplitX = MStart.Workspace.Width - 260
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub pnlRight_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRight.Resize
        Try
            ' Half the pane width, rounded to even: 301 gives 150.5 and becomes 150, while 303
            ' gives 151.5 and becomes 152.
            pnlFilesLeft.Width = CType(pnlRight.Width / 2, Integer)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub UActivityUI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' The settings area takes 65 percent of the right pane's height, so 400 pixels gives
            ' 260.
            pnlSettings.Height = pnlRight.Height * 0.65
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Public Sub SavePositioning()
        Try
            MStart.Workspace.AppSettings.RightPaneWidth = pnlRight.Width
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Public Sub SetPositioning()
        Try
            pnlRight.Width = MStart.Workspace.AppSettings.RightPaneWidth
            ' Uses the same 65 percent ratio as the Resize handler, so a restored layout matches a
            ' resized one.
            pnlSettings.Height = pnlRight.Height * 0.65
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub


    Private Sub tbrSettings_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrSettings.ButtonClick
        Try
            ' Buttons are chosen by position, so reordering the toolbar buttons changes which
            ' action runs.
            Select Case tbrSettings.Buttons.IndexOf(e.Button)
                Case 0 'collapse all
                    PropertyGrid.CollapseAllGridItems()
                Case 1 'expand all
                    PropertyGrid.ExpandAllGridItems()
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub tbrWordLists_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrWordLists.ButtonClick
        Try
            Select Case tbrWordLists.Buttons.IndexOf(e.Button)
                Case 0 'open
                    OpenFolder()
                Case 1 'refresh
                    RefreshFiles()
                Case 2 'editor
                    Try
                        MUtilities.FixFPUa()
                        ' Using disposes the editor after the modal dialog closes; the file list
                        ' is not refreshed afterwards here.
                        Using fwl As New FWordListEditor
                            ' Set before ShowDialog so the wait cursor shows while the editor
                            ' opens, and reset in the Finally below.
                            Cursor.Current = Cursors.WaitCursor
                            fwl.ShowDialog()
                        End Using
                    Catch ex As Exception
                        MExceptionHandler.HandleException(Me.Name, ex)
                    Finally
                        Cursor.Current = Cursors.Default
                    End Try
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub tbrWords_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrWords.ButtonClick
        Try
            Select Case tbrWords.Buttons.IndexOf(e.Button)
                Case 0 'check all
                    SelectAll()
                Case 1 'uncheck all
                    DeselectAll()
                ' This button index has no action.
                Case 2 'change words and dictionaries

            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

End Class
