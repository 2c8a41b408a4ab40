' Builds, lays out, saves, reloads and draws an alphabetical-order worksheet. Each word of the
' working list becomes a numbered cell with an answer label and an answer line. The cells are
' placed in one or two columns across as many pages as needed, optionally under a two-row alphabet
' strip and followed by clues and a word bank. Generate sorts the words afresh, GenerateFromFile
' refills empty cells from a saved XML file, and Refresh reuses the existing cell data and only
' reformats and re-lays it out; each path needs cells from BuildActivityDataTable, whose labels
' are keyed "number" and "answer", before GetFormattingProperties and ActivityLayout run. Settings
' and cell data round-trip through SaveSpecificProperties and the two XML readers, which share
' element names such as CellN and LabelN. Draw renders one page from what ActivityLayout left in
' ActivityPageTables and AlphabetTable.
Option Explicit On

Imports PropGridX
Imports System.Xml.XPath

<System.ComponentModel.TypeConverter(GetType(PropertiesDeluxeTypeConverter))> _
Public Class CAlphabeticalActivity
    Inherits CWordListActivity
    ''' <summary>
    ''' Module name passed to every HandleException call in this class, so reported errors point
    ''' back here.
    ''' </summary>
    Private m_strModuleName As String = "CAlphabeticalActivity"
    ''' <summary>
    ''' Holds one cell per working word, in list order, before placement; ActivityLayout sets each
    ''' cell's position and puts it into a page column, and GetActivityData and
    ''' SaveSpecificProperties address these cells by their index.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One table per page that holds activity cells, rebuilt on each layout; the index matches the
    ''' page number, which Draw, AddClues and AddWordBank rely on.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Words in sorted order, filled by GenerateActivityData or read back from a saved file;
    ''' AddClues passes it to MyClues, and it is saved under ActiveWordList.
    ''' </summary>
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' Two-row letter strip for the top of the first page; when the alphabet is hidden its Height
    ''' is zero, so layout code can subtract it without checking visibility.
    ''' </summary>
    Private AlphabetTable As New CTable
    Public MyClues As New CClues
    Public MyWordBank As New CWordBank
    Private _general As New CAlphabeticalProperties
    Private _answerLines As New CAnswerLineProperties
    Private _alphabet As New CAlphabetProperties
    Private _clues As New CCluesPropertiesA
    Private _wordbank As New CWordBankPropertiesA
    ''' <summary>
    ''' Shared by all instances and raised once per constructor call, so untitled activities get
    ''' titles such as "Alphabetical Order 3".
    ''' </summary>
    Private Shared ActivityCount As Integer = 0
#Region "Properties"
    ''' <summary>
    ''' The five property groups appear in the grid in PropertyOrder 0 to 4. The setters only
    ''' replace the stored object; the constructor wires refresh and generate events only to the
    ''' groups present at construction, so a group assigned later is not wired.
    ''' </summary>
    <PropertyOrder(0)> _
    <DisplayName("General")> _
    Public Property General() As CAlphabeticalProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CAlphabeticalProperties)
            _general = Value
        End Set
    End Property

    <DisplayName("Alphabet")> _
    <PropertyOrder(1)> _
    Public Property Alphabet() As CAlphabetProperties
        Get
            Return _alphabet
        End Get
        Set(ByVal Value As CAlphabetProperties)
            _alphabet = Value
        End Set
    End Property

    <DisplayName("Clues")> _
    <PropertyOrder(2)> _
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
    ''' <summary>
    ''' Counts the instance, names the activity, shows it in the property grid and connects every
    ''' property group to this activity's refresh and regenerate handlers.
    ''' </summary>
    Sub New()
        Try
            ActivityCount += 1
            ActivityName = "Alphabetical Order"
            ' The grid shows this activity's groups from the moment it is created, before any data
            ' exists.
            Display.PropertyGrid.SelectedObject = Me
            'setup the document listener events
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            ' Each group, including the word bank's border settings, is wired to both handlers, so
            ' an edit in any group can trigger either a refresh of the current layout or a full
            ' regeneration.
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Alphabet.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Alphabet.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new, untitled activity. If the defaults file exists only its settings are applied,
    ''' then a quotation, the print settings and the word-list view are fetched. For example, the
    ''' ActivityName "Alphabetical Order" gives "alphabetical order.xml" in the application data
    ''' folder.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            Dim strPath As String = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            ActivityTitle = ActivityName + " " + CStr(ActivityCount)
            If System.IO.File.Exists(strPath) Then
                ' True limits the load to settings, so words stored in the defaults file are not
                ' brought into a new activity.
                LoadActivitySettings(strPath, True)
            End If
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reopens a saved activity. The path becomes ActivityFilePath, which GetActivityData later
    ''' prefers over the defaults file, and the title is just the file name. Settings and word lists
    ''' are both loaded, so ShowWordList has the saved list to display.
    ''' </summary>
    Public Overloads Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = System.IO.Path.GetFileName(strFilePath)
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowWordLists()
            ShowWordList()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts an activity from wizard choices. The defaults file is loaded with blnLoadSettingsOnly
    ''' set to False, so any word list, word list path and active words stored there are read as
    ''' well as the settings. The worksheet title then comes from the wizard.
    ''' </summary>
    Public Overloads Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strPath As String = String.Empty
            strPath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            'check to see if the activity XML file is there and load common settings
            If System.IO.File.Exists(strPath) Then
                LoadActivitySettings(strPath, False)
            End If
            ActivityTitle = ActivityName + " " + CStr(ActivityCount)
            ' The header title is written with LoadingProperties raised, the same way
            ' LoadActivitySettings wraps its property assignments.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Shows one empty page at the current zoom without building any word cells, and updates the
    ''' menus to match.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = MStart.Workspace.AppSettings.Zoom
            DrawPage()
            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the document from a saved file. BuildActivityDataTable creates empty cells and
    ''' GetActivityData fills them, so the number of working words must cover every saved CellN
    ''' index. Unlike Generate and Refresh, it leaves ActivityIsDirty unchanged.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' The bar runs from 1 to 12. With words there are eleven single steps, ending at 12.
            ' With an empty list there are only seven, reaching 8, and the later assignment sets
            ' it to 12.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1
            Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)
            PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()
            IncrementProgressBar(1)
            IncrementProgressBar(1)
            GetWorkingWordList()
            IncrementProgressBar(1)
            ' With no working words the data, formatting and layout steps are skipped and only the
            ' blank page is drawn.
            If WorkingWordList.Count > 0 Then
                BuildActivityDataTable()
                IncrementProgressBar(1)
                GetActivityData()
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
            IncrementProgressBar(1)
            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            ' The short pause keeps the full bar visible before it is cleared.
            Call MUtilities.Pause(200)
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
    ''' Creates fresh data. It clears all pages, updates and reloads the working word list, sorts
    ''' the words into cells through GenerateActivityData, then formats, lays out and draws them.
    ''' Unlike GenerateFromFile, it marks the activity dirty.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1
            ' Pages are cleared first because AddNewPage, ActivityLayout and AddWordBank only
            ' append pages; without this, pages from the previous run would stay at the end of the
            ' document.
            Pages.Clear()
            IncrementProgressBar(1)
            AddNewPage()
            IncrementProgressBar(1)
            UpdateWordList()
            IncrementProgressBar(1)
            LoadWorkingWordList()
            IncrementProgressBar(1)
            If WorkingWordList.Count > 0 Then
                BuildActivityDataTable()
                IncrementProgressBar(1)
                GenerateActivityData()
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
            IncrementProgressBar(1)
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            Call MUtilities.Pause(200)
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
    ''' Re-lays out the existing cells after a display setting changes. There is no word-list reload
    ''' and no new sort, only SetupDocument, GetFormattingProperties and ActivityLayout. The bar
    ''' runs from 1 to 6 and takes five steps when words exist.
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
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            Call MUtilities.Pause(200)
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
    ''' Steps the bar and repaints the workspace so that progress shows during the long run on the
    ''' calling thread.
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
    ''' The maximum word count is stored as text in General and parsed on every call; non-numeric
    ''' text raises an exception that goes to the handler.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' This activity always reports itself as randomized.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Try
            Return True
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Creates one empty cell per working word, in list order. Labels are added as number, then
    ''' answer, so index 0 is the number label and index 1 the answer label. ActivityLayout numbers
    ''' cells through Labels(0), and the saved Label0 and Label1 elements depend on this order. The
    ''' one line becomes the answer underline.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim intWord As Integer = 0
            Dim intWordCount As Integer
            ' Cleared first so that repeated generation replaces the cells instead of adding to
            ' them.
            ActivityDataTable.Cells.Clear()
            intWordCount = WorkingWordList.Count
            For intWord = 0 To intWordCount - 1
                Dim ThisCell As New CCell
                Dim ThisLabel As CLabel
                Dim ThisLine As CLine
                ThisLabel = New CLabel
                ThisCell.Labels.Add(ThisLabel, "number")
                ThisLabel = New CLabel
                ThisCell.Labels.Add(ThisLabel, "answer")
                ThisLine = New CLine
                ThisCell.Lines.Add(ThisLine)
                ActivityDataTable.Cells.Add(ThisCell)
            Next


        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies font, colours and sizes from the General and AnswerLines groups to every cell, and
    ''' rebuilds each answer's text case from its OriginalTextCase. A cell's height is the measured
    ''' single-line text height plus LineSpacing; for example, 14 plus 6 gives 20.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try
            Dim intWord As Integer = 0
            Dim sngTempHeight As Single = 0.0F
            Dim sngTempWidth As Single = 0.0F
            Dim sngRowHeight As Single = 0.0F
            Dim intRow As Integer = 0
            Dim sngLineSpacing As Single = 0.0F
            Dim sngWordHeight As Single = 0.0F
            Dim Cell As CCell

            ActivityDataTable.Width = Pages(0).WorkArea.Width
            ActivityDataTable.Left = Pages(0).WorkArea.Left
            ' The sample text is measured only to get a one-line height for the activity font;
            ' every label and cell uses this same height.
            sngWordHeight = MUtilities.GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            sngLineSpacing = General.LineSpacing

            For Each Cell In ActivityDataTable.Cells
                Cell.Height = sngWordHeight + sngLineSpacing
                With Cell.Labels("number")
                    .DrawInRectangle = False
                    .FontColor = General.MyActivityTextColor
                    .Font = General.MyActivityFont
                    .Height = sngWordHeight
                End With
                With Cell.Labels("answer")
                    ' The text is rebuilt from OriginalTextCase each time, so switching the text
                    ' case and refreshing never loses the original spelling.
                    .Text = MUtilities.GetTextCase(.OriginalTextCase, General.ActivityTextCase)
                    .DrawInRectangle = False
                    .FontColor = General.MyAnswerColor
                    .Font = General.MyActivityFont
                    .Answer = True
                    ' The width depends on the cased text, so it is measured only after Text has
                    ' been set.
                    .Width = MUtilities.GetStringWidth(.Text, .Font)
                    .Height = sngWordHeight
                End With
                With Cell.Lines(0)
                    .Width = CSng(AnswerLines.AnswerLineWidth)
                    .Color = AnswerLines.MyAnswerlineColor
                End With
                sngTempHeight += sngWordHeight
            Next
            ' The table height adds up word heights only, without LineSpacing, while each cell's
            ' height includes it.
            ActivityDataTable.Height = sngTempHeight
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places the cells of ActivityDataTable onto pages and columns. It builds the alphabet, then a
    ''' first page table below it, and adds more page tables while one column's worth of cells does
    ''' not fit. It gives each table its columns, flows cells down through the columns, records each
    ''' table's tallest column, and numbers and aligns every cell. It then adds clues and the word
    ''' bank after the last cell.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intCell As Integer = 0
            Dim intCellsPerColumn As Integer
            Dim sngAvailableHeight As Single = 0.0F
            Dim sngRemainingHeight As Single = 0.0F
            Dim intColumnCellCounter As Integer = 0
            Dim intColumnCounter As Integer = 0
            Dim intCellCounter As Integer = 0
            Dim intPageCount As Integer = 0
            Dim intRowCount As Integer = 0
            Dim intCellCount As Integer
            Dim intColumnCount As Integer
            Dim Cell As CCell
            Dim Column As CColumn
            ' Cleared so that each layout starts again from one table.
            ActivityPageTables.Clear()
            ' The alphabet is built before the first table because that table's top and height are
            ' offset by AlphabetTable.Height, which is zero when the alphabet is hidden.
            Call AddAlphabet()
            Dim Table As New CTable
            Table.Height = Pages(0).WorkArea.Height - AlphabetTable.Height
            Table.Width = Pages(0).WorkArea.Width
            Table.Left = Pages(0).WorkArea.Left
            Table.Top = Pages(0).WorkArea.Top + AlphabetTable.Height
            ActivityPageTables.Add(Table)

            ' Columns is stored as text and parsed here; the placement loop below gives a value of
            ' 2 special handling.
            intColumnCount = Integer.Parse(General.Columns)
            intCellCount = ActivityDataTable.Cells.Count
            'get the number of cells per column for an even distribution
            intCellsPerColumn = MUtilities.EvenDistribution(intCellCount, intColumnCount)

            ' Only the first intCellsPerColumn cells are measured to decide how many page tables
            ' to create. For example, with 500 units left, cells 30 high and intCellsPerColumn of
            ' 20, sixteen cells use 480. The seventeenth finds only 20 left and adds a page table
            ' the size of the area AddNewPage returns.
            sngRemainingHeight = ActivityPageTables(0).Height
            'create a table for each new page that is required
            For intCell = 0 To intCellsPerColumn - 1
                If sngRemainingHeight < ActivityDataTable.Cells(intCell).Height Then
                    Dim Page As CTable
                    Page = AddNewPage()
                    Table = New CTable
                    Table.Height = Page.Height
                    Table.Width = Page.Width
                    Table.Left = Page.Left
                    Table.Top = Page.Top
                    ActivityPageTables.Add(Table)
                    sngRemainingHeight = Table.Height
                End If
                sngRemainingHeight -= ActivityDataTable.Cells(intCell).Height
            Next
            'cycle through all the pages that have been created and add columns
            For Each Table In ActivityPageTables
                ' Each column gets an equal share of the table width. With a width of 600 and two
                ' columns, each column is 300 wide; the first starts at Table.Left and every later
                ' one at Table.Left plus one column width.
                For intCell = 0 To intColumnCount - 1
                    Column = New CColumn
                    Column.Top = Table.Top
                    Column.Width = Table.Width / intColumnCount
                    If intCell = 0 Then
                        Column.Left = Table.Left
                    Else
                        Column.Left = Table.Left + Column.Width
                    End If
                    Table.Columns.Add(Column)
                Next
            Next

            ' Recomputed before placement starts, since the value is recomputed again for each new
            ' page from the cells still to be placed.
            intCellsPerColumn = MUtilities.EvenDistribution(intCellCount, intColumnCount)
            intPageCount = 0
            intColumnCounter = 0
            'add cells into the columns
            Table = ActivityPageTables.Item(intPageCount)
            ' sngAvailableHeight is the top of the next cell and sngRemainingHeight is the space
            ' left below it in the current column.
            sngAvailableHeight = Table.Top
            sngRemainingHeight = Table.Height
            For Each Cell In ActivityDataTable.Cells
                'cycle through each column
                If sngRemainingHeight < Cell.Height Then
                    'do something if not enough space left
                    If intColumnCounter = 0 And intColumnCount = 2 Then
                        'if there is room in only the first column from the left
                        'then move on to the second column of the page
                        intColumnCounter = 1
                        ' Running out of room in the first column moves on to the second only in a
                        ' two-column layout. Moving there restarts at the table top with the full
                        ' table height; in every other case a new page table is taken.
                        sngAvailableHeight = Table.Top
                        sngRemainingHeight = Table.Height

                    Else
                        'create a new page
                        intPageCount = intPageCount + 1
                        ' Moves on to the next page table created by the sizing pass above; that
                        ' pass must have produced enough tables for every cell placed here, or the
                        ' lookup fails and the handler ends the layout.
                        Table = ActivityPageTables.Item(intPageCount)
                        sngAvailableHeight = Table.Top
                        sngRemainingHeight = Table.Height
                        intColumnCounter = 0
                        ' The per-column split for the new page comes from the cells not yet
                        ' placed. For example, with 50 cells of which 40 are placed,
                        ' intCellCounter is 10, and EvenDistribution is called with 10 and the
                        ' column count.
                        intCellCounter = intCellCount - intRowCount
                        intCellsPerColumn = MUtilities.EvenDistribution(intCellCounter, intColumnCount)
                        intColumnCellCounter = 0
                    End If
                End If
                Column = Table.Columns(intColumnCounter)
                Column.Height += Cell.Height
                Cell.Top = sngAvailableHeight
                Cell.Labels("number").Top = sngAvailableHeight
                Cell.Labels("answer").Top = sngAvailableHeight
                ' The cell and both its labels share one top, and the underline sits at that top
                ' plus the answer height, directly under the answer text.
                Cell.Lines(0).Y1 = Cell.Top + Cell.Labels("answer").Height
                Cell.Lines(0).Y2 = Cell.Top + Cell.Labels("answer").Height
                Column.Cells.Add(Cell)
                ' The next cell starts below this one, so the LineSpacing included in Cell.Height
                ' becomes the gap between rows.
                sngAvailableHeight = Cell.Top + Cell.Height
                sngRemainingHeight -= Cell.Height
                intRowCount = intRowCount + 1

                'increment the column cell number
                If intColumnCount = 2 Then
                    ' In two-column mode the first column is closed after intCellsPerColumn cells
                    ' and the rest go to the second column, even if space remains. The counter
                    ' keeps growing after the switch, so this test cannot fire again on the same
                    ' page.
                    intColumnCellCounter = intColumnCellCounter + 1
                    If intColumnCellCounter = intCellsPerColumn Then
                        If intColumnCounter = 0 Then
                            'if we are in the first column then move on to the second column
                            'reset the top and remaining height
                            intColumnCounter = 1
                            sngAvailableHeight = Table.Top
                            sngRemainingHeight = Table.Height
                        End If
                    End If
                End If

            Next

            ' ActualHeight records each table's tallest column; AddClues uses it to start the
            ' clues below the activity cells.
            For Each Table In ActivityPageTables

                'get column with highest height
                Dim sngTempMaxColumnHeight As Single = 0.0F
                For Each Column In Table.Columns
                    If Column.Height > sngTempMaxColumnHeight Then sngTempMaxColumnHeight = Column.Height

                Next
                Table.ActualHeight = sngTempMaxColumnHeight
            Next

            ' Numbers run on across pages, then columns, then cells, so they read down each column
            ' and carry over to the next page. The number text ends in a dot and a space.
            intCell = 1

            For Each Table In ActivityPageTables
                For Each Column In Table.Columns
                    For Each Cell In Column.Cells
                        Cell.Labels(0).Text = CStr(intCell) + ". "
                        intCell = intCell + 1
                    Next
                Next
            Next

            Dim sngTempLabelWidth As Single
            ' The widest expected number sets a fixed slot, so numbers line up on their right
            ' edge. For example, with a slot 20 wide and a number label 12 wide, the number starts
            ' 8 units into the cell.
            If intCellCount > 99 Then
                sngTempLabelWidth = MUtilities.GetStringWidth("100.", General.MyActivityFont)
            Else
                sngTempLabelWidth = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If
            For Each Table In ActivityPageTables
                For Each Column In Table.Columns
                    For Each Cell In Column.Cells
                        ' Cells are 15 units narrower than their column, which leaves a gap before
                        ' the next column.
                        Cell.Width = Column.Width - 15
                        Cell.Left = Column.Left
                        Cell.Labels("number").Width = MUtilities.GetStringWidth(Cell.Labels("number").Text, Cell.Labels("number").Font)
                        Cell.Labels("number").Left = Cell.Left + sngTempLabelWidth - Cell.Labels("number").Width
                        ' The answer starts 3 units after its number, and the underline runs from
                        ' there to the cell's right edge.
                        Cell.Labels("answer").Left = Cell.Labels("number").Left + Cell.Labels("number").Width + 3
                        Cell.Lines(0).X1 = Cell.Labels("answer").Left
                        Cell.Lines(0).X2 = Cell.Left + Cell.Width
                    Next
                Next
            Next
            ' Clues are built before the word bank because AddWordBank places itself below the
            ' last clue table when clues are shown.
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
    ''' Builds one bordered cell per letter of the application's alphabet setting, with an
    ''' upper-case label on top and a lower-case one below. The table width is divided evenly among
    ''' the letters: a work area 520 wide with 26 letters gives cells 20 wide.
    ''' </summary>
    Private Sub AddAlphabet()
        Try
            Dim intLetter As Integer = 0
            Dim strAlphabet As String = String.Empty
            Dim intAlphabetLength As Integer = 0
            Dim sngCellWidth As Single = 0.0F
            Dim sngCellHeight As Single = 0.0F
            Dim sngTempLeft As Single = 0.0F
            Dim AlphabetColor As System.Drawing.Color
            Dim AlphabetFont As System.Drawing.Font
            Dim ThisLabel As CLabel
            Dim sngLabelHeight As Single = 0.0F
            AlphabetTable.Cells.Clear()
            ' When the alphabet is hidden, all four dimensions are set to zero, so the first page
            ' table starts at the top of the work area and the clue and word bank calculations add
            ' nothing for it.
            If Alphabet.AlphabetVisible = "No" Then
                AlphabetTable.Width = 0
                AlphabetTable.Top = 0
                AlphabetTable.Left = 0
                AlphabetTable.Height = 0
                Exit Sub
            End If
            AlphabetTable.Width = Pages(0).WorkArea.Width
            AlphabetTable.Top = Pages(0).WorkArea.Top
            AlphabetTable.Left = Pages(0).WorkArea.Left

            AlphabetFont = Alphabet.MyAlphabetFont
            AlphabetColor = Alphabet.MyAlphabetColor
            'get the current alphabet
            strAlphabet = MStart.Workspace.AppSettings.Alphabet
            intAlphabetLength = strAlphabet.Length
            sngCellWidth = AlphabetTable.Width / intAlphabetLength
            ' The strip's height comes from the cell width, not from the font: cells 20 wide give
            ' 20 times 2 plus 15, which is 55. Each cell's own height is twice the measured label
            ' height.
            AlphabetTable.Height = sngCellWidth * 2 + 15
            sngLabelHeight = MUtilities.GetSingleLineStringHeight("SomeText", Alphabet.MyAlphabetFont)
            sngCellHeight = sngLabelHeight * 2
            sngTempLeft = AlphabetTable.Left
            For intLetter = 0 To strAlphabet.Length - 1
                Dim ThisCell As New CCell
                With ThisCell.Borders
                    .Left = True
                    .Top = True
                    .Bottom = True
                    .Right = True
                End With
                ThisCell.Width = sngCellWidth
                ThisCell.Height = sngCellHeight
                ThisCell.Top = AlphabetTable.Top
                ThisCell.Left = sngTempLeft
                sngTempLeft += sngCellWidth
                ThisLabel = New CLabel
                With ThisLabel
                    .Font = AlphabetFont
                    .FontColor = AlphabetColor
                    .Format.Alignment = StringAlignment.Center
                    .Format.LineAlignment = StringAlignment.Center
                    .DrawInRectangle = True
                    .Text = strAlphabet.Substring(intLetter, 1).ToUpper
                    .Width = ThisCell.Width
                    .Height = ThisCell.Height / 2
                    ' The upper label starts 1 unit below the cell top and the lower one 1 unit
                    ' above the middle, keeping both letters inside the border.
                    .Top = ThisCell.Top + 1
                    .Left = ThisCell.Left
                End With
                ThisCell.Labels.Add(ThisLabel)
                ThisLabel = New CLabel
                With ThisLabel
                    .Font = AlphabetFont
                    .FontColor = AlphabetColor
                    .Format.Alignment = StringAlignment.Center
                    .Format.LineAlignment = StringAlignment.Center
                    .DrawInRectangle = True
                    .Text = strAlphabet.Substring(intLetter, 1).ToLower
                    .Width = ThisCell.Width
                    .Height = ThisCell.Height / 2
                    .Top = ThisCell.Top + ThisLabel.Height - 1
                    .Left = ThisCell.Left

                End With
                ThisCell.Labels.Add(ThisLabel)
                AlphabetTable.Cells.Add(ThisCell)
            Next

        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Hands clue layout to MyClues on the last page. The clue area starts below the tallest column
    ''' of that page's table and takes the rest of the work area's height. ActiveWordList supplies
    ''' the words in their sorted order.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intPage As Integer = 0
            Dim sngTempLeft As Single = 0.0F
            Dim sngTempTop As Single = 0.0F
            Dim sngTempWidth As Single = 0.0F
            Dim sngTempHeight As Single = 0.0F
            intPage = Pages.Count - 1
            With Pages(intPage).WorkArea
                sngTempLeft = .Left
                sngTempWidth = .Width
                sngTempTop = ActivityPageTables(intPage).Top + ActivityPageTables(intPage).ActualHeight
                sngTempHeight = .Height - ActivityPageTables(intPage).ActualHeight
                ' On the first page the alphabet strip also takes space, so its height is taken
                ' off what is left for clues.
                If intPage = 0 Then sngTempHeight -= AlphabetTable.Height
            End With

            MyClues.Build(Me, ActiveWordList, True, Me.Clues.MyCluesFont, Clues.MyCluesColor, sngTempWidth, sngTempLeft, _
                          sngTempTop, sngTempHeight, intPage)
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places the word bank on the last page below whatever was laid out last, or on a new page if
    ''' the space it needs is more than what is left. The used height is the first column of the
    ''' last page table, plus the alphabet on page 0, plus the last clue table and a 20 unit gap
    ''' when clues are shown.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intPage As Integer = 0
            Dim sngTempLeft As Single = 0.0F
            Dim sngTempTop As Single = 0.0F
            Dim sngTempWidth As Single = 0.0F
            Dim sngAvailableHeight As Single = 0.0F
            Dim sngTotalHeight As Single = 0.0F
            Dim sngUsedHeight As Single = 0.0F
            Dim sngRequiredHeight As Single = 0.0F
            intPage = Pages.Count - 1
            With Pages(intPage).WorkArea
                sngTempLeft = .Left
                sngTempWidth = .Width
                sngRequiredHeight = MyWordBank.GetRequiredSpace(.Width, WorkingWordList, WordBank.WordBankTextCase, _
                                                                WordBank.MyWordBankFont, Integer.Parse(WordBank.WordBankColumns))
                sngTotalHeight = .Height
            End With

            If MyClues.Visible Then
                ' The activity's height counts only while the number of pages still equals the
                ' number of activity tables, that is, while the last page holds activity cells.
                If ActivityPageTables.Count = Pages.Count Then
                    sngUsedHeight = ActivityPageTables(ActivityPageTables.Count - 1).Columns.Item(0).Height
                    If intPage = 0 Then sngUsedHeight += AlphabetTable.Height
                End If
                sngUsedHeight += MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 20
                sngTempTop = MyClues.Tables(MyClues.Tables.Count - 1).Top + _
                                MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 10
            Else
                sngUsedHeight = ActivityPageTables(ActivityPageTables.Count - 1).Columns.Item(0).Height
                If intPage = 0 Then sngUsedHeight += AlphabetTable.Height
                sngTempTop = Pages(intPage).WorkArea.Top + sngUsedHeight + 10
            End If

            ' For example, a work area 700 high with 400 used leaves 300. If the word bank needs
            ' 320, a new page is added and the bank starts 10 units below that page's top.
            sngAvailableHeight = sngTotalHeight - sngUsedHeight
            If sngRequiredHeight > sngAvailableHeight Then
                Dim table As CTable
                table = AddNewPage()
                intPage = Pages.Count - 1
                sngTempTop = table.Top + 10
            End If

            MyWordBank.Build(sngTempLeft, sngTempWidth, sngTempTop, WorkingWordList, intPage, _
                             WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, _
                             WordBank.WordBankWordOrder, WordBank.MyWordBankFont, _
                             Integer.Parse(WordBank.WordBankColumns), WordBank.MyWordBankColor, WordBank.WordBankNumbered)

        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts the working words with a sorted ListBox and writes them into the cells in that order.
    ''' Each distinct sorted entry is handled once, and every list item with exactly that word is
    ''' added, so duplicates stay together. For example, pear, apple, pear sorts to apple, pear,
    ''' pear. Ascending adds apple, then both pears, and the second pear entry is skipped.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try
            Dim intWord As Integer = 0
            Dim intWord2 As Integer = 0
            ' The ListBox is used only to sort the words; it is never shown.
            Dim ThisListBox As New ListBox
            Dim ThisCell As CCell
            Dim ThisLabel As CLabel
            Dim strWord As String
            ActiveWordList.Clear()
            ThisListBox.Items.Clear()
            ThisListBox.Sorted = True
            For intWord = 0 To WorkingWordList.Count - 1
                ThisListBox.Items.Add(WorkingWordList.Item(intWord).Word)
            Next
            If General.AlphabeticalOrder = "Descending" Then
                ' The descending pass walks the sorted entries from the end and compares each with
                ' the entry after it, mirroring the ascending pass.
                For intWord = ThisListBox.Items.Count - 1 To 0 Step -1
                    'get the next alphabetical word in the listbox
                    If intWord = ThisListBox.Items.Count - 1 OrElse CStr(ThisListBox.Items(intWord)) <> CStr(ThisListBox.Items(intWord + 1)) Then
                    For intWord2 = 0 To WorkingWordList.Count - 1
                        ' Each distinct sorted entry is matched against the whole word list once,
                        ' so a word listed n times is added n times. The cell loop below fills only
                        ' as many cells as ActivityDataTable holds.
                        If CStr(ThisListBox.Items(intWord)) = WorkingWordList.Item(intWord2).Word Then
                            ActiveWordList.Add(WorkingWordList.Item(intWord2))
                        End If
                    Next
                    End If
                Next
            Else
                For intWord = 0 To ThisListBox.Items.Count - 1
                    'get the next alphabetical word in the listbox
                    If intWord = 0 OrElse CStr(ThisListBox.Items(intWord)) <> CStr(ThisListBox.Items(intWord - 1)) Then
                    For intWord2 = 0 To WorkingWordList.Count - 1
                        If CStr(ThisListBox.Items(intWord)) = WorkingWordList.Item(intWord2).Word Then
                            ActiveWordList.Add(WorkingWordList.Item(intWord2))
                        End If
                    Next
                    End If
                Next
            End If
            intWord = 0
            ' Cells are filled in order until the sorted list runs out; a cell count larger than
            ' the list leaves the remaining cells unfilled.
            For Each ThisCell In ActivityDataTable.Cells
                ' ActivityLayout later replaces this number text with its own numbering in column
                ' order.
                ThisCell.Labels("number").Text = CStr(intWord + 1) + "."
                ThisCell.Labels("answer").Text = ActiveWordList(intWord).Word
                ThisCell.Labels("answer").OriginalTextCase = ActiveWordList(intWord).Word
                intWord += 1
                If intWord = ActiveWordList.Count Then Exit For
            Next
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a saved activity file or the defaults file. The base class loads common settings
    ''' first. Then every Name, Type and Value triple under ActivitySettings, nested up to three
    ''' levels deep, goes into one flat list and is applied by name to the property groups. Unless
    ''' blnLoadSettingsOnly is set, the word list, its file path and the active word list are read
    ''' as well.
    ''' </summary>
    Private Overloads Sub LoadActivitySettings(ByVal strFilePath As String, _
                                               ByVal blnLoadSettingsOnly As Boolean)
        Dim PropertyCollection, WordListCollection, ActiveWordListCollection As CDataCollection

        Dim PropertyItem As CDataItem
        Dim Word As CWordItem
        Try
            Call LoadCommonActivitySettings(strFilePath)
            PropertyCollection = New CDataCollection
            WordListCollection = New CDataCollection
            ActiveWordListCollection = New CDataCollection

            'read the xml file (strFilePath) into the DataCollection
            Dim Doc As XPathDocument
            Try
                Dim Reader As New System.Xml.XmlTextReader(strFilePath)
                Try
                    ' With XmlResolver set to Nothing, the reader does not fetch external
                    ' resources named in the file.
                    Reader.XmlResolver = Nothing
                    Doc = New XPathDocument(Reader)
                Finally
                    Reader.Close()
                End Try
            Catch ex As Exception
                ' A file that cannot be read or parsed ends the load without a message, keeping
                ' whatever the common-settings step applied.
                Exit Sub
            End Try
            Dim Navigator As XPathNavigator = Doc.CreateNavigator
            Dim Descendants As XPathNodeIterator
            Dim Children, Grandchildren As XPathNodeIterator
            Dim GrandchildName, strChildName As String

            ' Only the first ActivitySettings element is read.
            Descendants = Navigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            Descendants.MoveNext()
            Children = Descendants.Current.SelectChildren(XPathNodeType.Element)
            While Children.MoveNext
                Grandchildren = Children.Current.SelectChildren(XPathNodeType.Element)
                While Grandchildren.MoveNext()
                    strChildName = Grandchildren.Current.Name
                    Select Case strChildName
                        ' A Name element starts a new item and a Value element completes and
                        ' stores it, so within each property the three must appear as Name, Type,
                        ' Value.
                        Case "Name"
                            PropertyItem = New CDataItem
                            PropertyItem.ItemA = Grandchildren.Current.Value
                        Case "Type"
                            PropertyItem.ItemB = Grandchildren.Current.Value
                        Case "Value"
                            PropertyItem.ItemC = Grandchildren.Current.Value
                            PropertyCollection.Add(PropertyItem)

                    End Select
                    ' The nested levels let grouped settings, written through SaveProperties or
                    ' SavePropertiesEx, join the same flat list as top-level ones; the names are
                    ' then matched without regard to which group they came from.
                    Dim GreatGrandChildren As XPathNodeIterator
                    GreatGrandChildren = Grandchildren.Current.SelectChildren(XPathNodeType.Element)
                    While GreatGrandChildren.MoveNext()
                        GrandchildName = GreatGrandChildren.Current.Name
                        Select Case GrandchildName
                            Case "Name"
                                PropertyItem = New CDataItem
                                PropertyItem.ItemA = GreatGrandChildren.Current.Value
                            Case "Type"
                                PropertyItem.ItemB = GreatGrandChildren.Current.Value
                            Case "Value"
                                PropertyItem.ItemC = GreatGrandChildren.Current.Value
                                PropertyCollection.Add(PropertyItem)
                        End Select

                        Dim GreatGreatGrandChildren As XPathNodeIterator
                        GreatGreatGrandChildren = GreatGrandChildren.Current.SelectChildren(XPathNodeType.Element)
                        While GreatGreatGrandChildren.MoveNext()
                            GrandchildName = GreatGreatGrandChildren.Current.Name
                            Select Case GrandchildName
                                Case "Name"
                                    PropertyItem = New CDataItem
                                    PropertyItem.ItemA = GreatGreatGrandChildren.Current.Value
                                Case "Type"
                                    PropertyItem.ItemB = GreatGreatGrandChildren.Current.Value
                                Case "Value"
                                    PropertyItem.ItemC = GreatGreatGrandChildren.Current.Value
                                    PropertyCollection.Add(PropertyItem)
                            End Select
                        End While
                    End While
                End While

            End While

            'set the properties
            LoadingProperties = True
            ' Each assignment has its own empty handler, so a bad stored value leaves only that
            ' property unchanged while the rest still load. Names not listed are ignored.
            For Each PropertyItem In PropertyCollection
                Select Case PropertyItem.ItemA
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextColor"
                        Try
                            General.ActivityTextColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Columns"
                        Try
                            General.Columns = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AlphabeticalOrder"
                        Try
                            General.AlphabeticalOrder = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            Me.AnswerLines.AnswerLineColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            Me.AnswerLines.AnswerLineWidth = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AlphabetVisible"
                        Try
                            Me.Alphabet.AlphabetVisible = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AlphabetFont"
                        Try
                            Me.Alphabet.AlphabetFont = MUtilities.GetShortFontString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AlphabetColor"
                        Try
                            Me.Alphabet.AlphabetColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesVisible"
                        Try
                            Me.Clues.CluesVisible = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesColor"
                        Try
                            Me.Clues.CluesColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesFont"
                        Try
                            Me.Clues.CluesFont = MUtilities.GetShortFontString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankFont"
                        Try
                            Me.WordBank.WordBankFont = MUtilities.GetShortFontString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            Me.WordBank.WordBankColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            Me.WordBank.WordBankVisible = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            Me.WordBank.WordBankNumbered = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            Me.WordBank.WordBankTextCase = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            Me.WordBank.WordBankWordOrder = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            Me.WordBank.WordBankColumns = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderVisible = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(PropertyItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderWidth = PropertyItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case Else
                End Select
            Next

            LoadingProperties = False

            ' A settings-only load stops here, before any word data is read.
            If blnLoadSettingsOnly Then Exit Sub

            Descendants = Navigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            Descendants.MoveNext()
            Children = Descendants.Current.SelectChildren(XPathNodeType.Element)
            While Children.MoveNext
                ' Each Item element becomes one word. Boolean.Parse and CInt throw on bad text,
                ' which ends the whole load through the outer handler.
                Word = New CWordItem
                Grandchildren = Children.Current.SelectChildren(XPathNodeType.Element)
                While Grandchildren.MoveNext()
                    strChildName = Grandchildren.Current.Name
                    Select Case strChildName
                        Case "Word"
                            Word.Word = Grandchildren.Current.Value
                        Case "Clue"
                            Word.Clue = Grandchildren.Current.Value
                        Case "Selected"
                            Word.Selected = Boolean.Parse(Grandchildren.Current.Value)
                        Case "Active"
                            Word.Active = Boolean.Parse(Grandchildren.Current.Value)
                        Case "Placed"
                            Word.Placed = Boolean.Parse(Grandchildren.Current.Value)
                        Case "WordNumber"
                            Word.WordNumber = CInt(Grandchildren.Current.Value)
                    End Select
                End While
                ' Words are added to WordList as it stands; the list is not cleared first.
                WordList.Add(Word)
            End While


            ' Only a child named FilePath sets the word list's file path.
            Descendants = Navigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            Descendants.MoveNext()
            Children = Descendants.Current.SelectChildren(XPathNodeType.Element)
            While Children.MoveNext
                strChildName = Children.Current.Name
                Select Case strChildName
                    Case "FilePath"
                        WordListFilePath = Children.Current.Value
                End Select
            End While

            ' Active words keep only their word and clue, and are added to ActiveWordList as it
            ' stands.
            Descendants = Navigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            Descendants.MoveNext()
            Children = Descendants.Current.SelectChildren(XPathNodeType.Element)
            While Children.MoveNext
                Word = New CWordItem
                Grandchildren = Children.Current.SelectChildren(XPathNodeType.Element)
                While Grandchildren.MoveNext()
                    strChildName = Grandchildren.Current.Name
                    Select Case strChildName
                        Case "Word"
                            Word.Word = Grandchildren.Current.Value
                        Case "Clue"
                            Word.Clue = Grandchildren.Current.Value
                    End Select
                End While
                ActiveWordList.Add(Word)
            End While

        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills existing cells from the ActivityData section of the activity file, or of the defaults
    ''' file when no activity path is set. Element names carry the indices: "Cell12" gives cell 12
    ''' through Substring(4), and "Label1" gives label 1 through Substring(5), matching what
    ''' SaveSpecificProperties writes. BuildActivityDataTable must run first so that those cells
    ''' exist.
    ''' </summary>
    Private Sub GetActivityData()
        Dim strFilePath As String
        Try
            If ActivityFilePath = String.Empty Then
                strFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            Else
                strFilePath = ActivityFilePath
            End If
            If System.IO.File.Exists(strFilePath) Then
                'read the xml file (strFilePath) into the activity data table
                Dim Doc As XPathDocument
                Try
                    Dim Reader As New System.Xml.XmlTextReader(strFilePath)
                    Try
                        Reader.XmlResolver = Nothing
                        Doc = New XPathDocument(Reader)
                    Finally
                        Reader.Close()
                    End Try
                Catch ex As Exception
                    Exit Sub
                End Try
                Dim Navigator As XPathNavigator = Doc.CreateNavigator
                Dim Descendants As XPathNodeIterator
                Dim Children, Grandchildren, GreatGrandchildren, ThisDescendant As XPathNodeIterator
                Dim GreatGrandchildName, strLabels As String

                Dim Cell As CCell
                Dim Label As CLabel
                Dim PageCount As Integer
                Dim PageLayout As CPage
                'get the activity data
                Descendants = Navigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                Descendants.MoveNext()
                Children = Descendants.Current.SelectChildren(XPathNodeType.Element)
                While Children.MoveNext
                    strLabels = Children.Current.Name.ToString
                    ' The cell index comes from the element name, not from the element's position,
                    ' so saved cells can be matched in any order.
                    Cell = ActivityDataTable.Cells(Integer.Parse(strLabels.Substring(4)))
                    Grandchildren = Children.Current.SelectChildren(XPathNodeType.Element)
                    While Grandchildren.MoveNext()
                        strLabels = Grandchildren.Current.Name.ToString
                        Label = Cell.Labels(Integer.Parse(strLabels.Substring(5)))
                        GreatGrandchildren = Grandchildren.Current.SelectChildren(XPathNodeType.Element)
                        While GreatGrandchildren.MoveNext()
                            GreatGrandchildName = GreatGrandchildren.Current.Name
                            Select Case GreatGrandchildName
                                Case "Text"
                                    Label.Text = GreatGrandchildren.Current.Value
                                Case "Original"
                                    Label.OriginalTextCase = GreatGrandchildren.Current.Value
                                Case "State"
                                    ' State restores the label's Blank flag from its saved text.
                                    Label.Blank = MUtilities.GetBooleanFromString(GreatGrandchildren.Current.Value)
                            End Select
                        End While
                    End While
                End While
                Doc = Nothing
                Navigator = Nothing
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the settings and, unless blnSaveSettingsOnly is set, the cell data, the word list,
    ''' its file path and the active word list, in the order the loaders expect. Reflection turns
    ''' each public property of this object into a Property element with Name and Type. Property
    ''' groups write nested entries, Font and Color write no Value, and any other property writes
    ''' its ToString result.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, _
                                                ByVal blnSaveSettingsOnly As Boolean)
        Dim intCellCount As Integer
        Dim intRowCount As Integer
        Dim intLabelCount As Integer
        Dim MyProperties As System.Reflection.PropertyInfo()
        Dim ThisCell As CCell
        Dim ThisColor As System.Drawing.Color
        Dim ThisLabel As CLabel, ThisPage As CPage
        Dim MyPropertyInfo As System.Reflection.PropertyInfo
        Dim ThisWordItem As CWordItem
        Try

            'get the activity properties
            MyProperties = Me.GetType.GetProperties()

            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each MyPropertyInfo In MyProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", MyPropertyInfo.Name)
                objXMLTextWriter.WriteElementString("Type", MyPropertyInfo.PropertyType.Name)
                Dim typeName As String = MyPropertyInfo.PropertyType.Name
                Select Case typeName
                    ' Font and Color properties get no Value element, so LoadActivitySettings
                    ' never adds an item for them.
                    Case "Font", "Color"
                    Case "CAlphabeticalProperties"
                        Call MUtilities.SaveProperties(objXMLTextWriter, General)
                    Case "CAnswerLineProperties"
                        Call MUtilities.SaveProperties(objXMLTextWriter, AnswerLines)
                    Case "CAlphabetProperties"
                        Call MUtilities.SaveProperties(objXMLTextWriter, Alphabet)
                    Case "CCluesPropertiesA"
                        Call MUtilities.SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        ' The word bank group writes through its own method rather than the shared
                        ' SaveProperties helper.
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", MyPropertyInfo.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement() 'end property
            Next
            objXMLTextWriter.WriteEndElement() 'end activitysettings

            If blnSaveSettingsOnly Then Exit Sub
            intCellCount = 0
            intLabelCount = 0

            objXMLTextWriter.WriteStartElement("ActivityData")
            intCellCount = 0
            For Each ThisCell In ActivityDataTable.Cells
                ' CellN and LabelN count from 0 in collection order, which is how GetActivityData
                ' maps them back to cells and labels.
                objXMLTextWriter.WriteStartElement("Cell" + CStr(intCellCount))
                intCellCount += 1
                intLabelCount = 0
                For Each ThisLabel In ThisCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" + CStr(intLabelCount))
                    objXMLTextWriter.WriteElementString("Text", ThisLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", ThisLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", ThisLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLabelCount += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            'save the wordlist
            objXMLTextWriter.WriteStartElement("WordList")
            For Each ThisWordItem In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", ThisWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", ThisWordItem.Clue)
                objXMLTextWriter.WriteElementString("Selected", ThisWordItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", ThisWordItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", ThisWordItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", ThisWordItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()


            'save the wordlistfilepath
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            'save the active wordlist
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each ThisWordItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", ThisWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", ThisWordItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' A full-disk error is thrown again so that the caller's save fails; any other error
            ' is only reported here.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                Call MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Renders one page. Clues and the word bank draw themselves first for any page number, and
    ''' pages past the last activity table then return. Each position is scaled by sngZoom and
    ''' shifted by the offsets: a label at left 100 with zoom 1.5 and a left offset of 20 is drawn
    ''' at 130.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, _
                                ByVal objGraphics As System.Drawing.Graphics, _
                                ByVal intLeftOffSet As Integer, _
                                ByVal intTopOffSet As Integer, _
                                ByVal sngZoom As Single, _
                                ByVal objStringFormat As System.Drawing.StringFormat)
        'draws the document
        Dim sngLeftWS As Single
        Dim sngTopWS As Single
        Dim sngWidthWS As Single
        Dim sngHeightWS As Single
        Dim sngY0 As Single
        Dim sngY1 As Single
        Dim sngY2 As Single
        Dim sngY3 As Single
        Dim Cell As CCell
        Dim ThisColumn As CColumn
        Dim ThisFont As System.Drawing.Font
        Dim ThisLabel As CLabel
        Dim ThisLine As CLine
        Dim ThisPen As System.Drawing.Pen
        Dim ThisRectangle As CRectangle
        Dim ThisRow As CRow
        Dim Table As CTable
        Dim ThisBrush As System.Drawing.SolidBrush
        Dim ThisRect As System.Drawing.Rectangle
        Dim ThisRectF As System.Drawing.RectangleF
        Dim sngLineHeight As Single

        Try
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)
            ' Pages beyond the activity tables hold only clues or the word bank, which were
            ' already drawn above.
            If intPageNumber > ActivityPageTables.Count - 1 Then Exit Sub
            MUtilities.CatchFontError()

            Table = ActivityPageTables.Item(intPageNumber)

            For Each ThisColumn In Table.Columns
                For Each Cell In ThisColumn.Cells
                    'draw the label next in the column
                    sngLeftWS = Cell.Left * sngZoom - intLeftOffSet
                    sngTopWS = Cell.Top * sngZoom - intTopOffSet
                    sngWidthWS = Cell.Width * sngZoom
                    sngHeightWS = Cell.Height * sngZoom

                    For Each ThisLabel In Cell.Labels
                        ' Labels flagged as answers are drawn only when the global ShowAnswers
                        ' flag is set; number labels always draw.
                        If ThisLabel.Answer And MGlobalVariables.Global.ShowAnswers = False Then
                        Else
                            sngLeftWS = ThisLabel.Left * sngZoom - intLeftOffSet
                            sngTopWS = ThisLabel.Top * sngZoom - intTopOffSet
                            sngWidthWS = ThisLabel.Width * sngZoom
                            sngHeightWS = ThisLabel.Height * sngZoom
                            'there is a valid label so draw the font and then the text
                            ThisRectF = New RectangleF(sngLeftWS, sngTopWS, sngWidthWS, sngHeightWS)
                            ' A font is made at the zoomed size for each label and disposed after
                            ' use, so the text scales with the page.
                            ThisFont = New Font(ThisLabel.Font.Name, ThisLabel.Font.Size * sngZoom, _
                                                    ThisLabel.Font.Style)

                            objStringFormat.LineAlignment = ThisLabel.Format.LineAlignment
                            objStringFormat.Alignment = ThisLabel.Format.Alignment
                            ThisBrush = New System.Drawing.SolidBrush(ThisLabel.FontColor)

                            ' DrawInRectangle draws inside the label's box using its alignment, as
                            ' the centred alphabet letters do; otherwise the text starts at the
                            ' label's top-left point.
                            If ThisLabel.DrawInRectangle Then
                                objGraphics.DrawString(ThisLabel.Text, ThisFont, ThisBrush, ThisRectF, objStringFormat)
                            Else

                                objGraphics.DrawString(ThisLabel.Text, ThisFont, ThisBrush, sngLeftWS, sngTopWS, objStringFormat)
                            End If
                            ThisFont.Dispose()
                            ThisBrush.Dispose()
                        End If
                    Next

                    'draw the lines next in the column
                    For Each ThisLine In Cell.Lines
                        If ThisLine.Visible Then
                            sngLineHeight = ThisLine.Width * sngZoom
                            ' sngY0 and sngY1 hold the scaled x ends of the line, and sngY2 and
                            ' sngY3 hold the y ends.
                            sngY0 = ThisLine.X1 * sngZoom - intLeftOffSet
                            sngY1 = ThisLine.X2 * sngZoom - intLeftOffSet
                            sngY2 = ThisLine.Y1 * sngZoom - intTopOffSet
                            sngY3 = ThisLine.Y2 * sngZoom - intTopOffSet
                            ThisPen = New System.Drawing.Pen(ThisLine.Color, sngLineHeight)
                            objGraphics.DrawLine(ThisPen, sngY0, sngY2, sngY1, sngY3)
                            ThisPen.Dispose()

                        End If
                    Next
                Next

            Next

            'Print the alphabet on the first page
            If intPageNumber = 0 And Alphabet.AlphabetVisible = "Yes" Then
                For Each Cell In AlphabetTable.Cells
                    'draw the label next in the column
                    sngLeftWS = Cell.Left * sngZoom - intLeftOffSet
                    sngTopWS = Cell.Top * sngZoom - intTopOffSet
                    sngWidthWS = Cell.Width * sngZoom
                    sngHeightWS = Cell.Height * sngZoom
                    ' A side is drawn only when the border as a whole is visible and that side's
                    ' flag is set; AddAlphabet sets all four side flags.
                    If Cell.Borders.Visible Then
                        sngLineHeight = Cell.Borders.Width * sngZoom
                        If Cell.Borders.Top = True Then
                            sngY0 = sngLeftWS
                            sngY1 = sngY0 + sngWidthWS
                            sngY2 = sngTopWS
                            sngY3 = sngTopWS
                            ThisPen = New System.Drawing.Pen(Cell.Borders.Color, sngLineHeight)
                            objGraphics.DrawLine(ThisPen, sngY0, sngY2, sngY1, sngY3)
                            ThisPen.Dispose()
                        End If
                        If Cell.Borders.Left = True Then
                            sngY0 = sngLeftWS
                            sngY1 = sngLeftWS
                            sngY2 = sngTopWS
                            sngY3 = sngTopWS + sngHeightWS
                            ThisPen = New System.Drawing.Pen(Cell.Borders.Color, sngLineHeight)
                            objGraphics.DrawLine(ThisPen, sngY0, sngY2, sngY1, sngY3)
                            ThisPen.Dispose()
                        End If

                        If Cell.Borders.Right = True Then
                            sngY0 = sngLeftWS + sngWidthWS
                            sngY1 = sngLeftWS + sngWidthWS
                            sngY2 = sngTopWS
                            sngY3 = sngTopWS + sngHeightWS
                            ThisPen = New System.Drawing.Pen(Cell.Borders.Color, sngLineHeight)
                            objGraphics.DrawLine(ThisPen, sngY0, sngY2, sngY1, sngY3)
                            ThisPen.Dispose()
                        End If

                        If Cell.Borders.Bottom = True Then
                            sngY0 = sngLeftWS
                            sngY1 = sngLeftWS + sngWidthWS
                            sngY2 = sngTopWS + sngHeightWS
                            sngY3 = sngTopWS + sngHeightWS
                            ThisPen = New System.Drawing.Pen(Cell.Borders.Color, sngLineHeight)
                            objGraphics.DrawLine(ThisPen, sngY0, sngY2, sngY1, sngY3)
                            ThisPen.Dispose()
                        End If
                    End If
                    For Each ThisLabel In Cell.Labels
                        If ThisLabel.Answer And MGlobalVariables.Global.ShowAnswers = False Then
                        Else
                            sngLeftWS = ThisLabel.Left * sngZoom - intLeftOffSet
                            sngTopWS = ThisLabel.Top * sngZoom - intTopOffSet
                            sngWidthWS = ThisLabel.Width * sngZoom
                            sngHeightWS = ThisLabel.Height * sngZoom
                            'there is a valid label so draw the font and then the text
                            ThisRectF = New RectangleF(sngLeftWS, sngTopWS, sngWidthWS, sngHeightWS)
                            ThisFont = New Font(ThisLabel.Font.Name, ThisLabel.Font.Size * sngZoom, _
                                                    ThisLabel.Font.Style)

                            objStringFormat.LineAlignment = ThisLabel.Format.LineAlignment
                            objStringFormat.Alignment = ThisLabel.Format.Alignment
                            ThisBrush = New System.Drawing.SolidBrush(ThisLabel.FontColor)

                            If ThisLabel.DrawInRectangle Then
                                objGraphics.DrawString(ThisLabel.Text, ThisFont, ThisBrush, ThisRectF, objStringFormat)
                            Else
                                objGraphics.DrawString(ThisLabel.Text, ThisFont, ThisBrush, sngLeftWS, sngTopWS, objStringFormat)
                            End If
                            ThisFont.Dispose()
                            ThisBrush.Dispose()
                        End If
                    Next

                    'draw the lines next in the column
                    For Each ThisLine In Cell.Lines
                        If ThisLine.Visible Then
                            sngLineHeight = ThisLine.Width * sngZoom
                            sngY0 = ThisLine.X1 * sngZoom - intLeftOffSet
                            sngY1 = ThisLine.X2 * sngZoom - intLeftOffSet
                            sngY2 = ThisLine.Y1 * sngZoom - intTopOffSet
                            sngY3 = ThisLine.Y2 * sngZoom - intTopOffSet
                            ThisPen = New System.Drawing.Pen(ThisLine.Color, sngLineHeight)
                            objGraphics.DrawLine(ThisPen, sngY0, sngY2, sngY1, sngY3)
                            ThisPen.Dispose()

                        End If
                    Next
                Next
            End If


        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class
