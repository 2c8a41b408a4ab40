' Builds and manages a multiple-choice worksheet in which each word in the working list becomes a
' numbered question: its clue, four lettered choices (the right word plus three other words from
' the list), an answer letter and an answer line. Generate makes fresh questions, GenerateFromFile
' rebuilds them from a saved file and Refresh only re-measures and re-lays out the existing ones.
' All three run in the same order: BuildActivityDataTable creates the cells, a data step fills
' them, GetFormattingProperties sizes them and ActivityLayout splits them across per-page tables
' that Draw paints. Settings and cell text round-trip through XML: SaveSpecificProperties writes
' the elements that LoadActivitySettings and GetActivityData read back.
#Region " Imports "

Imports System.Reflection
Imports System.ComponentModel
Imports System.Xml

#End Region

#Region " CMultipleChoice "

''' <summary>
''' A word-list activity shown in the property grid, with its options grouped into General, Choices
''' and Answer Lines. ActivityDataTable holds one cell per question across the whole worksheet.
''' ActivityPageTables holds the same cells regrouped by page for drawing.
''' </summary>
<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CMultipleChoiceActivity
    Inherits CWordListActivity

#Region " Member Variables "

    ''' <summary>
    ''' Passed to MExceptionHandler.HandleException by every Catch in this class, so logged errors
    ''' can be traced back to this activity.
    ''' </summary>
    Private m_strModuleName As String = "CMultipleChoiceActivity"

    ''' <summary>
    ''' Master table of question cells, one per working word, in question order.
    ''' BuildActivityDataTable fills it and ActivityLayout reads it to assign each cell to a page.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One CTable per printed page, each with a single column. ActivityLayout rebuilds it from
    ''' scratch, and Draw indexes it by page number.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Copies of the working words whose Word text has been recased for the choices.
    ''' GenerateActivityData rebuilds it, SaveSpecificProperties writes it and LoadActivitySettings
    ''' appends to it.
    ''' </summary>
    Private ActiveWordList As New CWordList

    ''' <summary>
    ''' Shared across instances and incremented once per construction, so default titles come out
    ''' numbered, such as "Multiple Choice 3" for the third activity created in the session.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

#End Region

#Region " Properties "

    Private _general As New CMultipleChoiceProperties
    ''' <summary>
    ''' PropertyOrder 0 puts this group first in the grid, ahead of Choices (1) and Answer Lines
    ''' (3).
    ''' </summary>
    <PropGridX.DisplayName("General"), PropGridX.PropertyOrder(0)> _
    Public Property General() As CMultipleChoiceProperties
        Get

            Return _general
        End Get
        Set(ByVal Value As CMultipleChoiceProperties)

            _general = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the answer line width and colour that GetFormattingProperties copies onto each cell's
    ''' line.
    ''' </summary>
    Private _answerLines As New CAnswerLineProperties
    <PropGridX.PropertyOrder(3), PropGridX.DisplayName("Answer Lines")> _
    Public Property AnswerLines() As CAnswerLineProperties
        Get

            Return _answerLines
        End Get
        Set(ByVal Value As CAnswerLineProperties)

            _answerLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the font, colour, text case and lettering case used for the choices row and the answer
    ''' letter.
    ''' </summary>
    Private _choices As New CChoicesProperties
    <PropGridX.PropertyOrder(1), PropGridX.DisplayName("Choices")> _
    Public Property Choices() As CChoicesProperties
        Get

            Return _choices
        End Get
        Set(ByVal Value As CChoicesProperties)

            _choices = Value
        End Set
    End Property

    Private _clues As New CCluesPropertiesA
    Private _wordbank As New CWordBankPropertiesA

#End Region

#Region " New "

    ''' <summary>
    ''' Wires up the property groups so that edits in the grid raise the base class's
    ''' DocumentRefresh or DocumentGenerate handlers. The subscriptions are tied to the objects held
    ''' at construction time, so an object assigned later through a setter gets no handlers from
    ''' here.
    ''' </summary>
    Public Sub New()


        Try

            ' Counted before the title is set, so Initiate and InitiateFromWizard, which append
            ' ActivityCount to the name, see this instance's own number.
            ActivityCount += 1
            ActivityName = "Multiple Choice"
            ' Shows this activity's properties in the grid as soon as it is created.
            Display.PropertyGrid.SelectedObject = Me

            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Choices.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Choices.DocumentGenerate, AddressOf DocumentGenerate

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " Initiate "

    ''' <summary>
    ''' Starts a new activity. When a default settings file exists it loads formatting only (True
    ''' skips cell data and word lists), then runs the base setup steps.
    ''' </summary>
    Public Overrides Sub Initiate()

        Try

            ' The default settings path is the lowercased activity name plus ".xml" in the
            ' application data folder, here "multiple choice.xml".
            Dim strXMLFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ActivityTitle = ActivityName & " " & ActivityCount

            If System.IO.File.Exists(strXMLFilePath) Then
                LoadActivitySettings(strXMLFilePath, True)
            End If

            ' GetNewQuotation, GetPrintSettings and ShowWordLists run whether or not a default
            ' settings file was found.
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a saved activity. The file name becomes the title, and the file is loaded in full:
    ''' settings, WordList, WordListFilePath and ActiveWordList.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)

        Try


            ' ActivityFilePath is set before loading so that GetActivityData reads cell text from
            ' this file and not from the default settings file.
            ActivityFilePath = strFilePath
            ActivityTitle = System.IO.Path.GetFileName(strFilePath)
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowWordLists()
            ShowWordList()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Like the parameterless Initiate, but it passes False, so it also pulls word lists from the
    ''' default file if one is present. It then puts the wizard's worksheet title into the
    ''' first-page header.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)

        Try

            Dim strXMLFilePath As String = String.Empty
            strXMLFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            If System.IO.File.Exists(strXMLFilePath) Then
                LoadActivitySettings(strXMLFilePath, False)
            End If

            ActivityTitle = ActivityName & " " & ActivityCount

            ' LoadingProperties is raised only around the header title assignment, the same way
            ' LoadActivitySettings wraps its property assignments.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False

            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards the choice of data file to the display.
    ''' </summary>
    Public Overrides Sub SelectDataFile(ByVal name As String)

        Display.SelectDataFile(name)

    End Sub

#End Region

#Region " Generate New "

    ''' <summary>
    ''' Shows a blank worksheet: it adds one page, lays out the grid and draws. No question cells
    ''' are built here.
    ''' </summary>
    Public Overrides Sub GenerateNew()

        Try

            Cursor.Current = Cursors.WaitCursor

            ' AddNewPage comes first because drawing and any later layout read Pages.Item(0).
            AddNewPage()

            PropertyGridLayout(Display.PropertyGrid)

            Zoom = MStart.Workspace.AppSettings.Zoom
            DrawPage()

            MStart.Workspace.MenuUpdate()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

#End Region

#Region " Generate From File "

    ''' <summary>
    ''' Rebuilds a loaded activity without drawing new random choices. GetActivityData restores the
    ''' saved cell text in place of GenerateActivityData. ActivityIsDirty is left alone because the
    ''' document still matches its file.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()

        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)

            PropertyGridLayout(Display.PropertyGrid)

            ' Page 0 must exist before GetFormattingProperties and ActivityLayout, because both
            ' read Pages.Item(0).WorkArea.
            AddNewPage()
            IncrementProgressBar(1)

            'Load the saved word list data to working word list
            GetWorkingWordList()
            IncrementProgressBar(1)

            ' With no working words, no cells are built and only an empty page is drawn.
            If WorkingWordList.Count > 0 Then
                BuildActivityDataTable()
                IncrementProgressBar(1)
                ' Must follow BuildActivityDataTable, because it writes into existing cells by
                ' index and does not create them.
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

            ' Forces the bar to full whatever path ran, so the user sees completion before it is
            ' cleared.
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()

            ' The short pause keeps the full bar visible before the reset to 0.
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

#End Region

#Region " Generate "

    ''' <summary>
    ''' Builds a fresh worksheet. It clears all pages, refreshes the word lists, builds one cell per
    ''' working word, picks new random choices, then sizes, paginates and draws. The bar runs from 1
    ''' to 12: seven fixed increments plus four when words exist reach 12.
    ''' </summary>
    Public Overrides Sub Generate()

        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            'Clear the pages
            Pages.Clear()
            IncrementProgressBar(1)

            ' After Pages.Clear this recreates page 0, which the formatting and layout steps
            ' measure against. ActivityLayout adds any further pages.
            AddNewPage()
            IncrementProgressBar(1)

            ' UpdateWordList and LoadWorkingWordList (base class) come before the count check,
            ' which reads WorkingWordList.
            UpdateWordList()
            IncrementProgressBar(1)

            LoadWorkingWordList()
            IncrementProgressBar(1)

            ' The cell count set here must match ActiveWordList's count, because
            ' GenerateActivityData fills cells by the same index k.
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

            ' Marked dirty because the choices and their order are new and not yet saved.
            ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 12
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

#End Region

#Region " Refresh "

    ''' <summary>
    ''' Re-formats and re-lays out the existing cells without touching their text, so choice order
    ''' and answers are kept. Used when only appearance changes. The bar runs from 1 to 6: three
    ''' fixed increments plus two inside the If.
    ''' </summary>
    Public Overrides Sub Refresh()

        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            ' SetupDocument (base class) runs before the count check and before anything reads
            ' Pages.Item(0).
            SetupDocument()
            IncrementProgressBar(1)
            ' Checks WorkingWordList, not the cell count. The cells must already exist from a
            ' previous Generate or GenerateFromFile for this step to have anything to size.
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

            ' Even a pure layout change marks the document unsaved.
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

#End Region

#Region " IncrementProgressBar "

    ''' <summary>
    ''' Advances the shared workspace bar and repaints the workspace straight away, so the user sees
    ''' progress during the long synchronous steps.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)

        Try

            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " GetMaximumWords "

    ''' <summary>
    ''' Parses the General group's string setting as an integer. If parsing fails, the handler runs
    ''' and the function ends without a Return, so the caller gets 0.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer

        Try

            Return Integer.Parse(General.ActivityMaximumWords)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Function

#End Region

#Region " IsRandomized "

    ''' <summary>
    ''' Randomized is stored as a string. Only the exact value "Yes" yields True; any other value,
    ''' including an empty one, gives False.
    ''' </summary>
    Public Overrides Function IsRandomized() As Boolean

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

#End Region

#Region " BuildActivityDataTable "

    ''' <summary>
    ''' Creates one empty cell per working word, each with four keyed labels and one line. Label
    ''' order matters: the save and load code address labels by position (Label0 to Label3), and
    ''' GetFormattingProperties uses Labels(0) as the number label.
    ''' </summary>
    Private Sub BuildActivityDataTable()

        Try

            Dim k As Integer = 0
            Dim intMax As Integer = 0
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objLine As CLine

            ' Clears the table first so that repeated generation does not append to the old cells.
            ActivityDataTable.Cells.Clear()

            intMax = WorkingWordList.Count
            For k = 0 To intMax - 1
                objCell = New CCell
                objLabel = New CLabel
                ' Positions 0 to 3 are number, clue, choices and answer, in that order.
                objCell.Labels.Add(objLabel, "number")
                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "clue")
                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "choices")
                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "answer")
                objLine = New CLine
                ' The single line under the answer letter, addressed later as Lines.Item(0).
                objCell.Lines.Add(objLine)
                ActivityDataTable.Cells.Add(objCell)
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " GetFormattingProperties "

    ''' <summary>
    ''' Sizes every cell from the current fonts and settings and totals their height. It assumes the
    ''' cells were built by BuildActivityDataTable and that page 0 exists. Positions are set
    ''' afterwards by ActivityLayout.
    ''' </summary>
    Public Sub GetFormattingProperties()

        Try

            Dim intMax As Integer = 0
            Dim k As Integer = 0
            Dim sngHeight As Single = 0
            Dim sngTotalHeight As Single = 0
            Dim sngNumberHeight As Single = 0
            Dim sngLineHeight As Single = 0
            Dim sngLineSpacing As Single = 0
            Dim sngNumberWidth As Single = 0
            Dim sngAnswerWidth As Single = 0


            ' The master table spans the work area of page 0. Every page is assumed to share that
            ' width.
            ActivityDataTable.Width = Pages.Item(0).WorkArea.Width
            ActivityDataTable.Left = Pages.Item(0).WorkArea.Left

            'Get the answer height
            sngNumberHeight = MUtilities.GetSingleLineStringHeight("SomeText", General.MyActivityFont)

            'Line Spacing
            sngLineSpacing = CSng(General.LineSpacing)

            'define basic widths
            sngAnswerWidth = Pages.Item(0).WorkArea.Width
            ' Fixed widths: the answer label gets sngNumberWidth + 5 = 25, and the clue and
            ' choices widths subtract this 20 plus 10 more.
            sngNumberWidth = 20


            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objLine As CLine

            For Each objCell In ActivityDataTable.Cells

                ' Every cell spans the full work-area width, since the layout uses a single
                ' column.
                objCell.Width = sngAnswerWidth

                'number
                objLabel = objCell.Labels.Item("number")
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                objLabel.Width = MUtilities.GetStringWidth(objLabel.Text, objLabel.Font)
                objLabel.Height = sngNumberHeight

                'answer
                objLabel = objCell.Labels.Item("answer")
                ' Recases the stored answer letter each time formatting runs, so a change to the
                ' lettering case takes effect on Refresh without regenerating.
                objLabel.Text = MUtilities.GetTextCase(objLabel.Text, Choices.ChoicesLetteringCase)
                objLabel.DrawInRectangle = False
                objLabel.Answer = True
                objLabel.Font = Choices.MyChoicesFont
                objLabel.FontColor = General.MyAnswerColor
                ' The answer width is fixed at 25. In ActivityLayout it also sets the length of
                ' the answer line and the offset of the number label.
                objLabel.Width = sngNumberWidth + 5
                objLabel.Height = sngNumberHeight

                'clue
                objLabel = objCell.Labels.Item("clue")
                objLabel.DrawInRectangle = True
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                ' Clue width is the cell width minus the number label width minus 20 minus 10. For
                ' a 600-wide work area and a 15-wide number, that is 600 - 15 - 20 - 10 = 555. The
                ' height is then measured for that wrapped width, plus 4.
                objLabel.Width = CInt(objCell.Width - objCell.Labels(0).Width - sngNumberWidth - 10)
                objLabel.Height = MUtilities.GetLabelHeight(CType(objLabel, CLabel)) + 4

                'choices
                objLabel = objCell.Labels.Item("choices")
                objLabel.DrawInRectangle = True
                objLabel.FontColor = Choices.MyChoicesTextColor
                objLabel.Font = Choices.MyChoicesFont
                objLabel.Width = CInt(objCell.Width - objCell.Labels(0).Width - sngNumberWidth - 10)
                ' Uses the same width as the clue, so both blocks wrap to the same right edge. The
                ' height is measured with the choices font.
                objLabel.Height = MUtilities.GetLabelHeight(CType(objLabel, CLabel)) + 4

                'line
                objLine = objCell.Lines.Item(0)
                ' The line's Width is a pen thickness taken from the settings. Its length comes
                ' from the answer label in ActivityLayout.
                objLine.Width = AnswerLines.AnswerLineWidth
                objLine.Color = AnswerLines.MyAnswerlineColor

                'cell height
                objCell.Height = objLabel.Height + objCell.Labels("clue").Height + sngLineSpacing

                ' The cell height just set stacks the choices label (objLabel still points at it)
                ' under the clue, plus line spacing. With clue 20, choices 18 and spacing 10, the
                ' cell is 48 high.
                sngTotalHeight += objCell.Height

            Next

            ' The total is the height of all questions in one column, before it is split into
            ' pages.
            ActivityDataTable.Height = sngTotalHeight

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " ActivityLayout "

    ''' <summary>
    ''' Splits the cells into pages and sets every position. It fills a one-column table per page
    ''' top-down and starts a new page when the next cell would not fit. It then shrinks each table
    ''' to its content and positions the labels left to right as answer, number, clue. Each cell
    ''' height must already be set by GetFormattingProperties.
    ''' </summary>
    Private Sub ActivityLayout()

        Try

            Dim intNumOfColumns As Integer = 0
            Dim sngAvailableWidthPerColumn As Single = 0
            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim intColumnsPerTable As Integer = 0
            Dim k As Integer = 0
            Dim m As Integer = 0
            Dim intQuestionNumber As Integer = 0
            Dim intNumberOfCells As Integer = 0
            Dim j As Integer = 0
            Dim sngQuestionNumberWidth As Single = 0
            Dim intMaxLabels As Integer = 0
            Dim intAnswerWidth As Integer = 0
            Dim sngPageBottomBound As Single = 0
            Dim sngLineSpacing As Single = 0
            Dim sngRemaining As Single = 0
            Dim sngTop As Single = 0
            Dim i As Integer = 0
            Dim objTable As CTable
            Dim objNewTable As CTable
            Dim sngColumnHeight As Single = 0


            intColumnsPerTable = 0
            sngAvailableWidthPerColumn = 0
            intQuestionNumber = 0
            intNumberOfCells = 0
            k = 0
            j = 0
            m = 0
            sngQuestionNumberWidth = 0
            intMaxLabels = 0
            intAnswerWidth = 0
            sngPageBottomBound = 0
            sngLineSpacing = 0
            sngTop = 0
            i = 0


            ' Rebuilt from scratch on every layout, so Refresh does not leave stale page tables
            ' behind.
            ActivityPageTables.Clear()

            'Add the first table for the first page
            objTable = New CTable
            ' The first table matches page 0's work area. Its height is the space available, until
            ' it is replaced by the content height further down.
            objTable.Height = Pages.Item(0).WorkArea.Height
            objTable.Width = Pages.Item(0).WorkArea.Width
            objTable.Left = Pages.Item(0).WorkArea.Left
            objTable.Top = Pages.Item(0).WorkArea.Top

            objColumn = New CColumn
            objColumn.Left = objTable.Left
            objColumn.Width = objTable.Width
            objTable.Columns.Add(objColumn)

            ActivityPageTables.Add(objTable)

            ' Used below only to choose how wide to make the question number slot.
            intNumberOfCells = ActivityDataTable.Cells.Count

            'Cycle through each cell (row) to determine and set its page breaks
            sngRemaining = objTable.Height
            ' sngRemaining tracks the space left on the current page, and sngTop tracks where the
            ' next cell goes.
            sngTop = objTable.Top

            m = 0
            i = 0
            For Each objCell In ActivityDataTable.Cells

                'If statement determines when a new page break is needed.
                If sngRemaining < objCell.Height Then
                    ' A cell is moved whole to a new page, never split. With a 700-high work area
                    ' and 48-high cells, 14 cells use 672, the remaining 28 is less than 48, and
                    ' the 15th cell starts page 2. A cell taller than a whole page still starts a
                    ' fresh page and is placed anyway.
                    objNewTable = AddNewPage()
                    objTable = New CTable
                    objTable.Width = objNewTable.Width
                    objTable.Left = objNewTable.Left
                    objTable.Top = objNewTable.Top
                    objTable.Height = objNewTable.Height
                    objColumn = New CColumn
                    objColumn.Left = objTable.Left
                    objColumn.Width = objTable.Width
                    objTable.Columns.Add(objColumn)
                    sngTop = objTable.Top
                    sngRemaining = objTable.Height
                    ActivityPageTables.Add(objTable)
                End If

                ' Answer, clue and number share the cell's top edge. Only the choices label sits
                ' lower.
                objCell.Top = sngTop
                objCell.Labels("answer").Top = sngTop
                objCell.Labels("clue").Top = sngTop
                objCell.Labels("number").Top = sngTop
                ' Choices sit directly under the clue, matching the cell height computed in
                ' GetFormattingProperties.
                objCell.Labels("choices").Top = sngTop + objCell.Labels("clue").Height
                ' The answer line is horizontal (Y1 = Y2) and sits just under the answer letter.
                objCell.Lines.Item(0).Y1 = objCell.Top + objCell.Labels("answer").Height
                objCell.Lines.Item(0).Y2 = objCell.Top + objCell.Labels("answer").Height

                'add the cell to the column
                objTable.Columns(0).Cells.Add(objCell)

                ' Cells are stacked with no gap. Line spacing is already included in each cell
                ' height.
                sngTop = objCell.Top + objCell.Height

                'Adjust the column height
                objColumn = objTable.Columns(0)
                objColumn.Height += objCell.Height

                ' This can reach zero exactly when cells fill a page, and the next cell then opens
                ' a new page.
                sngRemaining -= objCell.Height

            Next

            'Load up each page table
            For Each objTable In ActivityPageTables
                ' Each table's height becomes the tallest column's content height. With one
                ' column, that is the sum of its cell heights on that page.
                sngColumnHeight = 0
                For Each objColumn In objTable.Columns
                    If objColumn.Height > sngColumnHeight Then
                        sngColumnHeight = objColumn.Height
                    End If
                Next
                objTable.Height = sngColumnHeight
            Next

            ' The slot is sized for the widest number that can appear, either "99." or "100.".
            ' This keeps every clue on a page starting at the same x whatever its own number's
            ' width.
            If intNumberOfCells > 99 Then
                sngQuestionNumberWidth = MUtilities.GetStringWidth("100.", General.MyActivityFont)
            Else
                sngQuestionNumberWidth = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If

            'Adjust all the positions to results in left justification.
            For Each objTable In ActivityPageTables
                For Each objColumn In objTable.Columns
                    For Each objCell In objColumn.Cells

                        ' Only Left is set here. Widths were fixed by GetFormattingProperties.
                        objCell.Left = objColumn.Left
                        objCell.Left = objColumn.Left
                        objCell.Labels("answer").Left = objCell.Left
                        ' The number sits 2 past the answer slot. For a cell at left 50 with
                        ' answer width 25, it starts at 77.
                        objCell.Labels("number").Left = objCell.Left + objCell.Labels("answer").Width + 2
                        ' The clue starts 2 past the fixed number slot. With an 18-wide slot in
                        ' that example, it starts at 97.
                        objCell.Labels("clue").Left = objCell.Labels("number").Left + sngQuestionNumberWidth + 2
                        ' The line spans exactly the answer label's width, from 50 to 75 in that
                        ' example.
                        objCell.Lines.Item(0).X1 = objCell.Labels("answer").Left
                        objCell.Lines.Item(0).X2 = objCell.Labels("answer").Left + objCell.Labels("answer").Width
                        ' Choices align with the clue's left edge, so they read as a block under
                        ' it.
                        objCell.Labels("choices").Left = objCell.Labels("clue").Left

                    Next
                Next
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " GenerateActivityData "

    ''' <summary>
    ''' Fills each cell with a question. It copies and recases the working words, picks three
    ''' distractors per word from the same list, shuffles the answer among them under the first four
    ''' letters of the alphabet, and records the correct letter. Cells are matched to words by
    ''' index, so BuildActivityDataTable must have run on the same list.
    ''' </summary>
    Public Sub GenerateActivityData()

        Try

            Dim k As Integer = 0
            Dim j As Integer = 0
            Dim m As Integer = 0
            Dim x As Integer = 0
            Dim y As Integer = 0
            Dim intMax As Integer = 0
            Dim intChoices() As Integer
            Dim objCell As CCell
            Dim objRandomGenerator As CRandomGenerator
            Dim objData As CDataCollection
            Dim objWordItem As CWordItem
            Dim strWordArray() As String
            Dim strWrongWords1() As String
            Dim strWrongWords2() As String
            Dim strWrongWords3() As String
            Dim strAnswers() As String
            Dim strLetters() As String
            Dim strLetter As String
            Dim strPrefix As String
            Dim strPath As String
            Dim strChoiceTextCase As String


            k = 0
            j = 0
            m = 0
            x = 0
            y = 0

            ' One generator serves both the distractor picks and the shuffle of choice positions.
            objRandomGenerator = New CRandomGenerator
            objData = New CDataCollection


            'Make a working copy of the word list.
            ActiveWordList.Clear()
            ' Copies only Word and Clue, so recasing below does not change WorkingWordList.
            For k = 0 To WorkingWordList.Count - 1
                objWordItem = New CWordItem
                objWordItem.Word = WorkingWordList.Item(k).Word
                objWordItem.Clue = WorkingWordList.Item(k).Clue
                ActiveWordList.Add(objWordItem)
            Next

            'Change the textcase of all the items in the WordList
            For k = 0 To ActiveWordList.Count - 1
                ' Only "uppercase" and "lowercase" (any case) change the words. Any other setting
                ' keeps them as typed.
                strChoiceTextCase = Choices.ChoicesTextCase.ToLower
                Select Case strChoiceTextCase
                    Case "uppercase"
                        ActiveWordList.Item(k).Word = ActiveWordList.Item(k).Word.ToUpper
                    Case "lowercase"
                        ActiveWordList.Item(k).Word = ActiveWordList.Item(k).Word.ToLower
                    Case Else


                End Select
            Next


            'Get all the right answers.
            intMax = ActiveWordList.Count
            ' Sized to intMax + 1, one spare slot, but only indexes 0 to intMax - 1 are used.
            ReDim strWordArray(intMax)

            ReDim strWrongWords1(intMax)
            ReDim strWrongWords2(intMax)
            ReDim strWrongWords3(intMax)

            'Get the answer words.
            For k = 0 To ActiveWordList.Count - 1
                strWordArray(k) = ActiveWordList.Item(k).Word
            Next

            'Get the wrong words.
            ReDim intChoices(intMax - 1)
            ' intChoices has one slot per word. After each RandomNumbers call, only element 0 is
            ' used, as an index into ActiveWordList, so the generator must fill it with values
            ' from 0 to count - 1.
            m = 0
            For k = 0 To ActiveWordList.Count - 1

                'Load a shared wrong answer.
                m = 0
                ' Draws words until one differs from the answer. Words are compared by text, so a
                ' duplicate of the answer in the list also counts as a match.
                Do

                    'Get the choices array values from the random number generator object.
                    objRandomGenerator.RandomNumbers(intChoices)
                    strWrongWords1(k) = ActiveWordList.Item(intChoices(0)).Word
                    m += 1

                    ' Gives up after 100 draws and keeps the last pick. With a list of fewer than
                    ' four distinct words, a distractor can therefore repeat the answer or another
                    ' distractor, and generation still ends.
                    If m = 100 Then
                        Exit Do
                    End If

                Loop While strWrongWords1(k) = strWordArray(k)

                'Load string with the first wrong answer words.
                m = 0
                ' The second distractor must differ from both the answer and the first distractor,
                ' again capped at 100 tries.
                Do

                    'Get the choices array values from the random number generator object.
                    objRandomGenerator.RandomNumbers(intChoices)
                    strWrongWords2(k) = ActiveWordList.Item(intChoices(0)).Word
                    m += 1

                    If m = 100 Then
                        Exit Do
                    End If

                Loop Until (strWrongWords2(k) <> strWordArray(k)) And (strWrongWords2(k) <> strWrongWords1(k))

                'Load string with the second wrong answer words.
                m = 0
                ' The third distractor must differ from the answer and both earlier distractors.
                Do

                    'Get the choices array values from the random number generator object.
                    objRandomGenerator.RandomNumbers(intChoices)
                    strWrongWords3(k) = ActiveWordList.Item(intChoices(0)).Word
                    m += 1

                    If m = 100 Then
                        Exit Do
                    End If

                Loop Until (strWrongWords3(k) <> strWordArray(k)) And (strWrongWords3(k) <> strWrongWords1(k)) And (strWrongWords3(k) <> strWrongWords2(k))

            Next

            'Load the letterings array.
            ReDim strLetters(4)
            ' Only elements 0 to 3 of strLetters are filled, one per choice.
            ReDim strAnswers(intMax)

            'Load the letterings string.
            strLetter = String.Empty

            ' Takes the first four characters of the configured alphabet, so that setting must
            ' hold at least four characters.
            If Choices.ChoicesLetteringCase.ToLower = "uppercase" Then
                strLetter = MStart.Workspace.AppSettings.Alphabet.ToUpper.Substring(0, 4)
            Else
                strLetter = MStart.Workspace.AppSettings.Alphabet.ToLower.Substring(0, 4)
            End If

            'Combine the answer and the wrong answers into an array unique to each row,
            'and combine that into a string with letterings.
            Dim strRow() As String
            ReDim strRow(intMax)
            ' Resized to four slots and reused as the shuffle. intChoices(x) names which word goes
            ' at letter position x: 0 is the answer and 1 to 3 are the distractors.
            ReDim intChoices(3)

            x = 0
            strPrefix = String.Empty

            ' Each row gets its own random order. For example, intChoices = {2, 0, 3, 1} yields
            ' "A. second   B. answer   C. third   D. first", and the answer letter is B.
            For k = 0 To ActiveWordList.Count - 1

                'Randomly distribute answers and wrong answers in the array.
                objRandomGenerator.RandomNumbers(intChoices)

                ' Every choice after the first gets three leading spaces, so the four choices
                ' print on one line.
                x = 0
                Do
                    If x = 0 Then
                        strPrefix = ""
                    Else
                        strPrefix = "   "
                    End If

                    ' The answer letter is recorded only in the branch that places the right word.
                    Select Case intChoices(x)
                        Case 0
                            ' Each choice is written as the letter, a period, a space, then the
                            ' word.
                            strLetters(x) = strPrefix & strLetter.Substring(x, 1) & ". " & strWordArray(k)
                            strAnswers(k) = strLetter.Substring(x, 1)
                            strPath = strWordArray(k)
                        Case 1
                            strLetters(x) = strPrefix & strLetter.Substring(x, 1) & ". " & strWrongWords1(k)
                        Case 2
                            strLetters(x) = strPrefix & strLetter.Substring(x, 1) & ". " & strWrongWords2(k)
                        Case 3
                            strLetters(x) = strPrefix & strLetter.Substring(x, 1) & ". " & strWrongWords3(k)
                    End Select

                    x += 1
                Loop While x <= 3


                'Load the string with the letterings.
                strRow(k) = strLetters(0) & strLetters(1) & strLetters(2) & strLetters(3)

            Next

            'Fill the cells.
            k = 0
            ' Numbers start at 1 in cell order. OriginalTextCase keeps a copy of the row text as
            ' generated.
            For Each objCell In ActivityDataTable.Cells
                objCell.Labels("number").Text = CStr(k + 1) & "."
                objCell.Labels("answer").Text = strAnswers(k)
                objCell.Labels("choices").Text = strRow(k)
                objCell.Labels("choices").OriginalTextCase = strRow(k)
                objCell.Labels("clue").Text = ActiveWordList(k).Clue
                k += 1
                ' Stops when the words run out, so extra cells, if any, keep their earlier text.
                If k = ActiveWordList.Count Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " LoadActivitySettings "

    ''' <summary>
    ''' Loads formatting from an activity XML file and, unless blnLoadSettingsOnly is True, the
    ''' WordList, its file path and ActiveWordList as well. A file that fails to parse as XML is
    ''' silently skipped, after the common settings are read.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)

        Try

            Dim objFormatProperties As CDataItem
            Dim objData As New CDataCollection
            Dim objDataItems As New CDataCollection
            Dim objFormatProperties2 As New CDataCollection
            Dim objWordData As CDataCollection
            Dim objWordItem As CWordItem

            Dim t1, t2 As String

            ' The base class reads its shared settings from the same file before this activity's
            ' own groups are read.
            LoadCommonActivitySettings(strFilePath)

            'Load file
            Dim objXPathDocument As System.Xml.XPath.XPathDocument
            Try
                ' An unreadable or malformed file ends the method quietly here, instead of going
                ' to the outer handler.
                objXPathDocument = New System.Xml.XPath.XPathDocument(strFilePath)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim objXPathNavigator As System.Xml.XPath.XPathNavigator
            objXPathNavigator = objXPathDocument.CreateNavigator


            Dim objXPathNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator2 As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator3 As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator4 As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator5 As System.Xml.XPath.XPathNodeIterator


            'Get the item properties
            objXPathNodeIterator = objXPathNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            ' Only the first ActivitySettings element is read. Its children are the Property
            ' elements written by SaveSpecificProperties.
            objXPathNodeIterator.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)


            ' Walks three levels below each Property: the top-level Name, Type and Value, plus up
            ' to two levels of nested groups written by MUtilities.SaveProperties. Every level
            ' flattens into the one objData list.
            While objXPathNodeIterator2.MoveNext
                objXPathNodeIterator3 = objXPathNodeIterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                While objXPathNodeIterator3.MoveNext
                    Dim str1 As String = objXPathNodeIterator3.Current.Name
                    Select Case str1

                        Case "Name"
                            ' A "Name" element starts a new item, and its matching "Value" adds
                            ' the item. Name must therefore come before Type and Value in the
                            ' file, as SaveSpecificProperties writes them.
                            objFormatProperties = New CDataItem
                            objFormatProperties.ItemA = objXPathNodeIterator3.Current.Value
                        Case "Type"
                            objFormatProperties.ItemB = objXPathNodeIterator3.Current.Value
                        Case "Value"
                            objFormatProperties.ItemC = objXPathNodeIterator3.Current.Value
                            ' Font and Color properties are written with no Value, so they never
                            ' reach objData.
                            objData.Add(objFormatProperties)
                    End Select


                    ' The same Name, Type and Value pattern is repeated one level deeper for the
                    ' group properties.
                    objXPathNodeIterator4 = objXPathNodeIterator3.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)


                    While objXPathNodeIterator4.MoveNext
                        Dim s As String = objXPathNodeIterator4.Current.Name
                        Select Case s
                            Case "Name"
                                objFormatProperties = New CDataItem
                                objFormatProperties.ItemA = objXPathNodeIterator4.Current.Value
                            Case "Type"
                                objFormatProperties.ItemB = objXPathNodeIterator4.Current.Value
                            Case "Value"
                                objFormatProperties.ItemC = objXPathNodeIterator4.Current.Value
                                objData.Add(objFormatProperties)
                        End Select


                        ' This is the deepest level searched. Anything nested further is ignored.
                        objXPathNodeIterator5 = objXPathNodeIterator4.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                        While objXPathNodeIterator5.MoveNext
                            t2 = objXPathNodeIterator5.Current.Name
                            Select Case t2
                                Case "Name"

                                    objFormatProperties = New CDataItem
                                    objFormatProperties.ItemA = objXPathNodeIterator5.Current.Value
                                Case "Type"
                                    objFormatProperties.ItemB = objXPathNodeIterator5.Current.Value
                                Case "Value"
                                    objFormatProperties.ItemC = objXPathNodeIterator5.Current.Value
                                    objData.Add(objFormatProperties)
                            End Select
                        End While
                    End While
                End While
            End While

            ' All loaded values are assigned while LoadingProperties is True, and the flag is
            ' lowered afterwards.
            LoadingProperties = True

            ' Matched by property name alone, whatever its depth or group. Each assignment has its
            ' own Try, so one bad value skips only that setting. Unknown names are ignored.
            For Each objFormatProperties In objData
                Select Case objFormatProperties.ItemA
                    Case "ActivityTextColor"
                        ' Colours and fonts go through MUtilities helpers before assignment, since
                        ' they are stored as strings.
                        Try
                            General.ActivityTextColor = MUtilities.GetShortColorString(objFormatProperties.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(objFormatProperties.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objFormatProperties.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(objFormatProperties.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = objFormatProperties.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Randomized"
                        Try
                            General.Randomized = objFormatProperties.ItemC
                        Catch ex As Exception
                        End Try

                        'AnswerLine Properties
                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = MUtilities.GetShortColorString(objFormatProperties.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = objFormatProperties.ItemC
                        Catch ex As Exception

                        End Try

                        'Choices Properties
                    Case "ChoicesTextColor"
                        Try
                            Choices.ChoicesTextColor = MUtilities.GetShortColorString(objFormatProperties.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "ChoicesFont"
                        Try
                            Choices.ChoicesFont = MUtilities.GetShortFontString(objFormatProperties.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "ChoicesTextCase"
                        Try
                            Choices.ChoicesTextCase = objFormatProperties.ItemC
                        Catch ex As Exception

                        End Try
                    Case "ChoicesLetteringCase"
                        Try
                            Choices.ChoicesLetteringCase = objFormatProperties.ItemC
                        Catch ex As Exception

                        End Try
                    Case Else


                End Select
            Next

            LoadingProperties = False

            ' Stops here when only formatting is wanted, which is how Initiate uses the default
            ' settings file.
            If blnLoadSettingsOnly = True Then
                Exit Sub
            End If

            ' WordList items are appended to the base WordList and are not cleared first.
            ' Selected, Active and Placed use Boolean.Parse, so a bad value throws to the outer
            ' handler and stops the rest of the load.
            objXPathNodeIterator = objXPathNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)

            objXPathNodeIterator.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            ' One Item element becomes one CWordItem. Child elements not listed below are ignored.
            While objXPathNodeIterator2.MoveNext
                objWordItem = New CWordItem
                objXPathNodeIterator3 = objXPathNodeIterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                While objXPathNodeIterator3.MoveNext
                    Dim s5 As String = objXPathNodeIterator3.Current.Name
                    Select Case s5
                        Case "Word"
                            objWordItem.Word = objXPathNodeIterator3.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objXPathNodeIterator3.Current.Value
                        Case "Selected"
                            objWordItem.Selected = Boolean.Parse(objXPathNodeIterator3.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(objXPathNodeIterator3.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(objXPathNodeIterator3.Current.Value)
                        Case "WordNumber"
                            objWordItem.WordNumber = CInt(objXPathNodeIterator3.Current.Value)
                    End Select
                End While

                ' Each item is added even when some of its child elements are missing.
                WordList.Add(objWordItem)

            End While


            'Get the WordList filepath
            objXPathNodeIterator = objXPathNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)

            ' The last FilePath child wins if there are several.
            objXPathNodeIterator.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            While objXPathNodeIterator2.MoveNext

                t1 = objXPathNodeIterator2.Current.Name
                Select Case t1
                    Case "FilePath"
                        WordListFilePath = objXPathNodeIterator2.Current.Value
                End Select
            End While

            'Get the Active WordList
            objXPathNodeIterator = objXPathNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)

            ' ActiveWordList is appended without clearing. GenerateActivityData clears it before
            ' it is regenerated.
            objXPathNodeIterator.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            While objXPathNodeIterator2.MoveNext
                objWordItem = New CWordItem
                objXPathNodeIterator3 = objXPathNodeIterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                While objXPathNodeIterator3.MoveNext
                    Dim s6 As String = objXPathNodeIterator3.Current.Name
                    Select Case s6
                        Case "Word"
                            objWordItem.Word = objXPathNodeIterator3.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objXPathNodeIterator3.Current.Value

                    End Select
                End While

                ActiveWordList.Add(objWordItem)

            End While


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " GetActivityData "

    ''' <summary>
    ''' Restores the saved text of each cell from the ActivityData section. It uses
    ''' ActivityFilePath, or the default settings file when no path is set, and returns quietly if
    ''' the file is missing or unreadable. Cells must already exist, because they are looked up by
    ''' index.
    ''' </summary>
    Private Sub GetActivityData()

        Try

            Dim strFilePath As String
            ' An empty ActivityFilePath means no file has been opened, so the default file in the
            ' application data folder is used.
            If ActivityFilePath = String.Empty Then
                strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If

            If Not System.IO.File.Exists(strFilePath) Then
                Exit Sub
            End If


            'Load file
            Dim objXPathDocument As System.Xml.XPath.XPathDocument
            Try
                objXPathDocument = New System.Xml.XPath.XPathDocument(strFilePath)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim objXPathNavigator As System.Xml.XPath.XPathNavigator
            objXPathNavigator = objXPathDocument.CreateNavigator

            'Read in the text
            Dim objXPathNodeIterator As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator2 As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator3 As System.Xml.XPath.XPathNodeIterator
            Dim objXPathNodeIterator4 As System.Xml.XPath.XPathNodeIterator
            Dim strTemp As String
            Dim objCell As CCell
            Dim objLabel As CLabel

            'Get the data points
            objXPathNodeIterator = objXPathNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
            ' Only the first ActivityData element is read.
            objXPathNodeIterator.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            While objXPathNodeIterator2.MoveNext

                strTemp = objXPathNodeIterator2.Current.Name.ToString
                ' Strips "Cell" from names such as "Cell7" to get index 7, the index
                ' SaveSpecificProperties wrote.
                objCell = ActivityDataTable.Cells.Item(CType(strTemp.Substring(4), Integer))

                objXPathNodeIterator3 = objXPathNodeIterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                While objXPathNodeIterator3.MoveNext

                    strTemp = objXPathNodeIterator3.Current.Name.ToString
                    ' Strips "Label" from names such as "Label2" and looks up that label by
                    ' position. It relies on the same label order as when the cell was saved.
                    objLabel = objCell.Labels.Item(CType(strTemp.Substring(5), Integer))

                    objXPathNodeIterator4 = objXPathNodeIterator3.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                    While objXPathNodeIterator4.MoveNext

                        Dim s As String = objXPathNodeIterator4.Current.Name
                        Select Case s

                            ' Text, Original and State map to Text, OriginalTextCase and Blank, as
                            ' SaveSpecificProperties writes them.
                            Case "Text"
                                objLabel.Text = objXPathNodeIterator4.Current.Value
                            Case "Original"
                                objLabel.OriginalTextCase = objXPathNodeIterator4.Current.Value

                            Case "State"
                                objLabel.Blank = MUtilities.GetBooleanFromString(objXPathNodeIterator4.Current.Value)


                        End Select

                    End While

                End While

            End While

            ' The references are released before the method returns.
            objXPathDocument = Nothing
            objXPathNavigator = Nothing


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

#Region " SaveSpecificProperties "

    ''' <summary>
    ''' Writes this activity to an already-open XML writer. It writes the ActivitySettings section
    ''' and, unless blnSaveSettingsOnly is True, the cell text, WordList, WordListFilePath and
    ''' ActiveWordList. The element names and nesting here are exactly what LoadActivitySettings and
    ''' GetActivityData parse.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)

        Try

            Dim objPropertyInfo() As System.Reflection.PropertyInfo
            Dim objTextColor As Color
            Dim intCellNumber As Integer
            Dim intLabelNumber As Integer

            'Save the settings
            objPropertyInfo = Me.GetType.GetProperties
            ' Reflection lists every public property of the runtime type, so any public property
            ' added to this class or its base will also be saved here.
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            'General Properties
            For Each objProperty As PropertyInfo In objPropertyInfo

                objXMLTextWriter.WriteStartElement("Property")

                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)

                Dim s As String = objProperty.PropertyType.Name
                Select Case s
                    ' Font and Color properties get no Value element, so the loader never pairs
                    ' them with a value.
                    Case "Font", "Color"

                    ' The three property groups are written by MUtilities.SaveProperties as nested
                    ' elements, which the loader reads through its deeper iterator levels.
                    Case "CMultipleChoiceProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, General)
                    Case "CAnswerLineProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, AnswerLines)
                    Case "CChoicesProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Choices)
                    Case Else
                        ' Other properties are saved through ToString. A property whose getter
                        ' returns Nothing makes this call throw, and the outer Catch ends the
                        ' save.
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select

                objXMLTextWriter.WriteEndElement()


            Next
            objXMLTextWriter.WriteEndElement()

            ' A settings-only save stops after ActivitySettings, which is what the settings-only
            ' load expects.
            If blnSaveSettingsOnly = True Then
                Exit Sub
            End If

            'Save the activity text
            intCellNumber = 0
            intLabelNumber = 0

            ' Cells and labels are numbered by their position in each collection. GetActivityData
            ' reads the digits after "Cell" and "Label" back as indexes.
            objXMLTextWriter.WriteStartElement("ActivityData")

            intCellNumber = 0
            For Each objCell As CCell In ActivityDataTable.Cells

                ' The counter is appended before it is incremented, so the first cell is written
                ' as Cell0.
                objXMLTextWriter.WriteStartElement("Cell" & intCellNumber)
                intCellNumber += 1

                intLabelNumber = 0
                For Each objLabel As CLabel In objCell.Labels

                    ' Per label, the text, the original text and the Blank state are saved. Size
                    ' and position are not saved; they are recomputed by formatting and layout on
                    ' load.
                    objXMLTextWriter.WriteStartElement("Label" & intLabelNumber)
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLabelNumber += 1
                Next

                objXMLTextWriter.WriteEndElement()

            Next

            objXMLTextWriter.WriteEndElement()

            ' Saves every word with its flags, so reloading restores the list itself as well as
            ' the worksheet.
            objXMLTextWriter.WriteStartElement("WordList")

            For Each objWordItem As CWordItem In Me.WordList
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

            'Save the WordList filepath
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            'Save the Active WordList
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            ' Saves the recased Word and Clue copies used to build the questions.
            For Each objWordItem As CWordItem In Me.ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objWordItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' A full-disk error, matched by its message text, is rethrown so the caller sees the
            ' save fail. Any other error is reported through the handler and the method returns.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If

            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

#End Region

#Region " Draw "

    ''' <summary>
    ''' Paints one page's cells onto a Graphics. Stored coordinates are multiplied by sngZoom and
    ''' shifted by the offsets; for example, a label at left 97 with zoom 1.5 and left offset 10 is
    ''' drawn at x 135.5. Page numbers start at 0, and a page with no table draws nothing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, _
                              ByVal objGraphics As Graphics, _
                              ByVal intLeftOffSet As Integer, _
                              ByVal intTopOffSet As Integer, _
                              ByVal sngZoom As Single, _
                              ByVal objStringFormat As StringFormat)


        Try

            ' Page numbers past the laid-out tables are ignored, for example when the display has
            ' more pages than this activity uses.
            If intPageNumber > ActivityPageTables.Count - 1 Then
                Exit Sub
            End If

            MUtilities.CatchFontError()

            Dim objTable As CTable
            Dim objColumn As CColumn
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objLine As CLine
            Dim objFont As Font
            Dim sngWidth As Single
            Dim sngHeight As Single
            Dim sngX As Single
            Dim sngY As Single
            Dim sngX1 As Single
            Dim sngX2 As Single
            Dim sngY1 As Single
            Dim sngY2 As Single

            ' Each page's cells live in their own table, so only this page's cells are visited.
            objTable = ActivityPageTables.Item(intPageNumber)

            'Draw cells
            For Each objColumn In objTable.Columns
                For Each objCell In objColumn.Cells

                    sngX = (objCell.Left * sngZoom) - intLeftOffSet
                    sngY = (objCell.Top * sngZoom) - intTopOffSet
                    sngWidth = (objCell.Width * sngZoom)
                    sngHeight = (objCell.Height * sngZoom)

                    For Each objLabel In objCell.Labels

                        ' Labels marked Answer (the answer letter) are hidden unless the global
                        ' ShowAnswers flag is on.
                        If objLabel.Answer = True And MGlobalVariables.Global.ShowAnswers = False Then
                            Continue For
                        End If

                        ' These per-label values replace the cell-level ones computed just above.
                        sngX = (objLabel.Left * sngZoom) - intLeftOffSet
                        sngY = (objLabel.Top * sngZoom) - intTopOffSet

                        sngWidth = (objLabel.Width * sngZoom)
                        sngHeight = (objLabel.Height * sngZoom)
                        Dim rctF As New RectangleF(sngX, sngY, sngWidth, sngHeight)

                        ' A scaled font is created for each label and disposed after drawing, so
                        ' text size follows the zoom.
                        objFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                        objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                        objStringFormat.Alignment = objLabel.Format.Alignment

                        Dim myBrush As New SolidBrush(objLabel.FontColor)

                        ' Clue and choices wrap inside their measured rectangle. Number and answer
                        ' labels are drawn at a single point.
                        If objLabel.DrawInRectangle = True Then
                            objGraphics.DrawString(objLabel.Text, objFont, myBrush, rctF, objStringFormat)
                        Else
                            objGraphics.DrawString(objLabel.Text, objFont, myBrush, sngX, sngY, objStringFormat)
                        End If
                        ' The brush and font are disposed per label, since new ones are made on
                        ' each pass.
                        myBrush.Dispose()
                        objFont.Dispose()

                    Next

                    'Draw Lines.
                    For Each objLine In objCell.Lines

                        ' Only visible lines are drawn. The pen thickness scales with the zoom,
                        ' like the coordinates.
                        If objLine.Visible = True Then

                            sngWidth = objLine.Width * sngZoom
                            sngX1 = (objLine.X1 * sngZoom) - intLeftOffSet
                            sngX2 = (objLine.X2 * sngZoom) - intLeftOffSet
                            sngY1 = (objLine.Y1 * sngZoom) - intTopOffSet
                            sngY2 = (objLine.Y2 * sngZoom) - intTopOffSet
                            Dim objpen As New Pen(objLine.Color, sngWidth)
                            objGraphics.DrawLine(objpen, sngX1, sngY1, sngX2, sngY2)
                            objpen.Dispose()
                        End If

                    Next

                Next

            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

End Class

#End Region
