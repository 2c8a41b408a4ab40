Imports PropGridX
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text.RegularExpressions

''' <summary>
''' The class-level type converter attribute applies to how the property grid shows this object, and
''' the PropertyOrder attributes below number the six property groups 0 to 5 for that display.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(PropertiesDeluxeTypeConverter))> Public Class CDecodingActivity
    Inherits CWordListActivity

    ''' <summary>
    ''' Module name passed to MExceptionHandler.HandleException from the catch blocks, so errors are
    ''' reported against this activity.
    ''' </summary>
    Private m_strModuleName As String = "CDecodingActivity"

    ''' <summary>
    ''' Holds one cell per working word, in list order, each with labels keyed number, question and
    ''' answer and a single answer line; BuildActivityDataTable creates it, and saving and
    ''' GetActivityData address its cells and labels by position.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One table per page of activity rows, each split into columns; ActivityLayout rebuilds it and
    ''' puts the same cell objects from ActivityDataTable into those columns, so the coordinates set
    ''' during layout are the ones Draw reads.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Copies of the working words whose ModifiedWord holds the coded text; it is passed to the
    ''' clues table, saved under ActiveWordList, and appended to by LoadActivitySettings without
    ''' being cleared there.
    ''' </summary>
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' Clues table built by AddClues on the last page; its Visible flag tells AddWordBank whether
    ''' to place the word bank under the clues.
    ''' </summary>
    Public MyClues As New CClues
    ''' <summary>
    ''' Word bank that AddWordBank measures and builds and that Draw asks to paint itself on each
    ''' page.
    ''' </summary>
    Public MyWordBank As New CWordBank
    ''' <summary>
    ''' Decoder items pairing each DKey with a DScript character; GenerateActivityData clears and
    ''' refills it for the chosen decoder type and then flattens it into comma-separated strings.
    ''' </summary>
    Public MyDecoder As New CDecoder
    ''' <summary>
    ''' Rows and cells of the key drawn above the activity on page 0; AddDecoder rebuilds it, and
    ''' its Height is subtracted from page 0's space by ActivityLayout, AddClues and AddWordBank.
    ''' </summary>
    Private DecoderTable As New CTable
    ''' <summary>
    ''' Shared by all instances and only ever incremented, in the constructor, so activities created
    ''' in one session get titles such as Decoding 3 from Initiate and InitiateFromWizard.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    ''' <summary>
    ''' Each property group getter returns its backing field, so the handlers the constructor
    ''' attaches stay on the objects created with the instance; a group assigned through a setter
    ''' carries none of those handlers.
    ''' </summary>
    <PropertyOrder(0), _
        DisplayNameAttribute("General")> Public Overloads Property General() As CDecodingProperties
        Set(ByVal value As CDecodingProperties)
            _general = value
        End Set
        Get
            Return _general
        End Get
    End Property
    <PropertyOrder(1), _
        DisplayNameAttribute("Decoder")> Public Overloads Property Decoder() As CDecoderProperties
        Set(ByVal value As CDecoderProperties)
            _decoder = value
        End Set
        Get
            Return _decoder
        End Get
    End Property
    <PropertyOrder(2), _
        DisplayNameAttribute("Bad Word Checker")> Public Overloads Property BadWordChecker() As CBadWordCheckProperties
        Set(ByVal value As CBadWordCheckProperties)
            _badWordChecker = value
        End Set
        Get
            Return _badWordChecker
        End Get
    End Property
    <PropertyOrder(3), _
        DisplayNameAttribute("Clues")> Public Overloads Property Clues() As CCluesPropertiesA
        Set(ByVal value As CCluesPropertiesA)
            _clues = value
        End Set
        Get
            Return _clues
        End Get
    End Property
    <PropertyOrder(4), _
        DisplayNameAttribute("Word Bank")> Public Overloads Property WordBank() As CWordBankPropertiesA
        Set(ByVal value As CWordBankPropertiesA)
            _wordbank = value
        End Set
        Get
            Return _wordbank
        End Get
    End Property
    <PropertyOrder(5), _
        DisplayNameAttribute("Answer Lines")> Public Overloads Property AnswerLines() As CAnswerLineProperties
        Set(ByVal value As CAnswerLineProperties)
            _answerLines = value
        End Set
        Get
            Return _answerLines
        End Get
    End Property

    ''' <summary>
    ''' Created with the instance so the constructor can attach handlers to these objects before any
    ''' setter can replace them.
    ''' </summary>
    Private _general As New CDecodingProperties
    Private _answerLines As New CAnswerLineProperties
    Private _badWordChecker As New CBadWordCheckProperties
    Private _decoder As New CDecoderProperties
    Private _clues As New CCluesPropertiesA
    Private _wordbank As New CWordBankPropertiesA


    ''' <summary>
    ''' Counts the instance, shows it in the property grid and routes the property groups' refresh
    ''' and generate events to DocumentRefresh and DocumentGenerate, plus the bad-word checker's
    ''' event to CheckBadWords.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ' Incremented before Initiate builds the title from it, so the first activity in a
            ' session is numbered 1.
            ActivityCount += 1
            ActivityName = "Decoding"
            ' The grid is pointed at this object before the handlers are attached.
            Display.PropertyGrid.SelectedObject = Me
            'set up event handlers for document refreshes and generates
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Decoder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Decoder.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            ' The word bank border is a nested property group with its own events, so it is wired
            ' separately from the word bank itself.
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
            ' Only the checker's CheckBadWords event is wired for this group; it has no refresh or
            ' generate handlers here.
            AddHandler BadWordChecker.CheckBadWords, AddressOf CheckBadWords
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a fresh activity. If a settings file for this activity type exists in the application
    ''' data folder, only its settings part is loaded (blnLoadSettingsOnly True), so saved word
    ''' lists and cells in it are ignored.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            ' The path is the application data folder plus the lower-cased activity name, so the
            ' name Decoding gives decoding.xml.
            Dim strSettingsFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & _
                ActivityName.ToLower & ".xml"
            ' The title uses the shared counter, for example Decoding 2 for the second activity
            ' opened.
            ActivityTitle = ActivityName & " " & CStr(ActivityCount)
            If File.Exists(strSettingsFilePath) Then
                ' True loads only properties, so the default file sets fonts, colors and decoder
                ' options without bringing in words.
                LoadActivitySettings(strSettingsFilePath, True)
            End If
            ' A new quotation is fetched after settings are loaded so the loaded options are in
            ' place first.
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a saved activity file: its file name becomes the title and the whole file is loaded
    ''' with blnLoadSettingsOnly False, including the word list and active word list, before the
    ''' word list views are shown.
    ''' </summary>
    Public Overloads Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ' Path.GetFileName keeps the extension, so the title is the file name exactly as on
            ' disk.
            ActivityTitle = Path.GetFileName(strFilePath)
            ' False makes LoadActivitySettings go on past the settings to read the WordList,
            ' WordListFilePath and ActiveWordList sections.
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            'show the word list form
            ShowWordLists()
            ' The extra ShowWordList call, not made by the other Initiate methods, displays the
            ' word list just loaded from the file.
            ShowWordList()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts an activity from the wizard: the default settings file is loaded in full (False), so
    ''' any word lists saved in it are appended too, then the worksheet title from the wizard
    ''' options is put on the first page header.
    ''' </summary>
    Public Overloads Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strFilePath As String = String.Empty
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & _
                ActivityName.ToLower & ".xml"
            If File.Exists(strFilePath) Then
                ' Unlike Initiate, the title is assigned after loading here; the file is only read
                ' when it exists.
                LoadActivitySettings(strFilePath, False)
            End If
            ActivityTitle = ActivityName & " " & CStr(ActivityCount)
            ' LoadingProperties brackets the header assignment the same way it brackets the
            ' property assignments in LoadActivitySettings.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False
            'get the next quotation
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the selected data file name straight to the display.
    ''' </summary>
    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Produces a page with no activity cells: adds a page, lays out the property grid, applies the
    ''' workspace zoom and draws, restoring the default cursor in Finally even if a step throws.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            ' AddNewPage is called without clearing Pages first, so any pages already present are
            ' kept.
            AddNewPage()
            Me.PropertyGridLayout(Display.PropertyGrid)
            Me.Zoom = MStart.Workspace.AppSettings.Zoom
            ' The base DrawPage renders the pages; it runs after zoom is set so the new zoom
            ' applies.
            MyBase.DrawPage()
            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a saved activity: cells are created for the current working words and their text is
    ''' read back from the saved XML by GetActivityData instead of being generated, so the saved
    ''' coded words and the loaded DecoderKey and DecoderScript are kept. Unlike Generate it does
    ''' not clear Pages first or mark the activity as changed.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            'Show the Work in Progress Indicator
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1
            Me.Zoom = MStart.Workspace.AppSettings.Zoom

            IncrementProgressBar(1)
            Me.PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()
            'Get the working word list, (a subset of the word list included
            'only the selected and active items)
            IncrementProgressBar(1)
            ' GetWorkingWordList is used here where Generate calls UpdateWordList and
            ' LoadWorkingWordList, so the list is not refreshed before use.
            GetWorkingWordList()
            'build the activity data table
            IncrementProgressBar(1)
            ' With no working words, cell building, data loading and layout are all skipped and
            ' only the page itself is drawn.
            If WorkingWordList.Count > 0 Then
                ' Must run before GetActivityData, which finds existing cells and labels by index
                ' rather than creating them.
                BuildActivityDataTable()
                'fill the table with appropriate data including text values
                IncrementProgressBar(1)
                ' Fills question, answer and number text from the file's ActivityData section
                ' instead of creating a new cipher.
                GetActivityData()
                'Get the formatting properties
                IncrementProgressBar(1)
                ' Formatting comes after loading because it derives each label's Text from the
                ' OriginalTextCase that GetActivityData restored.
                GetFormattingProperties()
                'Layout the Activity on the Pages
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            ' Drawn after layout so the page shows the placed cells, the decoder, the clues and
            ' the word bank.
            MyBase.DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            'do a last check for bad words
            IncrementProgressBar(1)
            IncrementProgressBar(1)
            ' The check runs after drawing, so any warning appears over the finished page; it
            ' searches the laid-out page tables, so it needs ActivityLayout to have run.
            Me.BadWordCheck()
            'remove the progress indicator
            IncrementProgressBar(1)
            ' The bar is shown full for a 200 millisecond pause and then reset to 0.
            MStart.Workspace.MyProgressBar.Value = 13
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Finally resets the bar even when a step throws, so it never stays partly filled.
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Makes a fresh activity: clears all pages, updates and loads the working word list, builds
    ''' one cell per word, lets GenerateActivityData create a new cipher that overwrites DecoderKey
    ''' and DecoderScript, then formats, lays out, draws and runs the bad-word check.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            'Show the Work in Progress Indicator
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1
            ' Cleared so the page added next is the only page and ActivityLayout starts counting
            ' pages from it.
            Pages.Clear()
            IncrementProgressBar(1)
            AddNewPage()
            'Update the Word List
            IncrementProgressBar(1)
            ' Updated before loading so the working list reflects the current selections in the
            ' word list.
            Me.UpdateWordList()
            'Get the working word list
            IncrementProgressBar(1)
            Me.LoadWorkingWordList()
            'build the activity data table
            IncrementProgressBar(1)
            ' An empty working list leaves the page blank; the cipher and cells from before are
            ' not replaced.
            If WorkingWordList.Count > 0 Then
                BuildActivityDataTable()
                'fill the table with appropriate data including text values
                IncrementProgressBar(1)
                ' Each run builds a new cipher, so repeating Generate is how a user gets rid of a
                ' bad word found by the check.
                GenerateActivityData()
                'Get the formatting properties
                IncrementProgressBar(1)
                GetFormattingProperties()
                'Layout the Activity on the Pages
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            MyBase.DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            'do a last check for bad words
            IncrementProgressBar(1)
            IncrementProgressBar(1)
            Me.BadWordCheck()
            'remove the progress indicator
            IncrementProgressBar(1)
            ' Marks the activity as changed since the cipher and all cells were regenerated.
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 13
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies formatting and layout to the existing cells without regenerating them, so the
    ''' coded words and the key stay the same while fonts, cases, columns, spacing and visibility
    ''' changes take effect.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            'Show the Work in Progress Indicator
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1
            ' Runs before formatting and layout, which read page 0's work area and add pages as
            ' needed.
            Me.SetupDocument()
            IncrementProgressBar(1)
            'Get the working word list
            If WorkingWordList.Count > 0 Then
                'Get the formatting properties
                GetFormattingProperties()
                IncrementProgressBar(1)
                'Layout the Activity on the Pages
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            ' The page is drawn even when there are no working words, so a refresh of an empty
            ' activity still repaints it.
            MyBase.DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            ' Marks the activity as changed, because display settings that are saved with it may
            ' have changed.
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Advances the workspace progress bar and repaints it; any error from setting the value is
    ''' reported here, so the generation step that called it goes on.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the General.ActivityMaximumWords string as a whole number.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            ' When the text is not a whole number the error is reported and the function falls
            ' through, returning Integer's default of 0.
            Return Integer.Parse(Me.General.ActivityMaximumWords)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Only the exact text Yes in General.Randomized counts; yes, No or any other value returns
    ''' False.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        'Return true if the activity random property is true
        Try
            If General.Randomized = "Yes" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates one empty cell per working word, each with three labels and one answer line; text
    ''' comes later from GenerateActivityData or GetActivityData, and formatting from
    ''' GetFormattingProperties.
    ''' </summary>
    Private Sub BuildActivityDataTable()
    'Builds the Activity Data Table with its labels and lines
        Try
            Dim intRowCounter As Integer = 0
            Dim intCellCounter As Integer
            Dim intNumberOfCells As Integer
            Dim CellTemp As CCell
            Dim LabelTemp As CLabel
            Dim LineTemp As CLine
            'clear Activity Table
            ActivityDataTable.Cells.Clear()
            ' The cell count equals WorkingWordList.Count, which GenerateActivityData relies on
            ' when it walks the cells and ActiveWordList together.
            intNumberOfCells = WorkingWordList.Count
            'add cells to the activity table
            For intCellCounter = 0 To intNumberOfCells - 1
                CellTemp = New CCell
                'add number label
                LabelTemp = New CLabel
                ' Order matters: ActivityLayout writes the row number through Labels(0), and
                ' saving and GetActivityData address the labels by position as Label0, Label1 and
                ' Label2.
                CellTemp.Labels.Add(LabelTemp, "number")
                'add question label
                LabelTemp = New CLabel
                CellTemp.Labels.Add(LabelTemp, "question")
                'add answer label
                LabelTemp = New CLabel
                CellTemp.Labels.Add(LabelTemp, "answer")
                'add line
                LineTemp = New CLine
                ' Each cell has exactly one line, which later code reaches as Lines.Item(0).
                CellTemp.Lines.Add(LineTemp)
                ActivityDataTable.Cells.Add(CellTemp)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies fonts, colors, cases and sizes to every cell's labels and line. Each label's Text is
    ''' derived again from its OriginalTextCase, so changing a case setting takes effect on refresh
    ''' without regenerating the words.
    ''' </summary>
    Public Sub GetFormattingProperties()
        'Sets the formatting properties of the ActivityDataTable and cells
        Dim RowCounter As Integer
        Dim intCellCounter As Integer
        Dim intNumberOfCells As Integer
        Dim CellTemp As CCell
        Dim LabelTemp As CLabel
        Dim LineTemp As CLine
        Dim sngActivityDataTableHeight As Single = 0
        Dim sngCellHeight As Single = 0
        Dim sngStringHeight As Single = 0
        Dim sngLineSpacing As Single = 0
        Try
            'set the width of the activity table
            ActivityDataTable.Width = Pages.Item(0).WorkArea.Width
            ActivityDataTable.Left = Pages.Item(0).WorkArea.Left
            ' One measurement of a sample string gives the height of every label, so all rows are
            ' the same height whatever their text.
            sngStringHeight = MUtilities.GetSingleLineStringHeight("SomeText", _
                General.MyActivityFont)
            ' The line spacing setting is a string converted to Single; text that cannot be
            ' converted throws and skips the rest of the formatting through the handler.
            sngLineSpacing = CSng(General.LineSpacing)
            'set number, question and answer label heights and fonts
            RowCounter = 0
            ' Each cell's height is the text height plus General.LineSpacing, for example 18 + 6
            ' gives 24 units per row; ActivityLayout uses this height to decide when a column or
            ' page is full.
            For Each CellTemp In ActivityDataTable.Cells
                'set cell height
                CellTemp.Height = sngStringHeight + sngLineSpacing
                'set number label
                LabelTemp = CType(CellTemp.Labels.Item("number"), CLabel)
                LabelTemp.DrawInRectangle = False
                LabelTemp.FontColor = Me.General.MyActivityTextColor
                LabelTemp.Font = Me.General.MyActivityFont
                LabelTemp.Height = sngStringHeight
                'set question label
                LabelTemp = CType(CellTemp.Labels.Item("question"), CLabel)
                ' The question holds the coded symbols, so it is recased with the decoder key
                ' case, the same setting AddDecoder applies to the key labels, which keeps the
                ' coded words and the key consistent.
                LabelTemp.Text = MUtilities.GetTextCase(LabelTemp.OriginalTextCase, Decoder.DecoderKeyCase)
                LabelTemp.DrawInRectangle = False
                LabelTemp.FontColor = Me.General.MyActivityTextColor
                LabelTemp.Font = Me.General.MyActivityFont
                LabelTemp.Width = MUtilities.GetStringWidth(LabelTemp.Text, LabelTemp.Font)
                LabelTemp.Height = sngStringHeight
                'set answer label
                LabelTemp = CType(CellTemp.Labels.Item("answer"), CLabel)
                ' The answer is the plain word, recased with the general activity text case.
                LabelTemp.Text = MUtilities.GetTextCase(LabelTemp.OriginalTextCase, Me.General.ActivityTextCase)
                LabelTemp.DrawInRectangle = False
                LabelTemp.FontColor = Me.General.MyAnswerColor
                LabelTemp.Font = Me.General.MyActivityFont
                ' The Answer flag lets Draw skip this label unless answers are being shown.
                LabelTemp.Answer = True
                LabelTemp.Width = MUtilities.GetStringWidth(LabelTemp.Text, LabelTemp.Font)
                LabelTemp.Height = sngStringHeight
                'set answer line properties
                LineTemp = CellTemp.Lines.Item(0)
                ' Line width and color come from the answer line settings, with the width stored
                ' as a string and converted to Single.
                LineTemp.Width = CSng(AnswerLines.AnswerLineWidth)
                LineTemp.Color = AnswerLines.MyAnswerlineColor
                ' The running total adds each cell's string height.
                sngActivityDataTableHeight += sngStringHeight
            Next
            'set the height of the activity table
            ActivityDataTable.Height = sngActivityDataTableHeight
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lays the cells out over one or more pages in one or two columns. The decoder is placed first
    ''' so page 0 starts below it; then pages are counted, columns made and cells placed; then rows
    ''' are numbered, labels and lines are positioned across, and the clues and word bank are added
    ''' after the last rows.
    ''' </summary>
    Private Sub ActivityLayout()
        'lays out the activity on the different pages
        Dim intColumnCounter As Integer
        Dim intNumberOfColumns As Integer
        Dim intNumberOfCells As Integer
        Dim intCounter As Integer
        Dim intTempNumberOfCells As Integer
        Dim CellTemp As CCell
        Dim ColumnTemp As CColumn
        Dim LabelTemp As CLabel
        Dim TableTemp, activityPageTable As CTable
        Dim sngCurrentTableHeight As Single = 0
        Dim sngCurrentY As Single = 0
        Dim sngDeficit As Single = 0
        Dim intNumberOfCellsPerColumn As Integer
        Dim intCurrentCellNumber As Integer
        Dim intCellCount As Integer = 0
        Dim intTempColumnCounter As Integer = 0
        Dim intColumnHeight As Single
        Try
            intCounter = 0
            sngCurrentTableHeight = 0
            sngCurrentY = 0
            intCurrentCellNumber = 0
            intTempNumberOfCells = 0
            intColumnCounter = 0
            intTempColumnCounter = 0
            intCellCount = 0

            'Reset
            ActivityPageTables.Clear()

            'Add Decoder First
            AddDecoder()

            ' AddDecoder must run before this table is sized, because the first page table's top
            ' and height depend on DecoderTable.Height, which is 0 when the decoder is hidden.
            TableTemp = New CTable
            'Make the table the height of the page and the same width
            TableTemp.Height = Pages.Item(0).WorkArea.Height - DecoderTable.Height
            TableTemp.Width = Pages.Item(0).WorkArea.Width
            TableTemp.Left = Pages.Item(0).WorkArea.Left
            ' Only page 0 has the decoder above it; tables for later pages take their area from
            ' AddNewPage.
            TableTemp.Top = Pages.Item(0).WorkArea.Top + DecoderTable.Height
            ActivityPageTables.Add(TableTemp)
            'set how many columns each page has
            intNumberOfColumns = Integer.Parse(General.Columns)

            intNumberOfCells = ActivityDataTable.Cells.Count

            ' Cells per column come from MUtilities.EvenDistribution over the chosen number of
            ' columns; only that many cells are used to work out how many pages are needed.
            intNumberOfCellsPerColumn = MUtilities.EvenDistribution(intNumberOfCells, intNumberOfColumns)

            'calculate the Number of Word Rows that will fit on a page
            sngCurrentTableHeight = ActivityPageTables.Item(0).Height
            ' Walks one column's worth of cells, subtracting each height from the space left. For
            ' example, 837 units and rows 24 high fit 34 rows with 21 units left over, so a column
            ' of 40 cells makes a second page at the 35th cell.
            For intCounter = 0 To intNumberOfCellsPerColumn - 1
                ' Strictly less than: a cell exactly as tall as the space left still fits on the
                ' current page.
                If sngCurrentTableHeight < ActivityDataTable.Cells.Item(intCounter).Height Then
                    'add another page
                    activityPageTable = AddNewPage()
                    TableTemp = New CTable
                    TableTemp.Height = activityPageTable.Height
                    TableTemp.Width = activityPageTable.Width
                    TableTemp.Left = activityPageTable.Left
                    TableTemp.Top = activityPageTable.Top
                    ActivityPageTables.Add(TableTemp)
                    sngCurrentTableHeight = TableTemp.Height
                End If
                ' Subtraction happens after any page break, so the cell that caused the break is
                ' charged to the new page.
                sngCurrentTableHeight = sngCurrentTableHeight - ActivityDataTable.Cells.Item(intCounter).Height
            Next

            'Add the number of columns required for the number of words 
            'on each page
            For Each TableTemp In ActivityPageTables
                ' Every page table gets the same number of columns, each an equal share of the
                ' width.
                For intColumnCounter = 0 To intNumberOfColumns - 1
                    ColumnTemp = New CColumn
                    ColumnTemp.Top = TableTemp.Top
                    ColumnTemp.Width = TableTemp.Width / intNumberOfColumns
                    If intColumnCounter = 0 Then
                        ColumnTemp.Left = TableTemp.Left
                    Else
                        ' Column 0 starts at the table's left edge and any later column starts one
                        ' column width to its right.
                        ColumnTemp.Left = TableTemp.Left + ColumnTemp.Width
                    End If
                    TableTemp.Columns.Add(ColumnTemp)
                Next
            Next

            ' Per-column target for the first page; it is recalculated from the cells still to
            ' place whenever placement moves to a new page.
            intNumberOfCellsPerColumn = MUtilities.EvenDistribution(intNumberOfCells, intNumberOfColumns)
            intTempColumnCounter = 0
            intColumnCounter = 0
            ' intTempColumnCounter indexes page tables here, while intColumnCounter picks the
            ' column within the current page.
            activityPageTable = Me.ActivityPageTables.Item(intTempColumnCounter)
            sngCurrentY = activityPageTable.Top
            sngCurrentTableHeight = activityPageTable.Height
            'Draw the activity data table on the pages
            For Each CellTemp In ActivityDataTable.Cells
                'Check if there is enough space on the current page, if not add another page
                If sngCurrentTableHeight < CellTemp.Height Then
                    'At the end of a column
                    If intColumnCounter = 0 And intNumberOfColumns = 2 Then
                        ' On a two-column page, when the left column runs out of height, placement
                        ' restarts at the top of the right column of the same page.
                        intColumnCounter = 1
                        sngCurrentY = activityPageTable.Top
                        sngCurrentTableHeight = activityPageTable.Height
                    Else
                        'change to next page and columns
                        intTempColumnCounter += 1
                        ' Otherwise placement moves to the next page table and back to column 0,
                        ' and the cells not yet placed are spread over its columns; for example,
                        ' with 70 cells and 60 placed, the next page divides the remaining 10.
                        activityPageTable = Me.ActivityPageTables.Item(intTempColumnCounter)
                        sngCurrentY = activityPageTable.Top
                        sngCurrentTableHeight = activityPageTable.Height
                        intColumnCounter = 0
                        ' intCellCount counts the cells already placed, so the difference is the
                        ' number still to go.
                        intTempNumberOfCells = intNumberOfCells - intCellCount
                        intNumberOfCellsPerColumn = MUtilities.EvenDistribution(intTempNumberOfCells, intNumberOfColumns)
                        intCurrentCellNumber = 0
                    End If
                End If

                ' Each cell is added to the current column with its top and its labels' tops set
                ' to the running y position.
                ColumnTemp = activityPageTable.Columns.Item(intColumnCounter)
                'increment the height of each column as its content height increases
                With ColumnTemp
                    ' Column height grows by each cell's height; the tallest column later becomes
                    ' the page's ActualHeight.
                    .Height += CellTemp.Height
                    CellTemp.Top = sngCurrentY
                    CellTemp.Labels("number").Top = sngCurrentY
                    CellTemp.Labels("question").Top = sngCurrentY
                    CellTemp.Labels("answer").Top = sngCurrentY
                    ' The answer line is drawn at the bottom of the answer label, so the answer
                    ' text sits on it.
                    CellTemp.Lines.Item(0).Y1 = CellTemp.Top + CellTemp.Labels("answer").Height
                    CellTemp.Lines.Item(0).Y2 = CellTemp.Top + CellTemp.Labels("answer").Height
                    .Cells.Add(CellTemp)
                    ' The next cell starts directly below this one, and the space left shrinks by
                    ' the same height.
                    sngCurrentY = CellTemp.Top + CellTemp.Height
                    sngCurrentTableHeight -= CellTemp.Height
                    intCellCount += 1
                    'determine whether to change columns
                    If intNumberOfColumns = 2 Then
                        ' In two-column mode the counter is not reset when placement moves to the
                        ' right column, so the switch by count happens once per page; only a page
                        ' change resets it.
                        intCurrentCellNumber += 1
                        ' For example, with 10 cells and a target of 5, cells 1 to 5 fill the left
                        ' column and cells 6 to 10 the right.
                        If intCurrentCellNumber = intNumberOfCellsPerColumn Then
                            'check if in the left or the right column
                            If intColumnCounter = 0 Then
                                'change to the right column
                                intColumnCounter = 1
                                ' The right column starts again at the page table's top with its
                                ' full height available.
                                sngCurrentY = activityPageTable.Top
                                sngCurrentTableHeight = activityPageTable.Height
                            End If
                        End If
                    End If
                End With
            Next

            For Each activityPageTable In ActivityPageTables
                intColumnHeight = 0
                'Get the highest column then set the table actual height to that bigger height
                For Each ColumnTemp In activityPageTable.Columns
                    If ColumnTemp.Height > intColumnHeight Then
                        intColumnHeight = ColumnTemp.Height
                    End If
                Next
                ' A page's ActualHeight is its tallest column; AddClues places the clues directly
                ' beneath it on the last page.
                activityPageTable.ActualHeight = intColumnHeight
            Next

            'After the Word Rows have been added to the table
            'the Labels have to be numbered
            intCounter = 1
            ' Numbers are given page by page, then left column top to bottom before the right
            ' column, so reading runs down each column; this replaces the number set during
            ' generation with text such as 7. followed by a space.
            For Each activityPageTable In ActivityPageTables
                For Each ColumnTemp In activityPageTable.Columns
                    For Each CellTemp In ColumnTemp.Cells
                        ' Labels(0) is the number label because BuildActivityDataTable adds it
                        ' first.
                        CellTemp.Labels(0).Text = CStr(intCounter) & ". "
                        intCounter += 1
                    Next
                Next
            Next

            ' The number area is as wide as the widest expected label, 100. once there are more
            ' than 99 rows and 99. otherwise, so that shorter numbers line up against the same
            ' right edge.
            If intNumberOfCells > 99 Then
                sngDeficit = MUtilities.GetStringWidth("100.", _
                    General.MyActivityFont)
            Else
                'use "99." to get the minimum possible Deficit
                sngDeficit = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If

            'draw the Number, answer and question labels
            For Each activityPageTable In ActivityPageTables
                For Each ColumnTemp In activityPageTable.Columns
                    For Each CellTemp In ColumnTemp.Cells
                        ' Cells stop 15 units short of the column's width, leaving a gap between
                        ' one column's answer lines and the next column.
                        CellTemp.Width = ColumnTemp.Width - 15
                        CellTemp.Left = ColumnTemp.Left
                        CellTemp.Labels("number").Width = MUtilities.GetStringWidth( _
                            CellTemp.Labels("number").Text, _
                            CellTemp.Labels("number").Font)
                        ' Right-aligns the number: its left edge is the cell's left plus the
                        ' reserved width minus the number's own width. For example, with 20
                        ' reserved and a number 12 wide, the number starts 8 in and the question
                        ' starts 3 units after it, at 23.
                        CellTemp.Labels("number").Left = CellTemp.Left + sngDeficit - _
                            CellTemp.Labels("number").Width
                        CellTemp.Labels("question").Left = CellTemp.Labels("number").Left + _
                            CellTemp.Labels("number").Width + 3
                        ' The answer label and the line both start 2 units past the end of the
                        ' question, so the answer prints on the line.
                        CellTemp.Labels("answer").Left = CellTemp.Labels("question").Left + _
                            CellTemp.Labels("question").Width + 2
                        CellTemp.Lines.Item(0).X1 = CellTemp.Labels("question").Left + _
                            CellTemp.Labels("question").Width + 2
                        ' The line runs to the cell's right edge, so it is longer when the coded
                        ' question is short.
                        CellTemp.Lines.Item(0).X2 = CellTemp.Left + CellTemp.Width

                    Next
                Next
            Next
            'Draw the clues table below the Activity Data Table
            If Me.Clues.CluesVisible = "Yes" Then
                ' Clues are built before the word bank because AddWordBank places the bank under
                ' the last clues table when clues are visible.
                MyClues.Visible = True
                AddClues()
            Else
                MyClues.Visible = False
            End If
            'Draw the word bank table below the Clues or Activity data 
            'table if there is no room on the first page
            If WordBank.WordBankVisible = "Yes" Then
                ' Only the exact text Yes shows the word bank; MyClues.Visible, set above, is what
                ' AddWordBank reads to choose where the bank goes.
                MyWordBank.Visible = True
                AddWordBank()
            Else
                MyWordBank.Visible = False
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the key drawn above the activity: one or two rows of bordered cells, each with a key
    ''' symbol at the top and its script character centered in the lower half, taken in step from
    ''' the comma-separated Decoder.DecoderKey and Decoder.DecoderScript strings.
    ''' </summary>
    Private Sub AddDecoder()
        'Add the Decoder, at top of first page
        Try
            Dim intListCount As Integer = 0
            Dim intCounter As Integer
            Dim strScripts() As String
            Dim strScripts2() As String
            Dim strKey() As String
            Dim strKey2() As String
            Dim strScript As String = String.Empty
            Dim strKey3 As String = String.Empty
            Dim intColumns As Integer = 0
            Dim intCellsPerColumn As Integer = 0
            Dim intLinesAdded As Integer
            Dim intCellCount As Integer
            Dim CellWidth As Single = 0
            Dim CellHeight As Single = 0
            Dim sngTotalCellHeight As Single = 0
            Dim sngTempX As Single = 0
            Dim CellTemp As CCell
            Dim LabelTemp As CLabel
            Dim RowTemp As CRow
            Dim intCellHeight As Integer
            Dim sngStringWidth As Single
            DecoderTable.Rows.Clear()
            ' A hidden decoder leaves a zero-sized table, so later layout subtracts nothing from
            ' page 0 and Draw skips it.
            If Decoder.DecoderVisible = "No" Then
                'clear the table
                DecoderTable.Width = 0
                DecoderTable.Top = 0
                DecoderTable.Left = 0
                DecoderTable.Height = 0
                Return 'table is empty
            End If

            'Make the table the same width as the page
            DecoderTable.Width = Pages.Item(0).WorkArea.Width
            ' The key spans page 0's work area and starts at its top.
            DecoderTable.Top = Pages.Item(0).WorkArea.Top
            DecoderTable.Left = Pages.Item(0).WorkArea.Left

            ' These strings are either the ones GenerateActivityData just saved or the values
            ' loaded from settings; the number of script entries decides how many cells are
            ' filled.
            strScript = Decoder.DecoderScript
            strKey3 = Decoder.DecoderKey
            'Split the scripts into an array
            strScripts2 = Split(strScript, ",")
            ' The split parts are copied into arrays with the same bounds.
            ReDim strScripts(UBound(strScripts2))
            For intCounter = 0 To UBound(strScripts2)
                strScripts(intCounter) = strScripts2(intCounter)
            Next
            'Split the keys into an array
            strKey2 = Split(strKey3, ",")
            ReDim strKey(UBound(strKey2))
            For intCounter = 0 To UBound(strKey2)
                strKey(intCounter) = strKey2(intCounter)
            Next
            ' For example, a 26-letter script saved as A,B,C and so on up to Z splits into 26
            ' entries.
            intListCount = UBound(strScripts) + 1

            ' The width of the letter M in the key font stands in for a cell's size in the checks
            ' that follow.
            sngStringWidth = MUtilities.GetStringWidth("M", _
                Decoder.MyDecoderKeyFont)

            ' If that many M widths exceed the table width, the key is split over two rows,
            ' otherwise it uses one; intColumns counts rows here.
            If intListCount * sngStringWidth > DecoderTable.Width Then
                intColumns = 2
            Else
                intColumns = 1
            End If

            ' Cells per row come from MUtilities.EvenDistribution over the row count.
            intCellsPerColumn = MUtilities.EvenDistribution(intListCount, intColumns)

            ' Each row's cells share the full width. For example, 26 entries with M 10 wide on a
            ' table 200 wide give 260 > 200, so two rows; if EvenDistribution gives 13, each cell
            ' is about 15.4 wide.
            CellWidth = DecoderTable.Width / intCellsPerColumn
            ' Cell height is twice the M width plus 4, 24 for M 10 wide, and the table height is
            ' rows times that plus 15, here 63, which page 0 gives up to the key.
            CellHeight = sngStringWidth * 2 + 4
            intCellHeight = CInt(CellHeight)
            'Calculate the total Table Table Height
            DecoderTable.Height = (intColumns * (intCellHeight)) + 15

            sngTempX = DecoderTable.Left

            ' One row is made per value of intColumns, so the key never has more than two rows.
            For intCounter = 0 To intColumns - 1
                RowTemp = New CRow
                RowTemp.Left = DecoderTable.Left
                RowTemp.Width = DecoderTable.Width
                RowTemp.Height = intCellHeight
                ' The second row sits one cell height below the first.
                If intCounter = 0 Then
                    RowTemp.Top = DecoderTable.Top
                Else
                    RowTemp.Top = DecoderTable.Top + (intCellHeight)
                End If
                DecoderTable.Rows.Add(RowTemp)
            Next
            intCellCount = 0
            sngTotalCellHeight = 0
            'Draw the Empty Cells
            For Each RowTemp In DecoderTable.Rows
                ' sngTotalCellHeight is used as the running x position, starting at the row's left
                ' edge and advancing by one cell width per cell.
                sngTotalCellHeight = RowTemp.Left
                For intCellCount = 0 To intCellsPerColumn - 1
                    CellTemp = New CCell
                    CellTemp.Width = CellWidth
                    CellTemp.Top = RowTemp.Top
                    CellTemp.Height = CellHeight
                    CellTemp.Left = sngTotalCellHeight
                    ' Each key cell has all four border sides switched on; Draw paints them only
                    ' when the cell's Borders.Visible is set.
                    CellTemp.Borders.Left = True
                    CellTemp.Borders.Top = True
                    CellTemp.Borders.Bottom = True
                    CellTemp.Borders.Right = True
                    RowTemp.Cells.Add(CellTemp)
                    sngTotalCellHeight += CellWidth
                Next
            Next

            intLinesAdded = 0
            'Draw the Scripts and Keys
            'Draw the Decoder Script and Key
            For Each RowTemp In DecoderTable.Rows
                For Each CellTemp In RowTemp.Cells
                    LabelTemp = New CLabel
                    LabelTemp.Font = General.MyActivityFont
                    LabelTemp.FontColor = General.MyActivityTextColor
                    LabelTemp.DrawInRectangle = False
                    ' Keys are read with the same running index as scripts, so the key string
                    ' needs at least as many entries as the script string, and cell n pairs key
                    ' entry n with script entry n.
                    LabelTemp.Text = strKey(intLinesAdded)
                    ' The key label gets the decoder key case, the same case
                    ' GetFormattingProperties applies to the coded questions.
                    LabelTemp.Text = MUtilities.GetTextCase(LabelTemp.Text, Decoder.DecoderKeyCase)
                    LabelTemp.Width = MUtilities.GetStringWidth(LabelTemp.Text, LabelTemp.Font)
                    LabelTemp.Height = MUtilities.GetSingleLineStringHeight(LabelTemp.Text, LabelTemp.Font)
                    ' The key label is measured, placed 2 units below the cell's top and centered
                    ' horizontally; Draw paints it from that point, not inside a rectangle.
                    LabelTemp.Top = CellTemp.Top + 2
                    LabelTemp.Left = CellTemp.Left + (CellTemp.Width / 2) - (LabelTemp.Width / 2)
                    CellTemp.Labels.Add(LabelTemp)
                    'add decoder script key
                    LabelTemp = New CLabel
                    ' The script label uses the decoder key font and color, while the key label
                    ' above uses the general activity font.
                    LabelTemp.Font = Decoder.MyDecoderKeyFont
                    LabelTemp.FontColor = Decoder.MyDecoderKeyColor
                    ' The script label fills the lower half of the cell and is drawn inside its
                    ' rectangle, so the centered alignment applies in both directions.
                    LabelTemp.Format.Alignment = StringAlignment.Center
                    LabelTemp.Format.LineAlignment = StringAlignment.Center
                    LabelTemp.DrawInRectangle = True
                    LabelTemp.Text = strScripts(intLinesAdded)
                    ' The script label gets the general activity text case, the case the answer
                    ' labels use.
                    LabelTemp.Text = MUtilities.GetTextCase(LabelTemp.Text, General.ActivityTextCase)
                    LabelTemp.Width = CellTemp.Width
                    LabelTemp.Height = CellTemp.Height / 2
                    ' Half the cell height puts the script label in the lower half of the cell.
                    LabelTemp.Top = CellTemp.Top + LabelTemp.Height
                    LabelTemp.Left = CellTemp.Left
                    CellTemp.Labels.Add(LabelTemp)
                    intLinesAdded += 1
                    ' Stops once every entry is placed; when the rows hold more cells than
                    ' entries, the extra cells keep their borders but get no labels.
                    If intLinesAdded = intListCount Then
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the clues table on the last page, across the work area's width, starting just below
    ''' the tallest column of that page's activity table.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intCounter As Integer = 0
            Dim sngTableX As Single = 0
            Dim sngTableWidth As Single = 0
            Dim sngTableY As Single = 0
            Dim sngTableHeight As Single = 0
            'Get the Width of the Ith Page
            intCounter = Pages.Count - 1
            With Pages.Item(intCounter).WorkArea
                sngTableX = .Left
                sngTableWidth = .Width
                ' ActualHeight is the tallest column, so the clues never overlap either column.
                sngTableY = ActivityPageTables(intCounter).Top + ActivityPageTables(intCounter).ActualHeight

                ' The height passed is the work area height minus the decoder and the rows;
                ' MyClues.Build also receives ActiveWordList and the page index.
                sngTableHeight = .Height - DecoderTable.Height - ActivityPageTables(intCounter).ActualHeight
            End With
            'Draw the Table across the width of the Word Area
            MyClues.Build(Me, ActiveWordList, True, Me.Clues.MyCluesFont, Clues.MyCluesColor, sngTableWidth, _
                sngTableX, sngTableY, sngTableHeight, intCounter)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the word bank below the clues or below the rows on the last page, or at the top of a
    ''' newly added page when the height from MyWordBank.GetRequiredSpace is more than the space
    ''' left.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intCounter As Integer = 0
            Dim WordBankTableX As Single = 0
            Dim WordBankTableWidth As Single = 0
            Dim WordBankTableY As Single = 0
            Dim RequiredHeight As Single = 0
            Dim AvailableSpace As Single = 0
            Dim ActivityDataHeight As Single = 0
            Dim AvailableHeight As Single = 0
            Dim NewPageArea As CTable
            'Get the Width of the Ith Page
            intCounter = Pages.Count - 1
            With Pages.Item(intCounter).WorkArea
                WordBankTableX = .Left
                WordBankTableWidth = .Width
                'calculate the height of the word bank table
                RequiredHeight = MyWordBank.GetRequiredSpace(.Width, WorkingWordList, _
                    WordBank.WordBankTextCase, WordBank.MyWordBankFont, _
                    Integer.Parse(WordBank.WordBankColumns))
                ' Available space starts as the full work area height and is reduced by what is
                ' already on the page.
                AvailableSpace = .Height

                'Calculate the available space for the word bank table
                If MyClues.Visible Then
                    'add the height of each page of the activity table
                    If ActivityPageTables.Count = Pages.Count Then
                        ' Rows count toward used space only when the last page has its own
                        ' activity table; the left column's height stands for them, plus the
                        ' decoder height.
                        ActivityDataHeight = ActivityPageTables.Item(ActivityPageTables.Count - 1).Columns(0).Height + DecoderTable.Height
                    End If
                    ' The last clues table's height plus 20 units of spacing is added to the used
                    ' space.
                    ActivityDataHeight = ActivityDataHeight + MyClues.Tables.Item(MyClues.Tables.Count - 1).ActualHeight + 20
                    ' The bank starts 10 units below the bottom of the last clues table.
                    WordBankTableY = MyClues.Tables.Item(MyClues.Tables.Count - 1).Top + _
                        MyClues.Tables.Item(MyClues.Tables.Count - 1).ActualHeight + 10
                Else
                    ' Without clues, the used space is the left column's height plus the decoder
                    ' height.
                    ActivityDataHeight = ActivityPageTables.Item(ActivityPageTables.Count - 1).Columns(0).Height + DecoderTable.Height
                    WordBankTableY = .Top + ActivityDataHeight + 10
                End If
                ' For example, a work area 900 high with a decoder 63 high and a left column 400
                ' high leaves 437; a word bank needing 500 moves to a new page.
                AvailableHeight = AvailableSpace - ActivityDataHeight

                'Draw the word bank at the top of the next page if it doesn't fit
                If RequiredHeight > AvailableHeight Then
                    ' The new page's index becomes the page the bank is built on, 10 units below
                    ' its area's top.
                    NewPageArea = AddNewPage()
                    intCounter = Pages.Count - 1
                    WordBankTableY = NewPageArea.Top + 10
                End If
                ' Column count and border width are stored as strings and converted here; text
                ' that cannot be converted throws and leaves the bank unbuilt through the handler.
                MyWordBank.Build(WordBankTableX, WordBankTableWidth, WordBankTableY, WorkingWordList, _
                    intCounter, WordBank.WBBorder.MyWordBankBorderColor, _
                    CSng(WordBank.WBBorder.WordBankBorderWidth), _
                    WordBank.WBBorder.WordBankBorderVisible, _
                    WordBank.WordBankTextCase, WordBank.WordBankWordOrder, _
                    WordBank.MyWordBankFont, Integer.Parse(WordBank.WordBankColumns), _
                    WordBank.MyWordBankColor, WordBank.WordBankNumbered)
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new cipher and codes every word: copies the words into ActiveWordList, strips
    ''' separator characters, builds MyDecoder for Decoder.DecoderType, translates each word
    ''' character by character, stores the cipher in DecoderKey and DecoderScript, and writes the
    ''' number, coded question and plain answer into the cells.
    ''' </summary>
    Public Sub GenerateActivityData()
        'fill the Activity Data table with data from the working word list
        Try
            Dim intMaximumWords As Integer 'maximum words the activity allows
            Dim intQuestionCounter As Integer = 0
            Dim intKeyCount, intAnswerCount As Integer
            Dim seperators() As Char
            Dim intArray() As Integer
            Dim DecoderItemTemp As CDecoderItem
            Dim strKey As String
            Dim intCount As Integer
            Dim intCounter As Integer
            Dim RandomTemp As CRandomGenerator
            Dim DataCollectionTemp As CDataCollection
            Dim strModifiedQuestion As String
            Dim strLangScript As String
            Dim strModifiedAnswer As String
            Dim strDecoderKeyKey As String
            Dim strTemp As String
            Dim blnOrdered As Boolean
            intQuestionCounter = 0
            Dim WordTemp As CWordItem
            Dim intNumberOfCells As Integer
            Dim strQuestionTemp As String
            ' RandomTemp fills the index arrays used by the Alphabetic and plain Numeric types.
            RandomTemp = New CRandomGenerator
            DataCollectionTemp = New CDataCollection
            ' ActiveWordList is rebuilt from new items, so coding writes ModifiedWord on copies
            ' rather than on WorkingWordList's items.
            ActiveWordList.Clear()
            For intQuestionCounter = 0 To WorkingWordList.Count - 1
                WordTemp = New CWordItem
                WordTemp.Word = WorkingWordList.Item(intQuestionCounter).Word
                WordTemp.Clue = WorkingWordList.Item(intQuestionCounter).Clue
                ActiveWordList.Add(WordTemp)
            Next
            'include extra characters here
            seperators = New Char() {"-"c, "'"c, "."c, ","c, "’"c, " "c}
            ' Every separator character is removed before coding, so O'Neil-Smith is coded as
            ' ONeilSmith.
            For intQuestionCounter = 0 To ActiveWordList.Count - 1
                strQuestionTemp = ActiveWordList.Item(intQuestionCounter).Word
                'remove seperator characters before codifing
                Do While strQuestionTemp.IndexOfAny(seperators) >= 0
                    strQuestionTemp = strQuestionTemp.Remove(strQuestionTemp.IndexOfAny(seperators), 1)
                Loop
                ActiveWordList.Item(intQuestionCounter).ModifiedWord = strQuestionTemp
            Next

            ' The language script from the application settings is the alphabet; its length sets
            ' how many decoder items are made.
            strLangScript = MStart.Workspace.AppSettings.LangScript
            strKey = String.Empty
            MyDecoder.Clear()
            ' Decoder types are matched by exact text; any other value builds no items, so each
            ' ModifiedWord stays as the stripped word, the key is saved empty and DecoderScript
            ' gets the language script as it is.
            Select Case Decoder.DecoderType
                Case "Alphabetic"
                    ReDim intArray(strLangScript.Length - 1)
                    ' Key character i is paired with the script character at the index
                    ' RandomNumbers put in intArray(i).
                    RandomTemp.RandomNumbers(intArray)
                    'the decoder key will always be lang script
                    For intCounter = 0 To strLangScript.Length - 1
                        'create a new decoder item
                        DecoderItemTemp = New CDecoderItem

                        'set the decodeitem values
                        DecoderItemTemp.DKey = strLangScript.Substring(intCounter, 1)
                        DecoderItemTemp.DScript = strLangScript.Substring(intArray(intCounter), 1)
                        'add the item to the collection
                        MyDecoder.Add(DecoderItemTemp)
                    Next
                    'get the modified names
                    For Each WordTemp In ActiveWordList
                        strQuestionTemp = WordTemp.ModifiedWord
                        strModifiedQuestion = String.Empty
                        'translate the modified answer
                        For intCounter = 0 To strQuestionTemp.Length - 1
                            ' Each word character is matched case-insensitively against the script
                            ' characters and replaced by that item's key; the first match wins,
                            ' and a character with no match adds nothing to the coded word.
                            For Each DecoderItemTemp In MyDecoder
                                If strQuestionTemp.Substring(intCounter, 1).ToLower = DecoderItemTemp.DScript.ToLower Then
                                    strModifiedQuestion += DecoderItemTemp.DKey
                                    Exit For
                                End If
                            Next
                        Next
                        WordTemp.ModifiedWord = strModifiedQuestion
                    Next
                Case "Numeric", "Numeric Ordered"
                    ' Keys are the numbers 1 up to the script length; Numeric Ordered pairs them
                    ' with script characters in alphabet order, plain Numeric with the randomly
                    ' indexed ones.
                    If Decoder.DecoderType = "Numeric Ordered" Then
                        blnOrdered = True
                    End If
                    ReDim intArray(strLangScript.Length - 1)
                    RandomTemp.RandomNumbers(intArray)
                    For intCounter = 0 To strLangScript.Length - 1
                        'create a new decoder item
                        DecoderItemTemp = New CDecoderItem

                        'set the decodeitem values
                        'set the language script character
                        If blnOrdered = True Then
                            DecoderItemTemp.DScript = strLangScript.Substring(intCounter, 1)
                        Else
                            DecoderItemTemp.DScript = strLangScript.Substring(intArray(intCounter), 1)
                        End If
                        DecoderItemTemp.DKey = CStr(intCounter + 1)

                        'add the item to the collection
                        MyDecoder.Add(DecoderItemTemp)
                    Next
                    'get the modified names
                    For Each WordTemp In ActiveWordList
                        strQuestionTemp = WordTemp.ModifiedWord
                        strModifiedQuestion = String.Empty
                        'translate the modified answer
                        For intCounter = 0 To strQuestionTemp.Length - 1
                            ' Coded numbers are joined by hyphens, with none before the first; for
                            ' example, with an ordered A to Z script, CAT becomes 3-1-20.
                            If intCounter = 0 Then
                                For Each DecoderItemTemp In MyDecoder
                                    If strQuestionTemp.Substring(intCounter, 1).ToLower = DecoderItemTemp.DScript.ToLower Then
                                        strModifiedQuestion += DecoderItemTemp.DKey
                                        Exit For
                                    End If
                                Next
                            Else
                                For Each DecoderItemTemp In MyDecoder
                                    If strQuestionTemp.Substring(intCounter, 1).ToLower = DecoderItemTemp.DScript.ToLower Then
                                        strModifiedQuestion += "-" & DecoderItemTemp.DKey
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        WordTemp.ModifiedWord = strModifiedQuestion
                    Next
                Case "Letter Before"
                    'letter before cipher substitutes the letter before the actual letter
                    'get the decoder key
                    For intCounter = 0 To strLangScript.Length - 1
                        'create a new decoder item
                        DecoderItemTemp = New CDecoderItem

                        'set the decodeitem values
                        'set the language script character
                        DecoderItemTemp.DKey = strLangScript.Substring(intCounter, 1)
                        ' Key i is paired with script character i-1, wrapping to the last
                        ' character for i = 0, so a word character is written as the key one place
                        ' after it; with an A to Z script, A becomes B and CAT becomes DBU.
                        If intCounter = 0 Then
                            DecoderItemTemp.DScript = strLangScript.Substring(strLangScript.Length - 1, 1)
                        Else
                            DecoderItemTemp.DScript = strLangScript.Substring(intCounter - 1, 1)
                        End If
                        'add the item to the collection
                        MyDecoder.Add(DecoderItemTemp)
                    Next
                    'get the modified answers
                    For Each WordTemp In ActiveWordList
                        strQuestionTemp = WordTemp.ModifiedWord
                        strModifiedQuestion = String.Empty
                        'translate the modified answer
                        For intCounter = 0 To strQuestionTemp.Length - 1
                            For Each DecoderItemTemp In MyDecoder
                                If strQuestionTemp.Substring(intCounter, 1).ToLower = DecoderItemTemp.DScript.ToLower Then
                                    strModifiedQuestion += DecoderItemTemp.DKey
                                    Exit For
                                End If
                            Next
                        Next
                        WordTemp.ModifiedWord = strModifiedQuestion
                    Next
                Case "Letter After"
                    'letter after cipher translates the next letter for each letter in the
                    'lang script..so U after T
                    'get the decoder key
                    For intCounter = 0 To strLangScript.Length - 1
                        'create a new decoder item
                        DecoderItemTemp = New CDecoderItem

                        'set the decodeitem values
                        'set the language script character
                        DecoderItemTemp.DKey = strLangScript.Substring(intCounter, 1)
                        ' Key i is paired with script character i+1, wrapping to the first for the
                        ' last key, so a word character is written as the one before it; with an A
                        ' to Z script, A becomes Z and CAT becomes BZS.
                        If intCounter = strLangScript.Length - 1 Then
                            DecoderItemTemp.DScript = strLangScript.Substring(0, 1)
                        Else
                            DecoderItemTemp.DScript = strLangScript.Substring(intCounter + 1, 1)
                        End If
                        'add the item to the collection
                        MyDecoder.Add(DecoderItemTemp)
                    Next
                    'get the modified answers
                    For Each WordTemp In ActiveWordList
                        strQuestionTemp = WordTemp.ModifiedWord
                        strModifiedQuestion = String.Empty
                        'translate the modified answer
                        For intCounter = 0 To strQuestionTemp.Length - 1
                            For Each DecoderItemTemp In MyDecoder
                                If strQuestionTemp.Substring(intCounter, 1).ToLower = DecoderItemTemp.DScript.ToLower Then
                                    strModifiedQuestion += DecoderItemTemp.DKey
                                    Exit For
                                End If
                            Next
                        Next
                        WordTemp.ModifiedWord = strModifiedQuestion
                    Next
            End Select
            'save decoder
            For intCounter = 0 To MyDecoder.Count - 1
                ' Keys and script characters are saved as comma-separated lists in decoder order;
                ' AddDecoder splits them again and BadWordCheck searches them with the commas
                ' removed. strLangScript is reused to build the script list.
                If intCounter = 0 Then
                    strKey = MyDecoder.Item(intCounter).DKey
                    strLangScript = MyDecoder.Item(intCounter).DScript
                Else
                    strKey &= "," & MyDecoder.Item(intCounter).DKey
                    strLangScript &= "," & MyDecoder.Item(intCounter).DScript
                End If
            Next
            ' Saving into the Decoder group keeps the cipher with the activity's settings, so a
            ' later save and load restores the same key.
            Decoder.DecoderKey = strKey
            Decoder.DecoderScript = strLangScript
            'save modified questions and answers
            intQuestionCounter = 0
            ' Cells and ActiveWordList are walked in step, both holding one entry per working
            ' word, and the loop stops once every word is written.
            For Each CellTemp As CCell In ActivityDataTable.Cells
                ' 1. Number of Question Cell ( Before the Lines)
                CellTemp.Labels("number").Text = CStr(intQuestionCounter + 1) & "."
                strModifiedQuestion = ActiveWordList(intQuestionCounter).ModifiedWord
                CellTemp.Labels("question").Text = ActiveWordList(intQuestionCounter).ModifiedWord
                ' OriginalTextCase keeps the uncased text so GetFormattingProperties can recase
                ' Text for display.
                CellTemp.Labels("question").OriginalTextCase = ActiveWordList(intQuestionCounter).ModifiedWord
                ' The answer label gets the original word, separators included, not the stripped
                ' form that was coded.
                CellTemp.Labels("answer").Text = ActiveWordList(intQuestionCounter).Word
                CellTemp.Labels("answer").OriginalTextCase = ActiveWordList(intQuestionCounter).Word

                intQuestionCounter += 1
                ' Stopping here keeps the index from passing the end of ActiveWordList.
                If intQuestionCounter = ActiveWordList.Count Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counts matches of each bad-word list entry in the coded question labels and in the decoder
    ''' key and script strings, each searched forward and reversed, then shows one warning with the
    ''' total.
    ''' </summary>
    Public Overrides Sub BadWordCheck()
        'Checks for bad words and warns the user if any are found
        Dim strBadWordCrypt As String
        Dim strBadWordRet As String
        Dim intBadWordCount As Integer = 0
        Dim ActivityCluesPageCount As Integer
        Dim intCount As Integer = 0
        Try
            ' Only the exact text No turns the check off; any other value runs it.
            If BadWordChecker.BadWordCheck = "No" Then
                'don't check for bad words
                Exit Sub
            End If

            strBadWordCrypt = String.Empty
            intBadWordCount = 0
            intCount = 0
            'Loop through the Bad Word List
            For Each WordTemp As CWordItem In MStart.Workspace.AppSettings.BadWordList
                intCount = 0
                If Not (WordTemp.Word.Trim = String.Empty) Then
                    ' The SimpleCrypt result of the list entry is used as a case-insensitive
                    ' regular-expression pattern; blank entries are skipped.
                    strBadWordCrypt = MUtilities.SimpleCrypt(WordTemp.Word)
                    'check for badword in all activity tables
                    For Each activityPageTable As CTable In ActivityPageTables
                        For Each ColumnTemp As CColumn In activityPageTable.Columns
                            For Each CellTemp As CCell In ColumnTemp.Cells
                                'only check the question labels
                                strBadWordRet = CellTemp.Labels.Item("question").Text
                                ' Only the question labels on laid-out pages are searched. Each
                                ' direction that matches adds 1, so a word found both forward and
                                ' reversed in one label counts twice.
                                If Not (strBadWordRet.Trim = String.Empty) Then
                                    'Regex search regulat
                                    If Regex.IsMatch(strBadWordRet, strBadWordCrypt, RegexOptions.IgnoreCase) Then
                                        'Bad Word Found. Increment Bad WordCount. No need to search further..
                                        intBadWordCount += 1
                                    End If
                                    'Regex search reverse direction placement is after the CrType
                                    strBadWordRet = MUtilities.ReverseString(strBadWordRet)
                                    ' The reversed text catches bad words that read backwards in
                                    ' the coded string.
                                    If Regex.IsMatch(strBadWordRet, strBadWordCrypt, RegexOptions.IgnoreCase) Then
                                        'Bad Word Found. Increment Bad WordCount. No need to search further..
                                        intBadWordCount += 1
                                    End If
                                End If
                            Next
                        Next
                    Next
                End If
            Next

            ' The key is checked as one string so a bad word can be found across neighboring key
            ' entries.
            If Not Decoder.DecoderKey.Trim = String.Empty Then
                ' Commas are removed so a match can span adjacent entries.
                strBadWordRet = Decoder.DecoderKey.Replace(",", "")
                'Loop through the Bad Word List
                For Each WordTemp As CWordItem In MStart.Workspace.AppSettings.BadWordList
                    If Not (WordTemp.Word.Trim = String.Empty) Then
                        strBadWordCrypt = MUtilities.SimpleCrypt(WordTemp.Word)
                        'Regex search regulat
                        If Regex.IsMatch(strBadWordRet, strBadWordCrypt, RegexOptions.IgnoreCase) Then
                            'Bad Word Found. Increment Bad WordCount. No need to search further..
                            intBadWordCount += 1
                        End If
                        'Regex search reverse direction placement is after the CrType
                        strBadWordRet = MUtilities.ReverseString(strBadWordRet)
                        ' strBadWordRet is reversed in place and not restored, so it flips on each
                        ' pass through the list; every pass still tests it both ways, so each
                        ' entry is checked forward and backward.
                        If Regex.IsMatch(strBadWordRet, strBadWordCrypt, RegexOptions.IgnoreCase) Then
                            'Bad Word Found. Increment Bad WordCount. No need to search further..
                            intBadWordCount += 1
                        End If
                    End If
                Next
            End If

            ' The script list is checked the same way as the key.
            If Not Decoder.DecoderScript.Trim = String.Empty Then
                strBadWordRet = Decoder.DecoderScript.Replace(",", "")
                'Loop through the Bad Word List
                For Each WordTemp As CWordItem In MStart.Workspace.AppSettings.BadWordList
                    If Not (WordTemp.Word.Trim = String.Empty) Then
                        strBadWordCrypt = MUtilities.SimpleCrypt(WordTemp.Word)
                        'Regex search regulat
                        If Regex.IsMatch(strBadWordRet, strBadWordCrypt, RegexOptions.IgnoreCase) Then
                            'Bad Word Found. Increment Bad WordCount. No need to search further..
                            intBadWordCount += 1
                        End If
                        'Regex search reverse direction placement is after the CrType
                        strBadWordRet = MUtilities.ReverseString(strBadWordRet)
                        If Regex.IsMatch(strBadWordRet, strBadWordCrypt, RegexOptions.IgnoreCase) Then
                            'Bad Word Found. Increment Bad WordCount. No need to search further..
                            intBadWordCount += 1
                        End If
                    End If
                Next
            End If

            ' The count is put before the message, and singular or plural wording is chosen for
            ' one match versus more.
            If intBadWordCount > 0 Then
                Dim strMessage As String
                If intBadWordCount = 1 Then
                    strMessage = " bad word found in activity. Generate" & vbNewLine & _
                        "again to remove the bad word. Also check that the bad" & vbNewLine & _
                    "word is not part of any of your list words either forward " & vbNewLine & _
                    "or reverse."
                Else
                    strMessage = " bad words found in activity. Generate" & vbNewLine & _
                        "again to remove the bad words. Also check that the bad" & vbNewLine & _
                    "words are not parts of any of your list words either forward " & vbNewLine & _
                    "or reverse."
                End If

                ' The warning uses the workspace's application name as its caption.
                MessageBox.Show(CStr(intBadWordCount) & strMessage, _
                    MStart.Workspace.ApplicationName, MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a saved decoding XML file: common settings first, then each Name, Type and Value
    ''' triple under ActivitySettings onto the property groups and, unless blnLoadSettingsOnly is
    ''' True, the word list, word list file path and active word list.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            'loads the vocabulary settings file, 
            'if blnLoadSettingsOnly equals true then it'll load only the General Settings, DecoderKey Settings, 
            'if blnLoadSettingsOnly equals false then it'll load all other settings file
            'General Settings 
            'Open the xml settings file containing the settings
            Dim CollectionTemp As CDataCollection
            Dim colWordList As CDataCollection
            Dim colClues As CDataCollection
            Dim ItemTemp As CDataItem
            Dim xmlPath As XPathDocument
            Dim xmlnav As XPathNavigator
            Dim xmliter, xmlmid, xmlkid, xmlpare, xmlca As XPathNodeIterator
            Dim ItemName As String
            Dim WordTemp As CWordItem
            Dim success As Boolean = False
            'load the properties from .lay file
            LoadCommonActivitySettings(strFilePath)

            ' The base class loads the common settings before this file is parsed, so they apply
            ' even if the parse below fails.
            CollectionTemp = New CDataCollection
            colWordList = New CDataCollection
            colClues = New CDataCollection
            'open the xml settings file
            Try
                ' DTD processing is prohibited and no resolver is set, so the reader does not
                ' process a DTD or fetch anything outside the file.
                Dim xmlSettings As New XmlReaderSettings
                xmlSettings.DtdProcessing = DtdProcessing.Prohibit
                xmlSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, xmlSettings)
                    xmlPath = New XPathDocument(objReader)
                End Using
            Catch ex As Exception
                ' If the file cannot be read as XML the method returns without a message, keeping
                ' the properties already set.
                Exit Sub
            End Try
            'create an XPath navigator
            xmlnav = xmlPath.CreateNavigator()
            'get Activity settings (Activity specific)
            xmliter = xmlnav.SelectDescendants("ActivitySettings", _
            "Schoolhouse Technologies", True)
            ' Only the first ActivitySettings element in the given namespace is read.
            xmliter.MoveNext()

            'get immediate children
            xmlmid = xmliter.Current.SelectChildren(XPathNodeType.Element)
            ' Triples are collected from up to three element levels below each setting; a Name
            ' element starts a new item, Type fills it, and Value completes it and adds it to the
            ' list.
            While xmlmid.MoveNext()
                'get next immediate class children cca=1
                xmlca = xmlmid.Current.SelectChildren(XPathNodeType.Element)
                While xmlca.MoveNext()
                    ' Each level repeats the same Name, Type and Value handling, so a property
                    ' found at any of the three depths is collected the same way.
                    ItemName = xmlca.Current.Name
                    If ItemName = "Name" Then
                        ItemTemp = New CDataItem
                        ItemTemp.ItemA = xmlca.Current.Value
                    ElseIf ItemName = "Type" Then
                        'set the value
                        ItemTemp.ItemB = xmlca.Current.Value
                    ElseIf ItemName = "Value" Then
                        ItemTemp.ItemC = xmlca.Current.Value
                        'add property to the collection
                        CollectionTemp.Add(ItemTemp)
                    End If
                    'get next immediate class children kid=2
                    xmlkid = xmlca.Current.SelectChildren(XPathNodeType.Element)
                    ' The next level is searched for every child, including the Name, Type and
                    ' Value elements themselves.
                    While xmlkid.MoveNext()
                        ItemName = xmlkid.Current.Name
                        If ItemName = "Name" Then
                            ItemTemp = New CDataItem
                            ItemTemp.ItemA = xmlkid.Current.Value
                        ElseIf ItemName = "Type" Then
                            'set the value
                            ItemTemp.ItemB = xmlkid.Current.Value
                        ElseIf ItemName = "Value" Then
                            ItemTemp.ItemC = xmlkid.Current.Value
                            CollectionTemp.Add(ItemTemp)
                        End If
                        'get next immediate class children grandkid=3
                        xmlpare = xmlkid.Current.SelectChildren(XPathNodeType.Element)
                        ' The third level is the deepest read; anything nested further is not
                        ' collected.
                        While xmlpare.MoveNext()
                            ItemName = xmlpare.Current.Name
                            If ItemName = "Name" Then
                                ItemTemp = New CDataItem
                                ItemTemp.ItemA = xmlpare.Current.Value
                            ElseIf ItemName = "Type" Then
                                'set the value
                                ItemTemp.ItemB = xmlpare.Current.Value
                            ElseIf ItemName = "Value" Then
                                ItemTemp.ItemC = xmlpare.Current.Value
                                CollectionTemp.Add(ItemTemp)
                            End If
                        End While ' grandkids
                    End While 'kids
                End While ' immediate class children class = 1 
            End While

            'Load the Activity Settings
            LoadingProperties = True
            ' Properties are matched by Name only, whatever level they came from; unknown names
            ' are ignored, and each assignment has its own empty catch, so a bad value skips just
            ' that property.
            With Me
                For Each ItemTemp In CollectionTemp
                    Select Case ItemTemp.ItemA
                        Case "ActivityTextColor"
                            Try
                                ' Colors and fonts pass through MUtilities.GetShortColorString and
                                ' GetShortFontString before being assigned.
                                .General.ActivityTextColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "ActivityFont"
                            Try
                                .General.ActivityFont = MUtilities.GetShortFontString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "ActivityTextCase"
                            Try
                                .General.ActivityTextCase = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "ActivityMaximumWords"
                            Try
                                .General.ActivityMaximumWords = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "AnswerColor"
                            Try
                                .General.AnswerColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "Columns"
                            Try
                                .General.Columns = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "LineSpacing"
                            Try
                                .General.LineSpacing = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "Randomized"
                            Try
                                .General.Randomized = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "AnswerLineColor"
                            Try
                                .AnswerLines.AnswerLineColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "AnswerLineWidth"
                            Try
                                .AnswerLines.AnswerLineWidth = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try

                        Case "DecoderVisible"
                            Try
                                .Decoder.DecoderVisible = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "DecoderKeyFont"
                            Try
                                .Decoder.DecoderKeyFont = MUtilities.GetShortFontString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "DecoderKeyColor"
                            Try
                                .Decoder.DecoderKeyColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "DecoderKeyCase"
                            Try
                                .Decoder.DecoderKeyCase = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try

                        Case "DecoderType"
                            Try
                                .Decoder.DecoderType = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "DecoderScript"
                            Try
                                .Decoder.DecoderScript = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        ' DecoderScript and DecoderKey restore the saved cipher that AddDecoder
                        ' draws and that GenerateFromFile keeps.
                        Case "DecoderKey"
                            Try
                                .Decoder.DecoderKey = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try

                        ' The bad-word switch is restored with the other settings, so a saved
                        ' activity keeps its check setting.
                        Case "BadWordCheck"
                            Try
                                .BadWordChecker.BadWordCheck = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "CluesVisible"
                            Try
                                .Clues.CluesVisible = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "CluesColor"
                            Try
                                .Clues.CluesColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "CluesFont"
                            Try
                                .Clues.CluesFont = MUtilities.GetShortFontString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "WordBankFont"
                            Try
                                .WordBank.WordBankFont = MUtilities.GetShortFontString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "WordBankColor"
                            Try
                                .WordBank.WordBankColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "WordBankVisible"
                            Try
                                .WordBank.WordBankVisible = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "WordBankNumbered"
                            Try
                                .WordBank.WordBankNumbered = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "WordBankTextCase"
                            Try
                                .WordBank.WordBankTextCase = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "WordBankWordOrder"
                            Try
                                .WordBank.WordBankWordOrder = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "WordBankBorderVisible"
                            Try
                                .WordBank.WBBorder.WordBankBorderVisible = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "WordBankBorderColor"
                            Try
                                .WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(ItemTemp.ItemC)
                            Catch ex As Exception
                            End Try
                        Case "WordBankBorderWidth"
                            Try
                                .WordBank.WBBorder.WordBankBorderWidth = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case "WordBankColumns"
                            Try
                                .WordBank.WordBankColumns = ItemTemp.ItemC
                            Catch ex As Exception
                            End Try
                        Case Else
                    End Select
                Next
            End With
            ' LoadingProperties is cleared before the word lists are read; only the property
            ' assignments above are bracketed by it.
            LoadingProperties = False
            ' With blnLoadSettingsOnly True, as Initiate passes, the word lists are not touched.
            If blnLoadSettingsOnly = True Then Exit Sub
            'load the word list
            xmliter = xmlnav.SelectDescendants("WordList", _
                "Schoolhouse Technologies", True)
            ' Each Item's Word, Clue, Selected, Active, Placed and WordNumber are read and the
            ' item is appended to WordList, which is not cleared here.
            xmliter.MoveNext()
            xmlmid = xmliter.Current.SelectChildren(XPathNodeType.Element)
            While xmlmid.MoveNext()
                WordTemp = New CWordItem
                xmlkid = xmlmid.Current.SelectChildren(XPathNodeType.Element)
                While xmlkid.MoveNext()
                    ItemName = xmlkid.Current.Name
                    If ItemName = "Word" Then
                        WordTemp.Word = xmlkid.Current.Value
                    ElseIf ItemName = "Clue" Then
                        WordTemp.Clue = xmlkid.Current.Value
                    ElseIf ItemName = "Selected" Then
                        ' Boolean.Parse accepts True or False in any letter case; any other text
                        ' throws and ends the load through the outer handler.
                        WordTemp.Selected = Boolean.Parse(xmlkid.Current.Value)
                    ElseIf ItemName = "Active" Then
                        WordTemp.Active = Boolean.Parse(xmlkid.Current.Value)
                    ElseIf ItemName = "Placed" Then
                        WordTemp.Placed = Boolean.Parse(xmlkid.Current.Value)
                    ElseIf ItemName = "WordNumber" Then
                        WordTemp.WordNumber = CInt(xmlkid.Current.Value)
                    End If
                End While
                ' An item is added even when some of its fields are missing, keeping the values a
                ' new CWordItem starts with.
                WordList.Add(WordTemp)
            End While

            'get the wordlist file path
            xmliter = xmlnav.SelectDescendants("WordListFilePath", _
                "Schoolhouse Technologies", True)
            ' Only a FilePath child is read from the WordListFilePath section.
            xmliter.MoveNext()
            xmlmid = xmliter.Current.SelectChildren(XPathNodeType.Element)
            While xmlmid.MoveNext()
                ItemName = xmlmid.Current.Name
                If ItemName = "FilePath" Then
                    ' The word list file path is set without checking that the file exists.
                    Me.WordListFilePath = xmlmid.Current.Value
                End If
            End While
            'get the activeword list
            xmliter = xmlnav.SelectDescendants("ActiveWordList", _
                "Schoolhouse Technologies", True)
            ' ActiveWordList gets words and clues only; ModifiedWord is not saved, so the coded
            ' text comes back through the question labels that GetActivityData reads.
            xmliter.MoveNext()
            xmlmid = xmliter.Current.SelectChildren(XPathNodeType.Element)
            While xmlmid.MoveNext()
                WordTemp = New CWordItem
                xmlkid = xmlmid.Current.SelectChildren(XPathNodeType.Element)
                While xmlkid.MoveNext()
                    ItemName = xmlkid.Current.Name
                    If ItemName = "Word" Then
                        WordTemp.Word = xmlkid.Current.Value
                    ElseIf ItemName = "Clue" Then
                        WordTemp.Clue = xmlkid.Current.Value
                    End If
                End While
                ActiveWordList.Add(WordTemp)
            End While
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the text of existing cells from the ActivityData section of the activity's own file,
    ''' or of the default settings file when no activity file path is set.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim strFilePath As String
            ' A new, unsaved activity has an empty path, so the default file in the application
            ' data folder is used.
            If ActivityFilePath = String.Empty Then
                strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & _
                ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If

            ' When no file exists the cells keep the empty text BuildActivityDataTable gave them.
            If File.Exists(strFilePath) Then
                Dim xmlPath As XPathDocument
                Dim xmlnav As XPathNavigator
                Dim xmliter, xmlmid, xmlkid As XPathNodeIterator
                Dim ItemName As String
                Dim CellTemp As CCell
                Dim LabelTemp As CLabel

                'open the xml settings file
                Try
                    Dim xmlSettings As New XmlReaderSettings
                    xmlSettings.DtdProcessing = DtdProcessing.Prohibit
                    xmlSettings.XmlResolver = Nothing
                    Using objReader As XmlReader = XmlReader.Create(strFilePath, xmlSettings)
                        xmlPath = New XPathDocument(objReader)
                    End Using
                Catch ex As Exception
                    ' If the file cannot be parsed the cells also keep their empty text.
                    Exit Sub
                End Try
                'create an XPath navigator
                xmlnav = xmlPath.CreateNavigator()
                'get row properties for Activity data
                xmliter = xmlnav.SelectDescendants("ActivityData", _
                    "Schoolhouse Technologies", True)
                ' Only the first ActivityData section is read.
                xmliter.MoveNext()
                'get children of cell
                xmlmid = xmliter.Current.SelectChildren(XPathNodeType.Element)
                While xmlmid.MoveNext()
                    ItemName = xmlmid.Current.Name.ToString

                    ' Element names carry the index: Substring(4) drops the Cell prefix, so Cell12
                    ' selects cell 12; the cells must already exist from BuildActivityDataTable.
                    CellTemp = Me.ActivityDataTable.Cells.Item(CInt(ItemName.Substring(4)))
                    'get label property for each label in the cell
                    xmlkid = xmlmid.Current.SelectChildren(XPathNodeType.Element)
                    While xmlkid.MoveNext()
                        'get cell labels from activity
                        ItemName = xmlkid.Current.Name.ToString
                        ' Substring(5) drops the Label prefix, so Label2 selects the answer label
                        ' by the order BuildActivityDataTable added it.
                        LabelTemp = CellTemp.Labels.Item(CInt(ItemName.Substring(5)))
                        Dim xmlca As XPathNodeIterator = xmlkid.Current.SelectChildren(XPathNodeType.Element)
                        While xmlca.MoveNext()
                            ItemName = xmlca.Current.Name
                            'get label properties for label
                            If ItemName = "Text" Then
                                LabelTemp.Text = xmlca.Current.Value
                            ElseIf ItemName = "Original" Then
                                LabelTemp.OriginalTextCase = xmlca.Current.Value
                            ElseIf ItemName = "State" Then
                                ' State holds the Blank.ToString value written on save.
                                LabelTemp.Blank = MUtilities.GetBooleanFromString(xmlca.Current.Value)
                            End If
                        End While
                    End While
                End While
                ' Both references are released once all cells are read.
                xmlPath = Nothing
                xmlnav = Nothing
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the activity's part of the XML file: each public property of this object through
    ''' reflection, then, unless blnSaveSettingsOnly is True, the cell texts, word list, word list
    ''' file path and active word list, in the layout LoadActivitySettings and GetActivityData read
    ''' back.
    ''' </summary>
    Public Overloads Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            'saves the activity specific settings
            'Save the General Settings
            Dim Properties() As PropertyInfo
            ' GetProperties on the runtime type also returns inherited public properties, so they
            ' are written too.
            Properties = Me.GetType.GetProperties()
            Dim CellLabelCounter As Integer = 0
            Dim CellCounter As Integer = 0
            Dim CellTemp As CCell
            Dim LabelTemp As CLabel
            Dim NewColor As Color
            ' Everything up to the matching end element is what LoadActivitySettings walks as
            ' ActivitySettings.
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            'save the decoding properties
            For Each propTemp As PropertyInfo In Properties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", propTemp.Name)
                objXMLTextWriter.WriteElementString("Type", propTemp.PropertyType.Name)
                ' Font and Color properties get no Value element; the six property groups are
                ' written by their own savers, and any other property writes its value's ToString.
                Select Case propTemp.PropertyType.Name
                    Case "Font", "Color"
                    Case "CDecodingProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.General)
                    Case "CAnswerLineProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.AnswerLines)
                    Case "CDecoderProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Decoder)
                    Case "CBadWordCheckProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.BadWordChecker)
                    Case "CCluesPropertiesA"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Clues)
                    Case "CWordBankPropertiesA"
                        Me.WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        ' Simple properties write their value as text under Value, the element the
                        ' loader reads as ItemC.
                        objXMLTextWriter.WriteElementString("Value", propTemp.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            ' With blnSaveSettingsOnly True, only the settings section is written, which is what
            ' Initiate loads back from the default file.
            If blnSaveSettingsOnly Then
                Exit Sub
            End If
            CellCounter = 0
            CellLabelCounter = 0
            'Save the Activity Data
            objXMLTextWriter.WriteStartElement("ActivityData")
            CellCounter = 0
            ' Cells are written as Cell0, Cell1 and onwards and labels as Label0 to Label2 by
            ' position, each with Text, Original and State; GetActivityData parses these indexes
            ' back.
            For Each CellTemp In Me.ActivityDataTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & CStr(CellCounter))
                CellCounter += 1
                CellLabelCounter = 0
                For Each LabelTemp In CellTemp.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(CellLabelCounter))
                    objXMLTextWriter.WriteElementString("Text", LabelTemp.Text)
                    objXMLTextWriter.WriteElementString("Original", LabelTemp.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", LabelTemp.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    CellLabelCounter += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            objXMLTextWriter.WriteStartElement("WordList")
            Dim WordTemp As CWordItem
            ' Words are written with their Selected, Active, Placed and WordNumber values, which
            ' LoadActivitySettings restores with the same element names.
            For Each WordTemp In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", WordTemp.Word)
                objXMLTextWriter.WriteElementString("Clue", WordTemp.Clue)
                objXMLTextWriter.WriteElementString("Selected", WordTemp.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", WordTemp.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", WordTemp.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", WordTemp.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            'save the wordlist file path
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            ' The path is written even when empty.
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("ActiveWordList")
            ' Only Word and Clue are written per active word, matching what LoadActivitySettings
            ' reads back.
            For Each WordTemp In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", WordTemp.Word)
                objXMLTextWriter.WriteElementString("Clue", WordTemp.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' A disk-full error is recognized by its message text and rethrown; any other error is
            ' reported here and not passed on.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw 'throw the error to the calling method in Properties Form
            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws one page: the clues and word bank for that page first, then, when the page has an
    ''' activity table, each cell's labels and lines scaled by sngZoom and shifted by the offsets,
    ''' and on page 0 the decoder key.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            ' The clues table and word bank receive the page number and draw whatever they hold
            ' for that page.
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            ' Clues and word bank can be on pages past the activity tables, so they are drawn
            ' before this early exit.
            If intPageNumber > ActivityPageTables.Count - 1 Then
                Exit Sub
            End If

            Dim sngPenWidth As Single
            Dim sngMarginX As Single
            Dim sngX1 As Single
            Dim sngX2 As Single
            Dim sngY1 As Single
            Dim sngY2 As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            Dim BorderPen As Pen
            Dim TempFont As Font
            Dim TempBrush As SolidBrush
            Dim CellTemp As CCell
            Dim ColumnTemp As CColumn
            Dim LabelTemp As CLabel
            Dim LineTemp As CLine
            Dim RowTemp As CRow = Nothing
            Dim RectTemp As RectangleF
            Dim CurrentRow As Integer = 0
            Dim RectTemp2 As RectangleF
            MUtilities.CatchFontError()
            ' The page number indexes ActivityPageTables directly, which works because the tables
            ' are added one per page in page order.
            Dim TableTemp As CTable = ActivityPageTables.Item(intPageNumber)
            'draw the activity data table
            For Each ColumnTemp In TableTemp.Columns
                With ColumnTemp
                    For Each CellTemp In .Cells
                        With CellTemp
                            sngX1 = .Left * sngZoom - intLeftOffSet
                            sngY1 = .Top * sngZoom - intTopOffSet
                            sngWidth = .Width * sngZoom
                            sngHeight = .Height * sngZoom
                            'draw labels
                            For Each LabelTemp In CellTemp.Labels
                                ' Answer labels are skipped unless the global ShowAnswers flag is
                                ' on, so the same page prints with or without answers.
                                If LabelTemp.Answer And MGlobalVariables.[Global].ShowAnswers = False Then
                                    Continue For
                                End If
                                ' Screen position is page units times zoom minus the scroll
                                ' offset; for example, a label at left 150 with zoom 1.5 and left
                                ' offset 30 is drawn at x 195.
                                sngX1 = LabelTemp.Left * sngZoom - intLeftOffSet
                                sngY1 = LabelTemp.Top * sngZoom - intTopOffSet
                                sngWidth = LabelTemp.Width * sngZoom
                                sngHeight = LabelTemp.Height * sngZoom
                                RectTemp2 = New RectangleF(sngX1, sngY1, sngWidth, sngHeight)
                                RectTemp = RectTemp2
                                ' A font scaled by the zoom is made and disposed for each label,
                                ' along with its brush.
                                TempFont = New Font(LabelTemp.Font.Name, LabelTemp.Font.Size * sngZoom, LabelTemp.Font.Style)
                                objStringFormat.LineAlignment = LabelTemp.Format.LineAlignment
                                objStringFormat.Alignment = LabelTemp.Format.Alignment
                                TempBrush = New SolidBrush(LabelTemp.FontColor)
                                ' Labels marked DrawInRectangle are drawn inside their rectangle
                                ' so the alignment applies; the others are drawn from their
                                ' top-left point.
                                If LabelTemp.DrawInRectangle Then
                                    objGraphics.DrawString(LabelTemp.Text, TempFont, TempBrush, RectTemp, objStringFormat)
                                Else
                                    objGraphics.DrawString(LabelTemp.Text, TempFont, TempBrush, sngX1, sngY1, objStringFormat)
                                End If
                                TempFont.Dispose()
                                TempBrush.Dispose()
                            Next

                            For Each LineTemp In CellTemp.Lines
                                ' Only visible lines are drawn, with the pen width scaled by the
                                ' zoom.
                                If LineTemp.Visible Then
                                    sngPenWidth = LineTemp.Width * sngZoom
                                    sngX1 = LineTemp.X1 * sngZoom - intLeftOffSet
                                    sngX2 = LineTemp.X2 * sngZoom - intLeftOffSet
                                    sngY1 = LineTemp.Y1 * sngZoom - intTopOffSet
                                    sngY2 = LineTemp.Y2 * sngZoom - intTopOffSet
                                    BorderPen = New Pen(LineTemp.Color, sngPenWidth)
                                    objGraphics.DrawLine(BorderPen, sngX1, sngY1, sngX2, sngY2)
                                    BorderPen.Dispose()
                                End If
                            Next
                        End With
                    Next
                End With
            Next
            ' The decoder key appears only on page 0 and only when DecoderVisible is exactly Yes.
            If intPageNumber = 0 And Decoder.DecoderVisible = "Yes" Then

                For Each RowTemp In Me.DecoderTable.Rows
                    For Each CellTemp In RowTemp.Cells
                        With CellTemp
                            sngX1 = .Left * sngZoom - intLeftOffSet
                            sngY1 = .Top * sngZoom - intTopOffSet
                            sngWidth = .Width * sngZoom
                            sngHeight = .Height * sngZoom

                            ' Border sides are drawn only when the cell's borders are visible;
                            ' each side then has its own flag.
                            If .Borders.Visible Then
                                sngPenWidth = .Borders.Width * sngZoom

                                'Get the X1, X2, Y1 and Y2 coordinates of the border
                                If .Borders.Top Then
                                    ' Top and Left leave sngX1 and sngY1 at the cell's top-left
                                    ' corner, so Right and Bottom can work out their ends from the
                                    ' same corner.
                                    sngX1 = sngX1
                                    sngX2 = sngX1 + sngWidth
                                    sngY1 = sngY1
                                    sngY2 = sngY1
                                    BorderPen = New Pen(.Borders.Color, sngPenWidth)
                                    objGraphics.DrawLine(BorderPen, sngX1, sngY1, sngX2, sngY2)
                                    BorderPen.Dispose()
                                End If

                                If .Borders.Left Then
                                    sngX1 = sngX1
                                    sngX2 = sngX1
                                    sngY1 = sngY1
                                    sngY2 = sngY1 + sngHeight
                                    BorderPen = New Pen(.Borders.Color, sngPenWidth)
                                    objGraphics.DrawLine(BorderPen, sngX1, sngY1, sngX2, sngY2)
                                    BorderPen.Dispose()
                                End If

                                ' The right side runs from the top to the bottom of the cell at x
                                ' plus width.
                                If .Borders.Right Then
                                    sngX2 = sngX1 + sngWidth
                                    sngY2 = sngY1 + sngHeight
                                    BorderPen = New Pen(.Borders.Color, sngPenWidth)
                                    objGraphics.DrawLine(BorderPen, sngX2, sngY1, sngX2, sngY2)
                                    BorderPen.Dispose()
                                End If

                                ' The bottom side runs across the cell at y plus height.
                                If .Borders.Bottom Then
                                    sngX2 = sngX1 + sngWidth
                                    sngY2 = sngY1 + sngHeight
                                    BorderPen = New Pen(.Borders.Color, sngPenWidth)
                                    objGraphics.DrawLine(BorderPen, sngX1, sngY2, sngX2, sngY2)
                                    BorderPen.Dispose()
                                End If
                            End If

                            'draw label
                            For Each LabelTemp In CellTemp.Labels
                                ' Decoder labels go through the same answer filter, scaling and
                                ' rectangle rules as the activity labels above.
                                If LabelTemp.Answer And MGlobalVariables.[Global].ShowAnswers = False Then
                                    Continue For
                                End If
                                sngX1 = LabelTemp.Left * sngZoom - intLeftOffSet
                                sngY1 = LabelTemp.Top * sngZoom - intTopOffSet
                                sngWidth = LabelTemp.Width * sngZoom
                                sngHeight = LabelTemp.Height * sngZoom
                                RectTemp2 = New RectangleF(sngX1, sngY1, sngWidth, sngHeight)
                                RectTemp = RectTemp2
                                TempFont = New Font(LabelTemp.Font.Name, LabelTemp.Font.Size * sngZoom, LabelTemp.Font.Style)
                                objStringFormat.LineAlignment = LabelTemp.Format.LineAlignment
                                objStringFormat.Alignment = LabelTemp.Format.Alignment
                                TempBrush = New SolidBrush(LabelTemp.FontColor)
                                If LabelTemp.DrawInRectangle Then
                                    objGraphics.DrawString(LabelTemp.Text, TempFont, TempBrush, RectTemp, objStringFormat)
                                Else
                                    objGraphics.DrawString(LabelTemp.Text, TempFont, TempBrush, sngX1, sngY1, objStringFormat)
                                End If
                                TempFont.Dispose()
                                TempBrush.Dispose()
                            Next

                            For Each LineTemp In CellTemp.Lines
                                If LineTemp.Visible Then
                                    sngPenWidth = LineTemp.Width * sngZoom
                                    sngX1 = LineTemp.X1 * sngZoom - intLeftOffSet
                                    sngX2 = LineTemp.X2 * sngZoom - intLeftOffSet
                                    sngY1 = LineTemp.Y1 * sngZoom - intTopOffSet
                                    sngY2 = LineTemp.Y2 * sngZoom - intTopOffSet
                                    BorderPen = New Pen(LineTemp.Color, sngPenWidth)
                                    objGraphics.DrawLine(BorderPen, sngX1, sngY1, sngX2, sngY2)
                                    BorderPen.Dispose()
                                End If
                            Next
                        End With
                    Next
                Next
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
