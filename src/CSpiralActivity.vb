' Builds, lays out, saves, reloads and draws a spiral word puzzle. The letters of every active
' word run along one continuous path that winds out from a center cell of a grid, with a number on
' each word's first letter and optional clues and word bank below. Generate builds a fresh puzzle
' from the word list, GenerateFromFile rebuilds it from saved XML, and Refresh only re-applies
' formatting and layout; each goes through grid creation, data loading, GetFormattingProperties
' and ActivityLayout before the base class draws the page. Property group objects shown in the
' property grid raise events that call back into DocumentRefresh, DocumentGenerate, CheckBadWords
' and ChangeSquareSize. SpiralTable and ActiveWordList are the shared state; cells are stored row
' by row, so a cell's index is its row times the column count plus its column, and saving, loading
' and bad word checking all rely on that order.
#Region " Imports "

Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

#End Region

<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CSpiralActivity
    Inherits CWordListActivity

#Region " Class Variables "

    ''' <summary>
    ''' Shared by all instances and only ever incremented, so each spiral created in the process
    ''' gets the next number in its default title; the third one created is titled "Spiral 3".
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    ''' <summary>
    ''' Module name passed to the exception handler with every error reported from this class.
    ''' </summary>
    Private m_strModuleName As String = "CSpiralActivity"

#End Region

#Region " Instance Variables "

    ''' <summary>
    ''' Clue list built by AddClues below the grid and drawn on every page by Draw; its Visible flag
    ''' is also read by AddWordBank to decide where the word bank starts.
    ''' </summary>
    Public MyClues As New CClues
    ''' <summary>
    ''' Word bank built by AddWordBank after the clues and drawn by Draw for whatever page it landed
    ''' on.
    ''' </summary>
    Public MyWordBank As New CWordBank
    ''' <summary>
    ''' Grid holding the puzzle; cells are appended row by row and each cell has two labels, index 0
    ''' for the word number and index 1 for the letter, which later code addresses by position.
    ''' </summary>
    Public SpiralTable As New CTable
    ''' <summary>
    ''' Copies of the working words with punctuation and spaces stripped into ModifiedWord; its
    ''' order decides the letter order along the spiral and the numbers printed on first letters.
    ''' </summary>
    Public ActiveWordList As New CWordList
    Public BadWordList As New CWordList

    Private Grid As New CTable
    Private _GridOverlay As New CTable

#End Region

#Region " General Properties Fields "

    ''' <summary>
    ''' Backing objects for the property-grid groups; the constructor subscribes to events on these
    ''' exact instances and the loader writes into their members rather than replacing them, so a
    ''' setter that swaps in a new object leaves the handlers attached to the old one.
    ''' </summary>
    Private _general As New CSpiralProperties
    Private _numbers As New CNumberProperties
    Private _gridLines As New CGridLineProperties
    Private _spiralLine As New CSpiralLineProperties
    Private _badWordChecker As New CBadWordCheckProperties
    Private _clues As New CCluesPropertiesA
    Private _wordbank As New CWordBankPropertiesA

#End Region

#Region " Properties "

#Region " General Properties "

    ''' <summary>
    ''' General is listed first; its square size, spiral direction, font, text case and maximum
    ''' words steer both generation and layout.
    ''' </summary>
    <PropGridX.PropertyOrder(0), PropGridX.DisplayName("General")> _
    Public Property General() As CSpiralProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CSpiralProperties)
            _general = Value
        End Set
    End Property

    ''' <summary>
    ''' A BadWordCheck value of "No" on this group turns the bad word scan off; any other value lets
    ''' it run.
    ''' </summary>
    <PropGridX.PropertyOrder(1), PropGridX.DisplayName("Bad Word Checker")> _
    Public Property BadWordChecker() As CBadWordCheckProperties
        Get
            Return _badWordChecker
        End Get
        Set(ByVal Value As CBadWordCheckProperties)
            _badWordChecker = Value
        End Set
    End Property

    ''' <summary>
    ''' Only a CluesVisible value of exactly "Yes" makes ActivityLayout build the clues.
    ''' </summary>
    <PropGridX.PropertyOrder(2), PropGridX.DisplayName("Clues")> _
    Public Property Clues() As CCluesPropertiesA
        Get
            Return _clues
        End Get
        Set(ByVal Value As CCluesPropertiesA)
            _clues = Value
        End Set
    End Property

    ''' <summary>
    ''' Only a WordBankVisible value of exactly "Yes" makes ActivityLayout build the word bank; the
    ''' group also holds a nested border group with its own events.
    ''' </summary>
    <PropGridX.PropertyOrder(3), PropGridX.DisplayName("Word Bank")> _
    Public Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            _wordbank = Value
        End Set
    End Property

    ''' <summary>
    ''' Font and color from this group go to label 0 of each cell, the small word number.
    ''' </summary>
    <PropGridX.PropertyOrder(4), PropGridX.DisplayName("Numbers")> _
    Public Property Numbers() As CNumberProperties
        Get
            Return _numbers
        End Get
        Set(ByVal Value As CNumberProperties)
            _numbers = Value
        End Set
    End Property

    ''' <summary>
    ''' Color and width from this group go to the cell borders, which form the grid lines.
    ''' </summary>
    <PropGridX.DisplayName("Grid Lines"), _
    PropGridX.PropertyOrder(5)> _
    Public Property GridLines() As CGridLineProperties
        Get
            Return _gridLines
        End Get
        Set(ByVal Value As CGridLineProperties)
            _gridLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Color and width from this group go to the borders of label 1, which together trace the
    ''' spiral line.
    ''' </summary>
    <PropGridX.DisplayName("Spiral Line"), _
    PropGridX.PropertyOrder(6)> _
    Public Property SpiralLine() As CSpiralLineProperties
        Get
            Return _spiralLine
        End Get
        Set(ByVal Value As CSpiralLineProperties)
            _spiralLine = Value
        End Set
    End Property

#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Counts the instance, names it and subscribes to the events of each property group, so an
    ''' edit in the grid triggers either a light refresh or a full regenerate; the clues group
    ''' subscribes in the other order but to the same two handlers.
    ''' </summary>
    Sub New()
        MyBase.New()
        Try
            ' Incremented here, before Initiate reads it, so the title number matches this
            ' instance's creation order.
            ActivityCount = ActivityCount + 1
            Me.ActivityName = "Spiral"
            Me.Display.PropertyGrid.SelectedObject = Me

            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler GridLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler GridLines.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler SpiralLine.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler SpiralLine.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Numbers.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Numbers.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh

            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            ' The word bank border is a separate nested group with its own events, so it needs its
            ' own subscriptions.
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate

            ' The bad word group raises its own event, routed to CheckBadWords rather than to
            ' refresh or generate.
            AddHandler BadWordChecker.CheckBadWords, AddressOf CheckBadWords

            ' Square size changes go to ChangeSquareSize, which rescales the fonts and then
            ' regenerates the whole puzzle.
            AddHandler General.ChangeSquareSize, AddressOf ChangeSquareSize
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new spiral from defaults: reads only the settings section of spiral.xml in the
    ''' application data folder when that file exists, then fetches a quotation and print settings
    ''' and shows the word lists.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            Dim strdefaultFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & _
                                    ActivityName.ToLower & ".xml"
            Me.ActivityTitle = Me.ActivityName & " " & CStr(CSpiralActivity.ActivityCount)

            If File.Exists(strdefaultFilePath) Then
                LoadActivitySettings(strdefaultFilePath, True)
            End If

            Me.GetNewQuotation()

            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a saved activity; the path becomes both the title and ActivityFilePath, which
    ''' GetActivityData later reads instead of the defaults file, and the full load also fills
    ''' WordList and ActiveWordList.
    ''' </summary>
    Public Overloads Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            Me.ActivityFilePath = strFilePath
            Me.ActivityTitle = Path.GetFileName(strFilePath)

            LoadActivitySettings(strFilePath, False)

            GetPrintSettings()
            ShowWordLists()
            ShowWordList()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strFilePath As String = String.Empty
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & _
                                    ActivityName.ToLower & ".xml"
            ' Passes False, so besides the settings this also loads any word lists saved in the
            ' defaults file into WordList and ActiveWordList.
            If File.Exists(strFilePath) Then
                LoadActivitySettings(strFilePath, False)
            End If

            Me.ActivityTitle = Me.ActivityName & " " & CStr(CSpiralActivity.ActivityCount)

            ' LoadingProperties is raised around the title assignment, as elsewhere when values
            ' are set by code rather than by the user.
            Me.LoadingProperties = True
            Me.Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            Me.LoadingProperties = False


            Me.GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Produces a fresh empty page at the saved zoom without building a grid; unlike Generate it
    ''' leaves the word lists and SpiralTable alone.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            Me.AddNewPage()
            Me.PropertyGridLayout(Display.PropertyGrid)

            Me.Zoom = MStart.Workspace.AppSettings.Zoom

            MyBase.DrawPage()

            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a saved puzzle: GetWorkingWordList restores the source words,
    ''' CreateActivityElements rebuilds an empty grid of the same size, GetActivityData refills cell
    ''' labels from the file, and ActivityLayout re-places letters from the ActiveWordList loaded by
    ''' Initiate with a path.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' The progress bar runs from 1 to 11; with words present each step adds one, reaching
            ' 10 after DrawPage before it is set to 11 and then cleared.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            Me.PropertyGridLayout(Display.PropertyGrid)

            Me.AddNewPage()
            IncrementProgressBar(1)

            Me.Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)

            ' Gets the original worklist used to create
            ' working wordlist.
            Me.GetWorkingWordList()

            ' With no working words the grid steps are skipped and only an empty page is drawn;
            ' CreateActivityElements would otherwise divide by a zero column count.
            If Me.WorkingWordList.Count > 0 Then
                IncrementProgressBar(1)

                ' Must run before GetActivityData, which addresses cells by their index in
                ' SpiralTable.
                Me.CreateActivityElements()
                IncrementProgressBar(1)

                Me.GetActivityData()
                IncrementProgressBar(1)

                ' The word list steps run after the table exists and before formatting, keeping
                ' the same order as Generate.
                Me.LoadPlacedWordList()
                IncrementProgressBar(1)

                Me.GetFormattingProperties()
                IncrementProgressBar(1)

                Me.ActivityLayout()
            End If

            IncrementProgressBar(1)

            MyBase.DrawPage()
            IncrementProgressBar(1)

            MStart.Workspace.MenuUpdate()
            ' Set to the maximum and repainted, then cleared and repainted, so the bar shows
            ' complete before it empties.
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()

            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            ' Runs after the page is drawn, so any warning box appears over the finished puzzle.
            Me.BadWordCheck()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a brand new puzzle from the current word list, rebuilding the grid and
    ''' ActiveWordList, then formats, lays out, draws, checks for bad words and marks the activity
    ''' changed.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1
            ' All pages are discarded first, so an extra word bank page from an earlier layout
            ' does not survive.
            Me.Pages.Clear()

            Me.AddNewPage()
            IncrementProgressBar(1)

            ' WorkingWordList, which sizes the grid and feeds GenerateActivityData, is filled by
            ' LoadWorkingWordList after UpdateWordList.
            Me.UpdateWordList()
            IncrementProgressBar(1)

            Me.LoadWorkingWordList()

            ' Progress with words: 2 after the page, 3 after the list update, then 4 to 8 through
            ' the grid steps, 9 and 10 around DrawPage, then 11; without words only 4 and 5 are
            ' reached before the jump to 11.
            If Me.WorkingWordList.Count > 0 Then
                IncrementProgressBar(1)

                Me.CreateActivityElements()
                IncrementProgressBar(1)

                ' Rebuilds ActiveWordList from WorkingWordList; this is the step where Generate
                ' and GenerateFromFile part ways, the latter reading cell data from file instead.
                Me.GenerateActivityData()
                IncrementProgressBar(1)

                Me.LoadPlacedWordList()
                IncrementProgressBar(1)

                Me.GetFormattingProperties()
                IncrementProgressBar(1)

                Me.ActivityLayout()
            End If

            IncrementProgressBar(1)

            MyBase.DrawPage()

            IncrementProgressBar(1)

            MStart.Workspace.MenuUpdate()

            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()

            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            Me.BadWordCheck()

            ' Marks the activity as changed; GenerateFromFile leaves this flag alone.
            Me.ActivityIsDirty = True
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Applies current formatting and positions without regenerating: the grid, ActiveWordList and
    ''' letters stay as they are, and ActivityLayout re-places them using settings such as spiral
    ''' direction and square size.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 5
            MStart.Workspace.MyProgressBar.Value = 1
            Me.SetupDocument()
            IncrementProgressBar(1)

            ' WorkingWordList is not reloaded here, so the check reflects the list left by the
            ' last generate or file load.
            If Me.WorkingWordList.Count > 0 Then

                Me.GetFormattingProperties()
                IncrementProgressBar(1)

                Me.ActivityLayout()
                IncrementProgressBar(1)
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)

            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            MStart.Workspace.MyProgressBar.Value = 5
            MStart.Workspace.Update()

            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

            Me.ActivityIsDirty = True
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds to the shared progress bar value and repaints the workspace so each step is visible;
    ''' errors, including a value past the maximum, go to the exception handler.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value = MStart.Workspace.MyProgressBar.Value + intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The maximum word count is held as text in the General group and parsed to an integer for
    ''' callers.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            Return Integer.Parse(Me.General.ActivityMaximumWords)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Always reports True to callers.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Try
            Return True
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Sizes and rebuilds SpiralTable empty: the letter total of all working words sets a
    ''' near-square grid, then one cell with two empty labels is made for every row and column pair;
    ''' 10 letters give root 3.16, 3 columns, 10 \ 3 = 3 with remainder 1, so intRow1 is 4 and
    ''' intColumn1 is 3, yielding 12 cells.
    ''' </summary>
    Public Sub CreateActivityElements()
        Dim intRowCount As Integer
        Dim intColumnCount As Integer
        Dim intCellCount As Integer
        Dim intLabelCount As Integer
        Dim intNumWords As Integer
        Dim intColumns As Integer
        Dim intRows As Integer
        Dim intRow As Integer
        Dim intColumn As Integer
        Dim iLetter As Integer
        Dim intRow1 As Integer
        Dim intColumn1 As Integer
        Dim dblLetterCount As Double
        Dim iRemainder As Integer

        Dim objColumn As CColumn
        Dim objRow As CRow
        Dim cLabel As CLabel
        Dim cCell As CCell
        Dim objWord As CWordItem

        Try
            intRowCount = 0
            intColumnCount = 0
            intCellCount = 0
            intLabelCount = 0
            iLetter = 0
            iRemainder = 0
            intColumns = 0
            intRows = 0
            intNumWords = 0

            ' Compute the size of the grid.
            ' Make the grid as close to a square as possible.
            ' But the grid will probably not end up as a square, because
            ' of the spiral direction
            For Each objWord In WorkingWordList
                ' Counts the unstripped Word, so spaces and punctuation that GenerateActivityData
                ' later removes still add cells; "ice cream" adds 9 though only 8 letters are
                ' placed.
                intNumWords += objWord.Word.Length
            Next

            ' CInt rounds to the nearest whole number, so 13 letters (root 3.61) give 4 and 12
            ' letters (root 3.46) give 3.
            dblLetterCount = System.Math.Sqrt(intNumWords)
            intColumns = CInt(dblLetterCount)
            intRows = intNumWords \ intColumns
            iRemainder = CInt(intNumWords - (intColumns * intRows))
            ' A remainder needs one more line so every letter has a cell; with no remainder the
            ' product equals the letter count exactly, as 9 letters give 3 by 3.
            If iRemainder > 0 Then
                intRow1 = intRows + 1
            Else
                intRow1 = intRows
            End If

            intColumn1 = intColumns
            ' Cell total is the product of the two counts; 13 letters give 4 by 4, so 16 cells.
            intCellCount = intColumn1 * intRow1

            ' Clear the table.
            SpiralTable.Columns.Clear()
            ' Columns, rows, cells and rectangles are all cleared so a regenerate never mixes old
            ' cells with new indexes.
            SpiralTable.Rows.Clear()
            SpiralTable.Cells.Clear()
            SpiralTable.Rectangles.Clear()

            ' Create the required columns.
            For intRowCount = 0 To intRow1 - 1
                ' intRow1 sets the number of columns and intColumn1 the number of rows, so with a
                ' remainder the grid comes out one column wider than tall; ActivityLayout reads
                ' the counts back from these collections.
                objColumn = New CColumn
                SpiralTable.Columns.Add(objColumn)
            Next

            For intRowCount = 0 To intColumn1 - 1
                objRow = New CRow
                SpiralTable.Rows.Add(objRow)
            Next

            ' Cells are added row by row, so the index of a cell equals row times column count
            ' plus column; ActivityLayout, BadWordCheck, SaveSpecificProperties and
            ' GetActivityData all depend on this order.
            For Each objRow In SpiralTable.Rows

                For Each objColumn In SpiralTable.Columns
                    cCell = New CCell(objColumn.Index, objRow.Index)

                    ' Label 0 will hold the word number and label 1 the letter;
                    ' GetFormattingProperties, ActivityLayout and Draw address them by these
                    ' positions.
                    cLabel = New CLabel
                    cCell.Labels.Add(cLabel)

                    cLabel = New CLabel
                    cCell.Labels.Add(cLabel)

                    SpiralTable.Cells.Add(cCell)

                    intLabelCount = intLabelCount + 1
                Next

                intLabelCount = intLabelCount + 1
            Next

            intNumWords = SpiralTable.Cells.Count

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies fonts, colors, alignment and line widths from the property groups to every cell
    ''' on each generate or refresh, so edits in the grid take effect without rebuilding the table.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Dim cCell As CCell

        Try
            ' Due to an apparent bug in the PropertyGrid, the border width gets messed up
            ' when it is read in from XML. If the save is read in by any other activity,
            ' it comes out fine. This is the solution for now.
            For Each cCell In SpiralTable.Cells
                ' Label 0 is the word number, drawn from a point rather than centered in a box.
                cCell.Labels(0).DrawInRectangle = False
                cCell.Labels(0).Font = Me.Numbers.MyNumbersFont
                cCell.Labels(0).FontColor = Me.Numbers.MyNumbersColor

                ' Marking label 1 as an answer lets Draw hide the letters when answers are off,
                ' leaving only numbers and lines on the sheet.
                cCell.Labels(1).Answer = True
                cCell.Labels(1).DrawInRectangle = True
                cCell.Labels(1).Format.Alignment = StringAlignment.Center
                cCell.Labels(1).Format.LineAlignment = StringAlignment.Center
                cCell.Labels(1).FontColor = Me.General.MyAnswerColor
                cCell.Labels(1).Font = Me.General.MyActivityFont
                ' Label 1 borders draw the spiral line and cell borders draw the grid lines, so
                ' each takes its width and color from its own group.
                cCell.Labels(1).Borders.Width = CSng(Me.SpiralLine.SpiralLineWidth)
                cCell.Labels(1).Borders.Color = Me.SpiralLine.MySpiralLineColor

                cCell.Borders.Color = Me.GridLines.MyGridlineColor
                cCell.Borders.Width = CSng(Me.GridLines.GridLineWidth)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the grid on page 0, walks the letters along a rectangular spiral from a cell near the
    ''' center, marks the spiral line with label borders, then builds clues and word bank; the legs
    ''' run left 1, down 1, right 2, up 2, left 3, down 3, right 4, up 4, each pair one longer than
    ''' the last.
    ''' </summary>
    Public Sub ActivityLayout()


        Dim bLeft As Boolean
        Dim bRight As Boolean
        Dim bTop As Boolean
        Dim bBottom As Boolean
        Dim cCell As CCell
        Dim cLabel As CLabel
        Dim cLabelArray As CLabelCollection
        Dim cLine As CLine
        Dim cColumn As CColumn
        Dim cPage As CPage
        Dim objWord As CWordItem
        Dim i As Integer
        Dim z As Integer
        Dim intRow As Integer
        Dim intColumn As Integer
        Dim intCellCount As Integer
        Dim intCount As Integer
        Dim intCurrentAnswerNumber As Integer

        Try
            i = 0
            intCount = 0
            z = 0

            Dim fltTotalWidth As Single = 0
            Dim fltRowHeight As Single = 0
            Dim fltColumnWidth As Single = 0
            Dim fltXPosition As Single = 0
            Dim fltYPosition As Single = 0
            Dim fltMargin As Single = 0
            Dim intGridHeight As Integer = 0
            Dim intCellsPerRow As Integer = 0
            Dim intCellsPerColumn As Integer = 0
            Dim iX As Integer = 0
            Dim intRowCount As Integer = 0
            Dim intColumnCount As Integer = 0
            ' The first page's work area bounds the grid; the grid is always laid out on page 0,
            ' which Draw also assumes.
            Dim m_objTable As CTable = Me.Pages(0).WorkArea


            intCellsPerColumn = SpiralTable.Rows.Count
            intCellsPerRow = SpiralTable.Columns.Count

            intGridHeight = intCellsPerColumn - 1
            ' The cell size starts at twice General.SquareSize and shrinks to fit; SquareSize 20
            ' gives 40, but 4 columns in a 120-wide area cut it to 120 / 4 = 30.
            intRowCount = CInt(General.SquareSize) * 2
            If (intCellsPerRow * intRowCount > m_objTable.Width) Then
                intRowCount = CInt(m_objTable.Width / intCellsPerRow)
            End If

            ' Tested after the width with the possibly reduced size, so the final size meets both
            ' limits.
            If (intCellsPerColumn * intRowCount > m_objTable.Height) Then
                intRowCount = CInt(m_objTable.Height / intCellsPerColumn)
            End If
            ' Cells are square: the same value serves as row height and column width despite the
            ' names.
            fltRowHeight = intRowCount
            fltColumnWidth = intRowCount

            SpiralTable.Width = intCellsPerRow * fltRowHeight
            SpiralTable.Height = intCellsPerColumn * fltColumnWidth
            ' Centers the grid horizontally within the work area and aligns it to the work area's
            ' top.
            SpiralTable.Left = ((m_objTable.Left + (m_objTable.Width / 2)) - (SpiralTable.Width / 2))
            SpiralTable.Top = m_objTable.Top

            ' Set the activity column widths.
            fltXPosition = SpiralTable.Left
            ' Columns are laid side by side from the grid's left edge, each starting where the
            ' previous one ended.
            For Each cColumn In SpiralTable.Columns
                iX = cColumn.Index
                cColumn.Left = fltXPosition
                cColumn.Top = SpiralTable.Top
                cColumn.Width = fltRowHeight
                cColumn.Height = SpiralTable.Height
                fltXPosition = cColumn.Left + cColumn.Width
            Next

            ' Set the activity row heights.
            fltYPosition = SpiralTable.Top
            ' Rows are stacked downward from the grid's top in the same way.
            For Each objRow As CRow In SpiralTable.Rows
                iX = objRow.Index
                objRow.Left = SpiralTable.Left
                objRow.Width = SpiralTable.Width
                objRow.Height = fltColumnWidth
                objRow.Top = fltYPosition
                fltYPosition = objRow.Top + objRow.Height
            Next

            ' Now make the cells and the labels in it just the same
            ' as the columns and the rows.
            fltMargin = fltRowHeight
            ' Each cell takes its horizontal bounds from its column and its vertical bounds from
            ' its row, and label 1 covers the whole cell.
            For Each cCell In SpiralTable.Cells
                cCell.Left = SpiralTable.Columns(cCell.ColNumber).Left
                cCell.Width = SpiralTable.Columns(cCell.ColNumber).Width
                cCell.Height = SpiralTable.Rows(cCell.RowNumber).Height
                cCell.Top = SpiralTable.Rows(cCell.RowNumber).Top

                cCell.Labels(1).Left = cCell.Left
                cCell.Labels(1).Width = cCell.Width
                cCell.Labels(1).Height = cCell.Height
                cCell.Labels(1).Top = cCell.Top

                ' Label 0 gets only a position, one unit in from the cell's left edge, since it is
                ' drawn from a point.
                cCell.Labels(0).Left = cCell.Left + 1
                cCell.Labels(0).Top = cCell.Top
            Next

            ' Create an arraylist of labels.
            cLabelArray = New CLabelCollection
            ' Flattens the modified words into one sequence of single-letter labels; only the
            ' first letter of each word carries its list index in Tag1.
            For i = 0 To ActiveWordList.Count - 1
                objWord = ActiveWordList(i)
                For z = 0 To objWord.ModifiedWord.Length - 1
                    cLabel = New CLabel
                    cLabel.Text = objWord.ModifiedWord.Substring(z, 1)

                    If z = 0 Then
                        cLabel.Tag1 = i.ToString
                    End If

                    cLabelArray.Add(cLabel)
                Next
            Next

            ' Initialize values.
            intColumn = 0
            intRow = 0
            intCount = 0
            intCurrentAnswerNumber = 0
            intCellCount = 0
            bLeft = False
            bRight = False
            bTop = False
            bBottom = False
            Dim strLefTurnReferenceSide As String = String.Empty
            Dim intNumSquaresOnEachSide As Integer = 0
            Dim iLineLengthFromCenter As Integer = 0
            Dim iRowLengthFromCenter As Integer = 0
            Dim intLengthCrement As Integer = 0
            ' Leg lengths: left and down legs start at 1, right and up legs at 2, and each grows
            ' by 2 after it completes, producing the 1, 1, 2, 2, 3, 3 pattern.
            Dim intLineLengthIncrement As Integer = 2
            Dim intToNextSideIncrement As Integer = 2
            Dim intToNextSideSquareCount As Integer = 0
            Dim intNextSideIncrement As Integer = 1
            Dim intNextSideSquareCount As Integer = 0
            Dim intNextSideCorner As Integer = 1
            Dim intNextSideCornerCount As Integer = 0
            Dim blnTurningCorner As Boolean = False
            Dim blnIndent As Boolean = False

            ' The "start" state runs once, for the first letter placed, and then hands over to
            ' "left".
            strLefTurnReferenceSide = "start"


            ' With "In", letters are placed from the last one backwards, so the last letter of the
            ' last word sits at the center and the text reads inward from the outer end; any other
            ' value puts the first letter at the center and reads outward.
            If General.SpiralDirection = "In" Then
                For i = cLabelArray.Count - 1 To 0 Step -1
                    blnTurningCorner = False
                    Select Case strLefTurnReferenceSide
                        Case "start"
                            ' Start cell: row rows \ 2, one less when the row count is even, and
                            ' column columns \ 2; for 3 rows by 4 columns that is row 1, column 2,
                            ' index 1 * 4 + 2 = 6.
                            intNumSquaresOnEachSide = intCellsPerColumn \ 2
                            If intCellsPerColumn Mod 2 = 0 Then
                                intNumSquaresOnEachSide = intNumSquaresOnEachSide - 1
                            End If
                            iLineLengthFromCenter = intNumSquaresOnEachSide * intCellsPerRow
                            iRowLengthFromCenter = intCellsPerRow \ 2
                            intCellCount = iLineLengthFromCenter + iRowLengthFromCenter
                            ' The start cell receives this letter; the first move left happens on
                            ' the next iteration, and blnIndent marks the start cell for its own
                            ' line segments.
                            strLefTurnReferenceSide = "left"
                            blnIndent = True
                        Case "left"
                            ' Move left one square.
                            intCellCount = intCellCount - 1
                            ' The left leg ends after intNextSideIncrement steps, 1 the first time
                            ' and 3 the next, and the walk turns down.
                            intNextSideSquareCount = intNextSideSquareCount + 1
                            If intNextSideSquareCount = intNextSideIncrement Then
                                strLefTurnReferenceSide = "down"
                                intNextSideSquareCount = 0
                                intNextSideIncrement = intNextSideIncrement + 2
                                blnTurningCorner = True
                            End If
                        Case "down"
                            ' Move down one square.
                            intCellCount = intCellCount + intCellsPerRow
                            ' The down leg ends after intNextSideCorner steps and the walk turns
                            ' right.
                            intNextSideCornerCount = intNextSideCornerCount + 1
                            If intNextSideCornerCount = intNextSideCorner Then
                                strLefTurnReferenceSide = "right"
                                intNextSideCornerCount = 0
                                intNextSideCorner = intNextSideCorner + 2
                                blnTurningCorner = True
                            End If
                        Case "right"
                            ' Move forward one square.
                            intCellCount = intCellCount + 1
                            ' The right leg ends after intToNextSideIncrement steps, 2 the first
                            ' time, and the walk turns up.
                            intToNextSideSquareCount = intToNextSideSquareCount + 1
                            If intToNextSideSquareCount = intToNextSideIncrement Then
                                strLefTurnReferenceSide = "up"
                                intToNextSideSquareCount = 0
                                intToNextSideIncrement = intToNextSideIncrement + 2
                                blnTurningCorner = True
                            End If
                        Case "up"
                            ' Move up one square.
                            intCellCount = intCellCount - intCellsPerRow
                            ' The up leg ends after intLineLengthIncrement steps and the walk
                            ' turns left again, closing one full ring.
                            intLengthCrement = intLengthCrement + 1
                            If intLengthCrement = intLineLengthIncrement Then
                                strLefTurnReferenceSide = "left"
                                intLengthCrement = 0
                                intLineLengthIncrement = intLineLengthIncrement + 2
                                blnTurningCorner = True
                            End If
                    End Select

                    ' Trace for 3 rows by 4 columns and 10 letters: cells 6, 5, 9, 10, 11, 7, 3,
                    ' 2, 1, 0; for 3 by 3 and 9 letters: 4, 3, 6, 7, 8, 5, 2, 1, 0.
                    cCell = SpiralTable.Cells(intCellCount)

                    cCell.Labels(1).Text = cLabelArray(i).Text
                    cCell.Labels(1).OriginalTextCase = cLabelArray(i).Text
                    ' Only first letters carry Tag1, so only those cells get a number in label 0,
                    ' the word's list position plus one.
                    If cLabelArray(i).Tag1 <> String.Empty Then
                        intCurrentAnswerNumber = CInt(cLabelArray(i).Tag1)
                        cCell.Labels(0).Text = (intCurrentAnswerNumber + 1).ToString
                    End If

                    ' Every visited cell gets all four grid borders; cells the walk never reaches
                    ' are not changed here.
                    cCell.Borders.Right = True
                    cCell.Borders.Bottom = True
                    cCell.Borders.Left = True
                    cCell.Borders.Top = True

                    ' The start cell gets bottom and right line segments, forming the inner end of
                    ' the spiral.
                    If blnIndent Then
                        cCell.Labels(1).Borders.Bottom = True
                        cCell.Labels(1).Borders.Right = True
                        blnIndent = False
                    End If

                    ' The line follows one edge chosen by the direction now in force, top while
                    ' moving left, left while moving down, bottom while moving right, right while
                    ' moving up; on the cell where a turn was just taken a second edge is added so
                    ' the line wraps the corner.
                    Select Case strLefTurnReferenceSide
                        Case "right"
                            cCell.Labels(1).Borders.Bottom = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Left = True
                            End If
                        Case "left"
                            cCell.Labels(1).Borders.Top = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Right = True
                            End If
                        Case "up"
                            cCell.Labels(1).Borders.Right = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Bottom = True
                            End If
                        Case "down"
                            cCell.Labels(1).Borders.Left = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Top = True
                            End If
                    End Select
                Next
            Else
                ' Same walk as above, but letters are taken first to last, so the text reads
                ' outward from the center.
                For i = 0 To cLabelArray.Count - 1
                    blnTurningCorner = False
                    Select Case strLefTurnReferenceSide
                        Case "start"
                            intNumSquaresOnEachSide = intCellsPerColumn \ 2
                            If intCellsPerColumn Mod 2 = 0 Then
                                intNumSquaresOnEachSide = intNumSquaresOnEachSide - 1
                            End If
                            iLineLengthFromCenter = intNumSquaresOnEachSide * intCellsPerRow
                            iRowLengthFromCenter = intCellsPerRow \ 2
                            intCellCount = iLineLengthFromCenter + iRowLengthFromCenter
                            strLefTurnReferenceSide = "left"
                            blnIndent = True
                        Case "left"
                            ' Move left one square.
                            intCellCount = intCellCount - 1
                            intNextSideSquareCount = intNextSideSquareCount + 1
                            If intNextSideSquareCount = intNextSideIncrement Then
                                strLefTurnReferenceSide = "down"
                                intNextSideSquareCount = 0
                                intNextSideIncrement = intNextSideIncrement + 2
                                blnTurningCorner = True
                            End If
                        Case "down"
                            ' Move down one square.
                            intCellCount = intCellCount + intCellsPerRow
                            intNextSideCornerCount = intNextSideCornerCount + 1
                            If intNextSideCornerCount = intNextSideCorner Then
                                strLefTurnReferenceSide = "right"
                                intNextSideCornerCount = 0
                                intNextSideCorner = intNextSideCorner + 2
                                blnTurningCorner = True
                            End If
                        Case "right"
                            ' Move forward one square.
                            intCellCount = intCellCount + 1
                            intToNextSideSquareCount = intToNextSideSquareCount + 1
                            If intToNextSideSquareCount = intToNextSideIncrement Then
                                strLefTurnReferenceSide = "up"
                                intToNextSideSquareCount = 0
                                intToNextSideIncrement = intToNextSideIncrement + 2
                                blnTurningCorner = True
                            End If
                        Case "up"
                            ' Move up one square.
                            intCellCount = intCellCount - intCellsPerRow
                            intLengthCrement = intLengthCrement + 1
                            If intLengthCrement = intLineLengthIncrement Then
                                strLefTurnReferenceSide = "left"
                                intLengthCrement = 0
                                intLineLengthIncrement = intLineLengthIncrement + 2
                                blnTurningCorner = True
                            End If
                    End Select

                    ' The cell index follows the same row-by-row order used when the cells were
                    ' created.
                    cCell = SpiralTable.Cells(intCellCount)

                    cCell.Labels(1).Text = cLabelArray(i).Text
                    cCell.Labels(1).OriginalTextCase = cLabelArray(i).Text
                    If cLabelArray(i).Tag1 <> String.Empty Then
                        intCurrentAnswerNumber = CInt(cLabelArray(i).Tag1)
                        cCell.Labels(0).Text = (intCurrentAnswerNumber + 1).ToString
                    End If

                    cCell.Borders.Right = True
                    cCell.Borders.Bottom = True
                    cCell.Borders.Left = True
                    cCell.Borders.Top = True

                    If blnIndent Then
                        cCell.Labels(1).Borders.Bottom = True
                        cCell.Labels(1).Borders.Right = True
                        blnIndent = False
                    End If

                    Select Case strLefTurnReferenceSide
                        Case "right"
                            cCell.Labels(1).Borders.Bottom = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Left = True
                            End If
                        Case "left"
                            cCell.Labels(1).Borders.Top = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Right = True
                            End If
                        Case "up"
                            cCell.Labels(1).Borders.Right = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Bottom = True
                            End If
                        Case "down"
                            cCell.Labels(1).Borders.Left = True
                            If blnTurningCorner Then
                                cCell.Labels(1).Borders.Top = True
                            End If
                    End Select
                Next
            End If

            ' Text case is applied afterwards from OriginalTextCase, so a change of the case
            ' setting needs only a refresh and never loses the saved letters.
            For Each cCell In SpiralTable.Cells
                cCell.Labels(1).Text = GetTextCase(cCell.Labels(1).OriginalTextCase, Me.General.ActivityTextCase)
            Next

            ' Clues are built after the grid because AddClues places them directly under
            ' SpiralTable.
            If Me.Clues.CluesVisible = "Yes" Then
                Me.MyClues.Visible = True
                ' Add the clues
                AddClues()
            Else
                Me.MyClues.Visible = False
            End If

            ' Built after the clues, since AddWordBank places itself below the clues when they are
            ' visible.
            If Me.WordBank.WordBankVisible = "Yes" Then
                Me.MyWordBank.Visible = True
                AddWordBank()
            Else
                Me.MyWordBank.Visible = False
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the clue list on page 0 from the work area's left edge directly under the spiral,
    ''' giving it the remaining work area height; a 700-high work area and a 200-high grid leave
    ''' 500.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intPageNumber As Integer = 0
            Dim fltXPos As Single = 0
            Dim fltYPos As Single = 0
            Dim fltAreawidth As Single = 0
            Dim fltAreaHeight As Single = 0

            intPageNumber = 0

            ' Need to know what page the table and the spiral activity were entered on.
            ' Must use the workarea of the page for the table, because it was entered there when it was
            ' created.
            Dim objTable As CTable = Me.Pages(intPageNumber).WorkArea

            fltXPos = objTable.Left
            ' Width of page work area.
            fltAreawidth = objTable.Width

            ' Top of spiral table plus height.
            fltYPos = Me.SpiralTable.Top + Me.SpiralTable.Height

            ' Height of work area minus height of spiral table.
            fltAreaHeight = (Me.Pages(0).WorkArea.Height - Me.SpiralTable.Height)
            ' Build receives the active words, clue font and color and the area computed above,
            ' starting on page 0.
            MyClues.Build(Me, Me.ActiveWordList, True, Me.Clues.MyCluesFont, _
                 Me.Clues.MyCluesColor, fltAreawidth, fltXPos, fltYPos, fltAreaHeight, intPageNumber)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the word bank on the last page, below the clues if they show or else below the grid, or
    ''' on a new page when the needed height exceeds the room left.
    ''' </summary>
    Private Sub AddWordBank()

        Try
            Dim intPageNumber As Integer = 0
            Dim fltXPos As Single = 0
            Dim fltYPos As Single = 0
            Dim fltAreawidth As Single = 0
            Dim fltAreaHeight As Single = 0
            Dim fltRequiredSpace As Single = 0
            Dim fltAvailableSpace As Single = 0

            ' Need to know what page the table and the spiral table were entered on.
            ' Must use the workarea of the page for the table, because it was entered there when it was
            ' created.
            Dim objTable As CTable = Me.Pages(0).WorkArea

            ' Uses the last page so the word bank follows whatever content already sits on the
            ' pages.
            intPageNumber = Me.Pages.Count - 1

            ' Horizontal extent comes from the page itself rather than from the work area used for
            ' the grid.
            fltXPos = Me.Pages(intPageNumber).Left
            fltAreawidth = Me.Pages(intPageNumber).Width

            fltAvailableSpace = 0
            If Me.MyClues.Visible Then
                ' Available space on page is bottom of last table minus top of last table
                ' minus the height of the table.
                fltAvailableSpace = MyClues.Tables(intPageNumber).Height - MyClues.Tables(intPageNumber).ActualHeight - 15
            Else
                ' Without clues the room is the work area height minus the grid height minus the
                ' same 15-unit gap.
                fltAvailableSpace = objTable.Height - Me.SpiralTable.Height - 15
            End If

            ' The needed height depends on the width, word list, text case, font and column count,
            ' the same inputs Build uses.
            fltRequiredSpace = MyWordBank.GetRequiredSpace(fltAreawidth, _
                Me.ActiveWordList, Me.WordBank.WordBankTextCase, Me.WordBank.MyWordBankFont, CInt(Me.WordBank.WordBankColumns))
            If fltRequiredSpace > fltAvailableSpace Then
                ' When it does not fit, a new page is added and the bank starts 10 units below
                ' that page's header.
                AddNewPage()
                intPageNumber = Me.Pages.Count - 1
                fltYPos = Me.Pages(intPageNumber).Header.Top + Me.Pages(intPageNumber).Header.Height + 10
                MyWordBank.Build(fltXPos, fltAreawidth, fltYPos, Me.ActiveWordList, intPageNumber, _
                     Me.WordBank.WBBorder.MyWordBankBorderColor, CSng(Me.WordBank.WBBorder.WordBankBorderWidth), _
                     Me.WordBank.WBBorder.WordBankBorderVisible, Me.WordBank.WordBankTextCase, _
                     Me.WordBank.WordBankWordOrder, Me.WordBank.MyWordBankFont, CInt(Me.WordBank.WordBankColumns), _
                     Me.WordBank.MyWordBankColor, Me.WordBank.WordBankNumbered)
            Else
                If MyClues.Visible Then
                    ' Starts 15 units below the used part of the clue table on this page, matching
                    ' the gap subtracted above.
                    fltYPos = MyClues.Tables(intPageNumber).Top + MyClues.Tables(intPageNumber).ActualHeight + 15
                Else
                    ' Without clues it starts 15 units below the bottom of the grid.
                    fltYPos = objTable.Top + Me.SpiralTable.Height + 15
                End If

                MyWordBank.Build(fltXPos, fltAreawidth, fltYPos, Me.ActiveWordList, intPageNumber, _
                                                    Me.WordBank.WBBorder.MyWordBankBorderColor, CSng(Me.WordBank.WBBorder.WordBankBorderWidth), _
                                                    Me.WordBank.WBBorder.WordBankBorderVisible, Me.WordBank.WordBankTextCase, _
                                                    Me.WordBank.WordBankWordOrder, Me.WordBank.MyWordBankFont, CInt(Me.WordBank.WordBankColumns), _
                                                    Me.WordBank.MyWordBankColor, Me.WordBank.WordBankNumbered)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ActiveWordList as fresh copies of WorkingWordList in the same order, then strips
    ''' hyphens, apostrophes, periods, commas, right single quotes and spaces into ModifiedWord;
    ''' "O'Neil-Smith" becomes "ONeilSmith", while Word and Clue stay intact for clues and word
    ''' bank.
    ''' </summary>
    Public Sub GenerateActivityData()
        Dim iLetter As Integer
        Dim iAnswerNumber As Integer
        Dim iRow As Integer
        Dim iColumn As Integer
        Dim objRandomGenerator As CRandomGenerator
        Dim objDataCollection As CDataCollection
        Dim objWord As CWordItem
        Dim words As String()
        Dim strTemp As String
        Dim s As String
        Dim strWord As String
        Dim invalidChars() As Char

        Try
            iLetter = 0
            objRandomGenerator = New CRandomGenerator
            objDataCollection = New CDataCollection

            ' Cleared first so a regenerate never appends to the previous set of words.
            ActiveWordList.Clear()
            ' Copy the words from the sorted list into active words.
            For iLetter = 0 To WorkingWordList.Count - 1
                objWord = New CWordItem
                objWord.Word = WorkingWordList(iLetter).Word
                objWord.Clue = WorkingWordList(iLetter).Clue
                objWord.WordNumber = WorkingWordList(iLetter).WordNumber
                ActiveWordList.Add(objWord)
            Next

            ' Get rid of the invalid characters.
            invalidChars = New Char() {"-"c, "'"c, "."c, ","c, "’"c, " "c}

            For iLetter = 0 To ActiveWordList.Count - 1
                strWord = ActiveWordList.Item(iLetter).Word
                ' Removes one matching character per pass until none remain; a word made only of
                ' these characters ends as an empty ModifiedWord and contributes no letters.
                While (strWord.IndexOfAny(invalidChars) >= 0)
                    strWord = strWord.Remove(strWord.IndexOfAny(invalidChars), 1)
                End While
                ' ModifiedWord, not Word, is what ActivityLayout writes into the grid.
                ActiveWordList.Item(iLetter).ModifiedWord = strWord
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Reads a saved activity or defaults file: common settings first, then the ActivitySettings
    ''' properties into the property groups, and, unless blnLoadSettingsOnly is set, WordList, the
    ''' word list file path and ActiveWordList; an unreadable file ends the method quietly after the
    ''' common settings.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, _
                            ByVal blnLoadSettingsOnly As Boolean)
        Dim lstProperties As CDataCollection
        Dim lstWords As CDataCollection
        Dim ActiveWords As CDataCollection
        Dim objDataItem As CDataItem
        Dim objWord As CWordItem
        Dim objXpath As System.Xml.XPath.XPathDocument
        Dim objNavigator As System.Xml.XPath.XPathNavigator
        Dim objIterator As System.Xml.XPath.XPathNodeIterator
        Dim objIterator1 As System.Xml.XPath.XPathNodeIterator
        Dim objIterator2 As System.Xml.XPath.XPathNodeIterator
        Dim objIterator3 As System.Xml.XPath.XPathNodeIterator
        Dim objIterator4 As System.Xml.XPath.XPathNodeIterator

        Try
            ' Load the properties settings
            LoadCommonActivitySettings(strFilePath)

            ActiveWords = New CDataCollection
            lstWords = New CDataCollection
            lstProperties = New CDataCollection

            ' Get the activity settings.
            Try
                Dim readerSettings As New XmlReaderSettings
                ' DTD processing is ignored and no resolver is set, so no external DTDs or
                ' entities are fetched while reading.
                readerSettings.DtdProcessing = DtdProcessing.Ignore
                readerSettings.XmlResolver = Nothing
                Using reader As XmlReader = XmlReader.Create(strFilePath, readerSettings)
                    objXpath = New System.Xml.XPath.XPathDocument(reader)
                End Using
            Catch ex As Exception
                ' A read failure abandons the rest of the load without a report, leaving what
                ' LoadCommonActivitySettings already applied in place.
                Exit Sub
            End Try

            objNavigator = objXpath.CreateNavigator()
            ' Takes the first ActivitySettings element in the given namespace; the final argument
            ' lets the search match the starting node as well.
            objIterator = objNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)

            objIterator.MoveNext()
            objIterator1 = objIterator.Current.SelectChildren(XPathNodeType.Element)

            ' Each child is one Property element; its Name, Type and Value children, and those of
            ' groups nested up to two levels deeper, are gathered as flat name, type and value
            ' triples.
            While objIterator1.MoveNext
                ' Need to get the ActivitySettings information.
                objIterator2 = objIterator1.Current.SelectChildren(XPathNodeType.Element)

                While objIterator2.MoveNext
                    ' Need to get the properties information.
                    Select Case objIterator2.Current.Name
                        ' Name starts a new item and Value completes and stores it, so an entry is
                        ' kept only when Value follows Name; Font and Color properties, saved
                        ' without a Value, are dropped here.
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = objIterator2.Current.Value
                        Case "Type"
                            objDataItem.ItemB = objIterator2.Current.Value
                        Case "Value"
                            objDataItem.ItemC = objIterator2.Current.Value
                            lstProperties.Add(objDataItem)
                    End Select

                    ' Property groups are saved with the same triples one and two levels down, so
                    ' all levels are flattened into one list keyed by property name.
                    objIterator3 = objIterator2.Current.SelectChildren(XPathNodeType.Element)
                    While objIterator3.MoveNext
                        Select Case objIterator3.Current.Name
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = objIterator3.Current.Value
                            Case "Type"
                                objDataItem.ItemB = objIterator3.Current.Value
                            Case "Value"
                                objDataItem.ItemC = objIterator3.Current.Value
                                lstProperties.Add(objDataItem)
                        End Select

                        objIterator4 = objIterator3.Current.SelectChildren(XPathNodeType.Element)
                        While objIterator4.MoveNext
                            Select Case objIterator4.Current.Name
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = objIterator4.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = objIterator4.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = objIterator4.Current.Value
                                    lstProperties.Add(objDataItem)
                            End Select
                        End While

                    End While

                End While

            End While


            ' LoadingProperties stays set while values are applied, so ChangeSquareSize returns
            ' early instead of regenerating when SquareSize is restored.
            Me.LoadingProperties = True

            ' Each assignment has its own Try, so one unusable value keeps its previous setting
            ' and the rest still load; unknown names fall through and are ignored.
            For Each objDataItem In lstProperties
                Select Case objDataItem.ItemA

                    Case "ActivityFont"
                        Try
                            ' Fonts pass through GetShortFontString and colors through
                            ' GetShortColorString before being assigned as text.
                            Me.General.ActivityFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    ' ActivityTextCase and AnswerTextCase both land on General.ActivityTextCase,
                    ' and ActivityFont and AnswerFont both on General.ActivityFont, so whichever
                    ' comes later in the file wins.
                    Case "ActivityTextCase"
                        Try
                            Me.General.ActivityTextCase = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "AnswerTextCase"
                        Try
                            Me.General.ActivityTextCase = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "AnswerFont"
                        Try
                            Me.General.ActivityFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "ActivityMaximumWords"
                        Try
                            Me.General.ActivityMaximumWords = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "AnswerColor"
                        Try
                            Me.General.AnswerColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "BadWordCheck"
                        Try
                            Me.BadWordChecker.BadWordCheck = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "SquareSize"
                        Try
                            Me.General.SquareSize = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "NumbersColor"
                        Try
                            Me.Numbers.NumbersColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "NumbersFont"
                        Try
                            Me.Numbers.NumbersFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "SpiralDirection"
                        Try
                            Me.General.SpiralDirection = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "GridLineColor"
                        Try
                            Me.GridLines.GridLineColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "GridLineWidth"
                        Try
                            Me.GridLines.GridLineWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "SpiralLineColor"
                        Try
                            Me.SpiralLine.SpiralLineColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "SpiralLineWidth"
                        Try
                            Me.SpiralLine.SpiralLineWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CluesVisible"
                        Try
                            Me.Clues.CluesVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "CluesColor"
                        Try
                            Me.Clues.CluesColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "CluesFont"
                        Try
                            Me.Clues.CluesFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankFont"
                        Try
                            Me.WordBank.WordBankFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankColor"
                        Try
                            Me.WordBank.WordBankColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankVisible"
                        Try
                            Me.WordBank.WordBankVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankNumbered"
                        Try
                            Me.WordBank.WordBankNumbered = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankTextCase"
                        Try
                            Me.WordBank.WordBankTextCase = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankWordOrder"
                        Try
                            Me.WordBank.WordBankWordOrder = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderVisible"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderColor"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "WordBankBorderWidth"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case "WordBankColumns"
                        Try
                            Me.WordBank.WordBankColumns = objDataItem.ItemC
                        Catch ex As Exception
                        End Try

                    Case Else
                End Select

            Next

            Me.LoadingProperties = False

            ' Leave now if we are only supposed to read in the settings.
            If blnLoadSettingsOnly Then Exit Sub

            ' Each Item under WordList becomes a CWordItem appended to WordList without clearing
            ' it first; Boolean.Parse expects the "True" or "False" text that the save writes.
            objIterator = objNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            objIterator.MoveNext()
            objIterator1 = objIterator.Current.SelectChildren(XPathNodeType.Element)

            While objIterator1.MoveNext
                ' Need to get the wordlist information.
                objWord = New CWordItem
                objIterator2 = objIterator1.Current.SelectChildren(XPathNodeType.Element)

                While objIterator2.MoveNext
                    Select Case objIterator2.Current.Name
                        Case "Word"
                            objWord.Word = objIterator2.Current.Value
                        Case "Clue"
                            objWord.Clue = objIterator2.Current.Value
                        Case "Selected"
                            objWord.Selected = Boolean.Parse(objIterator2.Current.Value)
                        Case "Active"
                            objWord.Active = Boolean.Parse(objIterator2.Current.Value)
                        Case "Placed"
                            objWord.Placed = Boolean.Parse(objIterator2.Current.Value)
                        Case "WordNumber"
                            objWord.WordNumber = CInt(objIterator2.Current.Value)
                    End Select

                End While

                WordList.Add(objWord)
            End While

            ' Restores the path of the word list file the activity was built from.
            objIterator = objNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objIterator.MoveNext()
            objIterator1 = objIterator.Current.SelectChildren(XPathNodeType.Element)

            While objIterator1.MoveNext
                Select Case objIterator1.Current.Name
                    Case "FilePath"
                        Me.WordListFilePath = objIterator1.Current.Value
                End Select
            End While

            ' ActiveWordList items keep ModifiedWord as saved, so GenerateFromFile re-places the
            ' same letters without recomputing them; they too are appended to the existing list.
            objIterator = objNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            objIterator.MoveNext()
            objIterator1 = objIterator.Current.SelectChildren(XPathNodeType.Element)

            While objIterator1.MoveNext
                ' Need to get the wordlist information.
                objWord = New CWordItem
                objIterator2 = objIterator1.Current.SelectChildren(XPathNodeType.Element)

                While objIterator2.MoveNext
                    Select Case objIterator2.Current.Name
                        Case "Word"
                            objWord.Word = objIterator2.Current.Value
                        Case "ModifiedWord"
                            objWord.ModifiedWord = objIterator2.Current.Value
                        Case "Clue"
                            objWord.Clue = objIterator2.Current.Value
                        Case "WordNumber"
                            objWord.WordNumber = CInt(objIterator2.Current.Value)
                    End Select

                End While

                Me.ActiveWordList.Add(objWord)
            End While


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the text, original case and blank state of each cell label from the ActivityData
    ''' section of the activity file, or of the defaults file for an unsaved activity; "Cell12"
    ''' minus its four-character prefix gives cell 12 and "Label1" minus five characters gives label
    ''' 1, matching what SaveSpecificProperties writes.
    ''' </summary>
    Private Sub GetActivityData()
        Dim strFilePath As String
        Dim objXpath As System.Xml.XPath.XPathDocument
        Dim objNavigator As System.Xml.XPath.XPathNavigator
        Dim strCellNumber As String
        Dim objIterator As System.Xml.XPath.XPathNodeIterator
        Dim objIterator1 As System.Xml.XPath.XPathNodeIterator
        Dim objIterator2 As System.Xml.XPath.XPathNodeIterator
        Dim objIterator3 As System.Xml.XPath.XPathNodeIterator
        Dim objCell As CCell
        Dim objLabel As CLabel

        Try
            If ActivityFilePath = String.Empty Then
                strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & _
                                            ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If

            ' A missing file leaves the freshly created empty cells as they are.
            If File.Exists(strFilePath) Then
                Try
                    Dim readerSettings As New XmlReaderSettings
                    readerSettings.DtdProcessing = DtdProcessing.Ignore
                    readerSettings.XmlResolver = Nothing
                    Using reader As XmlReader = XmlReader.Create(strFilePath, readerSettings)
                        objXpath = New System.Xml.XPath.XPathDocument(reader)
                    End Using
                Catch ex As Exception
                    Exit Sub
                End Try

                objNavigator = objXpath.CreateNavigator()
                objIterator = objNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)

                objIterator.MoveNext()
                objIterator1 = objIterator.Current.SelectChildren(XPathNodeType.Element)

                While objIterator1.MoveNext
                    strCellNumber = objIterator1.Current.Name.ToString
                    ' The table must already hold at least as many cells as the file lists, which
                    ' holds when CreateActivityElements rebuilt it from the same words.
                    objCell = SpiralTable.Cells(CInt(strCellNumber.Substring(4)))
                    objIterator2 = objIterator1.Current.SelectChildren(XPathNodeType.Element)

                    While objIterator2.MoveNext
                        strCellNumber = objIterator2.Current.Name.ToString
                        objLabel = objCell.Labels(CInt(strCellNumber.Substring(5)))
                        objIterator3 = objIterator2.Current.SelectChildren(XPathNodeType.Element)

                        While objIterator3.MoveNext

                            Select Case objIterator3.Current.Name.ToString
                                Case "Text"
                                    objLabel.Text = objIterator3.Current.Value.ToString
                                Case "Original"
                                    objLabel.OriginalTextCase = objIterator3.Current.Value.ToString
                                Case "State"
                                    ' State carries the label's Blank flag, written with
                                    ' Boolean.ToString on save and turned back by
                                    ' GetBooleanFromString.
                                    objLabel.Blank = GetBooleanFromString(objIterator3.Current.Value)
                            End Select
                        End While

                    End While

                End While

                objXpath = Nothing
                objNavigator = Nothing
            End If


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the activity in the layout LoadActivitySettings and GetActivityData read: an
    ''' ActivitySettings element with one Property per public property, then, unless settings only,
    ''' ActivityData with every cell and label, WordList, WordListFilePath and ActiveWordList.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, _
                                            ByVal blnSaveSettingsOnly As Boolean)
        Dim arrProperties() As System.Reflection.PropertyInfo
        Dim iCell As Integer
        Dim cCell As CCell
        Dim iLabel As Integer
        Dim cLabel As CLabel
        Dim myColor As Color
        Dim objProperty As System.Reflection.PropertyInfo
        Dim objWord As CWordItem

        Try
            iCell = 0
            iLabel = 0

            ' Get the activity properties.
            arrProperties = Me.GetType.GetProperties()

            objXMLTextWriter.WriteStartElement("ActivitySettings")

            For Each objProperty In arrProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)

                ' Choice by type name: Font and Color get only Name and Type, property groups
                ' write their own nested content, and any other value is saved through ToString.
                Select Case objProperty.PropertyType.Name
                        ' Now get the properties that are unique to this activity.

                    Case "Font", "Color"


                    Case "CSpiralProperties"
                        SaveProperties(objXMLTextWriter, Me.General)

                    Case "CGridLineProperties"
                        SaveProperties(objXMLTextWriter, Me.GridLines)

                    Case "CSpiralLineProperties"
                        SaveProperties(objXMLTextWriter, Me.SpiralLine)

                    Case "CNumberProperties"
                        SaveProperties(objXMLTextWriter, Me.Numbers)

                    Case "CBadWordCheckProperties"
                        SaveProperties(objXMLTextWriter, Me.BadWordChecker)

                    Case "CCluesPropertiesA"
                        SaveProperties(objXMLTextWriter, Me.Clues)

                    Case "CWordBankPropertiesA"
                        ' The word bank group uses its own SavePropertiesEx rather than the shared
                        ' SaveProperties used for the other groups.
                        Me.WordBank.SavePropertiesEx(objXMLTextWriter)

                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)

                End Select

                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement() ' </ActivitySettings>

            ' Leave now if we are only supposed to save the settings.
            If blnSaveSettingsOnly Then Exit Sub

            objXMLTextWriter.WriteStartElement("ActivityData")
            iCell = 0

            ' Cells and labels are numbered in collection order, row by row, into element names
            ' such as Cell0 and Label0, which GetActivityData parses back into indexes.
            For Each cCell In SpiralTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & CStr(iCell))
                iCell = iCell + 1
                iLabel = 0

                For Each cLabel In cCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(iLabel))
                    objXMLTextWriter.WriteElementString("Text", cLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", cLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", cLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement() ' </Label_>
                    iLabel = iLabel + 1
                Next

                objXMLTextWriter.WriteEndElement() ' </Cell_>

            Next

            objXMLTextWriter.WriteEndElement() '</ActivityData>

            ' Save the wordlist information.
            objXMLTextWriter.WriteStartElement("WordList")
            ' Saves the full source list with its Selected, Active and Placed flags, read back
            ' into WordList on load.
            For Each objWord In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWord.Word)
                objXMLTextWriter.WriteElementString("Clue", objWord.Clue)
                objXMLTextWriter.WriteElementString("Selected", objWord.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objWord.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objWord.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objWord.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            ' Save the wordlist file path.
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", Me.WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            ' Save the activewordlist information.
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            ' ActiveWordList is saved with ModifiedWord so a reload places exactly the same
            ' letters.
            For Each objWord In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWord.Word)
                objXMLTextWriter.WriteElementString("ModifiedWord", objWord.ModifiedWord)
                objXMLTextWriter.WriteElementString("Clue", objWord.Clue)
                objXMLTextWriter.WriteElementString("WordNumber", objWord.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' A full-disk failure is rethrown to the caller; any other error is reported here and
            ' the output stops where it failed.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Counts matches of each non-blank entry of the application's bad word list in the letters of
    ''' every grid row and column, read forward and reversed, and shows one warning with the total;
    ''' each entry passes through SimpleCrypt and the result is used as a case-insensitive regular
    ''' expression pattern.
    ''' </summary>
    Public Overrides Sub BadWordCheck()
        Dim iWord As Integer
        Dim iRow As Integer
        Dim iColumn As Integer
        Dim iColumns As Integer
        Dim cWordItem As CWordItem
        Dim sAnswerWordValue As String
        Dim sRegexPattern As String
        Dim sTextToCheck As String
        Dim sError As String
        Dim cColumn As CColumn
        Dim cCell As CCell
        Dim cRow As CRow

        Try

            ' Exactly "No" disables the check; any other setting runs it.
            If Me.BadWordChecker.BadWordCheck = "No" Then Exit Sub
            sRegexPattern = String.Empty

            ' Check each answer word as stored in each row.
            iWord = 0
            iRow = 0
            For Each cWordItem In MStart.Workspace.AppSettings.BadWordList
                ' The running cell index restarts for every bad word, since each pass walks all
                ' cells row by row.
                iRow = 0
                If cWordItem.Word.Trim = String.Empty Then Continue For
                sRegexPattern = SimpleCrypt(cWordItem.Word)

                For Each cRow In SpiralTable.Rows
                    sTextToCheck = String.Empty
                    For Each cColumn In SpiralTable.Columns
                        ' Stepping the index once per column reads one whole row; for 3 rows by 4
                        ' columns the second row is cells 4 to 7.
                        cCell = SpiralTable.Cells(iRow)
                        sTextToCheck = sTextToCheck & cCell.Labels(1).Text
                        iRow = iRow + 1
                    Next

                    ' Rows with no letters at all are skipped.
                    If sTextToCheck.Trim <> String.Empty Then
                        ' Check possible answer forward.
                        If Regex.IsMatch(sTextToCheck, sRegexPattern, RegexOptions.IgnoreCase) Then
                            ' A row counts at most once per direction for each bad word, however
                            ' often the pattern occurs in it.
                            iWord = iWord + 1
                        End If

                        ' Check the possible answer backwards.
                        sTextToCheck = ReverseString(sTextToCheck)
                        If Regex.IsMatch(sTextToCheck, sRegexPattern, RegexOptions.IgnoreCase) Then
                            iWord = iWord + 1
                        End If
                    End If
                Next
            Next


            ' Check each answer word as stored in each column.
            Dim iCurrentColumn As Integer = 0
            iColumn = 0
            iColumns = SpiralTable.Columns.Count
            iRow = 0
            For Each cWordItem In MStart.Workspace.AppSettings.BadWordList
                iColumn = 0
                If cWordItem.Word.Trim = String.Empty Then Continue For
                sRegexPattern = SimpleCrypt(cWordItem.Word)

                For Each cColumn In SpiralTable.Columns
                    sTextToCheck = String.Empty
                    iCurrentColumn = 0
                    ' Column reading starts at the column's index and steps by the column count;
                    ' column 1 of a 4-wide grid reads cells 1, 5 and 9.
                    iRow = iColumn
                    For Each cRow In SpiralTable.Rows
                        cCell = SpiralTable.Cells(iRow)
                        sTextToCheck = sTextToCheck & cCell.Labels(1).Text
                        iCurrentColumn = iCurrentColumn + 1
                        iRow = iColumn + (iCurrentColumn * iColumns)
                    Next

                    If sTextToCheck.Trim <> String.Empty Then
                        ' Check possible answer forward.
                        If Regex.IsMatch(sTextToCheck, sRegexPattern, RegexOptions.IgnoreCase) Then
                            iWord = iWord + 1
                        End If

                        ' Check the possible answer backwards.
                        sTextToCheck = ReverseString(sTextToCheck)
                        If Regex.IsMatch(sTextToCheck, sRegexPattern, RegexOptions.IgnoreCase) Then
                            iWord = iWord + 1
                        End If
                    End If

                    iColumn = iColumn + 1
                Next
            Next

            ' Output the number of bad words in the activity.
            If iWord > 0 Then
                ' Singular or plural wording is chosen by the total, and the count is put in front
                ' of it, so 2 matches read "2 bad words found in activity".
                If iWord = 1 Then
                    sError = " bad word found in activity. Generate" & vbCrLf & _
                    "again to remove the bad word. Also check that the bad" & vbCrLf & _
                    "word is not part of any of your list words either forward " & vbCrLf & _
                    "or reverse."
                Else
                    sError = " bad words found in activity. Generate" & vbCrLf & _
                    "again to remove the bad words. Also check that the bad" & vbCrLf & _
                    "words are not parts of any of your list words either forward " & vbCrLf & _
                    "or reverse."
                End If
                MessageBox.Show(CStr(iWord) & sError, MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints one page: clues and word bank for any page number, then for page 0 only the grid
    ''' lines and cell contents, all scaled by sngZoom and shifted by the offsets.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, _
                                ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, _
                                ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Dim x As Single
        Dim y As Single
        Dim width As Single
        Dim height As Single
        Dim lineWidth As Single
        Dim startX As Single
        Dim startY As Single
        Dim endX As Single
        Dim endY As Single
        Dim myRectangle As RectangleF
        Dim myFont As Font
        Dim myPen As Pen
        Dim myAnswerBrush As SolidBrush
        Dim objCell As CCell
        Dim objLabel As CLabel

        Try
            ' Draw the clues
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)

            ' Draw the word bank.
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            ' The spiral grid lives on the first page only.
            If intPageNumber > 0 Then Exit Sub

            ' Draw the spiral cells first.
            For Each objCell In SpiralTable.Cells
                ' Positions are scaled first and the offsets subtracted afterwards; Left 100 at
                ' zoom 1.5 with offset 20 draws at 130.
                x = CSng(objCell.Left * sngZoom) - intLeftOffSet
                y = CSng(objCell.Top * sngZoom) - intTopOffSet
                width = CSng(objCell.Width * sngZoom)
                height = CSng(objCell.Height * sngZoom)
                ' Each edge is drawn on its own so only the borders flagged by ActivityLayout
                ' appear; a pen is created and disposed per edge.
                If objCell.Borders.Visible Then
                    lineWidth = CSng(objCell.Borders.Width * sngZoom)

                    ' Draw top border if true.
                    If objCell.Borders.Top Then
                        startX = x
                        endX = startX + width
                        startY = y
                        endY = y
                        myPen = New Pen(objCell.Borders.Color, lineWidth)
                        objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                        myPen.Dispose()
                    End If


                    ' Draw left border if true.
                    If objCell.Borders.Left Then
                        startX = x
                        endX = x
                        startY = y
                        endY = y + height
                        myPen = New Pen(objCell.Borders.Color, lineWidth)
                        objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                        myPen.Dispose()
                    End If

                    ' Draw right border if true.
                    If objCell.Borders.Right Then
                        startX = x + width
                        endX = x + width
                        startY = y
                        endY = y + height
                        myPen = New Pen(objCell.Borders.Color, lineWidth)
                        objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                        myPen.Dispose()
                    End If

                    ' Draw bottom border if true.
                    If objCell.Borders.Bottom Then
                        startX = x
                        endX = x + width
                        startY = y + height
                        endY = y + height
                        myPen = New Pen(objCell.Borders.Color, lineWidth)
                        objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                        myPen.Dispose()
                    End If

                End If

            Next

            ' Now draw contents of cells.
            For Each objCell In SpiralTable.Cells
                ' Labels are drawn after all cell borders, so the spiral line from label 1 lies on
                ' top of the grid lines.
                For Each objLabel In objCell.Labels
                    x = objLabel.Left * sngZoom - intLeftOffSet
                    y = objLabel.Top * sngZoom - intTopOffSet
                    width = objLabel.Width * sngZoom
                    height = objLabel.Height * sngZoom

                    ' Draw the borders in first.
                    If objLabel.Borders.Visible Then
                        lineWidth = objLabel.Borders.Width * sngZoom

                        ' Draw top border if true.
                        If objLabel.Borders.Top Then
                            startX = x
                            endX = startX + width
                            startY = y
                            endY = y
                            myPen = New Pen(objLabel.Borders.Color, lineWidth)
                            objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                            myPen.Dispose()
                        End If

                        ' Draw left border if true.
                        If objLabel.Borders.Left Then
                            startX = x
                            endX = x
                            startY = y
                            endY = y + height
                            myPen = New Pen(objLabel.Borders.Color, lineWidth)
                            objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                            myPen.Dispose()
                        End If

                        ' Draw right border if true.
                        If objLabel.Borders.Right Then
                            startX = x + width
                            endX = x + width
                            startY = y
                            endY = y + height
                            myPen = New Pen(objLabel.Borders.Color, lineWidth)
                            objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                            myPen.Dispose()
                        End If

                        ' Draw bottom border if true.
                        If objLabel.Borders.Bottom Then
                            startX = x
                            endX = x + width
                            startY = y + height
                            endY = y + height
                            myPen = New Pen(objLabel.Borders.Color, lineWidth)
                            objGraphics.DrawLine(myPen, startX, startY, endX, endY)
                            myPen.Dispose()
                        End If


                    End If

                    ' If showanswers = false and this is an answer label,
                    ' then don't draw the content.
                    If objLabel.Answer And Not MGlobalVariables.[Global].ShowAnswers Then
                    Else
                        ' The content is always drawn last to ensure it's not covered up.
                        myRectangle = New RectangleF(x, y, width, height)
                        ' Only answer labels, the letters in label 1, are hidden when answers are
                        ' off; numbers in label 0 always print, and the font size scales with the
                        ' zoom so text keeps its size relative to the cell.
                        myFont = New Font(objLabel.Font.Name, _
                                    CSng(objLabel.Font.Size * sngZoom), objLabel.Font.Style)
                        ' The shared StringFormat is changed per label, so after drawing it
                        ' carries the last label's alignment back to the caller.
                        objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                        objStringFormat.Alignment = objLabel.Format.Alignment
                        myAnswerBrush = New SolidBrush(objLabel.FontColor)

                        ' Letters are centered in the cell rectangle; numbers are drawn from the
                        ' label's top-left point.
                        If objLabel.DrawInRectangle Then
                            objGraphics.DrawString(objLabel.Text, myFont, myAnswerBrush, _
                                    myRectangle, objStringFormat)
                        Else
                            objGraphics.DrawString(objLabel.Text, myFont, myAnswerBrush, x, y, objStringFormat)
                        End If
                        myFont.Dispose()
                        myAnswerBrush.Dispose()
                    End If
                Next
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a square size change by setting the activity font to e.Size and the number font to
    ''' 60 percent of it, rounded, then refreshing the property grid and regenerating the whole
    ''' puzzle; size 20 gives 12 and 25 gives 15.
    ''' </summary>
    Public Sub ChangeSquareSize(ByVal sender As Object, ByVal e As MyEventArgs.ChangeSquareSizeEventArgs)
        Dim newFont As Font
        Dim fontString As String = String.Empty
        Dim intSize As Integer
        Dim sngSize As Single

        Try
            ' If this is being called from LoadingProperties, then leave,
            ' because we don't want to reset the square size.


            If Me.LoadingProperties Then Exit Sub
            CatchFontError()

            newFont = New Font(Me.General.MyActivityFont.Name, e.Size, Me.General.MyActivityFont.Style)
            ' LoadingProperties is set while the fonts are assigned, so any ChangeSquareSize call
            ' made meanwhile returns at the guard instead of regenerating again.
            Me.LoadingProperties = True
            fontString = GetShortStringFromFont(newFont)
            Me.General.ActivityFont = fontString

            ' CInt rounds to the nearest whole number, so size 18 gives 10.8 and then 11.
            intSize = CInt(e.Size * 0.6)
            sngSize = intSize
            newFont = New Font(Me.Numbers.MyNumbersFont.Name, sngSize, Me.Numbers.MyNumbersFont.Style)
            fontString = GetShortStringFromFont(newFont)
            Me.Numbers.NumbersFont = fontString

            Me.LoadingProperties = False
            ' The property grid is refreshed so the new font values show before Generate rebuilds
            ' the grid with them.
            Me.Display.PropertyGrid.Refresh()

            ' Redraw the grid.
            Me.Generate()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

End Class
