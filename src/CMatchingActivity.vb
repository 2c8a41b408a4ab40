' Builds, lays out, saves, reloads and draws a matching worksheet in which each numbered row pairs
' an answer line with a clue, with an optional word bank. Generate, GenerateFromFile and Refresh
' run the same pipeline in a fixed order: cells are created from the working word list, then
' filled with text, either fresh or from the saved XML. GetFormattingProperties then sizes them,
' ActivityLayout splits them into per-page column tables, and DrawPage follows. ActivityDataTable
' holds every cell once, while ActivityPageTables groups the cells by page and column, and Draw
' reads only the page tables. Settings live in three property-grid groups whose events are routed
' to refresh or generation, and SaveSpecificProperties writes the XML that LoadActivitySettings
' and GetActivityData read back.
Imports System.Drawing.Printing
Imports System.Drawing
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection
Imports System.ComponentModel.Design

Imports ZallaLor.VocabularyWF3.MyStructures

<System.ComponentModel.TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CMatchingActivity
    Inherits CWordListActivity


    ''' <summary>
    ''' Shared across all instances and raised once per constructor call, so a new worksheet's
    ''' default title reads like "Matching 3" for the third one created; it is never decremented.
    ''' </summary>
    Private Shared ActivityCount As Int32 = 0

    ''' <summary>
    ''' Passed to HandleException by every handler in the class to identify where an error came
    ''' from.
    ''' </summary>
    Private m_strModuleName As String = "CMatchingActivity"
    ''' <summary>
    ''' Master list of cells, one per word in the working list. Each cell holds keyed "number",
    ''' "answer" and "question" labels and one answer line.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One table per laid-out page, indexed by page number, each with one or two columns of cells;
    ''' rebuilt by ActivityLayout and read by Draw and AddWordBank.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection

    ''' <summary>
    ''' Word and clue pairs actually placed into the cells by GenerateActivityData; saved and
    ''' reloaded alongside the full word list.
    ''' </summary>
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' Word bank drawn under the rows or on an extra page; built by AddWordBank and drawn first in
    ''' Draw for every page.
    ''' </summary>
    Public MyWordBank As New CWordBank

#Region "Properties Instantiation and Declaration"
    '' Properties Declaration
    Private _general As New CMatchingProperties
    ''' <summary>
    ''' PropertyOrder puts General first, then Word Bank (1), then Answer Lines (2), so the grid
    ''' order differs from the declaration order here.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("General"), _
     PropGridX.PropertyOrder(0)> _
    Property General() As CMatchingProperties
        Get
            Return _general
        End Get
        Set(ByVal value As CMatchingProperties)
            ' The constructor attaches its event handlers to the group present at construction; a
            ' group assigned later through this setter has no DocumentRefresh or DocumentGenerate
            ' handlers from this class.
            _general = value
        End Set
    End Property


    Private _answerLines As New CAnswerLinePropertiesC
    <PropGridX.DisplayNameAttribute("Answer Lines"), _
    PropGridX.PropertyOrder(2)> _
    Property AnswerLines() As CAnswerLinePropertiesC
        Get
            Return _answerLines
        End Get
        Set(ByVal value As CAnswerLinePropertiesC)
            _answerLines = value
        End Set
    End Property

    Private _wordbank As New CWordBankPropertiesA
    <PropGridX.DisplayNameAttribute("Word Bank"), _
    PropGridX.PropertyOrder(1)> _
    Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal value As CWordBankPropertiesA)
            _wordbank = value
        End Set
    End Property

#End Region

#Region "Methods of Class"
    ''' <summary>
    ''' Makes this instance the object shown in the shared property grid and routes the refresh and
    ''' generate events of each settings group to DocumentRefresh and DocumentGenerate. The nested
    ''' word bank border group is included too. Errors are reported rather than thrown, which can
    ''' leave some handlers unattached.
    ''' </summary>
    Public Sub New()
        Try
            ActivityCount += 1
            ActivityName = "Matching"
            Display.PropertyGrid.SelectedObject = Me
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new worksheet from defaults. It loads only the settings part of the per-activity
    ''' default XML in the application data folder, when that file exists, so any word lists stored
    ''' there are ignored. It then fetches a quotation and print settings and shows the word lists.
    ''' Example path: the folder followed by "\matching.xml".
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            Dim strFilePath As String = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ActivityTitle = ActivityName & " " & ActivityCount
            If File.Exists(strFilePath) Then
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
    ''' Opens a saved worksheet: the file name becomes the title, and the whole file, settings and
    ''' word lists, is loaded. ActivityFilePath is set first, so GetActivityData later reads cell
    ''' text from this same file and not from the default one.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = Path.GetFileName(strFilePath)
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowWordLists()
            ShowWordList()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Differs from Initiate() in two ways. It loads the default file with blnLoadSettingsOnly
    ''' False, so word lists stored in it are read too. It also takes the first-page header title
    ''' from the wizard options, written while LoadingProperties is True.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As WizardOptions)
        Try
            Dim strFilePath As String = String.Empty
            strFilePath = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            If File.Exists(strFilePath) Then
                LoadActivitySettings(strFilePath, False)
            End If
            ActivityTitle = ActivityName & " " & ActivityCount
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


    ''' <summary>
    ''' Forwards the chosen data file name straight to the display.
    ''' </summary>
    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Produces an empty worksheet: one page, grid layout and zoom, then a draw, with no cells
    ''' built.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = Workspace.AppSettings.Zoom
            DrawPage()
            Workspace.MenuUpdate()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a worksheet just loaded from file. It restores the working word list and the saved
    ''' cell text through GetActivityData instead of generating new content, then formats, lays out
    ''' and draws. ActivityIsDirty is left untouched here, unlike in Generate and Refresh.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' Starts at 1. Three increments before the data branch, four inside it and three after
            ' bring the bar to exactly 11 when words exist. With no words it stops at 7, and the
            ' assignment of 11 below fills it.
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 11
            Workspace.MyProgressBar.Value = 1

            Zoom = Workspace.AppSettings.Zoom
            IncrementProgressBar(1)

            PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()
            IncrementProgressBar(1)
            GetWorkingWordList()
            IncrementProgressBar(1)
            ' With an empty working list no cells are built, formatted or laid out, so DrawPage
            ' draws the page without rows.
            If Me.WorkingWordList.Count > 0 Then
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
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            IncrementProgressBar(1)
            Workspace.MyProgressBar.Value = 11
            Workspace.Update()
            ' Shows the full bar briefly before resetting it to zero; the Finally block resets it
            ' again and restores the cursor even when a step failed.
            Pause(200)
            Workspace.MyProgressBar.Value = 0
            Workspace.Update()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Creates fresh content. It clears all pages, refreshes and reloads the working word list,
    ''' builds one cell per word and fills the cells with GenerateActivityData. Formatting, layout
    ''' and drawing follow, and the activity is then marked dirty.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' Twelve slots, starting at 1. When words exist, eleven increments run: after
            ' Pages.Clear, AddNewPage, the two word-list steps, the four data steps, DrawPage, and
            ' twice after MenuUpdate. That ends exactly at 12; without words the bar ends at 8.
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 12
            Workspace.MyProgressBar.Value = 1
            ' Pages are cleared before AddNewPage so layout starts from a single page;
            ' ActivityLayout and AddWordBank append pages as content overflows.
            Pages.Clear()
            IncrementProgressBar(1)
            AddNewPage()
            IncrementProgressBar(1)

            UpdateWordList()
            IncrementProgressBar(1)
            LoadWorkingWordList()
            IncrementProgressBar(1)
            If Me.WorkingWordList.Count > 0 Then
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
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            IncrementProgressBar(1)
            ActivityIsDirty = True
            Workspace.MyProgressBar.Value = 12
            Workspace.Update()
            Pause(200)
            Workspace.MyProgressBar.Value = 0
            Workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the current property values to the existing cells without changing their text. It
    ''' sets up the document, recomputes sizes and layout, redraws and marks the activity dirty. The
    ''' bar goes from 1 through five increments to 6 when words exist, and stops at 4 otherwise.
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
            If Me.WorkingWordList.Count > 0 Then
                GetFormattingProperties()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            DrawPage()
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
            HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Advances the status bar and repaints the workspace so progress shows during long synchronous
    ''' steps; a value beyond the bar's Maximum raises and is reported through HandleException.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Int32)
        Try
            With Workspace
                .MyProgressBar.Value += intIncrement
                .Update()
            End With
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' ActivityMaximumWords is stored as text. A non-numeric value fails Integer.Parse and is
    ''' reported, and the function then ends without a Return, yielding the Integer default of 0.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Randomized is stored as text; only the exact string "Yes" counts as true, so "yes" or "True"
    ''' give False.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean
        Try
            If General.Randomized = "Yes" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Discards existing cells, then creates one empty cell per working word, with labels keyed
    ''' "number", "answer" and "question" added in that order and one line for the answer. The order
    ''' matters: the save loop numbers labels Label0 to Label2 by enumeration position, and
    ''' GetActivityData looks them up by that number. GetFormattingProperties also reads Labels(0)
    ''' as the number label.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim r As Int32 = 0
            ActivityDataTable.Cells.Clear()
            Dim intWordListCount As Int32 = WorkingWordList.Count
            For r = 0 To intWordListCount - 1
                Dim MyCell As New CCell
                Dim MyLabel As New CLabel
                MyCell.Labels.Add((MyLabel), "number")
                MyLabel = New CLabel
                MyCell.Labels.Add((MyLabel), "answer")
                MyLabel = New CLabel
                MyCell.Labels.Add((MyLabel), "question")
                Dim MyLine As New CLine
                MyCell.Lines.Add(MyLine)
                ActivityDataTable.Cells.Add(MyCell)
            Next
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes every cell from the current settings. Answer width is measured after the chosen text
    ''' case is applied, because the case changes the rendered width. The widest answer sets one
    ''' shared answer slot, so all answer lines line up. Example with two columns on a 700-unit work
    ''' area: cell width is 330. A widest answer of 80 with "Large" gives a slot of 96 and an answer
    ''' label of 101. With a 20-unit number label, the question gets 330 - 20 - 96 - 10 = 204.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try
            Dim c As Int32 = 0

            Dim sngActivityTableHeight As Single = 0
            Dim sngActivityCellWidth As Single = 0
            Dim sngRowHeight As Single = 0
            Dim sngTextHeight As Single = 0
            Dim sngY As Single = 0
            Dim r As Int32 = 0
            Dim sngQuestionWidth As Single = 0
            Dim sngMaxAnswerWidth As Single

            ActivityDataTable.Width = Pages(0).WorkArea.Width
            ActivityDataTable.Left = Pages(0).WorkArea.Left
            ' Measured once from a sample string and used as the height of every number and answer
            ' label.
            sngTextHeight = GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            ' LineSpacing is text; it becomes the gap added below each question label in the row
            ' height.
            sngY = CSng(General.LineSpacing)
            ' Any value other than "1" is treated as two columns: half the width less a 20-unit
            ' gutter.
            If General.Columns = "1" Then
                sngActivityCellWidth = Pages(0).WorkArea.Width
            Else
                sngActivityCellWidth = Pages(0).WorkArea.Width / 2 - 20
            End If

            sngMaxAnswerWidth = 0
            Dim sngCurrentWidth As Single = 0
            Dim sngAnswerLineSpace As Single = 0
            Dim Cell As CCell
            For Each Cell In ActivityDataTable.Cells
                Dim Label As CLabel = Cell.Labels("answer")
                Label.Font = General.MyActivityFont
                Label.Text = GetTextCase(Label.OriginalTextCase, General.ActivityTextCase)
                sngCurrentWidth = GetStringWidth(Label.Text, Label.Font)
                If sngMaxAnswerWidth < sngCurrentWidth Then
                    sngMaxAnswerWidth = sngCurrentWidth
                End If
            Next
            ' The slot widens the widest answer by 20% or 40%. A WordSpace outside these three
            ' strings leaves the slot at 0, so answer labels get only the 5-unit padding.
            Select Case AnswerLines.WordSpace
                Case "Regular"
                    sngAnswerLineSpace = sngMaxAnswerWidth
                Case "Large"
                    sngAnswerLineSpace = sngMaxAnswerWidth * 1.2
                Case "X-Large"
                    sngAnswerLineSpace = sngMaxAnswerWidth * 1.4
            End Select

            For Each Cell In ActivityDataTable.Cells
                Cell.Width = sngActivityCellWidth
                Dim Label As CLabel = Cell.Labels("number")
                Label.DrawInRectangle = False
                Label.FontColor = General.MyActivityTextColor
                Label.Font = General.MyActivityFont
                Label.Width = GetStringWidth(Label.Text, Label.Font)
                Label.Height = sngTextHeight
                Label = Cell.Labels("answer")
                Label.DrawInRectangle = False
                Label.Answer = True
                Label.FontColor = General.MyAnswerColor
                Label.Width = sngAnswerLineSpace + 5
                Label.Height = sngTextHeight

                Label = Cell.Labels("question")
                Label.DrawInRectangle = True
                Label.FontColor = General.MyActivityTextColor
                Label.Font = General.MyActivityFont
                ' The question takes what remains after the number label, the answer slot and a
                ' 10-unit gap; CInt rounds the result to whole units.
                Label.Width = CInt(Cell.Width - Cell.Labels(0).Width - sngAnswerLineSpace - 10)
                ' GetLabelHeight measures the clue at this width, so a narrower column can give
                ' taller rows; 4 units of padding are added.
                Label.Height = GetLabelHeight(Label) + 4
                Dim MyLine As CLine = Cell.Lines(0)
                MyLine.Width = CSng(AnswerLines.AnswerLineWidth)
                MyLine.Color = AnswerLines.MyAnswerlineColor
                ' Row height follows the question label alone, the only label whose height is
                ' measured per cell.
                Cell.Height = Label.Height + sngY
                sngActivityTableHeight += Cell.Height
            Next

            ' Sum of all rows as if stacked in one column; ActivityLayout later sets each page
            ' table's height from its own columns.
            ActivityDataTable.Height = sngActivityTableHeight

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Distributes the sized cells over pages and columns, then sets horizontal positions and adds
    ''' the word bank. Cells flow top to bottom. A column ends when the next cell would not fit in
    ''' the remaining height, or when EvenDistribution's per-column count is reached. Only the first
    ''' of two columns can hand over to the second; otherwise a new page is added. Each page table's
    ''' height is finally shrunk to its tallest column, so AddWordBank knows how much space is used.
    ''' </summary>
    Private Sub ActivityLayout()
        Try

            Dim x As Int32 = 0
            Dim sngActivityHeight As Single = 0
            Dim sngDrawingY As Single = 0
            Dim y As Int32 = 0
            Dim sngSpaceLeft As Single = 0
            Dim c As Int32 = 0
            Dim c1 As Int32 = 0
            Dim a As Int32 = 0
            Dim r As Int32 = 0
            Dim DistCount As Int32 = 0
            Dim DistPerColumn As Int32
            Dim sngNumberWidth As Single = 0
            Dim intWordListCount As Int32 = 0


            ActivityPageTables.Clear()
            ' Columns is text; any value CInt turns into something other than 1 is laid out as two
            ' half-width columns.
            c1 = CInt(General.Columns)
            Dim MyTable As New CTable
            MyTable.Height = Pages(0).WorkArea.Height
            MyTable.Width = Pages(0).WorkArea.Width
            MyTable.Left = Pages(0).WorkArea.Left
            MyTable.Top = Pages(0).WorkArea.Top
            If c1 = 1 Then
                Dim MyColumn As New CColumn
                MyColumn.Left = MyTable.Left
                MyColumn.Width = MyTable.Width
                MyTable.Columns.Add(MyColumn)
            Else
                Dim MyColumn As New CColumn
                MyColumn.Left = MyTable.Left
                MyColumn.Width = MyTable.Width / 2
                MyTable.Columns.Add(MyColumn)
                MyColumn = New CColumn
                MyColumn.Left = MyTable.Left + MyTable.Width / 2
                MyColumn.Width = MyTable.Width / 2
                MyTable.Columns.Add(MyColumn)
            End If
            ActivityPageTables.Add(MyTable)
            intWordListCount = ActivityDataTable.Cells.Count
            sngActivityHeight = MyTable.Height
            sngDrawingY = MyTable.Top
            ' Per-column count for the first page; after a page break it is recomputed from the
            ' cells not yet placed.
            DistPerColumn = EvenDistribution(intWordListCount, c1)
            c = 0
            a = 0
            x = 0
            y = 0
            For Each MyCell As CCell In ActivityDataTable.Cells
                '' check if there is not enough space
                If sngActivityHeight < MyCell.Height Then
                    If x = 0 And c1 = 2 Then '' if first column and two columns
                        '' start second column 
                        x = 1
                        sngDrawingY = MyTable.Top
                        sngActivityHeight = MyTable.Height
                    Else
                        '' start new page 
                        Dim tbltemp As CTable = AddNewPage()
                        ' The new page's table copies the geometry of the table AddNewPage returns
                        ' and gets the same column setup as the first page.
                        MyTable = New CTable
                        MyTable.Width = tbltemp.Width
                        MyTable.Left = tbltemp.Left
                        MyTable.Top = tbltemp.Top
                        MyTable.Height = tbltemp.Height
                        If c1 = 1 Then
                            Dim MyColumn As New CColumn
                            MyColumn.Left = MyTable.Left
                            MyColumn.Width = MyTable.Width
                            MyTable.Columns.Add(MyColumn)
                        Else
                            Dim MyColumn As New CColumn
                            MyColumn.Left = MyTable.Left
                            MyColumn.Width = MyTable.Width / 2
                            MyTable.Columns.Add(MyColumn)
                            MyColumn = New CColumn
                            MyColumn.Left = MyTable.Left + MyTable.Width / 2
                            MyColumn.Width = MyTable.Width / 2
                            MyTable.Columns.Add(MyColumn)
                        End If
                        sngDrawingY = MyTable.Top
                        sngActivityHeight = MyTable.Height
                        ActivityPageTables.Add(MyTable)
                        x = 0
                        ' r counts the cells already placed. So with 30 cells and 18 placed on
                        ' page one, the remaining 12 are split again over the new page's columns.
                        DistCount = intWordListCount - r
                        DistPerColumn = EvenDistribution(DistCount, c1)
                        y = 0
                    End If
                End If
                ' All three labels share the row's top. The answer line sits at the bottom of the
                ' answer label, one text height below the top.
                MyCell.Top = sngDrawingY
                MyCell.Labels("number").Top = sngDrawingY
                MyCell.Labels("question").Top = sngDrawingY
                MyCell.Labels("answer").Top = sngDrawingY
                MyCell.Lines(0).Y1 = MyCell.Top + MyCell.Labels("answer").Height
                MyCell.Lines(0).Y2 = MyCell.Top + MyCell.Labels("answer").Height
                ' x selects column 0 or 1 of the current page's table; column heights accumulate
                ' for the later shrink.
                MyTable.Columns(x).Cells.Add(MyCell)
                sngDrawingY = MyCell.Top + MyCell.Height
                MyTable.Columns(x).Height += MyCell.Height
                sngActivityHeight = sngActivityHeight - MyCell.Height
                r += 1
                y += 1
                ' Once the planned count for the first column is placed, the second column starts
                ' at the top even if space remains below, which balances the columns. With one
                ' column this count has no effect, and only the height test breaks the flow.
                If y = DistPerColumn Then
                    If x = 0 And c1 = 2 Then
                        x = 1
                        sngDrawingY = MyTable.Top
                        sngActivityHeight = MyTable.Height
                    End If
                End If
            Next
            ' Table height becomes the tallest column rather than the full work area, so the space
            ' left below can be measured for the word bank.
            For Each MyTable In ActivityPageTables
                Dim sngMaxHeight As Single = 0
                For Each MyColumn As CColumn In MyTable.Columns
                    If MyColumn.Height > sngMaxHeight Then
                        sngMaxHeight = MyColumn.Height
                    End If
                Next
                MyTable.Height = sngMaxHeight
            Next
            ' The number slot is as wide as the widest expected label: "100." for lists over 99
            ' words, otherwise "99.". Shorter numbers right-align within it.
            If intWordListCount > 99 Then
                sngNumberWidth = GetStringWidth("100.", General.MyActivityFont)
            Else
                sngNumberWidth = GetStringWidth("99.", General.MyActivityFont)
            End If

            For Each MyTable In ActivityPageTables
                For Each MyColumn As CColumn In MyTable.Columns
                    For Each MyCell As CCell In MyColumn.Cells
                        If MyColumn.Index = 0 Then
                            MyCell.Left = MyColumn.Left
                        Else
                            MyCell.Left = MyColumn.Left + 20
                        End If
                        MyCell.Left = MyColumn.Left
                        ' Right-aligns the number in the slot: for a slot 18 wide and "5."
                        ' measuring 12, the label starts 6 units into the cell. The answer starts
                        ' 5 units after the number, and the question starts 10 units after the
                        ' answer label, matching the widths reserved in GetFormattingProperties.
                        ' The line spans exactly the answer label.
                        MyCell.Labels("number").Left = MyCell.Left + sngNumberWidth - MyCell.Labels("number").Width
                        MyCell.Labels("answer").Left = MyCell.Labels("number").Left + MyCell.Labels("number").Width + 5
                        MyCell.Labels("question").Left = MyCell.Labels("answer").Left + MyCell.Labels("answer").Width + 10
                        MyCell.Lines(0).X1 = MyCell.Labels("answer").Left
                        MyCell.Lines(0).X2 = MyCell.Labels("answer").Left + MyCell.Labels("answer").Width

                    Next MyCell
                Next MyColumn
            Next MyTable

            ' WordBankVisible is text; only "Yes" shows and builds the bank, and any other value
            ' hides it without rebuilding.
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
    ''' Places the word bank on the last page, 10 units below the last page table. The bank reports
    ''' the space it needs for the work-area width and current settings. If that exceeds the
    ''' work-area height minus the used table height, a new page is added and the bank starts 10
    ''' units below its top. Example: a height of 900 with 600 used leaves 300, so a bank needing
    ''' 350 goes to a new page.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intpageno As Int32 = 0
            Dim sngLeft As Single = 0
            Dim sngWidth As Single = 0
            Dim sngY As Single = 0
            Dim sngNeededSpace As Single = 0
            Dim sngHeight As Single = 0
            Dim sngUsedSpace As Single = 0
            Dim sngGap As Single = 0

            intpageno = Pages.Count - 1
            Dim MyTable As CTable = Pages(intpageno).WorkArea
            sngLeft = MyTable.Left
            sngWidth = MyTable.Width
            ' GetRequiredSpace gets the same list, text case, font and column count as Build
            ' below, so the measured height matches what is built.
            sngNeededSpace = MyWordBank.GetRequiredSpace(MyTable.Width, WorkingWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, WordBank.WordBankColumns)
            sngHeight = MyTable.Height

            sngUsedSpace = ActivityPageTables(ActivityPageTables.Count - 1).Height
            sngY = ActivityPageTables(ActivityPageTables.Count - 1).Top + sngUsedSpace + 10
            sngGap = sngHeight - sngUsedSpace

            If sngNeededSpace > sngGap Then
                MyTable = AddNewPage()
                intpageno = Pages.Count - 1
                sngY = MyTable.Top + 10
            End If
            MyWordBank.Build(sngLeft, sngWidth, sngY, WorkingWordList, intpageno, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, WordBank.WordBankColumns, WordBank.MyWordBankColor, WordBank.WordBankNumbered)
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

#Region "Data Generation Methods"

    ''' <summary>
    ''' Fills the empty cells with fresh content. The working list's word and clue pairs are copied
    ''' into a cleared ActiveWordList. Cell r then gets the number "r+1.", the word as answer and
    ''' the clue as question. The word is also kept as OriginalTextCase, so GetFormattingProperties
    ''' can re-case it from that value on every pass. Cells and words are matched by position, so
    ''' the working list order decides the numbering.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try
            Dim r As Int32 = 0
            Dim rn As New CRandomGenerator
            Dim MyDataOrder As New CDataCollection
            ActiveWordList.Clear()
            For r = 0 To WorkingWordList.Count - 1
                Dim wl As New CWordItem
                wl.Word = WorkingWordList.Item(r).Word
                wl.Clue = WorkingWordList.Item(r).Clue
                ActiveWordList.Add(wl)
            Next r

            r = 0
            For Each cell As CCell In ActivityDataTable.Cells
                cell.Labels("number").Text = r + 1 & "."
                cell.Labels("answer").Text = ActiveWordList.Item(r).Word
                cell.Labels("answer").OriginalTextCase = ActiveWordList.Item(r).Word
                cell.Labels("question").Text = ActiveWordList.Item(r).Clue
                r += 1
                ' Stops when the words run out, so ActiveWordList is never indexed past its end
                ' even if there are more cells than words.
                If r = ActiveWordList.Count Then
                    Exit For
                End If
            Next cell
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub


#End Region

#Region "Loading Methods"

    ''' <summary>
    ''' Reads an activity XML file. Common settings load first. Then every Name/Type/Value triple
    ''' under ActivitySettings, nested up to three levels below each entry, is collected into one
    ''' flat list, so a setting is matched by name alone whatever group it was saved under. Unless
    ''' blnLoadSettingsOnly is set, the full word list, its source path and the active word list are
    ''' read as well. A file XPathDocument cannot open or parse ends the method quietly.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            LoadCommonActivitySettings(strFilePath)

            Dim MyDataCollectionA As New CDataCollection
            Dim MyDataCollectionB As New CDataCollection
            Dim MyDataCollectionC As New CDataCollection
            Dim doc As XPathDocument
            Dim objNavigator As XPathNavigator
            Dim objIterator_A As XPathNodeIterator
            Dim objIterator_B As XPathNodeIterator
            Dim objIterator_C As XPathNodeIterator
            Dim objIterator_D As XPathNodeIterator
            Dim objIterator_E As XPathNodeIterator
            Dim MyData As CDataItem
            Try
                doc = New XPathDocument(strFilePath)
            Catch
                Exit Sub
            End Try

            objNavigator = doc.CreateNavigator()
            objIterator_A = objNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_C.MoveNext()
                    Dim strC = objIterator_C.Current.Name
                    Select Case strC
                        Case "Name"
                            ' A Name element starts a new item, Type fills it in, and Value
                            ' completes it and adds it to the list. Each triple must therefore
                            ' appear in this order within its parent, and the same pattern repeats
                            ' at every nesting level.
                            MyData = New CDataItem
                            MyData.ItemA = objIterator_C.Current.Value
                        Case "Type"
                            MyData.ItemB = objIterator_C.Current.Value
                        Case "Value"
                            MyData.ItemC = objIterator_C.Current.Value
                            MyDataCollectionA.Add(MyData)
                    End Select
                    objIterator_D = objIterator_C.Current.SelectChildren(XPathNodeType.Element)
                    While objIterator_D.MoveNext()
                        Dim strD As String = objIterator_D.Current.Name
                        Select Case strD
                            Case "Name"
                                MyData = New CDataItem
                                MyData.ItemA = objIterator_D.Current.Value
                            Case "Type"
                                MyData.ItemB = objIterator_D.Current.Value
                            Case "Value"
                                MyData.ItemC = objIterator_D.Current.Value
                                MyDataCollectionA.Add(MyData)
                        End Select
                        objIterator_E = objIterator_D.Current.SelectChildren(XPathNodeType.Element)
                        While objIterator_E.MoveNext()
                            Dim strE As String = objIterator_E.Current.Name
                            Select Case strE
                                Case "Name"
                                    MyData = New CDataItem
                                    MyData.ItemA = objIterator_E.Current.Value
                                Case "Type"
                                    MyData.ItemB = objIterator_E.Current.Value
                                Case "Value"
                                    MyData.ItemC = objIterator_E.Current.Value
                                    MyDataCollectionA.Add(MyData)
                            End Select
                        End While 'E
                    End While
                End While

            End While

            ' The assignments below run with LoadingProperties raised, and it is lowered after the
            ' loop. Each assignment has its own empty Try, so a stored value that fails is skipped
            ' and the remaining settings still load.
            LoadingProperties = True
            For Each MyData In MyDataCollectionA
                Select Case MyData.ItemA

                    Case "ActivityTextColor"
                        Try
                            ' Color and font settings pass through GetShortColorString or
                            ' GetShortFontString before assignment; all other settings are
                            ' assigned as stored text.
                            General.ActivityTextColor = GetShortColorString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = GetShortFontString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordSpace"
                        Try
                            AnswerLines.WordSpace = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = GetShortColorString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "Columns"
                        Try
                            General.Columns = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Randomized"
                        Try
                            General.Randomized = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = GetShortColorString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = GetShortFontString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = GetShortColorString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = GetShortColorString(MyData.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = MyData.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = MyData.ItemC
                        Catch ex As Exception
                        End Try


                End Select
            Next
            LoadingProperties = False
            If blnLoadSettingsOnly Then
                Exit Sub
            End If

            ' Each Item child becomes one CWordItem appended to WordList. Boolean.Parse expects
            ' "True" or "False", the form Boolean.ToString writes on save; a value it rejects ends
            ' the rest of the load through the outer handler.
            objIterator_A = objNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            Dim WordItem As CWordItem
            While objIterator_B.MoveNext()
                WordItem = New CWordItem
                objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_C.MoveNext()
                    Dim strC = objIterator_C.Current.Name
                    Select Case strC
                        Case "Word"
                            WordItem.Word = objIterator_C.Current.Value
                        Case "Clue"
                            WordItem.Clue = objIterator_C.Current.Value
                        Case "Selected"
                            WordItem.Selected = Boolean.Parse(objIterator_C.Current.Value)
                        Case "Active"
                            WordItem.Active = Boolean.Parse(objIterator_C.Current.Value)
                        Case "Placed"
                            WordItem.Placed = Boolean.Parse(objIterator_C.Current.Value)
                        Case "WordNumber"
                            WordItem.WordNumber = CInt(objIterator_C.Current.Value)
                    End Select
                End While
                WordList.Add(WordItem)
            End While

            ' Only a FilePath child is read; its value replaces WordListFilePath.
            objIterator_A = objNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                Dim strB As String = objIterator_B.Current.Name
                Select Case strB
                    Case "FilePath"
                        WordListFilePath = objIterator_B.Current.Value
                End Select
            End While

            ' Restores only the word and clue of each active item, appending to ActiveWordList
            ' without clearing it first.
            objIterator_A = objNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                WordItem = New CWordItem
                objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_C.MoveNext()
                    Dim strC As String = objIterator_C.Current.Name
                    Select Case strC
                        Case "Word"
                            WordItem.Word = objIterator_C.Current.Value
                        Case "Clue"
                            WordItem.Clue = objIterator_C.Current.Value
                    End Select
                End While
                ActiveWordList.Add(WordItem)
            End While
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores saved cell text into the cells BuildActivityDataTable has just created. It reads
    ''' ActivityFilePath or, when that is empty, the default file. Element names carry the indexes:
    ''' "Cell12" minus its four-letter prefix gives cell 12, and "Label2" minus five letters gives
    ''' label 2, mirroring the names SaveSpecificProperties writes. A saved cell index beyond the
    ''' current cell count raises and is reported.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim strFilePath As String
            Dim doc As XPathDocument
            Dim objNavigator As XPathNavigator
            Dim strNameNumber As String
            Dim i1 As Int32
            Dim objIterator_A As XPathNodeIterator
            Dim objIterator_B As XPathNodeIterator
            Dim objIterator_C As XPathNodeIterator


            Dim MyCell As CCell
            Dim MyLabel As CLabel

            If Me.ActivityFilePath = String.Empty Then
                strFilePath = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strFilePath = Me.ActivityFilePath
            End If

            ' When the file is missing or cannot be parsed, the cells keep the empty labels from
            ' BuildActivityDataTable.
            If File.Exists(strFilePath) Then
                Try
                    doc = New XPathDocument(strFilePath)
                Catch
                    Exit Sub
                End Try


                objNavigator = doc.CreateNavigator()
                objIterator_A = objNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                objIterator_A.MoveNext()
                objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_B.MoveNext()
                    strNameNumber = objIterator_B.Current.Name.ToString
                    MyCell = ActivityDataTable.Cells(CInt(strNameNumber.Substring(4)))

                    objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                    While objIterator_C.MoveNext()
                        strNameNumber = objIterator_C.Current.Name.ToString
                        MyLabel = MyCell.Labels(CInt(strNameNumber.Substring(5)))
                        Dim objIterator_D As XPathNodeIterator = objIterator_C.Current.SelectChildren(XPathNodeType.Element)
                        While objIterator_D.MoveNext()
                            Dim strD As String = objIterator_D.Current.Name
                            Select Case strD
                                Case "Text"
                                    MyLabel.Text = objIterator_D.Current.Value
                                Case "Original"
                                    MyLabel.OriginalTextCase = objIterator_D.Current.Value
                                Case "State"
                                    ' State holds the label's Blank flag as written by
                                    ' Boolean.ToString; GetBooleanFromString turns it back into a
                                    ' Boolean.
                                    MyLabel.Blank = GetBooleanFromString(objIterator_D.Current.Value)
                            End Select
                        End While
                    End While
                End While

                doc = Nothing
                objNavigator = Nothing
            End If


        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

#Region "Saving Methods"

    ''' <summary>
    ''' Writes the activity XML that the loaders read. Every public property becomes a Property
    ''' element with Name and Type. The three settings groups write their members nested inside it,
    ''' Font- and Color-typed properties write no Value, and anything else writes its ToString as
    ''' Value. Unless only settings are saved, it then writes the cell text as CellN/LabelN elements
    ''' numbered by position, followed by the full word list, its file path and the active word
    ''' list.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim MyPropertyInfoArray() As PropertyInfo
            MyPropertyInfoArray = Me.GetType.GetProperties
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each MyPropertyInfo As PropertyInfo In MyPropertyInfoArray
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", MyPropertyInfo.Name)
                objXMLTextWriter.WriteElementString("Type", MyPropertyInfo.PropertyType.Name)
                Select Case MyPropertyInfo.PropertyType.Name
                    Case "Font", "Color"
                        '' skip fonts and color props in this top level
                    Case "CMatchingProperties"
                        SaveProperties(objXMLTextWriter, General)
                    Case "CAnswerLinePropertiesC"
                        SaveProperties(objXMLTextWriter, AnswerLines)
                    Case "CWordBankPropertiesA"
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", MyPropertyInfo.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            If blnSaveSettingsOnly Then
                Exit Sub
            End If

            Dim intRow As Int32 = 0
            Dim intColumn As Int32 = 0
            objXMLTextWriter.WriteStartElement("ActivityData")
            intRow = 0
            For Each MyCell As CCell In ActivityDataTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & intRow)
                intRow += 1
                intColumn = 0
                For Each MyLabel As CLabel In MyCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & intColumn)
                    objXMLTextWriter.WriteElementString("Text", MyLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", MyLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", MyLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intColumn += 1
                Next MyLabel
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            objXMLTextWriter.WriteStartElement("WordList")
            For Each MyWord As CWordItem In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", MyWord.Word)
                objXMLTextWriter.WriteElementString("Clue", MyWord.Clue)
                objXMLTextWriter.WriteElementString("Selected", MyWord.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", MyWord.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", MyWord.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", MyWord.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next MyWord
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each MyWord As CWordItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", MyWord.Word)
                objXMLTextWriter.WriteElementString("Clue", MyWord.Clue)
                objXMLTextWriter.WriteEndElement()
            Next MyWord
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' A full disk is rethrown so the caller sees it; any other error is reported here, and
            ' the method returns normally.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub

#End Region

#Region "Printing"

    ''' <summary>
    ''' Draws one page at a given zoom and scroll offset. Every model coordinate is scaled, then
    ''' shifted: a label at left 100 with zoom 1.5 and offset 20 lands at 130. The word bank is
    ''' drawn first and for every page number, including pages past the last row table, such as a
    ''' page AddWordBank added. Answer labels are skipped unless the global ShowAnswers is on, while
    ''' visible answer lines are always drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Int32, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Int32, ByVal intTopOffSet As Int32, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            Dim MyTable As CTable
            Dim MyFont As Font
            Dim MyBrush As SolidBrush
            Dim MyPen As Pen
            Dim MyRectangle As RectangleF
            Dim sngX As Single
            Dim sngY As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            Dim sngLineWidth As Single
            Dim sngX1 As Single
            Dim sngX2 As Single
            Dim sngY1 As Single
            Dim sngY2 As Single

            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)
            If intPageNumber > ActivityPageTables.Count - 1 Then
                Exit Sub
            End If
            CatchFontError()
            MyTable = ActivityPageTables(intPageNumber)
            For Each MyColumn As CColumn In MyTable.Columns
                For Each MyCell As CCell In MyColumn.Cells
                    sngX = MyCell.Left * sngZoom - intLeftOffSet
                    sngY = MyCell.Top * sngZoom - intTopOffSet
                    sngWidth = MyCell.Width * sngZoom
                    sngHeight = MyCell.Height * sngZoom
                    For Each MyLabel As CLabel In MyCell.Labels
                        If MyLabel.Answer And Not MGlobalVariables.Global.ShowAnswers Then
                            '' answers are hidden
                        Else
                            sngX = MyLabel.Left * sngZoom - intLeftOffSet
                            sngY = MyLabel.Top * sngZoom - intTopOffSet
                            sngWidth = MyLabel.Width * sngZoom
                            sngHeight = MyLabel.Height * sngZoom
                            MyRectangle = New RectangleF(sngX, sngY, sngWidth, sngHeight)
                            ' The font size scales with the zoom so text keeps its proportion to
                            ' the scaled rectangles; the font, brush and pen are created per item
                            ' and disposed right after drawing.
                            MyFont = New Font(MyLabel.Font.Name, MyLabel.Font.Size * sngZoom, MyLabel.Font.Style)
                            objStringFormat.LineAlignment = MyLabel.Format.LineAlignment
                            objStringFormat.Alignment = MyLabel.Format.Alignment
                            MyBrush = New SolidBrush(MyLabel.FontColor)
                            ' Labels with DrawInRectangle, set only for questions, are drawn into
                            ' their rectangle so they can wrap; number and answer labels are drawn
                            ' from their top-left point.
                            If MyLabel.DrawInRectangle Then
                                objGraphics.DrawString(MyLabel.Text, MyFont, MyBrush, MyRectangle, objStringFormat)
                            Else
                                objGraphics.DrawString(MyLabel.Text, MyFont, MyBrush, sngX, sngY, objStringFormat)
                            End If
                            MyFont.Dispose()
                            MyBrush.Dispose()
                        End If
                    Next MyLabel
                    For Each MyLine As CLine In MyCell.Lines
                        If MyLine.Visible Then
                            sngLineWidth = MyLine.Width * sngZoom
                            sngX1 = MyLine.X1 * sngZoom - intLeftOffSet
                            sngX2 = MyLine.X2 * sngZoom - intLeftOffSet
                            sngY1 = MyLine.Y1 * sngZoom - intTopOffSet
                            sngY2 = MyLine.Y2 * sngZoom - intTopOffSet
                            MyPen = New Pen(MyLine.Color, sngLineWidth)
                            objGraphics.DrawLine(MyPen, sngX1, sngY1, sngX2, sngY2)
                            MyPen.Dispose()
                        End If
                    Next MyLine
                Next MyCell
            Next MyColumn
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

End Class
