' Builds, lays out, saves, reloads and paints a word-shapes worksheet, where each word becomes a
' numbered row of outlined letter boxes sized by whether the letter is uppercase, ascending,
' descending or plain. Generate copies the working word list into ActiveWordList, strips
' punctuation and fills ActivityDataTable with one cell per word. GetFormattingProperties then
' sizes the labels and sets the shared height offset that ActivityLayout needs to place them in
' per-page tables and columns. ActivityLayout finishes with clues, word bank and hints, and Draw
' paints one page table at a time. Settings and data round-trip through the XML written by
' SaveSpecificProperties and read by LoadActivitySettings and GetActivityData.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports DevComponents.DotNetBar

<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> Public Class CWordShapesActivity
    Inherits CWordListActivity

#Region " Workspace Manager Code "

    ''' <summary>
    ''' Passed to every MExceptionHandler.HandleException call in this class to identify where an
    ''' error was caught.
    ''' </summary>
    Private m_strModuleName As String = "CWordShapesActivity"
    ''' <summary>
    ''' Holds one CCell per active word, in word order. Label 0 of each cell holds the "N." number
    ''' and labels 1 onward hold one letter each. The cell index is the key used when saving and
    ''' reloading (Cell0, Cell1, and so on), so the order here must match ActiveWordList.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' Holds one CTable per document page, where the table's index equals the page number Draw
    ''' receives. ActivityLayout clears and rebuilds it, adding pages when cells overflow.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' A private copy of the words in play. GenerateActivityData fills it from WorkingWordList so
    ''' that the stripped ModifiedWord can be stored without touching the caller's list, and
    ''' LoadActivitySettings refills it from a saved file.
    ''' </summary>
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' The clue block placed under the grid on the last page when the Clues group says "Yes". Its
    ''' Visible flag is also read by AddWordBank to decide where the word bank starts.
    ''' </summary>
    Public MyClues As New CClues
''' <summary>
''' The word bank drawn below the clues or the grid. AddWordBank builds it and may add a page for
''' it.
''' </summary>
Public MyWordBank as New CWordBank
    ''' <summary>
    ''' Vertical offset equal to 0.75 of the measured text height. GetFormattingProperties writes it
    ''' and ActivityLayout reads it to drop x-height and descending boxes below the cell top.
    ''' GetFormattingProperties therefore has to run before ActivityLayout on every path, which
    ''' Generate, GenerateFromFile and Refresh all do.
    ''' </summary>
    Private m_sngHeightOffset As Single = 0

    ''' <summary>
    ''' Shared by all instances and only ever incremented in New. Titles such as "Word Shapes 3"
    ''' therefore count every activity created in the process, including ones already closed.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    ''' <summary>
    ''' The five property groups below appear in the property grid in PropertyOrder 0 to 4. Each
    ''' setter swaps the whole object, but New attaches the refresh and generate handlers to the
    ''' instances created here, so an object assigned later is not wired to this activity.
    ''' </summary>
    Private _general As New CWordShapesProperties
    <PropGridX.DisplayNameAttribute("General"), _
    PropGridX.PropertyOrderAttribute(0)> _
    Public Property General() As CWordShapesProperties
        Get
            Return Me._general
        End Get
        Set(ByVal Value As CWordShapesProperties)
            Me._general = Value
        End Set
    End Property

    ''' <summary>
    ''' The Hints group. Its Hints string selects which letters ProcessHints shows in the hint
    ''' colour.
    ''' </summary>
    Private _hints As New CHintsProperties
    <PropGridX.DisplayNameAttribute("Hints"), _
    PropGridX.PropertyOrderAttribute(1)> _
    Public Property Hints() As CHintsProperties
        Get
            Return Me._hints
        End Get
        Set(ByVal Value As CHintsProperties)
            Me._hints = Value
        End Set
    End Property

    ''' <summary>
    ''' The Shape Lines group. Its colour and width become the border pen of every outlined letter
    ''' box in GetFormattingProperties.
    ''' </summary>
    Private _shapes As New CShapesProperties
    <PropGridX.DisplayNameAttribute("Shape Lines"), _
PropGridX.PropertyOrderAttribute(2)> _
    Public Property Shapes() As CShapesProperties
        Get
            Return Me._shapes
        End Get
        Set(ByVal Value As CShapesProperties)
            Me._shapes = Value
        End Set
    End Property

    ''' <summary>
    ''' The Clues group. Only a CluesVisible value of exactly "Yes" turns the clue block on, and its
    ''' font and colour are passed to MyClues.Build.
    ''' </summary>
    Private _clues As New CCluesPropertiesA
    <PropGridX.DisplayNameAttribute("Clues"), _
    PropGridX.PropertyOrderAttribute(3)> _
    Public Property Clues() As CCluesPropertiesA
        Get
            Return Me._clues
        End Get
        Set(ByVal Value As CCluesPropertiesA)
            Me._clues = Value
        End Set
    End Property

    ''' <summary>
    ''' The Word Bank group, which nests a WBBorder group with its own refresh and generate events.
    ''' New subscribes to both levels.
    ''' </summary>
    Private _wordbank As New CWordBankPropertiesA
    <PropGridX.DisplayNameAttribute("Word Bank"), _
    PropGridX.PropertyOrderAttribute(4)> _
    Public Property WordBank() As CWordBankPropertiesA
        Get
            Return Me._wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            Me._wordbank = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts the instance, names it and makes it the property grid's selection. It then routes
    ''' every property group's DocumentRefresh and DocumentGenerate events to this activity, so that
    ''' edits in the grid trigger either a relayout or a full regeneration. Any failure is reported
    ''' and construction still completes.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ActivityCount += 1
            ActivityName = "Word Shapes"
            Display.PropertyGrid.SelectedObject = Me
            AddHandler Me.General.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler Me.General.DocumentGenerate, AddressOf Me.DocumentGenerate

            AddHandler Me.Hints.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler Me.Hints.DocumentGenerate, AddressOf Me.DocumentGenerate

            AddHandler Me.Shapes.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler Me.Shapes.DocumentGenerate, AddressOf Me.DocumentGenerate

            AddHandler Me.Clues.DocumentGenerate, AddressOf Me.DocumentGenerate
            AddHandler Me.Clues.DocumentRefresh, AddressOf Me.DocumentRefresh

            AddHandler Me.WordBank.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler Me.WordBank.DocumentGenerate, AddressOf Me.DocumentGenerate
            ' The border group sits inside WordBank and raises its own events, so it is subscribed
            ' separately from its parent group.
            AddHandler Me.WordBank.WBBorder.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler Me.WordBank.WBBorder.DocumentGenerate, AddressOf Me.DocumentGenerate
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a fresh activity. If a defaults file named after the lower-cased activity name (for
    ''' example "word shapes.xml") exists in the application data folder, only its settings are
    ''' applied, because True skips the word data. The title then gets the running instance count,
    ''' and the base steps for quotation, print settings and word lists run.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            Dim strPath As String
            strPath = MStart.Workspace.ApplicationDataFolder & "\" & (ActivityName.ToLower) & ".xml"
            ActivityTitle = ActivityName & " " & CStr(ActivityCount)
            If File.Exists(strPath) Then LoadActivitySettings(strPath, True)
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Opens a saved activity. The file name becomes the title, and LoadActivitySettings is called
    ''' with False, so the word list, word-list path and ActiveWordList are read as well as the
    ''' settings. No quotation is fetched on this path.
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
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The wizard entry point. Unlike Initiate(), it loads the defaults file with False, so any
    ''' word lists stored there are read too. The wizard's title is written while LoadingProperties
    ''' is True, the same bracket LoadActivitySettings uses around its property assignments.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strPath As String = String.Empty
            strPath = MStart.Workspace.ApplicationDataFolder & "\" & (ActivityName.ToLower) & ".xml"
            If File.Exists(strPath) Then LoadActivitySettings(strPath, False)
            ActivityTitle = ActivityName & " " & CStr(ActivityCount)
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


    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Produces an empty page only. No word data, formatting or page tables are built here.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = MStart.Workspace.AppSettings.Zoom
            MyBase.DrawPage()
            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Restores the cursor in Finally, so it resets even when a step fails.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a loaded activity without regenerating it. BuildActivityDataTable makes empty cells
    ''' sized from ActiveWordList, GetActivityData fills their text from the saved ActivityData
    ''' section, and only then are formatting and layout applied. That order matters because
    ''' GetActivityData addresses cells and labels by index and needs them to exist. Unlike Generate
    ''' and Refresh, it leaves ActivityIsDirty untouched, so a freshly opened file is not marked as
    ''' changed.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' The bar has eleven steps, and each IncrementProgressBar below advances it by one.
            ' The word-data steps are skipped for an empty list, so the value is set explicitly to
            ' 11 at the end before it is cleared.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            Me.Zoom = MStart.Workspace.AppSettings.Zoom
            IncrementProgressBar(1)           'set to 2
            PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()
            IncrementProgressBar(1)           'set to 3

            GetWorkingWordList()
            IncrementProgressBar(1)           'set to 4
            ' With no words, the data, formatting and layout steps are skipped, but the page is
            ' still drawn and the menu updated.
            If WorkingWordList.Count > 0 Then
                BuildActivityDataTable()
                IncrementProgressBar(1)           'set to 5
                GetActivityData()
                IncrementProgressBar(1)           'set to 6
                GetFormattingProperties()
                IncrementProgressBar(1)           'set to 7
                ActivityLayout()
                IncrementProgressBar(1)           'set to 8
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)           'set to 9
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)           'set to 10

            IncrementProgressBar(1)           'set to 11
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            ' Holds the full bar on screen for 200 ms before resetting it to zero.
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Clears the bar and cursor whatever happened, repeating the normal-path reset in case
            ' an exception skipped it.
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Full regeneration. It clears all pages, starts one, refreshes the word list through the base
    ''' steps and rebuilds ActivityDataTable from scratch, so earlier page tables, hint choices and
    ''' loaded label text are all replaced. It marks the activity dirty because the content changed.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' Twelve steps are configured, but the increments below reach only 11, so the bar is
            ' set to 12 directly before the pause.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            ' Pages are cleared before layout because ActivityLayout measures from Pages(0) and
            ' appends any further pages after it.
            Pages.Clear()
            IncrementProgressBar(1)           'set to 2
            AddNewPage()
            IncrementProgressBar(1)           'set to 3

            UpdateWordList()
            IncrementProgressBar(1)           'set to 4
            LoadWorkingWordList()
            IncrementProgressBar(1)           'set to 5
            If WorkingWordList.Count > 0 Then
                GenerateActivityData()
                IncrementProgressBar(1)           'set to 6
                GetFormattingProperties()
                IncrementProgressBar(1)           'set to 7
                ActivityLayout()
                IncrementProgressBar(1)           'set to 8
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)           'set to 9
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)           'set to 10

            IncrementProgressBar(1)           'set to 11
            Me.ActivityIsDirty = True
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

    ''' <summary>
    ''' Re-applies formatting and layout to the existing ActivityDataTable after a setting change,
    ''' without rebuilding the words. GetFormattingProperties resets each label's text from
    ''' OriginalTextCase, and ActivityLayout rebuilds ActivityPageTables and reruns hints, so font,
    ''' spacing, column and hint changes all take effect.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            SetupDocument()
            IncrementProgressBar(1)           'set to 2
            If WorkingWordList.Count > 0 Then
                GetFormattingProperties()
                IncrementProgressBar(1)           'set to 3
                ActivityLayout()
                IncrementProgressBar(1)           'set to 4
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)           'set to 5
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)           'set to 6
            Me.ActivityIsDirty = True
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
    ''' Advances the shared progress bar and repaints the workspace so each step is visible during a
    ''' long layout. Errors here are reported rather than aborting the caller.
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
    ''' Parses the General group's string value. A non-numeric value is reported through the
    ''' handler, and the function then returns 0, the Integer default.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Only the exact, case-sensitive string "Yes" counts as randomized. On an exception the
    ''' function returns False, the Boolean default.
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

    ''' <summary>
    ''' Creates empty cells for a loaded activity, one per ActiveWordList entry, each with
    ''' Word.Length + 1 labels: label 0 for the number and one per character. For "o'clock" that is
    ''' 8 labels. GetActivityData fills the text later by indexing into these labels, so the counts
    ''' here must match those GenerateActivityData produced when the file was saved.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim intLetter As Integer
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objWordItem As CWordItem
            intLetter = 0
            For Each objWordItem In ActiveWordList

                objCell = New CCell
                For intLetter = 0 To objWordItem.Word.Length
                    objLabel = New CLabel
                    objCell.Labels.Add(objLabel)
                Next
                ActivityDataTable.Cells.Add(objCell)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes every cell and label from the activity font. Text height comes from a sample string,
    ''' and the box width is the width of "M" plus 4, so all letter boxes share one width except
    ''' uppercase boxes, which are 1.5 times wider. Text is reset from OriginalTextCase on every
    ''' call, so repeated Refresh calls start from the stored letters.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try

            Dim intCell, intLetter, intPageNumber As Integer
            Dim sngLabelLeftPosition, sngLabelTopPosition, _
            sngCellLeftPosition, sngCellTopPosition, sngLineSpacing, sngCharHeight, sngCharWidth As Single

            Dim objCell As CCell
            Dim objLabel As CLabel

            intCell = 0
            sngLabelLeftPosition = 0
            sngLabelTopPosition = 0
            sngCharHeight = 0
            sngCharWidth = 0
            intPageNumber = 0
            sngLineSpacing = 0

            ' The data table takes the first page's work-area width and left edge. The page tables
            ' built by ActivityLayout use each page's own work area instead.
            ActivityDataTable.Width = Pages(0).WorkArea.Width
            ActivityDataTable.Left = Pages(0).WorkArea.Left

            sngCharHeight = MUtilities.GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            sngCharWidth = MUtilities.GetStringWidth("M", General.MyActivityFont) + 4
            sngLineSpacing = CSng(General.LineSpacing)
            intLetter = 0
            For Each objCell In ActivityDataTable.Cells
                'SET CELL SIZE
                objCell.Height = CSng(sngCharHeight * 2.6 + sngLineSpacing)
                'SET COUNTER LABEL
                objLabel = objCell.Labels(0)
                ' As a worked example of the cell height set above, a text height of 20 and line
                ' spacing of 10 give 20 × 2.6 + 10 = 62 per row. Label 0 is keyed "number", so
                ' ProcessHints leaves it in the activity text colour.
                objLabel.Key = "number"
                objLabel.Text = objLabel.OriginalTextCase
                objLabel.DrawInRectangle = False
                objLabel.Font = General.MyActivityFont
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Width = sngCharWidth
                objLabel.Height = sngCharHeight


                ' Letters start at label 1. Each box is centred horizontally and flagged as an
                ' answer, so Draw shows it in the answer colour when answers are turned on.
                For intLetter = 1 To objCell.Labels.Count - 1
                    objLabel = objCell.Labels(intLetter)
                    objLabel.Text = objLabel.OriginalTextCase
                    objLabel.DrawInRectangle = True
                    objLabel.Format.Alignment = StringAlignment.Center
                    objLabel.Answer = True
                    objLabel.AnswerFontColor = General.MyAnswerColor
                    objLabel.Font = General.MyActivityFont
                    'RETRIEVE TYPOGRAPHY FOR LETTER
                    objLabel.Typography = GetTypography(objLabel.Text)
                    ' The offset is recomputed for every letter but always from the same text
                    ' height, so it ends as 0.75 × height; with a height of 20 it is 15.
                    m_sngHeightOffset = CSng(sngCharHeight * 0.75)
                    ' Worked example with text height 20, box width W and offset 15. "u" and "a"
                    ' boxes are 35 high with the text pushed to the bottom (Far). "d" boxes are 35
                    ' high with the text at the top (Near). Every other letter gets a 20-high box
                    ' with the text at the top. Uppercase boxes are 1.5 × W wide.
                    Select Case objLabel.Typography
                        'APPLY APPROPRIATE HEIGHTS AND ALIGNMENTS FOR UPPERCASE, DESCENDING AND ASCENDING LETTERS
                        Case "u"
                            objLabel.Height = sngCharHeight + m_sngHeightOffset
                            objLabel.Width = sngCharWidth * 1.5
                            objLabel.Format.LineAlignment = StringAlignment.Far
                        Case "d"
                            objLabel.Height = sngCharHeight + m_sngHeightOffset
                            objLabel.Width = sngCharWidth
                            objLabel.Format.LineAlignment = StringAlignment.Near
                        Case "a"

                            objLabel.Height = sngCharHeight + m_sngHeightOffset
                            objLabel.Width = sngCharWidth
                            objLabel.Format.LineAlignment = StringAlignment.Far
                        Case Else
                            objLabel.Height = sngCharHeight
                            objLabel.Width = sngCharWidth
                            objLabel.Format.LineAlignment = StringAlignment.Near
                    End Select
                    If intLetter > 0 Then
                        ' Only labels whose typography is "n" (blank or whitespace text) go
                        ' without an outline. Every other letter box gets all four borders in the
                        ' shape-line colour and width.
                        If objLabel.Typography <> "n" Then
                            objLabel.Borders.Left = True
                            objLabel.Borders.Top = True
                            objLabel.Borders.Right = True
                            objLabel.Borders.Bottom = True
                            objLabel.Borders.Color = Me.Shapes.MyShapeLineColor
                            objLabel.Borders.Width = CSng(Me.Shapes.ShapeLineWidth)
                        End If

                    End If
                Next
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Classifies one character. Any uppercase letter returns "u", and blank or whitespace text
    ''' returns "n". A lowercase character found in strAlphabetUpper returns the code at the same
    ''' index in strTypography, so the two strings must stay the same length and aligned position by
    ''' position.
    ''' </summary>
    Private Function GetTypography(ByVal strLetter As String) As String
        Try
            Dim intLetter, intOffSet As Integer
            Dim chrLetter As Char
            Dim chrArrayUpper() As Char
            Dim strAlphabetUpper, strTypography As String
            intLetter = 0
            intOffSet = 0
            ' Only the first character of strLetter is tested, which suits the single-character
            ' label text passed in.
            chrLetter = CChar(strLetter)
            strAlphabetUpper = String.Empty
            strTypography = String.Empty
            strAlphabetUpper = "aàâáãäæåbcçdeéêëèfghïiîìíjklmnñoòóôœøpqrstuùûúüvwxyzäöüß"
            strTypography = "xxxxxxxxaxxaxxxxxadaxxxxxdaaxxxxxxxxxddxxaxxxxxxxxdxxxxa"
            chrArrayUpper = strAlphabetUpper.ToCharArray
            ' The uppercase and blank tests sit inside the loop but decide on its first pass;
            ' after that the loop only does the lookup. A character listed twice resolves to its
            ' first position because of Exit Function.
            For intLetter = 0 To strAlphabetUpper.Length - 1
                If Char.IsUpper(chrLetter) Then
                    GetTypography = "u"
                    Exit Function
                End If
                If strLetter.Trim = String.Empty Then
                    GetTypography = "n"
                    Exit Function
                End If
                ' A character that is neither uppercase, blank nor listed, such as "!" or a digit,
                ' falls out of the loop and the function returns Nothing. The callers handle that
                ' through Case Else as a plain x-height box.
                If CStr(chrLetter) = strAlphabetUpper.Substring(intLetter, 1) Then
                    GetTypography = strTypography.Substring(intLetter, 1)
                    Exit Function
                End If
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Places every cell on pages and columns in three passes, then positions the labels, then adds
    ''' clues, word bank and hints. Pass one stacks one column's share of cells down a page-height
    ''' column, adding a page and page table whenever the next cell won't fit. Pass two splits each
    ''' page table into General.Columns equal columns. Pass three assigns cells to columns and pages
    ''' in order, moving only to page tables that pass one created, indexed by intRowCount.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intCell, intLetter, intColumn, intPageWorkingColumns As Integer
            Dim intColumnCount, intRemainingCells, intColumnCells, intRowCount, intTotalCells As Integer
            Dim sngCellLeftPosition, sngCellTopPosition, sngColumnHeight As Single
            Dim sngLineNumberWidth As Single
            Dim objCell As CCell
            Dim objColumn As CColumn
            Dim objLabel As CLabel
            Dim objPageTable As CTable
            Dim objPageWorkArea As CTable
            Dim strTypography As String

            intLetter = 0
            sngColumnHeight = 0
            sngCellTopPosition = 0
            intColumnCount = 0
            intRemainingCells = 0
            intColumn = 0
            intRowCount = 0
            intCell = 0

            ' Clearing first discards the tables from any earlier layout. The first table always
            ' mirrors Pages(0)'s work area.
            ActivityPageTables.Clear()
            'INITIALLY GENERATE SINGLE COLUMN TABLE TO TEST CURRENT PAGE MANAGER
            'SINGLE COLUMN TABLE WILL BE USED FROM HERE ON IF CONFIGURED COLUMN
            'COUNT = 1.  OTHERWISE NEW TABLE WILL BE CREATED FOR MULTIPLE COLUMNS
            objPageTable = New CTable
            objPageTable.Height = Pages(0).WorkArea.Height
            objPageTable.Width = Pages(0).WorkArea.Width
            objPageTable.Left = Pages(0).WorkArea.Left
            objPageTable.Top = Pages(0).WorkArea.Top
            ActivityPageTables.Add(objPageTable)

            ' Columns is a string in the General group, converted here with CInt. With 1, each
            ' page holds one column. With 2, pass three splits each page's share between a left
            ' and a right column.
            intPageWorkingColumns = CInt(General.Columns)
            intTotalCells = ActivityDataTable.Cells.Count
            ' Pass one walks only the first intColumnCells cells, the share EvenDistribution
            ' returns for all cells over the column count. Pages are therefore added according to
            ' one column's share rather than the whole list.
            intColumnCells = MUtilities.EvenDistribution(intTotalCells, intPageWorkingColumns)
            sngColumnHeight = ActivityPageTables(0).Height
            'ITERATES THROUGH EACH COLUMN IN CURRENT CELL ROW COLLECTION

            For intCell = 0 To intColumnCells - 1
                'TESTS IF COLUMN HAS SPACE FOR NEXT CELL IN CURRENT CELL ROW COLLECTION
                If sngColumnHeight < ActivityDataTable.Cells(intCell).Height Then
                    'GENERATES NEW SINGLE COLUMN TABLE IF CURRENT SPACE INSUFFICIENT
                    objPageWorkArea = AddNewPage()
                    objPageTable = New CTable
                    objPageTable.Height = objPageWorkArea.Height
                    objPageTable.Width = objPageWorkArea.Width
                    objPageTable.Left = objPageWorkArea.Left
                    objPageTable.Top = objPageWorkArea.Top
                    ActivityPageTables.Add(objPageTable)
                    ' The new page's full height becomes the space left, and the subtraction below
                    ' charges the cell that triggered the page to it.
                    sngColumnHeight = objPageTable.Height
                End If
                'DETERMINES CURRENT COLUMN HEIGHT WHEN CELL IS ADDED
                sngColumnHeight -= ActivityDataTable.Cells(intCell).Height
            Next

            For Each objPageTable In ActivityPageTables
                For intColumn = 0 To intPageWorkingColumns - 1
                    objColumn = New CColumn
                    objColumn.Top = objPageTable.Top
                    ' Each column gets an equal share of the table width. With a 600-wide table
                    ' and two columns, each is 300 wide: the first starts at the table's left and
                    ' the second 300 to the right of it.
                    objColumn.Width = objPageTable.Width / intPageWorkingColumns

                    If intColumn = 0 Then
                        objColumn.Left = objPageTable.Left
                    Else
                        objColumn.Left = objPageTable.Left + objColumn.Width
                    End If
                    objPageTable.Columns.Add(objColumn)
                Next
            Next

            intColumnCells = MUtilities.EvenDistribution(intTotalCells, intPageWorkingColumns)
            intRowCount = 0
            intColumn = 0
            intCell = 0
            objPageTable = ActivityPageTables.Item(intRowCount)
            sngCellTopPosition = objPageTable.Top
            sngColumnHeight = objPageTable.Height
            For Each objCell In ActivityDataTable.Cells
                'TEST IF COLUMN IS SUFFICIENT SPACE FOR CELL
                If sngColumnHeight < objCell.Height Then
                    'IF COLUMN HAS INSUFFICIENT SPACE, TESTS IF TWO COLUMNS AND
                    'SETS COLUMN COUNT TO TWO IF SUFFICIENT SPACE OTHERWISE GOES
                    'TO NEW PAGE AND SETS TO SINGLE COLUMN
                    If intColumn = 0 And intPageWorkingColumns = 2 Then
                        intColumn = 1
                        sngCellTopPosition = objPageTable.Top
                        sngColumnHeight = objPageTable.Height
                    Else
                        ' Moving to a new page recomputes the per-column share from the cells
                        ' still unplaced. For example, 30 cells with 12 already placed leaves 18
                        ' for EvenDistribution. intColumnCount is reset so the column-switch test
                        ' below counts from the new page.
                        intRowCount += 1
                        objPageTable = ActivityPageTables.Item(intRowCount)
                        sngCellTopPosition = objPageTable.Top
                        sngColumnHeight = objPageTable.Height
                        intColumn = 0
                        intRemainingCells = intTotalCells - intCell
                        intColumnCells = MUtilities.EvenDistribution(intRemainingCells, intPageWorkingColumns)
                        intColumnCount = 0
                    End If
                End If
                ' A column's height accumulates the heights of its cells, and the tallest column
                ' later becomes the page table's ActualHeight.
                objColumn = objPageTable.Columns(intColumn)
                objColumn.Height += objCell.Height

                ' Worked example with cell top 200, text height 20 and offset 15. "u" and "a"
                ' boxes start at 199 and grow to 36, ending at 235. Plain boxes start at 215 and
                ' end at 235. "d" boxes start at 215 and end at 250. The shared line at 235 aligns
                ' the letters while descenders hang below it. The +1 is applied on every layout,
                ' so heights stay right only because GetFormattingProperties resets them before
                ' each ActivityLayout call.
                objCell.Top = sngCellTopPosition
                For intLetter = 0 To objCell.Labels.Count - 1
                    objLabel = objCell.Labels(intLetter)
                    strTypography = objLabel.Typography
                    Select Case strTypography
                        Case "u"
                            objLabel.Top = sngCellTopPosition - 1
                            objLabel.Height += 1
                        Case "a"
                            objLabel.Top = sngCellTopPosition - 1
                            objLabel.Height += 1
                        Case "d"
                            objLabel.Top = sngCellTopPosition + m_sngHeightOffset
                        Case Else
                            objLabel.Top = sngCellTopPosition + m_sngHeightOffset
                    End Select

                Next

                objColumn.Cells.Add(objCell)
                ' The next cell starts where this one ends, so rows are packed with no gap beyond
                ' the line spacing already included in the cell height.
                sngCellTopPosition = objCell.Top + objCell.Height
                sngColumnHeight -= objCell.Height
                intCell += 1
                ' With two columns, once intColumnCells cells have filled the left column, the
                ' rest of the page's share goes into the right column from the page top, rather
                ' than the left column filling to the bottom first.
                If intPageWorkingColumns = 2 Then
                    intColumnCount += 1
                    If intColumnCount = intColumnCells Then
                        If intColumn = 0 Then
                            intColumn = 1
                            sngCellTopPosition = objPageTable.Top
                            sngColumnHeight = objPageTable.Height
                        End If
                    End If
                End If
            Next
            ' ActualHeight is the tallest column on each page. AddClues uses it to start the clue
            ' block just below the grid.
            For Each objPageTable In ActivityPageTables
                sngColumnHeight = 0
                For Each objColumn In objPageTable.Columns
                    If objColumn.Height > sngColumnHeight Then sngColumnHeight = objColumn.Height
                Next
                objPageTable.ActualHeight = sngColumnHeight
            Next
            'GET LINE NUMBER WIDTH
            If intTotalCells > 99 Then
                sngLineNumberWidth = MUtilities.GetStringWidth("100.", General.MyActivityFont)
            Else
                sngLineNumberWidth = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If

            sngCellLeftPosition = 0

            For Each objPageTable In ActivityPageTables

                For Each objColumn In objPageTable.Columns

                    ' Worked example: a cell left of 50, a number-area width of 20 and "7."
                    ' measuring 12 put label 0 at 58 and the first letter at 58 + 12 + 3 = 73.
                    ' Letters of widths 14, 14 and 21 then sit at 73, 87 and 101, touching with no
                    ' gap.
                    For Each objCell In objColumn.Cells
                        ' Cells are 15 narrower than their column, which leaves a margin before
                        ' the next column.
                        objCell.Width = objColumn.Width - 15
                        objCell.Left = objColumn.Left
                        'SET CELL LEFT POSITION
                        objCell.Labels(0).Width = MUtilities.GetStringWidth(objCell.Labels(0).Text, objCell.Labels(0).Font)
                        objCell.Labels(0).Left = objCell.Left + sngLineNumberWidth - objCell.Labels(0).Width
                        'RESET NEW LEFT POSITION FOR FIRST LETTER
                        sngCellLeftPosition = objCell.Labels(0).Left + objCell.Labels(0).Width + 3

                        For intLetter = 1 To objCell.Labels.Count - 1
                            'SET LETTER POSITIONS
                            objCell.Labels(intLetter).Left = sngCellLeftPosition
                            'SET NEW LEFT POSITION FOR NEXT LABEL IN CELL BASED ON CURRENT WIDTH
                            sngCellLeftPosition = objCell.Labels(intLetter).Left + objCell.Labels(intLetter).Width
                        Next
                    Next
                Next
            Next


            'TESTS IF CLUES ARE VISIBLE
            If Clues.CluesVisible = "Yes" Then
                ' Clues are built only after all page tables exist, because AddClues reads the
                ' last page's ActualHeight. The word bank follows because AddWordBank positions
                ' itself under the clues when they are visible.
                MyClues.Visible = True
                AddClues()
            Else
                MyClues.Visible = False
            End If
            'TESTS IF WORD BANK IS VISIBLE
            If WordBank.WordBankVisible = "Yes" Then
                MyWordBank.Visible = True
                AddWordBank()
            Else
                MyWordBank.Visible = False
            End If
            ' Hints run last, over the cells as they have been placed in ActivityPageTables.
            ProcessHints()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the clue block on the last page, in the space under that page's grid. Worked example:
    ''' a work-area top of 100, a height of 900 and a grid ActualHeight of 400 give a block starting
    ''' at 500 with 500 of height. The same page index also selects the page table, so this relies
    ''' on ActivityPageTables having one table per page at this point.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intPage As Integer = 0
            Dim sngLeft As Single = 0
            Dim sngWidth As Single = 0
            Dim sngTop As Single = 0
            Dim sngHeight As Single = 0
            intPage = Pages.Count - 1
            With Pages(intPage).WorkArea
                sngLeft = .Left
                sngWidth = .Width
                sngTop = .Top + ActivityPageTables(intPage).ActualHeight
                sngHeight = .Height - ActivityPageTables(intPage).ActualHeight
            End With
            MyClues.Build(Me, ActiveWordList, True, Clues.MyCluesFont, Clues.MyCluesColor, _
                    sngWidth, sngLeft, sngTop, sngHeight, intPage)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds where the word bank starts on the last page. It adds a page when the height remaining
    ''' there is smaller than what GetRequiredSpace reports for the current words, font, text case
    ''' and column count. On a new page the bank starts 10 below the work-area top.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intPage As Integer = 0
            Dim sngLeft As Single = 0
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0
            Dim sngAvailableGridHeight As Single = 0
            Dim sngTop As Single = 0
            Dim sngRequiredHeight As Single = 0
            Dim sngAvailableHeight As Single = 0
            intPage = Pages.Count - 1
            With Pages(intPage).WorkArea
                sngLeft = .Left
                sngWidth = .Width
                sngRequiredHeight = MyWordBank.GetRequiredSpace(.Width, WorkingWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns))
                sngAvailableGridHeight = .Height
                ' With clues visible, the bank goes 10 below the last clue table. The used height
                ' combines the grid's first-column height (only when the last page has a grid
                ' table) with the clue table's height plus 20.
                If MyClues.Visible = True Then
                    If ActivityPageTables.Count = Pages.Count Then
                        sngAvailableHeight = ActivityPageTables(ActivityPageTables.Count - 1).Columns.Item(0).Height
                    End If
                    sngAvailableHeight = sngAvailableHeight + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 20

                    sngTop = MyClues.Tables(MyClues.Tables.Count - 1).Top + MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 10
                Else
                    ' Without clues, the first column of the last page table measures the used
                    ' space, and the bank starts 10 below where that column ends.
                    sngAvailableHeight = ActivityPageTables(ActivityPageTables.Count - 1).Columns.Item(0).Height
                    sngTop = ActivityPageTables(ActivityPageTables.Count - 1).Columns.Item(0).Top + sngAvailableHeight + 10
                End If
                ' The remaining height is the work-area height minus the used height. For example,
                ' 900 − (400 + 200 + 20) = 280 when a 400-high grid column and a 200-high clue
                ' table share the page.
                sngHeight = sngAvailableGridHeight - sngAvailableHeight
            End With
            If sngRequiredHeight > sngHeight Then
                With AddNewPage()
                    intPage = Pages.Count - 1
                    sngTop = .Top + 10
                End With
            End If

            ' All formatting comes from the Word Bank group and its WBBorder subgroup. The bank is
            ' built from WorkingWordList, while the clues are built from ActiveWordList.
            MyWordBank.Build(sngLeft, sngWidth, sngTop, WorkingWordList, intPage, WordBank.WBBorder.MyWordBankBorderColor, CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor, WordBank.WordBankNumbered)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets and reapplies hints in three passes over every placed label except the "number" ones.
    ''' The first pass clears Hint and sets the font colour to white, the second marks the chosen
    ''' labels as hints, and the third gives hinted labels the hint colour. Every non-hint letter
    ''' therefore ends up white, and only hints show in colour.
    ''' </summary>
    Public Sub ProcessHints()
        Try
            Dim HintSelector As Integer
            Dim objMSTCell As CCell
            Dim objMSTColumn As CColumn
            Dim objMSTLabel As CLabel
            Dim objMSTTable As CTable
            For Each objMSTTable In Me.ActivityPageTables
                For Each objMSTColumn In objMSTTable.Columns
                    For Each objMSTCell In objMSTColumn.Cells
                        For Each objMSTLabel In objMSTCell.Labels
                            'LEAVES LINE NUMBER VISIBLE
                            If objMSTLabel.Key <> "number" Then
                                objMSTLabel.Hint = False
                                'TECHNIQUE TO APPLY VISIBLE COLOR TO ALL TEXT VERY QUICKLY
                                objMSTLabel.FontColor = System.Drawing.Color.White
                            End If
                        Next
                    Next
                Next
            Next
            ' Any value other than "No Hints" and "First Letter" goes to the interval branch, so
            ' these exact strings must match the choices the Hints group offers.
            If Hints.Hints <> "No Hints" Then
                If Hints.Hints = "First Letter" Then
                    For Each objMSTTable In Me.ActivityPageTables
                        For Each objMSTColumn In objMSTTable.Columns
                            For Each objMSTCell In objMSTColumn.Cells
                                ' First Letter marks label 1 of each cell, skipping any cell whose
                                ' first letter label is empty.
                                If objMSTCell.Labels(1).Text <> String.Empty Then objMSTCell.Labels(1).Hint = True
                            Next
                        Next
                    Next
                Else
                    Randomize()
                    Dim HintChance As Integer = 0
                    Select Case Hints.Hints
                        Case "5% Hints"
                            ' HintChance is the interval between hinted letters: 20 for 5%, 10 for
                            ' 10%, 5 for 20% and 3 for 33%.
                            HintChance = 20
                        Case "10% Hints"
                            HintChance = 10
                        Case "20% Hints"
                            HintChance = 5
                        Case "33% Hints"
                            HintChance = 3
                    End Select
                    ' Starting two below the interval makes the third non-empty letter the first
                    ' hint, then every HintChance-th letter after it. The count runs across all
                    ' cells in page and column order, not per word. With HintChance 10 the counter
                    ' goes 8→9 and 9→10, the third letter hits 10 and is hinted, the counter
                    ' restarts at 1, and the 13th and 23rd letters follow. An unlisted value
                    ' leaves HintChance at 0, which gives exactly one hint, at the third letter.
                    HintSelector = HintChance - 2
                    For Each objMSTTable In Me.ActivityPageTables
                        For Each objMSTColumn In objMSTTable.Columns
                            For Each objMSTCell In objMSTColumn.Cells
                                For Each objMSTLabel In objMSTCell.Labels
                                    If objMSTLabel.Key <> "number" Then
                                        If objMSTLabel.Text <> String.Empty Then
                                            If HintSelector = HintChance Then
                                                objMSTLabel.Hint = True
                                                HintSelector = 0
                                            End If
                                            HintSelector = HintSelector + 1
                                        End If
                                    End If
                                Next
                            Next
                        Next
                    Next
                End If
            End If

            ' Colouring runs after selection, so both hint modes share this step.
            For Each objMSTTable In Me.ActivityPageTables
                For Each objMSTColumn In objMSTTable.Columns
                    For Each objMSTCell In objMSTColumn.Cells
                        For Each objMSTLabel In objMSTCell.Labels
                            If objMSTLabel.Key <> "number" Then
                                If objMSTLabel.Hint = True Then
                                    objMSTLabel.FontColor = Hints.MyHintColor
                                End If
                            End If
                        Next
                    Next
                Next
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ActiveWordList and ActivityDataTable from WorkingWordList. Each word's ModifiedWord
    ''' is the word with hyphens, straight and curly apostrophes, periods and commas removed. Only
    ''' the ModifiedWord letters go into labels, while clues keep the original Word.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try

            Dim intChar, intRow, intColumn, intRowCount, intLetter, intMixedWord, _
                    intIsPunctuationMixed As Integer
            Dim intMixedCharacters() As Integer
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objRandomGenerator As CRandomGenerator
            Dim objRow As CRow
            Dim objWordItem As CWordItem
            Dim strPunctuation() As String
            Dim strChar() As Char
            Dim strMixedLetter, strPunctuationLetter, strWord As String

            intRow = 0
            objRandomGenerator = New CRandomGenerator
            'CREATES WORDITEM COLLECTION BASED ON CURRENT WORD LIST
            ActiveWordList.Clear()
            ActivityDataTable.Cells.Clear()
            'ADDS WORD ITEMS TO LIST BASED ON CURRENT WORD LIST (REQUIRED TO PREVENT UPDATING ORIGINAL WORD LIST)
            For intRow = 0 To WorkingWordList.Count - 1
                objWordItem = New CWordItem
                objWordItem.Word = WorkingWordList.Item(intRow).Word
                objWordItem.Clue = WorkingWordList.Item(intRow).Clue
                ActiveWordList.Add(objWordItem)
            Next
            ' For example, "o'clock" becomes "oclock" and "mother-in-law" becomes "motherinlaw".
            strChar = New Char() {"-"c, "'"c, "."c, ","c, "’"c}

            For intRow = 0 To ActiveWordList.Count - 1

                strWord = ActiveWordList.Item(intRow).Word

                ' Removes one matching character per pass until IndexOfAny finds none, so a word
                ' made only of these characters becomes empty.
                Do Until strWord.IndexOfAny(strChar) < 0
                    strWord = strWord.Remove(strWord.IndexOfAny(strChar), 1)
                Loop
                ActiveWordList.Item(intRow).ModifiedWord = strWord
            Next

            intLetter = 0

            For Each objWordItem In ActiveWordList
                objCell = New CCell
                ' Labels are counted from the original Word, so a word that lost characters keeps
                ' extra trailing labels. "o'clock" gets 8 labels, "oclock" fills labels 1–6, and
                ' label 7 is not assigned here.
                For intLetter = 0 To objWordItem.Word.Length

                    objLabel = New CLabel
                    objCell.Labels.Add(objLabel)
                Next
                ActivityDataTable.Cells.Add(objCell)
            Next
            intChar = 0
            intRow = 0
            For Each objCell In ActivityDataTable.Cells
                ' The number text is the 1-based row, so the fifth word gets "5.".
                ' OriginalTextCase is set as well because GetFormattingProperties copies it back
                ' into Text on every layout.
                objCell.Labels(0).Text = CStr(intRow + 1) & "."
                objCell.Labels(0).OriginalTextCase = CStr(intRow + 1) & "."
                strWord = ActiveWordList.Item(intRow).ModifiedWord
                For intChar = 0 To strWord.Length - 1
                    objCell.Labels(intChar + 1).Text = strWord.Substring(intChar, 1)
                    objCell.Labels(intChar + 1).OriginalTextCase = strWord.Substring(intChar, 1)
                Next
                intRow += 1
                ' This exit triggers only after the last word, since there is one cell per word.
                If intRow = ActiveWordList.Count Then Exit For

            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a saved activity or a defaults file. Settings come first: Name/Type/Value items are
    ''' gathered into a flat list from up to three nested levels under ActivitySettings, then
    ''' applied by name. When blnLoadSettingsOnly is False, the word list, word-list path and
    ''' ActiveWordList are read as well. LoadCommonActivitySettings handles the shared part before
    ''' anything here runs.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try

            LoadCommonActivitySettings(strFilePath)
            Dim objPropertyCollection As New CDataCollection, objWordListCollection As New CDataCollection, _
            objVisibleWordListCollection As New CDataCollection, objDataItem As CDataItem, objWordItem As CWordItem, _
            objXPathDocument As XPath.XPathDocument, objNavigator As XPath.XPathNavigator, _
            objXPathNodeIterator_A As XPath.XPathNodeIterator, objXPathNodeIterator_B As XPath.XPathNodeIterator, _
            objXPathNodeIterator_C As XPath.XPathNodeIterator, objXPathNodeIterator_D As XPath.XPathNodeIterator, _
            objXPathNodeIterator_E As XPath.XPathNodeIterator
            ' The reader ignores any DTD and resolves no external resources. If the file cannot be
            ' parsed, the method returns quietly and leaves the current settings as they are,
            ' although LoadCommonActivitySettings has already run.
            Try
                Dim objReaderSettings As New XmlReaderSettings
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objXPathDocument = New XPath.XPathDocument(objReader)
                End Using
            Catch ex As Exception
                Exit Sub
            End Try
            objNavigator = objXPathDocument.CreateNavigator()
            objXPathNodeIterator_A = objNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            'MOVES NODE READER OBJECT POINTER THROUGH RESULTS OF SELECTDECENDANTS METHOD
            objXPathNodeIterator_A.MoveNext()
            'CREATES NEW NODE READER FOR SELECTED NODES IN CURRENTNODE ITERATOR ABOVE
            objXPathNodeIterator_B = objXPathNodeIterator_A.Current.SelectChildren(XPath.XPathNodeType.Element)
            'LOOPS THROUGH CHILD NODES OF ROOTNODE
            Do While objXPathNodeIterator_B.MoveNext()
                objXPathNodeIterator_C = objXPathNodeIterator_B.Current.SelectChildren(XPath.XPathNodeType.Element)
                Do While objXPathNodeIterator_C.MoveNext()
                    ' A Name element starts a new item, Type and Value fill it, and Value adds it
                    ' to the list. Items therefore depend on Name, Type and Value appearing in
                    ' that order, and an item without a Value is never added.
                    Select Case objXPathNodeIterator_C.Current.Name
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = objXPathNodeIterator_C.Current.Value
                        Case "Type"
                            objDataItem.ItemB = objXPathNodeIterator_C.Current.Value
                        Case "Value"
                            objDataItem.ItemC = objXPathNodeIterator_C.Current.Value
                            objPropertyCollection.Add(objDataItem)
                    End Select
                    ' Nested property groups appear one and two levels deeper, and their items
                    ' join the same flat list. Property names must therefore be unique across
                    ' groups, because they are applied by name alone.
                    objXPathNodeIterator_D = objXPathNodeIterator_C.Current.SelectChildren(XPath.XPathNodeType.Element)
                    Do While objXPathNodeIterator_D.MoveNext()
                        Select Case objXPathNodeIterator_D.Current.Name
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = objXPathNodeIterator_D.Current.Value
                            Case "Type"
                                objDataItem.ItemB = objXPathNodeIterator_D.Current.Value
                            Case "Value"
                                objDataItem.ItemC = objXPathNodeIterator_D.Current.Value
                                objPropertyCollection.Add(objDataItem)

                        End Select

                        objXPathNodeIterator_E = objXPathNodeIterator_D.Current.SelectChildren(XPath.XPathNodeType.Element)
                        Do While objXPathNodeIterator_E.MoveNext()
                            Select Case objXPathNodeIterator_E.Current.Name
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = objXPathNodeIterator_E.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = objXPathNodeIterator_E.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = objXPathNodeIterator_E.Current.Value
                                    objPropertyCollection.Add(objDataItem)

                            End Select
                        Loop
                    Loop

                Loop
            Loop
            ' Each setting is applied in its own Try, so a bad value such as an unreadable colour
            ' is skipped without stopping the rest. Names not listed fall to Case Else and are
            ' ignored.
            LoadingProperties = True
            For Each objDataItem In objPropertyCollection
                Select Case objDataItem.ItemA
                    Case "Hints"
                        Try
                            Me.Hints.Hints = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "HintColor"
                        Try
                            ' Colour and font values pass through MUtilities.GetShortColorString
                            ' or GetShortFontString before being assigned to the string-typed
                            ' group properties.
                            Me.Hints.HintColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "ActivityTextColor"
                        Try
                            Me.General.ActivityTextColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "ActivityFont"
                        Try
                            Me.General.ActivityFont = MUtilities.GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            Me.General.ActivityMaximumWords = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "AnswerColor"
                        Try
                            Me.General.AnswerColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "Columns"
                        Try
                            Me.General.Columns = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "LineSpacing"
                        Try
                            Me.General.LineSpacing = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "Randomized"
                        Try
                            Me.General.Randomized = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "ShapeLineColor"
                        Try
                            Me.Shapes.ShapeLineColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "ShapeLineWidth"
                        Try
                            Me.Shapes.ShapeLineWidth = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "LanguageScript"
                        Try
                            Me.General.LanguageScript = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "CluesVisible"
                        Try
                            Me.Clues.CluesVisible = objDataItem.ItemC
                        Catch ex As Exception

                        End Try
                    Case "CluesColor"
                        Try
                            Me.Clues.CluesColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "CluesFont"
                        Try
                            Me.Clues.CluesFont = MUtilities.GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "WordBankFont"
                        Try
                            Me.WordBank.WordBankFont = MUtilities.GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception

                        End Try
                    Case "WordBankColor"
                        Try
                            Me.WordBank.WordBankColor = MUtilities.GetShortColorString(objDataItem.ItemC)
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
                            Me.WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(objDataItem.ItemC)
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
            ' LoadingProperties is set back to False before the settings-only return below.
            LoadingProperties = False
            If blnLoadSettingsOnly Then
                Exit Sub
            End If
            ' Word items are appended to WordList without clearing it first. Selected, Active and
            ' Placed go through Boolean.Parse and WordNumber through CInt, so a malformed value
            ' throws and ends the load at that point through the outer handler.
            objXPathNodeIterator_A = objNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            objXPathNodeIterator_A.MoveNext()
            objXPathNodeIterator_B = objXPathNodeIterator_A.Current.SelectChildren(XPath.XPathNodeType.Element)
            Do While objXPathNodeIterator_B.MoveNext()
                objWordItem = New CWordItem
                objXPathNodeIterator_C = objXPathNodeIterator_B.Current.SelectChildren(XPath.XPathNodeType.Element)
                Do While objXPathNodeIterator_C.MoveNext()
                    Select Case objXPathNodeIterator_C.Current.Name
                        Case "Word"
                            objWordItem.Word = objXPathNodeIterator_C.Current.Value

                        Case "Clue"
                            objWordItem.Clue = objXPathNodeIterator_C.Current.Value
                        Case "Selected"
                            objWordItem.Selected = Boolean.Parse(objXPathNodeIterator_C.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(objXPathNodeIterator_C.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(objXPathNodeIterator_C.Current.Value)
                        Case "WordNumber"
                            objWordItem.WordNumber = CInt(objXPathNodeIterator_C.Current.Value)
                    End Select
                Loop
                WordList.Add(objWordItem)
            Loop
            objXPathNodeIterator_A = objNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objXPathNodeIterator_A.MoveNext()
            objXPathNodeIterator_B = objXPathNodeIterator_A.Current.SelectChildren(XPath.XPathNodeType.Element)
            Do While objXPathNodeIterator_B.MoveNext()
                Select Case objXPathNodeIterator_B.Current.Name
                    Case "FilePath"
                        WordListFilePath = objXPathNodeIterator_B.Current.Value

                    Case Else
                End Select
            Loop
            ' ActiveWordList items get only Word and Clue, so ModifiedWord is not set on reload.
            ' GenerateFromFile relies on the saved label text from GetActivityData instead.
            objXPathNodeIterator_A = objNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            objXPathNodeIterator_A.MoveNext()
            objXPathNodeIterator_B = objXPathNodeIterator_A.Current.SelectChildren(XPath.XPathNodeType.Element)
            Do While objXPathNodeIterator_B.MoveNext()
                objWordItem = New CWordItem
                objXPathNodeIterator_C = objXPathNodeIterator_B.Current.SelectChildren(XPath.XPathNodeType.Element)
                Do While objXPathNodeIterator_C.MoveNext()
                    Select Case objXPathNodeIterator_C.Current.Name
                        Case "Word"
                            objWordItem.Word = objXPathNodeIterator_C.Current.Value

                        Case "Clue"
                            objWordItem.Clue = objXPathNodeIterator_C.Current.Value

                    End Select
                Loop
                ActiveWordList.Add(objWordItem)
            Loop

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the cells built by BuildActivityDataTable from the ActivityData section, reading the
    ''' activity's own file or, when none is set, the defaults file. Element names carry the
    ''' indexes: "Cell12" through Substring(4) gives cell 12, and "Label3" through Substring(5)
    ''' gives label 3, matching the names SaveSpecificProperties writes.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim strPath As String
            If ActivityFilePath = String.Empty Then
                strPath = MStart.Workspace.ApplicationDataFolder & "\" & (ActivityName.ToLower) & ".xml"
            Else
                strPath = ActivityFilePath
            End If
            Dim intI As Integer
            Dim objCapsule As CCapsule
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objPage As CPage
            Dim objDocument As XPathDocument
            Dim objNavigator As XPathNavigator
            Dim strNodeName As String
            Dim objXPathNodeIterator_A, objXPathNodeIterator_B, _
            objXPathNodeIterator_C, objXPathNodeIterator_D, objXPathNodeIterator_E As XPathNodeIterator


            ' A missing or unreadable file leaves the cells without text and returns without
            ' reporting an error.
            If File.Exists(strPath) Then
                Try
                    Dim objReaderSettings As New XmlReaderSettings
                    objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                    objReaderSettings.XmlResolver = Nothing
                    Using objReader As XmlReader = XmlReader.Create(strPath, objReaderSettings)
                        objDocument = New XPathDocument(objReader)
                    End Using
                Catch ex As Exception
                    Exit Sub
                End Try
                objNavigator = objDocument.CreateNavigator()
                objXPathNodeIterator_A = objNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                'MOVES NODE READER OBJECT POINTER THROUGH RESULTS OF SELECTDECENDANTS METHOD
                objXPathNodeIterator_A.MoveNext()

                'CREATES NEW NODE READER FOR SELECTED NODES IN CURRENTNODE ITERATOR ABOVE
                objXPathNodeIterator_B = objXPathNodeIterator_A.Current.SelectChildren(XPath.XPathNodeType.Element)
                'LOOPS THROUGH CHILD NODES OF ROOTNODE
                Do While objXPathNodeIterator_B.MoveNext()
                    strNodeName = objXPathNodeIterator_B.Current.Name.ToString
                    objCell = ActivityDataTable.Cells.Item(CInt(strNodeName.Substring(4)))
                    objXPathNodeIterator_C = objXPathNodeIterator_B.Current.SelectChildren(XPath.XPathNodeType.Element)
                    Do While objXPathNodeIterator_C.MoveNext()
                        strNodeName = objXPathNodeIterator_C.Current.Name.ToString
                        objLabel = objCell.Labels.Item(CInt(strNodeName.Substring(5)))
                        objXPathNodeIterator_D = objXPathNodeIterator_C.Current.SelectChildren(XPath.XPathNodeType.Element)
                        Do While objXPathNodeIterator_D.MoveNext()
                            Select Case objXPathNodeIterator_D.Current.Name
                                Case "Text"
                                    objLabel.Text = objXPathNodeIterator_D.Current.Value
                                Case "Original"
                                    objLabel.OriginalTextCase = objXPathNodeIterator_D.Current.Value
                                Case "State"
                                    ' State holds the label's Blank flag, as saved by
                                    ' Blank.ToString.
                                    objLabel.Blank = MUtilities.GetBooleanFromString(objXPathNodeIterator_D.Current.Value)
                                Case Else
                            End Select
                        Loop
                    Loop
                Loop
                objDocument = Nothing
                objNavigator = Nothing
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes ActivitySettings from every public property found by reflection, each as Name, Type
    ''' and a value. Font- and Color-typed properties get no value. General, Hints, Shapes and Clues
    ''' are written by MUtilities.SaveProperties and WordBank by its own SavePropertiesEx. Any other
    ''' property is written with ToString. Unless blnSaveSettingsOnly is set, the label data and
    ''' both word lists follow.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim intCell, intLetter As Integer
            Dim objProperties() As PropertyInfo
            Dim objProperty As PropertyInfo
            Dim objCurrentColor As Color
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objCurrentPage As CPage
            Dim objWordItem As CWordItem

            ' GetProperties also returns inherited public properties, so base-class properties are
            ' saved alongside the five groups. LoadActivitySettings ignores any names it does not
            ' list.
            objProperties = Me.GetType.GetProperties()
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each objProperty In objProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                Select Case objProperty.PropertyType.Name

                    Case "Font", "Color"

                    Case "CWordShapesProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.General)
                    Case "CHintsProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Hints)
                    Case "CShapesProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Shapes)
                    Case "CCluesPropertiesA"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Clues)
                    Case "CWordBankPropertiesA"
                        Me.WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()
            If blnSaveSettingsOnly Then Exit Sub
            intCell = 0
            intLetter = 0

            objXMLTextWriter.WriteStartElement("ActivityData")
            intCell = 0
            For Each objCell In ActivityDataTable.Cells
                ' Cell and label element names embed their index (Cell0, Label0, and so on), which
                ' GetActivityData parses back with Substring, so these prefixes must not change.
                objXMLTextWriter.WriteStartElement("Cell" & CStr(intCell))
                intCell += 1
                intLetter = 0
                For Each objLabel In objCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(intLetter))
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLetter += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            ' WordList keeps every flag and the word number for each item. ActiveWordList below
            ' keeps only Word and Clue, matching what LoadActivitySettings reads back.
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
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each objWordItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objWordItem.Clue)

                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' Disk-full is recognised by its exact English message and rethrown to the caller.
            ' Every other error is reported here, and the method then returns with the XML written
            ' so far.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Paints one page: the clue block and word bank first, then, if the page has a grid table,
    ''' each cell's label borders, label text and visible lines. Model coordinates become screen
    ''' coordinates as value × zoom − offset; for example, a left of 73 at zoom 1.5 with offset 20
    ''' draws at 89.5.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, _
                            ByVal objGraphics As Graphics, _
                            ByVal intLeftOffSet As Integer, _
                            ByVal intTopOffSet As Integer, _
                            ByVal sngZoom As Single, _
                            ByVal objStringFormat As StringFormat)
        Try
            Dim objMSTCapsule As CCapsule
            Dim objMSTCell As CCell
            Dim objMSTColumn As CColumn
            Dim objMSTFont As Font
            Dim objMSTLabel As CLabel
            Dim objMSTLine As CLine
            Dim objMSTPen As Pen
            Dim objMSTRectangle As CRectangle
            Dim objMSTRow As CRow
            Dim objMSTTable As CTable
            Dim objMSTBrush As SolidBrush
            Dim objMSTRectangleF As RectangleF
            Dim objMSTRectangleF2 As RectangleF
            Dim sngMSTBorderWidth, sngMSTCellRowLeft, sngMSTCellRowTop, _
            sngMSTCellRowWidth, sngMSTCellRowHeight, sngMSTCellColumnLeft, sngMSTCellColumnTop, _
            sngMSTCellColumnWidth, sngMSTCellColumnHeight, sngMSTBorderLineX1, sngMSTBorderLineY1, _
            sngMSTBorderLineX2, sngMSTBorderLineY2, sngMSTTableLeft, sngMSTTableTop, _
            sngMSTTableWidth, sngMSTTableHeight As Single

            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)
            ' Pages beyond the last grid table, such as one added only for the word bank, stop
            ' here once clues and word bank have been drawn.
            If intPageNumber > ActivityPageTables.Count - 1 Then Exit Sub
            MUtilities.CatchFontError()
            objMSTTable = ActivityPageTables(intPageNumber)

            For Each objMSTColumn In objMSTTable.Columns
                For Each objMSTCell In objMSTColumn.Cells
                    sngMSTCellColumnLeft = objMSTCell.Left * sngZoom - intLeftOffSet
                    sngMSTCellColumnTop = objMSTCell.Top * sngZoom - intTopOffSet
                    sngMSTCellColumnWidth = objMSTCell.Width * sngZoom
                    sngMSTCellColumnHeight = objMSTCell.Height * sngZoom

                    For Each objMSTLabel In objMSTCell.Labels
                        sngMSTCellColumnLeft = objMSTLabel.Left * sngZoom - intLeftOffSet
                        sngMSTCellColumnTop = objMSTLabel.Top * sngZoom - intTopOffSet
                        sngMSTCellColumnWidth = objMSTLabel.Width * sngZoom
                        sngMSTCellColumnHeight = objMSTLabel.Height * sngZoom
                        sngMSTBorderWidth = objMSTLabel.Borders.Width * sngZoom

                        ' Each border side gets its own pen, sized by the zoomed border width and
                        ' disposed right after drawing.
                        If objMSTLabel.Borders.Top Then
                            sngMSTBorderLineX1 = sngMSTCellColumnLeft
                            sngMSTBorderLineX2 = sngMSTBorderLineX1 + sngMSTCellColumnWidth
                            sngMSTBorderLineY1 = sngMSTCellColumnTop
                            sngMSTBorderLineY2 = sngMSTCellColumnTop
                            objMSTPen = New Pen(objMSTLabel.Borders.Color, sngMSTBorderWidth)
                            objGraphics.DrawLine(objMSTPen, sngMSTBorderLineX1, sngMSTBorderLineY1, sngMSTBorderLineX2, sngMSTBorderLineY2)
                            objMSTPen.Dispose()
                        End If
                        If objMSTLabel.Borders.Left Then
                            sngMSTBorderLineX1 = sngMSTCellColumnLeft
                            sngMSTBorderLineX2 = sngMSTCellColumnLeft
                            sngMSTBorderLineY1 = sngMSTCellColumnTop
                            sngMSTBorderLineY2 = sngMSTCellColumnTop + sngMSTCellColumnHeight
                            objMSTPen = New Pen(objMSTLabel.Borders.Color, sngMSTBorderWidth)
                            objGraphics.DrawLine(objMSTPen, sngMSTBorderLineX1, sngMSTBorderLineY1, sngMSTBorderLineX2, sngMSTBorderLineY2)
                            objMSTPen.Dispose()
                        End If
                        If objMSTLabel.Borders.Right Then
                            sngMSTBorderLineX1 = sngMSTCellColumnLeft + sngMSTCellColumnWidth
                            sngMSTBorderLineX2 = sngMSTCellColumnLeft + sngMSTCellColumnWidth
                            sngMSTBorderLineY1 = sngMSTCellColumnTop
                            sngMSTBorderLineY2 = sngMSTCellColumnTop + sngMSTCellColumnHeight
                            objMSTPen = New Pen(objMSTLabel.Borders.Color, sngMSTBorderWidth)
                            objGraphics.DrawLine(objMSTPen, sngMSTBorderLineX1, sngMSTBorderLineY1, sngMSTBorderLineX2, sngMSTBorderLineY2)
                            objMSTPen.Dispose()
                        End If
                        If objMSTLabel.Borders.Bottom Then
                            sngMSTBorderLineX1 = sngMSTCellColumnLeft
                            sngMSTBorderLineX2 = sngMSTCellColumnLeft + sngMSTCellColumnWidth
                            sngMSTBorderLineY1 = sngMSTCellColumnTop + sngMSTCellColumnHeight
                            sngMSTBorderLineY2 = sngMSTCellColumnTop + sngMSTCellColumnHeight
                            objMSTPen = New Pen(objMSTLabel.Borders.Color, sngMSTBorderWidth)
                            objGraphics.DrawLine(objMSTPen, sngMSTBorderLineX1, sngMSTBorderLineY1, sngMSTBorderLineX2, sngMSTBorderLineY2)
                            objMSTPen.Dispose()
                        End If
                    Next
                    ' Text is drawn after all of the cell's borders, so letters sit on top of
                    ' their box outlines.
                    For Each objMSTLabel In objMSTCell.Labels
                        ' With answers hidden, every label shows Text in FontColor, which is white
                        ' for non-hint letters after ProcessHints. With answers shown, labels
                        ' flagged Answer show AnswerText in AnswerFontColor, and the others, such
                        ' as the number, are drawn as normal.
                        If MGlobalVariables.Global.ShowAnswers = False Then

                            'SET LABEL DIMENSIONS
                            sngMSTCellColumnLeft = objMSTLabel.Left * sngZoom - intLeftOffSet
                            sngMSTCellColumnTop = objMSTLabel.Top * sngZoom - intTopOffSet
                            sngMSTCellColumnWidth = objMSTLabel.Width * sngZoom
                            sngMSTCellColumnHeight = objMSTLabel.Height * sngZoom
                            objMSTRectangleF = New System.Drawing.RectangleF(sngMSTCellColumnLeft, sngMSTCellColumnTop, sngMSTCellColumnWidth, sngMSTCellColumnHeight)
                            objMSTRectangleF2 = objMSTRectangleF
                            ' A font is rebuilt at Size × zoom for each label and disposed after
                            ' use. The caller's StringFormat is modified in place, so it keeps the
                            ' last label's alignments after Draw returns.
                            objMSTFont = New Font(objMSTLabel.Font.Name, objMSTLabel.Font.Size * sngZoom, objMSTLabel.Font.Style)
                            objStringFormat.LineAlignment = objMSTLabel.Format.LineAlignment
                            objStringFormat.Alignment = objMSTLabel.Format.Alignment
                            objMSTBrush = New SolidBrush(objMSTLabel.FontColor)
                            ' DrawInRectangle labels (the letters) are laid out inside their box
                            ' using the alignments set in GetFormattingProperties. The number
                            ' label is drawn from its top-left point.
                            If objMSTLabel.DrawInRectangle Then
                                objGraphics.DrawString(objMSTLabel.Text, objMSTFont, objMSTBrush, objMSTRectangleF2, objStringFormat)
                            Else
                                objGraphics.DrawString(objMSTLabel.Text, objMSTFont, objMSTBrush, sngMSTCellColumnLeft, sngMSTCellColumnTop, objStringFormat)
                            End If
                            objMSTFont.Dispose()
                            objMSTBrush.Dispose()
                        Else
                            If objMSTLabel.Answer Then
                                sngMSTCellColumnLeft = objMSTLabel.Left * sngZoom - intLeftOffSet
                                sngMSTCellColumnTop = objMSTLabel.Top * sngZoom - intTopOffSet
                                sngMSTCellColumnWidth = objMSTLabel.Width * sngZoom
                                sngMSTCellColumnHeight = objMSTLabel.Height * sngZoom
                                objMSTRectangleF = New System.Drawing.RectangleF(sngMSTCellColumnLeft, sngMSTCellColumnTop, sngMSTCellColumnWidth, sngMSTCellColumnHeight)
                                objMSTRectangleF2 = objMSTRectangleF
                                objMSTFont = New Font(objMSTLabel.Font.Name, objMSTLabel.Font.Size * sngZoom, objMSTLabel.Font.Style)
                                objStringFormat.LineAlignment = objMSTLabel.Format.LineAlignment
                                objStringFormat.Alignment = objMSTLabel.Format.Alignment
                                objMSTBrush = New SolidBrush(objMSTLabel.AnswerFontColor)
                                If objMSTLabel.DrawInRectangle Then
                                    objGraphics.DrawString(objMSTLabel.AnswerText, objMSTFont, objMSTBrush, objMSTRectangleF2, objStringFormat)
                                Else
                                    objGraphics.DrawString(objMSTLabel.AnswerText, objMSTFont, objMSTBrush, sngMSTCellColumnLeft, sngMSTCellColumnTop, objStringFormat)
                                End If
                                objMSTFont.Dispose()
                                objMSTBrush.Dispose()
                            Else
                                sngMSTCellColumnLeft = objMSTLabel.Left * sngZoom - intLeftOffSet
                                sngMSTCellColumnTop = objMSTLabel.Top * sngZoom - intTopOffSet
                                sngMSTCellColumnWidth = objMSTLabel.Width * sngZoom
                                sngMSTCellColumnHeight = objMSTLabel.Height * sngZoom
                                objMSTRectangleF = New System.Drawing.RectangleF(sngMSTCellColumnLeft, sngMSTCellColumnTop, sngMSTCellColumnWidth, sngMSTCellColumnHeight)
                                objMSTRectangleF2 = objMSTRectangleF
                                objMSTFont = New Font(objMSTLabel.Font.Name, objMSTLabel.Font.Size * sngZoom, objMSTLabel.Font.Style)
                                objStringFormat.LineAlignment = objMSTLabel.Format.LineAlignment
                                objStringFormat.Alignment = objMSTLabel.Format.Alignment
                                objMSTBrush = New SolidBrush(objMSTLabel.FontColor)
                                If objMSTLabel.DrawInRectangle Then
                                    objGraphics.DrawString(objMSTLabel.Text, objMSTFont, objMSTBrush, objMSTRectangleF2, objStringFormat)
                                Else
                                    objGraphics.DrawString(objMSTLabel.Text, objMSTFont, objMSTBrush, sngMSTCellColumnLeft, sngMSTCellColumnTop, objStringFormat)
                                End If
                                objMSTFont.Dispose()
                                objMSTBrush.Dispose()
                            End If
                        End If

                    Next
                    ' Lines in each cell's Lines collection are drawn only when Visible, with
                    ' zoomed width and coordinates.
                    For Each objMSTLine In objMSTCell.Lines
                        If objMSTLine.Visible = True Then
                            sngMSTBorderWidth = objMSTLine.Width * sngZoom
                            sngMSTBorderLineX1 = objMSTLine.X1 * sngZoom - intLeftOffSet
                            sngMSTBorderLineX2 = objMSTLine.X2 * sngZoom - intLeftOffSet
                            sngMSTBorderLineY1 = objMSTLine.Y1 * sngZoom - intTopOffSet
                            sngMSTBorderLineY2 = objMSTLine.Y2 * sngZoom - intTopOffSet
                            objMSTPen = New Pen(objMSTLine.Color, sngMSTBorderWidth)
                            objGraphics.DrawLine(objMSTPen, sngMSTBorderLineX1, sngMSTBorderLineY1, sngMSTBorderLineX2, sngMSTBorderLineY2)
                            objMSTPen.Dispose()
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
