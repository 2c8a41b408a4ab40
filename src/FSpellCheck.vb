' Spell-checks text from three sources, one at a time in the txtCheck rich text box: a grid text
' box editor, the cells of one grid data row, or every cell of a whole grid. Each public entry
' method creates a fresh checker, loads the chosen dictionary, resets the counters and the
' change-all list, records a mode string, loads the first text and calls CheckString. CheckString
' finds the next bad word from mintStartPosition. It either applies a remembered change-all
' replacement or highlights the word in red and lists suggestions, after which a button handler
' sets a new start position and calls CheckString again. When no bad word remains, ProcessChanges
' writes the text back and either closes or loads the next cell through GetNextRowString or
' GetNextGridString. SetupSpellChecker fills the dictionary list and selects the saved dictionary,
' whose name the entry methods pass to LoadDictionary.
Imports Com.Keyoti.RapidSpell

Public Class FSpellCheck

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Used only in whole-grid mode; together with mintRowCounter and mintCellCounter it locates
    ''' the cell being checked.
    ''' </summary>
    Private Grid As Xceed.Grid.GridControl
    ''' <summary>
    ''' Used only in row mode; its cells are checked in index order.
    ''' </summary>
    Private GridRow As Xceed.Grid.DataRow
    ''' <summary>
    ''' Cell whose text is currently in txtCheck; ProcessChanges writes the corrected text back into
    ''' it.
    ''' </summary>
    Private GridCell As Xceed.Grid.Cell
    ''' <summary>
    ''' Used only in text box mode; its Text receives the corrected string when the check finishes.
    ''' </summary>
    Private GridTextBox As Xceed.Grid.Editors.GridTextBox

    ''' <summary>
    ''' Created anew by each entry method and set to Nothing when the form closes, so the button
    ''' handlers work only while a check is running.
    ''' </summary>
    Private objSpellChecker As RapidSpellChecker
    ''' <summary>
    ''' Bad word returned by the latest NextBadWord call, or Nothing once the text is clean; every
    ''' decision button reads its text from here.
    ''' </summary>
    Private objBadWord As BadWord
    ''' <summary>
    ''' Replacement word. CheckString clears it at the start of each pass, selecting the first
    ''' suggestion refills it through lstSuggestions_SelectedValueChanged, and Change All uses it as
    ''' it stands.
    ''' </summary>
    Private mstrNewWord As String
    ''' <summary>
    ''' Character offset in txtCheck.Text where the next search for a bad word begins.
    ''' </summary>
    Private mintStartPosition As Integer
    ''' <summary>
    ''' Re-entrancy guard: CheckString can be reached again from inside itself (change-all
    ''' replacement, or ProcessChanges loading the next cell), and the nested call only sets
    ''' mblnCheckPending.
    ''' </summary>
    Private mblnInCheckString As Boolean
    ''' <summary>
    ''' Set by a nested CheckString call so the outer call's loop runs another pass instead of
    ''' recursing.
    ''' </summary>
    Private mblnCheckPending As Boolean

    ''' <summary>
    ''' Bad-word and replacement pairs chosen with Change All; cleared only by the entry methods, so
    ''' they apply to every later cell of the same run.
    ''' </summary>
    Private ChangeAllList As New CChangeAllCollection

    ''' <summary>
    ''' In row mode, suppresses the completion message box.
    ''' </summary>
    Private mblnAutoSpellCheck As Boolean
    ''' <summary>
    ''' Set while code itself changes the dictionary combo box, so the change does not trigger a
    ''' dictionary reload.
    ''' </summary>
    Private mblnBlockClickEvent As Boolean

    Private mblnGridTextBox As Boolean

    ''' <summary>
    ''' Index of the grid row being checked in whole-grid mode.
    ''' </summary>
    Private mintRowCounter As Integer
    ''' <summary>
    ''' Index of the next cell to load; it is incremented right after a cell is read, so it is one
    ''' past the cell now in txtCheck.
    ''' </summary>
    Private mintCellCounter As Integer

    ''' <summary>
    ''' Mode matched in ProcessChanges: "CheckingGridTextBox", "CheckingGridRow" or
    ''' "CheckingGridCells".
    ''' </summary>
    Private mstrSpellCheckType As String

#End Region


#Region "General"

#Region "FSpellCheck Method Events"

    Private Sub FSpellCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            txtCheck.Font = MUtilities.GetSafeFont("Times New Roman", 11.25, FontStyle.Regular)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#End Region


#Region "Start the spell check"

#Region "Load Dictionary Information"

    ''' <summary>
    ''' Lists a display name for each recognized .dict file in the Dictionaries folder under the
    ''' startup path, skips any other file name, then selects the dictionary saved in the settings.
    ''' </summary>
    Public Sub SetupSpellChecker()

        Dim dirInfo As System.IO.DirectoryInfo
        Dim files() As System.IO.FileInfo
        Dim objFile As System.IO.FileInfo

        Dim strDictionary As String

        Try

            strDictionary = Application.StartupPath & "\Dictionaries"

            dirInfo = New System.IO.DirectoryInfo(strDictionary)
            Try
                files = dirInfo.GetFiles
            Catch ex As Exception
                ' An unreadable folder leaves the list empty and selects no saved dictionary.
                Exit Sub
            End Try
            Dim strName As String
            For Each objFile In files
                If objFile.Extension = ".dict" Then
                    strName = objFile.Name
                    If strName = "us-english.dict" Then
                        cboDictionaries.Items.Add("English (U.S.)")
                    Else
                        If strName = "uk-english.dict" Then
                            cboDictionaries.Items.Add("English (U.K.)")
                        Else
                            If strName = "french.dict" Then
                                cboDictionaries.Items.Add("French")
                            Else
                                If strName = "german.dict" Then
                                    cboDictionaries.Items.Add("German")
                                Else
                                    If strName = "spanish.dict" Then
                                        cboDictionaries.Items.Add("Spanish")
                                    Else
                                        If strName = "dutch.dict" Then
                                            cboDictionaries.Items.Add("Dutch")
                                        Else
                                            If strName = "italian.dict" Then
                                                cboDictionaries.Items.Add("Italian")
                                            Else
                                                If strName = "portuguese.dict" Then
                                                    cboDictionaries.Items.Add("Portuguese")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Next

            ' Blocked because objSpellChecker is created only by the entry methods and may not
            ' exist when this runs.
            mblnBlockClickEvent = True
            cboDictionaries.Sorted = True
            ' Setting Text selects the matching list item when the saved name is one of those
            ' found.
            cboDictionaries.Text = MStart.Workspace.AppSettings.Dictionary
            mblnBlockClickEvent = False

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try


    End Sub
#End Region

#End Region

#Region "Select Dictionary"

#Region "LoadDictionary"

    ''' <summary>
    ''' Maps a display name to its dictionary file and applies it only if that file exists. For
    ''' example, "French" with french.dict missing leaves the checker's dictionary unchanged and the
    ''' label falls back to the saved setting, which is then shown and saved again. The user
    ''' dictionary is set whichever case matched.
    ''' </summary>
    Private Sub LoadDictionary(ByVal strDictionary As String)

        Dim strDictionaryFile As String
        Dim strLabel As String
        Try

            ' Guards against reloading while code is setting the combo box text.
            If mblnBlockClickEvent = True Then
                Exit Sub
            End If
            strDictionaryFile = String.Empty
            strLabel = MStart.Workspace.AppSettings.Dictionary
            Select Case strDictionary

                Case "English (U.S.)"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\us-english.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.EnglishUS
                        strLabel = "English (U.S.)"
                    End If

                Case "English (U.K.)"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\uk-english.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.EnglishUS
                        strLabel = "English (U.K.)"
                    End If

                Case "French"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\french.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.French
                        strLabel = "French"
                    End If

                Case "German"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\german.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.German
                        strLabel = "German"
                    End If

                Case "Spanish"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\spanish.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.Spanish
                        strLabel = "Spanish"
                    End If

                Case "Italian"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\italian.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.Italian
                        strLabel = "Italian"
                    End If

                Case "Dutch"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\dutch.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.DutchSimple
                        strLabel = "Dutch"
                    End If

                Case "Portuguese"
                    strDictionaryFile = Application.StartupPath & "\Dictionaries\portuguese.dict"
                    If System.IO.File.Exists(strDictionaryFile) = True Then
                        objSpellChecker.DictFilePath = strDictionaryFile
                        objSpellChecker.LanguageParser = LanguageType.Portuguese
                        strLabel = "Portuguese"
                    End If

            End Select

            'Make sure Public Workspace folder is being returned
            strDictionaryFile = MStart.Workspace.ApplicationDataFolder & "\user.dict"

            objSpellChecker.SetUserDictionary(strDictionaryFile)

            ' Writing the label back would otherwise raise SelectedIndexChanged and reload the
            ' dictionary.
            mblnBlockClickEvent = True
            cboDictionaries.Text = strLabel
            MStart.Workspace.AppSettings.Dictionary = strLabel
            mblnBlockClickEvent = False

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#End Region

#Region "GridTextBox, DataGridRow and Grid Spell Checking"

#Region "GridControl - Spell Check GridTextBox"

    ''' <summary>
    ''' The text box text is copied into txtCheck; the box receives the corrected text only when
    ''' ProcessChanges runs after the last bad word.
    ''' </summary>
    Public Sub SpellCheckGridTextBox(ByRef objGridTextbox As Xceed.Grid.Editors.GridTextBox)


        Try

            ' LoadDictionary sets properties on the checker, so it has to run after the checker is
            ' created.
            objSpellChecker = New RapidSpellChecker
            LoadDictionary(cboDictionaries.Text)

            mintCellCounter = 0
            mintRowCounter = 0
            mintStartPosition = 0
            ' Change-all pairs from an earlier run are dropped here.
            ChangeAllList.Clear()

            mstrSpellCheckType = "CheckingGridTextBox"

            GridTextBox = objGridTextbox

            txtCheck.Text = GridTextBox.Text

            mintStartPosition = 0
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Checks the row's cells from index 0; the counter is advanced to 1 after the first read so
    ''' GetNextRowString continues with the second cell.
    ''' </summary>
    Public Sub SpellCheckGridRow(ByRef objGridDataRow As Xceed.Grid.DataRow, ByVal blnAutoSpellCheck As Boolean)

        Try

            objSpellChecker = New RapidSpellChecker
            LoadDictionary(cboDictionaries.Text)

            mintCellCounter = 0
            mintRowCounter = 0
            mintStartPosition = 0
            ChangeAllList.Clear()

            mstrSpellCheckType = "CheckingGridRow"

            GridRow = objGridDataRow
            GridCell = objGridDataRow.Cells.Item(mintCellCounter)
            mintCellCounter = mintCellCounter + 1

            mblnAutoSpellCheck = blnAutoSpellCheck

            ' A DBNull cell is checked as an empty string, which has no bad words, so
            ' ProcessChanges writes an empty string back and moves on.
            If IsDBNull(GridCell.Value) Then
                txtCheck.Text = String.Empty
            Else
                txtCheck.Text = GridCell.Value.ToString
            End If

            mintStartPosition = 0
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts at row 0, cell 0. A grid with no data rows makes Item(0) fail, and that exception
    ''' goes to the handler below.
    ''' </summary>
    Public Sub SpellCheckGrid(ByRef objGrid As Xceed.Grid.GridControl)

        Try

            objSpellChecker = New RapidSpellChecker
            LoadDictionary(cboDictionaries.Text)

            mintCellCounter = 0
            mintRowCounter = 0
            mintStartPosition = 0
            ChangeAllList.Clear()

            mstrSpellCheckType = "CheckingGridCells"

            Grid = objGrid
            mintRowCounter = 0
            mintCellCounter = 0
            GridCell = Grid.DataRows.Item(mintRowCounter).Cells(mintCellCounter)

            mintCellCounter = mintCellCounter + 1

            If IsDBNull(GridCell.Value) Then
                txtCheck.Text = String.Empty
            Else
                txtCheck.Text = GridCell.Value
            End If

            mintStartPosition = 0
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Advances to the next cell in row-major order. Example with 2 rows of 3 cells: after row 0
    ''' cell 2 the counter is 3, which is greater than 2 while row 0 is not the last row, so
    ''' checking moves to row 1 cell 0; after row 1 cell 2 both conditions hold and the check ends.
    ''' </summary>
    Private Sub GetNextGridString()

        Try

            If mintCellCounter > Grid.DataRows.Item(mintRowCounter).Cells.Count - 1 And _
                            mintRowCounter = Grid.DataRows.Count - 1 Then

                MessageBox.Show("The spelling check is complete.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The Closing handler cancels the close, so the form is only hidden.
                Me.Close()
                Exit Sub

            End If

            ' Wraps to the first cell of the next row once the current row is used up.
            If mintCellCounter > Grid.DataRows.Item(mintRowCounter).Cells.Count - 1 Then
                mintRowCounter = mintRowCounter + 1
                mintCellCounter = 0
            End If

            GridCell = Grid.DataRows.Item(mintRowCounter).Cells(mintCellCounter)
            mintCellCounter = mintCellCounter + 1

            If IsDBNull(GridCell.Value) Then
                txtCheck.Text = String.Empty
            Else
                txtCheck.Text = GridCell.Value
            End If

            mintStartPosition = 0
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Example with a 4-cell row: after cell 3 the counter is 4, which is greater than 3, so the
    ''' check ends, with the message shown only when the check was not started as automatic.
    ''' </summary>
    Private Sub GetNextRowString()

        Try

            If mintCellCounter > GridRow.Cells.Count - 1 Then
                If Not mblnAutoSpellCheck Then
                    MessageBox.Show("The spelling check is complete.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Me.Close()
                Exit Sub
            End If

            GridCell = GridRow.Cells.Item(mintCellCounter)
            mintCellCounter = mintCellCounter + 1

            If IsDBNull(GridCell.Value) Then
                txtCheck.Text = String.Empty
            Else
                txtCheck.Text = GridCell.Value
            End If

            mintStartPosition = 0
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub
#End Region

#Region "Routines to begin and finish spell checker process"

#Region "CheckString"

    ''' <summary>
    ''' Each pass reruns Check on the whole current text, because replacements shift offsets, and
    ''' then seeks to mintStartPosition. With no bad word left, ProcessChanges takes over. A word in
    ''' ChangeAllList is replaced silently and searching resumes. Otherwise the word is marked red,
    ''' its suggestions are listed, and the form waits for a button.
    ''' </summary>
    Private Sub CheckString()

        Dim intLoop As Integer
        Dim intLoop2 As Integer
        Dim arrSuggestions As ArrayList


        Dim objChangeAll As CChangeAll

        ' A nested call only records that another pass is needed and returns to the running loop.
        If mblnInCheckString Then
            mblnCheckPending = True
            Exit Sub
        End If
        mblnInCheckString = True
        Do
        mblnCheckPending = False
        Try

            intLoop = 0
            intLoop2 = 0
            arrSuggestions = New ArrayList
            mstrNewWord = String.Empty

            objSpellChecker.Check(txtCheck.Text)
            objSpellChecker.SetPosition(mintStartPosition)
            objBadWord = objSpellChecker.NextBadWord()

            'No errors found
            If objBadWord Is Nothing Then
                ' ProcessChanges may load the next cell and call CheckString, which only sets the
                ' pending flag here, so this loop runs the pass for that cell.
                ProcessChanges()
                Exit Try
            End If

            ' The first pair whose bad word matches is applied, so a duplicate pair added later
            ' has no effect.
            For Each objChangeAll In ChangeAllList
                If objChangeAll.BadWord = objBadWord.GetWord Then
                    txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
                    txtCheck.SelectionLength = objBadWord.GetWord().Length
                    txtCheck.SelectionColor = Color.Black
                    txtCheck.SelectedText = objChangeAll.NewWord
                    ' Example: in "teh cat" with "teh" at 0 replaced by "the", the start becomes 0
                    ' + 3 - 1 = 2, so searching resumes at the replacement's last character.
                    mintStartPosition = objSpellChecker.currentBadWordStart + objChangeAll.NewWord.Length - 1
                    ' Nested call: it only sets mblnCheckPending, then Exit Try lets the loop run
                    ' the next pass.
                    CheckString()
                    Exit Try
                End If
            Next

            txtCheck.Focus()

            txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
            txtCheck.SelectionLength = objBadWord.GetWord().Length
            txtCheck.SelectionColor = Color.Red

            ' Collapses the selection after the word so the red mark stays visible and typing does
            ' not overwrite the word.
            txtCheck.SelectionStart = objSpellChecker.currentBadWordEnd
            txtCheck.SelectionLength = 0

            txtCheck.Focus()

            Try

                Try
                    arrSuggestions.Clear()
                    ' If FindSuggestions fails, arrSuggestions stays the empty list and the
                    ' suggestion list is simply emptied.
                    arrSuggestions = objSpellChecker.FindSuggestions()
                Catch ex As Exception
                    MExceptionHandler.HandleException(Me.Name, ex)
                End Try

                lstSuggestions.Items.Clear()

                If arrSuggestions.Count > 0 Then
                    For intLoop = 0 To arrSuggestions.Count - 1
                        lstSuggestions.Items.Add(arrSuggestions(intLoop))
                    Next
                End If

                ' Selecting index 0 raises SelectedValueChanged, which copies the first suggestion
                ' into mstrNewWord for Change All; with no suggestions mstrNewWord stays empty.
                If lstSuggestions.Items.Count > 0 Then lstSuggestions.SelectedIndex = 0

            Catch objException As NoCurrentBadWordException
                MExceptionHandler.HandleException(Me.Name, objException)
            End Try

            ' The form is shown only when a bad word awaits a decision; text with no bad words
            ' finishes without showing it.
            Me.Show()

            txtCheck.Focus()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
        Loop While mblnCheckPending
        mblnInCheckString = False

    End Sub

#End Region

#Region "ProcessChanges"

    ''' <summary>
    ''' Hides the form and writes txtCheck back according to the mode. Text box mode ends the check
    ''' here, while row and grid modes load the next cell, which can start another CheckString pass.
    ''' </summary>
    Private Sub ProcessChanges()

        Try

            Me.Hide()

            Select Case mstrSpellCheckType
                Case "CheckingGridTextBox"
                    GridTextBox.Text = txtCheck.Text
                    MessageBox.Show("The spelling check is complete.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                Case "CheckingGridRow"
                    GridCell.Value = txtCheck.Text
                    GetNextRowString()
                Case "CheckingGridCells"
                    GridCell.Value = txtCheck.Text
                    GetNextGridString()
            End Select

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub
#End Region

#End Region

#Region "Command Button Events"

#Region "Ignore"

    ''' <summary>
    ''' Clears the red mark and resumes the search after the word, so only this occurrence is
    ''' skipped.
    ''' </summary>
    Private Sub btnIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnore.Click

        Try

            txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
            txtCheck.SelectionLength = objBadWord.GetWord().Length
            txtCheck.SelectionColor = Color.Black

            mintStartPosition = objSpellChecker.currentBadWordEnd
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#Region "IgnoreAll"

    ''' <summary>
    ''' Registers the word with the current checker, so later passes using that checker skip its
    ''' other occurrences, then resumes after the word.
    ''' </summary>
    Private Sub btnIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnoreAll.Click

        Try

            txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
            txtCheck.SelectionLength = objBadWord.GetWord().Length
            txtCheck.SelectionColor = Color.Black

            objSpellChecker.IgnoreAll(objBadWord.GetWord())
            mintStartPosition = objSpellChecker.currentBadWordEnd

            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#Region "Change"

    ''' <summary>
    ''' Replaces the word with the text selected in the suggestion list. With empty text nothing is
    ''' replaced and the start becomes the word start minus 1, so the next search begins just before
    ''' the same word.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click

        Try

            mstrNewWord = lstSuggestions.Text

            If mstrNewWord <> String.Empty Then
                txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
                txtCheck.SelectionLength = objBadWord.GetWord().Length
                txtCheck.SelectionColor = Color.Black
                txtCheck.SelectedText = mstrNewWord
            End If

            ' Example: "recieve it" with the bad word at 0 replaced by "receive" (7 characters)
            ' gives a start of 0 + 7 - 1 = 6.
            mintStartPosition = objSpellChecker.currentBadWordStart + mstrNewWord.Length - 1
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#Region "ChangeAll"
    ''' <summary>
    ''' Uses mstrNewWord rather than reading the list, replaces this occurrence and records the pair
    ''' so CheckString replaces later matches in this and later cells of the run. With mstrNewWord
    ''' empty nothing is recorded, and the start moves to just before the word.
    ''' </summary>
    Private Sub btnChangeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeAll.Click

        Dim objChangeAll As CChangeAll

        Try

            If mstrNewWord <> String.Empty Then

                txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
                txtCheck.SelectionLength = objBadWord.GetWord().Length
                txtCheck.SelectionColor = Color.Black
                txtCheck.SelectedText = mstrNewWord

                objChangeAll = New CChangeAll
                objChangeAll.BadWord = objBadWord.GetWord
                objChangeAll.NewWord = mstrNewWord
                ChangeAllList.Add(objChangeAll)

            End If

            mintStartPosition = objSpellChecker.currentBadWordStart + mstrNewWord.Length - 1
            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub
#End Region

#Region "Suggestions"
    ''' <summary>
    ''' Keeps mstrNewWord in step with the highlighted suggestion, including when CheckString sets
    ''' the selection in code.
    ''' </summary>
    Private Sub lstSuggestions_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.SelectedValueChanged

        mstrNewWord = lstSuggestions.Text

    End Sub
#End Region

#Region "Cancel"

    ''' <summary>
    ''' Closing only hides the form; text already written back to earlier cells stays changed.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

#End Region

#End Region

#Region "Form Closing - Dispose the spell checker object"
    ''' <summary>
    ''' Cancels the close so the same form instance is hidden and can be reused. Clearing the
    ''' checker means any button clicked before a new entry method call fails in its handler.
    ''' </summary>
    Private Sub FSpellCheck_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            Me.Hide()
            objSpellChecker = Nothing
            e.Cancel = True

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub
#End Region

#Region "RichTextBox Events"

    ''' <summary>
    ''' Removes all red marks and disables the word decision buttons, leaving only Resume to restart
    ''' the check after manual edits.
    ''' </summary>
    Private Sub txtCheck_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Try

            ' The caret is saved and restored because selecting the whole text to recolor it moves
            ' the caret.
            Dim intSelectionStart As Integer = txtCheck.SelectionStart
            txtCheck.SelectionStart = 0
            txtCheck.SelectionLength = txtCheck.Text.Length
            txtCheck.SelectionColor = Color.Black
            txtCheck.SelectionLength = 0
            txtCheck.SelectionStart = intSelectionStart

            btnIgnore.Enabled = False
            btnIgnoreAll.Enabled = False
            btnAdd.Enabled = False
            btnChange.Enabled = False
            btnChangeAll.Enabled = False
            btnResume.Enabled = True


        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#Region "Dictionaries"
    ''' <summary>
    ''' A user choice reloads the dictionary into the current checker; changes made by code are
    ''' ignored through the block flag.
    ''' </summary>
    Private Sub cboDictionaries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDictionaries.SelectedIndexChanged

        If mblnBlockClickEvent = True Then Exit Sub

        LoadDictionary(cboDictionaries.Text)

    End Sub

#End Region

#Region "Add"

    ''' <summary>
    ''' Adds the word to the user dictionary set in LoadDictionary, clears its red mark and resumes
    ''' after it.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Try

            Dim blnResult As Boolean
            Dim strWord As String

            strWord = objBadWord.GetWord()
            blnResult = objSpellChecker.userDictionary.AddWord(strWord)

            txtCheck.SelectionStart = objSpellChecker.currentBadWordStart
            txtCheck.SelectionLength = objBadWord.GetWord().Length
            txtCheck.SelectionColor = Color.Black

            mintStartPosition = objSpellChecker.currentBadWordEnd

            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub
#End Region

#Region "Button - Resume"
    ''' <summary>
    ''' Restarts from offset 0 because manual edits may have shifted every earlier offset, so the
    ''' whole current text is checked again.
    ''' </summary>
    Private Sub btnResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResume.Click

        Try

            btnIgnore.Enabled = True
            btnIgnoreAll.Enabled = True
            btnAdd.Enabled = True
            btnChange.Enabled = True
            btnChangeAll.Enabled = True
            btnResume.Enabled = False

            mintStartPosition = 0

            CheckString()

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

#Region "Button - Help"
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            ' The help path is the startup path followed by the configured help file, opened at
            ' the spell checker topic.
            Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Using_the_Spell_Checker.htm")
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

#End Region

End Class
