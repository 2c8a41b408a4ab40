' Builds, lays out, saves and draws a worksheet where each word of the working word list appears
' with some letters replaced by a marker, followed by an answer line and a hidden answer. Generate
' makes new cells and removes new letters. GenerateFromFile builds the same cells but fills their
' text from the saved XML. Refresh only re-applies formatting and layout to the cells already
' held. Each path must call BuildActivityDataTable before any text is written, then
' GetFormattingProperties, then ActivityLayout, because widths depend on text and placement
' depends on widths and heights. SaveSpecificProperties writes the XML that LoadActivitySettings
' and GetActivityData read back, so element names and label insertion order must stay in step
' across all three.
Imports PrintAdjust
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml

''' <summary>
''' Shown in the property grid through the PropGridX converter; the five property groups below are
''' the categories the user edits, and each change reaches this class through the handlers attached
''' in the constructor.
''' </summary>
<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> Public Class CMissingLettersActivity

    Inherits CWordListActivity
    ''' <summary>
    ''' Passed to HandleException by every catch block so reported errors name this activity.
    ''' </summary>
    Private m_strModuleName As String = "CMissingLettersActivity"

    'Undrawn tables used to hold the actual Data for the activity 
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' ActivityDataTable owns one cell per word in list order; ActivityPageTables holds one table
    ''' per page, and their columns hold references to those same cells, so layout moves the cells
    ''' rather than copying them.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection

    'Undrawn list used to hold the active word list
    Private ActiveWordList As New CWordList

    'Clues Collections on each page
    Public MyClues As New CClues
    ''' <summary>
    ''' Both are rebuilt by ActivityLayout when their visibility setting is Yes, and Draw asks each
    ''' to draw itself for the page index it was built on.
    ''' </summary>
    Public MyWordBank As New CWordBank

    'The activity specific properties
    <PropGridX.DisplayName("General"), PropGridX.PropertyOrder(0)> Public Property General() As New CMissingLettersProperties
    <PropGridX.DisplayName("Answer Lines"), PropGridX.PropertyOrder(4)> Public Property AnswerLines() As New CAnswerLineProperties
    <PropGridX.DisplayName("Missing Letters"), PropGridX.PropertyOrder(1)> Public Property MissingLetters() As New CMissingLetterProperties
    <PropGridX.DisplayName("Clues"), PropGridX.PropertyOrder(2)> Public Property Clues() As New CCluesPropertiesA
    <PropGridX.DisplayName("Word Bank"), PropGridX.PropertyOrder(3)> Public Property WordBank() As New CWordBankPropertiesA

    ''' <summary>
    ''' Shared across every instance and only incremented, so the third activity created in a
    ''' session gets the tab title Missing Letters 3, even if earlier ones were closed.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    'Constructor
    Public Sub New()
        MyBase.New()
        Try
            ' Counted here so the number is ready when Initiate or InitiateFromWizard reads it for
            ' the tab title.
            ActivityCount += 1
            ActivityName = "Missing Letters"
            ' Points the grid at this instance so the property groups can be edited as soon as the
            ' activity exists.
            Display.PropertyGrid.SelectedObject = Me

            'Add Document Handlers  
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            ' Every property group, plus the nested word bank border group, is wired to both
            ' events: DocumentRefresh re-lays out the existing cells, while DocumentGenerate
            ' builds new data. The border object raises its own events, so subscribing only to
            ' WordBank would not catch border edits.
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler MissingLetters.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler MissingLetters.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a brand-new activity. Saved defaults are applied as settings only; then a quotation,
    ''' the print settings and the word list chooser follow. No cells exist until a generate call
    ''' runs.
    ''' </summary>
    Public Overrides Sub Initiate()
        Dim strFileName As String
        Try
            ' The default settings file is named after the activity, e.g.
            ' ApplicationDataFolder\missing letters.xml. GetActivityData uses the same path when
            ' no file has been opened.
            strFileName = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"

            'Set the activity tab title
            Me.ActivityTitle = Me.ActivityName & " " & ActivityCount

            'Set activity default values if possible
            If IO.File.Exists(strFileName) Then LoadActivitySettings(strFileName, True)

            'Get a new random quote
            GetNewQuotation()

            'Get the printer settings
            GetPrintSettings()

            'Show the word list selection screen
            ShowWordLists()
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a saved worksheet: loads the settings together with the word list, file path and
    ''' active word list sections, then shows both word list screens.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)

        'Set the activity tab title
        Try
            ' Stored before loading so that GetActivityData later reads the saved cell text from
            ' this file instead of the default settings file.
            ActivityFilePath = strFilePath
            ' The tab shows the file name with its extension instead of the numbered default
            ' title.
            Me.ActivityTitle = System.IO.Path.GetFileName(strFilePath)

            'Set activity values
            LoadActivitySettings(strFilePath, False)

            'Get the printer settings
            GetPrintSettings()

            'Show the word list selection screen
            ShowWordLists()

            ShowWordList()
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Starts from the wizard. Unlike Initiate, the default file is read with blnLoadSettingsOnly
    ''' False, so any word list sections it holds are loaded as well, and the worksheet title comes
    ''' from the wizard options.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strFileName As String = String.Empty

            strFileName = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"

            If IO.File.Exists(strFileName) Then LoadActivitySettings(strFileName, False)

            'Set the activity tab title
            Me.ActivityTitle = Me.ActivityName & " " & ActivityCount

            'update the properties grid
            Me.LoadingProperties = True
            ' The same LoadingProperties flag brackets the bulk property writes in
            ' LoadActivitySettings.
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            Me.LoadingProperties = False

            'Get a new random quote
            GetNewQuotation()

            'Get the printer settings
            GetPrintSettings()

            'Show the word list selection screen
            ShowWordLists()
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the choice straight to the display.
    ''' </summary>
    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Produces only an empty first page and redraws it; no data table, cells, clues or word bank
    ''' are built here.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            ' Restored in Finally, so an exception cannot leave the wait cursor showing.
            Cursor.Current = Cursors.WaitCursor

            'Create a page
            AddNewPage()

            'Reset Property Grid
            PropertyGridLayout(Display.PropertyGrid)

            'Set the activity zoom value from the workspace
            Zoom = MStart.Workspace.AppSettings.Zoom

            'Draw the page
            DrawPage()

            'Updating the worksheet must provide the user with appropriate toolbar options
            MStart.Workspace.MenuUpdate()
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a worksheet opened from file. Cells are created for the current working list, but
    ''' their text comes from GetActivityData, so the removed letters match what was saved instead
    ''' of being picked again at random. Pages are not cleared here, and the activity is not marked
    ''' dirty.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            'Initialize the progress bar
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Eleven steps in all. With words present the increments reach 2 through 10, and the
            ' bar is then set to 11. With an empty list only 5, 6 and 7 are reached before the
            ' value is forced to 11.
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            'Set the activity zoom value from the workspace
            Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)

            'Reset Property Grid
            PropertyGridLayout(Display.PropertyGrid)

            'Create a page
            AddNewPage()

            IncrementProgressBar(1) '3

            'Create the working word list from the WordList and Apply changes to the Word List
            GetWorkingWordList()

            IncrementProgressBar(1) '4

            ' With no working words the data steps are skipped and only the blank page is drawn.
            If WorkingWordList.Count > 0 Then

                'Build the Data table
                BuildActivityDataTable()
                IncrementProgressBar(1)

                'Get Activity Data
                GetActivityData()
                IncrementProgressBar(1)

                'Get the Data table drawing format settings 
                GetFormattingProperties()

                IncrementProgressBar(1)

                'Draw each of the columns
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            'Draw the page
            DrawPage()
            IncrementProgressBar(1)

            'Updating the worksheet must provide the user with appropriate toolbar options
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            IncrementProgressBar(1)

            ' Shows a full bar briefly before clearing it; the Finally block clears it again if
            ' any step threw.
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Full regeneration from the current word list. Existing pages are dropped, a new first page
    ''' is made, the word list is updated and reloaded, and new letters are removed, so each call
    ''' can give a different worksheet.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            'Initialize the progress bar
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Twelve steps; the trailing comment on each increment gives the value it reaches when
            ' words are present.
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            'clear pages
            Pages.Clear()

            ' Pages are cleared first so the page added next is index 0, which
            ' GetFormattingProperties and ActivityLayout read as Pages(0).
            IncrementProgressBar(1) '2

            'Create a page
            AddNewPage()

            IncrementProgressBar(1) '3

            'Create the working word list from the WordList and Apply changes to the Word List
            UpdateWordList()

            IncrementProgressBar(1) '4

            'Create the working word list from the active list
            LoadWorkingWordList()

            IncrementProgressBar(1) '5

            ' WorkingWordList is filled by UpdateWordList and LoadWorkingWordList just above, and
            ' an empty list leaves only the blank page. The calls below must stay in this order:
            ' cells, then text, then sizes measured from the text, then placement.
            If WorkingWordList.Count > 0 Then

                'Build the Data table
                BuildActivityDataTable()
                IncrementProgressBar(1) '6

                'Generate the random identifiers and text
                GenerateActivityData()
                IncrementProgressBar(1) '7

                'Get the Data table drawing format settings 
                GetFormattingProperties()
                IncrementProgressBar(1) '8

                'Draw each of the columns
                ActivityLayout()
                IncrementProgressBar(1) '9
            End If

            'Draw the page
            DrawPage()
            IncrementProgressBar(1) '10

            'Updating the worksheet must provide the user with appropriate toolbar options
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1) '11

            IncrementProgressBar(1) '12

            ' Set only after the whole pass; the progress bar and cursor resets in Finally run
            ' either way.
            Me.ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies formatting and placement to the cells already built and keeps their current text,
    ''' so changing a font or colour does not pick new missing letters. SetupDocument runs first,
    ''' before any measuring.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            'Initialize the progress bar
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            'Set up the document
            SetupDocument()
            IncrementProgressBar(1)

            ' Same guard as the generate paths: with no words there are no cells to format or
            ' place.
            If WorkingWordList.Count > 0 Then

                'Get the Data table drawing format settings 
                GetFormattingProperties()
                IncrementProgressBar(1)

                'Draw each of the columns
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            'Draw the page
            DrawPage()
            IncrementProgressBar(1)

            'Updating the worksheet must provide the user with appropriate toolbar options
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            'mark as changed
            Me.ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds to the shared workspace progress bar and repaints at once so each step is visible. A
    ''' value past Maximum makes the ProgressBar throw, and that lands in HandleException.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' The maximum word count is stored as text in the General group and parsed on each call;
    ''' non-numeric text makes Int32.Parse throw, and the error is caught and reported.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            Return Int32.Parse(General.ActivityMaximumWords)
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Function

    ''' <summary>
    ''' Only the exact string Yes counts; any other value, other casings included, means not
    ''' randomized.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Try
            If General.Randomized = "Yes" Then Return True Else Return False
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Function

    ''' <summary>
    ''' Creates one empty cell per working word, each holding number, question and answer labels,
    ''' added in that order, plus one answer line. Other code relies on that insertion order:
    ''' ActivityLayout writes Labels(0) as the number, and the saved Label0, Label1 and Label2
    ''' elements are read back by position.
    ''' </summary>
    Private Sub BuildActivityDataTable()

        Dim intWordCount As Integer
        Dim intCount As Integer = Nothing

        Try
            'Build the Cell structure of the Data Table
            intCount = 0

            'Clear the Cells
            ActivityDataTable.Cells.Clear()

            'Add the Row path
            intWordCount = WorkingWordList.Count

            ' For 12 working words this makes cells 0 to 11. The old cells are discarded, so text
            ' must be filled afterwards by GenerateActivityData or GetActivityData.
            For intCount = 0 To intWordCount - 1
                Dim objCell As New CCell
                Dim objLabel As CLabel

                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "number")

                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "question")

                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "answer")

                ' Its coordinates are set by ActivityLayout and its width and colour by
                ' GetFormattingProperties.
                Dim objLine As New CLine
                objCell.Lines.Add(objLine)

                'Add the Activity Cell
                ActivityDataTable.Cells.Add(objCell)
            Next

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the General and Answer Lines settings to every cell. Widths are measured from label
    ''' text, so this must run after the text is filled and before ActivityLayout, which uses those
    ''' widths to place the answer and the line.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try

            'Get the total activity Height
            Dim intRowCount As Integer = 0   'The Maximum RowCount for the Column, keeps track of the Maximum RowCount for all Columns
            Dim sngTotalHeight As Single = 0 'Total Height of the Data Table
            Dim sngLabelHeight As Single
            Dim sngLineSpacing As Single
            Dim sngLineHeight As Single
            Dim sngLeft As Single
            Dim intRowCounter As Integer
            Dim sngSpaceLeft As Single

            ' The data table spans the first page's work area; the page tables made in
            ' ActivityLayout take their size from the pages themselves.
            ActivityDataTable.Width = Pages(0).WorkArea.Width
            ActivityDataTable.Left = Pages(0).WorkArea.Left

            ' One height, measured once from a sample string, serves every label and cell, so all
            ' rows are the same height whatever the words are.
            sngLabelHeight = GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            sngLineSpacing = CSng(General.LineSpacing)

            'Loop through the cells
            For intRowCounter = 0 To ActivityDataTable.Cells.Count - 1
                ' Each cell is the label height plus the line spacing. For example, a 20-unit
                ' label with spacing 10 gives 30-unit rows, and ActivityLayout uses that height to
                ' decide when a column or page is full.
                Dim objCell As CCell = CType(ActivityDataTable.Cells(intRowCounter), CCell)
                Dim objLabel As CLabel
                Dim objLine As CLine

                'Set the Cell Height
                objCell.Height = sngLabelHeight + sngLineSpacing

                'Set Label Properties
                'The Label Text must be set prior to determining the label width
                objLabel = objCell.Labels("number")
                ' The number label's width is left to ActivityLayout, which measures it after
                ' renumbering.
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                objLabel.Height = sngLabelHeight

                objLabel = objCell.Labels("question")
                ' Re-cased from the stored original each time, so switching the text case and
                ' refreshing starts from the unchanged word rather than from an already converted
                ' one.
                objLabel.Text = GetTextCase(objLabel.OriginalTextCase, General.ActivityTextCase)
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                objLabel.Width = GetStringWidth(objLabel.Text, objLabel.Font)
                objLabel.Height = sngLabelHeight

                objLabel = objCell.Labels("answer")
                objLabel.Text = GetTextCase(objLabel.OriginalTextCase, General.ActivityTextCase)
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyAnswerColor
                objLabel.Font = General.MyActivityFont
                ' Marks this label so Draw skips it unless answers are being shown.
                objLabel.Answer = True
                objLabel.Width = GetStringWidth(objLabel.Text, objLabel.Font)
                objLabel.Height = sngLabelHeight

                'Set Line Properties
                objLine = objCell.Lines(0)
                ' Line width and colour come from the Answer Lines group; the line's end points
                ' are set in ActivityLayout.
                objLine.Width = CSng(AnswerLines.AnswerLineWidth)
                objLine.Color = AnswerLines.MyAnswerLineColor
                ' The total adds label heights only, without the line spacing that the cell
                ' heights include.
                sngTotalHeight += sngLabelHeight
            Next
            ActivityDataTable.Height = sngTotalHeight
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Spreads the cells across pages and columns and positions every label and line. First it
    ''' sizes the set of page tables by walking the first column's share of cells and adding a page
    ''' whenever the next cell no longer fits. It then gives each page table the same number of
    ''' equal-width columns, places the cells in order, numbers and aligns them, and finally adds
    ''' clues and the word bank below the last page's content.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intColumnCount As Integer    'Number out columns
            Dim intRowsPerColumn As Integer  'The rows per column for the first column
            Dim intCounter As Integer = 0    'All purpose loop counter variable
            Dim intTableCount As Integer = Nothing
            Dim sngSpaceLeft As Single = 0
            Dim sngTopPosition As Single = 0
            Dim intColumnCellCount As Integer = 0
            Dim intOverflowCount As Integer = 0
            Dim intCellCount As Integer = 0
            Dim intCurrentColumn As Integer = 0
            Dim intCurrentRow As Integer = 0
            Dim intCurrentColumnCount As Integer = 0

            Dim objColumn As CColumn
            Dim objTable As CTable
            Dim objPageTable As CTable
            Dim objCell As CCell
            Dim sngMaxHeight As Single
            Dim sngLeft As Single

            'Allocate the rows and columns
            ActivityPageTables.Clear()
            ' Page table 0 always matches Pages(0)'s work area; further page tables are added only
            ' where AddNewPage is called below.
            objTable = New CTable
            objTable.Height = Pages(0).WorkArea.Height
            objTable.Width = Pages(0).WorkArea.Width
            objTable.Left = Pages(0).WorkArea.Left
            objTable.Top = Pages(0).WorkArea.Top
            ActivityPageTables.Add(objTable)
            ' Columns is stored as text in the General group.
            intColumnCount = CInt(General.Columns)
            intTableCount = ActivityDataTable.Cells.Count

            'First, create the columns by distributing the answers into the appropriate number of columns
            intRowsPerColumn = EvenDistribution(intTableCount, intColumnCount)
            ' EvenDistribution gives how many cells the first column should take, and only that
            ' many cells are walked to decide the page count.
            sngSpaceLeft = ActivityPageTables(0).Height

            ' Each cell subtracts its height from the space left. When the next cell no longer
            ' fits, a new page is added and a matching table starts with its full height. For
            ' example, with a 600-unit work area and 30-unit cells, 20 cells fit and the 21st
            ' starts page 2.
            For intCounter = 0 To intRowsPerColumn - 1
                If sngSpaceLeft < ActivityDataTable.Cells(intCounter).Height Then
                    objPageTable = AddNewPage()
                    objTable = New CTable
                    objTable.Height = objPageTable.Height
                    objTable.Width = objPageTable.Width
                    objTable.Left = objPageTable.Left
                    objTable.Top = objPageTable.Top
                    ActivityPageTables.Add(objTable)
                    sngSpaceLeft = objTable.Height
                End If
                sngSpaceLeft = sngSpaceLeft - ActivityDataTable.Cells(intCounter).Height
            Next

            'Create the columns
            For Each objTable In ActivityPageTables
                ' Each column is the table width divided by Columns. Column 0 starts at the
                ' table's left edge, and every later column starts one column width to the right;
                ' for example, width 500 with 2 columns gives lefts of L and L + 250.
                For intCounter = 0 To intColumnCount - 1
                    objColumn = New CColumn
                    objColumn.Top = objTable.Top
                    objColumn.Width = objTable.Width / intColumnCount

                    If intCounter = 0 Then
                        objColumn.Left = objTable.Left
                    Else
                        objColumn.Left = objTable.Left + objColumn.Width
                    End If
                    objTable.Columns.Add(objColumn)
                Next
            Next

            'Now we have to distribute the items into columns
            intRowsPerColumn = EvenDistribution(intTableCount, intColumnCount)
            ' Placement state: intCurrentColumn indexes the page table, intCurrentRow indexes the
            ' column within it, and intOverflowCount counts the cells placed so far.
            intCurrentColumn = 0
            intCurrentRow = 0
            objTable = ActivityPageTables(intCurrentColumn)
            sngTopPosition = objTable.Top
            sngSpaceLeft = objTable.Height

            'Assign a cell to each column, until all Cells have been assigned
            For Each objCell In ActivityDataTable.Cells 'Loop through the Activity Table Cells
                ' When the cell does not fit and a two-column layout is still on its first column,
                ' placement moves to the second column, starting at the top of the same page.
                ' Otherwise it moves to the first column of the next page table and recomputes the
                ' per-column share from the cells not yet placed, intTableCount minus
                ' intOverflowCount.
                If sngSpaceLeft < objCell.Height Then
                    If intCurrentRow = 0 And intColumnCount = 2 Then
                        intCurrentRow = 1
                        sngTopPosition = objTable.Top
                        sngSpaceLeft = objTable.Height
                    Else
                        intCurrentColumn = intCurrentColumn + 1
                        objTable = ActivityPageTables(intCurrentColumn)
                        sngTopPosition = objTable.Top
                        sngSpaceLeft = objTable.Height
                        intCurrentRow = 0
                        intCellCount = intTableCount - intOverflowCount
                        intRowsPerColumn = EvenDistribution(intCellCount, intColumnCount)
                        intCurrentColumnCount = 0
                    End If
                End If

                'Assign the Cell to the appropriate Column
                'If Second Column, First Row then switch to Second Row
                objColumn = objTable.Columns(intCurrentRow)
                ' A column's height is the sum of its cells' heights; the tallest column on each
                ' page becomes that table's ActualHeight below.
                objColumn.Height = objColumn.Height + objCell.Height
                ' All three labels share the cell's top, and the answer line sits one label height
                ' below it, under the text.
                objCell.Top = sngTopPosition
                objCell.Labels("number").Top = sngTopPosition
                objCell.Labels("answer").Top = sngTopPosition
                objCell.Labels("question").Top = sngTopPosition
                objCell.Lines(0).Y1 = objCell.Top + objCell.Labels("answer").Height
                objCell.Lines(0).Y2 = objCell.Top + objCell.Labels("answer").Height
                objColumn.Cells.Add(objCell)
                sngTopPosition = objCell.Top + objCell.Height
                sngSpaceLeft = sngSpaceLeft - objCell.Height

                ' Counts placed cells so that a page change can work out how many remain.
                intOverflowCount = intOverflowCount + 1

                ' Only in the two-column case does the count of cells in the current column
                ' trigger a move: once the first column holds intRowsPerColumn cells, placement
                ' restarts at the top of the second column.
                If intColumnCount = 2 Then
                    intCurrentColumnCount = intCurrentColumnCount + 1
                    If intCurrentColumnCount = intRowsPerColumn Then
                        If intCurrentRow = 0 Then
                            intCurrentRow = 1
                            sngTopPosition = objTable.Top
                            sngSpaceLeft = objTable.Height
                        End If
                    End If
                End If
            Next

            'Loop through each column and find the maximum column Height
            For Each objTable In ActivityPageTables
                ' ActualHeight is the tallest column on each page; AddClues places the clues that
                ' far below the page's top.
                sngMaxHeight = 0
                For Each objColumn In objTable.Columns
                    If objColumn.Height > sngMaxHeight Then sngMaxHeight = objColumn.Height
                Next
                objTable.ActualHeight = sngMaxHeight
            Next

            'Number the Cells
            intCounter = 1
            ' Numbers run in placement order across pages and columns, e.g. 1. to 20. on page 1
            ' and then 21. onward, replacing the numbers written by GenerateActivityData.
            ' Labels(0) is the number label because it was added first.
            For Each objTable In ActivityPageTables
                For Each objColumn In objTable.Columns
                    For Each objCell In objColumn.Cells
                        objCell.Labels(0).Text = CStr(intCounter) & ". "
                        intCounter = intCounter + 1
                    Next
                Next
            Next

            ' The number gutter is sized for the widest number expected, 100. when there are more
            ' than 99 cells and 99. otherwise, so numbers line up on their right edge.
            If intTableCount > 99 Then sngLeft = GetStringWidth("100.", General.MyActivityFont) Else sngLeft = GetStringWidth("99.", General.MyActivityFont)

            For Each objTable In ActivityPageTables
                For Each objColumn In objTable.Columns
                    For Each objCell In objColumn.Cells
                        ' Each cell stops 15 units short of its column's right edge.
                        objCell.Width = objColumn.Width - 15
                        objCell.Left = objColumn.Left
                        objCell.Labels("number").Width = GetStringWidth(objCell.Labels("number").Text, objCell.Labels("number").Font)
                        ' Right-aligns the number in the gutter. For example, with a 30-unit
                        ' gutter and a 12-unit label, the label starts 18 units in from the cell's
                        ' left edge.
                        objCell.Labels("number").Left = objCell.Left + sngLeft - objCell.Labels("number").Width
                        ' The question follows the number after a 3-unit gap. Both the answer and
                        ' the start of the answer line sit 2 units past the question's end, so the
                        ' hidden answer is drawn on the line.
                        objCell.Labels("question").Left = objCell.Labels("number").Left + objCell.Labels("number").Width + 3
                        objCell.Labels("answer").Left = objCell.Labels("question").Left + objCell.Labels("question").Width + 2
                        objCell.Lines(0).X1 = objCell.Labels("question").Left + objCell.Labels("question").Width + 2
                        ' The line runs to the cell's right edge, which is 15 units inside the
                        ' column.
                        objCell.Lines(0).X2 = objCell.Left + objCell.Width
                    Next
                Next
            Next

            'Determine if clues are visible
            If Clues.CluesVisible = "Yes" Then
                ' Clues must be added before the word bank, because AddWordBank reads the last
                ' clues table to find where the bank can start.
                MyClues.Visible = True
                AddClues()
            Else
                MyClues.Visible = False
            End If

            ' Both visibility settings are compared with the exact string Yes.
            If WordBank.WordBankVisible = "Yes" Then
                MyWordBank.Visible = True
                AddWordBank()
            Else
                MyWordBank.Visible = False
            End If

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Places the clues on the last page, in the space below that page's activity table, across the
    ''' full work area width. It passes ActiveWordList so the clues come from the same words used
    ''' for the questions.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intIndex As Integer = Nothing
            Dim sngLeft As Single = 0
            Dim sngTop As Single = 0
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0

            'Set the page number to the last page
            intIndex = Pages.Count - 1

            'Add Clues
            With Pages(intIndex).WorkArea
                sngLeft = .Left
                sngWidth = .Width
                ' ActivityPageTables is indexed with the last page's index, so this needs a page
                ' table for every page.
                sngTop = .Top + ActivityPageTables(intIndex).ActualHeight
                sngHeight = .Height - ActivityPageTables(intIndex).ActualHeight
            End With

            ' MyClues receives the remaining height and the page index, and its tables keep the
            ' positions that AddWordBank reads next.
            MyClues.Build(Me, ActiveWordList, True, Clues.MyCluesFont, Clues.MyCluesColor, sngWidth, sngLeft, sngTop, sngHeight, intIndex)

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the word bank on the last page, under the clues or under the activity when clues are
    ''' hidden. It moves the bank to a new page when the space left is smaller than the bank needs.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intIndex As Integer = Nothing
            Dim sngLeft As Single = 0
            Dim sngTop As Single = 0
            Dim sngWidth As Single = 0
            Dim sngWBHeight As Single = 0
            Dim sngHeight As Single = 0
            Dim sngPageHeight As Single = 0
            Dim sngAreaHeight As Single = 0

            'Set the page number to the last page
            intIndex = Pages.Count - 1

            'Get the wordbank height
            With Pages(intIndex).WorkArea
                sngLeft = .Left
                sngWidth = .Width
                ' The needed height is measured for the full work area width, with the bank's text
                ' case, font and column count.
                sngWBHeight = MyWordBank.GetRequiredSpace(.Width, WorkingWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns))
                sngAreaHeight = .Height
            End With

            ' With clues, the used height is the first column of the last page table (counted only
            ' when there is a page table for every page), plus the last clues table's height, plus
            ' 20; the bank starts 10 units below the clues. Without clues, the bank starts 10
            ' units below the first column of the last page table.
            If MyClues.Visible Then

                'Get the Top of the page and Maximum Height
                If ActivityPageTables.Count = Pages.Count Then sngPageHeight = ActivityPageTables(ActivityPageTables.Count - 1).Columns(0).Height
                sngPageHeight = sngPageHeight + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 20
                sngTop = (MyClues.Tables(MyClues.Tables.Count - 1).Top + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight) + 10
            Else
                'Get the Top of the page and Maximum Height
                sngPageHeight = ActivityPageTables(ActivityPageTables.Count - 1).Columns(0).Height
                sngTop = ActivityPageTables(ActivityPageTables.Count - 1).Columns(0).Top + sngPageHeight + 10
            End If

            'Subtract the clue maximum height from the workarea height
            sngHeight = sngAreaHeight - sngPageHeight

            ' For example, a 700-unit work area with a 400-unit column and 150 units of clues
            ' leaves 700 - (400 + 150 + 20) = 130. A bank needing 200 then goes to a new page, 10
            ' units below its top.
            If sngWBHeight > sngHeight Then
                Dim objPage As CTable = AddNewPage()
                intIndex = Pages.Count - 1
                sngTop = objPage.Top + 10
            End If
            ' The bank is built from WorkingWordList while the clues use ActiveWordList; after
            ' GenerateActivityData both hold the same words.
            MyWordBank.Build(sngLeft, sngWidth, sngTop, WorkingWordList, intIndex, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor, WordBank.WordBankNumbered)
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the working list into ActiveWordList and turns each word into its question form
    ''' according to the Missing Letters mode and marker. It then writes number, question and answer
    ''' text into the cells built by BuildActivityDataTable. The original text is stored too, so
    ''' GetFormattingProperties can re-case it later.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try
            'Local Variables
            Dim intCounter As Integer = 0
            Dim intCount As Integer = 0
            Dim intRowCount As Integer = Nothing
            Dim intColumnCount As Integer = Nothing
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objRandomGenerator As New CRandomGenerator
            Dim objDataCollection As New CDataCollection
            Dim objRow As CRow
            Dim objWord As CWordItem
            Dim strArray() As String
            Dim strItem As String
            Dim strTemp As String
            Dim strOriginal As String
            Dim strNewWord As String
            Dim strCustom() As String
            Dim intCustom As Integer
            Dim strFind As String
            Dim strReplace As String
            Dim intIndexes() As Integer
            Dim intClosest As Integer
            Dim strMissingLetter As String

            'Clear the Collection
            intCounter = 0
            ' ActiveWordList is cleared and refilled on each pass, so it matches the cells written
            ' below.
            ActiveWordList.Clear()

            For intCounter = 0 To WorkingWordList.Count - 1
                objWord = New CWordItem
                objWord.Word = WorkingWordList(intCounter).Word
                objWord.Clue = WorkingWordList(intCounter).Clue
                ActiveWordList.Add(objWord)
            Next

            'Get missing letter
            Select Case MissingLetters.MissingLetterReplacement.ToString
                ' The marker takes the place of each removed letter; Underline adds a space on
                ' each side, so a question can be longer than its word.
                Case "Dot"
                    strMissingLetter = "•"
                Case "Dash"
                    strMissingLetter = "-"
                Case "Underline"
                    strMissingLetter = " _ "
            End Select

            Select Case MissingLetters.MissingLetters.ToString
                ' Each non-empty custom entry is replaced by one marker per character; for
                ' example, th in Mother with Dash gives mo--er. The word is lower-cased before
                ' each replacement, so matching ignores case and the question comes out in lower
                ' case.
                Case "Custom"
                    strNewWord = String.Empty
                    intCustom = 0
                    strCustom = GetCustomLetters()

                    'Loop thorugh the string to find letters to remove
                    For Each objWord In ActiveWordList 'For Each items in the list
                        strOriginal = objWord.Word
                        strTemp = objWord.Word

                        'Find letters and replace
                        For intCounter = 0 To UBound(strCustom) 'Loop through the custom letter

                            ' Entries that GetCustomLetters left as Nothing compare equal to
                            ' String.Empty in Visual Basic, so blank entries are skipped.
                            strFind = strCustom(intCounter)

                            'Only if the item is not nothing
                            If strFind <> String.Empty Then
                                strReplace = String.Empty
                                For intCustom = 0 To strFind.Length - 1
                                    strReplace = strReplace & strMissingLetter
                                Next
                                ' Entries are applied in list order to the text already changed,
                                ' so a later entry sees the markers written by earlier ones.
                                strTemp = strTemp.ToLower.Replace(strFind, strReplace)
                            End If
                        Next intCounter
                        objWord.ModifiedWord = strTemp
                    Next
                ' Only a, e, i, o and u are replaced, in either case; y and every other character
                ' keep their original case. For example, Apple with Dot gives •ppl•.
                Case "Vowels"
                    For Each objWord In ActiveWordList
                        strOriginal = objWord.Word
                        strTemp = String.Empty

                        For intCounter = 0 To strOriginal.Length - 1
                            Select Case strOriginal.Substring(intCounter, 1).ToLower
                                Case "a", "e", "i", "o", "u"
                                    strTemp = strTemp & strMissingLetter
                                Case Else
                                    strTemp = strTemp & strOriginal.Substring(intCounter, 1)
                            End Select
                        Next
                        objWord.ModifiedWord = strTemp
                    Next
                ' The 21 consonants, y included, are replaced, while vowels, digits, spaces and
                ' punctuation stay. For example, Apple with Dash gives A---e.
                Case "Consonants"
                    For Each objWord In ActiveWordList
                        strOriginal = objWord.Word
                        strTemp = String.Empty

                        For intCounter = 0 To strOriginal.Length - 1
                            Select Case strOriginal.Substring(intCounter, 1).ToLower
                                Case "b", "c", "d", "f", "g", "h", "j", "k", "l", "m", "n", "p", "q", "r", "s", "t", "v", "w", "x", "y", "z"
                                    strTemp = strTemp & strMissingLetter
                                Case Else
                                    strTemp = strTemp & strOriginal.Substring(intCounter, 1)
                            End Select
                        Next
                        objWord.ModifiedWord = strTemp
                    Next
                ' Random removes about 60 percent of the letters; each n Letters mode removes n,
                ' read from the first character of the mode name.
                Case "Random", "1 Letter", "2 Letters", "3 Letters", "4 Letters", "5 Letters", "6 Letters"
                    'Loop through each Word
                    For Each objWord In ActiveWordList 'For Each items in the list
                        strTemp = String.Empty
                        strOriginal = objWord.Word

                        'Convert the string to a string array
                        intRowCount = strOriginal.Length
                        ' The array gets one more slot than the word has characters; only the
                        ' first intRowCount are filled and joined back.
                        ReDim strArray(intRowCount)

                        For intCounter = 0 To intRowCount - 1
                            strArray(intCounter) = strOriginal.Substring(intCounter, 1)
                        Next intCounter

                        'Determine how many letters to remove
                        If MissingLetters.MissingLetters = "Random" Then
                            ' CInt rounds to the nearest whole number, with ties going to even.
                            ' For example, 6 letters gives 3.6 and so 4, and 4 letters gives 2.4
                            ' and so 2.
                            intCount = CInt(intRowCount * 0.6)  'No more than 60% of the letters missing
                        Else
                            ' The count is then capped at one less than the word length, so at
                            ' least one letter always shows; for example, 5 Letters on cat removes
                            ' 2, and a one-letter word keeps its letter.
                            intCount = CInt(MissingLetters.MissingLetters.Substring(0, 1))
                        End If

                        'Verify greater than intRowcount-1
                        If intCount >= intRowCount Then intCount = intRowCount - 1

                        'Randomize Letter Indexes
                        ReDim intIndexes(intRowCount - 1)
                        ' The first intCount entries of the index array filled by CRandomGenerator
                        ' choose the positions to blank.
                        objRandomGenerator.RandomNumbers(intIndexes)

                        'Replace the letters at the random indexes with the missing letter
                        For intCounter = 0 To intCount - 1
                            strArray(intIndexes(intCounter)) = strMissingLetter
                        Next intCounter

                        'Rebuild the word from the array
                        For intCounter = 0 To intRowCount - 1
                            strTemp = strTemp + strArray(intCounter)
                        Next

                        objWord.ModifiedWord = strTemp
                    Next
            End Select

            'Loop through the Rows and set the Cell Text
            intCounter = 0

            ' Cells and words are matched by position, and the loop stops when the words run out.
            ' The n. written here is replaced by the numbering in ActivityLayout.
            For Each objCell In ActivityDataTable.Cells
                objCell.Labels("number").Text = CStr(intCounter + 1) & "."

                'Set the question label text
                strItem = ActiveWordList(intCounter).ModifiedWord
                objCell.Labels("question").Text = ActiveWordList(intCounter).ModifiedWord
                ' OriginalTextCase keeps the unconverted text that GetFormattingProperties
                ' re-cases on each format pass.
                objCell.Labels("question").OriginalTextCase = ActiveWordList(intCounter).ModifiedWord

                'Set the answer label text
                objCell.Labels("answer").Text = ActiveWordList(intCounter).Word
                objCell.Labels("answer").OriginalTextCase = ActiveWordList(intCounter).Word

                intCounter = intCounter + 1
                If intCounter = ActiveWordList.Count Then Exit For
            Next

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Splits MissingLettersCustom on commas, then trims and lower-cases each entry while keeping
    ''' its position; for example, Th, , E gives th, Nothing, e. Empty entries stay Nothing and the
    ''' caller skips them.
    ''' </summary>
    Private Function GetCustomLetters() As String()
        Try
            Dim intCounter As Integer = 0
            Dim intSecondCounter As Integer = 0
            Dim strLetter As String = String.Empty
            Dim strChosenInString As String = ","
            Dim lstItems As String = String.Empty
            Dim arrStrings() As String
            Dim arrLetters() As String

            lstItems = MissingLetters.MissingLettersCustom
            arrStrings = Split(lstItems, strChosenInString)
            ReDim arrLetters(UBound(arrStrings))

            'Now loop through the Array and insert the preferred choices into the Array
            For intCounter = 0 To UBound(arrStrings)
                strLetter = Trim(arrStrings(intCounter))
                If Not strLetter = String.Empty Then
                    arrLetters(intCounter) = strLetter.ToLower
                End If
            Next intCounter

            GetCustomLetters = arrLetters

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Function

    ''' <summary>
    ''' Reads an activity file. It loads the common settings through the base class first, then this
    ''' activity's settings, then, unless blnLoadSettingsOnly is True, the full word list, its file
    ''' path and the active word list. Saved cell text is read separately by GetActivityData.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            Dim objCommonProperties As New CDataCollection
            Dim objSpecificProperties As New CDataCollection
            Dim objWordListProperties As New CDataCollection
            Dim objDataItem As CDataItem
            Dim objWordItem As CWordItem
            Dim objXMLReader As XmlTextReader = Nothing
            Dim objXMLPathDocument As System.Xml.XPath.XPathDocument
            Dim objXMLPathNavigator As System.Xml.XPath.XPathNavigator
            Dim objXMLPathNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPPNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPPPNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPPPPNodeIterator As System.Xml.XPath.XPathNodeIterator


            'Load the common properties 
            LoadCommonActivitySettings(strFilePath)

            ' Create an XPathDocument from an Xml file
            Try
                objXMLReader = New XmlTextReader(strFilePath)
                ' With no resolver, external entities or DTDs named in the file are not fetched
                ' during parsing.
                objXMLReader.XmlResolver = Nothing
                objXMLPathDocument = New System.Xml.XPath.XPathDocument(objXMLReader)
                objXMLReader.Close()
            Catch objException As Exception
                ' If the file cannot be parsed the method returns quietly: the common settings
                ' already applied stay, and nothing else changes.
                If Not objXMLReader Is Nothing Then objXMLReader.Close()
                Exit Sub
            End Try

            ' Create a navigator to query the file.
            objXMLPathNavigator = objXMLPathDocument.CreateNavigator()

            ' Move the navigator to the first Root Node that matches the name
            objXMLPathNodeIterator = objXMLPathNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)

            ' Loop thorugh the Nodes (property count) and retrieve the properties and values creating new objects for each
            objXMLPathNodeIterator.MoveNext()

            ' Get the first property node
            objXMLPPNodeIterator = objXMLPathNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)


            ' Loop thorugh the nodes.

            Do While objXMLPPNodeIterator.MoveNext = True
                'Get the child nodes
                objXMLPPPNodeIterator = objXMLPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                ' Each Name, Type and Value triple, at any of three nesting levels under an
                ' ActivitySettings child, becomes one data item: Name starts a new item, and Value
                ' completes and stores it. This depends on the element order
                ' SaveSpecificProperties writes, and it lets settings nested inside a group be
                ' found alongside top-level ones.
                Do While objXMLPPPNodeIterator.MoveNext = True
                    Select Case objXMLPPPNodeIterator.Current.Name
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = objXMLPPPNodeIterator.Current.Value
                        Case "Type"
                            objDataItem.ItemB = objXMLPPPNodeIterator.Current.Value
                        Case "Value"
                            objDataItem.ItemC = objXMLPPPNodeIterator.Current.Value
                            objSpecificProperties.Add(objDataItem)
                    End Select

                    'Get the child nodes
                    objXMLPPPPNodeIterator = objXMLPPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                    ' The second level holds the settings a property group writes inside its own
                    ' element.
                    Do While objXMLPPPPNodeIterator.MoveNext = True
                        Select Case objXMLPPPPNodeIterator.Current.Name
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = objXMLPPPPNodeIterator.Current.Value
                            Case "Type"
                                objDataItem.ItemB = objXMLPPPPNodeIterator.Current.Value
                            Case "Value"
                                objDataItem.ItemC = objXMLPPPPNodeIterator.Current.Value
                                objSpecificProperties.Add(objDataItem)
                        End Select

                        'Get the child nodes
                        objXMLPPPPPNodeIterator = objXMLPPPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                        ' The third level reaches settings of objects nested inside a group, such
                        ' as the word bank border.
                        Do While objXMLPPPPPNodeIterator.MoveNext = True
                            Select Case objXMLPPPPPNodeIterator.Current.Name
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = objXMLPPPPPNodeIterator.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = objXMLPPPPPNodeIterator.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = objXMLPPPPPNodeIterator.Current.Value
                                    objSpecificProperties.Add(objDataItem)
                            End Select
                        Loop
                    Loop
                Loop
            Loop

            'Set the properties
            Me.LoadingProperties = True
            ' Settings are matched by name, and each is assigned inside its own Try, so a value
            ' the property rejects is skipped without stopping the rest. Names with no case here,
            ' including the group entries themselves, are ignored.
            For Each objDataItem In objSpecificProperties
                Select Case objDataItem.ItemA
                    Case "ActivityTextColor"
                        Try
                            ' Colours and fonts pass through the short-string converters before
                            ' assignment; plain values are assigned as the saved text.
                            General.ActivityTextColor = GetShortColorString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = GetShortFontString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "MissingLetterReplacement"
                        Try
                            MissingLetters.MissingLetterReplacement = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "MissingLetters"
                        Try
                            MissingLetters.MissingLetters = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "MissingLettersCustom"
                        Try
                            MissingLetters.MissingLettersCustom = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = GetShortColorString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "Columns"
                        Try
                            General.Columns = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "Randomized"
                        Try
                            General.Randomized = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = GetShortColorString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "CluesVisible"
                        Try
                            Clues.CluesVisible = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "CluesColor"
                        Try
                            Clues.CluesColor = GetShortColorString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "CluesFont"
                        Try
                            Clues.CluesFont = GetShortFontString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = GetShortFontString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = GetShortColorString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = GetShortColorString(objDataItem.ItemC)
                        Catch objException As Exception

                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = objDataItem.ItemC
                        Catch objException As Exception

                        End Try
                    Case Else
                        'Nothing has to be done here
                End Select
            Next

            ' Cleared after all setting writes, before any list data is read.
            Me.LoadingProperties = False

            'If we are only loading settings then exit sub
            If blnLoadSettingsOnly Then Exit Sub

            'Process the working list
            objXMLPathNodeIterator = objXMLPathNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            ' Items are appended to WordList; this method does not clear the list first.
            objXMLPathNodeIterator.MoveNext()

            objXMLPPNodeIterator = objXMLPathNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

            'Loop thorugh the nodes 
            Do While objXMLPPNodeIterator.MoveNext = True
                objWordItem = New CWordItem
                objXMLPPPNodeIterator = objXMLPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                Do While objXMLPPPNodeIterator.MoveNext
                    Select Case objXMLPPPNodeIterator.Current.Name
                        Case "Word"
                            objWordItem.Word = objXMLPPPNodeIterator.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objXMLPPPNodeIterator.Current.Value
                        Case "Selected"
                            ' Boolean.Parse accepts the True and False text written by
                            ' Boolean.ToString in SaveSpecificProperties. Any other text throws
                            ' and is reported by the outer catch, which ends the load at that
                            ' point.
                            objWordItem.Selected = Boolean.Parse(objXMLPPPNodeIterator.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(objXMLPPPNodeIterator.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(objXMLPPPNodeIterator.Current.Value)
                        Case "WordNumber"
                            objWordItem.WordNumber = CInt(objXMLPPPNodeIterator.Current.Value)
                    End Select
                Loop
                Me.WordList.Add(objWordItem)
            Loop

            ' Only a FilePath child under WordListFilePath is read.
            objXMLPathNodeIterator = objXMLPathNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objXMLPathNodeIterator.MoveNext()
            objXMLPPNodeIterator = objXMLPathNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)


            'Loop thorugh the nodes 
            Do While objXMLPPNodeIterator.MoveNext = True

                Select Case objXMLPPNodeIterator.Current.Name
                    Case "FilePath"
                        WordListFilePath = objXMLPPNodeIterator.Current.Value
                End Select
            Loop

            'Process the working list
            objXMLPathNodeIterator = objXMLPathNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            ' Active list items carry only word and clue, matching what SaveSpecificProperties
            ' writes for ActiveWordList, and they are appended to that list.
            objXMLPathNodeIterator.MoveNext()

            objXMLPPNodeIterator = objXMLPathNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

            'Loop thorugh the nodes 
            Do While objXMLPPNodeIterator.MoveNext = True

                objWordItem = New CWordItem
                objXMLPPPNodeIterator = objXMLPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                Do While objXMLPPPNodeIterator.MoveNext
                    Select Case objXMLPPPNodeIterator.Current.Name
                        Case "Word"
                            objWordItem.Word = objXMLPPPNodeIterator.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objXMLPPPNodeIterator.Current.Value
                    End Select
                Loop

                ActiveWordList.Add(objWordItem)
            Loop

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the cells made by BuildActivityDataTable with saved text, using the opened file or,
    ''' when no file path is set, the default settings file. Nothing changes if the file is absent
    ''' or fails to parse.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim intCount As Integer
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim strDataFile As String
            Dim objXMLReader As XmlTextReader = Nothing
            Dim objXMLPathDocument As System.Xml.XPath.XPathDocument
            Dim objXMLPathNavigator As System.Xml.XPath.XPathNavigator
            Dim strNodeName As String
            Dim objXMLPathNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPPNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXMLPPPPNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objCapsule As CCapsule
            Dim objPage As CPage


            If ActivityFilePath = String.Empty Then
                strDataFile = MStart.Workspace.ApplicationDataFolder & "\" + ActivityName.ToLower + ".xml"
            Else
                strDataFile = ActivityFilePath
            End If

            'If the file exists then open it and bring out the data
            If IO.File.Exists(strDataFile) Then

                ' Create an XPathDocument from an Xml file
                Try
                    objXMLReader = New XmlTextReader(strDataFile)
                    objXMLReader.XmlResolver = Nothing
                    objXMLPathDocument = New System.Xml.XPath.XPathDocument(objXMLReader)
                    objXMLReader.Close()
                Catch objException As Exception
                    If Not objXMLReader Is Nothing Then objXMLReader.Close()
                    Exit Sub
                End Try

                ' Create a navigator to query the file.
                objXMLPathNavigator = objXMLPathDocument.CreateNavigator()

                ' Move the navigator to the first Root Node that matches the name
                objXMLPathNodeIterator = objXMLPathNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)

                ' Loop thorugh the Nodes (property count) and retrieve the properties and values creating new objects for each
                objXMLPathNodeIterator.MoveNext()

                ' Get the first property node
                objXMLPPNodeIterator = objXMLPathNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                'Loop thorugh the nodes and assign the properties
                Do While objXMLPPNodeIterator.MoveNext = True
                    strNodeName = objXMLPPNodeIterator.Current.Name.ToString
                    ' Element names carry the indexes: Cell12 gives cell 12 after the four-letter
                    ' prefix, and Label2 gives label 2, the answer label, after the five-letter
                    ' prefix. Saved cell indexes must stay within the cells just built.
                    objCell = ActivityDataTable.Cells(CInt(strNodeName.Substring(4)))

                    'Get the child nodes
                    objXMLPPPNodeIterator = objXMLPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                    Do While objXMLPPPNodeIterator.MoveNext = True
                        strNodeName = objXMLPPPNodeIterator.Current.Name.ToString
                        objLabel = objCell.Labels(CInt(strNodeName.Substring(5)))

                        objXMLPPPPNodeIterator = objXMLPPPNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                        'Loop thorugh the nodes and assign the properties
                        Do While objXMLPPPPNodeIterator.MoveNext = True
                            Select Case objXMLPPPPNodeIterator.Current.Name
                                Case "Text"
                                    objLabel.Text = objXMLPPPPNodeIterator.Current.Value
                                Case "Original"
                                    objLabel.OriginalTextCase = objXMLPPPPNodeIterator.Current.Value
                                Case "State"
                                    ' State holds the label's Blank flag as text and is turned
                                    ' back into a Boolean through GetBooleanFromString.
                                    objLabel.Blank = GetBooleanFromString(objXMLPPPPNodeIterator.Current.Value)
                            End Select
                        Loop
                    Loop
                Loop
                objXMLPathDocument = Nothing
                objXMLPathNavigator = Nothing
            End If
        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Writes this activity into an XML writer the caller opened. It writes an ActivitySettings
    ''' block built by reflection, then, unless blnSaveSettingsOnly is True, the cell text, the full
    ''' word list, its file path and the active word list. Element names must match what
    ''' LoadActivitySettings and GetActivityData read.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim intCellCounter As Integer
            Dim intPageCounter As Integer
            Dim intColorCounter As Integer
            Dim objColor As System.Drawing.Color
            Dim objLabel As CLabel
            Dim objPage As CPage

            Dim objPropertyInfo As System.Reflection.PropertyInfo
            Dim objPropertyInfoCollection() As System.Reflection.PropertyInfo

            Dim objWordItem As CWordItem
            Dim strName As String
            Dim strValue As String

            ' GetProperties returns the public properties of the runtime type, so the five
            ' property groups and any public properties inherited from the base class are all
            ' written.
            objPropertyInfoCollection = Me.GetType.GetProperties()

            'Save the property grid settings
            objXMLTextWriter.WriteStartElement("ActivitySettings")

            'Save Common Settings
            For Each objPropertyInfo In objPropertyInfoCollection
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objPropertyInfo.Name)
                objXMLTextWriter.WriteElementString("Type", objPropertyInfo.PropertyType.Name)
                ' Font and Color properties get no Value element. The property groups write their
                ' settings as nested elements through SaveProperties or the word bank's own
                ' SavePropertiesEx, which is why the loader reads three levels deep. Any other
                ' property is saved through ToString.
                Select Case objPropertyInfo.PropertyType.Name
                    Case "Font", "Color"
                    Case "CMissingLettersProperties"
                        SaveProperties(objXMLTextWriter, General)
                    Case "CAnswerLineProperties"
                        SaveProperties(objXMLTextWriter, AnswerLines)
                    Case "CMissingLetterProperties"
                        SaveProperties(objXMLTextWriter, MissingLetters)
                    Case "CCluesPropertiesA"
                        SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objPropertyInfo.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            ' Closes ActivitySettings before the settings-only exit, so that block is complete
            ' even when saving stops there.
            objXMLTextWriter.WriteEndElement()

            'If we are only saving settings do not save anymore information
            If blnSaveSettingsOnly Then Exit Sub

            'Save Specific Settings
            intCellCounter = 0
            intPageCounter = 0

            'Save the Activity Data
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCellCounter = 0

            'Write the Info in the Cells
            For Each objCell As CCell In ActivityDataTable.Cells
                ' Cells are numbered from 0 in data table order and labels from 0 in insertion
                ' order, giving the Cell and Label names that GetActivityData parses back into
                ' indexes.
                objXMLTextWriter.WriteStartElement("Cell" & CStr(intCellCounter))
                intCellCounter = intCellCounter + 1
                ' intPageCounter here counts labels within a cell, not pages.
                intPageCounter = 0
                For Each objLabel In objCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(intPageCounter))
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intPageCounter = intPageCounter + 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next

            'End Data
            objXMLTextWriter.WriteEndElement()

            'Save the working word list
            objXMLTextWriter.WriteStartElement("WordList")
            ' The full word list is saved with its Selected, Active and Placed flags and word
            ' numbers, which LoadActivitySettings reads back item by item.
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

            'Save the working word list file path
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            'Save the working word list
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each objWordItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objWordItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch objException As Exception
            ' Only a disk-full error, recognised by its message text, is rethrown so the caller
            ' can report a failed save; any other error is handled here and the method returns
            ' normally.
            If objException.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                HandleException(m_strModuleName, objException)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Renders one page: clues and word bank first, then the activity cells if that page has a page
    ''' table. Model coordinates are scaled by sngZoom and shifted by the offsets; for example, a
    ''' label at x=100 with zoom 1.5 and offset 20 is drawn at 130.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Try
            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objFont As Font
            Dim objLabel As CLabel
            Dim objLine As CLine
            Dim objPen As Pen
            Dim objRectangle As CRectangle
            Dim objRow As CRow
            Dim objTable As CTable
            Dim objSolidBrush As SolidBrush
            Dim objRectangleF As RectangleF
            Dim objRectangleFS As RectangleF
            Dim objRectangleS As System.Drawing.Rectangle
            Dim sngWidth As Single
            Dim sngLeft As Single
            Dim sngBoxWidth As Single
            Dim sngTop As Single
            Dim sngHeight As Single
            Dim sngBoxHeight As Single
            Dim objSize As SizeF
            Dim sngWidthA As Single
            Dim sngLeftA As Single
            Dim sngTopA As Single
            Dim sngHeightA As Single

            'Draw the clues and the word bank
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            ' Clues and word bank are drawn before the page check, because they can sit on a page
            ' with no activity table, such as a page added only for the word bank.
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            'If the activity has Pages then Draw them
            If intPageNumber > ActivityPageTables.Count - 1 Then Exit Sub
            CatchFontError()
            'Draw the Table
            objTable = ActivityPageTables(intPageNumber)

            'Loop through each Column 
            For Each objColumn In objTable.Columns
                'Loop through each Cell
                For Each objCell In objColumn.Cells
                    'Set Cell Left, Top, Width and Right
                    sngLeft = objCell.Left * sngZoom - intLeftOffSet
                    sngTop = objCell.Top * sngZoom - intTopOffSet
                    sngWidth = objCell.Width * sngZoom
                    sngHeight = objCell.Height * sngZoom
                    'Loop through each Label and draw it
                    For Each objLabel In objCell.Labels
                        ' Answer labels are skipped unless the global ShowAnswers flag is set;
                        ' every other label is drawn.
                        If objLabel.Answer = True And MGlobalVariables.[Global].ShowAnswers = False Then
                        Else
                            sngLeft = objLabel.Left * sngZoom - intLeftOffSet
                            sngTop = objLabel.Top * sngZoom - intTopOffSet
                            sngWidth = objLabel.Width * sngZoom
                            sngHeight = objLabel.Height * sngZoom

                            'Set the Label Position
                            objRectangleFS = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)      'New rectangle for the place where the string is to be drawn
                            objRectangleF = objRectangleFS
                            ' The font size scales with zoom, e.g. 12 point at zoom 1.5 is drawn
                            ' at 18. The scaled font and the brush are disposed after each label.
                            objFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)

                            objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                            objStringFormat.Alignment = objLabel.Format.Alignment

                            objSolidBrush = New SolidBrush(objLabel.FontColor)
                            ' GetFormattingProperties sets DrawInRectangle to False on all three
                            ' labels, so they are drawn from their top-left point without
                            ' clipping.
                            If objLabel.DrawInRectangle Then
                                objGraphics.DrawString(objLabel.Text, objFont, objSolidBrush, objRectangleF, objStringFormat)
                            Else
                                objGraphics.DrawString(objLabel.Text, objFont, objSolidBrush, sngLeft, sngTop, objStringFormat)
                            End If
                            objSolidBrush.Dispose()
                            objFont.Dispose()
                        End If
                    Next

                    'Now Loop through each line and draw it
                    For Each objLine In objCell.Lines
                        If objLine.Visible Then
                            ' The pen width scales with zoom. Despite their names, sngWidthA and
                            ' sngHeightA hold the scaled X2 and Y2 end point of the line.
                            sngWidth = objLine.Width * sngZoom
                            sngLeftA = (objLine.X1 * sngZoom) - intLeftOffSet
                            sngWidthA = objLine.X2 * sngZoom - intLeftOffSet
                            sngTopA = objLine.Y1 * sngZoom - intTopOffSet
                            sngHeightA = objLine.Y2 * sngZoom - intTopOffSet
                            objPen = New Pen(objLine.Color, sngWidth)
                            objGraphics.DrawLine(objPen, sngLeftA, sngTopA, sngWidthA, sngHeightA)
                            objPen.Dispose()
                        End If
                    Next
                Next
            Next

        Catch objException As Exception
            HandleException(m_strModuleName, objException)
        End Try
    End Sub

End Class
