' Lists the .vwl word-list files in a folder, lets the user search the selected ones by word,
' level and classification patterns, and puts the matches into the editor's grid. On load the
' saved folder is listed, and the toolbar can pick and save a new one. Find calls Retrieve, which
' validates the input, asks whether to append, merges the selected files into searchDataSet and
' has DataSetRetrieve filter, sort and copy rows into the grid. Retrieve sets mblnAppend and
' DataSetRetrieve reads it. OpenFiles sets mstrDirectory, which LoadDataSet needs to rebuild file
' paths.
Imports System.IO

Public Class FWordListSearch

    ''' <summary>
    ''' Reset on load and set True only after a search has filled the grid.
    ''' </summary>
    Public mblnInitialSearchComplete As Boolean = False

    ''' <summary>
    ''' Changed only when the grid already holds rows; with an empty grid the prompt is skipped and
    ''' the value from an earlier search stays.
    ''' </summary>
    Dim mblnAppend As Boolean = False
    ''' <summary>
    ''' Folder last listed; lstFiles holds bare file names, so LoadDataSet joins them to this path.
    ''' </summary>
    Dim mstrDirectory As String
    ''' <summary>
    ''' Cleared and refilled on every search; reading several files into it merges their rows into
    ''' tables of the same name.
    ''' </summary>
    Dim searchDataSet As New DataSet
    Dim m_HelpBalloon As HelpBalloon
    ''' <summary>
    ''' Editor whose grid, progress bar and dirty check the search results go through.
    ''' </summary>
    Dim MyEditor As FWordListEditor

    Public Sub New(ByVal editor As FWordListEditor)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyEditor = editor

    End Sub

    Private Sub FWordListSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mblnInitialSearchComplete = False
        ' Lists the folder saved in the settings, which OpenFolder updates.
        OpenFiles(MStart.Workspace.AppSettings.WordListsFolder)

    End Sub

    ''' <summary>
    ''' On OK saves the chosen folder and relists it; on Cancel the dialog is disposed and nothing
    ''' else changes.
    ''' </summary>
    Private Sub OpenFolder()
        Try
            Dim objFolderDialog As New System.Windows.Forms.FolderBrowserDialog
            objFolderDialog.Description = "Select the folder in which your word lists are saved."
            objFolderDialog.SelectedPath = MStart.Workspace.AppSettings.WordListsFolder
            Dim strFolder As String
            Dim result As DialogResult
            result = objFolderDialog.ShowDialog
            If result = DialogResult.OK Then
                strFolder = objFolderDialog.SelectedPath
            Else
                objFolderDialog.Dispose()
                Exit Sub
            End If
            objFolderDialog.Dispose()
            Call MUtilities.PauseForEvents(100)
            ' Saved so the next time the form loads it opens this folder.
            MStart.Workspace.AppSettings.WordListsFolder = strFolder
            OpenFiles(strFolder)

        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Sub

    Private Sub OpenFiles(ByVal strDirectory As String)

        Dim objDirInfo As System.IO.DirectoryInfo

        Try
            Workspace.Cursor = Cursors.WaitCursor
            Cursor.Show()

            txtFolder.Text = strDirectory
            ' Recorded before reading the folder, so the text box and path stay set even when
            ' listing fails.
            Me.mstrDirectory = strDirectory

            Me.lstFiles.Items.Clear()
            objDirInfo = New DirectoryInfo(strDirectory)
            Dim fileColl() As FileInfo
            Dim objFileInfo As FileInfo
            Try
                ' A missing or unreadable folder leaves the list empty without a message; Exit Sub
                ' still runs the outer Finally, so the cursor is restored.
                fileColl = objDirInfo.GetFiles("*.vwl")
            Catch excep As Exception
                Exit Sub
            End Try

            For Each objFileInfo In fileColl
                ' A three-character pattern such as *.vwl can also match longer extensions like
                ' .vwlx, so only an exact .vwl is kept.
                If (objFileInfo.Extension = ".vwl") Then
                    Me.lstFiles.Items.Add(objFileInfo.Name)
                End If
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        Finally
            Workspace.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for Find; checks selection and criteria before any file is read, so an empty
    ''' search never touches the grid.
    ''' </summary>
    Private Sub Retrieve()
        Try
            'If no files have been selected
            If Me.lstFiles.SelectedItems.Count = 0 Then
                MessageBox.Show("No word lists are selected for searching.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If Me.txtWord.Text.Trim = String.Empty And Me.txtLevel.Text.Trim = String.Empty And Me.txtClassification.Text.Trim = String.Empty Then
                MessageBox.Show("No search criteria has been entered.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'First check if there is a current file open in the grid
            If MyEditor.grdWordList.DataRows.Count > 0 Then
                Dim strAppend As String
                strAppend = CheckAppendSearch()
                ' On an exception CheckAppendSearch returns Nothing, which matches no branch, so
                ' the search goes on with the previous mblnAppend.
                If strAppend = "DoAppend" Then
                    mblnAppend = True
                ElseIf strAppend = "DoNotAppend" Then
                    mblnAppend = False
                ElseIf strAppend = "Cancel" Then
                    Exit Sub
                End If
            End If

            Workspace.Cursor = Cursors.WaitCursor
            Cursor.Show()
            Call MUtilities.PauseForEvents(100)
            ' Must run first, because DataSetRetrieve reads searchDataSet.Tables(0).
            Call LoadDataSet()
            Call DataSetRetrieve()
            MyEditor.SetRowSelectorWidth()
            MyEditor.ResizeGrid()
        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        Finally
            Workspace.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Clear removes rows but keeps table schemas. A read error stops the loop, so later selected
    ''' files are skipped.
    ''' </summary>
    Private Sub LoadDataSet()
        Dim i As Integer
        Try
            searchDataSet.Clear()
            For i = 0 To lstFiles.Items.Count - 1
                If lstFiles.GetSelected(i) = True Then
                    searchDataSet.ReadXml(mstrDirectory & "\" & CStr(lstFiles.Items(i)))
                End If
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Columns are added as Word, Level, Classification, Clue; DataSetRetrieve writes Cells(0) to
    ''' Cells(3) in this order.
    ''' </summary>
    Private Sub SetupGrid()
        Try
            Dim gridCol As Xceed.Grid.Column
            MyEditor.PrepareGridControl()
            gridCol = New Xceed.Grid.Column("Word")
            MyEditor.grdWordList.Columns.Add(gridCol)
            gridCol = New Xceed.Grid.Column("Level")
            MyEditor.grdWordList.Columns.Add(gridCol)
            gridCol = New Xceed.Grid.Column("Classification")
            MyEditor.grdWordList.Columns.Add(gridCol)
            gridCol = New Xceed.Grid.Column("Clue")
            MyEditor.grdWordList.Columns.Add(gridCol)
        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one LIKE filter from the non-empty fields, selects matching rows sorted by Word and
    ''' copies them into the editor grid.
    ''' </summary>
    Private Sub DataSetRetrieve()

        Try
            Dim dsWord As New DataSet
            Dim tblWord As New DataTable

            Dim filter As String
            Dim sortOrder As String
            Dim foundRows() As DataRow
            Dim strClassification As String
            Dim strLevel As String
            Dim strWord As String

            Dim newDataRow As Xceed.Grid.DataRow
            Dim aDataRow As DataRow
            Dim sourceTable As DataTable

            strClassification = Me.txtClassification.Text.Trim
            strLevel = Me.txtLevel.Text.Trim
            strWord = Me.txtWord.Text.Trim

            ' Throws if no table was loaded, e.g. after a failed read; the outer Catch reports it.
            sourceTable = searchDataSet.Tables(0)

            If strClassification = String.Empty And strWord = String.Empty And strLevel = String.Empty Then
                Exit Sub
            End If

            'Only Classification
            If strClassification <> String.Empty And strWord = String.Empty And strLevel = String.Empty Then
                ' Each branch covers one combination of non-empty fields, seven in all. Doubling
                ' single quotes keeps a value inside its literal: O'Neil becomes 'O''Neil'.
                ' Without % a LIKE matches the whole value only.
                filter = "Classification LIKE '" & strClassification.Replace("'", "''") & "'"
                'Only Word
            ElseIf strClassification = String.Empty And strWord <> String.Empty And strLevel = String.Empty Then
                filter = "Word LIKE '" & strWord.Replace("'", "''") & "'"
                'Classification and Word
            ElseIf strClassification <> String.Empty And strWord <> String.Empty And strLevel = String.Empty Then
                filter = "Classification LIKE '" & strClassification.Replace("'", "''") & "' AND Word LIKE '" & strWord.Replace("'", "''") & "'"
                'Only Level
            ElseIf strClassification = String.Empty And strWord = String.Empty And strLevel <> String.Empty Then
                filter = "Level LIKE '" & strLevel.Replace("'", "''") & "'"
                'Classification, Word, and Level
            ElseIf strClassification <> String.Empty And strWord <> String.Empty And strLevel <> String.Empty Then
                filter = "Classification LIKE '" & strClassification.Replace("'", "''") & "' AND Word LIKE '" & strWord.Replace("'", "''") & "' AND Level LIKE '" & strLevel.Replace("'", "''") & "'"
                'Classification and Level
            ElseIf strClassification <> String.Empty And strWord = String.Empty And strLevel <> String.Empty Then
                filter = "Classification LIKE '" & strClassification.Replace("'", "''") & "' AND Level LIKE '" & strLevel.Replace("'", "''") & "'"
                'Word and Level
            ElseIf strClassification = String.Empty And strWord <> String.Empty And strLevel <> String.Empty Then
                filter = "Level LIKE '" & strLevel.Replace("'", "''") & "' AND Word LIKE '" & strWord.Replace("'", "''") & "'"
            End If

            sortOrder = "Word"
            Try
                ' Select throws on patterns that DataColumn expressions reject, such as a wildcard
                ' in the middle like a%b; that is reported as an invalid pattern.
                foundRows = sourceTable.Select(filter, sortOrder)
            Catch excp As Exception
                ' Joins the three fields; Trim and Replace tidy the gaps from empty ones: word
                ' %ing, empty level, classification noun gives "%ing  noun", shown as "%ing noun".
                MessageBox.Show("The search pattern " & (strWord & " " & strLevel & " " & strClassification).Trim.Replace("  ", " ") & " is invalid.", Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            'Prepare the grid
            If mblnAppend = False Then
                'Check if the current word list has been saved
                If MyEditor.CheckIsDirty() = True Then
                    ' When the editor's dirty check returns True the search stops before the grid
                    ' is reset, and the found rows are dropped.
                    Exit Sub
                End If
                'Set up the grid and columns
                Call SetupGrid()
            End If

            ' Wraps the batch of added rows so the grid is updated once at EndInit.
            MyEditor.grdWordList.BeginInit()
            For Each aDataRow In foundRows
                newDataRow = MyEditor.grdWordList.DataRows.AddNew()
                ' Cells are set by index, so they must follow the column order from SetupGrid or
                ' of the grid being appended to.
                newDataRow.Cells(0).Value = aDataRow.Item("Word")
                newDataRow.Cells(1).Value = aDataRow.Item("Level")
                newDataRow.Cells(2).Value = aDataRow.Item("Classification")
                newDataRow.Cells(3).Value = aDataRow.Item("Clue")
                newDataRow.EndEdit()
            Next aDataRow

            MyEditor.grdWordList.EndInit()
            MyEditor.grdWordList.Refresh()
            ' Resets the editor's progress bar after the rows are added.
            MyEditor.ProgressBar.Value = 0
            mblnInitialSearchComplete = True

        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Returns DoAppend, DoNotAppend or Cancel; closing a YesNoCancel box with the title-bar button
    ''' also gives Cancel.
    ''' </summary>
    Private Function CheckAppendSearch() As String
        Try
            Dim strMessage As String
            Dim button As DialogResult

            strMessage = "Do you want to add the retrieved words to the current word list?"
            button = MessageBox.Show(strMessage, Workspace.ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            Select Case button
                Case DialogResult.Yes
                    CheckAppendSearch = "DoAppend"
                    Exit Function
                Case DialogResult.No
                    CheckAppendSearch = "DoNotAppend"
                    Exit Function
                Case DialogResult.Cancel
                    CheckAppendSearch = "Cancel"
                    Exit Function
            End Select

        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Function

    Private Sub txtSearchFor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter runs the same search as the Find button.
        If e.KeyCode = Keys.Enter Then
            Retrieve()
        End If
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Retrieve()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ToolBar2_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick
        OpenFolder()
    End Sub

    Private Sub lblHelpBalloon_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelpBalloon.MouseEnter
        Try
            ' Creates a balloon only when none is live; MouseLeave closes it, so the next hover
            ' builds a new one.
            If m_HelpBalloon Is Nothing OrElse m_HelpBalloon.IsDisposed Then
                m_HelpBalloon = New HelpBalloon
                m_HelpBalloon.Width = 250
                m_HelpBalloon.Height = 100
                m_HelpBalloon.Label.Text = "Use the wildcard character (%) to  match any number of characters. For example, %ing returns words ending with 'ing', %ei% returns words with the letter combination 'ei', and % returns all words."
                m_HelpBalloon.Owner = Me
                m_HelpBalloon.Show(lblHelpBalloon, True)
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Sub

    Private Sub lblHelpBalloon_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelpBalloon.MouseLeave
        m_HelpBalloon.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Opens the search topic in the help file at the startup path joined with
            ' Workspace.HelpFile.
            Call Help.ShowHelp(Me, Application.StartupPath & Workspace.HelpFile, HelpNavigator.Topic, "/Using_Research_and_Retrieve.htm")
        Catch exc As Exception
            MExceptionHandler.HandleException(Me.Name, exc)
        End Try
    End Sub
End Class
