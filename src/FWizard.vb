' Runs a multi-page wizard that leads the user from picking a worksheet activity, through choosing
' or building its source data (a word list, a sentence collection or a text passage), to a title
' page, and hands the result back through the Options field with DialogResult OK. The navigation
' overrides replace the control's default one-step paging with jumps. Each jump depends on the
' current page index, on the category held in m_strWorksheetType and on which select or create
' option button is checked. Per-page Done flags are set by control events, and OnWizardPageEnter
' reads them to decide whether Next is enabled when a page is shown again. Finish either takes a
' name picked from a file list or first saves new data, using GetFileName and GetFileNames to
' avoid reusing an existing file name. Closing without finishing asks for confirmation.
Imports System.ComponentModel
Imports System.Xml
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Forms
Imports System.Runtime.Serialization.Formatters.Soap
Imports Xceed.Grid
Imports System.IO
Imports ZallaLor.VocabularyWF3.MyStructures

''' <summary>
''' Navigation depends on the fixed page order of wizardControl, so the index numbers in OnBackClick
''' and OnNextClick must be changed together if pages are added or reordered.
''' </summary>
Public Class FWizard
    ''' <summary>
    ''' Filled in by OnFinishClick just before the form closes with DialogResult OK, so its values
    ''' mean something to the caller only after that result.
    ''' </summary>
    Public Options As MyStructures.WizardOptions
    Private m_blnBackClick As Boolean
    ''' <summary>
    ''' Set only on a successful Finish, before Close, so FWizard_Closing skips the cancel prompt
    ''' for that close.
    ''' </summary>
    Private m_blnFinished As Boolean
    ''' <summary>
    ''' Becomes True once an activity leaf node has been chosen; OnWizardPageEnter reads it to
    ''' re-enable Next when the worksheet page is shown again.
    ''' </summary>
    Private m_blnDoneWorksheetSelect As Boolean
    ''' <summary>
    ''' Holds the Text of the category node above the chosen activity ("Word List", "Sentence",
    ''' "Text" or "Miscellaneous"). OnNextClick, OnBackClick and OnFinishClick branch on these exact
    ''' strings, so renaming a category node in SetupActivitiesTreeView changes navigation. It stays
    ''' empty until an activity is picked.
    ''' </summary>
    Private m_strWorksheetType As String = String.Empty
    ''' <summary>
    ''' Text of the chosen activity leaf, copied to Options.ActivityName on Finish.
    ''' </summary>
    Private m_strWorksheetName As String = String.Empty
    ''' <summary>
    ''' Each Done flag records that its page's requirement has been met at least once; the event
    ''' handlers set them, and OnWizardPageEnter uses them to set EnableNextButton when the page is
    ''' entered again.
    ''' </summary>
    Private m_blnDoneSentenceChoice, m_blnDoneSentenceCreate, m_blnDoneSentenceSelect As Boolean
    Private m_blnDoneTextChoice, m_blnDoneTextCreate, m_blnDoneTextSelect As Boolean
    Private m_blnDoneWordListChoice, m_blnDoneWordListCreate, m_blnDoneWordListSelect As Boolean
    Private _wordListFile As String = String.Empty
    Public Property WordListFile() As String
        Get
            Return _wordListFile
        End Get
        Set(ByVal Value As String)
            _wordListFile = Value
        End Set
    End Property
    Private _showWordBank As Boolean = True
    Public Property ShowWordBank() As Boolean
        Get
            Return _showWordBank
        End Get
        Set(ByVal Value As Boolean)
            _showWordBank = Value
        End Set
    End Property
    Private _worksheetTitle As String = String.Empty
    Public Property WorksheetTitle() As String
        Get
            Return _worksheetTitle
        End Get
        Set(ByVal Value As String)
            _worksheetTitle = Value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub

#Region " Generic Form Events "
    ''' <summary>
    ''' Applies fonts, fills the activity tree, hides page 1 and adds the grid columns. All steps
    ''' run inside one Try, so an exception from any font or grid call skips the remaining setup and
    ''' is passed to MExceptionHandler.
    ''' </summary>
    Private Sub FWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        Try
            Me.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.wizardControl.SubTitleFont = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.wizardControl.TitleFont = MUtilities.GetSafeFont("Verdana", 9.75F, FontStyle.Bold)
            Me.wizardControl.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.Welcome.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.WordListChoice.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.WordListSelect.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.WordListCreate.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Me.Finish.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            SetupActivitiesTreeView()
            Me.WizardControl.WizardPages(1).Visible = False
            Me.WizardControl.WizardPages(1).Hide()
            ' The grid columns must exist before SaveWordList and SaveSentenceCollection read
            ' Cells(0) and Cells(1) by position.
            BuildWordListGrid()
            BuildSentenceCollectionGrid()
            ' Gives the Next button the keyboard focus when the form opens.
            Me.wizardControl.NextButton.Select()
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

#Region " Wizard Events "
    ''' <summary>
    ''' Called each time a page becomes current; it sets the header text and button states by the
    ''' page's Name. Next is enabled only when that page's Done flag is set, so returning to a page
    ''' keeps what the user already completed, while an unset flag disables Next until the matching
    ''' control event fires.
    ''' </summary>
    Protected Overrides Sub OnWizardPageEnter(ByVal wp As Crownwood.DotNetMagic.Controls.WizardPage, ByVal wc As Crownwood.DotNetMagic.Controls.WizardControl)
        Try
            Select Case wp.Name
                Case "Welcome"
                    wc.Title = "Welcome to the Vocabulary Worksheet Factory Wizard"
                    wp.SubTitle = "This wizard creates a vocabulary worksheet."
                    wc.ShowNextButton = Status.Yes
                    wc.EnableNextButton = Status.Yes
                    wc.ShowFinishButton = Status.No
                Case "Worksheets"
                    wc.Title = "Worksheets"
                    wp.SubTitle = "Select the type of worksheet you want to create."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneWorksheetSelect Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                Case "WordListChoice"
                    wc.Title = "Word List"
                    wp.SubTitle = "You can select to use a pre-existing word list or to create a new word list."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneWordListChoice Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                Case "WordListCreate"
                    wc.Title = "Word List Creation"
                    wp.SubTitle = "Add words and clues to create a word list for your worksheet."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneWordListCreate Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                    ' Focus plus selecting the whole name lets typing replace the existing name at
                    ' once; the other name and title boxes use the same pattern.
                    Me.txtWordListName.Focus()
                    Me.txtWordListName.SelectionStart = 0
                    Me.txtWordListName.SelectionLength = Me.txtWordListName.Text.Length
                Case "WordListSelect"
                    wc.Title = "Word List Selection"
                    wp.SubTitle = "Select the word list for your worksheet."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneWordListSelect Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                    ' The file list is filled only the first time this page is entered while the
                    ' folder exists, so later entries keep the list and the user's selection. If
                    ' the folder is missing, the flag stays False and the next entry tries again.
                    If Not m_blnTreWordListsFilled Then
                        If Directory.Exists(MStart.Workspace.AppSettings.WordListsFolder) Then
                            ShowFiles(MStart.Workspace.AppSettings.WordListsFolder, Me.lstWordListFiles, ".vwl")
                            m_blnTreWordListsFilled = True
                        End If
                    End If
                Case "SentenceChoice"
                    wc.Title = "Sentence Collection"
                    wp.SubTitle = "You can select to use a pre-existing sentence collection or to create a new sentence collection."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneSentenceChoice Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                Case "SentenceCreate"
                    wc.Title = "Sentence Collection Creation"
                    wp.SubTitle = "Add sentences to create a sentence collection for your worksheet."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneSentenceCreate Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                    Me.txtSentenceCollectionName.Focus()
                    Me.txtSentenceCollectionName.SelectionStart = 0
                    Me.txtSentenceCollectionName.SelectionLength = Me.txtSentenceCollectionName.Text.Length
                Case "SentenceSelect"
                    wc.Title = "Sentence Collection Selection"
                    wp.SubTitle = "Select the sentence collection for your worksheet."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneSentenceSelect Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                    If Not m_blnTreSentenceCollectionsFilled Then
                        If Directory.Exists(MStart.Workspace.AppSettings.SentenceCollectionsFolder) Then
                            ShowFiles(MStart.Workspace.AppSettings.SentenceCollectionsFolder, Me.lstSentenceCollections, ".vsc")
                            m_blnTreSentenceCollectionsFilled = True
                        End If
                    End If
                Case "TextChoice"
                    wc.Title = "Text"
                    wp.SubTitle = "You can select to use a pre-existing text selection or to create a new text selection."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneTextChoice Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                Case "TextCreate"
                    wc.Title = "Text Creation"
                    wp.SubTitle = "Add text to create a new text selection for your worksheet."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneTextCreate Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                    Me.txtTextSelectionName.Focus()
                    Me.txtTextSelectionName.SelectionStart = 0
                    Me.txtTextSelectionName.SelectionLength = Me.txtTextSelectionName.Text.Length
                Case "TextSelect"
                    wc.Title = "Text Selection"
                    wp.SubTitle = "Select the text selection for your worksheet."
                    wc.ShowNextButton = Status.Yes
                    If Not m_blnDoneTextSelect Then
                        wc.EnableNextButton = Status.No
                    Else
                        wc.EnableNextButton = Status.Yes
                    End If
                    wc.ShowFinishButton = Status.No
                    If Not m_blnTrePassagesFilled Then
                        If Directory.Exists(MStart.Workspace.AppSettings.TextFilesFolder) Then
                            ShowFiles(MStart.Workspace.AppSettings.TextFilesFolder, Me.lstTextSelections, ".txt")
                            m_blnTrePassagesFilled = True
                        End If
                    End If
                ' EnableNextButton is not changed here, so it keeps the state the page before
                ' left; a blank title is accepted.
                Case "WorksheetOptions"
                    wc.Title = "Worksheet Title"
                    wp.SubTitle = "Add a title to your worksheet."
                    wc.ShowNextButton = Status.Yes
                    wc.ShowFinishButton = Status.No
                    Me.txtWorksheetTitle.Focus()
                    Me.txtWorksheetTitle.SelectionStart = 0
                    Me.txtWorksheetTitle.SelectionLength = Me.txtWorksheetTitle.Text.Length
                ' Finish swaps the Next button for the Finish button; the work itself is done in
                ' OnFinishClick.
                Case "Finish"
                    wc.Title = "Finish"
                    wp.SubTitle = "Click Finish to generate your worksheet."
                    wc.ShowFinishButton = Status.Yes
                    wc.ShowNextButton = Status.No
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the default one-step Back with a jump to the page that actually led here, because
    ''' the pages of all three data paths sit in one linear sequence. Setting e.Cancel stops the
    ''' control's own move before SelectedIndex is set. Indexes 0, 1 and 12 keep the default
    ''' behaviour.
    ''' </summary>
    Protected Overrides Sub OnBackClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Select Case Me.WizardControl.SelectedIndex
                Case 0
                Case 1
                ' The three choice pages (2, 5 and 8) all return to index 1 rather than to the
                ' last page of the path before them.
                Case 2
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 1
                ' Both the create page and the select page of a path return to that path's choice
                ' page: 3 and 4 go to 2, 6 and 7 go to 5, and 9 and 10 go to 8.
                Case 3
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 2
                Case 4
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 2
                Case 5
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 1
                Case 6
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 5
                Case 7
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 5
                Case 8
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 1
                Case 9
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 8
                Case 10
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 8
                Case 11 'Worksheet Options
                    e.Cancel = True
                    ' Goes back to the data page that was used, chosen by category and by the same
                    ' option button OnNextClick used. For example, category "Sentence" with
                    ' optSelectSentence unchecked returns to 6, the create page. "Miscellaneous"
                    ' visited no data page, so it returns to 1. If m_strWorksheetType matches no
                    ' case, e.Cancel is already True and the page stays where it is.
                    Select Case m_strWorksheetType
                        Case "Word List"
                            e.Cancel = True
                            If Me.optSelectWordList.Checked Then
                                Me.WizardControl.SelectedIndex = 4
                            Else
                                Me.WizardControl.SelectedIndex = 3
                            End If
                        Case "Sentence"
                            e.Cancel = True
                            If Me.optSelectSentence.Checked Then
                                Me.WizardControl.SelectedIndex = 7
                            Else
                                Me.WizardControl.SelectedIndex = 6
                            End If
                        Case "Text"
                            e.Cancel = True
                            If Me.optSelectText.Checked Then
                                Me.WizardControl.SelectedIndex = 10
                            Else
                                Me.WizardControl.SelectedIndex = 9
                            End If
                        Case "Miscellaneous"
                            Me.WizardControl.SelectedIndex = 1
                    End Select
                Case 12
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors OnBackClick. From index 1 it jumps to the first page of the chosen category's path,
    ''' and from the last page of any path it skips the other paths and goes to 11. For example,
    ''' category "Text" goes from 1 to 8; with optSelectText checked 8 goes to 10, otherwise the
    ''' default step leads to 9; 9 or 10 then goes to 11.
    ''' </summary>
    Protected Overrides Sub OnNextClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Select Case Me.WizardControl.SelectedIndex
                Case 0
                Case 1
                    ' If no activity has been chosen, m_strWorksheetType is empty, no case
                    ' matches, and the cancelled move leaves the user on this page.
                    e.Cancel = True
                    Select Case m_strWorksheetType
                        Case "Word List"
                            Me.WizardControl.SelectedIndex = 2
                        Case "Sentence"
                            Me.WizardControl.SelectedIndex = 5
                        Case "Text"
                            Me.WizardControl.SelectedIndex = 8
                        Case "Miscellaneous"
                            Me.WizardControl.SelectedIndex = 11
                    End Select
                ' Only the select option needs a jump; with the create option checked, e.Cancel
                ' stays False and the control's default step moves to 3. Pages 5 and 8 follow the
                ' same rule.
                Case 2
                    If Me.optSelectWordList.Checked Then
                        e.Cancel = True
                        Me.WizardControl.SelectedIndex = 4
                    End If
                Case 3
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 11
                Case 4
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 11
                Case 5
                    If Me.optSelectSentence.Checked Then
                        e.Cancel = True
                        Me.WizardControl.SelectedIndex = 7
                    End If
                Case 6
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 11
                Case 7
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 11
                Case 8
                    If Me.optSelectText.Checked Then
                        e.Cancel = True
                        Me.WizardControl.SelectedIndex = 10
                    End If
                Case 9
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 11
                Case 10
                    e.Cancel = True
                    Me.WizardControl.SelectedIndex = 11
                Case 11
                    e.Cancel = True 'Worksheet Options
                    Me.WizardControl.SelectedIndex = 12
                Case 12
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub
#End Region

#Region " Word List Events "
    ''' <summary>
    ''' Adds the two columns SaveWordList reads by position: Cells(0) is the word and Cells(1) the
    ''' clue, so the column order here must match that method. The Clues column gets the grid width
    ''' minus the Words width minus 36; for example, a 400-pixel grid with a 100-pixel Words column
    ''' gives Clues 264 pixels.
    ''' </summary>
    Private Sub BuildWordListGrid()
        Try
            Dim col1 As Xceed.Grid.Column

            col1 = New Xceed.Grid.Column("Words")
            grdWordList.Columns.Add(col1)
            col1 = New Xceed.Grid.Column("Clues")
            grdWordList.Columns.Add(col1)

            grdWordList.FooterRows(0).BackColor = Color.Lavender
            grdWordList.Columns(1).Width = Me.grdWordList.Width - grdWordList.Columns(0).Width - 36

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the single column SaveSentenceCollection reads as Cells(0). Its width is computed from
    ''' grdWordList's width, not grdSentenceCreate's, minus 27; for example, a 400-pixel grdWordList
    ''' gives 373 pixels.
    ''' </summary>
    Private Sub BuildSentenceCollectionGrid()
        Try
            Dim col1 As Xceed.Grid.Column

            col1 = New Xceed.Grid.Column("Sentences")
            grdSentenceCreate.Columns.Add(col1)


            grdSentenceCreate.FooterRows(0).BackColor = Color.Lavender
            grdSentenceCreate.Columns(0).Width = Me.grdWordList.Width - 27

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the contents of a ListBox with the extension-less names of the matching files in
    ''' strDirectory. A Nothing result from GetFileNames, from no matches or an error, leaves the
    ''' list empty. The wait cursor is restored in Finally even when filling fails.
    ''' </summary>
    Private Sub ShowFiles(ByVal strDirectory As String, ByVal lstFiles As ListBox, ByVal strExtension As String)
        Try
            Dim strFilenames As String()
            Dim i As Int32

            Cursor = Cursors.WaitCursor
            lstFiles.Items.Clear()
            strFilenames = Me.GetFileNames(strDirectory, strExtension)
            If Not strFilenames Is Nothing Then
                If strFilenames.Length > 0 Then
                    For i = 0 To strFilenames.Length - 1
                        lstFiles.Items.Add(strFilenames(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns the base names of the files in strDirectory whose extension equals strExtension, in
    ''' the order DirectoryInfo.GetFiles gives them. When nothing matches, the array is never
    ''' dimensioned and Nothing is returned instead of an empty array, so callers test for Nothing.
    ''' An exception is passed to MExceptionHandler and also yields Nothing.
    ''' </summary>
    Private Function GetFileNames(ByVal strDirectory As String, ByVal strExtension As String) As String()
        Dim dirData As DirectoryInfo
        Dim fileInfoData As FileInfo
        Dim fileData As FileInfo()
        Dim strFilenames As String()
        Dim intCount As Int32

        Try
            dirData = New DirectoryInfo(strDirectory)
            Try
                fileData = dirData.GetFiles()
            Catch ex As Exception
                MExceptionHandler.HandleException(Me.Name, ex)
            End Try
            For Each fileInfoData In fileData
                ' The extension is compared ignoring case, so "Story.TXT" is listed too.
                If String.Equals(fileInfoData.Extension, strExtension, StringComparison.OrdinalIgnoreCase) Then
                    ' Grows the array by one slot for each match while keeping the earlier
                    ' entries; intCount is both the new upper bound and the index being filled.
                    ReDim Preserve strFilenames(intCount)
                    ' Drops the last four characters, which for the four-character extensions
                    ' passed here (".vwl", ".vsc" and ".txt") is the dot plus the extension:
                    ' "Animals.vwl" becomes "Animals".
                    strFilenames(intCount) = fileInfoData.Name.Substring(0, fileInfoData.Name.Length - 4)
                    intCount = intCount + 1
                End If
            Next
            Return strFilenames
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Writes the word-list grid to a new UTF-16 XML file in the word-lists folder and returns the
    ''' chosen file name, with its extension but without the folder. Any failure while opening or
    ''' writing closes the writer if it was created, is passed to MExceptionHandler, and makes the
    ''' function return Nothing, which OnFinishClick treats as a reason to keep the wizard open.
    ''' </summary>
    Private Function SaveWordList(ByVal strFileName As String) As String
        Dim dr As Xceed.Grid.DataRow
        Dim workbookFile As XmlTextWriter
        Dim strWorksheetData As String
        Dim strWorksheetsPath As String = String.Empty
        Dim strDocumentPath As String
        Try
            ' Both branches use the same folder; the Else branch also tries to create it and
            ' ignores a failure, so a folder that cannot be created surfaces later as an exception
            ' when the writer is opened.
            If Directory.Exists(MStart.Workspace.AppSettings.WordListsFolder) Then
                strWorksheetsPath = MStart.Workspace.AppSettings.WordListsFolder
            Else
                strWorksheetsPath = MStart.Workspace.AppSettings.WordListsFolder
                Try
                    Directory.CreateDirectory(strWorksheetsPath)
                Catch ex As Exception

                End Try
            End If
            ' A blank or whitespace-only name falls back to a default, which GetFileName then
            ' makes unique; for example, it becomes "My Word List 1.vwl" when "My Word List.vwl"
            ' already exists.
            If strFileName.Trim = String.Empty Then
                strFileName = "My Word List"
            End If
            strFileName = GetFileName(strWorksheetsPath, strFileName, ".vwl")
            strDocumentPath = strWorksheetsPath & "\" & strFileName
            ' Because GetFileName picked a name that matched no listed file of this type, the
            ' writer creates a new file instead of replacing a saved list.
            workbookFile = New XmlTextWriter(strDocumentPath, System.Text.Encoding.Unicode)
            workbookFile.Formatting = Formatting.Indented
            workbookFile.Indentation = 4
            'Writes the start of the XML document
            workbookFile.WriteStartDocument()
            workbookFile.WriteComment("Company Website: http://www.vocabworks.example")
            workbookFile.WriteComment("Company E-mail: support@vocabworks.example")
            workbookFile.WriteComment("Modifying this generated file will probably render it invalid.")
            ' The root element sits in a namespace. Each kept grid row becomes one Item element
            ' with Word, an empty Level, an empty Classification and Clue as children, in that
            ' order.
            workbookFile.WriteStartElement("WordList", "Northwind Learning")
            For Each dr In Me.grdWordList.DataRows
                Try
                    ' An empty cell has no Value, so ToString throws; the catch turns that into an
                    ' empty string, and the row is then skipped below.
                    strWorksheetData = CType(dr, Xceed.Grid.CellRow).Cells(0).Value.ToString
                Catch ex As Exception
                    strWorksheetData = String.Empty
                End Try
                ' Rows whose word trims to empty are not written, so blank grid rows never produce
                ' an Item.
                If strWorksheetData.Trim <> String.Empty Then
                    workbookFile.WriteStartElement("Item")
                    Try
                        workbookFile.WriteElementString("Word", strWorksheetData)
                    Catch ex As Exception
                        workbookFile.WriteElementString("Word", "")
                    End Try
                    workbookFile.WriteElementString("Level", "")
                    workbookFile.WriteElementString("Classification", "")
                    Try
                        ' A missing clue still writes an empty Clue element, so every written Item
                        ' has the same four children.
                        workbookFile.WriteElementString("Clue", CType(dr, Xceed.Grid.CellRow).Cells(1).Value.ToString)
                    Catch ex As Exception
                        workbookFile.WriteElementString("Clue", "")
                    End Try
                    workbookFile.WriteEndElement()
                End If
            Next
            workbookFile.WriteEndElement()
            'Ends the document.
            workbookFile.WriteEndDocument()
            'close the document
            workbookFile.Flush()
            workbookFile.Close()
            ' Clearing the reference after Close means the catch below would not close the writer
            ' a second time.
            workbookFile = Nothing
            Return strFileName
        Catch ex As Exception
            Try
                ' Closing releases the file handle of a partly written document; an exception from
                ' Close is ignored so that the original error is the one reported.
                If Not workbookFile Is Nothing Then workbookFile.Close()
            Catch
            End Try
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as SaveWordList, but uses the sentence grid and the
    ''' sentence-collections folder. It writes one Item element per first-column cell that is not
    ''' blank, with the cell text as the element's content. The name is made unique against existing
    ''' .vsc files, and the function returns the file name with its extension, or Nothing after a
    ''' reported failure.
    ''' </summary>
    Private Function SaveSentenceCollection(ByVal strFileName As String) As String
        Dim dr As Xceed.Grid.DataRow
        Dim workbookFile As XmlTextWriter
        Dim strWorksheetData As String
        Dim strWorksheetsPath As String = String.Empty
        Dim strDocumentPath As String
        Try
            If Directory.Exists(MStart.Workspace.AppSettings.SentenceCollectionsFolder) Then
                strWorksheetsPath = MStart.Workspace.AppSettings.SentenceCollectionsFolder
            Else
                strWorksheetsPath = MStart.Workspace.AppSettings.SentenceCollectionsFolder
                Try
                    Directory.CreateDirectory(strWorksheetsPath)
                Catch ex As Exception

                End Try
            End If
            If strFileName.Trim = String.Empty Then
                strFileName = "My Sentence Collection"
            End If
            strFileName = GetFileName(strWorksheetsPath, strFileName, ".vsc")
            strDocumentPath = strWorksheetsPath & "\" & strFileName
            workbookFile = New XmlTextWriter(strDocumentPath, System.Text.Encoding.Unicode)
            workbookFile.Formatting = Formatting.Indented
            workbookFile.Indentation = 4
            'Writes the start of the XML document
            workbookFile.WriteStartDocument()
            workbookFile.WriteComment("Company Website: http://www.vocabworks.example")
            workbookFile.WriteComment("Company E-mail: support@vocabworks.example")
            workbookFile.WriteComment("Modifying this generated file will probably render it invalid.")
            workbookFile.WriteStartElement("Sentences", "Vocabworks Software")
            For Each dr In Me.grdSentenceCreate.DataRows
                Try
                    strWorksheetData = CType(dr, Xceed.Grid.CellRow).Cells(0).Value.ToString
                Catch ex As Exception
                    strWorksheetData = String.Empty
                End Try
                If strWorksheetData.Trim <> String.Empty Then
                    workbookFile.WriteElementString("Item", strWorksheetData)
                End If
            Next
            workbookFile.WriteEndElement()
            'Ends the document.
            workbookFile.WriteEndDocument()
            'close the document
            workbookFile.Flush()
            workbookFile.Close()
            Return strFileName
        Catch ex As Exception
            Try
                If Not workbookFile Is Nothing Then workbookFile.Close()
            Catch
            End Try
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Writes the whole text box to a new UTF-16 file in the text-files folder. It uses the same
    ''' default-name and unique-name rules as the other save methods and returns the chosen file
    ''' name, or Nothing after a reported failure.
    ''' </summary>
    Private Function SaveTextFile(ByVal strFileName As String) As String
        Try
            Dim strDirectory, strDocumentPath As String
            Dim stwWorksheetFile As StreamWriter

            strDirectory = String.Empty
            If Directory.Exists(MStart.Workspace.AppSettings.TextFilesFolder) Then
                strDirectory = MStart.Workspace.AppSettings.TextFilesFolder
            Else
                strDirectory = MStart.Workspace.AppSettings.TextFilesFolder
                Try
                    Directory.CreateDirectory(strDirectory)
                Catch ex As Exception

                End Try
            End If
            If strFileName.Trim = String.Empty Then
                strFileName = "My Text Selection"
            End If
            strFileName = GetFileName(strDirectory, strFileName, ".txt")
            strDocumentPath = strDirectory & "\" & strFileName
            ' Append is False, so the file is created or overwritten. The inner Finally closes the
            ' writer even if Write throws, after which the outer catch reports the error.
            stwWorksheetFile = New StreamWriter(strDocumentPath, False, System.Text.Encoding.Unicode)
            Try
                stwWorksheetFile.Write(Me.txtTextSelection.Text)
            Finally
                stwWorksheetFile.Close()
            End Try
            Return strFileName
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Produces a name that differs, ignoring case, from every base name GetFileNames finds for
    ''' strExtension in strDirectory, then appends the extension. On each clash the counter goes up,
    ''' the proposal becomes the trimmed suggestion plus a space and the counter, and the scan
    ''' restarts from the first name. For example, with "Notes" and "Notes 1" present, "Notes"
    ''' clashes and becomes "Notes 1", which clashes and becomes "Notes 2", which passes and gives
    ''' "Notes 2.txt".
    ''' </summary>
    Private Function GetFileName(ByVal strDirectory As String, ByVal strSuggestedName As String, ByVal strExtension As String) As String
        Dim strFilenames As String()
        Dim strFilename As String
        Dim i As Int32
        Dim intCounter As Int32
        Dim strProposedName As String
        Try
            strFilenames = Me.GetFileNames(strDirectory, strExtension)
            strFilename = String.Empty
            strProposedName = strSuggestedName.Trim
            If Not strFilenames Is Nothing Then
                If strFilenames.Length > 0 Then
                    For i = 0 To strFilenames.Length - 1
                        strFilename = strFilenames(i).ToString
                        If String.Compare(strProposedName, strFilename, True) = 0 Then
                            intCounter = intCounter + 1
                            strProposedName = strSuggestedName.Trim & " " & intCounter
                            ' Setting i to -1 lets the For loop's increment bring it back to 0, so
                            ' the new proposal is checked against every existing name, including
                            ' the ones already passed.
                            i = -1
                        End If
                    Next
                End If
            End If
            ' The extension is added only after the comparison, because GetFileNames returns names
            ' without extensions.
            strProposedName = strProposedName & strExtension
            Return strProposedName
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Each flag is set once its file list has been filled, so OnWizardPageEnter reads each folder
    ''' at most once for each wizard instance.
    ''' </summary>
    Private m_blnTreWordListsFilled As Boolean
    Private m_blnTreSentenceCollectionsFilled As Boolean
    Private m_blnTrePassagesFilled As Boolean
    ''' <summary>
    ''' Builds a two-level tree with category nodes at image index 1 and activity leaves at image
    ''' index 0. The category texts are the exact strings stored in m_strWorksheetType and matched
    ''' in the navigation and finish handlers. The leaf texts become m_strWorksheetName and then
    ''' Options.ActivityName, so renaming a node changes what the caller receives.
    ''' </summary>
    Private Sub SetupActivitiesTreeView()
        Try
            Me.treWorksheets.Font = MUtilities.GetSafeFont("Verdana", 8.0F, FontStyle.Regular)
            Dim objNodeMain, objNodeSub As TreeNode
            objNodeMain = New TreeNode("Miscellaneous", 1, 1)
            objNodeSub = New TreeNode("Letter Patterns", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            Me.treWorksheets.Nodes.Add(objNodeMain)
            objNodeMain = New TreeNode("Sentence", 1, 1)
            objNodeSub = New TreeNode("Missing Words", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Scrambled Sentences", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            Me.treWorksheets.Nodes.Add(objNodeMain)
            objNodeMain = New TreeNode("Text", 1, 1)
            objNodeSub = New TreeNode("Cloze", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Cryptogram", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Punctuation", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            Me.treWorksheets.Nodes.Add(objNodeMain)
            objNodeMain = New TreeNode("Word List", 1, 1)
            objNodeSub = New TreeNode("Alphabet Soup", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Alphabetical Order", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Crossword", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Decoding", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Framework", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Hidden Letters", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Lined", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Magic Square", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Matching", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Missing Letters", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Multiple Choice", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Spiral", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Word Jumbles", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Word Links", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Word Search", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            objNodeSub = New TreeNode("Word Shapes", 0, 0)
            objNodeMain.Nodes.Add(objNodeSub)
            Me.treWorksheets.Nodes.Add(objNodeMain)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Finds the text of the selected node by checking each category and then its leaves. Selecting
    ''' a category does nothing, while a leaf loads that activity through MStart.Workspace and
    ''' refreshes the menu, with a wait cursor shown during the load. If no node is selected,
    ''' strSelect is Nothing, the Case Else branch runs, and the exception from SelectedNode is
    ''' passed to MExceptionHandler.
    ''' </summary>
    Private Sub SelectActivities()
        Dim strSelect As String
        Dim objNodeMain, objNodeSub As TreeNode

        Try
            For Each objNodeMain In Me.treWorksheets.Nodes
                If objNodeMain.IsSelected Then
                    strSelect = objNodeMain.Text
                End If
                For Each objNodeSub In objNodeMain.Nodes
                    If objNodeSub.IsSelected Then
                        strSelect = objNodeSub.Text
                    End If
                Next
            Next
            Select Case strSelect
                Case "Word List"
                Case "Sentence"
                Case "Text"
                Case "Miscellaneous"
                Case Else
                    Dim strActivity As String = Me.treWorksheets.SelectedNode.Text
                    Cursor.Current = Cursors.WaitCursor
                    MStart.Workspace.LoadActivity(strActivity, "")
                    MStart.Workspace.MenuUpdate()
                    Cursor.Current = Cursors.Default
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills Options from the current choices and closes with DialogResult OK. For each data
    ''' category, the select option takes the highlighted list entry, while the create option first
    ''' saves the new data and takes the returned name. A Nothing from a save method means the error
    ''' was already reported, so the sub exits without closing and the user can try again.
    ''' "Miscellaneous" leaves DataFilePath as it was.
    ''' </summary>
    Protected Overrides Sub OnFinishClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Cursor.Current = Cursors.WaitCursor
            Select Case m_strWorksheetType
                Case "Word List"
                    If Me.optSelectWordList.Checked Then
                        ' SelectedItem is the base name ShowFiles listed, without folder or
                        ' extension, while the save branch yields a name that includes its
                        ' extension; neither includes the folder.
                        Options.DataFilePath = CType(Me.lstWordListFiles.SelectedItem, String)
                    Else
                        Options.DataFilePath = SaveWordList(Me.txtWordListName.Text.Trim)
                        If Options.DataFilePath Is Nothing Then Exit Sub
                    End If
                Case "Sentence"
                    If Me.optSelectSentence.Checked Then
                        Options.DataFilePath = CType(Me.lstSentenceCollections.SelectedItem, String)
                    Else
                        Options.DataFilePath = SaveSentenceCollection(Me.txtSentenceCollectionName.Text.Trim)
                        If Options.DataFilePath Is Nothing Then Exit Sub
                    End If
                Case "Text"
                    If Me.optSelectText.Checked Then
                        Options.DataFilePath = CType(Me.lstTextSelections.SelectedItem, String)
                    Else
                        Options.DataFilePath = SaveTextFile(Me.txtTextSelectionName.Text.Trim)
                        If Options.DataFilePath Is Nothing Then Exit Sub
                    End If
                Case "Miscellaneous"
            End Select
            Options.ActivityName = m_strWorksheetName
            Options.WorksheetTitle = Me.txtWorksheetTitle.Text
            ' Set before Close so FWizard_Closing sees a finished wizard and does not ask for
            ' confirmation.
            m_blnFinished = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#Region " Worksheet Selection Events "
    ''' <summary>
    ''' Records the chosen activity. A leaf sets both m_strWorksheetType, from its parent's text,
    ''' and m_strWorksheetName, and enables Next. Selecting a category node leaves the earlier
    ''' choice and the Next state unchanged. For example, clicking "Crossword" stores type "Word
    ''' List" and name "Crossword", so OnNextClick then goes from index 1 to 2.
    ''' </summary>
    Private Sub treWorksheets_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treWorksheets.AfterSelect
        Dim strSelect As String
        Dim objNodeMain, objNodeSub As TreeNode

        Try
            For Each objNodeMain In Me.treWorksheets.Nodes
                If objNodeMain.IsSelected Then
                    strSelect = objNodeMain.Text
                    ' A selected category ends the whole search. The Exit For on a leaf leaves
                    ' only the inner loop, but the later categories are still checked and none of
                    ' their nodes is selected.
                    Exit For
                End If
                For Each objNodeSub In objNodeMain.Nodes
                    If objNodeSub.IsSelected Then
                        strSelect = objNodeSub.Text
                        m_strWorksheetType = objNodeMain.Text
                        Exit For
                    End If
                Next
            Next
            Select Case strSelect
                Case "Word List"
                Case "Sentence"
                Case "Text"
                Case "Miscellaneous"
                Case Else
                    m_strWorksheetName = strSelect
                    WizardControl.EnableNextButton = Status.Yes
                    m_blnDoneWorksheetSelect = True
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub
#End Region

#Region " Wizard Page Events "
    ''' <summary>
    ''' Handles both option buttons of the pair, so any change of either, including the one being
    ''' unchecked, enables Next. OnNextClick, OnBackClick and OnFinishClick read optSelectWordList
    ''' directly, so the button state, not this flag, decides the path.
    ''' </summary>
    Private Sub WordListChoice_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSelectWordList.CheckedChanged, optCreateWordList.CheckedChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneWordListChoice = True
    End Sub

    Private Sub SentenceChoice_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSelectSentence.CheckedChanged, optCreateSentence.CheckedChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneSentenceChoice = True
    End Sub

    Private Sub TextChoice_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSelectText.CheckedChanged, optCreateText.CheckedChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneTextChoice = True
    End Sub

    ''' <summary>
    ''' Any selection change marks the select page complete and enables Next; OnFinishClick later
    ''' reads SelectedItem from this list.
    ''' </summary>
    Private Sub lstWordListFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstWordListFiles.SelectedIndexChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneWordListSelect = True
    End Sub

    ''' <summary>
    ''' Next on the create page is enabled once the grid has at least one data row, checked when the
    ''' first visible row changes.
    ''' </summary>
    Private Sub grdWordList_FirstVisibleRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdWordList.FirstVisibleRowChanged
        If Me.grdWordList.DataRows.Count > 0 Then
            WizardControl.EnableNextButton = Status.Yes
            m_blnDoneWordListCreate = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the word-list grid, applied to the sentence creation page.
    ''' </summary>
    Private Sub grdSentenceCreate_FirstVisibleRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSentenceCreate.FirstVisibleRowChanged
        If Me.grdSentenceCreate.DataRows.Count > 0 Then
            WizardControl.EnableNextButton = Status.Yes
            m_blnDoneSentenceCreate = True
        End If
    End Sub


    Private Sub lstSentenceCollections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSentenceCollections.SelectedIndexChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneSentenceSelect = True
    End Sub

    ''' <summary>
    ''' Any text change enables Next, including one that leaves the box empty; SaveTextFile writes
    ''' whatever text is present at Finish.
    ''' </summary>
    Private Sub txtTextSelection_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextSelection.TextChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneTextCreate = True
    End Sub

    Private Sub lstTextSelections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTextSelections.SelectedIndexChanged
        WizardControl.EnableNextButton = Status.Yes
        m_blnDoneTextSelect = True
    End Sub

    ''' <summary>
    ''' Runs for every close, including Cancel and the title-bar button. Unless Finish set
    ''' m_blnFinished, the user must confirm, and answering No cancels the close and keeps all
    ''' entered data.
    ''' </summary>
    Private Sub FWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim dlgMessage As DialogResult
        If Not m_blnFinished Then
            dlgMessage = MessageBox.Show("Are you sure you want to cancel the wizard?", "Vocabulary Worksheet Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            If dlgMessage = DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the Delete key acts; other keys have no effect.
    ''' </summary>
    Private Sub grdWordList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdWordList.KeyUp
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    DeleteSelectedRows()
                Case Else

            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' After one confirmation, removes the selected rows by always taking the first one, because
    ''' each Remove shrinks SelectedRows; stepping through by index would skip rows as the
    ''' collection shifts. Nothing happens when no rows are selected.
    ''' </summary>
    Private Sub DeleteSelectedRows()
        Try
            If Me.grdWordList.SelectedRows.Count > 0 Then
                If MessageBox.Show("Are you sure you want to delete the selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    While grdWordList.SelectedRows.Count > 0
                        grdWordList.SelectedRows(0).Remove()
                    End While
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub grdSentenceCreate_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdSentenceCreate.KeyUp
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    DeleteSelectedSentenceRows()
                Case Else

            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same confirm-and-remove-first loop as DeleteSelectedRows, applied to the sentence
    ''' grid.
    ''' </summary>
    Private Sub DeleteSelectedSentenceRows()
        Try
            If Me.grdSentenceCreate.SelectedRows.Count > 0 Then
                If MessageBox.Show("Are you sure you want to delete the selected row(s)?", "Delete Row(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    While grdSentenceCreate.SelectedRows.Count > 0
                        grdSentenceCreate.SelectedRows(0).Remove()
                    End While
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region

End Class
