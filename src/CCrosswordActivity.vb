' Builds, lays out, draws, saves and reloads a crossword activity from a word list, as a subclass
' of CWordListActivity. Generate runs the full pipeline in order. The word list is loaded.
' GenerateActivityData places words at random into TempCrosswordTable, growing it a row at a time.
' TransferToCrosswordTable crops the result into CrosswordTable, and PlaceIndexNumbers turns
' placement numbers into printed clue numbers. GetFormattingProperties and ActivityLayout then
' style the cells and position the grid, the clues and the word bank. Refresh repeats only those
' last two steps, while GenerateFromFile rebuilds CrosswordTable from saved XML instead of placing
' words. The steps share state through the two tables, MyCrosswords and UnplacedWords, and every
' cell carries a number label at index 0 and a letter label at index 1.
Imports System.Xml
Imports System.Xml.XPath

<System.ComponentModel.TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> Public Class CCrosswordActivity
    Inherits CWordListActivity

#Region " Declarations "

    ''' <summary>
    ''' Module name passed to HandleException in every Catch block below, so each reported error is
    ''' tagged with this class.
    ''' </summary>
    Private m_strModuleName As String = "CCrosswordActivity"

    ''' <summary>
    ''' Word bank shown below the clues. ActivityLayout measures it with GetRequiredSpace against
    ''' the space left on the last page and then calls Build. Draw asks it to paint itself for
    ''' whatever page is being drawn.
    ''' </summary>
    Public MyWordBank As New CWordBank
    ''' <summary>
    ''' Clue lists filled by LoadClues in ActivityLayout. Its Visible flag and its per-page Tables
    ''' decide where the word bank starts and how much room is left for it.
    ''' </summary>
    Public MyClues As New CCrosswordClues
    ''' <summary>
    ''' Words placed in the grid, kept in placement order. A start cell's number label holds
    ''' positions in this collection, for example "0|3", and PlaceIndexNumbers reads them to give
    ''' each word its IndexNumber. It is cleared at the start of every placement attempt, and
    ''' GetActivityData appends to it when a saved puzzle is loaded.
    ''' </summary>
    Public MyCrosswords As New CCrosswordsCollection

    Public CrosswordArea As New CTable
    ''' <summary>
    ''' Final, cropped grid that is styled, laid out, drawn and saved. Its cells are in row-major
    ''' order, so the cell at row r and column c sits at r * GridColumns + c. ActivityLayout's
    ''' neighbour checks and GetActivityData's CellN indexes both rely on that order.
    ''' </summary>
    Public CrosswordTable As New CTable

    ''' <summary>
    ''' Words that have no squares yet in the current attempt. The placement loops remove entries as
    ''' they succeed. After generation, the leftovers mark their WordList items as unplaced and are
    ''' listed by ShowUnplacedWords.
    ''' </summary>
    Private UnplacedWords As New CCrosswordsCollection
    ''' <summary>
    ''' Working grid, sized from the page work area, where words are placed. Cells holds the labels.
    ''' Rows and Columns hold placeholder cells whose BaseIndex points back into Cells, so every
    ''' lookup goes through Rows(r).Cells(c).BaseIndex or Columns(c).Cells(r).BaseIndex.
    ''' </summary>
    Private TempCrosswordTable As New CTable

    ''' <summary>
    ''' Current row count of TempCrosswordTable. CreateActivityElements sets it from half the word
    ''' count, and each AddRowToGrid call raises it by one.
    ''' </summary>
    Private m_intStartRows As Integer
    ''' <summary>
    ''' Largest row count that fits the work area. GenerateActivityData adds rows up to this count,
    ''' but it always adds at least one row, so the grid ends one row past it when the start count
    ''' already equals it.
    ''' </summary>
    Private m_intMaxRows As Integer

    ''' <summary>
    ''' Property groups shown in the property grid. The constructor subscribes to the events of
    ''' these exact instances.
    ''' </summary>
    Private _general As New CCrosswordProperties
    Private _hints As New CHintsProperties
    Private _numbers As New CNumberProperties
    Private _clues As New CCluesPropertiesB
    Private _wordbank As New CWordBankPropertiesA

#End Region

#Region " Properties "

    ''' <summary>
    ''' Shared by all crossword instances in the process. Each constructor increments it, and
    ''' Initiate and InitiateFromWizard use it in the default title, such as "Crossword 2".
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    <PropGridX.PropertyOrder(0), PropGridX.DisplayName("General")> Public Property General() As CCrosswordProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CCrosswordProperties)
            _general = Value
        End Set
    End Property

    <PropGridX.PropertyOrder(1), PropGridX.DisplayName("Hints")> Public Property Hints() As CHintsProperties
        Get
            Return _hints
        End Get
        Set(ByVal Value As CHintsProperties)
            _hints = Value
        End Set
    End Property

    <PropGridX.PropertyOrder(2), PropGridX.DisplayName("Clues")> Public Property Clues() As CCluesPropertiesB
        Get
            Return _clues
        End Get
        Set(ByVal Value As CCluesPropertiesB)
            _clues = Value
        End Set
    End Property

    <PropGridX.DisplayName("Word Bank")> <PropGridX.PropertyOrder(3)> Public Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            _wordbank = Value
        End Set
    End Property

    <PropGridX.PropertyOrder(4), PropGridX.DisplayName("Numbers")> Public Property Numbers() As CNumberProperties
        Get
            Return _numbers
        End Get
        Set(ByVal Value As CNumberProperties)
            _numbers = Value
        End Set
    End Property

#End Region

    Public Sub New()

        ' Makes this object the property grid's selection and routes every group's DocumentRefresh
        ' and DocumentGenerate events to the matching handlers. The handlers attach to the group
        ' objects held at this moment, so an object assigned later through a property setter gets
        ' none of them.
        Try

            ActivityCount += 1
            ActivityName = "Crossword"

            Display.PropertyGrid.SelectedObject = Me

            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Hints.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Hints.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Numbers.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Numbers.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh

            ' Nested groups raise their own events, so Headings and WBBorder are subscribed
            ' separately from the groups that contain them.
            AddHandler Clues.Headings.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.Headings.DocumentRefresh, AddressOf DocumentRefresh

            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate

            ' Only General raises ChangeSquareSize. The handler rescales both fonts and then
            ' regenerates the whole crossword.
            AddHandler General.ChangeSquareSize, AddressOf ChangeSquareSize

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

#Region " IDocument Methods "

    ''' <summary>
    ''' Adds a new default activity to the workspace.
    ''' </summary>
    ''' <remarks>
    ''' If an Activity file exists with a matching activity name we will load its settings,
    ''' if not we load the default internal properties.
    ''' </remarks>

    Overrides Sub Initiate()

        ' Loads only the settings part of the defaults file, if one exists. A new activity
        ' therefore starts with the last saved look but with an empty grid and no saved word list.
        Try

            Dim strFilePath As String

            ' Example: an ActivityName of "Crossword" gives crossword.xml in the application data
            ' folder. GetActivityData falls back to this same file whenever ActivityFilePath is
            ' empty.
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"

            ActivityTitle = ActivityName & " " & ActivityCount.ToString()

            If System.IO.File.Exists(strFilePath) Then

                LoadActivitySettings(strFilePath, True)

            End If

            GetNewQuotation()
            GetPrintSettings()

            ShowWordLists()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Loads an existing Activity template (file) into the workspace.
    ''' </summary>
    ''' <param name="strFilePath">
    ''' The full path of the Activity template to be loaded.
    ''' </param>
    ''' <remarks>
    ''' The method is used to open an Activity that has been saved as a template.
    ''' We load all the settings saved in the file.
    ''' </remarks>

    Overrides Sub Initiate(ByVal strFilePath As String)

        Try

            ' Recording the path makes GetActivityData read grid data from this template rather
            ' than from the defaults file when GenerateFromFile runs later.
            ActivityFilePath = strFilePath

            ActivityTitle = System.IO.Path.GetFileName(strFilePath)

            ' False loads the saved word list and its file path as well as the settings.
            LoadActivitySettings(strFilePath, False)

            GetPrintSettings()

            ShowWordLists()

            ShowWordList()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Loads settings from the Project Wizard.
    ''' Loads the last user settings from the application data folder
    ''' then updates the settings from the values provided by the wizard.
    ''' </summary>
    ''' <param name="struct">
    ''' Settings collected from the Project Wizard screens.
    ''' </param>
    ''' <remarks>
    ''' When enough user settings are collected on the Wizard screens the OK button becomes enabled.
    ''' This method is only called if the OK button is selected on the Wizard Design screen.
    ''' </remarks>

    Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)

        Try

            Dim strFilePath As String = String.Empty

            ' Unlike Initiate(), this loads the defaults file in full, word list included, before
            ' the wizard's values are applied on top of it.
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"

            If System.IO.File.Exists(strFilePath) Then

                LoadActivitySettings(strFilePath, False)

            End If

            ActivityTitle = ActivityName & " " & ActivityCount.ToString()

            ' LoadingProperties brackets the title change. It is the same flag ChangeSquareSize
            ' checks, and that handler returns while the flag is set.
            LoadingProperties = True

            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle

            LoadingProperties = False

            GetNewQuotation()
            GetPrintSettings()

            ShowWordLists()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Calls the methods required to build a new document
    ''' based on the default or last user activity settings.
    ''' </summary>
    ''' <remarks>
    ''' Begins by updating the internal word list with
    ''' the latest user data before generating the activity.
    ''' </remarks>

    Overrides Sub GenerateNew()
        Try

            ' Produces a page with no grid. Unlike Generate, it neither loads the word list nor
            ' places words; it only adds a page, lays out the property grid, applies the saved
            ' zoom and draws.
            Cursor.Current = Cursors.WaitCursor

            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = MStart.Workspace.AppSettings.Zoom
            DrawPage()

            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Calls the methods required to build a new workspace
    ''' document based on the linked data file user settings.
    ''' </summary>
    ''' <remarks>
    ''' Begins by loading the word list based upon the linked data file.
    ''' </remarks>

    Overrides Sub GenerateFromFile()

        ' Rebuilds a saved puzzle instead of placing words again. CreateTables makes an empty grid
        ' from the loaded GridRows and GridColumns, and GetActivityData fills its cells and
        ' MyCrosswords from the XML. CreateTables must run first, because the CellN entries index
        ' into the cells it creates. PlaceIndexNumbers is skipped because the saved number labels
        ' already hold final clue numbers.
        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' The bar runs from 1 to 64. The steps below add only one unit each, and the bar is
            ' forced to its maximum at the end and then reset.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 64
            MStart.Workspace.MyProgressBar.Value = 1

            AddNewPage()
            IncrementProgressBar(1)
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)

            GetWorkingWordList()
            IncrementProgressBar(1)

            ' With an empty working list there is no grid to rebuild, so only the empty page is
            ' drawn.
            If WorkingWordList.Count > 0 Then
                CreateTables()
                IncrementProgressBar(1)
                GetActivityData()
                IncrementProgressBar(1)
                LoadPlacedWordList()
                IncrementProgressBar(1)
                GetFormattingProperties()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            MStart.Workspace.MyProgressBar.Value = 64
            MStart.Workspace.Update()
            Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ' Reports whatever is in UnplacedWords. Nothing on this path refills that list, so it
            ' shows what the last generation in this instance left behind, if anything.
            ShowUnplacedWords()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        Finally

            ' Also reset in Finally, so an exception does not leave the bar partly filled.
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Calls the methods required to update the internal
    ''' word list then builds the activity using that word list.
    ''' </summary>
    ''' <remarks>
    ''' Any changes to word list are automatically saved as a new external data file.
    ''' </remarks>

    Overrides Sub Generate()

        ' Runs a full regeneration: refreshes and loads the word list, places a new random layout,
        ' assigns numbers, then styles and lays out the grid. The order matters. PlaceIndexNumbers
        ' needs the cropped CrosswordTable and the MyCrosswords order that GenerateActivityData
        ' leaves behind. ActivityLayout needs the AnswerText that GetFormattingProperties sets.
        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            ' A maximum of 65 leaves room for about 50 units that GenerateActivityData spends
            ' while it adds rows, plus one unit for each step here.
            MStart.Workspace.MyProgressBar.Maximum = 65
            MStart.Workspace.MyProgressBar.Value = 1

            ' Clearing all pages drops any extra page that an earlier word bank overflow added.
            ' AddNewPage then supplies the single page whose WorkArea sizes the grid.
            Pages.Clear()
            AddNewPage()
            IncrementProgressBar(1)

            'When the user is working from a Word List (file) any changes
            'a ShowWordList() or GetWorkingWordList() click on the Word List Property Grid Selected Object
            'just refreshes the working word list.
            'If a user is working from the internal word list (user settings) we automatically update
            'the word list when the document is redrawn (we do not wait for the user to click update).
            UpdateWordList()
            'At this point we have (or have not) updated the user settings.
            IncrementProgressBar(1)

            'Whether or not the word list has been updated is irrelevant at this point
            'as we simply load the working word list with the newest (user settings) changes.
            LoadWorkingWordList()
            IncrementProgressBar(1)

            ' An empty working list skips placement, numbering and layout, leaving a blank page
            ' with the previous grid objects untouched.
            If WorkingWordList.Count > 0 Then
                CreateActivityElements()
                IncrementProgressBar(1)
                GenerateActivityData()
                IncrementProgressBar(1)
                PlaceIndexNumbers()
                IncrementProgressBar(1)
                LoadPlacedWordList()
                IncrementProgressBar(1)
                GetFormattingProperties()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            MStart.Workspace.MyProgressBar.Value = 65
            MStart.Workspace.Update()
            Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ShowUnplacedWords()

            ActivityIsDirty = True

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Calls the methods which redraw a new document
    ''' based on an existing document's settings and data.
    ''' </summary>

    Overrides Sub Refresh()

        ' Re-styles and re-lays out the existing CrosswordTable without placing any words.
        ' Colours, fonts, hints, clues and word bank settings therefore apply to the same puzzle.
        ' A text case change also takes effect here, because GetFormattingProperties rebuilds each
        ' letter from its OriginalTextCase.
        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 8
            MStart.Workspace.MyProgressBar.Value = 1

            SetupDocument()
            IncrementProgressBar(1)

            If WorkingWordList.Count > 0 Then
                GetFormattingProperties()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            MStart.Workspace.MyProgressBar.Value = 8
            MStart.Workspace.Update()
            Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ActivityIsDirty = True

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        Finally

            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default

        End Try

    End Sub

#End Region

    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        ' Advances the workspace progress bar and calls Update to repaint at once, while the
        ' calling step is still running. Any exception from the bar is handed to HandleException
        ' rather than ending the caller's work.
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#Region " IActivity Methods "

    Overrides Function GetMaximumWords() As Integer
        Try
            ' ActivityMaximumWords is stored as text. When it does not parse, HandleException runs
            ' and the function returns 0, the default result of an Integer function that ends
            ' without a Return.
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Function

    Overrides Function IsRandomized() As Boolean
        Try
            ' Always True. GenerateActivityData visits the words in a fresh random order on every
            ' attempt.
            Return True
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Function

#End Region

    Public Sub CreateTables()

        ' Builds an empty CrosswordTable of General.GridRows by General.GridColumns cells in
        ' row-major order. Each cell gets an empty number label at index 0 and a letter label at
        ' index 1, and bare column and row objects are added for ActivityLayout to position.
        ' GetActivityData later writes saved labels into these cells by index, so the sizes must
        ' match the grid that TransferToCrosswordTable recorded when it saved.
        Try

            Dim c As Integer = 0
            Dim r As Integer = 0
            Dim n As Integer = 0
            Dim tl As Integer = 0
            Dim tc As Integer = 0
            Dim i As Integer = 0

            Dim objNewCell As CCell
            Dim objNewColumn As CColumn
            Dim objNewLabel As CLabel
            Dim objNewRow As CRow

            tc = General.GridColumns
            tl = General.GridRows

            n = tl * tc

            For r = 0 To tl - 1

                For c = 0 To tc - 1

                    ' CCell(c, r) stores the column and row that ActivityLayout later uses to look
                    ' up each cell's position.
                    objNewCell = New CCell(c, r)

                    objNewLabel = New CLabel
                    objNewCell.Labels.Add(objNewLabel, "identifier")

                    objNewLabel = New CLabel
                    objNewCell.Labels.Add(objNewLabel, "character")

                    CrosswordTable.Cells.Add(objNewCell)

                Next c

            Next r


            For c = 0 To tc - 1

                objNewColumn = New CColumn
                CrosswordTable.Columns.Add(objNewColumn)

            Next c


            For r = 0 To tl - 1

                objNewRow = New CRow
                CrosswordTable.Rows.Add(objNewRow)

            Next r

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the temporary table array.
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub CreateActivityElements()


        ' Prepares TempCrosswordTable for placement. It copies the work area size, works out how
        ' many square columns and rows fit, sets the starting row count and clears the table. The
        ' grid itself is filled by AddRowToGrid, which GenerateActivityData calls before every
        ' batch of attempts and which reads the column count left here.
        Try

            Dim column As Integer = 0
            Dim row As Integer = 0
            Dim numberOfCols As Integer = 0
            Dim numberOfRows As Integer = 0
            Dim numberOfCells As Integer = 0

            Dim newCell As CCell
            Dim newColumn As CColumn
            Dim newLabel As CLabel
            Dim newRow As CRow

            Dim maxColumns As Integer = 0
            Dim maxRows As Integer = 0

            Dim squareSize As Integer = 0
            Dim index As Integer = 0

            Dim workArea As CTable
            workArea = Pages(0).WorkArea

            TempCrosswordTable.Width = workArea.Width
            TempCrosswordTable.Height = workArea.Height
            ' The square side is twice SquareSize, in the same units as the work area.
            ' ActivityLayout uses the same doubling.
            squareSize = Integer.Parse(General.SquareSize) * 2

            ' Example: a work area 600 wide with SquareSize 15 gives squares of 30; 600 / 30 = 20,
            ' so maxColumns is 19. CInt rounds, so a width of 610 (20.33) also gives 20 before the
            ' subtraction.
            maxColumns = CInt(TempCrosswordTable.Width / squareSize) - 1
            m_intMaxRows = CInt(TempCrosswordTable.Height / squareSize) - 1

            ' Starts with half as many rows as words, capped at m_intMaxRows. CInt rounds halves
            ' to the even neighbour, so 7 words give 3.5, rounded to 4, and 5 words give 2.5,
            ' rounded to 2.
            m_intStartRows = CInt(WorkingWordList.Count / 2)
            If m_intStartRows > m_intMaxRows Then
                m_intStartRows = m_intMaxRows
            End If

            numberOfCells = m_intStartRows * maxColumns

            ' Removes everything left from an earlier generation before the new structure is
            ' added.
            TempCrosswordTable.Cells.Clear()
            TempCrosswordTable.Rows.Clear()
            TempCrosswordTable.Columns.Clear()

            For row = 0 To numberOfRows - 1

                For column = 0 To maxColumns - 1

                    newCell = New CCell(column, row)

                    newLabel = New CLabel
                    newCell.Labels.Add(newLabel, "identifier")

                    newLabel = New CLabel
                    newCell.Labels.Add(newLabel, "character")

                    TempCrosswordTable.Cells.Add(newCell)

                Next column

            Next row


            'Transfers row cell indexes to columns.

            For column = 0 To maxColumns - 1

                ' Each column object gets placeholder cells whose BaseIndex is column + row *
                ' maxColumns, the row-major position of that square in Cells. AddRowToGrid
                ' rebuilds everything else but reads its width from the number of columns added
                ' here.
                newColumn = New CColumn()

                For row = 0 To numberOfRows - 1

                    newCell = New CCell()
                    newCell.BaseIndex = (column + (row * maxColumns))
                    newColumn.Cells.Add(newCell)

                Next row

                TempCrosswordTable.Columns.Add(newColumn)

            Next column

            'Transfers column cell indexes to rows.

            For row = 0 To numberOfRows - 1

                newRow = New CRow()

                For column = 0 To maxColumns - 1

                    newCell = New CCell()
                    newCell.BaseIndex = index
                    newRow.Cells.Add(newCell)

                    index += 1
                Next column

                TempCrosswordTable.Rows.Add(newRow)

            Next row

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub AddRowToGrid()

        ' Grows TempCrosswordTable by one row by rebuilding it from scratch. m_intStartRows is
        ' incremented, then all cells, rows and columns are recreated empty at the new height and
        ' the existing width. Every placed letter is lost. GenerateActivityData therefore calls it
        ' only at the start of a batch, before attempts that blank and re-place every word anyway.
        Try

            Dim c As Integer = 0
            Dim r As Integer = 0
            Dim n As Integer = 0
            Dim tl As Integer = 0
            Dim tc As Integer = 0
            Dim i As Integer = 0

            Dim C2 As CCell
            Dim objNewColumn As CColumn
            Dim objNewLabel As CLabel
            Dim objNewRow As CRow

            m_intStartRows += 1
            tl = m_intStartRows
            ' The width comes from the column objects that CreateActivityElements added, so that
            ' method must run first. With no columns, the rebuilt grid would have no cells at all.
            tc = TempCrosswordTable.Columns.Count
            n = tl * tc

            TempCrosswordTable.Cells.Clear()
            TempCrosswordTable.Rows.Clear()
            TempCrosswordTable.Columns.Clear()

            For r = 0 To tl - 1

                For c = 0 To tc - 1

                    C2 = New CCell(c, r)

                    objNewLabel = New CLabel
                    C2.Labels.Add(objNewLabel, "identifier")

                    objNewLabel = New CLabel
                    C2.Labels.Add(objNewLabel, "character")

                    TempCrosswordTable.Cells.Add(C2)

                Next c

            Next r


            For c = 0 To tc - 1

                objNewColumn = New CColumn
                For r = 0 To tl - 1
                    C2 = New CCell()
                    ' Example with 19 columns: row 2, column 3 maps to 3 + 2 * 19 = 41. The
                    ' running counter i in the rows loop below gives the same position, so both
                    ' lookups reach the same cell.
                    C2.BaseIndex = (c + (r * tc))
                    objNewColumn.Cells.Add(C2)
                Next
                TempCrosswordTable.Columns.Add(objNewColumn)

            Next c


            For r = 0 To tl - 1

                objNewRow = New CRow
                For c = 0 To tc - 1
                    C2 = New CCell()
                    ' i counts cells in row-major order, so Rows(r).Cells(c).BaseIndex equals r *
                    ' tc + c.
                    C2.BaseIndex = i
                    objNewRow.Cells.Add(C2)
                    i += 1
                Next
                TempCrosswordTable.Rows.Add(objNewRow)

            Next r

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub PlaceIndexNumbers()

        ' Turns placement numbers into printed clue numbers in the cropped CrosswordTable. Cells
        ' are visited in row-major order, and each cell holding a number label gets the next
        ' number, starting from 1. The label's tokens are positions in MyCrosswords, and those
        ' crosswords receive that number as their IndexNumber. The label text is overwritten, so
        ' this must run once per generation, after GenerateActivityData; a second run would read
        ' display numbers as positions.
        Try

            Dim columnNumber As Integer = 0
            Dim index As Integer = 0
            Dim firstIndex As Integer = 0

            Dim secondIndex As Integer = 0

            Dim objCell As CCell

            For Each objCell In CrosswordTable.Cells

                If objCell.Labels.Item(0).Text <> String.Empty Then

                    index += 1

                    ' A bar marks a cell where two words start, such as "0|1". The second word's
                    ' Place method writes it when it finds a number already there. A number always
                    ' precedes the bar, so the bar is never at position 0. Example: cells holding
                    ' "2", "0|1" and "3" in that order become 1, 2 and 3. Crossword 2 gets
                    ' IndexNumber 1, crosswords 0 and 1 both get 2, and crossword 3 gets 3.
                    If objCell.Labels.Item(0).Text.IndexOf("|") > 0 Then

                        Dim strTokens() As String
                        strTokens = Split(objCell.Labels(0).Text, "|")

                        firstIndex = Integer.Parse(strTokens(0))
                        secondIndex = Integer.Parse(strTokens(1))

                        MyCrosswords.Item(firstIndex).IndexNumber = index
                        MyCrosswords.Item(secondIndex).IndexNumber = index

                    Else

                        columnNumber = Integer.Parse(objCell.Labels(0).Text)

                        MyCrosswords.Item(columnNumber).IndexNumber = index

                    End If

                    'Will replace an index number like 0|1 with 2 etc.
                    objCell.Labels.Item(0).Text = index.ToString


                End If

            Next

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub GetFormattingProperties()

        ' Applies the current number, letter, grid and colour settings to every CrosswordTable
        ' cell without moving anything. The letter label's Text is rebuilt from OriginalTextCase
        ' through MUtilities.GetTextCase and copied to AnswerText. ActivityLayout's
        ' enclosed-square check reads that AnswerText, so this method must run before it.
        Try

            Dim objCell As CCell

            For Each objCell In CrosswordTable.Cells

                ' Numbers are drawn at a point from their label's top-left corner, because
                ' DrawInRectangle is False. Letters are drawn inside the cell rectangle instead.
                objCell.Labels(0).DrawInRectangle = False
                objCell.Labels(0).FontColor = Numbers.MyNumbersColor
                objCell.Labels(0).Font = Numbers.MyNumbersFont

                'Changed in 2.7.0 The call to MUtilities.GetFontName() is no longer needed.

                objCell.Labels(1).Answer = True
                ' Because the letter is marked as the answer, Draw uses AnswerText and
                ' AnswerFontColor for it when answers are shown. Otherwise it is drawn in
                ' FontColor, which ProcessHints leaves transparent unless the square is a hint.
                objCell.Labels(1).Text = MUtilities.GetTextCase(objCell.Labels(1).OriginalTextCase, General.ActivityTextCase)
                objCell.Labels(1).AnswerText = objCell.Labels(1).Text
                objCell.Labels(1).DrawInRectangle = True
                ' Letters are centred horizontally and sit on the bottom edge of the square. The
                ' number label occupies the square's top-left corner.
                objCell.Labels(1).Format.Alignment = StringAlignment.Center
                objCell.Labels(1).Format.LineAlignment = StringAlignment.Far
                objCell.Borders.Color = General.GridLineColor
                objCell.Borders.Width = General.GridLineWidth
                objCell.Labels(1).Font = General.MyActivityFont
                objCell.Labels(1).AnswerFontColor = General.MyAnswerColor

                ' Squares with a letter get the crossword colour and blank ones get the background
                ' colour. ActivityLayout may later recolour blank squares that are boxed in by
                ' letters.
                If objCell.Labels(1).Text <> String.Empty Then
                    objCell.BackColor = General.MyCrosswordColor
                Else
                    objCell.BackColor = General.MyBackgroundColor
                End If

            Next

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub ActivityLayout()

        ' Positions the grid, outlines it, loads the clues, places the word bank and applies
        ' hints, in that order. The grid is centred horizontally at the top of the first page's
        ' work area, with a fixed square size. Clues are loaded before the word bank because their
        ' height on the last page decides whether the word bank fits there or needs a new page.
        Try

            Dim i As Integer
            Dim c As Integer
            Dim column As Integer = 0
            Dim row As Integer = 0
            Dim intNumberOfCols As Integer = 0
            Dim intNumberOfRows As Integer = 0
            Dim intSquareSize As Integer = 0
            Dim intCtr As Integer

            Dim objCell As CCell
            Dim objNewColumn As CColumn
            Dim newLabel As CLabel
            Dim newLine As CLine
            Dim objPage As CPage
            Dim newRectangle As CRectangle
            Dim newRow As CRow
            Dim newTable As CTable

            Dim sngLeft As Single = 0
            Dim sngTop As Single = 0
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0
            Dim sngTotalWidth As Single = 0
            Dim sngTotalHeight As Single = 0

            Dim blnLeft As Boolean
            Dim blnRight As Boolean
            Dim blnTop As Boolean
            Dim blnBottom As Boolean
            Dim i3 As Single
            Dim i4 As Single
            Dim nFirstPage As Integer

            Dim ColorString As String
            Dim ArgBInt As Integer

            Dim RowCount As Integer = 0

            Dim workArea As CTable
            workArea = Pages(0).WorkArea
            ' Uses the same doubled square size as CreateActivityElements. Example: SquareSize 15
            ' and 12 columns give a grid 360 wide; in a work area 600 wide it starts at left +
            ' 120.
            intSquareSize = Integer.Parse(General.SquareSize) * 2

            intNumberOfRows = CrosswordTable.Rows.Count
            intNumberOfCols = CrosswordTable.Columns.Count

            RowCount = intNumberOfRows - 1

            sngTotalWidth = intNumberOfCols * intSquareSize
            sngTotalHeight = intNumberOfRows * intSquareSize

            sngLeft = workArea.Left + ((workArea.Width - sngTotalWidth) / 2)
            sngTop = workArea.Top

            CrosswordTable.Left = sngLeft
            CrosswordTable.Width = sngTotalWidth
            CrosswordTable.Height = sngTotalHeight
            CrosswordTable.Top = sngTop

            '*** Resize columns.

            sngWidth = intSquareSize

            ' Columns are laid left to right from the centred left edge, each one square wide and
            ' as tall as the whole grid.
            For Each objNewColumn In CrosswordTable.Columns
                objNewColumn.Left = sngLeft
                objNewColumn.Top = sngTop
                objNewColumn.Width = sngWidth
                objNewColumn.Height = sngTotalHeight
                sngLeft = objNewColumn.Left + objNewColumn.Width
            Next

            '*** Recreate rows.

            sngHeight = intSquareSize

            ' Rows are stacked downward from the top of the work area, each one square tall and as
            ' wide as the whole grid.
            For Each newRow In CrosswordTable.Rows
                newRow.Left = sngLeft
                newRow.Width = sngTotalWidth
                newRow.Height = sngHeight
                newRow.Top = sngTop

                sngTop = newRow.Top + newRow.Height
            Next

            ' Each cell takes its left edge and width from its column, and its top and height from
            ' its row, using the ColNumber and RowNumber set when the cell was created.
            For Each objCell In CrosswordTable.Cells
                objCell.Left = CrosswordTable.Columns.Item(objCell.ColNumber).Left
                objCell.Width = CrosswordTable.Columns.Item(objCell.ColNumber).Width
                objCell.Height = CrosswordTable.Rows.Item(objCell.RowNumber).Height
                objCell.Top = CrosswordTable.Rows.Item(objCell.RowNumber).Top

                ' Only squares with a letter get their four border sides switched on here.
                If objCell.Labels(1).Text <> String.Empty Then
                    objCell.Borders.Right = True
                    objCell.Borders.Bottom = True
                    objCell.Borders.Left = True
                    objCell.Borders.Top = True
                End If

                objCell.Labels(1).Left = objCell.Left
                objCell.Labels(1).Width = objCell.Width
                objCell.Labels(1).Height = objCell.Height
                objCell.Labels(1).Top = objCell.Top

                ' The number label is placed one unit right of the square's corner and is given no
                ' size, which suits the point-based drawing set in GetFormattingProperties.
                objCell.Labels(0).Left = objCell.Left + 1
                objCell.Labels(0).Top = objCell.Top

            Next

            '2.2.1 Sets background orphaned squares to gridbackground color.

            row = 0
            column = 0

            ' Walks the cells in row-major order, tracking row and column, to find blank squares
            ' with letters on all four sides. A missing neighbour at the grid edge leaves its flag
            ' False, so edge squares never qualify. Neighbours are found at intCtr ± 1 and intCtr
            ' ± the column count.
            For intCtr = 0 To CrosswordTable.Cells.Count - 1

                blnLeft = False
                blnRight = False
                blnTop = False
                blnBottom = False

                If CrosswordTable.Cells.Item(intCtr).Labels(1).AnswerText = String.Empty Then

                    If column <> 0 Then
                        If CrosswordTable.Cells.Item(intCtr - 1).Labels(1).AnswerText <> String.Empty Then
                            blnLeft = True
                        End If
                    End If

                    If column <> intNumberOfCols - 1 Then
                        If CrosswordTable.Cells.Item(intCtr + 1).Labels(1).AnswerText <> String.Empty Then
                            blnRight = True
                        End If
                    End If

                    If row <> 0 Then
                        If CrosswordTable.Cells.Item(intCtr - intNumberOfCols).Labels(1).AnswerText <> String.Empty Then
                            blnTop = True
                        End If
                    End If

                    If row <> intNumberOfRows - 1 Then
                        If CrosswordTable.Cells.Item(intCtr + intNumberOfCols).Labels(1).AnswerText <> String.Empty Then
                            blnBottom = True
                        End If
                    End If

                    If blnLeft And blnRight And blnTop And blnBottom Then

                        ArgBInt = General.MyBackgroundColor.ToArgb
                        ColorString = ArgBInt.ToString

                        ' When the background colour's ARGB value is -1, the enclosed square gets
                        ' the orphaned-squares colour. Any other background colour is reapplied,
                        ' so the square stays as GetFormattingProperties left it.
                        If ColorString = "-1" Then
                            CrosswordTable.Cells(intCtr).BackColor = General.MyOrphanedSquaresColor
                        Else
                            CrosswordTable.Cells.Item(intCtr).BackColor = General.MyBackgroundColor
                        End If
                    End If

                End If

                column += 1

                If column = intNumberOfCols Then

                    row += 1
                    column = 0

                End If

            Next

            ' The outline rectangle is rebuilt on every layout, so the list is cleared first to
            ' keep exactly one. Its visibility follows CrosswordBorder, compared as the text
            ' "Yes".
            CrosswordTable.Rectangles.Clear()

            newRectangle = New CRectangle
            newRectangle.Width = CrosswordTable.Width
            newRectangle.Height = CrosswordTable.Height
            newRectangle.Top = CrosswordTable.Top
            newRectangle.Left = CrosswordTable.Left
            newRectangle.LineWidth = 1.0!
            CrosswordTable.Rectangles.Add(newRectangle)

            If General.CrosswordBorder = "Yes" Then
                newRectangle.Visible = True
                newRectangle.Color = Color.Black
            Else
                newRectangle.Visible = False
            End If

            '*** Draw clues

            MyClues.LoadClues(Me)

            '*** Add word bank here.

            If WordBank.WordBankVisible = "No" Then

                ' Hiding only sets Visible to False. No word bank is built, and Draw still calls
                ' the word bank's Draw for each page.
                MyWordBank.Visible = False

            Else

                MyWordBank.Visible = True

                nFirstPage = 0

                ' The word bank is placed relative to the last page currently in Pages; the 0
                ' assigned just above is replaced immediately.
                nFirstPage = Pages.Count - 1

                sngLeft = Pages.Item(nFirstPage).Left
                sngTotalWidth = Pages.Item(nFirstPage).Width

                i3 = 0.0!

                ' Free space is the unused height of the clue table for that page when clues are
                ' visible; otherwise it is the work area height left below the grid. A 15-unit gap
                ' is subtracted either way. Example without clues: a work area 700 high and a grid
                ' 400 high leave 700 - 400 - 15 = 285.
                If MyClues.Visible Then

                    i3 = MyClues.Tables.Item(nFirstPage).Height - _
                        MyClues.Tables.Item(nFirstPage).ActualHeight - _
                        15.0!

                Else

                    i3 = workArea.Height - _
                        CrosswordTable.Height - _
                        15.0!

                End If

                i4 = 0.0!
                ' Height the word bank needs to show the placed words across the page width, using
                ' its own case, font and column count.
                i4 = MyWordBank.GetRequiredSpace(sngTotalWidth, PlacedWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, Integer.Parse(WordBank.WordBankColumns))

                ' Example: a word bank needing 300 with only 285 available moves to a new page,
                ' starting 10 units below that page's header. Otherwise it starts 15 units below
                ' the clues or the grid.
                If i4 > i3 Then

                    AddNewPage()

                    nFirstPage = Pages.Count - 1

                    sngTop = Pages.Item(nFirstPage).Header.Top + _
                        Pages.Item(nFirstPage).Header.Height + _
                        10.0!

                    MyWordBank.Build(sngLeft, _
                                     sngTotalWidth, _
                                     sngTop, _
                                     PlacedWordList, _
                                     nFirstPage, _
                                     WordBank.WBBorder.MyWordBankBorderColor, _
                                     CSng(WordBank.WBBorder.WordBankBorderWidth), _
                                     WordBank.WBBorder.WordBankBorderVisible, _
                                     WordBank.WordBankTextCase, _
                                     WordBank.WordBankWordOrder, _
                                     WordBank.MyWordBankFont, _
                                     Integer.Parse(WordBank.WordBankColumns), _
                                     WordBank.MyWordBankColor, _
                                     WordBank.WordBankNumbered)

                Else

                    If MyClues.Visible Then


                        sngTop = MyClues.Tables.Item(nFirstPage).Top + _
                            MyClues.Tables.Item(nFirstPage).ActualHeight + _
                            15.0!

                    Else


                        sngTop = workArea.Top + _
                            CrosswordTable.Height + _
                            15.0!

                    End If

                    MyWordBank.Build(sngLeft, _
                                     sngTotalWidth, _
                                     sngTop, _
                                     PlacedWordList, _
                                     nFirstPage, _
                                     WordBank.WBBorder.MyWordBankBorderColor, _
                                     CSng(WordBank.WBBorder.WordBankBorderWidth), _
                                     WordBank.WBBorder.WordBankBorderVisible, _
                                     WordBank.WordBankTextCase, _
                                     WordBank.WordBankWordOrder, _
                                     WordBank.MyWordBankFont, _
                                     Integer.Parse(WordBank.WordBankColumns), _
                                     WordBank.MyWordBankColor, _
                                     WordBank.WordBankNumbered)

                End If

            End If

            '*** Process hints.

            ProcessHints()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Marks the letters of the grid that are shown as hints,
    ''' according to the selected hints setting.
    ''' </summary>

    Public Sub ProcessHints()

        ' First resets every letter label to not-a-hint with a transparent colour, so letters stay
        ' invisible on the worksheet unless they are chosen here. The final loop gives the chosen
        ' letters the hint colour. "First Letter" chooses the squares that carry a number, which
        ' are the first letters of the words.
        Try

            Dim objCell As CCell
            Dim i2 As Integer
            Dim i3 As Integer
            Dim strHints As String


            For Each objCell In CrosswordTable.Cells
                objCell.Labels.Item(1).Hint = False
                objCell.Labels.Item(1).FontColor = Color.Transparent
            Next

            If Hints.Hints <> "No Hints" Then

                If Hints.Hints = "First Letter" Then
                    For Each objCell In CrosswordTable.Cells
                        If objCell.Labels.Item(0).Text <> String.Empty Then
                            objCell.Labels.Item(1).Hint = True
                        End If
                    Next
                Else

                    ' Each percentage maps to a step size: every 20th, 10th, 5th or 3rd lettered
                    ' square in row-major order. i2 starts two below the step, so the first hint
                    ' falls on the third lettered square. With "10% Hints", i2 runs 8, 9, 10,
                    ' giving hints on squares 3, 13, 23 and so on; "33% Hints" gives 3, 6, 9. No
                    ' random numbers are drawn, so the same grid always gets the same hints.
                    Randomize()

                    i3 = 0

                    strHints = Hints.Hints

                    Select Case strHints

                        Case "5% Hints"
                            i3 = 20

                        Case "10% Hints"
                            i3 = 10

                        Case "20% Hints"
                            i3 = 5

                        Case "33% Hints"
                            i3 = 3


                    End Select

                    i2 = i3 - 2

                    For Each objCell In CrosswordTable.Cells

                        If objCell.Labels.Item(1).Text <> String.Empty Then

                            If i2 = i3 Then
                                objCell.Labels.Item(1).Hint = True
                                i2 = 0
                            End If

                            i2 += (1)

                        End If

                    Next


                End If

            End If


            For Each objCell In CrosswordTable.Cells
                If objCell.Labels.Item(1).Hint Then
                    objCell.Labels.Item(1).FontColor = Hints.MyHintColor
                End If
            Next


        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Private Sub TransferToCrosswordTable()
        ' Crops TempCrosswordTable to the smallest rectangle that holds letters and copies it into
        ' CrosswordTable. Four scans find the first and last non-empty row and column. The cropped
        ' size is stored in General.GridRows and GridColumns, which are saved with the settings
        ' and let CreateTables rebuild a grid of the same shape later. Example: letters only in
        ' rows 2 to 6 and columns 4 to 15 give a 5 by 12 grid.
        Try

            Dim c As Integer = 0
            Dim r As Integer = 0

            Dim i As Integer = 0
            Dim index As Integer = 0

            Dim objCell As CCell
            Dim objNewColumn As CColumn
            Dim objNewLabel As CLabel
            Dim objNewRow As CRow

            Dim pFT As Integer
            Dim pFL As Integer
            Dim pLT As Integer
            Dim pLL As Integer
            Dim rw As Integer
            Dim cl As Integer
            Dim nc As Integer

            rw = 0
            cl = 0
            nc = 0

            Dim blnRowIsEmpty As Boolean = False


            ' Finds the first row from the top that holds any letter. Every lookup goes through
            ' the row's placeholder BaseIndex.
            For r = 0 To TempCrosswordTable.Rows.Count - 1

                blnRowIsEmpty = True

                For c = 0 To TempCrosswordTable.Columns.Count - 1

                    index = TempCrosswordTable.Rows.Item(r).Cells.Item(c).BaseIndex

                    If TempCrosswordTable.Cells.Item(index).Labels.Item(1).Text <> String.Empty Then
                        blnRowIsEmpty = False
                    End If

                Next c

                If Not blnRowIsEmpty Then
                    pFT = r
                    Exit For
                End If

            Next r


            ' Finds the last row with a letter, scanning upward from the bottom.
            For r = TempCrosswordTable.Rows.Count - 1 To 0 Step -1

                blnRowIsEmpty = True

                For c = 0 To TempCrosswordTable.Columns.Count - 1

                    index = TempCrosswordTable.Rows.Item(r).Cells.Item(c).BaseIndex

                    If TempCrosswordTable.Cells.Item(index).Labels.Item(1).Text <> String.Empty Then
                        blnRowIsEmpty = False
                    End If

                Next c

                If Not blnRowIsEmpty Then
                    pLT = r
                    Exit For
                End If

            Next r


            ' Finds the first and last columns through the column placeholders in the same way;
            ' the flag keeps its row-based name.
            For c = 0 To TempCrosswordTable.Columns.Count - 1

                blnRowIsEmpty = True

                For r = 0 To TempCrosswordTable.Rows.Count - 1

                    index = TempCrosswordTable.Columns.Item(c).Cells.Item(r).BaseIndex

                    If TempCrosswordTable.Cells.Item(index).Labels.Item(1).Text <> String.Empty Then
                        blnRowIsEmpty = False
                    End If

                Next r

                If Not blnRowIsEmpty Then
                    pFL = c
                    Exit For
                End If

            Next c


            For c = TempCrosswordTable.Columns.Count - 1 To 0 Step -1

                blnRowIsEmpty = True

                For r = 0 To TempCrosswordTable.Rows.Count - 1

                    index = TempCrosswordTable.Columns.Item(c).Cells.Item(r).BaseIndex

                    If TempCrosswordTable.Cells.Item(index).Labels.Item(1).Text <> String.Empty Then
                        blnRowIsEmpty = False
                    End If

                Next r

                If Not blnRowIsEmpty Then
                    pLL = c
                    Exit For
                End If

            Next c

            ' When no square holds a letter, all four bounds stay 0, and the result is a
            ' single-cell grid copied from the top-left square.
            rw = pLT - pFT + 1
            cl = pLL - pFL + 1
            nc = rw * cl

            General.GridRows = rw
            General.GridColumns = cl

            CrosswordTable.Cells.Clear()
            CrosswordTable.Rows.Clear()
            CrosswordTable.Columns.Clear()

            For r = 0 To rw - 1

                For c = 0 To cl - 1

                    objCell = New CCell(c, r)

                    objNewLabel = New CLabel
                    objCell.Labels.Add(objNewLabel, "identifier")

                    objNewLabel = New CLabel
                    objCell.Labels.Add(objNewLabel, "character")

                    CrosswordTable.Cells.Add(objCell)

                Next c

            Next r


            For c = 0 To cl - 1

                objNewColumn = New CColumn()
                CrosswordTable.Columns.Add(objNewColumn)

            Next c


            For r = 0 To rw - 1

                objNewRow = New CRow()
                CrosswordTable.Rows.Add(objNewRow)

            Next r


            ' i walks the new cells in row-major order while r and c walk the crop in the same
            ' order. Cell i therefore ends up at (r - first row) * cl + (c - first column). The
            ' number label, the letter and the letter's original case are copied.
            i = 0

            For r = pFT To pLT

                For c = pFL To pLL

                    index = TempCrosswordTable.Rows.Item(r).Cells.Item(c).BaseIndex

                    CrosswordTable.Cells.Item(i).Labels.Item(0).Text = TempCrosswordTable.Cells.Item(index).Labels.Item(0).Text
                    CrosswordTable.Cells.Item(i).Labels.Item(1).Text = TempCrosswordTable.Cells.Item(index).Labels.Item(1).Text
                    CrosswordTable.Cells.Item(i).Labels.Item(1).OriginalTextCase = TempCrosswordTable.Cells.Item(index).Labels.Item(1).OriginalTextCase

                    i += 1

                Next c

            Next r

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub GenerateActivityData()

        ' Places the working word list into TempCrosswordTable at random, adding one row per batch
        ' until every word fits or the row limit is reached. Each batch calls AddRowToGrid and
        ' then makes up to 11 attempts. An attempt shuffles the words, blanks the grid and lays a
        ' first word, then tries to cross the remaining words with placed ones, alternating
        ' orientation. The last attempt's layout is kept; unconnected placement follows if
        ' enabled, Placed flags go back to WordList and the result is cropped.
        Try

            Dim pass As String()
            Dim pass2 As String()

            Dim bytPassCount1 As Integer = 0
            Dim bytPassCount2 As Integer = 0
            Dim bytPassCount3 As Integer = 0

            Dim wordCount As Integer = 0

            Dim firstPass As Integer = 0
            Dim i2 As Integer = 0
            Dim index As Integer = 0
            Dim row As Integer = 0
            Dim column As Integer = 0
            Dim newNumberVisibility As Integer = 0
            Dim rowincrement As Integer = 0
            Dim ctr As Integer = 0
            Dim ctr2 As Integer = 0
            Dim i As Integer
            Dim n As Integer

            Dim isPunct As Boolean = False
            Dim newPlacementMade As Boolean = False
            Dim blnForceNewRow As Boolean = False

            Dim newCharacter As CCharacter
            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objCrossword As CCrossword
            Dim objCrosswordCollection As CDataCollection
            Dim objLabel As CLabel
            Dim newChar As CCharacter
            Dim objNewCrossword As CCrossword
            Dim newRow As CRow
            Dim objNewCrossword2 As CCrossword
            Dim newWordITem As CWordItem
            Dim tempWordListWord As String

            Dim bytCrosswordPass As Integer
            Dim intWordListWordCount As Integer
            Dim pln As Integer()
            Dim rg As CRandomGenerator

            Dim count As Integer
            Dim count2 As Integer
            Dim iter As Integer = 0

            index = 0
            ctr = 0
            ctr2 = 0
            bytPassCount2 = 0
            wordCount = 0
            tempWordListWord = ""
            newPlacementMade = False

            Dim intIncrementCall As Integer

            objCrosswordCollection = New CDataCollection

            Dim punctuation As Char() = {Chr(32), Chr(45), Chr(39), Chr(46), Chr(44), ChrW(8217)}
            Dim punctuationB As Char() = {Chr(45), Chr(39), ChrW(8217), Chr(46), Chr(44)}

            isPunct = True

            intIncrementCall = 0
            index = 0
            column = 0
            row = 0
            ctr2 = 0

            '2.5 * Crosswords now presented in 3 passes (more or less will be provided in future releases).

            'Here we determine the number of times to add a row to the grid (ctr2)
            'and the number of passes, or iters.

            ctr2 = m_intMaxRows - m_intStartRows

            If ctr2 < 1 Then
                ctr2 = 1
            End If

            ' Example: a limit of 25 rows and a start of 5 give 20 batches and 50 \ 21 = 2
            ' progress units per batch, keeping this method's share of the bar near 50.
            intIncrementCall = 50 \ (ctr2 + 1)

            '2.2.7 Wrong variable used in scenario described in 2.2.4. Also limited number of iters in order to avoid 
            'code execution lasting too long.

            For n = 0 To ctr2 - 1
                IncrementProgressBar(intIncrementCall)
                ' The grid grows before each batch, so a batch that fails all 11 attempts is
                ' retried on a taller grid. The rebuild also wipes the letters from the previous
                ' attempt.
                AddRowToGrid()
                For ctr = 0 To 10

                    If ctr <> 0 Then
                        ' Checked only from the second attempt on, after one attempt has run on
                        ' the freshly grown grid. When UnplacedWords is empty, the jump skips the
                        ' remaining attempts and batches, and the bar is topped up.
                        If UnplacedWords.Count = 0 Then
                            'Major bug identified 26 April 2005, 2.2.4.
                            'At least one pass needed to be made to trigger the below AddRow.
                            'Precludes bug which can result in limitless passes and add rows.
                            'to infinitum.
                            IncrementProgressBar(50 - (n * intIncrementCall))
                            GoTo endcrossword
                        End If
                    End If

                    UnplacedWords.Clear()

                    Randomize()

                    rg = New CRandomGenerator

                    ' Every attempt starts again from the full working list. pln has one slot per
                    ' word, is filled by CRandomGenerator.RandomNumbers, and its values are used
                    ' as the order of indexes into WorkingWordList.
                    pln = New Integer(WorkingWordList.Count - 1) {}
                    rg.RandomNumbers(pln)

                    For i = 0 To WorkingWordList.Count - 1

                        objNewCrossword2 = New CCrossword

                        objNewCrossword2.Word = WorkingWordList.Item(pln(i)).Word

                        tempWordListWord = WorkingWordList.Item(pln(i)).Word

                        ' Spaces, hyphens, apostrophes, periods, commas and right single quotation
                        ' marks are removed so that a phrase fills consecutive squares, e.g.
                        ' "ice-cream" becomes "icecream".
                        Do While tempWordListWord.IndexOfAny(punctuation) >= 0
                            tempWordListWord = tempWordListWord.Remove(tempWordListWord.IndexOfAny(punctuation), 1)
                        Loop

                        ' ModifiedWord, with punctuation removed, is what goes into the squares.
                        ' Word keeps the original spelling for ShowUnplacedWords, and WordNumber
                        ' links back to the word list when Placed flags are set.
                        objNewCrossword2.ModifiedWord = tempWordListWord
                        objNewCrossword2.Clue = WorkingWordList.Item(pln(i)).Clue
                        objNewCrossword2.WordNumber = WorkingWordList.Item(pln(i)).WordNumber
                        UnplacedWords.Add(objNewCrossword2)

                    Next

                    count = TempCrosswordTable.Cells.Count

                    ' Blanks every square's number, letter and original case, so the attempt
                    ' starts on an empty grid of the current height.
                    For Each C2 As CCell In TempCrosswordTable.Cells
                        C2.Labels.Item(0).Text = String.Empty
                        C2.Labels.Item(1).Text = String.Empty
                        C2.Labels.Item(1).OriginalTextCase = String.Empty
                    Next

                    ' MyCrosswords starts empty along with the grid, so positions in it stay
                    ' aligned with the numbers this attempt writes into start cells.
                    MyCrosswords.Clear()

                    ' bytPassCount2 is the placement state. 0 means no word is placed yet; 2 means
                    ' the next try is a vertical placement across an across word; 1 means the next
                    ' try is a horizontal placement across a down word.
                    bytPassCount2 = 0

                    ' Walks backward, so RemoveAt on a placed word does not shift the words not
                    ' yet visited.
                    For column = UnplacedWords.Count - 1 To 0 Step -1

                        objNewCrossword = New CCrossword

                        objNewCrossword.Word = UnplacedWords.Item(column).ModifiedWord
                        objNewCrossword.Clue = UnplacedWords.Item(column).Clue
                        tempWordListWord = objNewCrossword.Word
                        newPlacementMade = False

                        For index = 0 To tempWordListWord.Length - 1

                            newChar = New CCharacter()
                            ' Letters are stored in lower case for matching and placing.
                            ' CharOriginalCase keeps the typed letter so that
                            ' GetFormattingProperties can restore it or change its case later.
                            newChar.Character = tempWordListWord(index).ToString.ToLower
                            newChar.CharOriginalCase = tempWordListWord(index)
                            objNewCrossword.Characters.Add(newChar)

                        Next
                        'Sub takes care of the first pass and also forces a PlacementMade on each pass.

                        For index = 0 To 1
                            ' Each word gets up to two tries. In state 0, PlaceFirstWord lays the
                            ' word flat in the middle; if the word is wider than the grid, the
                            ' state stays 0 and the next word gets that chance. In states 1 and 2,
                            ' a failed try switches orientation and the loop tries the other one
                            ' once. A success flips the state, so the next word tries the opposite
                            ' orientation first.
                            Select Case bytPassCount2
                                Case 0 'The first pass.
                                    If PlaceFirstWord(objNewCrossword) Then
                                        bytPassCount2 = 2
                                        newPlacementMade = True
                                        Exit For
                                    Else
                                        bytPassCount2 = 0
                                        Exit For
                                    End If
                                Case 1 'All other passes
                                    If FindVerticalWordToCross(objNewCrossword) Then
                                        bytPassCount2 = 2
                                        newPlacementMade = True
                                        Exit For
                                    Else
                                        bytPassCount2 = 2
                                    End If
                                Case 2
                                    If FindHorizontalWordToCross(objNewCrossword) Then
                                        bytPassCount2 = 1
                                        newPlacementMade = True
                                        Exit For
                                    Else
                                        bytPassCount2 = 1
                                    End If
                            End Select
                        Next

                        If newPlacementMade Then
                            '2.2.4 as of 22 April 2005
                            'Causes crosswords which have been placed to be removed from UnplacedWords array.
                            UnplacedWords.RemoveAt(column)
                        End If

                    Next

                    ' Three more sweeps over the leftovers, because words placed in one sweep give
                    ' later words new letters to cross. Only states 1 and 2 are handled, so if no
                    ' first word was placed in this attempt, these sweeps place nothing.
                    For bytCrosswordPass = 0 To 2 'This addresses the first issue of each pass. 

                        For column = UnplacedWords.Count - 1 To 0 Step -1

                            objNewCrossword = New CCrossword
                            objNewCrossword.Word = UnplacedWords.Item(column).ModifiedWord
                            objNewCrossword.Clue = UnplacedWords.Item(column).Clue
                            tempWordListWord = objNewCrossword.Word
                            newPlacementMade = False

                            'Code copies the Item into a new CCrossword object.

                            For index = 0 To tempWordListWord.Length - 1

                                newChar = New CCharacter()
                                newChar.Character = tempWordListWord(index).ToString.ToLower
                                newChar.CharOriginalCase = tempWordListWord(index)
                                objNewCrossword.Characters.Add(newChar)

                            Next

                            'Sub takes care of all other passes (as represented by the for loop).
                            For row = 0 To 1

                                Select Case bytPassCount2

                                    Case 1 'All other passes
                                        If FindVerticalWordToCross(objNewCrossword) Then
                                            bytPassCount2 = 2
                                            newPlacementMade = True
                                            Exit For
                                        Else
                                            bytPassCount2 = 2
                                        End If

                                    Case 2 'All other passes
                                        If FindHorizontalWordToCross(objNewCrossword) Then
                                            bytPassCount2 = 1
                                            newPlacementMade = True
                                            Exit For
                                        Else
                                            bytPassCount2 = 1
                                        End If

                                End Select

                            Next
                            If newPlacementMade Then
                                UnplacedWords.RemoveAt(column)
                            End If

                        Next

                    Next

                Next

            Next

' Reached both when a batch places every word early and when all batches finish with words still
' left over.
endcrossword:

            ' Compared as the text "Yes". When it matches, PlaceUnconnected drops words that could
            ' not cross anything into isolated free space.
            If General.AllowUnconnected = "Yes" Then

                If UnplacedWords.Count > 0 Then
                    PlaceUnconnected()
                End If

            End If

            count2 = 0

            count2 = UnplacedWords.Count

            ' A working-list word counts as Placed unless a leftover in UnplacedWords shares its
            ' WordNumber.
            For Each newWordITem In WorkingWordList

                newWordITem.Placed = True

                For Each objNewCrossword2 In UnplacedWords

                    If objNewCrossword2.WordNumber = newWordITem.WordNumber Then

                        newWordITem.Placed = False

                    End If

                Next

            Next

            ' All WordList entries are reset first, so words outside the working list end up
            ' unplaced. WordNumber is then used as the index into WordList to copy each working
            ' word's flag.
            For Each newWordITem In WordList

                newWordITem.Placed = False

            Next

            For Each newWordITem In WorkingWordList

                WordList.Item(newWordITem.WordNumber).Placed = newWordITem.Placed

            Next

            ' Cropping runs last, after every placement, including unconnected ones, is in
            ' TempCrosswordTable.
            TransferToCrosswordTable()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Private Sub PlaceUnconnected()

        ' Tries to put each leftover word, in reverse order, into open space that touches no
        ' letter. The grid's cells are visited in a random order from CRandomGenerator. The first
        ' empty cell whose four neighbours are empty or off the grid becomes the word's first
        ' letter: across if CheckHorizontalFit allows it, otherwise down if CheckVerticalFit
        ' allows it. A placed word leaves UnplacedWords and gets a number and a MyCrosswords entry
        ' like any other; a word with no such cell stays unplaced.
        Try

            Dim index As Integer
            Dim column As Integer
            Dim row As Integer
            Dim i As Integer
            Dim l As Integer
            Dim c As Integer
            Dim ctr2 As Integer
            Dim ctr3 As Integer

            Dim bnMadeCrossCol As Boolean
            Dim bnMadeCrossRow As Boolean
            Dim blnMakeVerticalCrossword As Boolean
            Dim blnMakeHorizontalCrossword As Boolean
            Dim tempWordListWord As String

            Dim newChar As CCharacter
            Dim objNewCrossword2 As CCrossword
            Dim tempcrossword As CTable

            Dim pln As Integer()
            Dim rg As CRandomGenerator

            tempcrossword = TempCrosswordTable

            l = tempcrossword.Rows.Count
            c = tempcrossword.Columns.Count

            For i = UnplacedWords.Count - 1 To 0 Step -1

                objNewCrossword2 = New CCrossword

                objNewCrossword2.Word = UnplacedWords.Item(i).ModifiedWord
                objNewCrossword2.Clue = UnplacedWords.Item(i).Clue
                tempWordListWord = objNewCrossword2.Word

                For index = 0 To tempWordListWord.Length - 1

                    newChar = New CCharacter()
                    newChar.Character = tempWordListWord(index).ToString.ToLower
                    newChar.CharOriginalCase = tempWordListWord(index)
                    objNewCrossword2.Characters.Add(newChar)

                Next

                rg = New CRandomGenerator

                pln = New Integer(tempcrossword.Cells.Count - 1) {}
                rg.RandomNumbers(pln)

                ctr2 = 0
                ctr3 = 0

                For index = 0 To tempcrossword.Cells.Count - 1

                    ' ColNumber and RowNumber come from the CCell constructor used by
                    ' AddRowToGrid. The neighbours therefore sit at cell index ± 1 for left and
                    ' right, and ± the column count c for above and below.
                    column = tempcrossword.Cells.Item(pln(index)).ColNumber
                    row = tempcrossword.Cells.Item(pln(index)).RowNumber

                    bnMadeCrossCol = False
                    bnMadeCrossRow = False
                    blnMakeVerticalCrossword = False
                    blnMakeHorizontalCrossword = False

                    ' Despite their names, the four flags record in turn that the left, right,
                    ' upper and lower neighbours are empty; a grid edge counts as empty.
                    If tempcrossword.Cells.Item(pln(index)).Labels.Item(1).Text = String.Empty Then

                        If column <> 0 Then

                            If tempcrossword.Cells.Item(pln(index) - 1).Labels.Item(1).Text = String.Empty Then
                                bnMadeCrossCol = True
                            End If

                        Else

                            bnMadeCrossCol = True

                        End If

                        If column <> c - 1 Then

                            If tempcrossword.Cells.Item(pln(index) + 1).Labels.Item(1).Text = String.Empty Then
                                bnMadeCrossRow = True
                            End If

                        Else

                            bnMadeCrossRow = True

                        End If

                        If row <> 0 Then

                            If tempcrossword.Cells.Item(pln(index) - c).Labels.Item(1).Text = String.Empty Then
                                blnMakeVerticalCrossword = True
                            End If

                        Else

                            blnMakeVerticalCrossword = True

                        End If

                        If row <> l - 1 Then

                            If tempcrossword.Cells.Item(pln(index) + c).Labels.Item(1).Text = String.Empty Then
                                blnMakeHorizontalCrossword = True
                            End If

                        Else

                            blnMakeHorizontalCrossword = True

                        End If

                        If bnMadeCrossCol And bnMadeCrossRow And blnMakeVerticalCrossword And blnMakeHorizontalCrossword Then

                            ' No character index is passed, so the fit checks treat this cell as
                            ' the word's first letter. The checks take (column, row), whereas
                            ' PlaceHorizontalWord takes (row, column).
                            If CheckHorizontalFit(objNewCrossword2, column, row) Then

                                If PlaceHorizontalWord(objNewCrossword2, row, column) Then
                                    UnplacedWords.RemoveAt(i)
                                    Exit For
                                End If


                            ElseIf CheckVerticalFit(objNewCrossword2, column, row) Then

                                If PlaceVerticalWord(objNewCrossword2, column, row) Then
                                    UnplacedWords.RemoveAt(i)
                                    Exit For
                                End If

                            End If

                        End If

                    End If

                    ctr3 += (1)

                    If ctr3 = c Then

                        ctr2 += (1)
                        ctr3 = 0

                    End If

                Next

            Next

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Private Function PlaceFirstWord(ByVal objNewCrossword As CCrossword) As Boolean

        ' Lays the first word of an attempt across, roughly centred in the grid, and resets the
        ' shared CCrossword.CrosswordNumber to 0. The word's start cell then reads "0", matching
        ' its position 0 in MyCrosswords. No fit check is made, because this is only reached while
        ' the attempt's grid is still blank. Returns False, placing nothing, when the word is
        ' wider than the grid.
        Try

            Dim i As Integer
            Dim index As Integer
            Dim startRow As Integer
            Dim startColumn As Integer
            Dim wordLength As Integer
            Dim intBaseIndex As Integer = 0

            startRow = 0
            startColumn = 0
            wordLength = 0
            index = 0
            i = 0

            wordLength = objNewCrossword.Characters.Count

            If wordLength > TempCrosswordTable.Columns.Count Then
                '*** Word too long to start crossword with.
                Return False
            End If

            ' Example: 5 rows and 19 columns with a 6-letter word. CInt(2.5) = 2 gives row 1.
            ' CInt(9.5) = 10 and CInt(3) = 3 give start column 10 - 3 - 1 = 6, so the word fills
            ' columns 6 to 11. Negative results are raised to 0.
            startRow = CInt(TempCrosswordTable.Rows.Count / 2) - 1

            startColumn = CInt(TempCrosswordTable.Columns.Count / 2) - CInt(wordLength / 2) - 1
            If startRow < 0 Then startRow = 0
            If startColumn < 0 Then startColumn = 0

            objNewCrossword.Row = startRow

            For i = 0 To wordLength - 1

                objNewCrossword.Characters.Item(i).Row = startRow
                objNewCrossword.Characters.Item(i).Column = startColumn + i
                intBaseIndex = TempCrosswordTable.Rows.Item(startRow).Cells.Item(startColumn + i).BaseIndex

                If i = 0 Then 'Add index numbers to clues.
                    CCrossword.CrosswordNumber = 0
                    ' Writing "0" rather than leaving the cell blank lets PlaceIndexNumbers see
                    ' this start cell and map it to MyCrosswords position 0.
                    TempCrosswordTable.Cells(intBaseIndex).Labels(0).Text = CCrossword.CrosswordNumber.ToString
                End If

                ' The letter is stored in lower case in Text and with its typed case in
                ' OriginalTextCase, as in the other Place methods.
                TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(1).Text = objNewCrossword.Characters.Item(i).Character
                TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(1).OriginalTextCase = objNewCrossword.Characters(i).CharOriginalCase

            Next

            objNewCrossword.Orientation = "across"

            MyCrosswords.Add(objNewCrossword)

            Return True

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Function

    'First word is placed then all other words must find a crossing word to
    'to connect with.
    '1 - A letter in the new word has to match a letter in one of the words in the puzzle.
    '2 - If the match is found then check if the new word can fit in.
    '3 - If it fits in then add it to the puzzle.
    '4 - Note that the word can fit in as an across or down word.
    '5 - So with each passing the focus shifts from across to down to across to down.
    Private Function FindHorizontalWordToCross(ByVal objNewCrossword As CCrossword) As Boolean
        ' Tries to place the new word down so that it crosses an across word already in the grid.
        ' Every matching letter pair between the new word and each across word is tried in turn.
        ' For a match at (column, row), the new word's letter offset gives a start row of row -
        ' charIndex, and the first position that CheckVerticalFit accepts is placed. Returns False
        ' when no pair fits.
        Try

            Dim column As Integer = 0
            Dim row As Integer = 0
            Dim startColumn As Integer = 0
            Dim charIndex As Integer = 0

            Dim objCharacter As CCharacter
            Dim objCrossword As CCrossword
            Dim objNewCharacter As CCharacter

            For Each objCrossword In MyCrosswords

                If objCrossword.Orientation = "across" Then

                    For Each objNewCharacter In objNewCrossword.Characters

                        For Each objCharacter In objCrossword.Characters

                            If objNewCharacter.Character = objCharacter.Character Then

                                column = objCharacter.Column
                                row = objCharacter.Row
                                ' The code uses Index as the letter's offset within the new word.
                                ' Example: crossing an across word on row 4 with the new word's
                                ' third letter (offset 2) starts the word at row 2. The variable
                                ' named startColumn holds that row.
                                charIndex = objNewCharacter.Index

                                If CheckVerticalFit(objNewCrossword, column, row, charIndex) Then

                                    startColumn = row - charIndex

                                    If PlaceVerticalWord(objNewCrossword, column, startColumn) Then
                                        Return True
                                    End If

                                End If

                            End If

                        Next

                    Next

                End If

            Next

            Return False

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Function

    'To cross with a word that is oriented down.
    Private Function FindVerticalWordToCross(ByVal objNewCrossword As CCrossword) As Boolean
        ' Mirror of FindHorizontalWordToCross. It places the new word across a down word, starting
        ' at column - charIndex, on the first position CheckHorizontalFit accepts.
        Try

            Dim column As Integer = 0
            Dim row As Integer = 0
            Dim startColumn As Integer = 0
            Dim charIndex As Integer = 0

            Dim objCharacter As CCharacter
            Dim objCrossword As CCrossword
            Dim objNewCharacter As CCharacter

            For Each objCrossword In MyCrosswords

                If objCrossword.Orientation = "down" Then

                    For Each objNewCharacter In objNewCrossword.Characters

                        For Each objCharacter In objCrossword.Characters

                            If objNewCharacter.Character = objCharacter.Character Then

                                column = objCharacter.Column
                                row = objCharacter.Row
                                charIndex = objNewCharacter.Index

                                If CheckHorizontalFit(objNewCrossword, column, row, charIndex) Then

                                    startColumn = column - charIndex

                                    If PlaceHorizontalWord(objNewCrossword, row, startColumn) Then
                                        Return True
                                    End If

                                End If

                            End If

                        Next

                    Next

                End If

            Next

            Return False

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try
    End Function

    Private Function CheckVerticalFit(ByVal objNewCrossword As CCrossword, _
                                Optional ByVal intCol As Integer = 0, _
                                Optional ByVal intRow As Integer = 0, _
                                Optional ByVal intCharIndex As Integer = 0) As Boolean

        ' Decides whether the word can run down column intCol with its letter at intCharIndex on
        ' row intRow; that crossing square is not checked itself. The squares directly above and
        ' below the crossing must be empty, and squares farther along must be empty or already
        ' hold the same letter. Every other square of the word needs empty squares to its left and
        ' right. The squares just before the first letter and just after the last must be empty or
        ' off the grid.
        Try

            Dim i As Integer
            Dim index As Integer
            Dim startRow As Integer
            Dim endRow As Integer
            Dim topCount As Integer
            Dim bottomCount As Integer
            Dim blnFit As Boolean
            Dim intBaseIndexCell As Integer = 0
            Dim intCharCount As Integer
            Dim intFirstRow As Integer
            Dim intLastRow As Integer

            i = 0
            index = 0
            startRow = 0
            endRow = 0
            blnFit = False
            intBaseIndexCell = 0
            intCharCount = objNewCrossword.Characters.Count

            startRow = intCharIndex
            endRow = objNewCrossword.Characters.Count - intCharIndex - 1

            ' Example: a 5-letter word crossing at row 4 with offset 2 spans rows 2 to 6.
            intFirstRow = intRow - intCharIndex
            intLastRow = intRow + (intCharCount - intCharIndex - 1)

            ' Rejects a start above row 0 before the upward walk, which would otherwise index a
            ' negative row.
            If startRow > intRow Then
                '*** Does not fit.
                Return False
            End If

            i = intRow - 1

            '*** Checks to see if word will fit based on the location above it (i.e. all cells contain a space).

            For index = intCharIndex - 1 To 0 Step -1

                ' i tracks the grid row of the current letter, moving up one row per letter toward
                ' the start of the word.
                intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol).Cells.Item(i).BaseIndex

                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then

                    If index = intCharIndex - 1 Then
                        '* First condition.
                        Return False
                    Else

                        '* Does not fit here.
                        If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> _
                            objNewCrossword.Characters.Item(index).Character Then
                            Return False
                        End If

                    End If

                End If


                '* Checks for latitude condition.
                If intCol <> 0 Then
                    intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol - 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                '* Checks for latitude condition.
                If intCol <> TempCrosswordTable.Columns.Count - 1 Then
                    intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol + 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                i -= 1

            Next

            '*** First condition check.

            If intFirstRow <> 0 Then

                ' The square just above the first letter must be empty; otherwise the word would
                ' join onto the letters above it.
                intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol).Cells.Item(intFirstRow - 1).BaseIndex

                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                    Return False
                End If

            End If

            '*** Length of word check.
            If endRow > TempCrosswordTable.Rows.Count - 1 - intRow Then
                '* Does not fit here.
                Return False
            End If

            ' The length check just above runs before the downward walk, so that walk never
            ' indexes past the last row. In the example, a grid of 6 rows (last row 5) rejects the
            ' word, because 2 remaining letters exceed the 1 row below row 4.
            i = intRow + 1

            '*** Checks to see if word will fit based on the location below it (i.e. all cells contain a space).

            For index = intCharIndex + 1 To objNewCrossword.Characters.Count - 1

                intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol).Cells.Item(i).BaseIndex

                '* Does not fit here.
                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then

                    If index = intCharIndex + 1 Then
                        '* Second condition.
                        Return False
                    Else

                        '* Does not fit here.
                        If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> _
                            objNewCrossword.Characters.Item(index).Character Then
                            Return False
                        End If

                    End If

                End If

                '* Checks for latitude condition.
                If intCol <> 0 Then
                    intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol - 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                '* Checks for latitude condition.
                If intCol <> TempCrosswordTable.Columns.Count - 1 Then
                    intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol + 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                i += 1

            Next

            '*** Second condition check.

            If intLastRow < TempCrosswordTable.Rows.Count - 1 Then
                ' The square just below the last letter must also be empty, unless the word ends
                ' on the last row.
                intBaseIndexCell = TempCrosswordTable.Columns.Item(intCol).Cells.Item(intLastRow + 1).BaseIndex
                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Function

    Private Function CheckHorizontalFit(ByVal objNewCrossword As CCrossword, _
                                Optional ByVal intCol As Integer = 0, _
                                Optional ByVal intRow As Integer = 0, _
                                Optional ByVal intCharIndex As Integer = 0) As Boolean

        ' Applies the same rules as CheckVerticalFit along row intRow. Squares before and after
        ' the crossing must be empty or match, with the ones next to the crossing empty. Each
        ' non-crossing square needs empty squares above and below, and both ends need an empty
        ' square or the grid edge. Its parameters are (column, row, offset), unlike
        ' PlaceHorizontalWord's (row, start column).
        Try

            Dim i As Integer
            Dim index As Integer
            Dim startCol As Integer
            Dim endCol As Integer
            Dim intBaseIndexCell As Integer = 0
            Dim intCharCount As Integer
            Dim intFirstCol As Integer
            Dim intLastCol As Integer

            i = 0
            index = 0
            startCol = 0
            endCol = 0
            intBaseIndexCell = 0
            intCharCount = objNewCrossword.Characters.Count

            startCol = intCharIndex
            endCol = objNewCrossword.Characters.Count - intCharIndex - 1

            intFirstCol = intCol - intCharIndex
            intLastCol = intCol + (intCharCount - intCharIndex - 1)

            ' Rejects a start left of column 0 before the leftward walk indexes it. Example:
            ' offset 3 at column 2 would start at column -1.
            If startCol > intCol Then
                '*** Does not fit.
                Return False
            End If

            i = intCol - 1

            '*** Checks to see if word will fit based on the location before it (i.e. all cells contain a space).

            For index = intCharIndex - 1 To 0 Step -1

                intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow).Cells.Item(i).BaseIndex

                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then

                    If index = intCharIndex - 1 Then
                        '* First condition.
                        Return False
                    Else

                        '* Does not fit here.
                        If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> _
                            objNewCrossword.Characters.Item(index).Character Then
                            Return False
                        End If

                    End If

                End If

                '* Checks for longitude condition.
                If intRow <> 0 Then
                    intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow - 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                '* Checks for longitude condition.
                If intRow <> TempCrosswordTable.Rows.Count - 1 Then
                    intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow + 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                i -= 1

            Next

            If intFirstCol <> 0 Then

                intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow).Cells.Item(intFirstCol - 1).BaseIndex

                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                    Return False
                End If

            End If

            '*** Length of word check.

            If endCol > TempCrosswordTable.Columns.Count - 1 - intCol Then
                ' Checked before the rightward walk, so that walk stays within the row.
                Return False
            End If

            i = intCol + 1

            '*** Checks to see if word will fit based on the location after it (i.e. all cells contain a space).

            For index = intCharIndex + 1 To objNewCrossword.Characters.Count - 1

                intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow).Cells.Item(i).BaseIndex

                '* Does not fit here.
                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then

                    If index = intCharIndex + 1 Then
                        '* Second condition.
                        Return False
                    Else

                        '* Does not fit here.
                        If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> _
                            objNewCrossword.Characters.Item(index).Character Then
                            Return False
                        End If

                    End If

                End If

                '* Checks for longitude condition.
                If intRow <> 0 Then
                    intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow - 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                '* Checks for longitude condition.
                If intRow <> TempCrosswordTable.Rows.Count - 1 Then
                    intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow + 1).Cells.Item(i).BaseIndex
                    If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                        Return False
                    End If
                End If


                i += 1

            Next

            '*** Second condition check.

            If intLastCol < TempCrosswordTable.Columns.Count - 1 Then
                intBaseIndexCell = TempCrosswordTable.Rows.Item(intRow).Cells.Item(intLastCol + 1).BaseIndex
                If TempCrosswordTable.Cells.Item(intBaseIndexCell).Labels.Item(1).Text <> String.Empty Then
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Function

    Private Function PlaceVerticalWord(ByVal objNewCrossword As CCrossword, _
                              Optional ByVal intCol As Integer = 0, _
                              Optional ByVal intStartRow As Integer = 0) As Boolean

        ' Writes the word down column intCol from intStartRow without checking anything, so
        ' callers must have passed CheckVerticalFit first. The shared CrosswordNumber is
        ' incremented once and written in the first square. If another word already starts there,
        ' the new number is appended after a bar, so "2" becomes "2|5". The word is appended to
        ' MyCrosswords at the same time, keeping each number equal to the word's position there.
        ' Returns True, or False after an exception reaches HandleException.
        Try

            Dim index As Integer = 0
            Dim wordLength As Integer = 0
            Dim crosswordNumber As String = String.Empty
            Dim i As Integer = 0
            Dim intBaseIndex As Integer = 0

            wordLength = objNewCrossword.Characters.Count

            objNewCrossword.Column = intCol

            For index = 0 To wordLength - 1

                objNewCrossword.Characters.Item(index).Row = intStartRow + index
                objNewCrossword.Characters.Item(index).Column = intCol
                intBaseIndex = TempCrosswordTable.Columns.Item(intCol).Cells.Item(intStartRow + index).BaseIndex

                If index = 0 Then 'Add index numbers to clues.

                    CCrossword.CrosswordNumber += 1
                    crosswordNumber = TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(0).Text

                    If crosswordNumber <> String.Empty Then
                        crosswordNumber = crosswordNumber & "|" & CCrossword.CrosswordNumber.ToString
                    Else
                        crosswordNumber = CCrossword.CrosswordNumber.ToString
                    End If

                    TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(0).Text = crosswordNumber

                End If

                TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(1).Text = objNewCrossword.Characters.Item(index).Character
                TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(1).OriginalTextCase = objNewCrossword.Characters.Item(index).CharOriginalCase

            Next


            objNewCrossword.Orientation = "down"
            MyCrosswords.Add(objNewCrossword)

            Return True

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Function

    Private Function PlaceHorizontalWord(ByVal objNewCrossword As CCrossword, _
                                Optional ByVal intRow As Integer = 0, _
                                Optional ByVal intStartCol As Integer = 0) As Boolean

        ' Across counterpart of PlaceVerticalWord, with the same numbering and MyCrosswords rules.
        ' Its parameters are (row, start column), and it checks nothing itself.
        Try

            Dim c As Integer = 0
            Dim index As Integer = 0
            Dim wordLength As Integer = 0
            Dim crosswordNumber As String = String.Empty
            Dim i As Integer = 0
            Dim intBaseIndex As Integer = 0

            wordLength = objNewCrossword.Characters.Count
            objNewCrossword.Row = intRow

            For index = 0 To wordLength - 1

                objNewCrossword.Characters.Item(index).Row = intRow
                objNewCrossword.Characters.Item(index).Column = intStartCol + index
                intBaseIndex = TempCrosswordTable.Rows.Item(intRow).Cells.Item(intStartCol + index).BaseIndex

                If index = 0 Then 'Add index numbers to clues.

                    CCrossword.CrosswordNumber += 1
                    crosswordNumber = TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(0).Text

                    If crosswordNumber <> String.Empty Then
                        crosswordNumber = crosswordNumber & "|" & CCrossword.CrosswordNumber.ToString
                    Else
                        crosswordNumber = CCrossword.CrosswordNumber.ToString
                    End If

                    TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(0).Text = crosswordNumber

                End If

                TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(1).Text = objNewCrossword.Characters.Item(index).Character
                TempCrosswordTable.Cells.Item(intBaseIndex).Labels.Item(1).OriginalTextCase = objNewCrossword.Characters(index).CharOriginalCase

            Next


            objNewCrossword.Orientation = "across"

            MyCrosswords.Add(objNewCrossword)

            Return True

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try


    End Function

    Public Sub ShowUnplacedWords()
        ' Lists each leftover word's original spelling, indented and one per line, in an
        ' information box titled with the application name. Nothing is shown when UnplacedWords is
        ' empty.
        Try

            Dim i As Integer
            Dim u As Integer
            Dim s As String
            Dim wrd As String

            If UnplacedWords.Count > 0 Then

                i = 0
                u = UnplacedWords.Count
                s = String.Empty

                For i = 0 To UnplacedWords.Count - 1
                    s = s & "    " & UnplacedWords(i).Word & Chr(13) & Chr(10)
                Next

                If UnplacedWords.Count = 1 Then
                    wrd = " word"
                Else
                    wrd = " words"
                End If

                MessageBox.Show("The words listed below could not be placed in the Crossword." & _
                    Chr(13) & Chr(10) & _
                    "To place all the words, try generating a new Crossword or " & _
                    Chr(13) & Chr(10) & _
                    "decrease the Crossword Square Size." & _
                    Chr(13) & Chr(10) & _
                    Chr(13) & Chr(10) & _
                    s, _
                    MStart.Workspace.ApplicationName, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information)

            End If

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try


    End Sub

    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)

        ' Reads a saved activity XML file. The settings come first and are applied to the property
        ' groups by name; then, unless blnLoadSettingsOnly is True, the saved word list and its
        ' file path are read. Grid contents are not read here; GetActivityData reads them. The
        ' base class's common settings are loaded first from the same file.
        Try

            Dim ActivitySettings As CDataCollection
            'Must be added to the SaveAs function below.
            Dim ActivityData As CDataCollection
            Dim CrosswordTables As CDataCollection
            Dim CSelectedItem As CDataItem
            Dim WordItem As CWordItem

            LoadCommonActivitySettings(strFilePath)

            ActivitySettings = New CDataCollection
            ActivityData = New CDataCollection
            CrosswordTables = New CDataCollection

            Dim objXPathDoc As XPathDocument
            Dim objXPathNav As XPathNavigator
            Dim objXPathNodeIter As XPathNodeIterator
            Dim objXPathNodeIterA As XPathNodeIterator
            Dim objXPathNodeIterB As XPathNodeIterator
            Dim objXPathNodeIterC As XPathNodeIterator
            Dim objXPathNodeIterD As XPathNodeIterator

            Try

                Dim objReaderSettings As New XmlReaderSettings
                ' Ignoring DTDs and setting no resolver means the reader neither processes
                ' document type definitions nor fetches external resources while loading the file.
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing

                Using objXmlReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objXPathDoc = New XPathDocument(objXmlReader)
                End Using

            Catch exIgnore As Exception
                ' An unreadable or malformed file ends the load silently. The properties set here
                ' stay unchanged, while the common settings loaded above remain applied.
                Exit Sub
            End Try

            objXPathNav = objXPathDoc.CreateNavigator
            ' Matches elements named ActivitySettings under the given namespace URI; both the
            ' local name and the URI must agree.
            objXPathNodeIter = objXPathNav.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)

            objXPathNodeIter.MoveNext()

            ' Collects Name, Type and Value triples from three depths below each child of
            ' ActivitySettings into one flat list. A Name element starts a new item, and a Value
            ' element completes it and adds it. The elements must therefore appear in that order,
            ' as SaveSpecificProperties writes them. A property that holds nested groups has no
            ' Value of its own and adds nothing at its level.
            objXPathNodeIterA = objXPathNodeIter.Current.SelectChildren(XPathNodeType.Element)

            While objXPathNodeIterA.MoveNext()

                objXPathNodeIterB = objXPathNodeIterA.Current.SelectChildren(XPathNodeType.Element)

                Dim strA As String
                Dim strB As String

                While objXPathNodeIterB.MoveNext()

                    strA = objXPathNodeIterB.Current.Name

                    Select Case strA

                        Case "Name"

                            CSelectedItem = New CDataItem
                            CSelectedItem.ItemA = objXPathNodeIterB.Current.Value

                        Case "Type"

                            CSelectedItem.ItemB = objXPathNodeIterB.Current.Value

                        Case "Value"

                            CSelectedItem.ItemC = objXPathNodeIterB.Current.Value
                            ActivitySettings.Add(CSelectedItem)

                    End Select

                    objXPathNodeIterC = objXPathNodeIterB.Current.SelectChildren(XPathNodeType.Element)

                    While objXPathNodeIterC.MoveNext()

                        strB = objXPathNodeIterC.Current.Name

                        Select Case strB

                            Case "Name"

                                CSelectedItem = New CDataItem
                                CSelectedItem.ItemA = objXPathNodeIterC.Current.Value

                            Case "Type"

                                CSelectedItem.ItemB = objXPathNodeIterC.Current.Value

                            Case "Value"

                                CSelectedItem.ItemC = objXPathNodeIterC.Current.Value
                                ActivitySettings.Add(CSelectedItem)

                        End Select

                        objXPathNodeIterD = objXPathNodeIterC.Current.SelectChildren(XPathNodeType.Element)

                        Dim strC As String

                        While objXPathNodeIterD.MoveNext()

                            strC = objXPathNodeIterD.Current.Name

                            Select Case strC

                                Case "Name"

                                    CSelectedItem = New CDataItem
                                    CSelectedItem.ItemA = objXPathNodeIterD.Current.Value

                                Case "Type"

                                    CSelectedItem.ItemB = objXPathNodeIterD.Current.Value

                                Case "Value"

                                    CSelectedItem.ItemC = objXPathNodeIterD.Current.Value
                                    ActivitySettings.Add(CSelectedItem)

                            End Select

                        End While

                    End While

                End While

            End While

            ' Set while the values are applied, so ChangeSquareSize, which returns while this flag
            ' is set, does not regenerate on each font or size assignment.
            LoadingProperties = True

            For Each CSelectedItem In ActivitySettings

                Select Case CSelectedItem.ItemA

                    ' Each setting has its own Try, so a bad value leaves that property as it was
                    ' and the rest still load. Keys are matched by name alone, whatever their
                    ' depth. AnswerFont and ActivityFont both set the activity font, and the two
                    ' text case names both set the text case.
                    Case "AnswerFont", "ActivityFont"

                        Try
                            ' Font and colour values pass through MUtilities.GetShortFontString or
                            ' GetShortColorString before assignment; other values are assigned as
                            ' the stored text.
                            General.ActivityFont = MUtilities.GetShortFontString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "AnswerTextCase", "ActivityTextCase"

                        Try
                            General.ActivityTextCase = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "Hints"

                        Try
                            Hints.Hints = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "HintColor"

                        Try
                            Hints.HintColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "NumbersColor"

                        Try
                            Numbers.NumbersColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "NumbersFont"

                        Try
                            Numbers.NumbersFont = MUtilities.GetShortFontString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "SquareSize"

                        Try
                            General.SquareSize = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CrosswordColor"

                        Try
                            General.CrosswordColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "BackgroundColor"

                        Try
                            General.BackgroundColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "CrosswordBorder"

                        Try
                            General.CrosswordBorder = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "OrphanedSquares"

                        Try
                            General.OrphanedSquares = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "AllowUnconnected"

                        Try
                            General.AllowUnconnected = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "ActivityMaximumWords"

                        Try
                            General.ActivityMaximumWords = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "AnswerColor"

                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "GridColumns"

                        Try
                            ' GridColumns and GridRows set the size that CreateTables builds when
                            ' a saved grid is reopened.
                            General.GridColumns = CInt(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "GridRows"

                        Try

                            General.GridRows = CInt(CSelectedItem.ItemC)

                        Catch ex As Exception
                        End Try

                    Case "CluesVisible"

                        Try
                            Clues.CluesVisible = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CluesColor"

                        Try
                            Clues.CluesColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "CluesFont"

                        Try
                            Clues.CluesFont = MUtilities.GetShortFontString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "CluesHeadingAcross"

                        Try
                            Clues.Headings.CluesHeadingAcross = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CluesHeadingDown"

                        Try
                            Clues.Headings.CluesHeadingDown = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CluesHeadingColor"

                        Try
                            Clues.Headings.CluesHeadingColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "CluesHeadingFont"

                        Try
                            Clues.Headings.CluesHeadingFont = MUtilities.GetShortFontString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankFont"

                        Try
                            WordBank.WordBankFont = MUtilities.GetShortFontString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankColor"

                        Try
                            WordBank.WordBankColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankVisible"

                        Try
                            WordBank.WordBankVisible = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankNumbered"

                        Try
                            WordBank.WordBankNumbered = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankTextCase"

                        Try
                            WordBank.WordBankTextCase = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankWordOrder"

                        Try
                            WordBank.WordBankWordOrder = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankColumns"

                        Try
                            WordBank.WordBankColumns = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderVisible"

                        Try
                            WordBank.WBBorder.WordBankBorderVisible = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderColor"

                        Try
                            WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(CSelectedItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderWidth"

                        Try
                            WordBank.WBBorder.WordBankBorderWidth = CSelectedItem.ItemC
                        Catch ex As Exception
                        End Try


                End Select

            Next

            LoadingProperties = False

            ' Initiate() passes True, so a new activity takes only the look of the defaults file.
            If blnLoadSettingsOnly Then

                Exit Sub

            End If

            ' Each child of WordList becomes one CWordItem appended to WordList, which is not
            ' cleared first. Selected, Active and Placed parse the True or False text written by
            ' Boolean.ToString. A value that fails to parse goes to the outer HandleException and
            ' stops the rest of the load.
            objXPathNodeIter = objXPathNav.SelectDescendants("WordList", "Schoolhouse Technologies", True)

            objXPathNodeIter.MoveNext()

            objXPathNodeIterA = objXPathNodeIter.Current.SelectChildren(XPathNodeType.Element)

            While objXPathNodeIterA.MoveNext()

                WordItem = New CWordItem

                objXPathNodeIterB = objXPathNodeIterA.Current.SelectChildren(XPathNodeType.Element)

                Dim s As String

                While objXPathNodeIterB.MoveNext()

                    s = objXPathNodeIterB.Current.Name

                    Select Case s

                        Case "Word"

                            WordItem.Word = objXPathNodeIterB.Current.Value

                        Case "Clue"

                            WordItem.Clue = objXPathNodeIterB.Current.Value

                        Case "Selected"

                            WordItem.Selected = Boolean.Parse(objXPathNodeIterB.Current.Value)

                        Case "Active"

                            WordItem.Active = Boolean.Parse(objXPathNodeIterB.Current.Value)

                        Case "Placed"

                            WordItem.Placed = Boolean.Parse(objXPathNodeIterB.Current.Value)

                        Case "WordNumber"

                            WordItem.WordNumber = CInt(objXPathNodeIterB.Current.Value)

                    End Select

                End While

                WordList.Add(WordItem)

            End While

            ' Only a FilePath child is read; its value restores WordListFilePath.
            objXPathNodeIter = objXPathNav.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)

            objXPathNodeIter.MoveNext()

            objXPathNodeIterA = objXPathNodeIter.Current.SelectChildren(XPathNodeType.Element)

            Dim str As String

            While objXPathNodeIterA.MoveNext()

                str = objXPathNodeIterA.Current.Name

                Select Case str

                    Case "FilePath"

                        WordListFilePath = objXPathNodeIterA.Current.Value

                End Select

            End While

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    '********************************************************************************
    '*** This method must be implemented according to your particular structures. ***
    '********************************************************************************

    Private Sub GetActivityData()

        ' Restores the saved grid contents into the CrosswordTable built by CreateTables, and the
        ' saved words into MyCrosswords. ActivityFilePath is set by Initiate(strFilePath); when it
        ' is empty, the defaults file is read instead. The method returns quietly when that file
        ' is missing or cannot be parsed.
        Try

            Dim strPath As String

            If ActivityFilePath = String.Empty Then
                strPath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strPath = ActivityFilePath
            End If

            If System.IO.File.Exists(strPath) = False Then
                Exit Sub
            End If

            Dim objXPathDoc As XPathDocument
            Dim objXPathNav As XPathNavigator
            Dim objXPathNodeIter As XPathNodeIterator
            Dim objXPathNodeIterA As XPathNodeIterator
            Dim objXPathNodeIterB As XPathNodeIterator
            Dim objXPathNodeIterC As XPathNodeIterator
            Dim s As String

            Try
                Dim objReaderSettings As New XmlReaderSettings
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing

                Using objXmlReader As XmlReader = XmlReader.Create(strPath, objReaderSettings)
                    objXPathDoc = New XPathDocument(objXmlReader)
                End Using

            Catch exIgnore As Exception
                Exit Sub
            End Try

            objXPathNav = objXPathDoc.CreateNavigator
            objXPathNodeIter = objXPathNav.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)

            Dim objCell As CCell
            Dim objLabel As CLabel

            objXPathNodeIter.MoveNext()

            objXPathNodeIterA = objXPathNodeIter.Current.SelectChildren(XPathNodeType.Element)

            While objXPathNodeIterA.MoveNext()

                s = objXPathNodeIterA.Current.Name.ToString
                ' The cell index follows the four letters of "Cell" in the element name, so Cell37
                ' is cell 37, matching the names SaveSpecificProperties writes.
                objCell = CrosswordTable.Cells.Item(Integer.Parse(s.Substring(4)))

                objXPathNodeIterB = objXPathNodeIterA.Current.SelectChildren(XPathNodeType.Element)

                While objXPathNodeIterB.MoveNext()

                    s = objXPathNodeIterB.Current.Name.ToString
                    ' Label names work the same way after the five letters of "Label": Label0 is
                    ' the number and Label1 the letter.
                    objLabel = objCell.Labels.Item(Integer.Parse(s.Substring(5)))

                    objXPathNodeIterC = objXPathNodeIterB.Current.SelectChildren(XPathNodeType.Element)

                    While objXPathNodeIterC.MoveNext()

                        Dim str As String

                        str = objXPathNodeIterC.Current.Name

                        Select Case str

                            Case "Text"

                                objLabel.Text = objXPathNodeIterC.Current.Value

                            Case "Original"

                                objLabel.OriginalTextCase = objXPathNodeIterC.Current.Value

                            Case "State"

                                ' State is parsed by MUtilities.GetBooleanFromString into the
                                ' label's Blank flag.
                                objLabel.Blank = MUtilities.GetBooleanFromString(objXPathNodeIterC.Current.Value)

                        End Select

                    End While

                End While

            End While

            Dim objNewCrosswordCollection As CCrosswordsCollection
            Dim objNewCrossword As CCrossword

            objNewCrosswordCollection = MyCrosswords

            ' Saved crosswords are appended to MyCrosswords in file order with their printed
            ' IndexNumber. Only the word, clue, orientation and number come back; no placement
            ' positions are stored.
            objXPathNodeIter = objXPathNav.SelectDescendants("Crosswords", "Schoolhouse Technologies", True)

            objXPathNodeIter.MoveNext()

            objXPathNodeIterA = objXPathNodeIter.Current.SelectChildren(XPathNodeType.Element)

            While objXPathNodeIterA.MoveNext()

                objNewCrossword = New CCrossword

                objXPathNodeIterB = objXPathNodeIterA.Current.SelectChildren(XPathNodeType.Element)

                While objXPathNodeIterB.MoveNext()

                    Dim str As String

                    str = objXPathNodeIterB.Current.Name

                    Select Case str

                        Case "Word"

                            objNewCrossword.Word = objXPathNodeIterB.Current.Value

                        Case "Clue"

                            objNewCrossword.Clue = objXPathNodeIterB.Current.Value

                        Case "Orientation"

                            objNewCrossword.Orientation = objXPathNodeIterB.Current.Value

                        Case "IndexNumber"

                            objNewCrossword.IndexNumber = Integer.Parse(objXPathNodeIterB.Current.Value)

                    End Select

                End While

                objNewCrosswordCollection.Add(objNewCrossword)

            End While

            objXPathDoc = Nothing
            objXPathNav = Nothing

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)

        ' Writes this activity into the open writer. An ActivitySettings section is always
        ' written. Unless blnSaveSettingsOnly is True, the grid cells, placed crosswords, word
        ' list and word list path follow. LoadActivitySettings and GetActivityData parse these
        ' element names and their order, so any change here needs the same change on the reading
        ' side.
        Try

            Dim arrProps() As System.Reflection.PropertyInfo
            Dim intCount As Integer = 0
            Dim j As Integer = 0
            Dim objNewCell As CCell
            Dim nClr As Color
            Dim objNewCrossword As CCrossword
            Dim objLabelx As CLabel
            Dim objPage As CPage
            Dim pi As System.Reflection.PropertyInfo
            Dim objCrosswordx As CCrossword
            Dim objWordItem As CWordItem
            Dim FontStr As String
            Dim ColorStr As String

            ' Reflection picks up every public property of the runtime type, inherited ones
            ' included, and each becomes a Property element with a Name and a Type.
            arrProps = Me.GetType.GetProperties()

            objXMLTextWriter.WriteStartElement("ActivitySettings")

            For Each pi In arrProps

                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", pi.Name)
                objXMLTextWriter.WriteElementString("Type", pi.PropertyType.Name)

                Select Case pi.PropertyType.Name

                    ' Font and Color properties get no Value element. The five property groups
                    ' write their own nested content in place of a Value.
                    Case "Font", "Color"

                    Case "CCrosswordProperties"

                        SaveProperties(objXMLTextWriter, General)

                    Case "CNumberProperties"

                        SaveProperties(objXMLTextWriter, Numbers)

                    Case "CHintsProperties"

                        SaveProperties(objXMLTextWriter, Hints)

                    Case "CCluesPropertiesB"

                        Clues.SavePropertiesEx(objXMLTextWriter)

                    Case "CWordBankPropertiesA"

                        WordBank.SavePropertiesEx(objXMLTextWriter)


                    Case Else

                        ' Any other property is saved as the text of its value.
                        objXMLTextWriter.WriteElementString("Value", pi.GetValue(Me, Nothing).ToString)


                End Select

                objXMLTextWriter.WriteEndElement()


            Next


            objXMLTextWriter.WriteEndElement()

            If blnSaveSettingsOnly Then
                Exit Sub
            End If

            Dim intLabelCount As Integer = 0
            Dim intCellCount As Integer = 0

            objXMLTextWriter.WriteStartElement("ActivityData")

            intCellCount = 0

            ' Cells are written in CrosswordTable order as Cell0, Cell1 and so on, with their
            ' labels as Label0 and Label1. Each label carries its Text, its original-case text and
            ' its Blank flag, and GetActivityData uses these numbers as indexes.
            For Each objNewCell In CrosswordTable.Cells

                objXMLTextWriter.WriteStartElement("Cell" & intCellCount.ToString)
                intCellCount += 1
                intLabelCount = 0

                For Each objLabelx In objNewCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & intLabelCount.ToString)
                    objXMLTextWriter.WriteElementString("Text", objLabelx.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabelx.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objLabelx.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLabelCount += 1
                Next

                objXMLTextWriter.WriteEndElement()

            Next

            objXMLTextWriter.WriteEndElement()

            intLabelCount = 0

            objXMLTextWriter.WriteStartElement("Crosswords")

            ' Crosswords are named by position only; the counter, reused from the labels above,
            ' was reset to zero just before.
            For Each objCrosswordx In MyCrosswords

                objXMLTextWriter.WriteStartElement("Crossword" & intLabelCount.ToString)
                objXMLTextWriter.WriteElementString("Word", objCrosswordx.Word.ToString)
                objXMLTextWriter.WriteElementString("Clue", objCrosswordx.Clue.ToString)
                objXMLTextWriter.WriteElementString("Orientation", objCrosswordx.Orientation.ToString)
                objXMLTextWriter.WriteElementString("IndexNumber", objCrosswordx.IndexNumber.ToString)
                objXMLTextWriter.WriteEndElement()

                intLabelCount += 1

            Next

            objXMLTextWriter.WriteEndElement()

            'The WordList property of Workspace always holds the currently 
            'selected word list, regardless of whether or not its associated 
            'with a Word List file.
            objXMLTextWriter.WriteStartElement("WordList")

            For Each objWordItem In WordList

                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objWordItem.Clue)
                objXMLTextWriter.WriteElementString("Selected", objWordItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objWordItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objWordItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objWordItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()

            Next

            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            'Fix for 2.7.4
            'In the event that a user gets a disk space error
            'we will throw the error to the Workspace class which 
            'will handle it.
            If ex.Message.Trim() = "There is not enough space on the disk." Then
                ' Rethrowing passes this one error, recognised by its exact message text, up to
                ' the caller. Every other error is handled here, and the save call returns
                ' normally.
                Throw
            Else
                HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub

    Overrides Sub Draw(ByVal intPageNumber As Integer, _
                       ByVal objGraphics As System.Drawing.Graphics, _
                       ByVal intLeftOffSet As Integer, _
                       ByVal intTopOffSet As Integer, _
                       ByVal sngZoom As Single, _
                       ByVal objStringFormat As System.Drawing.StringFormat)

        ' Paints the clues and the word bank for the requested page, then, on page 0 only, the
        ' grid: all fills first, then borders and labels, then the outline. Every position is
        ' scaled by sngZoom and shifted by the offsets. Example: a cell at left 100 with zoom 1.5
        ' and offset 20 is drawn at x 130.
        Try

            Dim r As RectangleF
            Dim brushCell As SolidBrush
            Dim objCapsule As CCapsule
            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objFont As Font
            Dim oL As CLabel
            Dim l As CLine
            Dim pen As Pen
            Dim rectangle As CRectangle
            Dim row As CRow
            Dim table As CTable
            Dim rectbrush As SolidBrush
            Dim borderRect As Rectangle
            Dim rectF As RectangleF
            Dim i As Single
            Dim x As Single
            Dim y As Single
            Dim h As Single
            Dim w As Single
            Dim startP As Single
            Dim endP As Single
            Dim YP As Single
            Dim drawRect As RectangleF

            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            Select Case intPageNumber

                Case 0

                    table = CrosswordTable

                    ' Filling every cell before any border is drawn stops a later cell's fill from
                    ' covering a border line it shares with a neighbour.
                    For Each objCell In table.Cells

                        x = (objCell.Left * sngZoom) - intLeftOffSet
                        y = (objCell.Top * sngZoom) - intTopOffSet
                        w = objCell.Width * sngZoom
                        h = objCell.Height * sngZoom
                        drawRect = New RectangleF(x, y, w, h)
                        r = drawRect

                        brushCell = New SolidBrush(objCell.BackColor)
                        objGraphics.FillRectangle(brushCell, r)
                        brushCell.Dispose()


                    Next

                    For Each objCell In table.Cells

                        x = (objCell.Left * sngZoom) - intLeftOffSet
                        y = (objCell.Top * sngZoom) - intTopOffSet
                        w = objCell.Width * sngZoom
                        h = objCell.Height * sngZoom

                        ' Each border side is drawn as a separate line with a pen width scaled by
                        ' zoom. Edges shared by neighbouring lettered squares are therefore drawn
                        ' twice in the same place.
                        If objCell.Borders.Visible Then

                            i = objCell.Borders.Width * sngZoom

                            If objCell.Borders.Top Then

                                startP = x
                                endP = startP + w
                                YP = y
                                pen = New Pen(objCell.Borders.Color, i)
                                objGraphics.DrawLine(pen, startP, YP, endP, YP)
                                pen.Dispose()

                            End If

                            If objCell.Borders.Left Then

                                startP = x
                                endP = startP
                                YP = y
                                pen = New Pen(objCell.Borders.Color, i)
                                objGraphics.DrawLine(pen, startP, YP, endP, YP + h)
                                pen.Dispose()


                            End If

                            If objCell.Borders.Right Then

                                startP = x + w
                                endP = startP
                                YP = y
                                pen = New Pen(objCell.Borders.Color, i)
                                objGraphics.DrawLine(pen, startP, YP, endP, YP + h)
                                pen.Dispose()

                            End If

                            If objCell.Borders.Bottom Then

                                startP = x
                                endP = startP + w
                                YP = y + h
                                pen = New Pen(objCell.Borders.Color, i)
                                objGraphics.DrawLine(pen, startP, YP, endP, YP)
                                pen.Dispose()


                            End If

                        End If

                        ' Each cell has a number label and a letter label. With answers hidden,
                        ' every label draws its Text in FontColor, which leaves letters
                        ' transparent unless they are hints. With answers shown, the letter label,
                        ' marked as the answer, draws AnswerText in AnswerFontColor, while the
                        ' number label draws as usual.
                        For Each oL In objCell.Labels

                            If Not MGlobalVariables.Global.ShowAnswers Then

                                x = (oL.Left * sngZoom) - intLeftOffSet
                                y = (oL.Top * sngZoom) - intTopOffSet
                                w = oL.Width * sngZoom
                                h = oL.Height * sngZoom
                                drawRect = New RectangleF(x, y, w, h)
                                r = drawRect

                                ' A new font at the zoomed size is built for each label and
                                ' disposed after drawing. The shared objStringFormat is set to the
                                ' label's alignment every time, because it is reused across
                                ' labels.
                                objFont = New Font(oL.Font.Name, oL.Font.Size * sngZoom, oL.Font.Style)
                                objStringFormat.LineAlignment = oL.Format.LineAlignment
                                objStringFormat.Alignment = oL.Format.Alignment

                                rectbrush = New SolidBrush(oL.FontColor)

                                ' Letters are drawn inside their square's rectangle so the
                                ' alignment takes effect; numbers are drawn at their top-left
                                ' point.
                                If oL.DrawInRectangle Then
                                    objGraphics.DrawString(oL.Text, objFont, rectbrush, r, objStringFormat)
                                Else
                                    objGraphics.DrawString(oL.Text, objFont, rectbrush, x, y, objStringFormat)
                                End If
                                objFont.Dispose()
                                rectbrush.Dispose()

                            Else

                                If oL.Answer Then

                                    x = (oL.Left * sngZoom) - intLeftOffSet
                                    y = (oL.Top * sngZoom) - intTopOffSet
                                    w = oL.Width * sngZoom
                                    h = oL.Height * sngZoom
                                    drawRect = New RectangleF(x, y, w, h)
                                    r = drawRect

                                    objFont = New Font(oL.Font.Name, oL.Font.Size * sngZoom, oL.Font.Style)
                                    objStringFormat.LineAlignment = oL.Format.LineAlignment
                                    objStringFormat.Alignment = oL.Format.Alignment

                                    rectbrush = New SolidBrush(oL.AnswerFontColor)

                                    If oL.DrawInRectangle Then
                                        objGraphics.DrawString(oL.AnswerText, objFont, rectbrush, r, objStringFormat)
                                    Else
                                        objGraphics.DrawString(oL.AnswerText, objFont, rectbrush, x, y, objStringFormat)
                                    End If
                                    objFont.Dispose()
                                    rectbrush.Dispose()

                                Else

                                    x = (oL.Left * sngZoom) - intLeftOffSet
                                    y = (oL.Top * sngZoom) - intTopOffSet
                                    w = oL.Width * sngZoom
                                    h = oL.Height * sngZoom
                                    drawRect = New RectangleF(x, y, w, h)
                                    r = drawRect

                                    objFont = New Font(oL.Font.Name, oL.Font.Size * sngZoom, oL.Font.Style)
                                    objStringFormat.LineAlignment = oL.Format.LineAlignment
                                    objStringFormat.Alignment = oL.Format.Alignment

                                    rectbrush = New SolidBrush(oL.FontColor)

                                    If oL.DrawInRectangle Then
                                        objGraphics.DrawString(oL.Text, objFont, rectbrush, r, objStringFormat)
                                    Else
                                        objGraphics.DrawString(oL.Text, objFont, rectbrush, x, y, objStringFormat)
                                    End If
                                    objFont.Dispose()
                                    rectbrush.Dispose()

                                End If

                            End If

                        Next


                    Next

                    For Each rectangle In table.Rectangles

                        If rectangle.Visible Then

                            i = rectangle.LineWidth * sngZoom
                            x = (rectangle.Left * sngZoom) - intLeftOffSet
                            y = (rectangle.Top * sngZoom) - intTopOffSet
                            w = rectangle.Width * sngZoom
                            h = rectangle.Height * sngZoom


                            ' A zero line width skips the outline, even when it is visible.
                            If rectangle.LineWidth <> 0 Then

                                pen = New Pen(rectangle.Color, i)
                                objGraphics.DrawRectangle(pen, x, y, w, h)
                                pen.Dispose()

                            End If

                        End If

                    Next

            End Select

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub ChangeSquareSize(ByVal sender As Object, ByVal e As MyEventArgs.ChangeSquareSizeEventArgs)
        ' Resizes the grid letters to e.Size and the numbers to 60% of that, then regenerates the
        ' crossword, which produces a new random layout. It does nothing while LoadingProperties
        ' is set. It sets that flag itself while writing the two fonts, so any ChangeSquareSize
        ' raised by those writes returns at once.
        Try
            If LoadingProperties Then Exit Sub

            Dim sFont As String = String.Empty

            Dim nSize As Integer
            Dim nSizex As Single
            Dim objNewFont As Font

            '*** Set font.

            MUtilities.CatchFontError()
            ' Keeps the current activity font's name and style and changes only its size.
            objNewFont = New Font(General.MyActivityFont.Name, e.Size, General.MyActivityFont.Style)
            LoadingProperties = True
            sFont = MUtilities.GetShortStringFromFont(objNewFont)
            General.ActivityFont = sFont

            '*** Set Numbers font size to 60% of ActivityFont.

            nSize = CInt(e.Size * 0.6)
            nSizex = nSize

            objNewFont = New Font(Numbers.MyNumbersFont.Name, nSizex, Numbers.MyNumbersFont.Style)

            sFont = MUtilities.GetShortStringFromFont(objNewFont)
            Numbers.NumbersFont = sFont

            LoadingProperties = False

            ' The property grid is refreshed so the new font values appear before the slow
            ' regeneration starts.
            Display.PropertyGrid.Refresh()

            Generate()

        Catch ex As Exception

            HandleException(m_strModuleName, ex)

        End Try

    End Sub

End Class
