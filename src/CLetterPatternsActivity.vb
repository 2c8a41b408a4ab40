' Builds a printable letter-pattern worksheet. Each question shows five letters taken from the
' configured alphabet at a steady or alternating step, followed by two blanks. The answer holds
' the two missing letters and the rule. The constructor routes change events from the three
' property groups to this document's DocumentRefresh and DocumentGenerate handlers. Generate runs
' a fixed pipeline: BuildActivityDataTable creates empty cells, GenerateActivityData fills their
' text, GetFormattingProperties sizes them, ActivityLayout places them into page tables and
' columns under an optional alphabet strip, and Draw paints one page. LoadActivitySettings and
' GetActivityData read back the XML that SaveSpecificProperties writes, so the element names on
' both sides must stay in step.
Imports System.Xml
Imports System.IO
Imports System.Xml.XPath
Imports System.Reflection

<System.ComponentModel.TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CLetterPatternsActivity
    Inherits CMiscActivity
    ''' <summary>
    ''' Passed with every caught exception to MExceptionHandler, so error reports name this class.
    ''' </summary>
    Private m_strModuleName As String = "CLetterPatternsActivity"
    ''' <summary>
    ''' Holds every question cell in question order, one per NumberOfQuestions. Layout, saving and
    ''' loading all address cells by their position in this table.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One table per printed page, rebuilt by each ActivityLayout. Their columns hold references to
    ''' the same cell objects as ActivityDataTable, so the positions set during layout are the ones
    ''' Draw reads.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Letter strip shown above the questions on the first page. ActivityLayout reserves its
    ''' Height, which AddAlphabet sets to zero when the strip is hidden.
    ''' </summary>
    Private AlphabetTable As New CTable

    ''' <summary>
    ''' Shared by all instances and only ever incremented, so default titles number activities in
    ''' creation order; the third one created gets 3 after its name.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    Private _general As New CLetterPatternsProperties
    ''' <summary>
    ''' General settings: question count, columns, line spacing, fonts, colours and text case, read
    ''' by generation, formatting and layout.
    ''' </summary>
    <PropGridX.DisplayName("General")> _
    <PropGridX.PropertyOrder(0)> _
    Public Property General() As CLetterPatternsProperties
        Get
            Return Me._general
        End Get
        Set(ByVal Value As CLetterPatternsProperties)
            Me._general = Value
        End Set
    End Property
    Private _alphabet As New CAlphabetProperties
    ''' <summary>
    ''' Controls whether and how the letter strip is built and drawn. AlphabetVisible is compared
    ''' with the literal strings "No" and "Yes".
    ''' </summary>
    <PropGridX.PropertyOrder(1)> _
    <PropGridX.DisplayName("Alphabet")> _
    Public Property Alphabet() As CAlphabetProperties
        Get
            Return Me._alphabet
        End Get
        Set(ByVal Value As CAlphabetProperties)
            Me._alphabet = Value
        End Set
    End Property
    Private _answerLines As New CAnswerLineProperties
    ''' <summary>
    ''' Width and colour applied to each answer line in GetFormattingProperties.
    ''' </summary>
    <PropGridX.PropertyOrder(2)> _
    <PropGridX.DisplayName("Answer Lines")> _
    Public Property AnswerLines() As CAnswerLineProperties
        Get
            Return Me._answerLines
        End Get
        Set(ByVal Value As CAnswerLineProperties)
            Me._answerLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts the instance, makes it the property grid's selection and subscribes to the refresh
    ''' and generate events of the three property groups. The handlers are attached to the objects
    ''' held at construction time; an object later assigned through a property setter is not
    ''' subscribed here.
    ''' </summary>
    Public Sub New()
        Try
            ActivityCount += 1
            ActivityName = "Letter Patterns"
            Display.PropertyGrid.SelectedObject = Me

            AddHandler General.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf Me.DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf Me.DocumentGenerate
            AddHandler Alphabet.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler Alphabet.DocumentGenerate, AddressOf Me.DocumentGenerate
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a fresh activity from saved defaults when they exist, then titles it by name and
    ''' instance count.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            ' The defaults file sits in the application data folder and is named after the
            ' lower-cased activity name, here "letter patterns.xml".
            Dim strFilePath As String = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ActivityTitle = ActivityName & " " & ActivityCount
            If File.Exists(strFilePath) Then LoadActivitySettings(CStr(strFilePath), True)
            GetNewQuotation()
            GetPrintSettings()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a saved activity. The file supplies the settings here and, later in GenerateFromFile,
    ''' the question text. The title is the bare file name and no default title numbering is used.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = Path.GetFileName(strFilePath)
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same defaults as Initiate, but the wizard's worksheet title replaces the first-page
    ''' header title.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As ZallaLor.VocabularyWF3.MyStructures.WizardOptions)
        Try
            Dim strFilePath As String = String.Empty
            strFilePath = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            If File.Exists(strFilePath) Then LoadActivitySettings(strFilePath, False)
            ActivityTitle = ActivityName & " " & ActivityCount

            ' LoadingProperties brackets the header assignment, the same way LoadActivitySettings
            ' brackets its property writes.
            LoadingProperties = True

            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle

            LoadingProperties = False
            GetNewQuotation()
            GetPrintSettings()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies property-grid layout and the application zoom, then builds a completely new set of
    ''' questions through Generate.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            ' The wait cursor is restored in Finally, even when Generate reports an error through
            ' the handler.
            Cursor.Current = Cursors.WaitCursor
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = Workspace.AppSettings.Zoom
            Generate()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the document for an opened file. Unlike Generate, it does not clear Pages and it
    ''' keeps the saved questions. The progress bar runs from 1 to 11: eight increments reach 9, and
    ''' the final assignment jumps to 11 before the bar is reset to 0.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 11
            Workspace.MyProgressBar.Value = 1

            Zoom = Workspace.AppSettings.Zoom
            IncrementProgressBar(1)

            PropertyGridLayout(Display.PropertyGrid)

            AddNewPage()
            IncrementProgressBar(1)

            ' Must run before GetActivityData, because the loaded text is written into cells that
            ' already exist here, addressed by index.
            BuildActivityDataTable()
            IncrementProgressBar(1)

            ' GetActivityData returns False when the file is missing, cannot be parsed or fails
            ' while being read. Fresh random questions then fill the empty cells instead.
            If GetActivityData() = False Then GenerateActivityData()
            IncrementProgressBar(1)

            ' Formatting measures the text just loaded or generated, and layout then uses the
            ' heights and widths computed here, so these steps cannot be swapped.
            GetFormattingProperties()
            IncrementProgressBar(1)

            ActivityLayout()
            IncrementProgressBar(1)

            MyBase.DrawPage()
            IncrementProgressBar(1)

            Workspace.MenuUpdate()
            IncrementProgressBar(1)

            ' ActivityIsDirty is left unchanged on this path, while Generate and Refresh both set
            ' it.
            Workspace.MyProgressBar.Value = 11
            Workspace.Update()
            Pause(200)
            Workspace.MyProgressBar.Value = 0
            Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Full regeneration: clears every page, recreates the cells, draws new random questions and
    ''' lays them out again. Each step reads what the previous one set, so the order is fixed. Nine
    ''' increments take the bar from 1 to 10 before it is set to its maximum of 12.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 12
            Workspace.MyProgressBar.Value = 1

            ' Pages are emptied so that the first page added below and any pages ActivityLayout
            ' appends start from an empty list.
            Pages.Clear()
            IncrementProgressBar(1)

            AddNewPage()
            IncrementProgressBar(1)

            BuildActivityDataTable()
            IncrementProgressBar(1)

            ' Replaces all question text with new random patterns, so any earlier puzzle on this
            ' document is lost.
            GenerateActivityData()
            IncrementProgressBar(1)

            GetFormattingProperties()
            IncrementProgressBar(1)

            ActivityLayout()
            IncrementProgressBar(1)

            MyBase.DrawPage()
            IncrementProgressBar(1)

            Workspace.MenuUpdate()
            IncrementProgressBar(1)

            IncrementProgressBar(1)
            ' Marks the document as changed so it counts as unsaved.
            ActivityIsDirty = True

            Workspace.MyProgressBar.Value = 12
            Workspace.Update()
            Pause(200)
            Workspace.MyProgressBar.Value = 0
            Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies formatting and layout to the existing cells without changing the questions, so
    ''' font, case, spacing or column changes keep the same puzzle. It requires cells already filled
    ''' by an earlier Generate or GenerateFromFile. Five increments take the bar from 1 to 6.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 6
            Workspace.MyProgressBar.Value = 1

            SetupDocument()
            IncrementProgressBar(1)

            GetFormattingProperties()
            IncrementProgressBar(1)

            ActivityLayout()
            IncrementProgressBar(1)

            MyBase.DrawPage()
            IncrementProgressBar(1)

            Workspace.MenuUpdate()
            IncrementProgressBar(1)

            ActivityIsDirty = True

            Workspace.MyProgressBar.Value = 6
            Workspace.Update()
            Pause(200)
            Workspace.MyProgressBar.Value = 0
            Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Called by each pipeline step after it finishes; Workspace.Update repaints so the bar moves
    ''' while the work runs. An exception here is reported but does not stop the calling pipeline,
    ''' because it is caught locally.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            Workspace.MyProgressBar.Value += intIncrement
            Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one empty cell per question. Each cell gets its labels in the fixed order number,
    ''' question, answer, plus one answer line. That order matters: ActivityLayout uses
    ''' Labels.Item(0) as the number label, and saved files refer to labels as Label0 to Label2 by
    ''' position.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim intCount As Integer = 0
            Dim cell As CCell
            Dim label As CLabel
            Dim line As CLine

            ' Clearing first means the cell count always equals the current NumberOfQuestions; a
            ' value of 0 leaves the table empty.
            ActivityDataTable.Cells.Clear()
            ' CInt converts the setting; for 10 questions this runs 0 to 9 and creates ten cells.
            For intCount = 0 To CInt(General.NumberOfQuestions) - 1
                cell = New CCell

                label = New CLabel
                cell.Labels.Add(label, "number")

                label = New CLabel
                cell.Labels.Add(label, "question")

                label = New CLabel
                cell.Labels.Add(label, "answer")

                line = New CLine
                cell.Lines.Add(line)

                ActivityDataTable.Cells.Add(cell)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies fonts, colours and measured sizes to every cell from the current property values. It
    ''' does not touch positions, which ActivityLayout sets afterwards.
    ''' </summary>
    Sub GetFormattingProperties()
        Try
            Dim intCount As Integer = 0
            Dim cell As CCell
            Dim column As CColumn
            Dim label As CLabel
            Dim line As CLine

            Dim sngEachQuestionHeight As Single = 0
            Dim sngActivityDataTableHeight As Single = 0
            Dim sngSingleLineStringHeight As Single = 0
            Dim sngSpace As Single = 0
            Dim sngAnswerLineHeight As Single = 0
            Dim intQuestionCount As Integer = 0
            Dim sngYposition As Single = 0

            ' The data table spans the first page's work area, which is why a page must exist
            ' before this runs.
            ActivityDataTable.Width = Pages.Item(0).WorkArea.Width
            ActivityDataTable.Left = Pages.Item(0).WorkArea.Left
            ' Height of one line of text in the activity font, measured on a sample string. Every
            ' label gets this height, and each cell adds LineSpacing to it.
            sngSingleLineStringHeight = GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            sngSpace = CSng(General.LineSpacing)

            For Each cell In ActivityDataTable.Cells
                ' Example: a 16-unit text height with LineSpacing 10 gives a 26-unit cell. This
                ' cell height drives the page and column breaks in ActivityLayout.
                cell.Height = sngSingleLineStringHeight + sngSpace
                label = cell.Labels.Item("number")
                label.DrawInRectangle = False
                label.FontColor = General.MyActivityTextColor
                label.Font = General.MyActivityFont
                label.Height = sngSingleLineStringHeight

                label = cell.Labels.Item("question")
                ' Text is rebuilt from OriginalTextCase each time, so switching the text case and
                ' back never loses the generated casing. Width is measured after conversion
                ' because it is the converted text that is drawn.
                label.Text = GetTextCase(label.OriginalTextCase, General.ActivityTextCase)
                label.DrawInRectangle = False
                label.FontColor = General.MyActivityTextColor
                label.Font = General.MyActivityFont
                label.Width = GetStringWidth(label.Text, label.Font)
                label.Height = sngSingleLineStringHeight

                label = cell.Labels.Item("answer")
                label.Text = GetTextCase(label.OriginalTextCase, General.ActivityTextCase)
                label.DrawInRectangle = False
                label.FontColor = General.MyAnswerColor
                label.Font = General.MyActivityFont
                ' Flags the answer so Draw can skip its text when answers are hidden.
                label.Answer = True
                label.Width = GetStringWidth(label.Text, label.Font)
                label.Height = sngSingleLineStringHeight

                ' Lines.Item(0) is the single answer line each cell received in
                ' BuildActivityDataTable.
                line = cell.Lines.Item(0)
                line.Width = CSng(AnswerLines.AnswerLineWidth)
                line.Color = AnswerLines.MyAnswerlineColor

                ' The total sums text heights only, without LineSpacing. Layout does not read this
                ' total; it uses the per-cell heights.
                sngActivityDataTableHeight += sngSingleLineStringHeight
            Next
            ActivityDataTable.Height = sngActivityDataTableHeight
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Positions every cell. It reserves the alphabet strip on the first page, works out how many
    ''' page tables the questions need and gives each table its columns. It then fills column 0,
    ''' column 1 when two columns are set, and then the next page. Afterwards it records each
    ''' table's used height, renumbers the questions in reading order and sets every label's
    ''' horizontal position.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intCount1 As Integer = 0
            Dim intCount2 As Integer = 0
            Dim cell As CCell
            Dim column As CColumn
            Dim label As CLabel
            Dim table As CTable

            Dim intColumns As Integer
            Dim intMaxQuestionsPerColumn As Integer
            Dim intPageNumber As Integer
            Dim intColumnNumber As Integer
            Dim intQuestionsTotal As Integer
            Dim sngPreviousCellMaxHeight As Single
            Dim sngTableNewTop As Single
            Dim tblPreviousTable As CTable

            Dim sngTableActualHeight As Single
            Dim intQuestionCount As Integer = 0
            Dim sngAvailableHeight As Single = 0
            Dim sngQuestionNumberWidth As Single = 0
            Dim sngNumCells As Single
            Dim intQuestionsTotalAdjusted As Integer
            Dim intNumQuestionsTotal As Integer

            ' Must run first, since the first page table starts below AlphabetTable.Height. With
            ' the strip hidden that height is 0, and the table fills the whole work area.
            AddAlphabet()

            ActivityPageTables.Clear()
            table = New CTable
            ' Example: a 900-unit work area with a 70-unit strip gives a first table 830 high,
            ' starting 70 below the work-area top.
            table.Height = Pages.Item(0).WorkArea.Height - AlphabetTable.Height
            table.Width = Pages.Item(0).WorkArea.Width
            table.Left = Pages.Item(0).WorkArea.Left
            table.Top = Pages.Item(0).WorkArea.Top + AlphabetTable.Height
            ActivityPageTables.Add(table)

            ' CInt of the Columns setting. The placement rules below branch specially only for the
            ' value 2.
            intColumns = CInt(General.Columns)

            intNumQuestionsTotal = ActivityDataTable.Cells.Count

            intQuestionsTotal = EvenDistribution(intNumQuestionsTotal, intColumns)

            sngAvailableHeight = ActivityPageTables.Item(0).Height

            ' First pass: it counts down the available height over the first intQuestionsTotal
            ' cells, calling AddNewPage whenever the next cell no longer fits. Each new page table
            ' copies the size and position of the table AddNewPage returns, so later pages have no
            ' alphabet offset.
            For intCount1 = 0 To intQuestionsTotal - 1
                If sngAvailableHeight < ActivityDataTable.Cells(intCount1).Height Then
                    tblPreviousTable = AddNewPage()
                    table = New CTable
                    table.Height = tblPreviousTable.Height
                    table.Width = tblPreviousTable.Width
                    table.Left = tblPreviousTable.Left
                    table.Top = tblPreviousTable.Top
                    ActivityPageTables.Add(table)
                    sngAvailableHeight = table.Height
                End If
                sngAvailableHeight -= ActivityDataTable.Cells(intCount1).Height
            Next

            ' Splits each page table into equal-width columns; with 2 columns on a 600-wide table,
            ' each column is 300 wide.
            For Each table In ActivityPageTables
                For intCount2 = 0 To CInt(intColumns - 1)
                    Dim col As CColumn
                    col = New CColumn
                    col.Top = table.Top
                    col.Width = table.Width / intColumns
                    If intCount2 = 0 Then
                        col.Left = table.Left
                    Else
                        ' The first column starts at the table's left edge and the second one
                        ' column width to its right, 300 in the example above.
                        col.Left = table.Left + col.Width
                    End If
                    table.Columns.Add(col)
                Next
            Next

            ' Placement pass. intQuestionsTotal becomes the number of cells for the first column
            ' of the current page. intQuestionCount counts all cells placed so far, and
            ' intQuestionCount2 counts those placed on the current page.
            intQuestionsTotal = EvenDistribution(intNumQuestionsTotal, intColumns)
            intPageNumber = 0
            intColumnNumber = 0
            Dim intQuestionCount2 As Integer = 0

            table = ActivityPageTables.Item(intPageNumber)
            sngTableNewTop = table.Top
            sngAvailableHeight = table.Height

            For Each cell In ActivityDataTable.Cells
                'Determine if there is enough room on the page to fit 1 more instance of this problem type.
                'If not, move to the next column or page.
                If sngAvailableHeight < cell.Height Then
                    'Determine if there should be an additional column on the page
                    If intColumnNumber = 0 And intColumns = 2 Then
                        ' The first overflow in column 0 of a two-column page moves to the top of
                        ' column 1 on the same page. Any other overflow goes to the next page
                        ' table, which must already exist from the first pass.
                        intColumnNumber = 1
                        sngTableNewTop = table.Top
                        sngAvailableHeight = table.Height
                    Else
                        ' On a new page the split is recomputed from the questions still to place;
                        ' with 30 questions and 18 already placed, 12 are distributed over the new
                        ' page's columns.
                        intPageNumber += 1
                        table = ActivityPageTables.Item(intPageNumber)
                        sngTableNewTop = table.Top
                        sngAvailableHeight = table.Height
                        intColumnNumber = 0
                        intQuestionCount2 = intNumQuestionsTotal - intQuestionCount
                        intQuestionsTotal = EvenDistribution(intQuestionCount2, intColumns)
                        intQuestionCount2 = 0
                    End If
                End If

                ' The cell goes into the chosen column's list while staying in ActivityDataTable,
                ' so the Top set here is seen through both.
                column = table.Columns.Item(intColumnNumber)
                column.Height += cell.Height
                cell.Top = sngTableNewTop
                cell.Labels.Item("number").Top = sngTableNewTop
                cell.Labels.Item("question").Top = sngTableNewTop
                cell.Labels.Item("answer").Top = sngTableNewTop

                ' The answer line sits one text height below the cell top, along the bottom of the
                ' answer text. It is horizontal because Y1 equals Y2.
                cell.Lines.Item(0).Y1 = cell.Top + cell.Labels.Item("answer").Height
                cell.Lines.Item(0).Y2 = cell.Top + cell.Labels.Item("answer").Height
                column.Cells.Add(cell)

                ' The next cell starts directly below this one, and the available height falls by
                ' the same amount.
                sngTableNewTop = CSng(cell.Top + cell.Height)
                sngAvailableHeight -= cell.Height

                intQuestionCount += 1

                ' In two-column mode, column 0 closes as soon as it holds intQuestionsTotal cells,
                ' even when height remains. The split therefore follows that count rather than the
                ' remaining space.
                If intColumns = 2 Then
                    intQuestionCount2 += 1
                    If intQuestionCount2 = intQuestionsTotal Then
                        If intColumnNumber = 0 Then
                            intColumnNumber = 1
                            sngTableNewTop = table.Top
                            sngAvailableHeight = table.Height
                        End If
                    End If
                End If
            Next

            ' Each table's ActualHeight is its tallest column, the summed heights of the cells
            ' placed in it.
            For Each table In ActivityPageTables
                sngTableActualHeight = 0
                For Each column In table.Columns
                    If column.Height > sngTableActualHeight Then sngTableActualHeight = column.Height
                Next

                table.ActualHeight = sngTableActualHeight
            Next

            ' Renumbers by traversal order (page, then column, then cell), so numbering runs down
            ' the first column and continues in the second. With 7 cells in column 0, column 1
            ' starts at 8. This replaces the "1." text from GenerateActivityData with "1. " forms;
            ' Labels.Item(0) is the number label because it was added first.
            intCount1 = 1
            For Each table In ActivityPageTables
                For Each column In table.Columns
                    For Each cell In column.Cells
                        cell.Labels.Item(0).Text = intCount1.ToString & ". "
                        intCount1 += 1
                    Next
                Next
            Next

            ' The number slot is as wide as "99.", or "100." when there are more than 99
            ' questions. Numbers are right-aligned against it so all questions start on one
            ' vertical line.
            If intNumQuestionsTotal > 99 Then
                sngQuestionNumberWidth = GetStringWidth("100.", General.MyActivityFont)
            Else
                sngQuestionNumberWidth = GetStringWidth("99.", General.MyActivityFont)
            End If

            For Each table In ActivityPageTables
                For Each column In table.Columns
                    ' Each cell is 15 units narrower than its column, leaving a gap before the
                    ' next column. The number's right edge is at cell.Left plus the slot width,
                    ' the question starts 3 units after the number, and the answer starts 2 units
                    ' after the question. The answer line runs from that same point to the cell's
                    ' right edge, so the shown answer sits at the start of its line.
                    For Each cell In column.Cells
                        'Set the width of the cell
                        cell.Width = column.Width - 15

                        'Set the Left-most position of the cell
                        cell.Left = column.Left

                        'Set the width of the number label
                        cell.Labels.Item("number").Width = GetStringWidth(cell.Labels.Item("number").Text, cell.Labels.Item("number").Font)

                        'Set the left-most position of the number label
                        cell.Labels.Item("number").Left = cell.Left + sngQuestionNumberWidth - cell.Labels.Item("number").Width

                        'Set the position of the question label
                        cell.Labels.Item("question").Left = cell.Labels.Item("number").Left + cell.Labels.Item("number").Width + 3

                        'Set the position of the answer label
                        cell.Labels.Item("answer").Left = cell.Labels.Item("question").Left + cell.Labels.Item("question").Width + 2

                        'Set the position of the answer line
                        cell.Lines.Item(0).X1 = cell.Labels.Item("question").Left + cell.Labels.Item("question").Width + 2
                        ' Example: cell.Left 50 with cell width 285 ends the line at 335, whatever
                        ' the question's length.
                        cell.Lines.Item(0).X2 = cell.Left + cell.Width
                    Next
                Next
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a strip with one bordered cell per letter of the application alphabet. Each cell
    ''' shows the upper-case letter in its top half and the lower-case letter in its bottom half.
    ''' </summary>
    Private Sub AddAlphabet()
        Try
            Dim intCount As Integer = 0
            Dim strLetters As String = String.Empty
            Dim intLength As Integer = 0
            Dim sngAlphabetCellWidth As Single = 0
            Dim sngDoubleStackHeight As Single = 0
            Dim cell As CCell
            Dim column As CColumn
            Dim objFont As Font
            Dim objColor As Color
            Dim label As CLabel
            Dim row As CRow
            Dim table As CTable

            Dim sngAlphabetCellLeft As Single = 0
            Dim sngSingleLineStringHeight As Single = 0

            AlphabetTable.Cells.Clear()

            ' A hidden strip is given zero size so ActivityLayout reserves no space for it. Draw
            ' separately requires AlphabetVisible to be "Yes".
            If Alphabet.AlphabetVisible = "No" Then
                AlphabetTable.Width = 0
                AlphabetTable.Top = 0
                AlphabetTable.Left = 0
                AlphabetTable.Height = 0
                Exit Sub
            End If

            AlphabetTable.Width = Pages.Item(0).WorkArea.Width
            AlphabetTable.Top = Pages.Item(0).WorkArea.Top
            AlphabetTable.Left = Pages.Item(0).WorkArea.Left

            objFont = Alphabet.MyAlphabetFont
            objColor = Alphabet.MyAlphabetColor
            ' The strip uses the same application-wide alphabet string that GenerateActivityData
            ' draws its patterns from.
            strLetters = Workspace.AppSettings.Alphabet
            intLength = strLetters.Length
            ' The letters share the full work-area width equally; 26 letters on a 650-unit width
            ' gives 25 units each. The height reserved for the strip is twice that width plus 15,
            ' 65 here. Each cell itself is two text lines tall, so the reserved space follows
            ' letter count and page width rather than the font.
            sngAlphabetCellWidth = AlphabetTable.Width / intLength
            AlphabetTable.Height = sngAlphabetCellWidth * 2 + 15
            sngSingleLineStringHeight = GetSingleLineStringHeight("SomeText", Alphabet.MyAlphabetFont)
            sngDoubleStackHeight = sngSingleLineStringHeight * 2
            sngAlphabetCellLeft = AlphabetTable.Left

            For intCount = 0 To strLetters.Length - 1
                cell = New CCell
                cell.Borders.Left = True
                cell.Borders.Top = True
                cell.Borders.Bottom = True
                cell.Borders.Right = True

                cell.Width = sngAlphabetCellWidth
                cell.Height = sngDoubleStackHeight
                cell.Top = AlphabetTable.Top
                cell.Left = sngAlphabetCellLeft
                sngAlphabetCellLeft += sngAlphabetCellWidth

                label = New CLabel
                label.Font = objFont
                label.FontColor = objColor
                label.Format.Alignment = StringAlignment.Center
                label.Format.LineAlignment = StringAlignment.Center
                label.DrawInRectangle = True
                ' Substring(intCount, 1) takes one character per cell. ToUpper and ToLower produce
                ' both cases whatever case the setting stores.
                label.Text = strLetters.Substring(intCount, 1).ToUpper
                label.Width = cell.Width
                ' Each label fills half the cell and is centred in it.
                label.Height = cell.Height / 2
                label.Top = cell.Top + 1
                label.Left = cell.Left
                cell.Labels.Add(label)

                label = New CLabel
                label.Font = objFont
                label.FontColor = objColor
                label.Format.Alignment = StringAlignment.Center
                label.Format.LineAlignment = StringAlignment.Center
                label.DrawInRectangle = True
                label.Text = strLetters.Substring(intCount, 1).ToLower
                label.Width = cell.Width
                label.Height = cell.Height / 2
                ' The lower label starts 1 unit above the midpoint and the upper one 1 unit below
                ' the top, nudging both toward the middle.
                label.Top = cell.Top + label.Height - 1
                label.Left = cell.Left
                cell.Labels.Add(label)

                AlphabetTable.Cells.Add(cell)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Generates one random letter pattern per question, rejecting exact repeats. Each pattern is
    ''' seven alphabet positions. The question shows the first five followed by "_ _", and the
    ''' answer holds the last two plus the rule in brackets. Start positions are drawn so all seven
    ''' positions stay inside the alphabet, as traced per case below.
    ''' </summary>
    Sub GenerateActivityData()
        Try
            Dim intQuestionCount As Integer = 0
            Dim intQuestionGuesses As Integer = 0
            Dim intCount As Integer = 0
            Dim cell As CCell

            Dim intAlphabetLength As Integer = CInt(General.NumberOfQuestions)
            ' VB array sizes give upper indexes, so both arrays have NumberOfQuestions + 1 slots.
            ' That matches the loop below, which runs from 0 to NumberOfQuestions inclusive. Only
            ' as many entries as there are cells are copied into the table.
            Dim arrString() As String = New String(intAlphabetLength) {}
            Dim arrQuestions() As String = New String(intAlphabetLength) {}
            Dim strQuestion As String = String.Empty
            Dim intYrand As Integer = 0
            Dim intStart As Integer = 0
            Dim intMultiplier As Integer = 0
            Dim intRange As Integer = 0
            Dim intXrand As Integer = 0
            ' Eight slots, because the steady-step cases write one position past the seventh.
            Dim arrYrand() As Integer = New Integer(7) {}
            ' Pattern positions index into this string, so patterns follow the configured letter
            ' order and length.
            Dim strAlphabet As String = Workspace.AppSettings.Alphabet
            Dim intAlphabetSize As Integer = Workspace.AppSettings.Alphabet.Length
            Dim strParenthesis As String = String.Empty
            Dim intRandomCase As Integer = 0
            ' A ListBox used only as a list of the full seven-letter strings already produced, for
            ' the duplicate check.
            Dim listOptionsList As New ListBox

            'Loop through for the desired number of questions to be generated
            For intQuestionGuesses = 0 To CInt(General.NumberOfQuestions)
                'Seed the random number generator so each time a random number is generated it will be new
                Randomize()

                'Generate a random number between 0 and 7 to determine which case to use
                intRandomCase = CInt(Int(8 * Rnd()))

                'Reinitialize the strQuestion string to be empty
                strQuestion = String.Empty

                'Proceed to the appropriate case
                Select Case intRandomCase
                    ' intRandomCase is 0 to 7, so case 0 and case 1 each come up about one time in
                    ' eight, and each alternating group three times in eight. Randomize without an
                    ' argument reseeds from the system timer.
                    Case 0
                        'Pattern +++
                        Randomize()                                         'Random number seed generator
                        intMultiplier = 2                                   'Maximum value for intXrand
                        ' Case 0 rises by a steady step of 2 or 3. The start is below Length minus
                        ' 6 times the step, so the seventh position stays inside. With 26 letters
                        ' and step 3, the start is 0 to 7 and the last position at most 25.
                        intXrand = CInt(Int((intMultiplier * Rnd()) + 2))    'Random number between 2 and 3
                        intRange = strAlphabet.Length - (intXrand * 6)      'Determine stop point of available characters
                        intYrand = CInt(Int(intRange * Rnd()))              'Random number in acceptable range
                        strParenthesis = " (+ " & CStr(intXrand) & ")"      'Text describing the case for the answer key
                        arrYrand(0) = intYrand                            'Set starting char

                        'Go through and set the appropriate positions and add to the question string
                        For intCount = 0 To 6
                            arrYrand(intCount + 1) = arrYrand(intCount) + intXrand
                            strQuestion += strAlphabet.Substring(arrYrand(intCount), 1)
                        Next

                    Case 1
                        'Pattern ---
                        Randomize()                                         'Random number seed generator
                        intMultiplier = 2                                   'Maximum value for intXrand
                        intXrand = CInt(Int((intMultiplier * Rnd()) + 2))    'Random number between 2 and 3
                        intRange = strAlphabet.Length - (intXrand * 6)      'Determine stop point of available characters
                        ' Case 1 mirrors case 0: the start is at least 6 times the step, so seven
                        ' steps down end at index 0 or above. With 26 letters and step 2, the
                        ' start is 12 to 25.
                        intYrand = CInt(Int(intRange * Rnd()) + (intXrand * 6)) 'Random number in acceptable range
                        strParenthesis = " (- " & CStr(intXrand) & ")"      'Text describing the case for the answer key
                        arrYrand(0) = intYrand                            'Set starting char

                        'Go through and set the appropriate positions and add to the question string
                        For intCount = 0 To 6
                            arrYrand(intCount + 1) = arrYrand(intCount) - intXrand
                            strQuestion += strAlphabet.Substring(arrYrand(intCount), 1)
                        Next


                    Case 2, 3, 4
                        'Pattern ++--++--++--
                        Randomize()                                     'Random number seed generator
                        intMultiplier = 5                               'Maximum value for intXrand
                        ' Cases 2 to 4 alternate +x and -y, with y larger than x, so each pair of
                        ' steps drops by d = y - x (1 to 5). The positions are s, s+x, s-d, s-d+x,
                        ' s-2d, s-2d+x, s-3d, so s is drawn from 3d up to Length - x - 1.
                        intXrand = CInt(Int((intMultiplier * Rnd()) + 1))    'Random number between 1 and 5

                        intMultiplier = 5 'Maximum value for intYrand
                        intYrand = CInt(intXrand + Int(intMultiplier * Rnd() + 1))    'Random number between intXrand + 1 and intXrand + 5
                        intRange = strAlphabet.Length - ((intYrand - intXrand) * 3) - intXrand 'Determine stop point of available characters
                        ' Example with 26 letters, x = 2 and y = 5: d = 3, range = 26 - 9 - 2 =
                        ' 15, and s is 9 to 23. s = 9 gives positions 9, 11, 6, 8, 3, 5, 0, and
                        ' the key reads (+ 2 - 5).
                        intStart = CInt(Int(intRange * Rnd()) + ((intYrand - intXrand) * 3))   'Random number in acceptable range
                        strParenthesis = " (+ " & CStr(intXrand) & " - " & CStr(intYrand) & ")" 'Text describing the case for the answer key
                        arrYrand(0) = intStart                                                        'Set starting char
                        arrYrand(1) = arrYrand(0) + intXrand                                          'Set second char
                        arrYrand(2) = arrYrand(1) - intYrand                                          'Set third char
                        arrYrand(3) = arrYrand(2) + intXrand                                          'Set fourth char
                        arrYrand(4) = arrYrand(3) - intYrand                                          'Set fifth char
                        arrYrand(5) = arrYrand(4) + intXrand                                          'Set sixth char
                        arrYrand(6) = arrYrand(5) - intYrand                                          'Set seventh char

                        'Go through and add each char to the question string
                        For intCount = 0 To 6
                            strQuestion += strAlphabet.Substring(arrYrand(intCount), 1)
                        Next

                    Case 5, 6, 7
                        'Pattern --++--++--++
                        Randomize()                                     'Random number seed generator
                        intMultiplier = 5                               'Maximum value for intXrand
                        ' Cases 5 to 7 use the opposite order, -x then +y, so each pair rises by
                        ' d. The positions are s, s-x, s+d, s+d-x, s+2d, s+2d-x, s+3d, so s runs
                        ' from x up to Length - 3d - 1.
                        intXrand = CInt(Int((intMultiplier * Rnd()) + 1))    'Random number between 1 and 5

                        intMultiplier = 5 'Maximum value for intYrand
                        intYrand = CInt(intXrand + Int(intMultiplier * Rnd() + 1))    'Random number between intXrand + 1 and intXrand + 5
                        intRange = strAlphabet.Length - ((intYrand - intXrand) * 3) - intXrand 'Determine stop point of available characters
                        ' With 26 letters, x = 2 and y = 5: range is 15 and s is 2 to 16. s = 2
                        ' gives 2, 0, 5, 3, 8, 6, 11, and the key reads (- 2 + 5).
                        intStart = CInt(Int(intRange * Rnd()) + intXrand)              'Random number in acceptable range
                        strParenthesis = " (- " & CStr(intXrand) & " + " & CStr(intYrand) & ")" 'Text describing the case for the answer key
                        arrYrand(0) = intStart                                                        'Set starting char
                        arrYrand(1) = arrYrand(0) - intXrand                                          'Set second char
                        arrYrand(2) = arrYrand(1) + intYrand                                          'Set third char
                        arrYrand(3) = arrYrand(2) - intXrand                                          'Set fourth char
                        arrYrand(4) = arrYrand(3) + intYrand                                          'Set fifth char
                        arrYrand(5) = arrYrand(4) - intXrand                                          'Set sixth char
                        arrYrand(6) = arrYrand(5) + intYrand                                          'Set seventh char

                        'Go through and add each char to the question string
                        For intCount = 0 To 6
                            strQuestion += strAlphabet.Substring(arrYrand(intCount), 1)
                        Next
                End Select

                ' The first question needs no check. Later ones compare the full seven-letter
                ' string against every stored one, so two patterns differing only in the hidden
                ' letters still count as distinct.
                If listOptionsList.Items.Count = 0 Then
                    'If the count is 0, then this is the first question, so store it
                    listOptionsList.Items.Add(strQuestion)                          'Store the question to the list
                    ' The question is the first five letters then "_ _", and the answer is letters
                    ' six and seven plus the rule text. For positions 9, 11, 6, 8, 3, 5, 0, the
                    ' first five are shown and the letters at 5 and 0 form the answer.
                    arrQuestions(intQuestionGuesses) = strQuestion.Substring(0, 5) + "_ _"  'Add the description string to array
                    arrString(intQuestionGuesses) = strQuestion.Substring(5, 2) + strParenthesis    'Add the question to the array
                Else
                    'If the count is not 0, then check if the question already exists.
                    'If it does exist, decrement the intQuestionGuesses variable so it will try again for the same question number.
                    'If it does not exist, store it.
                    For intCount = 0 To listOptionsList.Items.Count - 1             'Loop through the stored options
                        If strQuestion = CStr(listOptionsList.Items.Item(intCount)) Then    'Check if current question already exists
                            ' Decrementing before the jump lets the For statement's increment
                            ' bring the counter back to this same index, so a duplicate is
                            ' regenerated rather than skipped.
                            intQuestionGuesses -= 1        'If question exists decrement counter so it will rerturn back to this question (case statement) again
                            GoTo NEXTPASS        'Bail out of the inner loop and retry this question number
                        End If
                    Next

                    listOptionsList.Items.Add(strQuestion)                          'Store the question to the list
                    arrQuestions(intQuestionGuesses) = strQuestion.Substring(0, 5) + "_ _"  'Add the description string to array
                    arrString(intQuestionGuesses) = strQuestion.Substring(5, 2) + strParenthesis    'Add the question to the array
                End If
NEXTPASS:
            Next

            'Now put the generated questions into the table for presentation
            intCount = 0
            ' Copies entries into the cells in order. The number text set here is replaced during
            ' layout, and OriginalTextCase keeps the generated casing for GetFormattingProperties
            ' to convert.
            For Each cell In ActivityDataTable.Cells
                cell.Labels.Item("number").Text = CStr(intCount + 1) & "."
                cell.Labels.Item("question").Text = arrQuestions(intCount)
                cell.Labels.Item("question").OriginalTextCase = arrQuestions(intCount)
                cell.Labels.Item("answer").Text = arrString(intCount)
                cell.Labels.Item("answer").OriginalTextCase = arrString(intCount)
                intCount += 1
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the shared settings through the base class, then this activity's own ActivitySettings
    ''' block, and applies each recognised value to the property groups.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            ' Runs before this file is parsed, so the shared settings are already applied even
            ' when the rest cannot be read.
            LoadCommonActivitySettings(strFilePath)

            Dim dataItem As CDataItem
            Dim documentData As New CDataCollection
            Dim settingsData As New CDataCollection
            Dim alphabetData As New CDataCollection

            'Read In Document Specific Properties and Add Document Specific Properties To This Child Page
            Dim objDocument As XPathDocument
            Try
                ' A file that cannot be parsed ends the method quietly, with no activity-specific
                ' values changed.
                Using objReader As XmlReader = XmlReader.Create(strFilePath)
                    objDocument = New XPathDocument(objReader)
                End Using
            Catch ex As Exception
                'File could not be read
                Exit Sub
            End Try

            Dim objNodeNavigator As XPathNavigator = objDocument.CreateNavigator
            Dim objNodeIterator As XPathNodeIterator = objNodeNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            Dim objPropertyIterator As XPathNodeIterator
            Dim objLevel3Iterator As XPathNodeIterator
            Dim objLevel4Iterator As XPathNodeIterator
            Dim objLevel5Iterator As XPathNodeIterator

            ' Only the first matching ActivitySettings element is read.
            objNodeIterator.MoveNext()

            objPropertyIterator = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)
            ' Each Property element holds Name, Type and Value children. Groups written by
            ' SaveProperties add deeper levels, so the same matching repeats down to three levels
            ' below each Property, and every item lands in one flat list. An item starts at each
            ' Name and is stored at its Value, so Name must precede Value; a property with no
            ' Value element, such as a group, adds no item of its own.
            Do While objPropertyIterator.MoveNext()
                objLevel3Iterator = objPropertyIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While objLevel3Iterator.MoveNext()
                    Select Case objLevel3Iterator.Current.Name
                        Case "Name"
                            dataItem = New CDataItem
                            dataItem.ItemA = objLevel3Iterator.Current.Value
                        Case "Type"
                            dataItem.ItemB = objLevel3Iterator.Current.Value
                        Case "Value"
                            dataItem.ItemC = objLevel3Iterator.Current.Value
                            documentData.Add(dataItem)
                    End Select

                    objLevel4Iterator = objLevel3Iterator.Current.SelectChildren(XPathNodeType.Element)
                    Do While objLevel4Iterator.MoveNext()
                        Select Case objLevel4Iterator.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = objLevel4Iterator.Current.Value
                            Case "Type"
                                dataItem.ItemB = objLevel4Iterator.Current.Value
                            Case "Value"
                                dataItem.ItemC = objLevel4Iterator.Current.Value
                                documentData.Add(dataItem)
                        End Select

                        objLevel5Iterator = objLevel4Iterator.Current.SelectChildren(XPathNodeType.Element)
                        Do While objLevel5Iterator.MoveNext()
                            Select Case objLevel5Iterator.Current.Name
                                Case "Name"
                                    dataItem = New CDataItem
                                    dataItem.ItemA = objLevel5Iterator.Current.Value
                                Case "Type"
                                    dataItem.ItemB = objLevel5Iterator.Current.Value
                                Case "Value"
                                    dataItem.ItemC = objLevel5Iterator.Current.Value
                                    documentData.Add(dataItem)
                            End Select
                        Loop
                    Loop
                Loop
            Loop

            ' Properties are assigned with LoadingProperties set and cleared afterwards, as the
            ' wizard path also does.
            LoadingProperties = True

            ' Items are matched by name only, whichever level they came from, and unknown names
            ' are ignored. Each assignment has its own guard, so one bad value leaves the others
            ' applied. Colours and fonts pass through GetShortColorString and GetShortFontString
            ' before assignment.
            For Each dataItem In documentData
                Select Case dataItem.ItemA
                    Case "ActivityTextColor"
                        Try
                            General.ActivityTextColor = GetShortColorString(dataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = GetShortFontString(dataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = dataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "NumberOfQuestions"
                        Try
                            General.NumberOfQuestions = dataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = GetShortColorString(dataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "Columns"
                        Try
                            General.Columns = dataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = dataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = GetShortColorString(dataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = dataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AlphabetVisible"
                        Try
                            Alphabet.AlphabetVisible = dataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AlphabetFont"
                        Try
                            Alphabet.AlphabetFont = GetShortFontString(dataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AlphabetColor"
                        Try
                            Alphabet.AlphabetColor = GetShortColorString(dataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case Else
                End Select
            Next

            LoadingProperties = False

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads saved question text into the cells BuildActivityDataTable created. It reads the opened
    ''' file, or the defaults file when no path is set. It returns True only after the whole
    ''' ActivityData block has been read; a missing or unparsable file, or an error while reading,
    ''' gives False.
    ''' </summary>
    Private Function GetActivityData() As Boolean
        Try
            Dim strFilePath As String
            If ActivityFilePath = String.Empty Then
                strFilePath = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If
            ' Exit Try falls through to End Function, so the function returns its default False.
            If Not File.Exists(strFilePath) Then Exit Try

            Dim strTestString As String
            Dim cell As CCell
            Dim label As CLabel
            Dim page As CPage

            'Read In Document Specific Properties and Add Document Specific Properties To This Child Page
            Dim objDocument As XPathDocument
            Try
                Using objReader As XmlReader = XmlReader.Create(strFilePath)
                    objDocument = New XPathDocument(objReader)
                End Using
            Catch ex As Exception
                'File could not be read
                Exit Function
            End Try

            Dim objNodeNavigator As XPathNavigator = objDocument.CreateNavigator
            Dim objNodeIterator As XPathNodeIterator = objNodeNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
            Dim objPropertyIterator As XPathNodeIterator
            Dim objLevel3Iterator As XPathNodeIterator
            Dim objLevel4Iterator As XPathNodeIterator

            objNodeIterator.MoveNext()

            objPropertyIterator = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While objPropertyIterator.MoveNext()
                strTestString = objPropertyIterator.Current.Name.ToString
                ' Element names encode positions: "Cell12" minus its four-letter prefix gives cell
                ' index 12. The index must exist in the table built from the loaded
                ' NumberOfQuestions.
                cell = ActivityDataTable.Cells(CInt(strTestString.Substring(4)))

                objLevel3Iterator = objPropertyIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While objLevel3Iterator.MoveNext()
                    strTestString = objLevel3Iterator.Current.Name.ToString
                    ' Likewise "Label2" minus five letters gives label 2, the answer label in
                    ' BuildActivityDataTable's order.
                    label = cell.Labels(CInt(strTestString.Substring(5)))
                    objLevel4Iterator = objLevel3Iterator.Current.SelectChildren(XPathNodeType.Element)
                    Do While objLevel4Iterator.MoveNext()
                        Select Case objLevel4Iterator.Current.Name
                            Case "Text"
                                label.Text = objLevel4Iterator.Current.Value
                            Case "Original"
                                label.OriginalTextCase = objLevel4Iterator.Current.Value
                            Case "State"
                                ' State restores the label's Blank flag, written by
                                ' SaveSpecificProperties as Boolean text.
                                label.Blank = GetBooleanFromString(objLevel4Iterator.Current.Value)
                        End Select
                    Loop
                Loop
            Loop

            'Clean up
            objDocument = Nothing
            objNodeNavigator = Nothing
            ' Reached only when every element was read without error.
            GetActivityData = True
            Exit Function
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes an ActivitySettings block with one Property element per public property found by
    ''' reflection. Unless only settings are being saved, it then writes an ActivityData block with
    ''' every cell's label texts. These element names are the ones LoadActivitySettings and
    ''' GetActivityData parse.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            'Save document settings
            Dim objAllComponentProperties() As PropertyInfo
            Dim objComponentProperty As PropertyInfo
            ' GetProperties returns the public properties, inherited ones included, so base-class
            ' properties are written too. Those reaching the Else branch need a value that
            ' ToString can be called on.
            objAllComponentProperties = Me.GetType.GetProperties
            Dim strAttributeType As String
            Dim strAttributeValue As String

            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each objComponentProperty In objAllComponentProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objComponentProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objComponentProperty.PropertyType.Name)

                strAttributeType = objComponentProperty.PropertyType.Name
                Select Case strAttributeType
                    ' Font and Color properties get Name and Type but no Value. The three groups
                    ' write their members through SaveProperties, which produces the nested levels
                    ' the loader walks. Anything else stores its ToString text.
                    Case "Font", "Color"

                    Case "CLetterPatternsProperties"
                        SaveProperties(objXMLTextWriter, General)

                    Case "CAnswerLineProperties"
                        SaveProperties(objXMLTextWriter, AnswerLines)

                    Case "CAlphabetProperties"
                        SaveProperties(objXMLTextWriter, Alphabet)

                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objComponentProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()


            ' A settings-only save stops after ActivitySettings and leaves out the question text.
            If blnSaveSettingsOnly = True Then Exit Try

            Dim intCount1 As Integer = 0
            Dim intCount2 As Integer = 0
            Dim cell As CCell
            Dim label As CLabel
            'Save document data
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCount1 = 0
            For Each cell In ActivityDataTable.Cells
                ' Cells and labels are named by position (Cell0, Label0 and so on) so reading maps
                ' them back by index. Labels follow the number, question, answer order.
                objXMLTextWriter.WriteStartElement("Cell" & CStr(intCount1))
                intCount1 += 1
                intCount2 = 0
                For Each label In cell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(intCount2))

                    objXMLTextWriter.WriteElementString("Text", label.Text)
                    objXMLTextWriter.WriteElementString("Original", label.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", label.Blank.ToString)

                    objXMLTextWriter.WriteEndElement()
                    intCount2 += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' A full disk, detected by its message text, is rethrown so the caller sees the save
            ' fail. Any other error is reported here and writing simply stops.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Paints one page at the given zoom and scroll offset. Every stored position is multiplied by
    ''' sngZoom and the offset subtracted; a label at 100 with zoom 1.5 and offset 20 is drawn at
    ''' 130. Fonts are created at the scaled size for each label and disposed straight after.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Try
            Dim rectBounds As RectangleF
            Dim objSolidBrush As SolidBrush
            Dim cell As CCell
            Dim column As CColumn
            Dim objFont As Font
            Dim label As CLabel
            Dim line As CLine
            Dim objPen As Pen
            Dim rect As CRectangle
            Dim row As CRow
            Dim table As CTable

            Dim solid As SolidBrush
            Dim bounds As Rectangle
            Dim newRect As RectangleF
            Dim sngWidth, sngLeft, sngTop, sngHeight, sngWidth2, sngLeft2, sngTop2, sngLeft3, sngTop3 As Single

            ' Page numbers past the last page table draw nothing.
            If intPageNumber > ActivityPageTables.Count - 1 Then Exit Sub
            CatchFontError()
            table = ActivityPageTables.Item(intPageNumber)
            'Draw the activity data table
            For Each column In table.Columns
                For Each cell In column.Cells
                    sngLeft = CSng((cell.Left * sngZoom) - intLeftOffSet)
                    sngTop = CSng((cell.Top * sngZoom) - intTopOffSet)
                    sngWidth = CSng(cell.Width * sngZoom)
                    sngHeight = CSng(cell.Height * sngZoom)

                    'Draw the cell label text
                    For Each label In cell.Labels
                        ' Answer labels are skipped while answers are hidden; the number and
                        ' question labels always draw.
                        If label.Answer = True And MGlobalVariables.[Global].ShowAnswers = False Then
                            'Do not draw the cell because it is the answer and the user has specified not to draw answers
                        Else
                            sngLeft = CSng((label.Left * sngZoom) - intLeftOffSet)
                            sngTop = CSng((label.Top * sngZoom) - intTopOffSet)
                            sngWidth = CSng(label.Width * sngZoom)
                            sngHeight = CSng(label.Height * sngZoom)
                            rectBounds = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)
                            newRect = rectBounds
                            objFont = New Font(label.Font.Name, label.Font.Size * sngZoom, label.Font.Style)
                            ' The caller's StringFormat is changed in place, so it keeps the last
                            ' label's alignment after this method returns.
                            objStringFormat.LineAlignment = label.Format.LineAlignment
                            objStringFormat.Alignment = label.Format.Alignment
                            solid = New SolidBrush(label.FontColor)
                            ' Rectangle drawing applies the centring the alphabet labels use,
                            ' while question labels are drawn from their top-left point.
                            If label.DrawInRectangle = True Then
                                objGraphics.DrawString(label.Text, objFont, solid, newRect, objStringFormat)
                            Else
                                objGraphics.DrawString(label.Text, objFont, solid, sngLeft, sngTop, objStringFormat)
                            End If
                            objFont.Dispose()
                            solid.Dispose()
                        End If
                    Next

                    'Draw the cell lines
                    For Each line In cell.Lines
                        ' Only visible lines are drawn. Answer lines do not check the Answer flag,
                        ' so they still appear when the answer text is hidden.
                        If line.Visible = True Then
                            sngWidth = CSng(line.Width * sngZoom)
                            sngLeft = CSng((line.X1 * sngZoom) - intLeftOffSet)
                            sngLeft2 = CSng((line.X2 * sngZoom) - intLeftOffSet)
                            sngTop = CSng((line.Y1 * sngZoom) - intTopOffSet)
                            sngTop2 = CSng((line.Y2 * sngZoom) - intTopOffSet)
                            objPen = New Pen(line.Color, sngWidth)
                            objGraphics.DrawLine(objPen, sngLeft, sngTop, sngLeft2, sngTop2)
                            objPen.Dispose()
                        End If
                    Next
                Next
            Next

            ' The alphabet strip appears only on the first page and only when AlphabetVisible is
            ' exactly "Yes".
            If intPageNumber = 0 And Alphabet.AlphabetVisible = "Yes" Then
                For Each cell In AlphabetTable.Cells
                    sngLeft = CSng((cell.Left * sngZoom) - intLeftOffSet)
                    sngTop = CSng((cell.Top * sngZoom) - intTopOffSet)
                    sngWidth = CSng(cell.Width * sngZoom)
                    sngHeight = CSng(cell.Height * sngZoom)

                    'Draw the cell borders if any are set to true
                    If cell.Borders.Visible = True Then
                        ' Each enabled side is drawn as a separate line of the scaled border
                        ' width. Neighbouring cells therefore draw their shared edge twice, at the
                        ' same place.
                        sngWidth2 = CSng(cell.Borders.Width * sngZoom)
                        If cell.Borders.Top = True Then
                            sngLeft2 = sngLeft
                            sngLeft3 = sngLeft2 + sngWidth
                            sngTop2 = sngTop
                            sngTop3 = sngTop
                            objPen = New Pen(cell.Borders.Color, sngWidth2)
                            objGraphics.DrawLine(objPen, sngLeft2, sngTop2, sngLeft3, sngTop3)
                            objPen.Dispose()
                        End If

                        If cell.Borders.Left = True Then
                            sngLeft2 = sngLeft
                            sngLeft3 = sngLeft
                            sngTop2 = sngTop
                            sngTop3 = sngTop2 + sngHeight
                            objPen = New Pen(cell.Borders.Color, sngWidth2)
                            objGraphics.DrawLine(objPen, sngLeft2, sngTop2, sngLeft3, sngTop3)
                            objPen.Dispose()
                        End If

                        If cell.Borders.Right = True Then
                            sngLeft2 = sngLeft + sngWidth
                            sngLeft3 = sngLeft + sngWidth
                            sngTop2 = sngTop
                            sngTop3 = sngTop + sngHeight
                            objPen = New Pen(cell.Borders.Color, sngWidth2)
                            objGraphics.DrawLine(objPen, sngLeft2, sngTop2, sngLeft3, sngTop3)
                            objPen.Dispose()
                        End If

                        If cell.Borders.Bottom = True Then
                            sngLeft2 = sngLeft
                            sngLeft3 = sngLeft + sngWidth
                            sngTop2 = sngTop + sngHeight
                            sngTop3 = sngTop + sngHeight
                            objPen = New Pen(cell.Borders.Color, sngWidth2)
                            objGraphics.DrawLine(objPen, sngLeft2, sngTop2, sngLeft3, sngTop3)
                            objPen.Dispose()
                        End If
                    End If

                    'Draw the cell label text
                    For Each label In cell.Labels
                        ' The same answer rule applies here. Alphabet labels are never flagged as
                        ' answers, and they draw centred in their rectangles.
                        If label.Answer = True And MGlobalVariables.[Global].ShowAnswers = False Then
                            'Do not draw the cell because it is the answer and the user has specified not to draw answers
                        Else
                            sngLeft = CSng((label.Left * sngZoom) - intLeftOffSet)
                            sngTop = CSng((label.Top * sngZoom) - intTopOffSet)
                            sngWidth = CSng(label.Width * sngZoom)
                            sngHeight = CSng(label.Height * sngZoom)
                            rectBounds = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)
                            newRect = rectBounds
                            objFont = New Font(label.Font.Name, label.Font.Size * sngZoom, label.Font.Style)
                            objStringFormat.LineAlignment = label.Format.LineAlignment
                            objStringFormat.Alignment = label.Format.Alignment
                            solid = New SolidBrush(label.FontColor)
                            If label.DrawInRectangle = True Then
                                objGraphics.DrawString(label.Text, objFont, solid, newRect, objStringFormat)
                            Else
                                objGraphics.DrawString(label.Text, objFont, solid, sngLeft, sngTop, objStringFormat)
                            End If
                            objFont.Dispose()
                            solid.Dispose()
                        End If
                    Next

                    'Draw the cell lines
                    For Each line In cell.Lines
                        ' AddAlphabet adds no lines to its cells, so this loop finds none for the
                        ' strip.
                        If line.Visible = True Then
                            sngWidth = CSng(line.Width * sngZoom)
                            sngLeft = CSng((line.X1 * sngZoom) - intLeftOffSet)
                            sngLeft2 = CSng((line.X2 * sngZoom) - intLeftOffSet)
                            sngTop = CSng((line.Y1 * sngZoom) - intTopOffSet)
                            sngTop2 = CSng((line.Y2 * sngZoom) - intTopOffSet)
                            objPen = New Pen(line.Color, sngWidth)
                            objGraphics.DrawLine(objPen, sngLeft, sngTop, sngLeft2, sngTop2)
                            objPen.Dispose()
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
