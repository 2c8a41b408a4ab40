' Builds, lays out and draws a word-jumble worksheet. Each word in the working word list becomes a
' numbered row: the question is the word with punctuation and spaces stripped and then scrambled,
' reversed or rotated, and the answer is the original word with an answer line. Generate makes
' fresh jumbles, GenerateFromFile restores saved rows from the activity file, and Refresh only
' re-runs formatting and layout; all three finish with DrawPage. Rows live as cells in
' ActivityDataTable, and ActivityLayout distributes those cells into one page table per page in
' ActivityPageTables, which Draw, BadWordCheck, AddClues and AddWordBank then read. Settings and
' row text round-trip through XML: SaveSpecificProperties writes the sections that
' LoadActivitySettings and GetActivityData read back.
Imports DevComponents.DotNetBar
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text.RegularExpressions
Imports Keyoti.RapidSpell
Imports PropGridX

''' <summary>
''' The property grid shows this class through PropertiesDeluxeTypeConverter, and the PropertyOrder
''' and DisplayName attributes on the five settings-group properties below set their order and
''' captions there.
''' </summary>
<System.ComponentModel.TypeConverterAttribute(GetType(PropertiesDeluxeTypeConverter))> _
Public Class CJumblesActivity
    Inherits CWordListActivity

    ''' <summary>
    ''' Passed with each exception this class reports through HandleException, so the report names
    ''' where the error came from.
    ''' </summary>
    Private m_strModuleName As String = "CJumblesActivity"

#Region " Class Level Variables "
    ''' <summary>
    ''' Master list of rows: one CCell per working-list word, each holding labels keyed "number",
    ''' "question" and "answer" plus one answer line. BuildActivityDataTable creates the cells,
    ''' GenerateActivityData or GetActivityData fills their text, GetFormattingProperties sizes
    ''' them, and ActivityLayout places them in this order into page columns.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One CTable per page that carries activity rows, cleared and rebuilt by each ActivityLayout
    ''' call. Its columns receive the cells of ActivityDataTable, and it is what Draw, BadWordCheck,
    ''' AddClues and AddWordBank walk, so it reflects the most recent layout.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Clue block built by AddClues below the rows when Clues.CluesVisible is "Yes"; AddWordBank
    ''' also reads its Visible flag and last table to decide where the word bank starts.
    ''' </summary>
    Public MyClues As New CClues
    ''' <summary>
    ''' Word bank sized by GetRequiredSpace and built by AddWordBank when WordBank.WordBankVisible
    ''' is "Yes"; Draw asks it to draw on every page it is called for.
    ''' </summary>
    Public MyWordBank As New CWordBank
    ''' <summary>
    ''' Copy of the working list made by GenerateActivityData, which also stores each jumble in the
    ''' items' ModifiedWord; cell i of ActivityDataTable is filled from item i. Only word and clue
    ''' are saved under ActiveWordList and reloaded, and AddClues passes this list to MyClues.
    ''' </summary>
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' Shared by every instance and incremented in each constructor, so the third jumble activity
    ''' created in the process gets the default title "Word Jumbles 3"; nothing here decrements it.
    ''' </summary>
    Shared ActivityCount As Integer = 0

#Region " Object Variables "
    ''' <summary>
    ''' Backing fields for the five settings groups shown in the grid. Several of their values are
    ''' text, such as "Yes"/"No" or numbers as strings, and are converted where used, e.g.
    ''' CType(General.Columns, Integer).
    ''' </summary>
    Private _general As New CJumblesProperties
    Private _answerLines As New CAnswerLineProperties
    Private _badWordChecker As New CBadWordCheckProperties
    Private _clues As New CCluesPropertiesA
    Private _wordbank As New CWordBankPropertiesA

#Region " Standard Properties "
    ''' <summary>
    ''' The constructor attaches its event handlers to the group object held at construction time;
    ''' an object assigned later through one of these setters is not wired to any handler by this
    ''' class.
    ''' </summary>
    <PropertyOrder(0), _
        DisplayName("General")> _
    Public Property General() As CJumblesProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CJumblesProperties)
            _general = Value
        End Set
    End Property

    <PropertyOrder(1), _
        DisplayName("Bad Word Checker")> _
    Public Property BadWordChecker() As CBadWordCheckProperties
        Get
            Return _badWordChecker
        End Get
        Set(ByVal Value As CBadWordCheckProperties)
            _badWordChecker = Value
        End Set
    End Property
    <PropertyOrder(2), _
        DisplayName("Clues")> _
    Public Property Clues() As CCluesPropertiesA
        Get
            Return _clues
        End Get
        Set(ByVal Value As CCluesPropertiesA)
            _clues = Value
        End Set
    End Property
    <DisplayName("Word Bank")> _
    <PropertyOrder(3)> _
    Public Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            _wordbank = Value
        End Set
    End Property
    <DisplayName("Answer Lines")> _
    <PropertyOrder(4)> _
    Public Property AnswerLines() As CAnswerLineProperties
        Get
            Return _answerLines
        End Get
        Set(ByVal Value As CAnswerLineProperties)
            _answerLines = Value
        End Set
    End Property
#End Region

#End Region

#End Region

#Region " Constructor "
    ''' <summary>
    ''' Routes the DocumentRefresh and DocumentGenerate events of each settings group, including the
    ''' word bank's nested border group, to this activity's DocumentRefresh and DocumentGenerate
    ''' handlers, and the bad-word group's CheckBadWords event to CheckBadWords. Incrementing
    ''' ActivityCount here means every construction, even one later loaded from a file, advances the
    ''' default title number.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Try
            'Activity Count used to assign new numeric value to activity title
            ActivityCount += 1
            ' ActivityName also forms the default settings file name used by Initiate,
            ' InitiateFromWizard and GetActivityData.
            ActivityName = "Word Jumbles"

            ' Selecting Me makes the property grid show this activity's settings groups.
            Display.PropertyGrid.SelectedObject = Me

            'assign event handlers to property control document refresh and document generate events
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            ' The border settings are a separate object nested inside WordBank, so its events need
            ' their own handlers.
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
            ' The bad-word group raises no refresh or generate events here; it only triggers a
            ' check.
            AddHandler BadWordChecker.CheckBadWords, AddressOf CheckBadWords

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub
#End Region

#Region "Activity Settings and Generation"

    ''' <summary>
    ''' Starts a new, unsaved activity. If the per-activity default file exists in the application
    ''' data folder, only its settings are applied. Then a quotation and print settings are fetched,
    ''' and the word-list tab is filled.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            ' Example: with ActivityName "Word Jumbles" the file is the application data folder
            ' plus "\word jumbles.xml".
            Dim strActivitySettingsFilePath As String = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            ActivityTitle = ActivityName + " " + CType(ActivityCount, String)

            If File.Exists(strActivitySettingsFilePath) Then
                ' Passing True makes LoadActivitySettings stop after applying properties, so any
                ' word lists stored in the default file are ignored for a new activity.
                LoadActivitySettings(strActivitySettingsFilePath, True)
            End If

            'Get a default quotation to add to title page
            GetNewQuotation()

            'Get Print settings for new page
            GetPrintSettings()

            ShowWordLists()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a saved activity: the file name becomes the title, and passing False to
    ''' LoadActivitySettings also restores WordList, WordListFilePath and ActiveWordList from that
    ''' file. No new quotation is fetched on this path, unlike a new activity.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            'Set activity file path 
            ActivityFilePath = strFilePath

            'Set activity title
            ActivityTitle = Path.GetFileName(strFilePath)

            'Read in properties from XML file
            LoadActivitySettings(strFilePath, False)

            'Get Print settings for new page
            GetPrintSettings()

            'Display words in active word list on the word list tab
            ShowWordLists()
            ShowWordList()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts from the wizard. It reads the same default file as Initiate() but passes False, so
    ''' word lists stored there are loaded too. The wizard's worksheet title then overrides the
    ''' first-page header title.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strActivitySettingsFilePath As String = String.Empty
            strActivitySettingsFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"

            If File.Exists(strActivitySettingsFilePath) Then
                ' The title is set after loading, so a title stored in the default file does not
                ' survive.
                LoadActivitySettings(strActivitySettingsFilePath, False)
            End If

            ActivityTitle = ActivityName + " " + CType(ActivityCount, String)

            ' LoadingProperties is raised only around the header-title assignment, the same way
            ' LoadActivitySettings brackets its batch of property assignments.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False

            'Get a default quotation to add to title page
            GetNewQuotation()

            GetPrintSettings()

            'Display words in active word list on the word list tab
            ShowWordLists()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Produces a first page without rows: it neither loads a word list nor builds cells, and goes
    ''' straight from page setup and zoom to DrawPage. The wait cursor is restored in Finally, even
    ''' on failure.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor

            'Add a new activity page add returns the page object for the added page
            AddNewPage()

            'Set up the property grid
            PropertyGridLayout(Display.PropertyGrid)

            'Set activity zoom to global zoom level
            Zoom = MStart.Workspace.AppSettings.Zoom

            'Draw the activity page
            DrawPage()

            'Update the menu
            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a saved activity without re-jumbling. GetWorkingWordList supplies the words,
    ''' BuildActivityDataTable makes one empty cell per word, and GetActivityData fills the cells'
    ''' text from the file before formatting and layout. Unlike Generate and Refresh, it does not
    ''' set ActivityIsDirty, so a freshly opened file is not marked changed.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' The progress range is 1 to 11. Each IncrementProgressBar below adds 1, the value is
            ' set to the maximum when the work is done, and it is set back to 0 in Finally
            ' whatever happens.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            'set the document zoom to 100%
            Zoom = MStart.Workspace.AppSettings.Zoom

            IncrementProgressBar(1)

            'Set up the property grid
            PropertyGridLayout(Display.PropertyGrid)
            'Add a new activity page add returns the page object for the added page
            AddNewPage()

            IncrementProgressBar(1)
            IncrementProgressBar(1)

            'get the wordlist and put it into the working word list
            GetWorkingWordList()

            IncrementProgressBar(1)

            'If the working word list has words in it get the activity data and layout and draw to the page
            If WorkingWordList.Count > 0 Then
                ' Cells must exist before GetActivityData runs, because it looks each cell up by
                ' the number in its saved CellN element name.
                BuildActivityDataTable()

                IncrementProgressBar(1)

                ' Restores the question and answer text saved with the activity instead of
                ' generating new jumbles.
                GetActivityData()

                IncrementProgressBar(1)

                GetFormattingProperties()

                IncrementProgressBar(1)

                ActivityLayout()

                IncrementProgressBar(1)
            End If

            'Draw the activity page
            DrawPage()

            IncrementProgressBar(1)

            'Update the menu
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            IncrementProgressBar(1)

            'Check the activity for use of bad words
            BadWordCheck()

            IncrementProgressBar(1)

            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()

            'Pause for a sec
            Pause(200)

            'Hide the progress bar
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Full regeneration. Pages are cleared and page 0 is re-added, pending active-list edits are
    ''' merged into the word list, the working list is reloaded, and GenerateActivityData creates
    ''' new jumbles, so each run can produce different scrambles. The bad-word check runs last on
    ''' the new layout, and the activity is marked dirty.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            ' Clearing Pages first makes AddNewPage create page 0, whose WorkArea sizes the table
            ' and the first page table; ActivityLayout adds any further pages.
            Pages.Clear()

            IncrementProgressBar(1)

            'Add a new activity page. The method returns the page object for the added page.
            AddNewPage()
            IncrementProgressBar(1)

            'If the active word list has been modified, add it's words
            'to the Word List and clear the Active Word List
            UpdateWordList()
            IncrementProgressBar(1)

            'Get the Word List and put it in the Working Word List
            LoadWorkingWordList()
            IncrementProgressBar(1)

            'If the working word list has words in it get the activity data and layout and draw to the page
            If WorkingWordList.Count > 0 Then
                ' Resets ActivityDataTable to one empty cell per working word.
                ' GenerateActivityData relies on the cell count matching the word count.
                BuildActivityDataTable()

                IncrementProgressBar(1)

                ' Fills each cell's question with a new jumble and its answer with the original
                ' word from ActiveWordList.
                GenerateActivityData()

                IncrementProgressBar(1)

                GetFormattingProperties()

                IncrementProgressBar(1)

                ActivityLayout()

                IncrementProgressBar(1)
            End If

            'Draw the activity page
            DrawPage()

            IncrementProgressBar(1)

            'Update the menu
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            IncrementProgressBar(1)

            'Check the activity for use of bad words
            BadWordCheck()

            IncrementProgressBar(1)

            ' Generated content counts as an unsaved change.
            ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()

            'Pause for a sec
            Pause(200)

            'Hide the progress bar
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies formatting and layout to the existing cells without changing their words, so the
    ''' jumbles stay the same after a font, colour, case or column change. It depends on
    ''' ActivityDataTable and WorkingWordList having been filled by an earlier Generate or
    ''' GenerateFromFile.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            SetupDocument()

            IncrementProgressBar(1)

            'If the working word list has words in it get the activity data and layout and draw to the page
            If WorkingWordList.Count > 0 Then
                ' GetFormattingProperties re-derives each question and answer from
                ' OriginalTextCase, so a text-case change takes effect here without regenerating.
                GetFormattingProperties()

                IncrementProgressBar(1)

                ActivityLayout()

                IncrementProgressBar(1)
            End If

            'Draw the activity page
            DrawPage()

            IncrementProgressBar(1)

            'Update the menu
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()

            'Pause for a sec
            Pause(200)

            'Hide the progress bar
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Adds to the bar's Value and repaints the workspace with Update, so progress is visible while
    ''' the generation methods run their steps in sequence. A failure is reported rather than
    ''' stopping the caller.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' General.ActivityMaximumWords is text. If it does not parse, the error is reported and 0 is
    ''' returned, which is the default of intValue.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Dim intValue As Integer
        Try
            intValue = Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
        Return intValue
    End Function

    ''' <summary>
    ''' Only the exact string "Yes" counts as randomized; "yes", "No" or an empty value all give
    ''' False.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Dim blnValue As Boolean
        Try
            If General.Randomized = "Yes" Then
                blnValue = True
            Else
                blnValue = False
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
        Return blnValue
    End Function

    ''' <summary>
    ''' Creates one blank cell per word in WorkingWordList; 12 words give 12 cells, and an empty
    ''' list leaves the table empty. Labels are added in the order number, question, answer, and
    ''' that order is what SaveSpecificProperties writes as Label0, Label1 and Label2 and what
    ''' GetActivityData reads back by index.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Dim intCellNumber As Integer
        Try
            intCellNumber = 0
            ActivityDataTable.Cells.Clear()
            Dim intCellCount As Integer = WorkingWordList.Count

            For intCellNumber = 0 To intCellCount - 1
                Dim objCell As New CCell
                Dim objLabel As New CLabel

                objCell.Labels.Add(objLabel, "number")

                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "question")

                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "answer")

                ' One line per cell: the answer line, styled by GetFormattingProperties and
                ' positioned by ActivityLayout.
                Dim objLine As New CLine
                objCell.Lines.Add(objLine)

                ActivityDataTable.Cells.Add(objCell)
            Next
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes every cell from a single measured line height. Cell height is line height plus
    ''' General.LineSpacing, e.g. 16 + 4 = 20 points, while each label is the bare line height.
    ''' Question and answer widths are measured from their text after case conversion;
    ''' ActivityLayout needs these widths to place the answer label and the answer line.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Dim intRowNumber As Integer
        Dim intCellNumber As Integer
        Dim objCell As CCell
        Dim objColumn As CColumn
        Dim objLabel As CLabel
        Dim objLine As CLine
        Dim sngTableHeight As Single
        Dim sngCellHeight As Single
        Dim sngLineSpacing As Single
        Dim sngCurrentTop As Single
        Dim sngLineHeight As Single
        Try
            intCellNumber = 0
            sngTableHeight = 0
            sngCellHeight = 0
            sngLineHeight = 0
            sngCurrentTop = 0
            intRowNumber = 0
            sngLineSpacing = 0

            'Set properties of the actual activity data table
            ActivityDataTable.Width = Pages(0).WorkArea.Width
            ActivityDataTable.Left = Pages(0).WorkArea.Left
            ' The sample text is measured only for its height in the activity font, and all labels
            ' share that height.
            sngLineHeight = GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            sngLineSpacing = CType(General.LineSpacing, Single)

            For Each objCell In ActivityDataTable.Cells
                ' The line spacing lands below each row's text because labels keep the bare line
                ' height while the cell is taller.
                objCell.Height = sngLineHeight + sngLineSpacing

                objLabel = objCell.Labels("number")
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                objLabel.Height = sngLineHeight

                objLabel = objCell.Labels("question")
                ' Text is rebuilt from OriginalTextCase on each call, so repeated refreshes with
                ' different case settings do not compound.
                objLabel.Text = GetTextCase(objLabel.OriginalTextCase, General.ActivityTextCase)
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                objLabel.Width = GetStringWidth(objLabel.Text, objLabel.Font)
                objLabel.Height = sngLineHeight

                objLabel = objCell.Labels("answer")
                objLabel.Text = GetTextCase(objLabel.OriginalTextCase, General.ActivityTextCase)
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyAnswerColor
                objLabel.Font = General.MyActivityFont
                ' The Answer flag lets Draw skip this label when answers are hidden.
                objLabel.Answer = True
                objLabel.Width = GetStringWidth(objLabel.Text, objLabel.Font)
                objLabel.Height = sngLineHeight

                'Set formatting properties of lines
                objLine = objCell.Lines(0)
                ' AnswerLineWidth becomes the pen thickness in Draw, scaled by zoom. The line's
                ' length comes from the X1/X2 values that ActivityLayout sets.
                objLine.Width = CType(AnswerLines.AnswerLineWidth, Single)
                objLine.Color = AnswerLines.MyAnswerlineColor

                ' The table height sums line heights only, not cell heights. For example, 10 rows
                ' of 16-point text with 4 points of spacing give 160 here, while the cells total
                ' 200.
                sngTableHeight += sngLineHeight
            Next

            'Set the height of the activity data table
            ActivityDataTable.Height = sngTableHeight
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Distributes the cells into page tables and columns in three passes. A dry run over one
    ''' column's worth of cells decides how many pages to add. The main pass gives each cell its
    ''' column and vertical position. A final pass numbers the cells and sets their horizontal
    ''' positions. Clues and the word bank are then placed after the last page's rows.
    ''' </summary>
    Private Sub ActivityLayout()
        'initialize variables
        Dim intCellNumber, intCellsPlaced, intColumnNumber, intColumn, intColumnCount As Integer
        Dim intColumnHeight, intNumberOfCells, intCellsInColumn, intRemainingCells As Integer
        Dim objCell As CCell
        Dim objColumn As CColumn
        Dim objLabel As CLabel
        Dim objPageTable, objLastTable As CTable
        Dim sngColumnWidth, sngCurrentTop, sngCurrentHeight, sngOrderNumberWidth As Single
        Try
            intCellNumber = 0
            sngCurrentHeight = 0
            sngCurrentTop = 0
            intColumnHeight = 0
            intRemainingCells = 0
            intColumn = 0
            intColumnNumber = 0
            intCellsPlaced = 0

            ' Starting from an empty collection keeps page table i matched to page i. The first
            ' table copies page 0's work area, and each page added below gets its own table.
            ActivityPageTables.Clear()

            'Put an empty table in the table collection
            objPageTable = New CTable
            objPageTable.Height = Pages(0).WorkArea.Height
            objPageTable.Width = Pages(0).WorkArea.Width
            objPageTable.Left = Pages(0).WorkArea.Left
            objPageTable.Top = Pages(0).WorkArea.Top
            ActivityPageTables.Add(objPageTable)

            ' General.Columns is text converted to an integer. The main pass moves cells into a
            ' second column on the same page only when this count is 2.
            intColumnCount = CType(General.Columns, Integer)
            intNumberOfCells = ActivityDataTable.Cells.Count
            ' intCellsInColumn is the per-column target that EvenDistribution returns for the cell
            ' count and column count.
            intCellsInColumn = EvenDistribution(intNumberOfCells, intColumnCount)

            sngCurrentHeight = ActivityPageTables(0).Height

            'do some math to determine if there is enough room in the first page
            'for every cell in the table
            For intCellNumber = 0 To intCellsInColumn - 1
                ' Dry run: the first intCellsInColumn cells are subtracted from the remaining
                ' height, and a page with its own page table is added whenever the next cell would
                ' not fit. Example: a 600-point work area with 20-point cells fits 30 rows, so a
                ' 40-row column adds one page at the 31st cell.
                If sngCurrentHeight < ActivityDataTable.Cells(intCellNumber).Height Then
                    ' AddNewPage returns a CTable whose bounds size the new page table.
                    Dim objPage As CTable = AddNewPage()

                    'Put an empty table in the table collection
                    objPageTable = New CTable
                    objPageTable.Height = objPage.Height
                    objPageTable.Width = objPage.Width
                    objPageTable.Left = objPage.Left
                    objPageTable.Top = objPage.Top
                    ActivityPageTables.Add(objPageTable)
                    sngCurrentHeight = objPageTable.Height
                End If
                sngCurrentHeight -= ActivityDataTable.Cells(intCellNumber).Height
            Next

            'Get the acitvity page tables which were added above.
            'Creates columns in the appropriate number of tables (pages)
            For Each objPageTable In ActivityPageTables
                ' Every page table gets the same number of columns, each as wide as the table
                ' divided by the column count.
                For intCellNumber = 0 To intColumnCount - 1
                    objColumn = New CColumn
                    objColumn.Top = objPageTable.Top
                    objColumn.Width = objPageTable.Width / intColumnCount
                    'For the first column, x = 0
                    If intCellNumber = 0 Then
                        objColumn.Left = objPageTable.Left
                        'For all other columns, x = x + column width
                    Else
                        ' With two columns, the second column starts one column width to the
                        ' right. For example, a 500-wide table at Left 50 gives columns at 50 and
                        ' 300.
                        objColumn.Left = objPageTable.Left + objColumn.Width
                    End If
                    'Set column properties and add to the current page table
                    objPageTable.Columns.Add(objColumn)
                Next
            Next

            ' The target and all cursors are reset before the real pass. sngCurrentTop and
            ' sngCurrentHeight track where the next cell goes and how much room is left in the
            ' current column.
            intCellsInColumn = EvenDistribution(intNumberOfCells, intColumnCount)
            intColumnNumber = 0
            intColumn = 0
            objPageTable = ActivityPageTables(intColumnNumber)
            sngCurrentTop = objPageTable.Top
            sngCurrentHeight = objPageTable.Height

            'Layout the active data table in however many columns fit on however many pages
            For Each objCell In ActivityDataTable.Cells
                'if cell doesn't fit in the allotted space on a page then move to a new page or a new column
                If sngCurrentHeight < objCell.Height Then
                    'For 2 column layout only, cells that don't fit in the first column go to the second column
                    If intColumn = 0 And intColumnCount = 2 Then
                        ' First overflow in a two-column layout: restart at the top of column 1 on
                        ' the same page.
                        intColumn = 1
                        sngCurrentTop = objPageTable.Top
                        sngCurrentHeight = objPageTable.Height

                        'otherwise must be on to a new page
                    Else
                        ' intColumnNumber serves here as the page-table index. Moving to a new
                        ' page also recomputes the per-column target from the cells still
                        ' unplaced; for example, 100 cells with 60 placed leave 40 to split across
                        ' the columns.
                        intColumnNumber += 1
                        objPageTable = ActivityPageTables(intColumnNumber)
                        sngCurrentTop = objPageTable.Top
                        sngCurrentHeight = objPageTable.Height
                        intColumn = 0

                        'Reset number of Cells in Column
                        intRemainingCells = intNumberOfCells - intCellsPlaced
                        intCellsInColumn = EvenDistribution(intRemainingCells, intColumnCount)
                        intColumnHeight = 0
                    End If
                End If

                ' The cell is added to column intColumn of the current page table, and that
                ' column's height grows by the full cell height.
                objColumn = objPageTable.Columns(intColumn)

                'Add the height of the cell to the column height
                With objColumn
                    .Height += objCell.Height
                End With

                'Set properties of Cell and add to column
                objCell.Top = sngCurrentTop
                objCell.Labels("number").Top = sngCurrentTop
                objCell.Labels("question").Top = sngCurrentTop
                objCell.Labels("answer").Top = sngCurrentTop
                ' The answer line is horizontal, at the bottom of the answer label, so it sits
                ' just under the text, with the line spacing below it.
                objCell.Lines(0).Y1 = objCell.Top + objCell.Labels("answer").Height
                objCell.Lines(0).Y2 = objCell.Top + objCell.Labels("answer").Height
                objColumn.Cells.Add(objCell)
                ' The cursor advances by the full cell height, text plus line spacing, and the
                ' remaining room shrinks by the same amount.
                sngCurrentTop = objCell.Top + objCell.Height
                sngCurrentHeight -= objCell.Height
                intCellsPlaced += 1

                'If the layout is 2 columns then check if the next cell
                'should go in the next column 
                If intColumnCount = 2 Then
                    ' intColumnHeight counts the cells placed on the current page. When it reaches
                    ' the target while still in column 0, the remaining cells go to column 1 even
                    ' if column 0 has room, which balances the two columns. The count is reset
                    ' only when a new page begins.
                    intColumnHeight += 1
                    If intColumnHeight = intCellsInColumn Then
                        If intColumn = 0 Then
                            intColumn = 1
                            sngCurrentTop = objPageTable.Top
                            sngCurrentHeight = objPageTable.Height
                        End If
                    End If
                End If
            Next

            'get the actual height of the tallest column in the activity
            'This is the starting point for the next objecct on the page
            For Each objPageTable In ActivityPageTables
                ' sngColumnWidth holds the tallest column height on the page. ActualHeight then
                ' tells AddClues where free space on that page starts.
                sngColumnWidth = 0
                For Each objColumn In objPageTable.Columns
                    If objColumn.Height > sngColumnWidth Then
                        sngColumnWidth = objColumn.Height
                    End If
                Next
                objPageTable.ActualHeight = sngColumnWidth
            Next

            'Assign sequential numbers to the Cell labels
            intCellNumber = 1
            For Each objPageTable In ActivityPageTables
                For Each objColumn In objPageTable.Columns
                    For Each objCell In objColumn.Cells
                        ' Numbers follow visual order (page, then column, then top to bottom) and
                        ' replace the numbers written earlier. Labels(0) is the number label, the
                        ' first one added to each cell.
                        objCell.Labels(0).Text = CType(intCellNumber, String) + ". "
                        intCellNumber += 1
                    Next
                Next
            Next

            'Set the order number label width based on the number of cells
            'use the largest case. If there are less than 99 cells, the largest
            'case will be 99 otherwise it should be 999, etc
            If intNumberOfCells > 99 Then
                ' Number labels are right-aligned in a slot as wide as "100." when there are more
                ' than 99 rows, or as wide as "99." otherwise. The widest string of the expected
                ' digit count sets the slot.
                sngOrderNumberWidth = GetStringWidth("100.", General.MyActivityFont)
            Else
                sngOrderNumberWidth = GetStringWidth("99.", General.MyActivityFont)
            End If

            'Left justify the order number labels and left justify the question labels
            'The answer labels are positioned later when the question label width is
            'known which depends on the column width
            For Each objPageTable In ActivityPageTables
                For Each objColumn In objPageTable.Columns
                    For Each objCell In objColumn.Cells
                        ' Leaving 15 points clear at each cell's right keeps a gap between
                        ' columns, so an answer line stops short of the next column.
                        objCell.Width = objColumn.Width - 15
                        objCell.Left = objColumn.Left
                        objCell.Labels("number").Width = GetStringWidth(objCell.Labels("number").Text, objCell.Labels("number").Font)
                        ' Right-aligns the number inside the slot. With a slot width of 20, "9. "
                        ' measuring 14 starts at Left + 6 and "10. " measuring 20 starts at Left,
                        ' so the periods line up.
                        objCell.Labels("number").Left = objCell.Left + sngOrderNumberWidth - objCell.Labels("number").Width
                        ' The question starts 3 points after the number. The answer label and the
                        ' answer line both start 2 points after the question's measured width, and
                        ' the line runs to the cell's right edge.
                        objCell.Labels("question").Left = objCell.Labels("number").Left + objCell.Labels("number").Width + 3
                        objCell.Labels("answer").Left = objCell.Labels("question").Left + objCell.Labels("question").Width + 2
                        objCell.Lines(0).X1 = objCell.Labels("question").Left + objCell.Labels("question").Width + 2
                        objCell.Lines(0).X2 = objCell.Left + objCell.Width
                    Next
                Next
            Next

            ' Clues are built before the word bank, so AddWordBank can read MyClues.Visible and
            ' the position of the last clue table.
            If Clues.CluesVisible = "Yes" Then
                MyClues.Visible = True
                AddClues()
            Else
                MyClues.Visible = False
            End If

            If WordBank.WordBankVisible = "Yes" Then
                MyWordBank.Visible = True
                AddWordBank()
            Else
                MyWordBank.Visible = False
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the clues on the last page, starting below that page's rows and given the rest of the
    ''' work area's height. For example, a work area with top 72 and height 648 and rows 300 high
    ''' give a clue area at 372 that is 348 high.
    ''' </summary>
    Private Sub AddClues()
        'Pass available coordinates to clue build method
        Dim intPageNumber As Integer = 0
        Dim sngClueLeft As Single = 0
        Dim sngClueWidth As Single = 0
        Dim sngClueTop As Single = 0
        Dim sngClueHeight As Single = 0
        Try
            intPageNumber = Pages.Count - 1
            Dim objTable As CTable = Pages(intPageNumber).WorkArea

            sngClueLeft = objTable.Left
            sngClueWidth = objTable.Width
            ' ActivityPageTables is indexed by the last page's number, so this needs a page table
            ' for that page.
            sngClueTop = objTable.Top + ActivityPageTables(intPageNumber).ActualHeight
            sngClueHeight = objTable.Height - ActivityPageTables(intPageNumber).ActualHeight

            MyClues.Build(Me, ActiveWordList, True, Clues.MyCluesFont, Clues.MyCluesColor, sngClueWidth, sngClueLeft, sngClueTop, sngClueHeight, intPageNumber)
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Places the word bank on the last page, below the clues when they are visible and otherwise
    ''' below the rows. It compares the bank's required height with the height still free, and adds
    ''' a page when the bank does not fit.
    ''' </summary>
    Private Sub AddWordBank()
        'Pass available coordinates to the word bank build method
        Dim intPageNumber As Integer = 0
        Dim sngWordBankLeft As Single = 0
        Dim sngWordBankWidth As Single = 0
        Dim sngWordBankTop As Single = 0
        Dim sngAvailableWordBankSpace As Single = 0
        Dim sngRequiredWordBankSpace As Single = 0
        Dim sngRemainingBottomComponents As Single = 0
        Dim sngBottomComponentBottom As Single = 0
        Dim sngWordBankBottom As Single = 0
        Try
            'get the page number of the last page in the document
            intPageNumber = Pages.Count - 1
            'set a reference to the work area of the last page in the document
            Dim objTable As CTable = Pages(intPageNumber).WorkArea
            'Set the Left property of the word bank equal to the Left property
            'of the page work area
            sngWordBankLeft = objTable.Left
            'Set the Width property of the word bank equal to the width property
            'of the work area
            sngWordBankWidth = objTable.Width
            'get the actual space needed for the word bank
            sngRequiredWordBankSpace = MyWordBank.GetRequiredSpace(objTable.Width, WorkingWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CType(WordBank.WordBankColumns, Integer))
            'set the word bank height variable
            sngAvailableWordBankSpace = objTable.Height

            'if the clues are visible add the available space so flat is true
            If MyClues.Visible Then
                'if the activity data does not span all columns we want to start the 
                'word bank just below the longest column and at the left of the work area
                'if the activity data does span all columns the next item will start below the tallest table on the page
                'add the ActualHeight property of the last table plus the top of the second table
                If ActivityPageTables.Count = Pages.Count Then
                    ' When every page has a page table, the last table's first column height is
                    ' the starting offset; otherwise the offset starts at 0.
                    sngBottomComponentBottom = ActivityPageTables(ActivityPageTables.Count - 1).Columns(0).Height
                End If
                ' The used height adds the last clue table's ActualHeight plus 20. The bank's top
                ' comes directly from that clue table's Top + ActualHeight + 10.
                sngBottomComponentBottom = sngBottomComponentBottom + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 20
                sngWordBankTop = MyClues.Tables(MyClues.Tables.Count - 1).Top + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 10
            Else
                'if there are no clues
                'if the activity data does not span all columns we want to start the 
                'word bank just below the longest column and at the left of the work area
                'if the activity data does span all columns the word bank will start below the tallest table on the page
                sngBottomComponentBottom = ActivityPageTables(ActivityPageTables.Count - 1).Columns(0).Height
                ' Without clues, the top is the first column's top plus its height plus a 10-point
                ' gap; for example, top 72 and a 400-point column give 482.
                sngWordBankTop = ActivityPageTables(ActivityPageTables.Count - 1).Columns(0).Top + sngBottomComponentBottom + 10

            End If
            'If the table for the activity data is full then get the 
            sngRemainingBottomComponents = sngAvailableWordBankSpace - sngBottomComponentBottom

            ' Example: 648 points available, 500 used and 200 required leave 148, so the bank
            ' moves to a new page and starts 10 points below that page's top.
            If sngRequiredWordBankSpace > sngRemainingBottomComponents Then
                objTable = AddNewPage()
                intPageNumber = Pages.Count - 1
                sngWordBankTop = objTable.Top + 10
            End If

            'call the build method for the word bank passing the coordinates of the 
            'available space
            MyWordBank.Build(sngWordBankLeft, sngWordBankWidth, sngWordBankTop, WorkingWordList, intPageNumber, WordBank.WBBorder.MyWordBankBorderColor, CType(WordBank.WBBorder.WordBankBorderWidth, Single), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, CType(WordBank.WordBankColumns, Integer), WordBank.MyWordBankColor, WordBank.WordBankNumbered)

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the working list into ActiveWordList. It strips hyphens, straight and curly
    ''' apostrophes, periods, commas and spaces from each word into ModifiedWord, then jumbles
    ''' ModifiedWord according to General.JumbleType. Cell i's question gets ModifiedWord and its
    ''' answer gets the original Word. A JumbleType other than the three handled cases leaves the
    ''' stripped word as the question.
    ''' </summary>
    Public Sub GenerateActivityData()
        Dim intCellNumber, intAttempt, intCharNumber, intLength, intPosition, intSplit As Integer
        Dim strModifiedWord, strModifiedCopy, strTemp As String
        Dim objCell As CCell
        Dim objRandomGenerator As New CRandomGenerator
        Dim objDataCollection As New CDataCollection
        Dim blnCheckSuccess As Boolean
        Try
            intCellNumber = 0
            intAttempt = 0

            'Add the bank of words from which to draw
            'to the active word list
            ActiveWordList.Clear()
            For intCellNumber = 0 To WorkingWordList.Count - 1
                Dim objCollectionItem As New CWordItem
                objCollectionItem.Word = WorkingWordList(intCellNumber).Word
                objCollectionItem.Clue = WorkingWordList(intCellNumber).Clue
                ActiveWordList.Add(objCollectionItem)
            Next

            'set the characters to remove from the jumbles
            Dim charactersToRemove() As Char = New Char() {"-"c, "'"c, "."c, ","c, "’"c, " "c}

            For intCellNumber = 0 To ActiveWordList.Count - 1
                strModifiedCopy = ActiveWordList(intCellNumber).Word
                ' One character is removed per pass until none remain. For example, "O'Neil-Smith"
                ' becomes "ONeilSmith" and "ice cream" becomes "icecream".
                Do While strModifiedCopy.IndexOfAny(charactersToRemove) >= 0
                    strModifiedCopy = strModifiedCopy.Remove(strModifiedCopy.IndexOfAny(charactersToRemove), 1)
                Loop
                ActiveWordList(intCellNumber).ModifiedWord = strModifiedCopy
            Next

            Select Case General.JumbleType
                Case "Scrambled"
                    'Scramble the answer words
                    For Each objCollectionItem As CWordItem In ActiveWordList
                        strModifiedCopy = objCollectionItem.ModifiedWord
                        strModifiedWord = strModifiedCopy
                        ' Words of one character or less after trimming are kept as stripped.
                        If strModifiedCopy.Trim.Length > 1 Then
                            intAttempt = 0
                            ' Retries while the shuffle reproduces the stripped word. After 10
                            ' attempts the last result is kept even if it is unchanged, so a word
                            ' such as "aa", which has only one arrangement, still ends the loop.
                            While strModifiedWord = strModifiedCopy
                                ' intArray holds one entry per character. RandomNumbers fills it,
                                ' and each entry picks which source character goes at that
                                ' position.
                                Dim intArray(strModifiedCopy.Length - 1) As Integer
                                objRandomGenerator.RandomNumbers(intArray)
                                strModifiedWord = String.Empty
                                For intCharNumber = 0 To strModifiedCopy.Length - 1
                                    strModifiedWord += strModifiedCopy.Substring(intArray(intCharNumber), 1)
                                Next
                                intAttempt += 1

                                'Scramble word 10 times. If word is still in original sequence 
                                'then move on to next word
                                If intAttempt = 10 Then
                                    Exit While
                                End If
                            End While
                        End If
                        objCollectionItem.ModifiedWord = strModifiedWord
                    Next

                Case "Reversed"
                    For Each objCollectionItem As CWordItem In ActiveWordList
                        strModifiedCopy = objCollectionItem.ModifiedWord
                        strModifiedWord = String.Empty
                        ' Reversal example: "JUMBLE" becomes "ELBMUJ".
                        For intCharNumber = strModifiedCopy.Length - 1 To 0 Step -1
                            strModifiedWord += strModifiedCopy.Substring(intCharNumber, 1)
                        Next
                        objCollectionItem.ModifiedWord = strModifiedWord
                    Next

                Case "Split"
                    For Each objCollectionItem As CWordItem In ActiveWordList
                        strModifiedCopy = objCollectionItem.ModifiedWord
                        strModifiedWord = String.Empty
                        ' Split rotates the word. intLength is half the length using integer
                        ' division, intSplit is a random value from 0 to intLength - 1 drawn with
                        ' Rnd, and the tail from intPosition moves to the front. For "JUMBLE",
                        ' intLength is 3 and intSplit 1 gives intPosition 4, so "LE" + "JUMB" =
                        ' "LEJUMB". A one-letter word stays unchanged.
                        intLength = strModifiedCopy.Length \ 2
                        intSplit = CType(Int(intLength * Rnd()), Integer)
                        intPosition = strModifiedCopy.Length - intLength + intSplit
                        strModifiedWord = strModifiedCopy.Substring(intPosition)
                        strModifiedWord += strModifiedCopy.Substring(0, intPosition)
                        objCollectionItem.ModifiedWord = strModifiedWord
                    Next
            End Select

            intCellNumber = 0
            ' Cells are filled in list order, and the loop stops once every active word has been
            ' used.
            For Each objCell In ActivityDataTable.Cells
                'Assign the Cell data
                objCell.Labels("number").Text = CType((intCellNumber + 1), String) + "."

                'assign the question
                strTemp = ActiveWordList(intCellNumber).ModifiedWord

                objCell.Labels("question").Text = ActiveWordList(intCellNumber).ModifiedWord
                ' OriginalTextCase keeps the uncased text, so GetFormattingProperties can rebuild
                ' the displayed text for any case setting.
                objCell.Labels("question").OriginalTextCase = ActiveWordList(intCellNumber).ModifiedWord

                objCell.Labels("answer").Text = ActiveWordList(intCellNumber).Word
                objCell.Labels("answer").OriginalTextCase = ActiveWordList(intCellNumber).Word

                intCellNumber += 1

                If intCellNumber = ActiveWordList.Count Then
                    Exit For
                End If

            Next

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing when BadWordChecker.BadWordCheck is "No". Otherwise each non-blank entry of the
    ''' application's bad-word list, after SimpleCrypt, is used as a case-insensitive regular
    ''' expression. It is matched against every question label in every page table, once forward and
    ''' once reversed, and one warning reports the total number of matches.
    ''' </summary>
    Public Overrides Sub BadWordCheck()
        Dim intCellNumber, intColumnNumber, intBadWordCount As Integer
        Dim objWordItem As CWordItem
        Dim objCell As CCell
        Dim objColumn As CColumn
        Dim objLabel As CLabel
        Dim objTable As CTable
        Dim strBadWord, strBadWordCopy As String

        Try
            If BadWordChecker.BadWordCheck = "No" Then
                Exit Sub
            End If
            strBadWordCopy = String.Empty
            intBadWordCount = 0
            intColumnNumber = 0

            For Each objWordItem In MStart.Workspace.AppSettings.BadWordList
                intColumnNumber = 0
                ' Blank entries are skipped, and intBadWordCount accumulates across all entries
                ' and cells.
                If Not objWordItem.Word.Trim = String.Empty Then
                    strBadWordCopy = SimpleCrypt(objWordItem.Word)
                    For Each objTable In ActivityPageTables
                        For Each objColumn In objTable.Columns
                            For Each objCell In objColumn.Cells
                                ' Only question labels (the jumbled text) are scanned, in their
                                ' current display case; answer labels are not checked.
                                strBadWord = objCell.Labels("question").Text
                                If Not strBadWord.Trim = String.Empty Then

                                    'Compare the title text with the bad word in forward and reverse order
                                    If Regex.IsMatch(strBadWord, strBadWordCopy, RegexOptions.IgnoreCase) Then
                                        intBadWordCount += 1

                                    End If

                                    'If the title text contains the bad word in reverse order
                                    strBadWord = ReverseString(strBadWord)
                                    ' Reversed text is tested as well, so one cell can add two to
                                    ' the count for the same entry when both directions match.
                                    If Regex.IsMatch(strBadWord, strBadWordCopy, RegexOptions.IgnoreCase) Then
                                        intBadWordCount += 1

                                    End If
                                End If
                            Next
                        Next
                    Next
                End If
            Next

            ' The count comes first, followed by the singular or plural phrase, e.g. "2 bad words
            ' found in activity. Generate...".
            If intBadWordCount > 0 Then
                Dim strPhrase As String
                If intBadWordCount = 1 Then
                    strPhrase = " bad word found in activity. Generate" + ControlChars.CrLf + "again to remove the bad word. Also check that the bad" + ControlChars.CrLf + "word is not part of any of your list words either forward " + ControlChars.CrLf + "or reverse."
                Else
                    strPhrase = " bad words found in activity. Generate" + ControlChars.CrLf + "again to remove the bad words. Also check that the bad" + ControlChars.CrLf + "words are not parts of any of your list words either forward " + ControlChars.CrLf + "or reverse."
                End If
                MessageBox.Show(CType(intBadWordCount, String) + strPhrase, MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a settings or activity file. Common settings are loaded first, then every
    ''' Name/Type/Value record under ActivitySettings, nested up to three levels deep. Recognised
    ''' names are applied to the settings groups. Unless blnLoadSettingsOnly is set, the file's word
    ''' list, word-list path and active word list are then appended.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Dim strNodeName As String
        Dim objPropertyCollection As CDataCollection
        Dim objCollection As CDataCollection
        Dim objWordCollection As CDataCollection
        Dim objPropertyItem As CDataItem
        Dim objCollectionItem As CWordItem
        Dim objXMLFile As System.Xml.XPath.XPathDocument
        Dim objXMLNavigator As System.Xml.XPath.XPathNavigator
        Dim objXMLIterator As System.Xml.XPath.XPathNodeIterator
        Dim objXMLIterator1 As System.Xml.XPath.XPathNodeIterator
        Dim objXMLIterator2 As System.Xml.XPath.XPathNodeIterator
        Dim objXMLIterator3 As System.Xml.XPath.XPathNodeIterator
        Dim objXMLIterator4 As System.Xml.XPath.XPathNodeIterator

        Try
            LoadCommonActivitySettings(strFilePath)

            objPropertyCollection = New CDataCollection
            objCollection = New CDataCollection
            objWordCollection = New CDataCollection

            Try
                Dim objReaderSettings As New System.Xml.XmlReaderSettings
                ' The reader prohibits DTDs and has no resolver, so nothing external is fetched
                ' while parsing.
                objReaderSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                objReaderSettings.XmlResolver = Nothing
                Using objXMLReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFilePath, objReaderSettings)
                    objXMLFile = New System.Xml.XPath.XPathDocument(objXMLReader)
                End Using
            Catch ex As Exception
                ' If the file cannot be read or parsed, loading ends silently. Settings and lists
                ' stay as they were, apart from whatever LoadCommonActivitySettings already
                ' applied.
                Exit Sub
            End Try

            objXMLNavigator = objXMLFile.CreateNavigator()
            ' Elements are matched by local name within the given namespace URI, and only the
            ' first ActivitySettings element is read.
            objXMLIterator = objXMLNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            objXMLIterator.MoveNext()

            objXMLIterator1 = objXMLIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            Do While objXMLIterator1.MoveNext
                objXMLIterator2 = objXMLIterator1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Do While objXMLIterator2.MoveNext
                    strNodeName = objXMLIterator2.Current.Name
                    Select Case strNodeName
                        ' A Name element starts a new record, Type fills ItemB, and Value
                        ' completes the record and adds it. Each record therefore needs its Name
                        ' before its Value, and a Property element without a Value, such as a
                        ' settings group, is never added.
                        Case "Name"
                            objPropertyItem = New CDataItem
                            objPropertyItem.ItemA = objXMLIterator2.Current.Value
                        Case "Type"
                            objPropertyItem.ItemB = objXMLIterator2.Current.Value
                        Case "Value"
                            objPropertyItem.ItemC = objXMLIterator2.Current.Value
                            objPropertyCollection.Add(objPropertyItem)
                    End Select

                    ' The same pattern repeats one and two levels deeper, where a group's own
                    ' settings sit inside its Property element.
                    objXMLIterator3 = objXMLIterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    Do While objXMLIterator3.MoveNext
                        strNodeName = objXMLIterator3.Current.Name
                        Select Case strNodeName
                            Case "Name"
                                objPropertyItem = New CDataItem
                                objPropertyItem.ItemA = objXMLIterator3.Current.Value
                            Case "Type"
                                objPropertyItem.ItemB = objXMLIterator3.Current.Value
                            Case "Value"
                                objPropertyItem.ItemC = objXMLIterator3.Current.Value
                                objPropertyCollection.Add(objPropertyItem)
                        End Select

                        objXMLIterator4 = objXMLIterator3.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        Do While objXMLIterator4.MoveNext
                            strNodeName = objXMLIterator4.Current.Name
                            Select Case strNodeName
                                Case "Name"
                                    objPropertyItem = New CDataItem
                                    objPropertyItem.ItemA = objXMLIterator4.Current.Value
                                Case "Type"
                                    objPropertyItem.ItemB = objXMLIterator4.Current.Value
                                Case "Value"
                                    objPropertyItem.ItemC = objXMLIterator4.Current.Value
                                    objPropertyCollection.Add(objPropertyItem)
                            End Select

                        Loop

                    Loop

                Loop

            Loop

            ' LoadingProperties stays raised for the whole batch of assignments and is cleared
            ' once all records are applied.
            LoadingProperties = True
            For Each objPropertyItem In objPropertyCollection
                Select Case objPropertyItem.ItemA
                    Case "ActivityTextColor"
                        ' Each assignment has its own Try, so a value that a group rejects leaves
                        ' that one setting unchanged while the rest still load. Colours pass
                        ' through GetShortColorString and fonts through GetShortFontString before
                        ' assignment.
                        Try
                            General.ActivityTextColor = GetShortColorString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "ActivityFont"
                        Try
                            General.ActivityFont = GetShortFontString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "JumbleType"
                        Try
                            General.JumbleType = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "AnswerColor"
                        Try
                            General.AnswerColor = GetShortColorString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "Columns"
                        Try
                            General.Columns = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "LineSpacing"
                        Try
                            General.LineSpacing = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "Randomized"
                        Try
                            General.Randomized = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = GetShortColorString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "BadWordCheck"
                        Try
                            BadWordChecker.BadWordCheck = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "CluesVisible"
                        Try
                            Clues.CluesVisible = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "CluesColor"
                        Try
                            Clues.CluesColor = GetShortColorString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "CluesFont"
                        Try
                            Clues.CluesFont = GetShortFontString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = GetShortFontString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = GetShortColorString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = GetShortColorString(objPropertyItem.ItemC)
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try

                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = objPropertyItem.ItemC
                        Catch ex As System.Exception
                        End Try


                    ' Names not listed here are ignored.
                    Case Else
                End Select
            Next
            LoadingProperties = False

            ' Initiate() passes True here, so a fresh activity takes only settings from the
            ' default file.
            If blnLoadSettingsOnly Then
                Exit Sub
            End If

            ' Word-list items are appended to WordList without clearing it first. Boolean.Parse
            ' throws on text that is not a Boolean, which ends loading through the outer handler.
            objXMLIterator = objXMLNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            objXMLIterator.MoveNext()

            objXMLIterator1 = objXMLIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            Do While objXMLIterator1.MoveNext
                objCollectionItem = New CWordItem

                objXMLIterator2 = objXMLIterator1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Do While objXMLIterator2.MoveNext
                    strNodeName = objXMLIterator2.Current.Name
                    Select Case strNodeName
                        Case "Word"
                            objCollectionItem.Word = objXMLIterator2.Current.Value
                        Case "Clue"
                            objCollectionItem.Clue = objXMLIterator2.Current.Value
                        Case "Selected"
                            objCollectionItem.Selected = Boolean.Parse(objXMLIterator2.Current.Value)
                        Case "Active"
                            objCollectionItem.Active = Boolean.Parse(objXMLIterator2.Current.Value)
                        Case "Placed"
                            objCollectionItem.Placed = Boolean.Parse(objXMLIterator2.Current.Value)
                        Case "WordNumber"
                            objCollectionItem.WordNumber = CType(objXMLIterator2.Current.Value, Integer)
                    End Select
                Loop
                WordList.Add(objCollectionItem)
            Loop

            ' If several FilePath children exist, the last one wins.
            objXMLIterator = objXMLNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objXMLIterator.MoveNext()
            objXMLIterator1 = objXMLIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            Do While objXMLIterator1.MoveNext
                strNodeName = objXMLIterator1.Current.Name
                If strNodeName = "FilePath" Then
                    WordListFilePath = objXMLIterator1.Current.Value
                End If
            Loop

            ' Active-list entries are restored with word and clue only; question text comes back
            ' through GetActivityData, not from a saved ModifiedWord.
            objXMLIterator = objXMLNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            objXMLIterator.MoveNext()

            objXMLIterator1 = objXMLIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            Do While objXMLIterator1.MoveNext
                objCollectionItem = New CWordItem
                objXMLIterator2 = objXMLIterator1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Do While objXMLIterator2.MoveNext
                    strNodeName = objXMLIterator2.Current.Name
                    Select Case strNodeName
                        Case "Word"
                            objCollectionItem.Word = objXMLIterator2.Current.Value
                        Case "Clue"
                            objCollectionItem.Clue = objXMLIterator2.Current.Value
                    End Select
                Loop
                ActiveWordList.Add(objCollectionItem)
            Loop

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Restores cell label text from the ActivityData section of the activity file, or of the
    ''' default settings file when the activity has no file path. Each CellN element selects cell N
    ''' of ActivityDataTable and each LabelM child selects label M; Text, Original and State set
    ''' Text, OriginalTextCase and Blank. A missing file leaves the cells empty.
    ''' </summary>
    Private Sub GetActivityData()
        Dim strFilePath, strNodeName As String
        Dim objCell As CCell
        Dim objLabel As CLabel
        Dim objPage As CPage
        Dim intCellNumber As Integer
        Dim objXMLFile As System.Xml.XPath.XPathDocument
        Dim objXMLNavigator As System.Xml.XPath.XPathNavigator
        Dim objXMLIterator, objXMLIterator1, objXMLIterator2, objXMLIterator3 As System.Xml.XPath.XPathNodeIterator

        Try

            ' An empty ActivityFilePath means the activity has not been opened from a file, so the
            ' default file in the application data folder is used.
            If ActivityFilePath = String.Empty Then
                strFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            Else
                strFilePath = ActivityFilePath
            End If

            If File.Exists(strFilePath) Then
                Try
                    Dim objReaderSettings As New System.Xml.XmlReaderSettings
                    objReaderSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                    objReaderSettings.XmlResolver = Nothing
                    Using objXMLReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFilePath, objReaderSettings)
                        objXMLFile = New System.Xml.XPath.XPathDocument(objXMLReader)
                    End Using
                Catch ex As Exception
                    ' An unreadable file returns with the cells left as BuildActivityDataTable
                    ' made them.
                    Exit Sub
                End Try

                objXMLNavigator = objXMLFile.CreateNavigator()

                objXMLIterator = objXMLNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                objXMLIterator.MoveNext()
                objXMLIterator1 = objXMLIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Do While objXMLIterator1.MoveNext
                    strNodeName = objXMLIterator1.Current.Name.ToString
                    ' Substring(4) drops "Cell" and Substring(5) drops "Label"; for example,
                    ' "Cell3" and "Label2" select cell 3 and its third label. The file must not
                    ' name more cells than the working word list produced.
                    objCell = ActivityDataTable.Cells(CType(strNodeName.Substring(4), Integer))
                    objXMLIterator2 = objXMLIterator1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    Do While objXMLIterator2.MoveNext
                        strNodeName = objXMLIterator2.Current.Name.ToString()
                        objLabel = objCell.Labels(CType(strNodeName.Substring(5), Integer))
                        objXMLIterator3 = objXMLIterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        Do While objXMLIterator3.MoveNext
                            strNodeName = objXMLIterator3.Current.Name
                            Select Case strNodeName
                                Case "Text"
                                    objLabel.Text = objXMLIterator3.Current.Value
                                Case "Original"
                                    objLabel.OriginalTextCase = objXMLIterator3.Current.Value
                                Case "State"
                                    objLabel.Blank = GetBooleanFromString(objXMLIterator3.Current.Value)
                            End Select
                        Loop
                    Loop
                Loop
                objXMLFile = Nothing
                objXMLNavigator = Nothing
            End If

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Writes the XML that LoadActivitySettings and GetActivityData read back. It writes one
    ''' Property record per public property found by reflection and, unless blnSaveSettingsOnly is
    ''' set, the ActivityData, WordList, WordListFilePath and ActiveWordList sections.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Dim intCellNumber, intRowNumber, intColumnNumber As Integer
        ' GetProperties returns the public properties of the runtime type, including inherited
        ' ones, and each one becomes a Property record.
        Dim objProperties() As System.Reflection.PropertyInfo = Me.GetType.GetProperties
        Dim objColor As Color
        Dim objCell As CCell
        Dim objLabel As CLabel
        Dim objPage As CPage
        Dim objProperty As System.Reflection.PropertyInfo

        Try
            objXMLTextWriter.WriteStartElement("ActivitySettings")

            For Each objProperty In objProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)

                Select Case objProperty.PropertyType.Name
                    ' Font and Color properties get a Name and Type but no Value, so
                    ' LoadActivitySettings never turns them into records.
                    Case "Font", "Color"
                    Case "CJumblesProperties"
                        ' Group objects write their settings as nested records inside this
                        ' Property element, which is why the loader descends extra levels.
                        SaveProperties(objXMLTextWriter, General)
                    Case "CAnswerLineProperties"
                        SaveProperties(objXMLTextWriter, AnswerLines)
                    Case "CBadWordCheckProperties"
                        SaveProperties(objXMLTextWriter, BadWordChecker)
                    Case "CCluesPropertiesA"
                        SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        ' The word bank group writes its own records through SavePropertiesEx.
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        ' Plain properties are saved as their ToString text in a Value element.
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select

                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            If blnSaveSettingsOnly Then
                Exit Sub
            End If

            intCellNumber = 0
            intColumnNumber = 0
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCellNumber = 0
            For Each objCell In ActivityDataTable.Cells
                ' Cells are numbered from 0 in ActivityDataTable order, and labels within a cell
                ' from 0 in collection order (number, question, answer), which matches the indexes
                ' GetActivityData uses.
                objXMLTextWriter.WriteStartElement("Cell" + CType(intCellNumber, String))
                intCellNumber += 1
                intColumnNumber = 0
                For Each objLabel In objCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" + CType(intColumnNumber, String))
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intColumnNumber += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            ' Every WordList field that LoadActivitySettings reads back is written here, with
            ' Booleans and numbers saved as their ToString text.
            objXMLTextWriter.WriteStartElement("WordList")
            Dim objItem As CWordItem
            For Each objItem In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objItem.Clue)
                objXMLTextWriter.WriteElementString("Selected", objItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each objItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' A full-disk error is rethrown so the caller sees the save fail. Other errors are
            ' reported here, and the method returns normally.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Draws one page at the given zoom and scroll offsets. Clues and the word bank are drawn
    ''' first, since they may sit on a page with no rows; then, if the page has a page table, every
    ''' label and visible line of its cells is drawn. Each coordinate maps as value × zoom − offset,
    ''' so Left 100 at zoom 1.5 with offset 20 draws at x = 130.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Dim sngLeft, sngVerticalDistance, sngWidth, sngHeight, sngQuotationHeight As Single
        Dim objCell As CCell
        Dim objColumn As CColumn
        Dim objFont As Font
        Dim objLabel As CLabel
        Dim objLine As CLine
        Dim objPen As Pen
        Dim objRectangle As CRectangle
        Dim objRow As CRow
        Dim objTable As CTable
        Dim objBrush As System.Drawing.SolidBrush
        Dim objBorderRectangle As Rectangle
        Dim objRectangleF As RectangleF
        Dim sngBorderHeight, sngTitleLeft, sngTitleWidth, sngTitleHeight As Single
        Dim sngForeTitleLeft, sngForeTitleTop, sngForeTitleWidth, sngForeTitleHeight As Single
        Dim sngLeft1, sngRight, sngTop, sngBottom As Single
        Try
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            'If the ActivityPageTables collection does not contain a table
            'for the page number being drawn then there is no activity data
            'to draw and the method can exit. The method will be called
            'for clues and/or the wordbak if it has been set to visible
            If intPageNumber > ActivityPageTables.Count - 1 Then
                Exit Sub
            End If

            CatchFontError()

            'Get the table on the requested page only
            objTable = ActivityPageTables(intPageNumber)
            'get each column in the table
            For Each objColumn In objTable.Columns
                'get each cell in the column
                For Each objCell In objColumn.Cells
                    'Set left, top, width and height
                    'properties of the Cell
                    sngLeft = (objCell.Left * sngZoom) - intLeftOffSet
                    ' Cell bounds are computed here but not drawn; labels and lines below use
                    ' their own coordinates.
                    sngTop = (objCell.Top * sngZoom) - intTopOffSet
                    sngWidth = objCell.Width * sngZoom
                    sngHeight = objCell.Height * sngZoom

                    'Draw the activity data cell labels
                    'The cell label collection has 3 labels in it with keys
                    '"number" (contains the number in the activity),
                    '"question" (contains the question), and "answer" (contains
                    'the answer). The "answer" label is not drawn in the activity
                    'if the user wishes, or the label does not have to be drawn
                    'in the activity, if it is marked to appear as a blank.
                    For Each objLabel In objCell.Labels
                        ' Answer labels are skipped unless the global ShowAnswers setting is on.
                        If objLabel.Answer And MGlobalVariables.[Global].ShowAnswers = False Then
                            Continue For
                        End If
                        sngLeft = (objLabel.Left * sngZoom) - intLeftOffSet
                        sngTop = (objLabel.Top * sngZoom) - intTopOffSet
                        sngWidth = (objLabel.Width * sngZoom)
                        sngHeight = objLabel.Height * sngZoom

                        objRectangleF = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)

                        ' A zoom-scaled font is created and disposed for each label, so text grows
                        ' with the page; a 12-point label at zoom 1.5 draws at 18 points.
                        objFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)

                        'Set the String format to drawing properties for the current label
                        objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                        objStringFormat.Alignment = objLabel.Format.Alignment

                        objBrush = New System.Drawing.SolidBrush(objLabel.FontColor)

                        ' GetFormattingProperties sets DrawInRectangle to False, so these labels
                        ' are drawn from their top-left point without rectangle clipping or
                        ' wrapping.
                        If objLabel.DrawInRectangle Then
                            objGraphics.DrawString(objLabel.Text, objFont, objBrush, objRectangleF, objStringFormat)
                        Else
                            objGraphics.DrawString(objLabel.Text, objFont, objBrush, sngLeft, sngTop, objStringFormat)
                        End If
                        objBrush.Dispose()
                        objFont.Dispose()
                    Next

                    'Draw the activity data cell lines
                    For Each objLine In objCell.Lines
                        If objLine.Visible = False Then
                            Continue For
                        End If
                        ' Pen width scales with zoom in the same way as the coordinates.
                        sngWidth = objLine.Width * sngZoom
                        sngLeft = (objLine.X1 * sngZoom) - intLeftOffSet
                        sngRight = (objLine.X2 * sngZoom) - intLeftOffSet
                        sngTop = (objLine.Y1 * sngZoom) - intTopOffSet
                        sngBottom = (objLine.Y2 * sngZoom) - intTopOffSet

                        objPen = New Pen(objLine.Color, sngWidth)
                        objGraphics.DrawLine(objPen, sngLeft, sngTop, sngRight, sngBottom)
                        objPen.Dispose()
                    Next

                Next
            Next
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class
