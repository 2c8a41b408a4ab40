Option Explicit On 

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Reflection

<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CFrameworkActivity
    Inherits CWordListActivity

    ''' <summary>
    ''' Passed with every caught exception to MExceptionHandler so reports name this class.
    ''' </summary>
    Private m_strModuleName As String = "CFrameworkActivity"
    ''' <summary>
    ''' Shared by all instances and raised once per construction, so Initiate and InitiateFromWizard
    ''' build default titles such as "Framework 1" and "Framework 2" within one run.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0
    ''' <summary>
    ''' Builds, measures and draws the word bank; AddWordBank fills it from FramewordsBank, and Draw
    ''' passes it each page number and leaves the choice of page to it.
    ''' </summary>
    Public MyWordBank As New CFrameWordBank

    ''' <summary>
    ''' Flat item list handed to MyWordBank. For each letter count in turn, GetFrameWordBank
    ''' rebuilds it as a blank spacer, a "&lt;length&gt; &lt;heading&gt;" line and then the words of
    ''' that length.
    ''' </summary>
    Public FramewordsBank As New CWordList

    ''' <summary>
    ''' Words still waiting for a square during generation. GenerateActivityData removes each entry
    ''' as its word lands. The entries left afterwards mark those words as unplaced in both word
    ''' lists, and ShowUnplacedWords lists them.
    ''' </summary>
    Private UnplacedWords As New CFrameWordsCollection
    ''' <summary>
    ''' Words placed in the scratch grid, each with its orientation ("across" or "down") and the row
    ''' and column of every letter. The crossing searches scan it, and SaveSpecificProperties saves
    ''' it as the Framewords element.
    ''' </summary>
    Public MyCrosswords As New CFrameWordsCollection
    Public CrosswordArea As New CTable
    ''' <summary>
    ''' Page-wide scratch grid where placement happens. Its Rows and Columns hold index cells whose
    ''' BaseIndex points into Cells, so the same square can be reached by row and column or by
    ''' column and row.
    ''' </summary>
    Private TempCrosswordTable As New CTable
    ''' <summary>
    ''' Grid that is formatted, laid out, drawn and saved. Its Rows and Columns only carry position
    ''' and size, and its cells are found through the row-major index.
    ''' </summary>
    Public CrosswordTable As New CTable
    ''' <summary>
    ''' Current row count of the scratch grid. CreateActivityElements seeds it with half the word
    ''' count, and AddRowToGrid adds one row before each rebuild.
    ''' </summary>
    Private m_intStartRows As Integer
    ''' <summary>
    ''' Number of rows that fit in the first page's work area at the current square size. It is the
    ''' ceiling on how far GenerateActivityData grows the scratch grid.
    ''' </summary>
    Private m_intMaxRows As Integer

#Region " Fields "
    ' This private variable (GeneralProperties) will be used to hold the value 
    ' of the General property; the default value of this variable sets the default 
    ' value of the General property
    Private _general As New CFrameworkProperties
    Private _hints As New CHintsProperties
    Private _wordbank As New CWordBankPropertiesB
#End Region ' Fields

#Region " Properties "
    ''' <summary>
    ''' The PropertyOrder values 0, 2 and 3 rank the three settings groups: General, then Hints,
    ''' then Word Bank.
    ''' </summary>
    <PropGridX.PropertyOrder(0)> _
    <PropGridX.DisplayName("General")> _
    Public Property General() As CFrameworkProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CFrameworkProperties)
            ' New attaches its handlers to the objects held at construction time. An object
            ' assigned later through this setter, or through the Hints or WordBank setters, gets
            ' no handlers from this class.
            _general = Value
        End Set
    End Property

    <PropGridX.PropertyOrder(2)> _
    <PropGridX.DisplayName("Hints")> _
    Public Property Hints() As CHintsProperties
        Get
            Return _hints
        End Get
        Set(ByVal Value As CHintsProperties)
            _hints = Value
        End Set
    End Property

    <PropGridX.DisplayName("Word Bank")> _
    <PropGridX.PropertyOrder(3)> _
    Public Property WordBank() As CWordBankPropertiesB
        Get
            Return _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesB)
            _wordbank = Value
        End Set
    End Property

#End Region

#Region " New "

    Public Sub New()
        MyBase.New()
        Try
            ' Counted before anything else, so the instance number in the default title is taken
            ' even if a later step throws.
            ActivityCount += 1
            ActivityName = "Framework"
            ' Shows this activity's settings groups in the shared property grid.
            Display.PropertyGrid.SelectedObject = Me
            ' Edits in any settings group raise DocumentRefresh or DocumentGenerate, and both are
            ' routed to this activity's handlers of the same names.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Hints.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Hints.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            ' The word bank's border group is a separate object with its own events, so it is
            ' subscribed as well to reach the same handlers.
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate

            ' Square-size edits go to ChangeSquareSize, which rescales the letter font and
            ' regenerates the puzzle.
            AddHandler General.ChangeSquareSize, AddressOf ChangeSquareSize

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

#End Region

#Region " Initiate "
    ''' <summary>
    ''' Starts a new, untitled activity. Defaults come from the per-activity settings file in the
    ''' application data folder when that file exists.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            'set the file name and path
            Dim strFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & Me.ActivityName.ToLower & ".xml"
            ActivityTitle = ActivityName + " " + CType(ActivityCount, String)
            ' The file name is the lower-cased ActivityName plus ".xml", so "framework.xml".
            ' Without that file the class defaults stay in force.
            If File.Exists(strFilePath) Then
                ' True loads only the settings section, so any word list or word-list path stored
                ' in the default file is not read here.
                LoadActivitySettings(strFilePath, True)
            End If
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a saved activity. The whole file is read, including the word list and its source path,
    ''' and the file's name becomes the title.
    ''' </summary>
    Public Overloads Overrides Sub Initiate(ByVal strFilePath As String)

        Try
            ActivityFilePath = strFilePath
            ActivityTitle = Path.GetFileName(strFilePath)
            ' False reads every section; the grid itself is filled later by GetActivityData when
            ' GenerateFromFile runs.
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowWordLists()
            ShowWordList()

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try

    End Sub

    Public Overrides Sub InitiateFromWizard(ByVal [struct] As MyStructures.WizardOptions)

        Try
            Dim strFilePath As String = String.Empty
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & Me.ActivityName.ToLower & ".xml"
            If File.Exists(strFilePath) Then
                ' Passes False, unlike Initiate(), so a word list and word-list path stored in the
                ' default file are also loaded.
                LoadActivitySettings(strFilePath, False)
            End If
            ActivityTitle = ActivityName + " " + CType(ActivityCount, String)

            ' LoadingProperties is raised around the title change. ChangeSquareSize returns early
            ' while it is set, and LoadActivitySettings uses the same flag while it applies
            ' values.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = [struct].WorksheetTitle
            LoadingProperties = False
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub


#End Region

#Region " GenerateNew "

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Shows a blank page with the property grid and zoom prepared. No grid or word bank is built
    ''' until Generate runs.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Me.Zoom = MStart.Workspace.AppSettings.Zoom
            MyBase.DrawPage()
            MStart.Workspace.MenuUpdate()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region " GenerateFromFile "
    ''' <summary>
    ''' Rebuilds the view of a loaded activity without new placement. CreateTables sizes
    ''' CrosswordTable from the saved GridRows and GridColumns, GetActivityData fills its labels and
    ''' MyCrosswords from the file, and formatting, layout, word bank and hints are then recomputed.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' The bar runs from 1 to 64 here. The single steps below are followed by a jump to the
            ' maximum, a short pause, and a reset to 0.
            MStart.Workspace.MyProgressBar.Maximum = 64
            MStart.Workspace.MyProgressBar.Value = 1
            PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()
            IncrementProgressBar(1)
            Me.Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)
            GetWorkingWordList()
            IncrementProgressBar(1)
            ' With no working words nothing is built and only the empty page is drawn.
            If WorkingWordList.Count > 0 Then
                ' Must run before GetActivityData, which looks up each saved cell by its number
                ' and needs those cells to exist already.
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
            MyBase.DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            MStart.Workspace.MyProgressBar.Value = 64
            MStart.Workspace.Update()
            ' Short pause so the full bar is visible before it is cleared.
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
            ' Reports words left over from this instance's last generation; loading a file does
            ' not add to UnplacedWords.
            ShowUnplacedWords()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region " GENERATE "

    ''' <summary>
    ''' Produces a new placement from the current word list and lays it out. Each call reads the
    ''' words in an order newly drawn from CRandomGenerator, so repeated calls can give different
    ''' grids.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Range 1 to 65. GenerateActivityData uses about 50 of it through its per-row steps,
            ' and the single steps here use the rest.
            MStart.Workspace.MyProgressBar.Maximum = 65
            MStart.Workspace.MyProgressBar.Value = 1
            ' All pages are dropped first, because AddWordBank may have added a page for the word
            ' bank in an earlier run.
            Pages.Clear()
            AddNewPage()
            IncrementProgressBar(1)
            UpdateWordList()
            IncrementProgressBar(1)
            LoadWorkingWordList()
            IncrementProgressBar(1)
            If WorkingWordList.Count > 0 Then
                ' Sets the scratch grid's column count and the row bounds m_intStartRows and
                ' m_intMaxRows, all of which GenerateActivityData depends on.
                CreateActivityElements()
                IncrementProgressBar(1)
                GenerateActivityData()
                IncrementProgressBar(1)
                IncrementProgressBar(1)
                LoadPlacedWordList()
                IncrementProgressBar(1)
                GetFormattingProperties()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            MyBase.DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            MStart.Workspace.MyProgressBar.Value = 65
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
            ShowUnplacedWords()
            ActivityIsDirty = True
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region ' GENERATE

#Region " Refresh "
    ''' <summary>
    ''' Re-applies formatting, layout, word bank and hints to the existing CrosswordTable without
    ''' moving any word. Colour, font, case, hint and border edits therefore show while the
    ''' placement stays the same.
    ''' </summary>
    Public Overrides Sub Refresh()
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
            MyBase.DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            MStart.Workspace.MyProgressBar.Value = 8
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
            ActivityIsDirty = True

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Callers set the bar's Minimum and Maximum first, and the value after the addition must stay
    ''' inside that range. Update repaints the workspace so each step shows during long synchronous
    ''' work.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    Public Overrides Function GetMaximumWords() As Integer
        Try
            ' ActivityMaximumWords is stored as text. If it does not parse, the handler runs and
            ' the function returns 0, the Integer default.
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' Always reports True for this activity.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Try
            Return True
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function


#Region "Code to Create Arrays"

#Region "CreateTables"
    ''' <summary>
    ''' Builds an empty CrosswordTable of GridRows by GridColumns for reloading a saved grid. Those
    ''' counts are the ones TransferToCrosswordTable stored after cropping, so the number of cells
    ''' matches the saved Cell elements.
    ''' </summary>
    Public Sub CreateTables()
        Try

            Dim intDi, intCol, intRow, intWidth, intHeight, intArraySize As Integer
            Dim objCurrentCell As CCell
            Dim objCurrentColumn As CColumn
            Dim objCurrentLabel As CLabel
            Dim objCurrentRow As CRow

            intRow = 0
            intCol = 0
            intArraySize = 0
            intHeight = 0
            intWidth = 0
            intDi = 0
            'get the row and column counts from the properties
            intWidth = General.GridColumns
            ' If GridRows or GridColumns is 0, the loops below build nothing and GetActivityData
            ' then finds no cells to fill.
            intHeight = General.GridRows

            'set the array size
            intArraySize = intHeight * intWidth

            ' Cells are added row by row, so the cell at column c and row r has index c + r ×
            ' GridColumns. With 12 columns, row 2 column 3 is index 27.
            For intRow = 0 To intHeight - 1
                For intCol = 0 To intWidth - 1
                    'create a new cell
                    objCurrentCell = New CCell(intCol, intRow)

                    'create a new label
                    objCurrentLabel = New CLabel
                    ' Label 0 ("identifier") and label 1 ("character") are added in that order to
                    ' each cell. The class reads and writes each square's letter through Labels(1)
                    ' and saves both labels as Label0 and Label1.
                    objCurrentCell.Labels.Add(objCurrentLabel, "identifier")
                    'create a new label
                    objCurrentLabel = New CLabel
                    objCurrentCell.Labels.Add(objCurrentLabel, "character")

                    'add the current cell to the cells collection
                    CrosswordTable.Cells.Add(objCurrentCell)
                Next
            Next

            ' Columns and rows are added without cells. ActivityLayout only stores positions and
            ' sizes in them and reads those back for each cell.
            For intCol = 0 To intWidth - 1
                'create a new column
                objCurrentColumn = New CColumn

                CrosswordTable.Columns.Add(objCurrentColumn)
            Next

            For intRow = 0 To intHeight - 1
                'create a new row
                objCurrentRow = New CRow
                CrosswordTable.Rows.Add(objCurrentRow)
            Next

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
#End Region

#Region "AddRowToArray"
    ''' <summary>
    ''' Prepares the scratch grid and the row bounds for GenerateActivityData. m_intMaxRows is how
    ''' many rows fit on the page, m_intStartRows is the starting row count (half the word count,
    ''' capped at that maximum), and only the column count carries over into TempCrosswordTable.
    ''' </summary>
    Public Sub CreateActivityElements()
        Try
            Dim intDi, intCol, intRow, intWidth, intHeight, intArraySize, intMaxCellCount As Integer
            Dim objTempCell As CCell
            Dim objCurrentColumn As CColumn
            Dim objCurrentLabel As CLabel
            Dim objLine As CLine
            Dim objCurrentRow As CRow
            Dim objTempTable As CTable
            Dim sngTotalWidth, sngCellSize, sngTotalHeight, sngLeft, sngTop As Single
            intRow = 0
            intCol = 0
            intArraySize = 0
            intHeight = 0
            intWidth = 0
            sngTotalWidth = 0
            sngTotalHeight = 0
            sngCellSize = 0
            sngLeft = 0
            sngTop = 0
            intMaxCellCount = 0
            intDi = 0
            objTempTable = Me.Pages(0).WorkArea
            TempCrosswordTable.Width = objTempTable.Width
            TempCrosswordTable.Height = objTempTable.Height
            ' A square is SquareSize × 2 units on a side, and one square is taken off each
            ' direction. For a 500 × 700 work area and SquareSize 10, squares are 20 units, giving
            ' 24 columns and at most 34 rows. Fifteen words give CInt(7.5) = 8 start rows, because
            ' CInt rounds halves to even.
            intMaxCellCount = CInt(General.SquareSize) * 2
            intWidth = CInt(TempCrosswordTable.Width / intMaxCellCount) - 1
            m_intMaxRows = CInt(TempCrosswordTable.Height / intMaxCellCount) - 1
            ' With one word, CInt(0.5) is 0, so the first pass of GenerateActivityData starts from
            ' the single row AddRowToGrid adds.
            m_intStartRows = CInt(Me.WorkingWordList.Count / 2)
            If m_intStartRows > m_intMaxRows Then
                m_intStartRows = m_intMaxRows
            End If
            'set the array size
            intArraySize = m_intStartRows * intWidth

            ' intHeight is still 0 at this point, so the cell and row loops below run no
            ' iterations and only intWidth empty columns are added. AddRowToGrid later reads the
            ' width back from Columns.Count and builds the rows and cells.
            TempCrosswordTable.Cells.Clear()
            TempCrosswordTable.Rows.Clear()
            TempCrosswordTable.Columns.Clear()

            For intRow = 0 To intHeight - 1
                For intCol = 0 To intWidth - 1
                    'create a new cell
                    objTempCell = New CCell(intCol, intRow)

                    'create a new label
                    objCurrentLabel = New CLabel
                    objTempCell.Labels.Add(objCurrentLabel, "identifier")
                    'create a new label
                    objCurrentLabel = New CLabel
                    objTempCell.Labels.Add(objCurrentLabel, "character")

                    'add the current cell to the cells collection
                    TempCrosswordTable.Cells.Add(objTempCell)
                Next
            Next

            For intCol = 0 To intWidth - 1
                'create a new column
                objCurrentColumn = New CColumn
                For intRow = 0 To intHeight - 1
                    objTempCell = New CCell
                    ' Each column index cell points at the Cells position of its square, column
                    ' plus row times the width.
                    objTempCell.BaseIndex = CInt(intCol + (intRow * (intWidth)))
                    objCurrentColumn.Cells.Add(objTempCell)
                Next
                TempCrosswordTable.Columns.Add(objCurrentColumn)
            Next

            For intRow = 0 To intHeight - 1
                'create a new row
                objCurrentRow = New CRow
                For intCol = 0 To intWidth - 1
                    objTempCell = New CCell
                    objTempCell.BaseIndex = intDi
                    objCurrentRow.Cells.Add(objTempCell)
                    intDi += 1
                Next
                TempCrosswordTable.Rows.Add(objCurrentRow)
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
#End Region

#Region "AddRowToGrid"
    ''' <summary>
    ''' Grows the scratch grid by one row and rebuilds it completely, so every letter placed so far
    ''' is discarded. GenerateActivityData calls it before each batch of placement attempts.
    ''' </summary>
    Public Sub AddRowToGrid()
        Try
            Dim intDi, intCol, intRow, intWidth, intHeight, intArraySize As Integer

            Dim objCurrentCell As CCell
            Dim objCurrentColumn As CColumn
            Dim objCurrentLabel As CLabel
            Dim objCurrentRow As CRow

            intRow = 0
            intCol = 0
            intArraySize = 0
            intHeight = 0
            intWidth = 0
            intDi = 0

            ' The shared counter is advanced, so the next call builds one more row again.
            m_intStartRows += 1
            intHeight = m_intStartRows
            ' The width comes from the columns that CreateActivityElements or the previous call
            ' left behind.
            intWidth = TempCrosswordTable.Columns.Count
            'set the array size
            intArraySize = intHeight * intWidth

            ' Cells, rows and columns are all rebuilt, because the index cells in every column
            ' depend on the new row count.
            TempCrosswordTable.Cells.Clear()
            TempCrosswordTable.Rows.Clear()
            TempCrosswordTable.Columns.Clear()

            'enumerate through the number of rows and rows in the capsule
            For intRow = 0 To intHeight - 1
                For intCol = 0 To intWidth - 1
                    'create a new cell
                    objCurrentCell = New CCell(intCol, intRow)

                    'create a new label
                    objCurrentLabel = New CLabel
                    objCurrentCell.Labels.Add(objCurrentLabel, "identifier")
                    'create a new label
                    objCurrentLabel = New CLabel
                    objCurrentCell.Labels.Add(objCurrentLabel, "character")

                    'add the current cell to the cells collection
                    TempCrosswordTable.Cells.Add(objCurrentCell)
                Next
            Next

            For intCol = 0 To intWidth - 1
                'create a new column
                objCurrentColumn = New CColumn
                For intRow = 0 To intHeight - 1
                    objCurrentCell = New CCell
                    ' Columns(c).Cells(r).BaseIndex and Rows(r).Cells(c).BaseIndex both equal c +
                    ' r × width, so either path reaches the same square. With 24 columns, row 2
                    ' column 3 is 51 both ways.
                    objCurrentCell.BaseIndex = intCol + (intRow * intWidth)
                    objCurrentColumn.Cells.Add(objCurrentCell)
                Next
                TempCrosswordTable.Columns.Add(objCurrentColumn)
            Next

            For intRow = 0 To intHeight - 1
                'create a new row
                objCurrentRow = New CRow
                For intCol = 0 To intWidth - 1
                    objCurrentCell = New CCell
                    objCurrentCell.BaseIndex = intDi
                    objCurrentRow.Cells.Add(objCurrentCell)
                    intDi += 1
                Next
                TempCrosswordTable.Rows.Add(objCurrentRow)
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
#End Region

#End Region

#Region "Get Formatting Properties"
    ''' <summary>
    ''' Styles each CrosswordTable square from the General settings. The letter label becomes an
    ''' answer whose shown text is rebuilt from the stored typed letter in the chosen text case.
    ''' Squares holding a letter get the framework colour and empty ones the background colour.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try
            Dim objCurrentCell As CCell
            For Each objCurrentCell In CrosswordTable.Cells
                ' Answer makes Draw show AnswerText in AnswerFontColor when answers are displayed.
                objCurrentCell.Labels(1).Answer = True
                ' Text is rebuilt from OriginalTextCase on each call, so a changed text-case
                ' setting takes effect on Refresh without regenerating.
                objCurrentCell.Labels(1).Text = MUtilities.GetTextCase(objCurrentCell.Labels(1).OriginalTextCase, General.ActivityTextCase)
                objCurrentCell.Labels(1).AnswerText = objCurrentCell.Labels(1).Text
                objCurrentCell.Labels(1).DrawInRectangle = True
                objCurrentCell.Labels(1).Format.Alignment = StringAlignment.Center
                objCurrentCell.Labels(1).Format.LineAlignment = StringAlignment.Center
                objCurrentCell.Borders.Color = General.GridLineColor
                objCurrentCell.Borders.Width = General.GridLineWidth
                objCurrentCell.Labels(1).Font = General.MyActivityFont
                objCurrentCell.Labels(1).AnswerFontColor = General.MyAnswerColor
                ' Tested after the case change. ActivityLayout later gives some enclosed empty
                ' squares a different colour.
                If (objCurrentCell.Labels(1).Text <> String.Empty) Then
                    objCurrentCell.BackColor = General.MyFrameworkColor
                Else
                    objCurrentCell.BackColor = General.MyBackgroundColor
                End If
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
#End Region

#Region "Activity Layout"

#Region " Layout Code"

    ''' <summary>
    ''' Positions CrosswordTable on the first page and completes its visual state: sizes columns,
    ''' rows and cells, borders letter squares, recolours enclosed empty squares and adds the
    ''' outline rectangle. It then builds the word bank and hints, in that order, because
    ''' AddWordBank measures from the grid's final top and height.
    ''' </summary>
    Public Sub ActivityLayout()
        Try
            Dim intDi, intCol, intRow, intWidth, intHeight, intArraySize, intMaxCellCount As Integer
            Dim objTempCell As CCell
            Dim objCurrentColumn As CColumn
            Dim objCurrentLabel As CLabel
            Dim objNewLine As CLine
            Dim objPage As CPage
            Dim objRectangle As CRectangle
            Dim objCurrentRow As CRow
            Dim objTempTable As CTable
            Dim sngGridWidth, sngCellWidth, sngGridHeight, sngCellHeight, sngLeft, sngTop As Single
            Dim blnLeftOpen, blnRightOpen, blnBottomOpen, blnTopOpen As Boolean
            Dim strFrameWordBackColor As String
            Dim intFrameWordBackColor As Integer
            Dim objFrameWordColor As Color

            intRow = 0
            intCol = 0
            intArraySize = 0
            intHeight = 0
            intWidth = 0
            sngGridWidth = 0
            sngCellWidth = 0
            sngGridHeight = 0
            sngCellHeight = 0
            sngLeft = 0
            sngTop = 0
            intMaxCellCount = 0

            objTempTable = Me.Pages(0).WorkArea
            ' Each square is SquareSize × 2 units on a side, the same size CreateActivityElements
            ' used to fit the page.
            intMaxCellCount = CInt(General.SquareSize) * 2
            intHeight = CrosswordTable.Rows.Count
            intWidth = CrosswordTable.Columns.Count
            intRow = intHeight - 1
            sngGridWidth = intWidth * intMaxCellCount
            sngGridHeight = intHeight * intMaxCellCount
            ' The grid is centred horizontally in the work area and flush with its top. In a work
            ' area at left 50 and 500 units wide, 12 columns of 20 units make a 240-unit grid
            ' starting at 50 + 130 = 180.
            sngLeft = objTempTable.Left + ((objTempTable.Width - sngGridWidth) / 2)
            sngTop = objTempTable.Top

            CrosswordTable.Left = sngLeft
            CrosswordTable.Width = sngGridWidth
            CrosswordTable.Height = sngGridHeight
            CrosswordTable.Top = sngTop

            sngCellWidth = intMaxCellCount

            ' Columns are laid out left to right, each starting where the previous one ended;
            ' afterwards sngLeft holds the grid's right edge.
            For Each objCurrentColumn In CrosswordTable.Columns
                objCurrentColumn.Left = sngLeft
                objCurrentColumn.Top = sngTop
                objCurrentColumn.Width = sngCellWidth
                objCurrentColumn.Height = sngGridHeight
                sngLeft = objCurrentColumn.Left + objCurrentColumn.Width
            Next

            sngCellHeight = CInt(intMaxCellCount)

            ' Rows are stacked downward from the grid top. Cells take only Top and Height from
            ' rows, and Left and Width from columns.
            For Each objCurrentRow In CrosswordTable.Rows
                objCurrentRow.Left = sngLeft
                objCurrentRow.Width = sngGridWidth
                objCurrentRow.Height = sngCellHeight
                objCurrentRow.Top = sngTop
                sngTop = objCurrentRow.Top + objCurrentRow.Height
            Next

            ' Each cell finds its column and row through the ColNumber and RowNumber given when it
            ' was created.
            For Each objTempCell In CrosswordTable.Cells
                objTempCell.Left = CrosswordTable.Columns(objTempCell.ColNumber).Left
                objTempCell.Width = CrosswordTable.Columns(objTempCell.ColNumber).Width
                objTempCell.Height = CrosswordTable.Rows(objTempCell.RowNumber).Height
                objTempCell.Top = CrosswordTable.Rows(objTempCell.RowNumber).Top
                ' Only squares holding a letter get borders, so empty squares draw as plain fills.
                If objTempCell.Labels(1).Text <> String.Empty Then
                    objTempCell.Borders.Right = True
                    objTempCell.Borders.Bottom = True
                    objTempCell.Borders.Left = True
                    objTempCell.Borders.Top = True
                End If

                ' The letter label covers the whole square, so the centred alignment set in
                ' GetFormattingProperties puts the letter in the middle.
                objTempCell.Labels(1).Left = objTempCell.Left
                objTempCell.Labels(1).Width = objTempCell.Width
                objTempCell.Labels(1).Height = objTempCell.Height
                objTempCell.Labels(1).Top = objTempCell.Top
            Next

            intRow = 0
            intCol = 0
            ' intCol and intRow are tracked by hand next to intDi so neighbours can be
            ' bounds-checked: left and right are intDi ± 1, above and below intDi ± intWidth. In a
            ' 12-wide grid, index 13 (row 1, column 1) checks 12, 14, 1 and 25.
            For intDi = 0 To CrosswordTable.Cells.Count - 1
                blnBottomOpen = False
                blnTopOpen = False
                blnLeftOpen = False
                blnRightOpen = False
                ' An empty square is recoloured only when letters sit on all four sides. A square
                ' on the grid edge never qualifies, because its side facing the edge is never
                ' marked open.
                If CrosswordTable.Cells(intDi).Labels(1).AnswerText = String.Empty Then
                    If intCol <> 0 Then
                        If CrosswordTable.Cells(intDi - 1).Labels(1).AnswerText <> String.Empty Then
                            blnLeftOpen = True
                        End If
                    End If
                    If intCol <> intWidth - 1 Then
                        If CrosswordTable.Cells(intDi + 1).Labels(1).AnswerText <> String.Empty Then
                            blnRightOpen = True
                        End If
                    End If
                    If intRow <> 0 Then
                        If CrosswordTable.Cells(intDi - intWidth).Labels(1).AnswerText <> String.Empty Then
                            blnTopOpen = True
                        End If
                    End If
                    If intRow <> intHeight - 1 Then
                        If CrosswordTable.Cells(intDi + intWidth).Labels(1).AnswerText <> String.Empty Then
                            blnBottomOpen = True
                        End If
                    End If

                    ' All four sides must hold letters; three letters and one empty side leave the
                    ' background colour from GetFormattingProperties.
                    If blnLeftOpen = True And blnRightOpen = True And blnTopOpen = True And blnBottomOpen = True Then
                        objFrameWordColor = General.MyFrameworkColor
                        intFrameWordBackColor = objFrameWordColor.ToArgb
                        strFrameWordBackColor = intFrameWordBackColor.ToString
                        ' The choice depends on the framework colour's ARGB value as text. When it
                        ' is "-1" the enclosed square takes the orphaned-squares colour, otherwise
                        ' the background colour.
                        If strFrameWordBackColor = "-1" Then
                            CrosswordTable.Cells(intDi).BackColor = General.MyOrphanedSquaresColor
                        Else
                            CrosswordTable.Cells(intDi).BackColor = General.MyBackgroundColor
                        End If
                    End If
                End If

                intCol += 1

                If intCol = intWidth Then
                    intRow += 1
                    intCol = 0
                End If
            Next

            ' Cleared first so repeated layouts keep a single outline rectangle.
            CrosswordTable.Rectangles.Clear()

            objRectangle = New CRectangle
            objRectangle.Width = CrosswordTable.Width
            objRectangle.Height = CrosswordTable.Height
            objRectangle.Top = CrosswordTable.Top
            objRectangle.Left = CrosswordTable.Left
            objRectangle.LineWidth = 1
            'set a reference to the rectangle
            CrosswordTable.Rectangles.Add(objRectangle)
            'check whether the framework border is displayed
            If General.FrameworkBorder = "Yes" Then
                objRectangle.Visible = True
                objRectangle.Color = Color.Black
            Else
                objRectangle.Visible = False
            End If

            ' The bank list is rebuilt even when hidden; the word bank itself is only built and
            ' placed when it is visible.
            GetFrameWordBank()
            If WordBank.WordBankVisible = "No" Then
                MyWordBank.Visible = False
            Else
                MyWordBank.Visible = True
                AddWordBank()
            End If
            ' Hints run last, because they set the font colour of each letter label after
            ' formatting.
            ProcessHints()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Groups PlacedWordList by letter count for the word bank. For each length from 1 to 25 that
    ''' has words, it appends a blank spacer item, a heading item "&lt;length&gt;
    ''' &lt;WordBankHeadings&gt;" and then those words in list order. A word of more than 25 letters
    ''' is therefore never listed.
    ''' </summary>
    Private Sub GetFrameWordBank()
        Try
            Dim intWordLength As Integer
            Dim blnHeadingAdded As Boolean
            ' Same separators that GenerateActivityData strips, so a word is grouped by the number
            ' of squares it fills; "ice-cream" counts as 8.
            Dim MyLetters() As Char = {" "c, "-"c, "'"c, "."c, ","c, "’"c}
            Dim objCurrentWord As CWordItem
            Dim objFrameWordBankItem As CWordItem
            Dim strModifiedWord As String
            intWordLength = 0
            blnHeadingAdded = False
            strModifiedWord = String.Empty
            FramewordsBank.Clear()

            'Creates Heading
            intWordLength = 1
            Do
                blnHeadingAdded = False
                For Each objCurrentWord In PlacedWordList
                    strModifiedWord = objCurrentWord.Word
                    Do Until strModifiedWord.IndexOfAny(MyLetters) < 0
                        strModifiedWord = strModifiedWord.Remove(strModifiedWord.IndexOfAny(MyLetters), 1)
                    Loop
                    If strModifiedWord.Length = intWordLength Then

                        If Not blnHeadingAdded Then
                            objFrameWordBankItem = New CWordItem
                            objFrameWordBankItem.Word = " "
                            FramewordsBank.Add(objFrameWordBankItem)
                            objFrameWordBankItem = New CWordItem
                            ' AddWordBank recognises these headings by their leading one- or
                            ' two-digit number followed by a space.
                            objFrameWordBankItem.Word = intWordLength & " " & WordBank.WordBankHeadings
                            FramewordsBank.Add(objFrameWordBankItem)
                            blnHeadingAdded = True
                        End If
                        objFrameWordBankItem = New CWordItem
                        objFrameWordBankItem.WordNumber = objCurrentWord.WordNumber
                        ' The bank shows the word as entered, punctuation included; only the
                        ' length is measured without it.
                        objFrameWordBankItem.Word = objCurrentWord.Word
                        FramewordsBank.Add(objFrameWordBankItem)

                    End If
                Next
                intWordLength += 1
            Loop Until intWordLength > 25

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

#End Region

#Region "Word Banks"

    ''' <summary>
    ''' Places the word bank under the grid on the last page when it fits in the space left.
    ''' Otherwise it starts a new page and places the bank below that page's header. The length
    ''' headings are then set in bold and upper case.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intPage As Integer
            Dim sngPageLeft, sngPageWidth, sngPageTopSpace, intTopOffSet, sngTotalHeight, sngPageTopOffSet As Single
            Dim objWordBankFont As Font
            Dim objLabel As CLabel
            Dim objRow As CRow
            Dim strLineOfText As String
            Dim objWordBankTable As CTable

            intPage = Me.Pages.Count - 1
            objWordBankTable = Me.Pages(intPage).WorkArea
            sngPageLeft = Me.Pages(intPage).Left
            sngPageWidth = Me.Pages(intPage).Width
            ' Space left for the bank: the work area's height minus the grid's height and a
            ' 15-unit gap.
            sngPageTopSpace = objWordBankTable.Height - CrosswordTable.Height - 15
            intTopOffSet = 0
            sngTotalHeight = 0
            sngPageTopOffSet = 0
            ' Measured for the page width, column count, font and text case before deciding where
            ' the bank goes.
            sngTotalHeight = MyWordBank.GetRequiredSpace(sngPageWidth, FramewordsBank, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns))
            If sngTotalHeight > sngPageTopSpace Then
                'make new page
                AddNewPage()
                'Get index to last page
                intPage = Me.Pages.Count - 1
                'find top offset
                sngPageTopOffSet = Me.Pages(intPage).Header.Top + Me.Pages(intPage).Header.Height + 10
                'draw the word bank
                MyWordBank.Build(sngPageLeft, sngPageWidth, sngPageTopOffSet, FramewordsBank, intPage, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor)
            Else
                ' 15 units under the grid's bottom edge, the same gap subtracted when measuring
                ' the space.
                sngPageTopOffSet = CrosswordTable.Top + CrosswordTable.Height + 15
                MyWordBank.Build(sngPageLeft, sngPageWidth, sngPageTopOffSet, FramewordsBank, intPage, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor)
            End If
            Try
                ' Creating a bold variant throws for a font family that has no bold style, so the
                ' regular bank font is used in that case.
                objWordBankFont = New Font(WordBank.MyWordBankFont.Name, WordBank.MyWordBankFont.Size, FontStyle.Bold)
            Catch exc As Exception
                objWordBankFont = WordBank.MyWordBankFont
            End Try
            strLineOfText = String.Empty
            For Each objRow In MyWordBank.Table.Rows
                For Each objLabel In objRow.Labels
                    strLineOfText = objLabel.Text
                    If strLineOfText.Trim <> String.Empty Then
                        ' The text must be longer than two characters so the tests below can read
                        ' up to the third one. A heading such as "7 Letters" passes the first test
                        ' (digit, then space); "12 Letters" fails it and passes the second (two
                        ' digits, then space).
                        If strLineOfText.Length > 2 Then
                            If IsNumeric(strLineOfText.Substring(0, 1)) And strLineOfText.Substring(1, 1) = " " Then
                                objLabel.Font = objWordBankFont
                                objLabel.Text = objLabel.Text.ToUpper

                            End If
                            If IsNumeric(strLineOfText.Substring(0, 2)) And strLineOfText.Substring(2, 1) = " " Then
                                objLabel.Font = objWordBankFont
                                objLabel.Text = objLabel.Text.ToUpper
                            End If
                        End If
                    End If
                Next
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

#End Region

#Region "ProcessHints"

    ''' <summary>
    ''' Decides which letters show on the puzzle. Each letter label is first made transparent, so
    ''' Draw hides the letter unless answers are shown. Labels chosen as hints then get the hint
    ''' colour.
    ''' </summary>
    Public Sub ProcessHints()
        Try
            Dim intCount As Integer
            Dim intCrosswordsPerHint As Integer
            Dim objCurrentCell As CCell
            'reset all the hints
            For Each objCurrentCell In CrosswordTable.Cells
                ' Reset first so hints from an earlier layout, or from a different hint setting,
                ' do not stay.
                objCurrentCell.Labels(1).Hint = False
                objCurrentCell.Labels(1).FontColor = Color.Transparent
            Next

            'check the hint property
            If Hints.Hints <> "No Hints" Then
                ' "First Letter" marks squares that start a word, the percentage settings mark
                ' every Nth letter square, and "No Hints" leaves every letter hidden.
                If Hints.Hints = "First Letter" Then
                    For Each objCurrentCell In CrosswordTable.Cells
                        ' "First Letter" marks squares that start an across or a down word.
                        If objCurrentCell.Labels(1).Text <> String.Empty AndAlso IsFirstLetter(objCurrentCell) Then
                            objCurrentCell.Labels(1).Hint = True
                        End If
                    Next
                Else
                    ' The percentage hints below are picked by position alone, so a given grid and
                    ' setting always yield the same hints.
                    Randomize()
                    intCrosswordsPerHint = 0
                    'get the denominator
                    Select Case Hints.Hints
                        ' intCrosswordsPerHint is N, one hint per N letter squares: 20, 10, 5 or
                        ' 3.
                        Case "5% Hints"
                            intCrosswordsPerHint = 20
                        Case "10% Hints"
                            intCrosswordsPerHint = 10
                        Case "20% Hints"
                            intCrosswordsPerHint = 5
                        Case "33% Hints"
                            intCrosswordsPerHint = 3
                    End Select

                    'get the number to start from
                    intCount = intCrosswordsPerHint - 2

                    ' Starting the count at N − 2 puts the first hint on the third letter square
                    ' and then one on every Nth after it, in row-major order. For "20% Hints" (N =
                    ' 5) the hinted letter squares are the 3rd, 8th, 13th and so on.
                    For Each objCurrentCell In CrosswordTable.Cells
                        ' Empty squares are skipped without advancing the count.
                        If Not objCurrentCell.Labels(1).Text = String.Empty Then
                            If intCount = intCrosswordsPerHint Then
                                objCurrentCell.Labels(1).Hint = True
                                intCount = 0
                            End If
                            intCount += 1
                        End If
                    Next
                End If
            End If

            ' Only hinted labels become visible, in the hint colour; the rest stay transparent.
            For Each objCurrentCell In CrosswordTable.Cells
                If objCurrentCell.Labels(1).Hint Then
                    objCurrentCell.Labels(1).FontColor = Hints.MyHintColor
                End If
            Next
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for positions off the grid, so IsFirstLetter can test the neighbours of edge
    ''' squares without its own bounds checks.
    ''' </summary>
    Private Function HasLetterAt(ByVal intCol As Integer, ByVal intRow As Integer) As Boolean
        If intCol < 0 OrElse intRow < 0 OrElse intCol >= CrosswordTable.Columns.Count OrElse intRow >= CrosswordTable.Rows.Count Then
            Return False
        End If
        ' Row-major index: the column plus the row times the column count.
        Return CrosswordTable.Cells(intCol + (intRow * CrosswordTable.Columns.Count)).Labels(1).Text <> String.Empty
    End Function

    ''' <summary>
    ''' A letter starts a word when it has no letter before it and a letter after it, across or
    ''' down. An isolated letter and the last letter of a word do not qualify. In a row reading "_ c
    ''' a t _", only c qualifies across.
    ''' </summary>
    Private Function IsFirstLetter(ByVal objCell As CCell) As Boolean
        Dim intCol As Integer = objCell.ColNumber
        Dim intRow As Integer = objCell.RowNumber
        Return (Not HasLetterAt(intCol - 1, intRow) AndAlso HasLetterAt(intCol + 1, intRow)) _
            OrElse (Not HasLetterAt(intCol, intRow - 1) AndAlso HasLetterAt(intCol, intRow + 1))
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Crops the scratch grid to the bounding box of its letters and copies them into a newly built
    ''' CrosswordTable. The new size is stored in General.GridRows and GridColumns so CreateTables
    ''' can rebuild the same shape when the file is reopened.
    ''' </summary>
    Private Sub TransferToCrosswordTable()
        Try
            Dim intCol, intRow, intDi, intCell, intUnconnectedRows, intUnconnectedColumns, intUnconnectedCellCount, intTopRow, intLeftColumn, intBottomRow, intRightColumn As Integer
            Dim blnEmptyRow As Boolean
            Dim objCurrentCell As CCell
            Dim objCurrentColumn As CColumn
            Dim objCurrentLabel As CLabel
            Dim objCurrentRow As CRow
            'find out the dimensions of the crossword
            intCol = 0
            intRow = 0
            intUnconnectedCellCount = 0
            intUnconnectedColumns = 0
            intUnconnectedRows = 0
            intDi = 0
            ' The four scans below find the first row from the top, the last row from the bottom,
            ' and the first and last columns that hold any letter, reading squares through the row
            ' and column index cells. With no letters at all the bounds stay 0 and a 1 × 1 grid
            ' results.
            blnEmptyRow = False
            'get top empty row
            For intRow = 0 To TempCrosswordTable.Rows.Count - 1
                'check whether the row is empty
                blnEmptyRow = True
                For intCol = 0 To TempCrosswordTable.Columns.Count - 1
                    intDi = TempCrosswordTable.Rows(intRow).Cells(intCol).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        blnEmptyRow = False
                    End If
                Next
                'if the row has characters
                If blnEmptyRow = False Then
                    'set the current row as the top row
                    intTopRow = intRow
                    Exit For
                End If
            Next
            'get bottom empty row
            For intRow = TempCrosswordTable.Rows.Count - 1 To 0 Step -1
                'check whether the row is empty
                blnEmptyRow = True
                For intCol = 0 To TempCrosswordTable.Columns.Count - 1
                    intDi = TempCrosswordTable.Rows(intRow).Cells(intCol).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        blnEmptyRow = False
                    End If
                Next
                'if the row has characters
                If blnEmptyRow = False Then
                    'set the current row as the last row
                    intBottomRow = intRow
                    Exit For
                End If
            Next
            'get left empty column
            For intCol = 0 To TempCrosswordTable.Columns.Count - 1
                'check whether the column is empty
                blnEmptyRow = True
                For intRow = 0 To TempCrosswordTable.Rows.Count - 1
                    intDi = TempCrosswordTable.Columns(intCol).Cells(intRow).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        blnEmptyRow = False
                    End If
                Next
                'if the column has characters
                If blnEmptyRow = False Then
                    intLeftColumn = intCol
                    Exit For
                End If
            Next
            'get right empty column
            For intCol = TempCrosswordTable.Columns.Count - 1 To 0 Step -1
                'check whether the column is empty
                blnEmptyRow = True
                For intRow = 0 To TempCrosswordTable.Rows.Count - 1
                    intDi = TempCrosswordTable.Columns(intCol).Cells(intRow).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        blnEmptyRow = False
                    End If
                Next
                'if the column has characters
                If blnEmptyRow = False Then
                    intRightColumn = intCol
                    Exit For
                End If
            Next

            'add the row and column count
            intUnconnectedColumns = intBottomRow - intTopRow + 1
            ' intUnconnectedColumns holds the box's row count and intUnconnectedRows its column
            ' count. Letters spanning rows 2 to 6 and columns 3 to 14 give 5 rows by 12 columns,
            ' 60 cells.
            intUnconnectedRows = intRightColumn - intLeftColumn + 1
            intUnconnectedCellCount = intUnconnectedColumns * intUnconnectedRows
            'Set new dimension for table
            General.GridRows = intUnconnectedColumns
            ' Stored so that CreateTables rebuilds this shape when a saved file is opened again.
            General.GridColumns = intUnconnectedRows

            ' The displayed grid is replaced outright. Rows and Columns are recreated empty and
            ' only get positions and sizes in ActivityLayout.
            CrosswordTable.Cells.Clear()
            CrosswordTable.Rows.Clear()
            CrosswordTable.Columns.Clear()

            'enumerate through the number of rows and rows in the capsule
            For intRow = 0 To intUnconnectedColumns - 1
                For intCol = 0 To intUnconnectedRows - 1
                    'create a new cell
                    objCurrentCell = New CCell(intCol, intRow)
                    'create a new label
                    objCurrentLabel = New CLabel
                    objCurrentCell.Labels.Add(objCurrentLabel, "identifier")
                    'create a new label
                    objCurrentLabel = New CLabel
                    objCurrentCell.Labels.Add(objCurrentLabel, "character")

                    'add the current cell to the cells collection
                    CrosswordTable.Cells.Add(objCurrentCell)
                Next
            Next

            For intCol = 0 To intUnconnectedRows - 1
                'create a new column
                objCurrentColumn = New CColumn

                CrosswordTable.Columns.Add(objCurrentColumn)
            Next

            For intRow = 0 To intUnconnectedColumns - 1
                'create a new row
                objCurrentRow = New CRow
                CrosswordTable.Rows.Add(objCurrentRow)
            Next

            ' Copies the box row by row into consecutive cells, matching the row-major order just
            ' built. In the example above, CrosswordTable cell 0 takes the scratch square at row
            ' 2, column 3.
            intCell = 0
            For intRow = intTopRow To intBottomRow
                For intCol = intLeftColumn To intRightColumn
                    intDi = TempCrosswordTable.Rows(intRow).Cells(intCol).BaseIndex
                    ' Only the letter and its typed case are copied; GetFormattingProperties
                    ' applies the styling later.
                    CrosswordTable.Cells(intCell).Labels(1).Text = TempCrosswordTable.Cells(intDi).Labels(1).Text
                    CrosswordTable.Cells(intCell).Labels(1).OriginalTextCase = TempCrosswordTable.Cells(intDi).Labels(1).OriginalTextCase
                    intCell = intCell + 1
                Next
            Next

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

#Region "Generate Activity Data"

    ''' <summary>
    ''' Places the working words in the scratch grid. For each row it may add, it grows the grid by
    ''' one row and makes up to 11 attempts. Each attempt clears the grid, reads the words in a new
    ''' order, runs one pass that can seat a first word, then three crossing passes over what is
    ''' left. Success is checked at the start of the next attempt of the same row; when nothing is
    ''' left the row loop ends with that grid. Afterwards it can scatter leftovers, records which
    ''' words were placed and crops the result.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try
            Dim blnWordPlaced, blnLetterPlaced, blnEnoughWordsPlaced As Boolean
            Dim intWord, intChar, intCount, intCrosswordCount, intRowCount, intNumberOfPlacements, intIterations As Integer
            Dim intLoadRows, intRow, intTopRow, intLeftColumn, intBottomRow, intRightColumn As Integer
            Dim intUnconnectedCellCount, intMaxRows As Integer
            ' Separators removed before placement; only the remaining characters take squares.
            Dim MyLetters() As Char = {" "c, "-"c, "'"c, "."c, ","c, "’"c}
            Dim c() As Char = {"-"c, "'"c, "’"c, "."c, ","c}
            Dim objFrameWord As CFrameWord
            Dim objCurrentCell As CCell
            Dim objFrameWordCharacter As CFrameworkCharacter
            Dim objCurrentWord As CWordItem
            Dim objLetterCollection As CDataCollection
            Dim strModifiedWord As String
            Dim intLetterNumber As Integer
            Dim objRandomGen As CRandomGenerator
            Dim intWordIndex() As Integer
            Dim intIncrementComplete As Integer

            intWord = 0
            intChar = 0
            intCount = 0
            intCrosswordCount = 0
            intRowCount = 0
            intTopRow = 0
            intLeftColumn = 0
            intBottomRow = 0
            intRightColumn = 0
            intNumberOfPlacements = 0
            intLoadRows = 0
            strModifiedWord = ""
            intLetterNumber = 0
            blnWordPlaced = False
            blnLetterPlaced = False
            objLetterCollection = New CDataCollection
            blnEnoughWordsPlaced = True
            intIncrementComplete = 0
            intMaxRows = 0
            intRow = 0
            intIterations = 0
            ' Number of rows that may still be added. With m_intMaxRows 34 and m_intStartRows 8
            ' this is 26.
            intMaxRows = m_intMaxRows - m_intStartRows
            ' At least one row pass always runs, even when the start rows already reach the
            ' maximum, and its AddRowToGrid still adds a row.
            If intMaxRows < 1 Then
                intMaxRows = 1
            End If
            ' Per-row progress step, sized so the rows together use about 50 of the bar. For 26
            ' rows it is CInt(50 / 27) = 2.
            intIncrementComplete = CInt(50 / (intMaxRows + 1))
            ' Each pass of this loop works on a grid one row taller than the pass before.
            For intRow = 0 To intMaxRows - 1
                IncrementProgressBar(intIncrementComplete)
                ' The first pass therefore works on m_intStartRows + 1 rows, and each later pass
                ' on one more row, with all earlier letters discarded.
                AddRowToGrid()
                intIterations = 0
                Do
                    ' Skipped on the first attempt of each row. UnplacedWords is empty before any
                    ' attempt has run and still holds the previous row's leftovers afterwards, so
                    ' it only describes this grid from the second attempt on.
                    If intIterations <> 0 Then
                        If UnplacedWords.Count = 0 Then
                            IncrementProgressBar(50 - (intRow * intIncrementComplete))
                            ' Exit For leaves the row loop with the current grid and placements in
                            ' place. The bar is topped up by the share the remaining rows would
                            ' have used.
                            Exit For
                        End If
                    End If
                    ' Refilled from scratch on each attempt, so every attempt starts with every
                    ' working word.
                    UnplacedWords.Clear()
                    Randomize()
                    objRandomGen = New CRandomGenerator
                    ' One slot per working word. RandomNumbers fills it with the indexes through
                    ' which WorkingWordList is read below, which sets this attempt's word order.
                    ReDim intWordIndex(WorkingWordList.Count - 1)
                    objRandomGen.RandomNumbers(intWordIndex)

                    'copy all the words from the word list into the unplaced words
                    For intWord = 0 To WorkingWordList.Count - 1
                        objFrameWord = New CFrameWord
                        'Copy the details about the word
                        objFrameWord.Word = WorkingWordList(intWordIndex(intWord)).Word
                        strModifiedWord = WorkingWordList(intWordIndex(intWord)).Word
                        ' Removes spaces, hyphens, apostrophes, periods and commas so only
                        ' letters go into squares. Example: "ice-cream" becomes "icecream" (8
                        ' letters).
                        Do Until strModifiedWord.IndexOfAny(MyLetters) < 0
                            strModifiedWord = strModifiedWord.Remove(strModifiedWord.IndexOfAny(MyLetters), 1)
                        Loop
                        ' Word keeps the entry as typed for the unplaced-words message.
                        ' ModifiedWord, Clue and WordNumber go with it, and WordNumber later links
                        ' the entry back to the word lists.
                        objFrameWord.ModifiedWord = strModifiedWord
                        objFrameWord.Clue = WorkingWordList(intWordIndex(intWord)).Clue
                        objFrameWord.WordNumber = WorkingWordList(intWordIndex(intWord)).WordNumber
                        UnplacedWords.Add(objFrameWord)
                    Next

                    'clear the crossword array of all values
                    intCrosswordCount = TempCrosswordTable.Cells.Count
                    ' Each attempt starts from an empty grid, OriginalTextCase included, so no
                    ' letters from a failed attempt remain.
                    For Each objCurrentCell In TempCrosswordTable.Cells
                        objCurrentCell.Labels(1).Text = String.Empty
                        objCurrentCell.Labels(1).OriginalTextCase = String.Empty
                    Next

                    ' Placed words are forgotten along with the letters, so crossing searches only
                    ' see this attempt's words.
                    MyCrosswords.Clear()
                    intNumberOfPlacements = 0
                    ' Walked from the end so that RemoveAt on a placed word does not shift the
                    ' indexes still to be visited.
                    For intCrosswordCount = UnplacedWords.Count - 1 To 0 Step -1
                        objFrameWord = New CFrameWord


                        ' A new CFrameWord built from the stripped word is what gets placed and
                        ' stored in MyCrosswords; the UnplacedWords entry is only removed.
                        objFrameWord.Word = UnplacedWords.Item(intCrosswordCount).ModifiedWord
                        objFrameWord.Clue = UnplacedWords.Item(intCrosswordCount).Clue
                        strModifiedWord = objFrameWord.Word
                        blnWordPlaced = False
                        'get the word in characters
                        For intChar = 0 To strModifiedWord.Length - 1
                            objFrameWordCharacter = New CFrameworkCharacter
                            ' Character is lower-cased so crossings match whatever case was typed.
                            ' CharOriginalCase keeps the letter as typed, and the grid later shows
                            ' that letter in the chosen text case.
                            objFrameWordCharacter.Character = strModifiedWord.Chars(intChar).ToString.ToLower
                            objFrameWordCharacter.CharOriginalCase = strModifiedWord.Chars(intChar)
                            objFrameWord.Characters.Add(objFrameWordCharacter)
                        Next

                        ' intNumberOfPlacements is a small state: 0 means no first word yet, 2
                        ' means cross a placed across word (the new word goes down), and 1 means
                        ' cross a placed down word (the new word goes across). Each word gets at
                        ' most two tries, one per orientation. The first try is in the orientation
                        ' opposite to the most recently placed word.
                        For intChar = 0 To 1
                            Select Case intNumberOfPlacements
                                ' Until a first word lands, each word is tried once across the
                                ' middle. On failure (more letters than columns) the state stays 0
                                ' and the next word gets the same chance.
                                Case 0
                                    If PlaceFirstWord(objFrameWord) Then
                                        intNumberOfPlacements = 2
                                        blnWordPlaced = True
                                        Exit For
                                    Else
                                        intNumberOfPlacements = 0
                                    End If
                                    ' Leaves the two-try loop in either outcome, so a failed
                                    ' first-word attempt does not go on to the crossing cases.
                                    Exit For
                                ' FindVerticalWordToCross crosses a placed down word, so this case
                                ' lays the new word across. On failure the second try goes to
                                ' state 2.
                                Case 1 'place vertically
                                    If FindVerticalWordToCross(objFrameWord) Then
                                        intNumberOfPlacements = 2
                                        blnWordPlaced = True

                                        Exit For
                                    Else
                                        intNumberOfPlacements = 2
                                    End If

                                ' FindHorizontalWordToCross crosses a placed across word, so this
                                ' case lays the new word down. On failure the second try goes to
                                ' state 1.
                                Case 2 'place horizontally
                                    If FindHorizontalWordToCross(objFrameWord) Then
                                        intNumberOfPlacements = 1
                                        blnWordPlaced = True
                                        Exit For
                                    Else
                                        intNumberOfPlacements = 1
                                    End If
                            End Select
                        Next
                        If blnWordPlaced Then
                            ' Removal by position is valid because the loop walks backward.
                            UnplacedWords.RemoveAt(intCrosswordCount)
                        End If
                    Next

                    ' Three more sweeps over the leftovers, since words placed later give earlier
                    ' failures new letters to cross. State 0 has no case here, so if no first word
                    ' was placed these sweeps place nothing.
                    For intCount = 0 To 2
                        For intCrosswordCount = UnplacedWords.Count - 1 To 0 Step -1
                            objFrameWord = New CFrameWord

                            objFrameWord.Word = UnplacedWords.Item(intCrosswordCount).ModifiedWord
                            objFrameWord.Clue = UnplacedWords.Item(intCrosswordCount).Clue
                            strModifiedWord = objFrameWord.Word
                            blnWordPlaced = False
                            'get the word in characters
                            For intChar = 0 To strModifiedWord.Length - 1
                                objFrameWordCharacter = New CFrameworkCharacter
                                objFrameWordCharacter.Character = strModifiedWord.Chars(intChar).ToString.ToLower
                                objFrameWordCharacter.CharOriginalCase = strModifiedWord.Chars(intChar)
                                objFrameWord.Characters.Add(objFrameWordCharacter)
                            Next

                            ' Same two-try alternation as the first pass, without the first-word
                            ' case.
                            For intChar = 0 To 1
                                Select Case intNumberOfPlacements
                                    Case 1 'place vertically
                                        If FindVerticalWordToCross(objFrameWord) Then
                                            intNumberOfPlacements = 2
                                            blnWordPlaced = True
                                            Exit For
                                        Else
                                            intNumberOfPlacements = 2
                                        End If

                                    Case 2 'place horizontally
                                        If FindHorizontalWordToCross(objFrameWord) Then
                                            intNumberOfPlacements = 1
                                            blnWordPlaced = True
                                            Exit For
                                        Else
                                            intNumberOfPlacements = 1
                                        End If
                                End Select
                            Next
                            'if the word has been placed then remove it from the collection
                            If blnWordPlaced Then
                                UnplacedWords.RemoveAt(intCrosswordCount)
                            End If

                        Next
                    Next
                    ' Up to 11 attempts per row (counts 0 to 10). After attempt 10 the loop moves
                    ' to the next row, whose AddRowToGrid starts over on a taller grid. On the
                    ' last row the final attempt's grid is kept as it stands.
                    intIterations += 1
                Loop Until intIterations > 10
            Next

            ' Leftovers are scattered as isolated words only when this General setting is "Yes";
            ' otherwise they stay unplaced and are reported.
            If General.AllowUnconnected = "Yes" Then
                If UnplacedWords.Count > 0 Then
                    PlaceUnconnected()
                End If
            End If

            intUnconnectedCellCount = 0
            intUnconnectedCellCount = UnplacedWords.Count
            ' A working word counts as placed unless an entry with its WordNumber remains in
            ' UnplacedWords.
            For Each objCurrentWord In WorkingWordList
                objCurrentWord.Placed = True
                For Each objFrameWord In UnplacedWords
                    If objFrameWord.WordNumber = objCurrentWord.WordNumber Then
                        objCurrentWord.Placed = False
                    End If
                Next
            Next

            ' Each entry of the full list is reset first, so words outside the working list end up
            ' unplaced.
            For Each objCurrentWord In WordList
                objCurrentWord.Placed = False
            Next

            For Each objCurrentWord In WorkingWordList
                ' WordNumber is used directly as the position in WordList, so the numbering must
                ' follow list order for the flag to land on the right entry.
                WordList(objCurrentWord.WordNumber).Placed = objCurrentWord.Placed
            Next
            ' Cropping runs last, after any unconnected words are added, so they fall inside the
            ' bounding box.
            TransferToCrosswordTable()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub


    ''' <summary>
    ''' Puts each leftover word where it touches nothing. Cells are visited in random order, and at
    ''' the first empty cell whose four neighbours are empty or off the grid, the word is tried
    ''' across starting there, or down if across does not fit. A word that fits nowhere stays in
    ''' UnplacedWords.
    ''' </summary>
    Private Sub PlaceUnconnected()
        Try
            Dim intCol, intDi, intRow, intCounter, intMaxRows, intMaxColumns As Integer
            Dim objCurrentCell As CCell
            Dim objFrameworkChar As CFrameworkCharacter
            Dim objNewFrameword As CFrameWord
            Dim objTempTable As CTable
            Dim strModifiedWord As String
            Dim intRandomNumbers() As Integer
            Dim objRandomGen As CRandomGenerator
            Dim blnOpenTop, blnOpenBottom, blnOpenLeft, blnOpenRight As Boolean

            ' intMaxRows and intMaxColumns hold the scratch grid's row and column counts, used for
            ' the edge tests and the ± intMaxColumns neighbour offsets.
            objTempTable = TempCrosswordTable
            intMaxRows = objTempTable.Rows.Count
            intMaxColumns = objTempTable.Columns.Count
            For intCounter = UnplacedWords.Count - 1 To 0 Step -1
                objNewFrameword = New CFrameWord
                objNewFrameword.Word = UnplacedWords(intCounter).ModifiedWord
                objNewFrameword.Clue = UnplacedWords(intCounter).Clue
                strModifiedWord = objNewFrameword.Word
                'for each letter convert it to lower case and add it to the new character collection
                For intCol = 0 To strModifiedWord.Length - 1
                    'add one character to the current word list
                    objFrameworkChar = New CFrameworkCharacter
                    objFrameworkChar.Character = strModifiedWord.Chars(intCol).ToString.ToLower
                    objFrameworkChar.CharOriginalCase = strModifiedWord.Chars(intCol)
                    objNewFrameword.Characters.Add(objFrameworkChar)
                Next

                'get random numbers
                objRandomGen = New CRandomGenerator
                ' A new random cell order is drawn for each word.
                ReDim intRandomNumbers(objTempTable.Cells.Count - 1)
                objRandomGen.RandomNumbers(intRandomNumbers)
                intCol = 0
                intRow = 0
                'check whether no word has been placed in the column and row
                For intDi = 0 To objTempTable.Cells.Count - 1
                    ' Column and row come from the visited cell. The neighbour indexes below
                    ' follow the row-major layout: ± 1 across and ± intMaxColumns down.
                    intCol = objTempTable.Cells(intRandomNumbers(intDi)).ColNumber
                    intRow = objTempTable.Cells(intRandomNumbers(intDi)).RowNumber
                    blnOpenTop = False
                    blnOpenBottom = False
                    blnOpenLeft = False
                    blnOpenRight = False

                    ' The start square must be empty and clear on all four sides.
                    ' CheckHorizontalFit and CheckVerticalFit with index 0 only test the squares
                    ' after it, so the start square's own neighbours are checked here.
                    If objTempTable.Cells(intRandomNumbers(intDi)).Labels(1).Text = String.Empty Then
                        'open left
                        If intCol = 0 Then
                            blnOpenLeft = True
                        Else
                            If objTempTable.Cells(intRandomNumbers(intDi) - 1).Labels(1).Text = String.Empty Then
                                blnOpenLeft = True
                            End If
                        End If

                        'open right
                        If intCol = intMaxColumns - 1 Then
                            blnOpenRight = True
                        Else
                            If objTempTable.Cells(intRandomNumbers(intDi) + 1).Labels(1).Text = String.Empty Then
                                blnOpenRight = True
                            End If
                        End If


                        'open top
                        If intRow = 0 Then
                            blnOpenTop = True
                        Else
                            If objTempTable.Cells(intRandomNumbers(intDi) - intMaxColumns).Labels(1).Text = String.Empty Then
                                blnOpenTop = True
                            End If
                        End If

                        'open bottom
                        If intRow = intMaxRows - 1 Then
                            blnOpenBottom = True
                        Else
                            If objTempTable.Cells(intRandomNumbers(intDi) + intMaxColumns).Labels(1).Text = String.Empty Then
                                blnOpenBottom = True
                            End If
                        End If

                        'check whether the word can be placed
                        If blnOpenTop And blnOpenBottom And blnOpenLeft And blnOpenRight Then
                            ' PlaceHorizontalWord takes (row, start column) while
                            ' PlaceVerticalWord takes (column, start row), hence the different
                            ' argument orders.
                            If Me.CheckHorizontalFit(objNewFrameword, intCol, intRow, 0) Then
                                If PlaceHorizontalWord(objNewFrameword, intRow, intCol) Then
                                    UnplacedWords.RemoveAt(intCounter)
                                    Exit For
                                End If
                            Else
                                ' Down is tried only when across does not fit at this square.
                                If CheckVerticalFit(objNewFrameword, intCol, intRow, 0) Then
                                    If PlaceVerticalWord(objNewFrameword, intCol, intRow) Then
                                        UnplacedWords.RemoveAt(intCounter)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                    intCol = intCol + 1
                    If intCol = intMaxColumns Then
                        intRow = intRow + 1
                        intCol = 0
                    End If
                Next
            Next

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Lays the first word across near the middle of the scratch grid without fit checks, since the
    ''' grid is empty at this point. It refuses only a word with more letters than the grid has
    ''' columns.
    ''' </summary>
    Private Function PlaceFirstWord(ByVal objNewCrossword As CFrameWord) As Boolean
        Try
            'Places the word in the middle of the puzzle
            Dim intCount, intStartRow, intStartColumn, intWordLength, intDi As Integer
            'get the word in the array locations
            intCount = 0
            intStartRow = 0
            intStartColumn = 0
            intDi = 0
            intWordLength = 0

            'calculate the starting words
            intWordLength = objNewCrossword.Characters.Count
            ' A word exactly as wide as the grid is accepted and fills its row.
            If intWordLength > TempCrosswordTable.Columns.Count Then
                Return False
            End If

            ' Example: 9 rows, 24 columns and a 6-letter word give row CInt(4.5) − 1 = 3 and
            ' column 12 − 3 − 1 = 8, so the word spans columns 8 to 13.
            intStartRow = CInt(TempCrosswordTable.Rows.Count / 2) - 1  'find where to start on the framework to place current word
            intStartColumn = CInt(TempCrosswordTable.Columns.Count / 2) - CInt(intWordLength / 2) - 1 'get the column that the first character will go into
            ' Clamping covers small grids. With one row, CInt(0.5) − 1 = −1 becomes row 0, and a
            ' word as wide as the grid clamps to column 0 and fills the row.
            If intStartRow < 0 Then intStartRow = 0
            If intStartColumn < 0 Then intStartColumn = 0
            'place the row in the row property
            objNewCrossword.Row = intStartRow
            ' Each letter's row and column are recorded so that later crossing searches can find
            ' this word's letters.
            For intCount = 0 To intWordLength - 1
                'place the row in the row property of the character
                objNewCrossword.Characters(intCount).Row = intStartRow
                'set the column number
                objNewCrossword.Characters(intCount).Column = intStartColumn + intCount
                'get the dimensions of the word
                intDi = TempCrosswordTable.Rows(intStartRow).Cells(intStartColumn + intCount).BaseIndex
                ' The cell gets the lower-case letter as Text and the typed letter as
                ' OriginalTextCase.
                TempCrosswordTable.Cells(intDi).Labels(1).Text = objNewCrossword.Characters(intCount).Character
                TempCrosswordTable.Cells(intDi).Labels(1).OriginalTextCase = objNewCrossword.Characters(intCount).CharOriginalCase
            Next
            ' Marked across so that FindHorizontalWordToCross can cross it with a down word.
            objNewCrossword.Orientation = "across"
            MyCrosswords.Add(objNewCrossword)
            Return True

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' Tries to cross a placed across word with the new word running down. Each pair of equal
    ''' letters is tried in order (placed words, then the new word's letters, then the placed word's
    ''' letters), and the first position that passes CheckVerticalFit is used. Example: a new word
    ''' "tone" against "cat" on row 4 shares "t" at column 6; with Index 0 the new word runs down
    ''' column 6 from row 4.
    ''' </summary>
    Private Function FindHorizontalWordToCross(ByVal objNewCrossword As CFrameWord) As Boolean
        Try
            'find the word to add a word to
            Dim intDi, intCrosswordCol, intCrosswordRow, intPlacementPosition As Integer
            Dim objWord As CFrameWord
            Dim objCharacter As CFrameworkCharacter
            Dim objNewCharacter As CFrameworkCharacter
            intCrosswordCol = 0
            intCrosswordRow = 0
            intDi = 0
            intPlacementPosition = 0 'gets the letters position from the left
            For Each objWord In MyCrosswords
                'check if the word can cross the placed word
                If objWord.Orientation = "across" Then
                    For Each objNewCharacter In objNewCrossword.Characters
                        For Each objCharacter In objWord.Characters
                            ' Characters are stored lower-case, so this comparison ignores the
                            ' case typed.
                            If objNewCharacter.Character = objCharacter.Character Then
                                intCrosswordCol = objCharacter.Column
                                intCrosswordRow = objCharacter.Row
                                ' Index is used as the letter's offset in the new word, and the
                                ' start row is the crossing row minus that offset.
                                intPlacementPosition = objNewCharacter.Index
                                'check whether a word will fit in this position
                                If Me.CheckVerticalFit(objNewCrossword, intCrosswordCol, intCrosswordRow, intPlacementPosition) Then
                                    'calculate the starting position of the word
                                    intDi = intCrosswordRow - intPlacementPosition
                                    ' The word is placed at the first position that fits; later
                                    ' candidates are not examined.
                                    If PlaceVerticalWord(objNewCrossword, intCrosswordCol, intDi) Then
                                        Return True
                                    End If

                                End If
                            End If
                        Next
                    Next
                End If
            Next

            Return False

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' Mirror of FindHorizontalWordToCross: crosses a placed down word, with the new word running
    ''' across.
    ''' </summary>
    Private Function FindVerticalWordToCross(ByVal objNewCrossword As CFrameWord) As Boolean
        Try
            Dim intDi, intCrosswordCol, intCrosswordRow, intPlacementPosition As Integer
            Dim objWord As CFrameWord
            Dim objCharacter As CFrameworkCharacter
            Dim objNewCharacter As CFrameworkCharacter
            intCrosswordCol = 0
            intCrosswordRow = 0
            intDi = 0
            intPlacementPosition = 0 'gets the letters position from the left

            'parse through the frameword placements
            For Each objWord In MyCrosswords
                'check if the word is a vertical word
                If objWord.Orientation = "down" Then
                    For Each objNewCharacter In objNewCrossword.Characters
                        For Each objCharacter In objWord.Characters
                            If objNewCharacter.Character = objCharacter.Character Then
                                intCrosswordCol = objCharacter.Column
                                intCrosswordRow = objCharacter.Row
                                intPlacementPosition = objNewCharacter.Index
                                'check whether a word will fit in this position
                                If Me.CheckHorizontalFit(objNewCrossword, intCrosswordCol, intCrosswordRow, intPlacementPosition) Then
                                    ' Start column is the crossing column minus the letter's
                                    ' offset. A crossing at column 7 on the new word's third
                                    ' letter (Index 2) starts the word at column 5.
                                    intDi = intCrosswordCol - intPlacementPosition
                                    If PlaceHorizontalWord(objNewCrossword, intCrosswordRow, intDi) Then
                                        Return True
                                    End If

                                End If
                            End If
                        Next
                    Next
                End If
            Next

            Return False

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether the new word can run down column intCol with letter intCharIndex on row
    ''' intRow, the crossing square, which is not examined itself. Squares above and below must be
    ''' empty or already hold the same letter, except the two touching the crossing, which must be
    ''' empty. Each such square needs empty squares to its left and right, and the squares just past
    ''' both ends must be empty.
    ''' </summary>
    Private Function CheckVerticalFit(ByVal objNewCrossword As CFrameWord, ByVal intCol As Integer, ByVal intRow As Integer, ByVal intCharIndex As Integer) As Boolean
        Try
            'word in down direction
            Dim intDi, intChar, intTopOffSet, intBottomOffSet, intEndLimit, intStartLimit, intRowCount, intRowLimit As Integer
            Dim blnCellEmpty As Boolean
            intChar = 0
            intStartLimit = 0
            intEndLimit = 0
            blnCellEmpty = False
            intDi = 0
            intRowLimit = 0
            intRowCount = objNewCrossword.Characters.Count
            intTopOffSet = 0
            intBottomOffSet = 0

            ' intStartLimit counts the letters above the crossing and intEndLimit the letters
            ' below it.
            intStartLimit = intCharIndex
            intEndLimit = objNewCrossword.Characters.Count - intCharIndex - 1
            ' Example: a 5-letter word crossing on its third letter (index 2) at row 4 of 9 rows
            ' spans rows 2 to 6, so intTopOffSet is 2 and intBottomOffSet 6. Rows 3 and 2 are
            ' checked going up, rows 5 and 6 going down, and rows 1 and 7 must be empty.
            intTopOffSet = intRow - intCharIndex
            intBottomOffSet = intRow + (intRowCount - intCharIndex - 1)

            'check whether the word can fit the dimension
            'check top
            If intStartLimit > intRow Then
                ' More letters above the crossing than rows above it means the word would leave
                ' the grid at the top.
                Return False
            End If

            ' Walks upward from the square above the crossing, pairing each grid row with the
            ' word's letter at that position.
            intRowLimit = intRow - 1
            For intChar = intCharIndex - 1 To 0 Step -1
                'check for a character in the column
                intDi = TempCrosswordTable.Columns(intCol).Cells(intRowLimit).BaseIndex
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    ' Only the square next to the crossing must be empty; squares further away may
                    ' already hold the matching letter.
                    If intChar = intCharIndex - 1 Then
                        Return False
                    Else
                        If TempCrosswordTable.Cells(intDi).Labels(1).Text <> objNewCrossword.Characters(intChar).Character Then
                            Return False
                        End If
                    End If

                End If
                'Check whether the character to the left is empty
                If intCol <> 0 Then
                    ' Edge columns skip the side check that lies off the grid.
                    intDi = TempCrosswordTable.Columns(intCol - 1).Cells(intRowLimit).BaseIndex
                    'check whether the letters made are forming a word
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                'Check whether the character to the right is empty
                If intCol <> TempCrosswordTable.Columns.Count - 1 Then
                    intDi = TempCrosswordTable.Columns(intCol + 1).Cells(intRowLimit).BaseIndex
                    'check whether the letters made are forming a word
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                intRowLimit = intRowLimit - 1
            Next

            'check if the start position is the top boundary
            If intTopOffSet <> 0 Then
                'check if the top letter is empty
                intDi = TempCrosswordTable.Columns(intCol).Cells(intTopOffSet - 1).BaseIndex
                ' Unless the word starts on row 0, the square just above its first letter must be
                ' empty so the word does not run on from another.
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    Return False
                End If
            End If


            'check bottom
            If intEndLimit > TempCrosswordTable.Rows.Count - 1 - intRow Then
                ' Letters after the crossing must fit in the rows below it.
                Return False
            End If
            ' Walks downward from the square below the crossing, with the same rules as the upward
            ' walk.
            intRowLimit = intRow + 1
            For intChar = intCharIndex + 1 To intRowCount - 1
                'check for a character in the column
                intDi = TempCrosswordTable.Columns(intCol).Cells(intRowLimit).BaseIndex
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    If intChar = intCharIndex + 1 Then
                        Return False
                    Else
                        If TempCrosswordTable.Cells(intDi).Labels(1).Text <> objNewCrossword.Characters(intChar).Character Then
                            Return False
                        End If
                    End If
                End If

                'Check whether the character to the left is empty
                If intCol <> 0 Then
                    intDi = TempCrosswordTable.Columns(intCol - 1).Cells(intRowLimit).BaseIndex
                    'check whether the letters made are forming a word
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                'Check whether the character to the right is empty
                If intCol <> TempCrosswordTable.Columns.Count - 1 Then
                    intDi = TempCrosswordTable.Columns(intCol + 1).Cells(intRowLimit).BaseIndex
                    'check whether the letters made are forming a word
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                intRowLimit = intRowLimit + 1
            Next
            'check if the end position is the bottom boundary
            If intBottomOffSet < TempCrosswordTable.Rows.Count - 1 Then
                'check if the bottom letter is empty
                intDi = TempCrosswordTable.Columns(intCol).Cells(intBottomOffSet + 1).BaseIndex
                ' Unless the word ends on the last row, the square just below its last letter must
                ' be empty.
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    Return False
                End If
            End If
            ' Reached only when every check has passed. If an exception occurs, the handler runs
            ' and the function returns False, the Boolean default.
            Return True
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' CheckVerticalFit turned sideways: the word runs along row intRow with letter intCharIndex at
    ''' column intCol. Squares before and after must be empty or match, with the two touching intCol
    ''' required empty. Each needs empty squares above and below, and the squares just past both
    ''' ends must be empty. PlaceUnconnected passes index 0, so intCol is then the start square.
    ''' </summary>
    Private Function CheckHorizontalFit(ByVal objNewCrossword As CFrameWord, ByVal intCol As Integer, ByVal intRow As Integer, ByVal intCharIndex As Integer) As Boolean
        Try
            Dim intDi, intChar, intLeftOffSet, intRightOffSet, intEndLimit, intStartLimit, intColCount, intColLimit As Integer
            intChar = 0
            intStartLimit = 0
            intEndLimit = 0
            intDi = 0
            intColLimit = 0
            intColCount = objNewCrossword.Characters.Count
            intLeftOffSet = 0
            intRightOffSet = 0

            intStartLimit = intCharIndex
            intEndLimit = objNewCrossword.Characters.Count - intCharIndex - 1
            ' Example: a 4-letter word crossing on its second letter (index 1) at column 6 spans
            ' columns 5 to 8. Columns 4 and 9 must be empty where they exist.
            intLeftOffSet = intCol - intCharIndex
            intRightOffSet = intCol + (intColCount - intCharIndex - 1)

            'check whether the word can fit the dimension
            'check left
            If intStartLimit > intCol Then
                ' Too many letters before the crossing for the columns to its left.
                Return False
            End If


            'loop backwards to link the starting points
            intColLimit = intCol - 1
            For intChar = intCharIndex - 1 To 0 Step -1
                'check for a character in the start position of the current character(the target character)
                intDi = TempCrosswordTable.Rows(intRow).Cells(intColLimit).BaseIndex

                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    ' Only the square next to the crossing must be empty; squares further left may
                    ' already hold the matching letter.
                    If intChar = intCharIndex - 1 Then
                        Return False
                    Else
                        If TempCrosswordTable.Cells(intDi).Labels(1).Text <> objNewCrossword.Characters.Item(intChar).Character Then
                            Return False
                        End If
                    End If
                End If
                'check whether the connecting horizontal word will have blank cells on either side
                'check above
                If intRow <> 0 Then
                    'check whether the cell above the current cell is blank
                    intDi = TempCrosswordTable.Rows(intRow - 1).Cells(intColLimit).BaseIndex
                    ' Row 0 has no square above, so that check is skipped there.
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                'check below
                If intRow <> TempCrosswordTable.Rows.Count - 1 Then
                    'check whether the cell below the current cell is blank
                    intDi = TempCrosswordTable.Rows(intRow + 1).Cells(intColLimit).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                intColLimit = intColLimit - 1
            Next

            'check if the start position is the left boundary
            If intLeftOffSet <> 0 Then
                'check if the left letter is empty
                intDi = TempCrosswordTable.Rows(intRow).Cells(intLeftOffSet - 1).BaseIndex
                ' Unless the word starts in column 0, the square just before its first letter must
                ' be empty.
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    Return False
                End If
            End If

            'check right character
            If intEndLimit > TempCrosswordTable.Columns.Count - 1 - intCol Then
                Return False
            End If
            ' Walks right from the square after the crossing, with the same rules as the leftward
            ' walk.
            intColLimit = intCol + 1
            For intChar = intCharIndex + 1 To intColCount - 1
                'check for a character in the start position of the current character(the target character)
                intDi = TempCrosswordTable.Rows(intRow).Cells(intColLimit).BaseIndex
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    If intChar = intCharIndex + 1 Then
                        Return False
                    Else
                        If TempCrosswordTable.Cells(intDi).Labels(1).Text <> objNewCrossword.Characters.Item(intChar).Character Then
                            Return False
                        End If
                    End If
                End If
                'check whether the connecting horizontal word will have blank cells on either side
                'check above
                If intRow <> 0 Then
                    'check whether the cell above the current cell is blank
                    intDi = TempCrosswordTable.Rows(intRow - 1).Cells(intColLimit).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                'check below
                If intRow <> TempCrosswordTable.Rows.Count - 1 Then
                    'check whether the cell below the current cell is blank
                    intDi = TempCrosswordTable.Rows(intRow + 1).Cells(intColLimit).BaseIndex
                    If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                        Return False
                    End If
                End If
                intColLimit = intColLimit + 1
            Next

            'check if the end position is the right boundary
            If intRightOffSet < TempCrosswordTable.Columns.Count - 1 Then
                'check if the right letter is empty
                intDi = TempCrosswordTable.Rows(intRow).Cells(intRightOffSet + 1).BaseIndex
                ' Unless the word ends in the last column, the square just after its last letter
                ' must be empty.
                If TempCrosswordTable.Cells(intDi).Labels(1).Text <> String.Empty Then
                    Return False
                End If
            End If

            Return True

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' Writes the word down column intCol from intStartRow without bounds or conflict checks, so a
    ''' passing CheckVerticalFit must come first. Each letter's row and column are recorded, the
    ''' word is marked "down" and added to MyCrosswords so later words can cross it. Returns True
    ''' unless an exception occurs.
    ''' </summary>
    Private Function PlaceVerticalWord(ByVal objNewCrossword As CFrameWord, ByVal intCol As Integer, ByVal intStartRow As Integer) As Boolean
        Try

            Dim intCount, intDi, intWordLength As Integer
            Dim strModifiedWord As String

            intCount = 0
            intDi = 0
            intWordLength = 0
            strModifiedWord = String.Empty

            intWordLength = objNewCrossword.Characters.Count
            objNewCrossword.Column = intCol
            For intCount = 0 To intWordLength - 1
                objNewCrossword.Characters(intCount).Row = intStartRow + intCount
                objNewCrossword.Characters(intCount).Column = intCol
                'get the dimensions of the word
                intDi = TempCrosswordTable.Columns(intCol).Cells(intStartRow + intCount).BaseIndex

                ' At a crossing the square is written again with the same lower-case letter.
                TempCrosswordTable.Cells(intDi).Labels(1).Text = objNewCrossword.Characters(intCount).Character
                ' At a crossing OriginalTextCase is replaced with this word's typed letter.
                TempCrosswordTable.Cells(intDi).Labels(1).OriginalTextCase = objNewCrossword.Characters(intCount).CharOriginalCase
            Next
            ' Marked down so FindVerticalWordToCross can later cross it with an across word.
            objNewCrossword.Orientation = "down"
            MyCrosswords.Add(objNewCrossword)
            Return True

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

    ''' <summary>
    ''' Across counterpart of PlaceVerticalWord, taking the row first and then the start column; it
    ''' likewise relies on CheckHorizontalFit having passed.
    ''' </summary>
    Private Function PlaceHorizontalWord(ByVal objNewCrossword As CFrameWord, ByVal intRow As Integer, ByVal intStartCol As Integer) As Boolean
        Try
            Dim intCount, intDi, intWordLength As Integer
            Dim strModifiedWord As String
            intCount = 0
            intDi = 0
            intWordLength = 0
            strModifiedWord = String.Empty

            intWordLength = objNewCrossword.Characters.Count
            objNewCrossword.Row = intRow
            For intCount = 0 To intWordLength - 1
                objNewCrossword.Characters(intCount).Row = intRow
                objNewCrossword.Characters(intCount).Column = intStartCol + intCount

                ' The row's index cells map each column to its Cells position.
                intDi = TempCrosswordTable.Rows(intRow).Cells(intStartCol + intCount).BaseIndex
                TempCrosswordTable.Cells(intDi).Labels(1).Text = objNewCrossword.Characters(intCount).Character
                TempCrosswordTable.Cells(intDi).Labels(1).OriginalTextCase = objNewCrossword.Characters(intCount).CharOriginalCase
            Next
            objNewCrossword.Orientation = "across"
            MyCrosswords.Add(objNewCrossword)
            Return True
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Function

#End Region

#Region "Show Unplaced Words"
    ''' <summary>
    ''' Shows the leftover words as typed, one per indented line in UnplacedWords order. Nothing is
    ''' shown when no word is left over.
    ''' </summary>
    Public Sub ShowUnplacedWords()
        Try
            Dim intNumberOfWords As Integer
            Dim strMessage, strBoxHeader As String

            If UnplacedWords.Count > 0 Then
                intNumberOfWords = 0
                intNumberOfWords = UnplacedWords.Count
                strMessage = String.Empty
                For intNumberOfWords = 0 To UnplacedWords.Count - 1
                    ' Uses Word, the entry as typed with punctuation, rather than the stripped
                    ' form.
                    strMessage = strMessage & "    " & UnplacedWords.Item(intNumberOfWords).Word & vbCr & vbLf
                Next
                If UnplacedWords.Count = 1 Then
                    strBoxHeader = " word"
                Else
                    strBoxHeader = " words"
                End If
                MessageBox.Show("The words listed below could not be placed in the Framework." & vbCrLf & "To place all the words, try generating a new Framework or " & vbCrLf & "decrease the Framework Square Size." & vbCrLf & vbCrLf & strMessage, MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
#End Region

#Region "Save / Load"

    ''' <summary>
    ''' Reads an activity file: the common header and page settings first, then ActivitySettings
    ''' into the three settings groups. Unless only settings are wanted, it also reads the word list
    ''' and its source path. Properties are gathered as (Name, Type, Value) triples from up to three
    ''' nesting levels, matching what SaveSpecificProperties writes, and are then applied by name.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            'Call the procedure to load the settings that are common to all activities (header, footer, page borders and custom message)
            LoadCommonActivitySettings(strFilePath)

            Dim colAttributes As New CDataCollection
            Dim colNodes As New CDataCollection
            Dim colSubNodes As New CDataCollection
            Dim objCapsuleItem As CDataItem
            Dim objWordItem As CWordItem
            Dim docSettings As XPathDocument
            Dim xn As XPathNavigator
            Dim xniParentNode, xniChildNodes, xniSubChildNodes, xniLevel2Children As XPathNodeIterator
            Dim strCurrentNode, strKey As String
            Dim objReaderSettings As New XmlReaderSettings
            ' DTDs are ignored and no resolver is set, so the reader does not fetch external
            ' resources.
            objReaderSettings.DtdProcessing = DtdProcessing.Ignore
            objReaderSettings.XmlResolver = Nothing
            Try
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    docSettings = New XPathDocument(objReader)
                End Using
            Catch exc As Exception
                ' A file that cannot be parsed ends the load without a message, after the common
                ' settings have already been applied.
                Exit Sub
            End Try

            xn = docSettings.CreateNavigator()

            ' Only the first ActivitySettings element in the document's namespace is read.
            xniParentNode = xn.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            xniParentNode.MoveNext()
            xniChildNodes = xniParentNode.Current.SelectChildren(XPathNodeType.Element)

            ' Each child is one Property element. Its own Name, Type and Value are read here, and
            ' deeper elements from nested settings groups are read in the inner loops.
            Do While xniChildNodes.MoveNext
                xniSubChildNodes = xniChildNodes.Current.SelectChildren(XPathNodeType.Element)
                Do While xniSubChildNodes.MoveNext
                    strCurrentNode = xniSubChildNodes.Current.Name

                    Select Case strCurrentNode
                        ' A Name starts a new item, Type fills it, and Value completes it and adds
                        ' it, so items without a Value are never added. A Type or Value must
                        ' follow a Name, because the item is only created when a Name is read.
                        Case "Name"
                            objCapsuleItem = New CDataItem
                            objCapsuleItem.ItemA = xniSubChildNodes.Current.Value

                        Case "Type"
                            objCapsuleItem.ItemB = xniSubChildNodes.Current.Value
                        Case "Value"
                            objCapsuleItem.ItemC = xniSubChildNodes.Current.Value
                            colAttributes.Add(objCapsuleItem)
                    End Select

                    ' Second nesting level, read with the same Name, Type and Value rules.
                    xniLevel2Children = xniSubChildNodes.Current.SelectChildren(XPathNodeType.Element)
                    Do While xniLevel2Children.MoveNext
                        strCurrentNode = xniLevel2Children.Current.Name
                        'write the values to the array list
                        Select Case strCurrentNode
                            Case "Name"
                                objCapsuleItem = New CDataItem
                                objCapsuleItem.ItemA = xniLevel2Children.Current.Value

                            Case "Type"
                                objCapsuleItem.ItemB = xniLevel2Children.Current.Value
                            Case "Value"
                                objCapsuleItem.ItemC = xniLevel2Children.Current.Value
                                colAttributes.Add(objCapsuleItem)
                        End Select
                        Dim xniSubChildNodes8 As XPathNodeIterator
                        Dim strTestNode As String
                        ' Third nesting level, read with the same rules.
                        xniSubChildNodes8 = xniLevel2Children.Current.SelectChildren(XPathNodeType.Element)
                        Do While xniSubChildNodes8.MoveNext
                            strTestNode = xniSubChildNodes8.Current.Name
                            'write the values to the array list
                            Select Case strTestNode
                                Case "Name"
                                    objCapsuleItem = New CDataItem
                                    objCapsuleItem.ItemA = xniSubChildNodes8.Current.Value

                                Case "Type"
                                    objCapsuleItem.ItemB = xniSubChildNodes8.Current.Value
                                Case "Value"
                                    objCapsuleItem.ItemC = xniSubChildNodes8.Current.Value
                                    colAttributes.Add(objCapsuleItem)
                            End Select
                        Loop
                    Loop
                Loop
            Loop
            ' Raised while values are applied. ChangeSquareSize returns immediately while it is
            ' set, so loading SquareSize does not start a regeneration.
            LoadingProperties = True
            Dim strAttribute As String
            'Going Through the Collection and Loading to the Properties Class
            For Each objCapsuleItem In colAttributes
                'Used to catch errors when loading properties
                strAttribute = objCapsuleItem.ItemA
                Select Case strAttribute

                    ' Both names map to the same setting.
                    Case "AnswerFont", "ActivityFont"
                        ' Each assignment has its own Try, so a bad value for one setting is
                        ' skipped and the rest still load.
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "AnswerTextCase", "ActivityTextCase"
                        Try
                            General.ActivityTextCase = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try
                    Case "Hints"
                        Try
                            Hints.Hints = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "HintColor"
                        Try
                            Hints.HintColor = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "SquareSize"
                        Try
                            General.SquareSize = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "FrameworkColor"
                        Try
                            General.FrameworkColor = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "BackgroundColor"
                        Try
                            General.BackgroundColor = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "FrameworkBorder"
                        Try
                            General.FrameworkBorder = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "OrphanedSquares"
                        Try
                            General.OrphanedSquares = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "AllowUnconnected"
                        Try
                            General.AllowUnconnected = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "AnswerColor"
                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "GridColumns"
                        Try
                            ' CInt throws on non-numeric text, which the empty Catch swallows,
                            ' leaving the setting as it was.
                            General.GridColumns = CInt(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "GridRows"
                        Try
                            General.GridRows = CInt(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "WordBankHeadings"
                        Try
                            WordBank.WordBankHeadings = MUtilities.GetShortFontString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = MUtilities.GetShortFontString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try

                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(objCapsuleItem.ItemC)
                        Catch exc As Exception

                        End Try

                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = objCapsuleItem.ItemC
                        Catch exc As Exception

                        End Try
                End Select
            Next
            LoadingProperties = False
            ' A settings-only load stops here and leaves WordList untouched.
            If blnLoadSettingsOnly = True Then
                Exit Sub
            End If

            ' Items are appended to WordList as read. Selected, Active and Placed go through
            ' Boolean.Parse, which accepts the "True" and "False" text that ToString writes.
            xniParentNode = xn.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            xniParentNode.MoveNext()
            xniChildNodes = xniParentNode.Current.SelectChildren(XPathNodeType.Element)

            Do While xniChildNodes.MoveNext
                objWordItem = New CWordItem
                xniSubChildNodes = xniChildNodes.Current.SelectChildren(XPathNodeType.Element)
                Do While xniSubChildNodes.MoveNext
                    Select Case xniSubChildNodes.Current.Name
                        Case "Word"
                            objWordItem.Word = xniSubChildNodes.Current.Value
                        Case "Clue"
                            objWordItem.Clue = xniSubChildNodes.Current.Value
                        Case "Selected"
                            objWordItem.Selected = Boolean.Parse(xniSubChildNodes.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(xniSubChildNodes.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(xniSubChildNodes.Current.Value)
                        Case "WordNumber"
                            objWordItem.WordNumber = CInt(xniSubChildNodes.Current.Value)
                    End Select
                Loop
                ' Each Item becomes one CWordItem, with fields absent from the file left at their
                ' defaults.
                WordList.Add(objWordItem)
            Loop

            ' If several FilePath children exist, the last one is kept.
            xniParentNode = xn.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            xniParentNode.MoveNext()
            xniChildNodes = xniParentNode.Current.SelectChildren(XPathNodeType.Element)

            Do While xniChildNodes.MoveNext
                strKey = xniChildNodes.Current.Name

                Select Case strKey
                    Case "FilePath"
                        WordListFilePath = xniChildNodes.Current.Value
                End Select
            Loop

        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the cells of an already built CrosswordTable and appends the saved placed words to
    ''' MyCrosswords. It reads the open file, or the default file for an unsaved activity, and does
    ''' nothing when that file is missing or unreadable.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim strPath As String
            ' An empty ActivityFilePath means the activity was never opened from or saved to a
            ' file.
            If ActivityFilePath = String.Empty Then
                strPath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strPath = ActivityFilePath
            End If
            If File.Exists(strPath) Then
                Dim objCurrentCell As CCell
                Dim objCurrentFrameWord As CFrameWord
                Dim objCrosswordCollection As CFrameWordsCollection
                Dim objCurrentLabel As CLabel
                Dim objPage As CPage
                Dim informationelement As String
                Dim docSettings As XPathDocument
                Dim xn As XPathNavigator
                Dim xniParentNode, xniChildNodes, xniSubChildNodes, xniSubChildNodes2 As XPathNodeIterator
                Dim strCurrentNode As String
                Dim objReaderSettings As New XmlReaderSettings
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Try
                    Using objReader As XmlReader = XmlReader.Create(strPath, objReaderSettings)
                        docSettings = New XPathDocument(objReader)
                    End Using
                Catch exc As Exception
                    Exit Sub
                End Try
                xn = docSettings.CreateNavigator()

                ' Only the first ActivityData element in the document's namespace is read.
                xniParentNode = xn.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                xniParentNode.MoveNext()
                xniChildNodes = xniParentNode.Current.SelectChildren(XPathNodeType.Element)

                Dim strNodeName As String
                Do While xniChildNodes.MoveNext
                    strNodeName = xniChildNodes.Current.Name.ToString
                    ' Element names carry the index: "Cell37" without its four-letter prefix is
                    ' cell 37, and "Label1" without five letters is label 1. These are the numbers
                    ' SaveSpecificProperties wrote in table order.
                    objCurrentCell = CrosswordTable.Cells(CType(strNodeName.Substring(4), Integer))
                    xniSubChildNodes = xniChildNodes.Current.SelectChildren(XPathNodeType.Element)
                    Do While xniSubChildNodes.MoveNext
                        strNodeName = xniSubChildNodes.Current.Name.ToString
                        objCurrentLabel = objCurrentCell.Labels(CType(strNodeName.Substring(5), Integer))
                        xniSubChildNodes2 = xniSubChildNodes.Current.SelectChildren(XPathNodeType.Element)
                        Do While xniSubChildNodes2.MoveNext
                            informationelement = xniSubChildNodes2.Current.Name
                            Select Case informationelement
                                Case "Text"
                                    objCurrentLabel.Text = xniSubChildNodes2.Current.Value
                                Case "Original"
                                    objCurrentLabel.OriginalTextCase = xniSubChildNodes2.Current.Value
                                Case "State"
                                    ' State becomes the label's Blank flag through
                                    ' MUtilities.GetBooleanFromString.
                                    objCurrentLabel.Blank = MUtilities.GetBooleanFromString(xniSubChildNodes2.Current.Value)
                            End Select
                        Loop
                    Loop
                Loop

                ' MyCrosswords is added to as it stands; it is not cleared before the saved words
                ' are appended.
                objCrosswordCollection = Me.MyCrosswords
                'get an iteration object that contains the Framewords tag
                xniParentNode = xn.SelectDescendants("Framewords", "Schoolhouse Technologies", True)
                xniParentNode.MoveNext()
                xniChildNodes = xniParentNode.Current.SelectChildren(XPathNodeType.Element)
                'go through every child
                Do While xniChildNodes.MoveNext
                    objCurrentFrameWord = New CFrameWord
                    xniSubChildNodes = xniChildNodes.Current.SelectChildren(XPathNodeType.Element)
                    Do While xniSubChildNodes.MoveNext
                        strCurrentNode = xniSubChildNodes.Current.Name
                        'write the values to the array list
                        Select Case strCurrentNode
                            Case "Word"
                                objCurrentFrameWord.Word = xniSubChildNodes.Current.Value
                            Case "Orientation"
                                objCurrentFrameWord.Orientation = xniSubChildNodes.Current.Value
                            Case "IndexNumber"
                                objCurrentFrameWord.IndexNumber = CInt(xniSubChildNodes.Current.Value)
                        End Select
                    Loop
                    ' Each Frameword child becomes one entry with its word, orientation and
                    ' IndexNumber.
                    objCrosswordCollection.Add(objCurrentFrameWord)
                Loop

                docSettings = Nothing
                xn = Nothing

            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Writes this activity's sections in the order the loaders read them. ActivitySettings comes
    ''' first, with one Property element per public property found by reflection. Unless only
    ''' settings are saved, it then writes ActivityData with each CrosswordTable cell and label,
    ''' Framewords, WordList and WordListFilePath.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim objArrayProps() As PropertyInfo
            Dim intRow, intColumn, intLabel As Integer
            Dim objProperty As PropertyInfo
            Dim objCurrentCell As CCell
            Dim objBackColor As Color
            Dim objCurrentLabel As CLabel
            Dim objCurrentFrameWord As CFrameWord
            Dim objCurrentWord As CWordItem
            ' GetProperties also returns inherited public properties, so base-class properties are
            ' written as well.
            objArrayProps = Me.GetType.GetProperties
            objXMLTextWriter.WriteStartElement("ActivitySettings")

            'save properties
            For Each objProperty In objArrayProps
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                ' The three settings groups write their own members nested inside this Property
                ' element, matching the nested levels LoadActivitySettings walks.
                Select Case objProperty.PropertyType.Name
                    ' Font and Color properties get only Name and Type, with no Value.
                    Case "Font", "Color"
                    Case "CFrameworkProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, General)
                    Case "CHintsProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Hints)
                    Case "CWordBankPropertiesB"
                        WordBank.SavePropertiesEx(objXMLTextWriter)

                    Case Else
                        ' Any other property is stored as its ToString text.
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()

            ' A settings-only save ends after ActivitySettings.
            If blnSaveSettingsOnly Then
                Exit Sub
            End If

            intRow = 0
            intLabel = 0

            objXMLTextWriter.WriteStartElement("ActivityData")

            intRow = 0
            For Each objCurrentCell In Me.CrosswordTable.Cells
                ' Cells are numbered in table order from 0 (Cell0, Cell1 and so on), and
                ' GetActivityData uses that number as the cell index.
                objXMLTextWriter.WriteStartElement("Cell" & CType(intRow, String))
                intRow += 1
                intLabel = 0
                For Each objCurrentLabel In objCurrentCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CType(intLabel, String))
                    objXMLTextWriter.WriteElementString("Text", objCurrentLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objCurrentLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objCurrentLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLabel += 1
                Next

                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()

            intRow = 0

            objXMLTextWriter.WriteStartElement("Framewords")
            ' Placed words are written in MyCrosswords order as Frameword0, Frameword1 and so on;
            ' the loader reads their children and ignores the number.
            For Each objCurrentFrameWord In Me.MyCrosswords
                objXMLTextWriter.WriteStartElement("Frameword" & CType(intRow, String))
                objXMLTextWriter.WriteElementString("Word", objCurrentFrameWord.Word.ToString)
                objXMLTextWriter.WriteElementString("Orientation", objCurrentFrameWord.Orientation.ToString)
                objXMLTextWriter.WriteElementString("IndexNumber", objCurrentFrameWord.IndexNumber.ToString)
                objXMLTextWriter.WriteEndElement()
                intRow = intRow + 1
            Next
            objXMLTextWriter.WriteEndElement()

            ' The full word list is saved, Placed flags included, so a reopened file remembers
            ' which words are in the grid.
            objXMLTextWriter.WriteStartElement("WordList")
            For Each objCurrentWord In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objCurrentWord.Word)
                objXMLTextWriter.WriteElementString("Clue", objCurrentWord.Clue)
                objXMLTextWriter.WriteElementString("Selected", objCurrentWord.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objCurrentWord.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objCurrentWord.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objCurrentWord.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

        Catch exc As Exception
            ' A full disk is rethrown so the caller sees the save fail; other errors go to the
            ' handler.
            If exc.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Paints the grid at the given zoom and page offsets. All square fills come first so no fill
    ''' covers a neighbour's border, then borders and labels, then the outline rectangle. Positions
    ''' are in page units, multiplied by sngZoom and shifted by the offsets.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Try
            Dim objSolidBrush As SolidBrush
            Dim objFont As Font
            Dim RoundLeftOffSet, RoundTopOffSet, sngWidth, sngHeight As Single
            Dim sngX1, sngY1, sngX2, sngY2, sngLineWidth As Single
            Dim objPen As Pen
            Dim objTable As CTable
            Dim objCurrentCell As CCell

            ' The word bank is asked to draw for every page; the grid itself is only on page 0.
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            ' Pages after the first carry at most the word bank.
            If intPageNumber > 0 Then Exit Sub

            'Draw cell rectangles
            objTable = CrosswordTable
            ' First pass: fills only.
            For Each objCurrentCell In objTable.Cells
                'multiply and subtract the page offset
                RoundLeftOffSet = (objCurrentCell.Left * sngZoom) - intLeftOffSet
                ' A square at top 120 drawn at zoom 1.5 with a top offset of 30 lands at 150.
                RoundTopOffSet = (objCurrentCell.Top * sngZoom) - intTopOffSet
                sngWidth = objCurrentCell.Width * sngZoom
                sngHeight = objCurrentCell.Height * sngZoom
                Dim objRectF1 As New RectangleF(RoundLeftOffSet, RoundTopOffSet, sngWidth, sngHeight)
                objSolidBrush = New SolidBrush(objCurrentCell.BackColor)
                objGraphics.FillRectangle(objSolidBrush, objRectF1)
                objSolidBrush.Dispose()
            Next

            ' Second pass: borders and labels, drawn over all fills.
            For Each objCurrentCell In objTable.Cells
                'calculate the round offsets
                RoundLeftOffSet = (objCurrentCell.Left * sngZoom) - intLeftOffSet
                RoundTopOffSet = (objCurrentCell.Top * sngZoom) - intTopOffSet
                sngWidth = objCurrentCell.Width * sngZoom
                sngHeight = objCurrentCell.Height * sngZoom
                'Draw cell borders
                If objCurrentCell.Borders.Visible Then
                    ' Border width scales with zoom like the rest of the drawing.
                    sngLineWidth = (objCurrentCell.Borders.Width * sngZoom)
                    If objCurrentCell.Borders.Top Then
                        sngX1 = RoundLeftOffSet
                        sngX2 = sngX1 + sngWidth
                        sngY1 = RoundTopOffSet
                        sngY2 = RoundTopOffSet
                        objPen = New Pen(objCurrentCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()
                    End If
                    If objCurrentCell.Borders.Left Then
                        sngX1 = RoundLeftOffSet
                        sngX2 = RoundLeftOffSet
                        sngY1 = RoundTopOffSet
                        sngY2 = RoundTopOffSet + sngHeight
                        objPen = New Pen(objCurrentCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()
                    End If
                    If objCurrentCell.Borders.Right Then
                        sngX1 = RoundLeftOffSet + sngWidth
                        sngX2 = RoundLeftOffSet + sngWidth
                        sngY1 = RoundTopOffSet
                        sngY2 = RoundTopOffSet + sngHeight
                        objPen = New Pen(objCurrentCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()
                    End If
                    If objCurrentCell.Borders.Bottom Then
                        sngX1 = RoundLeftOffSet
                        sngX2 = RoundLeftOffSet + sngWidth
                        sngY1 = RoundTopOffSet + sngHeight
                        sngY2 = RoundTopOffSet + sngHeight
                        objPen = New Pen(objCurrentCell.Borders.Color, sngLineWidth)
                        objGraphics.DrawLine(objPen, sngX1, sngY1, sngX2, sngY2)
                        objPen.Dispose()
                    End If
                End If 'End draw borders

                Dim objCurrentLabel As CLabel
                'Draw label
                If Not MGlobalVariables.Global.ShowAnswers Then
                    ' With answers hidden, each label's Text is drawn in its FontColor.
                    ' ProcessHints leaves that transparent except on hint squares, so only the
                    ' hinted letters show.
                    For Each objCurrentLabel In objCurrentCell.Labels
                        RoundLeftOffSet = (objCurrentLabel.Left * sngZoom) - intLeftOffSet
                        RoundTopOffSet = (objCurrentLabel.Top * sngZoom) - intTopOffSet
                        sngWidth = objCurrentLabel.Width * sngZoom
                        sngHeight = objCurrentLabel.Height * sngZoom
                        Dim objRectF As New RectangleF(RoundLeftOffSet, RoundTopOffSet, sngWidth, sngHeight)
                        ' A new font scaled by the zoom is created and disposed for each label.
                        objFont = New Font(objCurrentLabel.Font.Name, objCurrentLabel.Font.Size * sngZoom, objCurrentLabel.Font.Style)
                        ' The caller's StringFormat is changed in place and keeps the last label's
                        ' alignment after the call.
                        objStringFormat.LineAlignment = objCurrentLabel.Format.LineAlignment
                        objStringFormat.Alignment = objCurrentLabel.Format.Alignment

                        objSolidBrush = New SolidBrush(objCurrentLabel.FontColor)
                        If objCurrentLabel.DrawInRectangle Then
                            objGraphics.DrawString(objCurrentLabel.Text, objFont, objSolidBrush, objRectF, objStringFormat)
                        Else
                            objGraphics.DrawString(objCurrentLabel.Text, objFont, objSolidBrush, RoundLeftOffSet, RoundTopOffSet, objStringFormat)
                        End If
                        objFont.Dispose()
                        objSolidBrush.Dispose()
                    Next
                Else
                    For Each objCurrentLabel In objCurrentCell.Labels
                        ' With answers shown, answer labels draw AnswerText in AnswerFontColor and
                        ' the rest draw as on the puzzle.
                        If objCurrentLabel.Answer Then
                            RoundLeftOffSet = (objCurrentLabel.Left * sngZoom) - intLeftOffSet
                            RoundTopOffSet = (objCurrentLabel.Top * sngZoom) - intTopOffSet
                            sngWidth = objCurrentLabel.Width * sngZoom
                            sngHeight = objCurrentLabel.Height * sngZoom
                            Dim objRectF As New RectangleF(RoundLeftOffSet, RoundTopOffSet, sngWidth, sngHeight)
                            objFont = New Font(objCurrentLabel.Font.Name, objCurrentLabel.Font.Size * sngZoom, objCurrentLabel.Font.Style)
                            objStringFormat.LineAlignment = objCurrentLabel.Format.LineAlignment
                            objStringFormat.Alignment = objCurrentLabel.Format.Alignment

                            objSolidBrush = New SolidBrush(objCurrentLabel.AnswerFontColor)
                            If objCurrentLabel.DrawInRectangle Then
                                objGraphics.DrawString(objCurrentLabel.AnswerText, objFont, objSolidBrush, objRectF, objStringFormat)
                            Else
                                objGraphics.DrawString(objCurrentLabel.AnswerText, objFont, objSolidBrush, RoundLeftOffSet, RoundTopOffSet, objStringFormat)
                            End If
                            objFont.Dispose()
                            objSolidBrush.Dispose()
                        Else
                            RoundLeftOffSet = (objCurrentLabel.Left * sngZoom) - intLeftOffSet
                            RoundTopOffSet = (objCurrentLabel.Top * sngZoom) - intTopOffSet
                            sngWidth = objCurrentLabel.Width * sngZoom
                            sngHeight = objCurrentLabel.Height * sngZoom
                            Dim objRectF As New RectangleF(RoundLeftOffSet, RoundTopOffSet, sngWidth, sngHeight)
                            objFont = New Font(objCurrentLabel.Font.Name, objCurrentLabel.Font.Size * sngZoom, objCurrentLabel.Font.Style)
                            objStringFormat.LineAlignment = objCurrentLabel.Format.LineAlignment
                            objStringFormat.Alignment = objCurrentLabel.Format.Alignment

                            objSolidBrush = New SolidBrush(objCurrentLabel.FontColor)
                            If objCurrentLabel.DrawInRectangle Then
                                objGraphics.DrawString(objCurrentLabel.Text, objFont, objSolidBrush, objRectF, objStringFormat)
                            Else
                                objGraphics.DrawString(objCurrentLabel.Text, objFont, objSolidBrush, RoundLeftOffSet, RoundTopOffSet, objStringFormat)
                            End If
                            objFont.Dispose()
                            objSolidBrush.Dispose()
                        End If
                    Next
                End If
            Next

            'draw the Rectangles
            Dim objCurrentRectangle As CRectangle
            ' Last pass: the outline that ActivityLayout adds when FrameworkBorder is "Yes".
            For Each objCurrentRectangle In objTable.Rectangles
                If objCurrentRectangle.Visible Then
                    sngLineWidth = objCurrentRectangle.LineWidth * sngZoom
                    RoundLeftOffSet = (objCurrentRectangle.Left * sngZoom) - intLeftOffSet
                    RoundTopOffSet = (objCurrentRectangle.Top * sngZoom) - intTopOffSet
                    sngWidth = objCurrentRectangle.Width * sngZoom
                    sngHeight = objCurrentRectangle.Height * sngZoom
                    ' A zero line width draws nothing even when the rectangle is visible.
                    If objCurrentRectangle.LineWidth <> 0 Then
                        objPen = New Pen(objCurrentRectangle.Color, sngLineWidth)
                        objGraphics.DrawRectangle(objPen, RoundLeftOffSet, RoundTopOffSet, sngWidth, sngHeight)
                        objPen.Dispose()
                    End If
                End If
            Next


        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Resizes the letter font to the size carried by the event and regenerates the puzzle.
    ''' CreateActivityElements derives the grid's columns and rows from the square size, so a new
    ''' size needs a new placement.
    ''' </summary>
    Public Sub ChangeSquareSize(ByVal sender As Object, ByVal e As MyEventArgs.ChangeSquareSizeEventArgs)
        Try
            ' Ignored while properties are being loaded, so reading a file or setting the wizard
            ' title does not trigger a regeneration.
            If LoadingProperties Then
                Exit Sub
            End If
            Dim ShortFontString As String = String.Empty
            MUtilities.CatchFontError()
            ' The activity font keeps its name and style and takes the new size.
            Dim objAnswerFont As Font = New Font(General.MyActivityFont.Name, e.Size, General.MyActivityFont.Style)
            ' The flag is raised around setting ActivityFont, so handlers that check it ignore
            ' this change.
            LoadingProperties = True
            ShortFontString = MUtilities.GetShortStringFromFont(objAnswerFont)
            General.ActivityFont = ShortFontString
            LoadingProperties = False
            Display.PropertyGrid.Refresh()
            ' Generate rebuilds placement and layout with the new square size and font.
            Generate()
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub



End Class
