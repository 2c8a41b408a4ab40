' Builds and draws a lined worksheet. Each word in the working word list becomes a numbered row
' with a question label and a configurable number of answer lines. Rows are laid out in one or two
' columns over as many pages as needed, with optional clues and a word bank after them. Settings
' live in four property-group objects whose DocumentRefresh and DocumentGenerate events are routed
' back into this activity. Generate rebuilds from the word list, GenerateFromFile rebuilds from
' saved cell data, and Refresh only re-formats and re-lays-out existing cells; each path calls the
' steps in the order BuildActivityDataTable, fill text, GetFormattingProperties, ActivityLayout,
' and DrawPage. Settings and data round-trip through XML written by SaveSpecificProperties and
' read back by LoadActivitySettings and GetActivityData.
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
''' <summary>
''' The TypeConverter attribute hands this object to the PropGridX converter so the property grid
''' can show it; the renamed, ordered properties below are what that grid lists.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> Public Class CLinedActivity
    Inherits CWordListActivity

#Region "Variables"
    ''' <summary>
    ''' Passed to every HandleException call so a reported error names this activity as its source.
    ''' </summary>
    Private m_strModuleName As String = "CLinedActivity"
    ''' <summary>
    ''' Master table with one cell per working word, in word order; ActivityLayout places these same
    ''' cell objects into page columns, and SaveSpecificProperties writes this table's cells as the
    ''' ActivityData section.
    ''' </summary>
    Public ActivityDataTable As CTable = New CTable
    ''' <summary>
    ''' One table per page, where the index equals the page number; ActivityLayout rebuilds it each
    ''' time, and Draw, AddClues and AddWordBank look pages up by that index.
    ''' </summary>
    Public ActivityPageTables As CTableCollection = New CTableCollection
    ''' <summary>
    ''' Copy of the working words made by GenerateActivityData, with punctuation optionally
    ''' stripped; the clues are built from it and it is saved and reloaded as the ActiveWordList
    ''' section.
    ''' </summary>
    Private ActiveWordList As CWordList = New CWordList
    Public MyClues As CClues = New CClues
    Public MyWordBank As CWordBank = New CWordBank
    Private _general As CLinedProperties = New CLinedProperties
    Private _answerLines As CAnswerLinePropertiesB = New CAnswerLinePropertiesB
    Private _clues As CCluesPropertiesA = New CCluesPropertiesA
    Private _wordbank As CWordBankPropertiesA = New CWordBankPropertiesA
    ''' <summary>
    ''' Shared by all instances and incremented once per construction, so the third activity created
    ''' in a session gets the default title "Lined 3".
    ''' </summary>
    Private Shared ActivityCount As Integer
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        Try
            ' Incremented before any title is built, so the Initiate overloads see the count that
            ' includes this instance.
            ActivityCount += 1
            ActivityName = "Lined"
            ' Points the property grid at this instance so its grouped properties are editable as
            ' soon as the activity exists.
            Display.PropertyGrid.SelectedObject = Me

            ' Each property group reports edits through two events; DocumentRefresh re-lays-out
            ' the existing content and DocumentGenerate rebuilds it, so each group's setters
            ' decide which kind of update an edit needs.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            ' The word bank border is its own nested settings object, so its events are wired
            ' separately from the word bank's.
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' PropertyOrderAttribute fixes the grid order as General, Clues, Word Bank, Answer Lines,
    ''' regardless of declaration order; these public properties are also what
    ''' SaveSpecificProperties finds by reflection.
    ''' </summary>
    <PropGridX.DisplayName("General"), PropGridX.PropertyOrderAttribute(0)> Public Property General() As CLinedProperties
        Get
            Return _general
        End Get
        Set(ByVal value As CLinedProperties)
            _general = value
        End Set
    End Property
    <PropGridX.DisplayName("Clues"), PropGridX.PropertyOrderAttribute(1)> Public Property Clues() As CCluesPropertiesA
        Get
            Return _clues
        End Get
        Set(ByVal value As CCluesPropertiesA)
            _clues = value
        End Set
    End Property
    <PropGridX.DisplayName("Word Bank"), PropGridX.PropertyOrderAttribute(2)> Public Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal value As CWordBankPropertiesA)
            _wordbank = value
        End Set
    End Property
    <PropGridX.DisplayName("Answer Lines"), PropGridX.PropertyOrderAttribute(3)> Public Property AnswerLines() As CAnswerLinePropertiesB
        Get
            Return _answerLines
        End Get
        Set(ByVal value As CAnswerLinePropertiesB)
            _answerLines = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Starts a new, unsaved activity: it applies stored default settings if present, then fetches
    ''' a quotation, print settings and the available word lists.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            ' The defaults file is named from the lower-cased activity name, giving lined.xml
            ' inside the application data folder.
            Dim strDefaultPropertiesFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"

            ActivityTitle = ActivityName & " " & ActivityCount
            If System.IO.File.Exists(strDefaultPropertiesFilePath) Then
                ' True means only the ActivitySettings section is applied, so a defaults file
                ' never injects word lists into a new activity.
                Call LoadActivitySettings(strDefaultPropertiesFilePath, True)
            End If
            Call GetNewQuotation()
            Call GetPrintSettings()
            Call ShowWordLists()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a saved activity file; the file path also becomes the title, and GetActivityData later
    ''' reads cell text from this same path.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = System.IO.Path.GetFileName(strFilePath)
            ' False loads the settings, the saved word list, the word list path and the active
            ' word list from the file.
            Call LoadActivitySettings(strFilePath, False)
            Call GetPrintSettings()
            Call ShowWordLists()
            ' Shows the word list that was just loaded, after the list of available word lists is
            ' in place.
            Call ShowWordList()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new activity from wizard choices: defaults first, then the wizard's worksheet title
    ''' overrides the first-page header title.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strDefaultPropertiesFilePath As String = String.Empty
            strDefaultPropertiesFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            If System.IO.File.Exists(strDefaultPropertiesFilePath) Then
                ' Unlike Initiate, this passes False, so any word list sections present in the
                ' defaults file are also loaded.
                Call LoadActivitySettings(strDefaultPropertiesFilePath, False)
            End If
            ActivityTitle = ActivityName & " " & ActivityCount
            ' LoadingProperties is raised only around the header title assignment and lowered
            ' straight after.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False
            Call GetNewQuotation()
            Call GetPrintSettings()
            Call ShowWordLists()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub SelectDataFile(ByVal name As String)
        Call Me.Display.SelectDataFile(name)
    End Sub
    ''' <summary>
    ''' Produces an empty first page with layout and zoom applied, without building any activity
    ''' cells.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            Call AddNewPage()
            Call PropertyGridLayout(Me.Display.PropertyGrid)
            Zoom = MStart.Workspace.AppSettings.Zoom
            Call MyBase.DrawPage()
            Call MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the worksheet from data already loaded from a file, reading saved cell text through
    ''' GetActivityData instead of generating it.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' With every step run, the bar starts at 1 and gets 10 increments of 1, ending at 11,
            ' which is the Maximum; when there are no words, four steps are skipped and the bar is
            ' forced to 11 further down.
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1
            Zoom = MStart.Workspace.AppSettings.Zoom
            Call IncrementProgressBar(1)
            Call PropertyGridLayout(Me.Display.PropertyGrid)
            Call AddNewPage()
            Call IncrementProgressBar(1)
            ' GetWorkingWordList fills WorkingWordList, whose count decides whether there is
            ' anything to build.
            Call GetWorkingWordList()
            Call IncrementProgressBar(1)
            ' With no words, the cell table, data, formatting and layout steps are all skipped and
            ' only the empty page is drawn.
            If WorkingWordList.Count > 0 Then
                ' Cells must exist before GetActivityData runs, because it looks cells up by index
                ' in ActivityDataTable.
                Call BuildActivityDataTable()
                Call IncrementProgressBar(1)
                Call GetActivityData()
                Call IncrementProgressBar(1)
                Call GetFormattingProperties()
                Call IncrementProgressBar(1)
                Call ActivityLayout()
                Call IncrementProgressBar(1)
            End If
            Call MyBase.DrawPage()
            Call IncrementProgressBar(1)
            Call MStart.Workspace.MenuUpdate()
            Call IncrementProgressBar(1)
            Call IncrementProgressBar(1)
            ' Forcing the bar to Maximum, showing it for 200 ms and then clearing it gives a
            ' visible finish even when steps were skipped.
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Repeated in Finally so the bar and cursor are reset even when a step throws.
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Full regeneration: clears all pages, refreshes the word list, copies words into cells and
    ''' lays them out again, then marks the activity dirty.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Maximum is 12 because the full path is 1 plus 11 increments: four before the word
            ' check, four inside it and three after it.
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1
            ' Clearing the pages first means AddNewPage starts again at page 0, which
            ' ActivityLayout and the clue and word bank placement assume.
            Call Me.Pages.Clear()
            Call IncrementProgressBar(1)
            Call AddNewPage()
            Call IncrementProgressBar(1)
            Call UpdateWordList()
            Call IncrementProgressBar(1)
            ' LoadWorkingWordList fills WorkingWordList, which BuildActivityDataTable and
            ' GenerateActivityData both read.
            Call LoadWorkingWordList()
            Call IncrementProgressBar(1)
            If WorkingWordList.Count > 0 Then
                Call BuildActivityDataTable()
                Call IncrementProgressBar(1)
                ' This path creates the label text from the word list, where GenerateFromFile
                ' reads it from the saved file instead.
                Call GenerateActivityData()
                Call IncrementProgressBar(1)
                Call GetFormattingProperties()
                Call IncrementProgressBar(1)
                Call ActivityLayout()
                Call IncrementProgressBar(1)
            End If
            Call MyBase.DrawPage()
            Call IncrementProgressBar(1)
            Call MStart.Workspace.MenuUpdate()
            Call IncrementProgressBar(1)
            Call IncrementProgressBar(1)
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Re-applies formatting and layout to the existing cells without touching their text, for
    ''' edits that change appearance only.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' 1 plus SetupDocument, two formatting steps and two drawing steps gives 6, matching
            ' Maximum on the full path.
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1
            ' SetupDocument runs before layout, so ActivityLayout works from the pages it leaves
            ' in place.
            Call Me.SetupDocument()
            Call IncrementProgressBar(1)
            If WorkingWordList.Count > 0 Then
                Call GetFormattingProperties()
                Call IncrementProgressBar(1)
                Call ActivityLayout()
                Call IncrementProgressBar(1)
            End If
            Call MyBase.DrawPage()
            Call IncrementProgressBar(1)
            Call MStart.Workspace.MenuUpdate()
            Call IncrementProgressBar(1)
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Advances the progress bar and repaints the workspace so progress shows during long steps;
    ''' the callers' step counts are chosen so the full path reaches Maximum without going past it.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The setting is stored as a string; if Integer.Parse throws, the error is reported and the
    ''' function returns its default of 0.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            GetMaximumWords = Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Only the exact string "Yes" counts as randomized; any other value, including "yes", gives
    ''' False.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Try
            If General.Randomized = "Yes" Then
                IsRandomized = True
            Else
                IsRandomized = False
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Creates one empty cell per working word, each holding a number label, a question label and
    ''' NumberOfLines answer lines; text and geometry are filled in by later steps.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim i As Integer
            Dim j As Integer
            Dim intNumberOfWords As Integer
            Dim cell As CCell
            Dim newlabel As CLabel
            Dim newline As CLine
            Dim row As CRow

            i = 0
            Call ActivityDataTable.Cells.Clear()
            j = 0
            intNumberOfWords = WorkingWordList.Count
            For i = 0 To intNumberOfWords - 1
                cell = New CCell
                newlabel = New CLabel
                ' Labels are added as number first and question second, so they also sit at
                ' indexes 0 and 1, which GetActivityData and the saved Label0/Label1 elements rely
                ' on.
                Call cell.Labels.Add(newlabel, "number")
                newlabel = New CLabel
                Call cell.Labels.Add(newlabel, "question")
                ' NumberOfLines is a string converted with CInt; "3" gives three CLine objects per
                ' cell, and "0" gives cells with no answer lines.
                For j = 0 To CInt(AnswerLines.NumberOfLines) - 1
                    newline = New CLine
                    Call cell.Lines.Add(newline)
                Next
                ' Cells are added in word order, so cell n later gets word n in
                ' GenerateActivityData.
                Call ActivityDataTable.Cells.Add(cell)
            Next
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the current font, colour, case and line settings to every cell, and derives each
    ''' cell's height from the line count and spacing.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try
            Dim i As Integer
            Dim cell As CCell
            Dim column As CColumn
            Dim newlabel As CLabel
            Dim newline As CLine
            Dim intCurrentWidth As Integer
            Dim sngCellsHeight As Single
            Dim sngAnswerLineWidth As Single
            Dim snglabelHeight As Single
            Dim sngLabelWidth As Single
            Dim sngLineSpacing As Single

            i = 0
            sngCellsHeight = 0F
            sngAnswerLineWidth = 0F
            snglabelHeight = 0F
            sngLabelWidth = 0F
            intCurrentWidth = 0
            sngLineSpacing = 0F
            ' The table takes its width and left edge from the first page's work area.
            ActivityDataTable.Width = Pages(0).WorkArea.Width
            ActivityDataTable.Left = Pages(0).WorkArea.Left
            ' Measuring a sample string gives the height of one line of text in the activity font,
            ' which is used both for label height and for spacing.
            snglabelHeight = MUtilities.GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            ' Line spacing is the user's extra spacing plus one text line; a LineSpacing of "10"
            ' with a 15-unit label height gives 25.
            sngLineSpacing = CSng(General.LineSpacing) + snglabelHeight
            ' Despite its name, this value is the cell height: 3 lines at spacing 25 makes each
            ' cell 75 units tall.
            sngAnswerLineWidth = CSng(AnswerLines.NumberOfLines) * sngLineSpacing
            For Each cell In ActivityDataTable.Cells
                cell.Height = sngAnswerLineWidth
                newlabel = cell.Labels.Item("number")
                newlabel.DrawInRectangle = False
                newlabel.FontColor = General.MyActivityTextColor
                newlabel.Font = General.MyActivityFont
                newlabel.Height = snglabelHeight
                newlabel = cell.Labels.Item("question")
                ' The display text is rebuilt from OriginalTextCase each time, so switching
                ' between case settings never loses the stored form of the word.
                newlabel.Text = MUtilities.GetTextCase(newlabel.OriginalTextCase, General.ActivityTextCase)
                newlabel.DrawInRectangle = False
                newlabel.FontColor = General.MyActivityTextColor
                newlabel.Font = General.MyActivityFont
                ' The question label's measured width is used by ActivityLayout to start the first
                ' answer line just after the text.
                newlabel.Width = MUtilities.GetStringWidth(newlabel.Text, newlabel.Font)
                newlabel.Height = snglabelHeight
                For Each newline In cell.Lines
                    newline.Width = AnswerLines.AnswerLineWidth
                    newline.Color = AnswerLines.MyAnswerlineColor
                    newline.Style = AnswerLines.AnswerLineStyle
                Next
                sngCellsHeight += snglabelHeight
            Next
            ActivityDataTable.Height = sngCellsHeight
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places cells onto pages and into one or two columns, creates extra pages when the height
    ''' runs out, sets the vertical and horizontal positions of labels and lines, and then adds
    ''' clues and the word bank below the content.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim i As Integer
            Dim intCurrentColumn As Integer
            Dim intCurrentPage As Integer
            Dim intNumberOfColumns As Integer
            Dim intRowsPerColumn As Integer
            Dim intRowsPlaced As Integer
            Dim intRowsPlacedPerColumn As Integer
            Dim intNumberOfRows As Integer
            Dim intRemainingNumberOfRows As Integer
            Dim cell As CCell
            Dim column As CColumn
            Dim line As CLine
            Dim numberlabel As CLabel
            Dim table As CTable
            Dim sngCurrentHeight As Single
            Dim sngBottomPosition As Single
            Dim sngNumberWidth As Single
            Dim sngTempBottomPosition As Single
            Dim sngDifference As Single
            Dim sngLabelHeigth As Single
            Dim sngLineSpacing As Single
            Dim sngLabelOffSet As Single
            Dim tmptable As CTable

            i = 0
            sngCurrentHeight = 0
            sngBottomPosition = 0
            intRowsPlacedPerColumn = 0
            intRemainingNumberOfRows = 0
            intCurrentColumn = 0
            intCurrentPage = 0
            intRowsPlaced = 0
            ' The page table list is rebuilt from scratch, and page 0's table copies page 0's work
            ' area.
            Call ActivityPageTables.Clear()
            table = New CTable
            table.Height = Pages(0).WorkArea.Height
            table.Width = Pages(0).WorkArea.Width
            table.Left = Pages(0).WorkArea.Left
            table.Top = Pages(0).WorkArea.Top
            Call ActivityPageTables.Add(table)
            intNumberOfColumns = CInt(General.Columns)
            intNumberOfRows = ActivityDataTable.Cells.Count
            ' EvenDistribution gives the number of rows per column for this many rows and columns;
            ' that count drives both the page estimate and the switch to the second column.
            intRowsPerColumn = MUtilities.EvenDistribution(intNumberOfRows, intNumberOfColumns)
            sngCurrentHeight = ActivityPageTables.Item(0).Height
            ' First pass, over the first intRowsPerColumn cells only, deciding how many pages to
            ' create: when the remaining height is less than the next cell's height, a new page is
            ' added and its work area becomes the next page table.
            For i = 0 To intRowsPerColumn - 1
                If sngCurrentHeight < ActivityDataTable.Cells.Item(i).Height Then
                    ' AddNewPage returns the new page's work-area table, which is copied into a
                    ' separate page table.
                    tmptable = AddNewPage()
                    table = New CTable
                    table.Height = tmptable.Height
                    table.Width = tmptable.Width
                    table.Left = tmptable.Left
                    table.Top = tmptable.Top
                    Call ActivityPageTables.Add(table)
                    sngCurrentHeight = table.Height
                End If
                sngCurrentHeight -= ActivityDataTable.Cells.Item(i).Height
            Next
            ' Gives every page table the same number of columns, each taking an equal share of the
            ' table width.
            For Each table In ActivityPageTables
                For i = 0 To intNumberOfColumns - 1
                    column = New CColumn
                    column.Top = table.Top
                    column.Width = table.Width / intNumberOfColumns
                    If i = 0 Then
                        column.Left = table.Left
                    Else
                        column.Left = table.Left + column.Width
                    End If
                    Call table.Columns.Add(column)
                Next
            Next
            intRowsPerColumn = MUtilities.EvenDistribution(intNumberOfRows, intNumberOfColumns)
            intCurrentPage = 0
            intCurrentColumn = 0
            ' Second pass, placing every cell in turn while tracking the current page, column,
            ' next free top (sngBottomPosition) and remaining height.
            table = ActivityPageTables(intCurrentPage)
            sngBottomPosition = table.Top
            sngCurrentHeight = table.Height
            sngLabelHeigth = MUtilities.GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            sngLineSpacing = CSng(General.LineSpacing) + sngLabelHeigth
            For Each cell In ActivityDataTable.Cells
                ' When a cell no longer fits, the layout moves to column 1 on the same page if it
                ' is in column 0 of a two-column layout; otherwise it moves to the next page,
                ' resets to column 0 and splits the rows still left over the columns again.
                If sngCurrentHeight < cell.Height Then
                    If intCurrentColumn = 0 And intNumberOfColumns = 2 Then
                        intCurrentColumn = 1
                        sngBottomPosition = table.Top
                        sngCurrentHeight = table.Height
                    Else
                        intCurrentPage += 1
                        table = ActivityPageTables.Item(intCurrentPage)
                        sngBottomPosition = table.Top
                        sngCurrentHeight = table.Height
                        intCurrentColumn = 0
                        intRemainingNumberOfRows = intNumberOfRows - intRowsPlaced
                        intRowsPerColumn = MUtilities.EvenDistribution(intRemainingNumberOfRows, intNumberOfColumns)
                        intRowsPlacedPerColumn = 0
                    End If
                End If
                ' Column height is accumulated here and later gives the page's ActualHeight, which
                ' places the clues and word bank.
                column = table.Columns.Item(intCurrentColumn)
                column.Height += cell.Height
                cell.Top = sngBottomPosition
                cell.Labels.Item("number").Top = sngBottomPosition
                cell.Labels.Item("question").Top = sngBottomPosition
                ' The answer lines are raised slightly into the text line: fonts under 20 units
                ' tall use 20 percent of the height and larger ones 25 percent, so a 15-unit font
                ' gives an offset of 3.
                If cell.Labels.Item("question").Font.Height < 20 Then
                    sngLabelOffSet = cell.Labels.Item("question").Font.Height * 0.2
                Else
                    sngLabelOffSet = cell.Labels.Item("question").Font.Height * 0.25
                End If
                ' With cell top 100, label height 15 and offset 3, the first line sits at y 112,
                ' and at spacing 25 the next lines sit at 137 and 162.
                sngTempBottomPosition = cell.Top + cell.Labels.Item("question").Height
                For Each line In cell.Lines
                    line.Y1 = sngTempBottomPosition - sngLabelOffSet
                    line.Y2 = sngTempBottomPosition - sngLabelOffSet
                    sngTempBottomPosition += sngLineSpacing
                Next
                column.Cells.Add(cell)
                ' The next cell starts directly below this one, and the cell's full height is
                ' taken from the space left in the current column.
                sngBottomPosition = cell.Top + cell.Height
                sngCurrentHeight -= cell.Height
                intRowsPlaced = intRowsPlaced + 1
                ' In a two-column layout, after intRowsPerColumn rows have been placed the rest go
                ' to column 1, starting again from the table top.
                If intNumberOfColumns = 2 Then
                    intRowsPlacedPerColumn += 1
                    If intRowsPlacedPerColumn = intRowsPerColumn Then
                        If intCurrentColumn = 0 Then
                            intCurrentColumn = 1
                            sngBottomPosition = table.Top
                            sngCurrentHeight = table.Height
                        End If
                    End If
                End If
            Next
            ' Each page's ActualHeight is its tallest column, which is the height its content
            ' really occupies, not the work-area height.
            For Each table In ActivityPageTables
                sngDifference = 0F
                For Each column In table.Columns
                    If column.Height > sngDifference Then sngDifference = column.Height
                Next
                table.ActualHeight = sngDifference
            Next
            If General.ShowNumbers = "Yes" Then
                ' When numbers are shown, the number slot is as wide as "99.", so number labels of
                ' different widths can be right-aligned in a shared slot; otherwise the slot has
                ' zero width.
                sngNumberWidth = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            Else
                sngNumberWidth = 0F
            End If
            For Each table In ActivityPageTables
                For Each column In table.Columns
                    For Each cell In column.Cells
                        ' In multi-column layouts each cell is 10 units narrower, and cells in
                        ' later columns are shifted right by 10, leaving a gap between columns.
                        If table.Columns.Count = 1 Then
                            cell.Width = column.Width
                        Else
                            cell.Width = column.Width - 10
                        End If
                        If column.Index = 0 Then
                            cell.Left = column.Left
                        Else
                            cell.Left = column.Left + 10
                        End If
                        cell.Labels.Item("number").Width = MUtilities.GetStringWidth(cell.Labels.Item("number").Text, cell.Labels.Item("number").Font)
                        ' Right-aligns the number: its left edge is the slot's right edge minus
                        ' its own measured width, so "1." and "12." end at the same x.
                        cell.Labels.Item("number").Left = cell.Left + sngNumberWidth - cell.Labels.Item("number").Width
                        ' The question text starts 3 units after the number.
                        cell.Labels.Item("question").Left = cell.Labels.Item("number").Left + cell.Labels.Item("number").Width + 3
                        For Each line In cell.Lines
                            ' The first answer line begins 2 units after the question text, on the
                            ' same row; later lines begin under the question's left edge, and
                            ' every line runs to the cell's right edge.
                            If line.Index = 0 Then
                                line.X1 = cell.Labels.Item("question").Left + cell.Labels.Item("question").Width + 2
                            Else
                                line.X1 = cell.Labels.Item("question").Left
                            End If
                            line.X2 = cell.Left + cell.Width
                        Next
                    Next
                Next
            Next
            ' Clues and the word bank are added only after the page ActualHeights are known,
            ' because both are placed below the activity content.
            If Clues.CluesVisible = "Yes" Then
                MyClues.Visible = True
                Call AddClues()
            Else
                MyClues.Visible = False
            End If
            If WordBank.WordBankVisible = "Yes" Then
                MyWordBank.Visible = True
                Call AddWordBank()
            Else
                MyWordBank.Visible = False
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the clues on the last page in the space below that page's activity content. For
    ''' example, with work-area top 50, height 700 and ActualHeight 300, the clue area starts at 350
    ''' and is 400 tall, spanning the full work-area width.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intPageNumber As Integer = 0

            Dim sngClueAreaTop As Single = 0
            Dim sngClueAreaLeft As Single = 0
            Dim sngClueAreaWidth As Single = 0
            Dim sngClueAreaHeight As Single = 0

            ' Calculate the top, height, left and width of the clue area       
            intPageNumber = Pages.Count - 1

            ' Identify the work area of the page
            Dim workarea As CTable = Pages.Item(intPageNumber).WorkArea

            ' Calculate the left of the clue area
            sngClueAreaLeft = workarea.Left

            ' Calculate the width of the clue area
            sngClueAreaWidth = workarea.Width

            ' Calculate the top of the clue area
            sngClueAreaTop = workarea.Top + ActivityPageTables.Item(intPageNumber).ActualHeight

            ' Calculate the height of the clue area
            sngClueAreaHeight = workarea.Height - ActivityPageTables.Item(intPageNumber).ActualHeight

            ' Build the clues table based on the activity page table
            Call MyClues.Build(Me, _
                ActiveWordList, _
                True, _
                Clues.MyCluesFont, _
                Clues.MyCluesColor, _
                sngClueAreaWidth, _
                sngClueAreaLeft, _
                sngClueAreaTop, _
                sngClueAreaHeight, _
                intPageNumber)
        Catch ex As Exception
            ' Errors from building the clues are reported and do not stop the word bank step that
            ' follows in ActivityLayout.
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places the word bank on the last page below the activity content and any clues, and starts a
    ''' new page for it when the required height does not fit in the remaining space.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intpage As Integer = 0
            Dim sngWorkAreaHeight As Single
            Dim sngWorkAreaLeft As Single
            Dim sngWorkAreaWidth As Single
            Dim sngWordBankWorkingTop As Single = 0
            Dim sngWordBankWorkingHeight As Single = 0
            Dim sngWordBankOccupiedHeight As Single = 0
            Dim sngWordBankRequiredHeight As Single = 0

            ' Calculate the top, height, left and width of the word bank area       
            intpage = Pages.Count - 1

            ' Identify the work area of the page
            Dim workarea As CTable = Pages.Item(intpage).WorkArea
            sngWorkAreaLeft = workarea.Left
            sngWorkAreaWidth = workarea.Width

            ' The word bank reports the height it needs for this width, word list, text case, font
            ' and column count before it is built.
            sngWordBankRequiredHeight = MyWordBank.GetRequiredSpace(workarea.Width, WorkingWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns))
            sngWorkAreaHeight = workarea.Height
            ' When clues are shown, the occupied height is the last page's first-column height
            ' plus the last clue table's height plus 20 units of spacing, and the word bank starts
            ' 10 units below that clue table.
            If MyClues.Visible Then
                ' The activity column height is added only when there is a page table for every
                ' page, that is when the last page holds activity rows as well as clues.
                If ActivityPageTables.Count = Me.Pages.Count Then
                    sngWordBankOccupiedHeight = ActivityPageTables.Item(ActivityPageTables.Count - 1).Columns.Item(0).Height
                End If
                sngWordBankOccupiedHeight = sngWordBankOccupiedHeight + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 20
                sngWordBankWorkingTop = MyClues.Tables.Item(MyClues.Tables.Count - 1).Top + MyClues.Tables.Item(MyClues.Tables.Count - 1).ActualHeight + 10
            Else
                ' Without clues, the word bank starts 10 units below the last page's first column.
                sngWordBankOccupiedHeight = ActivityPageTables.Item(ActivityPageTables.Count - 1).Columns.Item(0).Height
                sngWordBankWorkingTop = ActivityPageTables.Item(ActivityPageTables.Count - 1).Columns.Item(0).Top + sngWordBankOccupiedHeight + 10
            End If
            ' Available height is the full work-area height minus the occupied height; with 700
            ' available, 300 occupied and 450 required, the bank moves to a new page.
            sngWordBankWorkingHeight = (sngWorkAreaHeight - sngWordBankOccupiedHeight)
            If sngWordBankRequiredHeight > sngWordBankWorkingHeight Then
                ' On a new page the word bank starts 10 units below the work-area top, and intpage
                ' is updated so the bank is drawn on that page.
                workarea = AddNewPage()
                intpage = Pages.Count - 1
                sngWordBankWorkingTop = workarea.Top + 10
            End If

            ' The left edge and width come from the work area of the page that was last before any
            ' new page was added.
            Call MyWordBank.Build(sngWorkAreaLeft, _
                sngWorkAreaWidth, _
                sngWordBankWorkingTop, _
                WorkingWordList, _
                intpage, _
                WordBank.WBBorder.MyWordBankBorderColor, _
                CSng(WordBank.WBBorder.WordBankBorderWidth), _
                WordBank.WBBorder.WordBankBorderVisible, _
                WordBank.WordBankTextCase, _
                WordBank.WordBankWordOrder, _
                WordBank.MyWordBankFont, _
                CInt(WordBank.WordBankColumns), _
                WordBank.MyWordBankColor, _
                WordBank.WordBankNumbered)
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the working words into ActiveWordList, optionally strips punctuation, and writes the
    ''' number and question text into the cells in order.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try
            Dim i As Integer
            Dim j As Integer
            Dim arrAnswer() As Integer
            Dim cell As CCell
            Dim newlabel As CLabel
            Dim RandomGenerator As CRandomGenerator
            Dim NewCollection As CDataCollection
            Dim row As CRow
            Dim word As CWordItem
            Dim words() As String
            Dim strWord As String
            Dim strClue As String
            Dim strRemainingWord As String
            Dim intNumberOfWords As Integer
            Dim characters() As Char
            Dim intPosition As Integer
            Dim intActiveItems As Integer

            i = 0
            RandomGenerator = New CRandomGenerator
            NewCollection = New CDataCollection

            ' Make a copy of the active word list
            Call ActiveWordList.Clear()
            ' Each item is a new CWordItem holding only the word and clue, so later edits to the
            ' active list leave the working list untouched.
            For i = 0 To WorkingWordList.Count - 1
                word = New CWordItem
                word.Word = WorkingWordList.Item(i).Word
                word.Clue = WorkingWordList.Item(i).Clue
                Call ActiveWordList.Add(word)
            Next

            If General.RemovePunctuation = "Yes" Then
                ' The characters removed are hyphen, both apostrophe forms, period, comma and
                ' space, so "o'clock time" becomes "oclocktime".
                characters = New Char() {"-", "'", ".", ",", "’", " "}
                For i = 0 To ActiveWordList.Count - 1
                    strWord = ActiveWordList.Item(i).Word
                    ' Removes one matching character per pass until IndexOfAny finds none, which
                    ' also handles several adjacent marks.
                    Do While strWord.IndexOfAny(characters) >= 0
                        strWord = strWord.Remove(strWord.IndexOfAny(characters), 1)
                    Loop
                    ActiveWordList.Item(i).Word = strWord
                Next
            End If

            ' Insert the words from the active word list into the page table
            i = 0
            For Each cell In ActivityDataTable.Cells
                If General.ShowNumbers = "Yes" Then
                    ' Numbers are 1-based and end with a period, giving "1.", "2." and so on.
                    cell.Labels.Item("number").Text = CStr(i + 1) & "."
                Else
                    cell.Labels.Item("number").Text = String.Empty
                End If
                If General.ShowWords = "Yes" Then
                    ' The same text goes into OriginalTextCase, which GetFormattingProperties
                    ' later converts to the chosen text case.
                    cell.Labels.Item("question").Text = ActiveWordList.Item(i).Word
                    cell.Labels.Item("question").OriginalTextCase = ActiveWordList.Item(i).Word
                Else
                    cell.Labels.Item("question").Text = String.Empty
                    cell.Labels.Item("question").OriginalTextCase = String.Empty
                End If
                i += 1
                ' Stops once every active word has been used, so any cells beyond the word count
                ' keep their existing text.
                If i = ActiveWordList.Count Then Exit For
            Next
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads an activity XML file. The common settings are loaded first, then this activity's
    ''' Name/Type/Value settings are collected and applied to the property groups; unless
    ''' blnLoadSettingsOnly is set, the saved word list, word list path and active word list are
    ''' also loaded.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            Dim NewPropertyCollection As CDataCollection
            Dim NewActivityDataCollection As CDataCollection
            Dim NewWordListCollection As CDataCollection
            Dim NewDataItem As CDataItem
            Dim NewWordItem As CWordItem
            Dim strReadString As String
            Dim strWord As String
            Dim xpdoc As XPath.XPathDocument
            Dim xpnvNavigator As XPath.XPathNavigator
            Dim listsite As XPath.XPathNodeIterator
            Dim listsite1, listsite2, listsite3, listsite4 As XPath.XPathNodeIterator

            Call LoadCommonActivitySettings(strFilePath)
            NewPropertyCollection = New CDataCollection
            NewActivityDataCollection = New CDataCollection
            NewWordListCollection = New CDataCollection
            Try
                Dim readerSettings As New XmlReaderSettings
                ' DTD processing is prohibited and no resolver is set, so parsing the file fetches
                ' no external entities.
                readerSettings.DtdProcessing = DtdProcessing.Prohibit
                readerSettings.XmlResolver = Nothing
                Using reader As XmlReader = XmlReader.Create(strFilePath, readerSettings)
                    xpdoc = New XPath.XPathDocument(reader)
                End Using
            Catch ex As Exception
                ' If the file cannot be parsed, the method returns after the common settings were
                ' applied and before any specific settings or words are loaded.
                Exit Sub
            End Try
            xpnvNavigator = xpdoc.CreateNavigator
            ' Get ActivityNode of file
            listsite = xpnvNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            listsite.MoveNext()
            ' Step through child elements of activityname node

            listsite1 = listsite.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Walks up to four element levels below ActivitySettings, so Name/Type/Value entries
            ' are found both directly under each Property element and nested up to two levels
            ' further inside the property groups' saved output.
            Do While listsite1.MoveNext
                listsite2 = listsite1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While listsite2.MoveNext
                    ' Load the data items into the collection
                    Select Case listsite2.Current.Name
                        ' A Name element starts a new item, Type fills it in, and Value completes
                        ' it and adds it to the collection; an entry without a Value, such as a
                        ' Font or Color property, is never added.
                        Case "Name"
                            NewDataItem = New CDataItem
                            NewDataItem.ItemA = listsite2.Current.Value
                        Case "Type"
                            NewDataItem.ItemB = listsite2.Current.Value
                        Case "Value"
                            NewDataItem.ItemC = listsite2.Current.Value
                            NewPropertyCollection.Add(NewDataItem)
                    End Select
                    listsite3 = listsite2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    Do While listsite3.MoveNext
                        ' Load the data items into the collection
                        Select Case listsite3.Current.Name
                            Case "Name"
                                NewDataItem = New CDataItem
                                NewDataItem.ItemA = listsite3.Current.Value
                            Case "Type"
                                NewDataItem.ItemB = listsite3.Current.Value
                            Case "Value"
                                NewDataItem.ItemC = listsite3.Current.Value
                                NewPropertyCollection.Add(NewDataItem)
                        End Select
                        listsite4 = listsite3.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        Do While listsite4.MoveNext
                            ' Load the data items into the collection
                            Select Case listsite4.Current.Name
                                Case "Name"
                                    NewDataItem = New CDataItem
                                    NewDataItem.ItemA = listsite4.Current.Value
                                Case "Type"
                                    NewDataItem.ItemB = listsite4.Current.Value
                                Case "Value"
                                    NewDataItem.ItemC = listsite4.Current.Value
                                    NewPropertyCollection.Add(NewDataItem)
                            End Select
                        Loop
                    Loop
                Loop
            Loop
            ' LoadingProperties stays raised for the whole block of assignments and is lowered
            ' once they finish.
            LoadingProperties = True
            For Each NewDataItem In NewPropertyCollection
                strReadString = NewDataItem.ItemA
                Select Case strReadString
                    Case "ActivityTextColor"
                        ' Each assignment has its own Try, so a value a setter rejects is skipped
                        ' without stopping the rest of the settings.
                        Try
                            ' Colour and font values pass through the GetShort... helpers before
                            ' assignment; plain values are assigned as the stored strings.
                            General.ActivityTextColor = MUtilities.GetShortColorString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Columns"
                        Try
                            General.Columns = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Randomized"
                        Try
                            General.Randomized = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = MUtilities.GetShortColorString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineStyle"
                        Try
                            AnswerLines.AnswerLineStyle = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "NumberOfLines"
                        Try
                            AnswerLines.NumberOfLines = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ShowWords"
                        Try
                            General.ShowWords = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ShowNumbers"
                        Try
                            General.ShowNumbers = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "RemovePunctuation"
                        Try
                            General.RemovePunctuation = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesVisible"
                        Try
                            Clues.CluesVisible = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesColor"
                        Try
                            Clues.CluesColor = MUtilities.GetShortColorString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesFont"
                        Try
                            Clues.CluesFont = MUtilities.GetShortFontString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = MUtilities.GetShortFontString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = MUtilities.GetShortColorString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(NewDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = NewDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    ' Names this activity does not recognise, such as common settings, are ignored
                    ' here.
                    Case Else
                End Select
            Next
            LoadingProperties = False
            ' Exit if only settings are to be loaded
            If blnLoadSettingsOnly Then Exit Sub
            ' Get WordList node of file
            listsite = xpnvNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            ' Reaches the word list sections only when the caller asked for more than settings.
            listsite.MoveNext()
            ' Step through child elements of WordListNode node
            listsite1 = listsite.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Each child element of WordList becomes one CWordItem whose fields are filled from
            ' its named sub-elements in any order.
            Do While listsite1.MoveNext
                NewWordItem = New CWordItem
                listsite2 = listsite1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While listsite2.MoveNext
                    Select Case listsite2.Current.Name
                        Case "Word" : NewWordItem.Word = listsite2.Current.Value
                        Case "Clue" : NewWordItem.Clue = listsite2.Current.Value
                        ' Boolean.Parse accepts only "True" or "False" in any letter case; any
                        ' other text throws and ends the load in the outer handler.
                        Case "Selected" : NewWordItem.Selected = Boolean.Parse(listsite2.Current.Value)
                        Case "Active" : NewWordItem.Active = Boolean.Parse(listsite2.Current.Value)
                        Case "Placed" : NewWordItem.Placed = Boolean.Parse(listsite2.Current.Value)
                        Case "WordNumber" : NewWordItem.WordNumber = CInt(listsite2.Current.Value)
                    End Select
                Loop
                ' Items are appended to the inherited WordList without clearing it first.
                Call WordList.Add(NewWordItem)
            Loop
            ' Get WordListFilePath node of file
            listsite = xpnvNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            listsite.MoveNext()
            ' Step through child elements of WordListFilePath node
            listsite1 = listsite.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Only a FilePath child sets WordListFilePath; the last such child wins.
            Do While listsite1.MoveNext
                Select Case listsite1.Current.Name
                    Case "FilePath"
                        WordListFilePath = listsite1.Current.Value
                End Select
            Loop
            ' Get ActiveWordList node of file
            listsite = xpnvNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            listsite.MoveNext()
            ' Step through child elements of ActiveWordList node
            listsite1 = listsite.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Restores the active words with word and clue only, matching what
            ' SaveSpecificProperties writes for this section.
            Do While listsite1.MoveNext
                NewWordItem = New CWordItem
                listsite2 = listsite1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While listsite2.MoveNext
                    Select Case listsite2.Current.Name
                        Case "Word" : NewWordItem.Word = listsite2.Current.Value
                        Case "Clue" : NewWordItem.Clue = listsite2.Current.Value
                    End Select
                Loop
                Call ActiveWordList.Add(NewWordItem)
            Loop
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the existing cells' label text, original text and blank state from the ActivityData
    ''' section of the activity file, or of the defaults file when the activity has no path yet.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim strFilePath As String
            Dim strElementName As String
            Dim i As Integer
            Dim cell As CCell
            Dim newlabel As CLabel
            Dim xpdoc As XPath.XPathDocument
            Dim xpnvNavigator As XPath.XPathNavigator
            Dim listsite As XPath.XPathNodeIterator
            Dim listsite1, listsite2, listsite3 As XPath.XPathNodeIterator

            ' An activity that has no file path yet reads from the same defaults file that
            ' Initiate uses.
            If ActivityFilePath = String.Empty Then
                strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If
            If System.IO.File.Exists(strFilePath) Then
                Try
                    Dim readerSettings As New XmlReaderSettings
                    readerSettings.DtdProcessing = DtdProcessing.Prohibit
                    readerSettings.XmlResolver = Nothing
                    Using reader As XmlReader = XmlReader.Create(strFilePath, readerSettings)
                        xpdoc = New XPath.XPathDocument(reader)
                    End Using
                Catch ex As Exception
                    ' A file that cannot be parsed leaves the cells as BuildActivityDataTable
                    ' created them.
                    Exit Sub
                End Try
                xpnvNavigator = xpdoc.CreateNavigator
                ' Get ActivityDataNode of file
                listsite = xpnvNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                listsite.MoveNext()
                ' Step through cell child elements of ActivityDataNode
                listsite1 = listsite.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While listsite1.MoveNext
                    strElementName = listsite1.Current.Name.ToString
                    ' Cell elements are named "Cell" plus an index, so Substring(4) gives that
                    ' index: "Cell12" selects cell 12. The cells must already exist, which
                    ' BuildActivityDataTable ensures.
                    cell = ActivityDataTable.Cells.Item(CInt(strElementName.Substring(4)))
                    ' Step through label child elements of cell node
                    listsite2 = listsite1.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    Do While listsite2.MoveNext
                        strElementName = listsite2.Current.Name.ToString
                        ' Label elements are named "Label" plus the label's position, so "Label1"
                        ' selects the question label added second.
                        newlabel = cell.Labels.Item(CInt(strElementName.Substring(5)))
                        ' Step through the properties of the label node
                        listsite3 = listsite2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        Do While listsite3.MoveNext
                            Select Case listsite3.Current.Name
                                Case "Text": newlabel.Text = listsite3.Current.Value
                                Case "Original": newlabel.OriginalTextCase = listsite3.Current.Value
                                ' The State element is turned into a Boolean by
                                ' GetBooleanFromString and stored in Blank.
                                Case "State": newlabel.Blank = MUtilities.GetBooleanFromString(listsite3.Current.Value)
                            End Select
                        Loop
                    Loop
                Loop
                xpdoc = Nothing
                xpnvNavigator = Nothing
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes this activity's XML sections in the order ActivitySettings, ActivityData, WordList,
    ''' WordListFilePath and ActiveWordList, using the element names that LoadActivitySettings and
    ''' GetActivityData read back.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim properties() As System.Reflection.PropertyInfo
            Dim i As Integer
            Dim intCellNumber As Integer
            Dim strValue As String
            Dim intlabel As Integer
            Dim cell As CCell
            Dim color As System.Drawing.Color
            Dim newlabel As CLabel
            Dim newpage As CPage

            ' Reflection returns every public property of the runtime type, inherited ones
            ' included, and each becomes one Property element with Name and Type.
            properties = Me.GetType.GetProperties
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each [property] As System.Reflection.PropertyInfo In properties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", [property].Name)
                objXMLTextWriter.WriteElementString("Type", [property].PropertyType.Name)
                Select Case [property].PropertyType.Name
                    ' Font and Color properties write only Name and Type, so on load they never
                    ' produce an item and are not restored through this section.
                    Case "Font", "Color"
                    Case "CLinedProperties"
                        Call MUtilities.SaveProperties(objXMLTextWriter, General)
                    Case "CAnswerLinePropertiesB"
                        Call MUtilities.SaveProperties(objXMLTextWriter, AnswerLines)
                    Case "CCluesPropertiesA"
                        Call MUtilities.SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        ' The word bank group saves itself, which covers its nested border
                        ' settings.
                        Call WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        ' Any other property is written through ToString; a property whose value
                        ' is Nothing throws here and is caught by the handler below.
                        objXMLTextWriter.WriteElementString("Value", [property].GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            ' Settings-only saves, such as the defaults file, stop before any cell or word data is
            ' written.
            If blnSaveSettingsOnly Then Exit Sub
            intCellNumber = 0
            intlabel = 0
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCellNumber = 0
            For Each cell In ActivityDataTable.Cells
                ' Cells are numbered from 0 in table order, matching the index that
                ' GetActivityData recovers with Substring(4).
                objXMLTextWriter.WriteStartElement("Cell" & CStr(intCellNumber))
                intCellNumber += 1
                intlabel = 0
                For Each newlabel In cell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(intlabel))
                    objXMLTextWriter.WriteElementString("Text", newlabel.Text)
                    objXMLTextWriter.WriteElementString("Original", newlabel.OriginalTextCase)
                    ' Blank is written through Boolean.ToString, giving "True" or "False".
                    objXMLTextWriter.WriteElementString("State", newlabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intlabel += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            objXMLTextWriter.WriteStartElement("WordList")
            For Each WordItem As CWordItem In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", WordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", WordItem.Clue)
                objXMLTextWriter.WriteElementString("Selected", WordItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", WordItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", WordItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", WordItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each WordItem As CWordItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", WordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", WordItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' A disk-full error, recognised by its exact message text, is rethrown so the caller
            ' sees the failed save; any other error is only reported here.
            If ex.Message.Trim = "There is not enough space on the disk." Then Throw
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Renders one page: first the clues and word bank for that page, then, if the page has an
    ''' activity table, each cell's labels and answer lines, scaling model coordinates by sngZoom
    ''' and shifting them by the scroll offsets.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            Dim sngLeft As Single
            Dim sngBottom As Single
            Dim sngTop As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            Dim sngX1 As Single
            Dim sngX2 As Single
            Dim sngY1 As Single
            Dim sngY2 As Single
            Dim sngLineWidth As Single
            Dim cell As CCell
            Dim column As CColumn
            Dim newfont As Font
            Dim newlabel As CLabel
            Dim newline As CLine
            Dim newbrush As SolidBrush
            Dim newpen As Pen
            Dim NewRectangle As CRectangle
            Dim row As CRow
            Dim table As CTable
            Dim rect As Rectangle
            Dim rectf As RectangleF

            ' The clues and word bank are drawn for every page number, so a page added only for
            ' the word bank still shows it even though it has no activity table.
            Call MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            Call MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            ' Page numbers beyond the last activity page table have no rows to draw.
            If intPageNumber > ActivityPageTables.Count - 1 Then Exit Sub
            Call MUtilities.CatchFontError()
            table = ActivityPageTables.Item(intPageNumber)
            For Each column In table.Columns
                For Each cell In column.Cells
                    sngLeft = cell.Left * sngZoom - intLeftOffSet
                    sngTop = cell.Top * sngZoom - intTopOffSet
                    sngWidth = cell.Width * sngZoom
                    sngHeight = cell.Height * sngZoom
                    For Each newlabel In cell.Labels
                        ' Labels marked as answers are skipped unless the global ShowAnswers
                        ' setting is on.
                        If newlabel.Answer = True And MGlobalVariables.[Global].ShowAnswers = False Then

                        Else
                            ' Screen position is the model coordinate times zoom minus offset; at
                            ' zoom 1.5 with offset 20, x 100 is drawn at 130.
                            sngLeft = newlabel.Left * sngZoom - intLeftOffSet
                            sngTop = newlabel.Top * sngZoom - intTopOffSet
                            sngWidth = newlabel.Width * sngZoom
                            sngHeight = newlabel.Height * sngZoom
                            rectf = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)
                            ' The font is rebuilt at the zoomed size for each label and disposed
                            ' after drawing, together with its brush.
                            newfont = New Font(newlabel.Font.Name, newlabel.Font.Size * sngZoom, newlabel.Font.Style)
                            objStringFormat.LineAlignment = newlabel.Format.LineAlignment
                            objStringFormat.Alignment = newlabel.Format.Alignment
                            newbrush = New SolidBrush(newlabel.FontColor)
                            ' DrawInRectangle chooses between drawing the text inside the label's
                            ' zoomed rectangle and drawing it from its top-left point;
                            ' GetFormattingProperties sets it to False for both labels.
                            If newlabel.DrawInRectangle Then
                                objGraphics.DrawString(newlabel.Text, newfont, newbrush, rectf, objStringFormat)
                            Else
                                objGraphics.DrawString(newlabel.Text, newfont, newbrush, sngLeft, sngTop, objStringFormat)
                            End If
                            newfont.Dispose()
                            newbrush.Dispose()
                        End If
                    Next
                    For Each newline In cell.Lines
                        If newline.Visible Then
                            ' Draw the lines
                            sngLineWidth = newline.Width * sngZoom
                            sngX1 = newline.X1 * sngZoom - intLeftOffSet
                            sngX2 = newline.X2 * sngZoom - intLeftOffSet
                            sngY1 = newline.Y1 * sngZoom - intTopOffSet
                            sngY2 = newline.Y2 * sngZoom - intTopOffSet
                            newpen = New Pen(newline.Color, sngLineWidth)
                            ' The stored style string is turned into a DashStyle by GetLineStyle,
                            ' and each pen is disposed right after its line is drawn.
                            newpen.DashStyle = MUtilities.GetLineStyle(newline.Style)
                            objGraphics.DrawLine(newpen, sngX1, sngY1, sngX2, sngY2)
                            newpen.Dispose()
                        End If
                    Next
                Next
            Next
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
#End Region

End Class
