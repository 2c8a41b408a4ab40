' Builds and draws a word-links worksheet: each word is split near its middle, the first halves
' are listed in order on the left, and the second halves are shuffled into the rows on the right,
' with bullet connectors and answer lines joining each pair. The Initiate methods load settings,
' and sometimes word lists, from XML. Generate then runs BuildActivityDataTable,
' GenerateActivityData, ActivityLayout and DrawPage in that order. GenerateFromFile swaps
' GetActivityData in for GenerateActivityData so a saved shuffle is restored, and Refresh reruns
' only the layout. ActivityDataTable holds the logical content per word, and WordLinksTable holds
' the page geometry derived from it. SaveSpecificProperties writes the XML shape that
' LoadActivitySettings and GetActivityData read back.
Option Strict On
Option Explicit On 
Imports System.Reflection
Imports ZallaLor.VocabularyWF3.MyStructures
Imports PropGridX
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO

''' <summary>
''' The type converter, together with the PropGridX DisplayName and PropertyOrder attributes on the
''' four group properties, governs how this object appears in the property grid that the constructor
''' points at it.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(PropertiesDeluxeTypeConverter))> _
Public Class CWordLinksActivity
    Inherits CWordListActivity

    ''' <summary>
    ''' Passed to the exception handler by every Catch block in this class, so errors can be traced
    ''' back to this activity.
    ''' </summary>
    Private m_strModuleName As String = "CWordLinksActivity"
    ''' <summary>
    ''' Logical content of the activity: one CCell per working word, each with six labels keyed
    ''' number, wordlink1, answer, connector1, connector2 and wordlink2. BuildActivityDataTable
    ''' creates it, GenerateActivityData or GetActivityData fills it, and SaveSpecificProperties
    ''' writes it out by label position.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' Page geometry rebuilt by every ActivityLayout call: one row per data cell, two cells per
    ''' row, and one table-level line per row that joins the two connector bullets.
    ''' </summary>
    Public WordLinksTable As New CTable
    ''' <summary>
    ''' Snapshot of the generated words and clues, kept apart from the working list; AddClues builds
    ''' the clues from it, and it is saved and reloaded with the activity.
    ''' </summary>
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' Clue block placed below the word-links table when the Clues group says "Yes"; AddWordBank
    ''' reads its last table to position the word bank.
    ''' </summary>
    Public MyClues As New CClues
    ''' <summary>
    ''' Word bank built on the last page, or on a new page when the remaining height is too small.
    ''' </summary>
    Public MyWordBank As New CWordBank

    '*************************************************************************************************
    '* Activity Properites
    '*************************************************************************************************
    Private Shared ActivityCount As Integer = 0

    ''' <summary>
    ''' Backing field for the General group, which supplies the activity font, text and answer
    ''' colors, text case, maximum word count, line spacing and the Randomized flag.
    ''' </summary>
    Private _general As New CWordLinksProperties
    <PropGridX.DisplayName("General")> _
    <PropertyOrder(0)> _
    Public Property General() As CWordLinksProperties
        Set(ByVal value As CWordLinksProperties)
            _general = value
        End Set
        Get
            Return _general
        End Get
    End Property

    ''' <summary>
    ''' Width and color from this group style both the table-level connecting lines and each row's
    ''' underline.
    ''' </summary>
    Private _answerLines As New CAnswerLineProperties
    <PropertyOrder(3)> _
    <PropGridX.DisplayName("Answer Lines")> _
    Public Property AnswerLines As CAnswerLineProperties
        Set(value As CAnswerLineProperties)
            _answerLines = value
        End Set
        Get
            Return _answerLines
        End Get
    End Property


    ''' <summary>
    ''' Holds clue visibility, which must be exactly "Yes" to show clues, along with the clue font
    ''' and color.
    ''' </summary>
    Private _clues As New CCluesPropertiesA
    <PropertyOrder(1)> _
    <PropGridX.DisplayName("Clues")> _
    Public Property Clues As CCluesPropertiesA
        Set(ByVal value As CCluesPropertiesA)
            _clues = value
        End Set
        Get
            Return _clues
        End Get
    End Property

    ''' <summary>
    ''' Holds word bank visibility, font, color, columns, text case, word order and numbering, plus
    ''' the nested WBBorder border settings.
    ''' </summary>
    Private _wordbank As New CWordBankPropertiesA
    <PropGridX.DisplayName("Word Bank")> _
    <PropertyOrder(2)> _
    Public Property WordBank As CWordBankPropertiesA
        Set(ByVal value As CWordBankPropertiesA)
            _wordbank = value
        End Set
        Get
            Return _wordbank
        End Get
    End Property


    '*************************************************************************************************
    '* Constructor
    '*************************************************************************************************
    Public Sub New()

        Try

            ' Shared across instances, so the count keeps rising for each Word Links activity
            ' constructed; Initiate and InitiateFromWizard append it to the title, for example
            ' "Word Links 3".
            ActivityCount += 1

            ActivityName = "Word Links"
            ' Makes the four settings groups editable in the property grid as soon as the activity
            ' exists.
            Display.PropertyGrid.SelectedObject = Me

            ' Each settings group raises DocumentRefresh or DocumentGenerate, and both are routed
            ' to this activity. WBBorder is a separate nested object, so it needs its own
            ' subscriptions.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler AnswerLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh

            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts a blank activity that takes the appearance from the last-used settings file but loads
    ''' no words.
    ''' </summary>
    Public Overrides Sub Initiate()

        Try

            'The default location for the last settings for the activity to store is the application data folder
            Dim settingsFilePath As String = _
                MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"

            ActivityTitle = ActivityName & " " & CStr(ActivityCount)
            ' The settings path is the application data folder plus the lowercased name, giving
            ' "word links.xml". True loads only the ActivitySettings block, so no word list or
            ' saved data is read.
            If File.Exists(settingsFilePath) = True Then
                LoadActivitySettings(settingsFilePath, True)
            End If
            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a saved activity file, taking the title from the file name.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)

        Try

            ' Must be set before generation, because GetActivityData reads cell data from
            ' ActivityFilePath whenever it is not empty.
            ActivityFilePath = strFilePath
            'Display the file name as the activity title
            ActivityTitle = Path.GetFileName(strFilePath)
            ' False also reads the word list, its source path and the active word list from the
            ' file.
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowWordLists()
            ' Shows the word list just loaded from the file.
            ShowWordList()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts an activity from wizard choices, on top of the last-used settings file.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal [struct] As WizardOptions)

        Try

            Dim settingsFilePath As String = String.Empty

            settingsFilePath = MStart.Workspace.ApplicationDataFolder & "\" & _
                ActivityName.ToLower & ".xml"

            If File.Exists(settingsFilePath) = True Then
                ' False here loads the word lists saved in the default settings file as well as
                ' its settings.
                LoadActivitySettings(settingsFilePath, False)
            End If

            ActivityTitle = ActivityName & " " & CStr(ActivityCount)

            'Having a title line is a default value for a new activity
            LoadingProperties = True
            ' The wizard's worksheet title replaces the header title while LoadingProperties is
            ' raised, the same flag LoadActivitySettings raises around its bulk assignments.
            Headers.FirstPageHeader.Title.TitleText = [struct].WorksheetTitle
            LoadingProperties = False

            GetNewQuotation()
            GetPrintSettings()
            ShowWordLists()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to the display's data file selection.
    ''' </summary>
    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    ''' <summary>
    ''' Draws one empty page without building or laying out any word data.
    ''' </summary>
    Public Overrides Sub GenerateNew()

        Try

            Cursor.Current = Cursors.WaitCursor

            AddNewPage()

            PropertyGridLayout(Display.PropertyGrid)
            ' Zoom is taken from the application settings before DrawPage so the first paint uses
            ' it.
            Zoom = MStart.Workspace.AppSettings.Zoom
            DrawPage()

            MStart.Workspace.MenuUpdate()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds a previously saved activity: it restores the stored cell contents instead of
    ''' reshuffling them.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()

        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' The bar runs from 1 to 11. With words present the increments reach 10, and without
            ' words they reach 7; the final assignment then jumps to 11.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            Zoom = MStart.Workspace.AppSettings.Zoom

            IncrementProgressBar(1)
            PropertyGridLayout(Display.PropertyGrid)

            AddNewPage()
            IncrementProgressBar(1)

            ' Fills WorkingWordList, whose count sizes the data table below.
            GetWorkingWordList()
            IncrementProgressBar(1)

            ' With no working words, no data or layout is built and the page is drawn empty.
            If WorkingWordList.Count > 0 Then
                ' The cells must exist before GetActivityData, because it addresses them by index:
                ' an element named "Cell3" fills Cells(3).
                BuildActivityDataTable()
                IncrementProgressBar(1)
                ' Reads the saved text and tags, so the right-hand order matches the saved file
                ' rather than a new shuffle.
                GetActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)

            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            IncrementProgressBar(1)

            ' Forces the bar to full and pauses 200 milliseconds so the completion is visible
            ' before the reset.
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Resets the bar and cursor even when a step failed.
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Produces a fresh activity from the current word list, with a new split and a new shuffle.
    ''' </summary>
    Public Overrides Sub Generate()

        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' The bar runs from 1 to 12. Each completed step adds one, reaching 11 when words
            ' exist, and the final assignment sets 12.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            ' Drops all pages so layout starts on a single new page; AddWordBank may add a second
            ' one.
            Pages.Clear()

            IncrementProgressBar(1)
            AddNewPage()

            IncrementProgressBar(1)
            UpdateWordList()

            IncrementProgressBar(1)
            LoadWorkingWordList()

            IncrementProgressBar(1)
            ' Data generation and layout are skipped for an empty working list, leaving a blank
            ' page.
            If WorkingWordList.Count > 0 Then

                BuildActivityDataTable()
                IncrementProgressBar(1)
                ' Rebuilds ActiveWordList, splits each word and shuffles the second halves into
                ' new rows.
                GenerateActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)

            End If

            DrawPage()
            IncrementProgressBar(1)

            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            IncrementProgressBar(1)

            ' Marks the activity as changed after regeneration.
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

    ''' <summary>
    ''' Re-lays out and redraws the existing data after an appearance change, keeping the current
    ''' shuffle and words.
    ''' </summary>
    Public Overrides Sub Refresh()

        Try

            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            ' The bar runs from 1 to 6: it reaches 5 with words present and 4 without, and the
            ' final assignment then sets 6.
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            SetupDocument()

            IncrementProgressBar(1)
            ' The check is on WorkingWordList rather than ActivityDataTable, so layout runs
            ' whenever the working list has words.
            If WorkingWordList.Count > 0 Then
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
    ''' Advances the shared workspace progress bar and repaints the workspace, so the bar visibly
    ''' moves between the long synchronous steps.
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
    ''' The setting is held as text; a non-numeric value throws, goes to the handler, and the
    ''' function then ends without a Return, giving the Integer default of 0.
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer

        Try

            Return (Integer.Parse(General.ActivityMaximumWords))

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Function

    ''' <summary>
    ''' Only the exact text "Yes" yields True; any other value, including an empty one, yields
    ''' False.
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
    ''' Creates one empty data cell per working word.
    ''' </summary>
    Private Sub BuildActivityDataTable()

        Try

            'Layout the data table with a single column of cells
            Dim intRowCount As Integer = 0
            ' Clears first so a rebuild never appends to the cells of an earlier generation.
            ActivityDataTable.Cells.Clear()

            Dim intNumberOfCells As Integer = Me.WorkingWordList.Count
            ' An empty working list runs the loop zero times and leaves no cells.
            For intRowCount = 0 To intNumberOfCells - 1

                Dim aCell As New CCell
                Dim aLabel As New CLabel
                ' The insertion order fixes each label's position: 0 number, 1 wordlink1, 2
                ' answer, 3 connector1, 4 connector2, 5 wordlink2. SaveSpecificProperties writes
                ' Label0 to Label5 in this order, and GetActivityData reads them back by position.
                aCell.Labels.Add(aLabel, "number")
                aLabel = New CLabel
                aCell.Labels.Add(aLabel, "wordlink1")
                aLabel = New CLabel
                aCell.Labels.Add(aLabel, "answer")
                aLabel = New CLabel
                aCell.Labels.Add(aLabel, "connector1")
                aLabel = New CLabel
                aCell.Labels.Add(aLabel, "connector2")
                aLabel = New CLabel
                aCell.Labels.Add(aLabel, "wordlink2")
                ActivityDataTable.Cells.Add(aCell)

            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Turns ActivityDataTable into positioned rows, labels and lines on page 0, then adds the
    ''' clues and word bank that depend on the table's final height.
    ''' </summary>
    Private Sub ActivityLayout()

        Try

            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim aCell As CCell
            Dim stringfont As Font
            Dim aLabel As CLabel
            Dim aLine As CLine
            Dim aRow As CRow
            Dim aTable As CTable
            Dim rowLabel As CLabel
            Dim answerLabel As CLabel
            Dim connectorLabel As CLabel
            Dim wordLinkLabel As CLabel
            Dim intTotalNumberOfCells As Integer
            Dim rowHeight As Single = 0
            Dim stringHeight As Single = 0
            Dim oldRowHeight As Single = 0
            Dim NumberLabelWidth As Single
            Dim WordLinkWidth1 As Single = 0
            Dim AnswerLabelWidth As Single = 0
            Dim WordLinkWidth2 As Single = 0

            'Clear out objects that could change with each redraw
            WordLinksTable.Rows.Clear()
            ' Rows and connecting lines are rebuilt on every call so geometry from an earlier
            ' layout never survives a settings change.
            WordLinksTable.Lines.Clear()

            ' The whole table spans the page 0 work area; later pages only ever hold clues or the
            ' word bank.
            WordLinksTable.Width = Me.Pages(0).WorkArea.Width
            WordLinksTable.Left = Me.Pages(0).WorkArea.Left
            WordLinksTable.Top = Me.Pages(0).WorkArea.Top
            intTotalNumberOfCells = Me.ActivityDataTable.Cells.Count

            'Get the height of the tallest line on the page
            stringHeight = MUtilities.GetSingleLineStringHeight("SomeText", Me.General.MyActivityFont)
            ' The row pitch is the measured single-line text height plus the LineSpacing setting;
            ' for example, 16 plus 8 gives 24 per row.
            rowHeight = stringHeight + CSng(Me.General.LineSpacing)

            ' When the rows would overflow the work area, they are compressed to fit. For example,
            ' 40 rows at 24 need 960; with a height of 700, each row gets 17.5. The labels keep
            ' the full text height. With zero cells the product is 0, so the division is never
            ' reached.
            If rowHeight * intTotalNumberOfCells > Me.Pages(0).WorkArea.Height Then
                rowHeight = Me.Pages(0).WorkArea.Height / intTotalNumberOfCells
            End If

            WordLinksTable.Height = rowHeight * intTotalNumberOfCells

            'Get the cell tables
            For i = 0 To intTotalNumberOfCells - 1
                ' Each row's top is the table top plus its index times the row pitch, for example
                ' top 72 plus 3 times 24 gives 144.
                aRow = New CRow
                aRow.Height = rowHeight
                aRow.Top = WordLinksTable.Top + i * rowHeight
                aRow.Width = WordLinksTable.Width
                aRow.Left = WordLinksTable.Left
                WordLinksTable.Rows.Add(aRow)
            Next

            'Get the answer lines
            For i = 0 To intTotalNumberOfCells - 1
                ' Adds one connecting line per row. Its end points are filled in further down,
                ' once the bullet positions are known.
                aLine = New CLine
                aLine.Width = CSng(Me.AnswerLines.AnswerLineWidth)
                aLine.Color = Me.AnswerLines.MyAnswerlineColor
                WordLinksTable.Lines.Add(aLine)
            Next

            'Create cells for each row
            For Each aRow In WordLinksTable.Rows
                ' Cell 0 holds the left side of a row (number, first half, answer, left bullet);
                ' cell 1 holds the right side (right bullet, second half).
                For j = 0 To 1
                    aCell = New CCell
                    aCell.Top = aRow.Top
                    aCell.Height = aRow.Height
                    aRow.Cells.Add(aCell)
                Next
            Next

            'Finish setting up each row
            For Each aRow In WordLinksTable.Rows

                ' Cell 0 gets four labels, in the same order as the data cell's first four keys
                ' minus connector2.
                aCell = aRow.Cells(0)
                For j = 0 To 3
                    rowLabel = New CLabel
                    rowLabel.Top = aRow.Top
                    rowLabel.Height = stringHeight
                    aCell.Labels.Add(rowLabel)
                Next

                ' The underline sits one text height below the row top; its horizontal extent is
                ' set after the column widths are known.
                aLine = New CLine
                aLine.Y1 = aRow.Top + stringHeight
                aLine.Y2 = aRow.Top + stringHeight
                aCell.Lines.Add(aLine)

                ' Cell 1 gets two labels: the right bullet and the second half.
                aCell = aRow.Cells(1)
                For j = 0 To 1
                    rowLabel = New CLabel
                    rowLabel.Top = aRow.Top
                    rowLabel.Height = stringHeight
                    aCell.Labels.Add(rowLabel)
                Next

                ' The second-half word is placed 10 units below the row top, unlike the other
                ' labels in the row.
                With aCell.Labels(1)
                    .Top = .Top + 10
                End With

            Next

            'Now place values for the activity table in the page table
            For i = 0 To WordLinksTable.Rows.Count - 1
                ' Copies content by position from the keyed data labels; the connector Tag1 values
                ' carry the row identities used later to route the connecting lines.
                aCell = WordLinksTable.Rows(i).Cells(0)
                aCell.Labels(0).Text = ActivityDataTable.Cells(i).Labels("number").Text
                aCell.Labels(0).OriginalTextCase = ActivityDataTable.Cells(i).Labels("number").Text
                aCell.Labels(1).Text = ActivityDataTable.Cells(i).Labels("wordlink1").Text
                aCell.Labels(1).OriginalTextCase = ActivityDataTable.Cells(i).Labels("wordlink1").Text
                aCell.Labels(2).Text = ActivityDataTable.Cells(i).Labels("answer").Text
                aCell.Labels(2).OriginalTextCase = ActivityDataTable.Cells(i).Labels("answer").Text
                aCell.Labels(3).Text = ActivityDataTable.Cells(i).Labels("connector1").Text
                aCell.Labels(3).Tag1 = ActivityDataTable.Cells(i).Labels("connector1").Tag1
                aCell = WordLinksTable.Rows(i).Cells(1)
                aCell.Labels(0).Text = ActivityDataTable.Cells(i).Labels("connector2").Text
                aCell.Labels(0).Tag1 = ActivityDataTable.Cells(i).Labels("connector2").Tag1
                aCell.Labels(1).Text = ActivityDataTable.Cells(i).Labels("wordlink2").Text
                ' The case source is copied from the data label's Text rather than its
                ' OriginalTextCase, because GenerateActivityData shuffles only Text and Tag1 for
                ' wordlink2.
                aCell.Labels(1).OriginalTextCase = ActivityDataTable.Cells(i).Labels("wordlink2").Text

            Next

            ' The connector bullets use a font twice the activity size, and their label height is
            ' measured in that larger font.
            stringfont = New System.Drawing.Font(Me.General.MyActivityFont.Name, Me.General.MyActivityFont.Size * 2, FontStyle.Regular)
            Dim connectorLabelHeight As Single = MUtilities.GetSingleLineStringHeight("SomeText", stringfont)

            For Each aRow In Me.WordLinksTable.Rows

                ' Position 0 here is the number label, even though the variable is named
                ' answerLabel.
                answerLabel = aRow.Cells(0).Labels(0)
                answerLabel.DrawInRectangle = False
                answerLabel.FontColor = Me.General.MyActivityTextColor
                answerLabel.Font = Me.General.MyActivityFont
                answerLabel.Height = stringHeight

                wordLinkLabel = aRow.Cells(0).Labels(1)
                wordLinkLabel.DrawInRectangle = False
                wordLinkLabel.FontColor = Me.General.MyActivityTextColor
                ' Text is recomputed from OriginalTextCase on each layout, so a change to the text
                ' case setting never loses the original spelling.
                wordLinkLabel.Text = MUtilities.GetTextCase(wordLinkLabel.OriginalTextCase, Me.General.ActivityTextCase)
                wordLinkLabel.Font = Me.General.MyActivityFont
                wordLinkLabel.Width = MUtilities.GetStringWidth(wordLinkLabel.Text, wordLinkLabel.Font)
                wordLinkLabel.Height = stringHeight

                answerLabel = aRow.Cells(0).Labels(2)
                answerLabel.DrawInRectangle = False
                answerLabel.FontColor = Me.General.MyAnswerColor
                answerLabel.Text = MUtilities.GetTextCase(answerLabel.OriginalTextCase, Me.General.ActivityTextCase)
                answerLabel.Font = Me.General.MyActivityFont
                ' Answer = True is what Draw checks to hide the whole word when answers are not
                ' shown.
                answerLabel.Answer = True
                answerLabel.Width = MUtilities.GetStringWidth(answerLabel.Text, answerLabel.Font)
                answerLabel.Height = stringHeight

                ' Restyles the row underline from the current Answer Lines settings.
                aLine = aRow.Cells(0).Lines(0)
                aLine.Width = CSng(Me.AnswerLines.AnswerLineWidth)
                aLine.Color = Me.AnswerLines.MyAnswerlineColor

                connectorLabel = aRow.Cells(0).Labels(3)
                connectorLabel.DrawInRectangle = False
                connectorLabel.FontColor = Me.General.MyActivityTextColor
                connectorLabel.Font = stringfont
                connectorLabel.Width = MUtilities.GetStringWidth(connectorLabel.Text, connectorLabel.Font)
                connectorLabel.Height = connectorLabelHeight

                connectorLabel = aRow.Cells(1).Labels(0)
                connectorLabel.DrawInRectangle = False
                connectorLabel.FontColor = Me.General.MyActivityTextColor
                connectorLabel.Font = stringfont
                connectorLabel.Width = MUtilities.GetStringWidth(connectorLabel.Text, connectorLabel.Font)
                connectorLabel.Height = connectorLabelHeight

                wordLinkLabel = aRow.Cells(1).Labels(1)
                wordLinkLabel.DrawInRectangle = False
                wordLinkLabel.FontColor = Me.General.MyActivityTextColor
                wordLinkLabel.Text = MUtilities.GetTextCase(wordLinkLabel.OriginalTextCase, Me.General.ActivityTextCase)
                wordLinkLabel.Font = Me.General.MyActivityFont
                wordLinkLabel.Width = MUtilities.GetStringWidth(wordLinkLabel.Text, wordLinkLabel.Font)
                wordLinkLabel.Height = stringHeight

            Next

            ' The number column has a fixed width so numbers right-align: "100." is measured for
            ' more than 99 rows, otherwise "99.".
            If intTotalNumberOfCells > 99 Then
                NumberLabelWidth = MUtilities.GetStringWidth("100.", Me.General.MyActivityFont)
            Else
                NumberLabelWidth = MUtilities.GetStringWidth("99.", Me.General.MyActivityFont)
            End If

            'Get the biggest answerline width
            AnswerLabelWidth = 0

            ' Each column is as wide as its widest entry, so the answer space, the first halves
            ' and the second halves line up across rows.
            For Each aRow In Me.WordLinksTable.Rows
                answerLabel = aRow.Cells(0).Labels(2)
                If answerLabel.Width > AnswerLabelWidth Then AnswerLabelWidth = answerLabel.Width
            Next

            'Get the biggest WordLink1 width
            WordLinkWidth1 = 0

            For Each aRow In Me.WordLinksTable.Rows
                wordLinkLabel = aRow.Cells(0).Labels(1)
                If wordLinkLabel.Width > WordLinkWidth1 Then WordLinkWidth1 = wordLinkLabel.Width
            Next

            'Get the biggest WordLink2 width
            WordLinkWidth2 = 0

            For Each aRow In Me.WordLinksTable.Rows
                wordLinkLabel = aRow.Cells(1).Labels(1)
                If wordLinkLabel.Width > WordLinkWidth2 Then WordLinkWidth2 = wordLinkLabel.Width
            Next

            For Each aRow In Me.WordLinksTable.Rows

                aRow.Cells(0).Left = aRow.Left
                ' Left cell width is number width + 3 + widest first half + 2 + widest answer +
                ' 10, for example 20 + 3 + 50 + 2 + 80 + 10 = 165; the left bullet is placed at
                ' this right edge.
                aRow.Cells(0).Width = NumberLabelWidth + 3 + WordLinkWidth1 + 2 + AnswerLabelWidth + 10
                ' The right cell is pinned to the row's right side: for a row at left 50 and width
                ' 500 with a widest second half of 60, it starts at 550 − 60 − 10 = 480.
                aRow.Cells(1).Left = aRow.Left + aRow.Width - WordLinkWidth2 - 10
            Next

            For Each aRow In Me.WordLinksTable.Rows

                aCell = aRow.Cells(0)
                aLabel = aCell.Labels(0)
                aLabel.Width = MUtilities.GetStringWidth(aLabel.Text, aLabel.Font)
                ' Right-aligns the number within the fixed width: a narrow "7." starts further
                ' right than "12.".
                aLabel.Left = aCell.Left + NumberLabelWidth - aLabel.Width
                aLabel = aCell.Labels(1)
                ' The first half starts 3 units after the number and the answer 2 units after the
                ' first half, so the answer's start varies per row with the first half's width.
                aLabel.Left = aCell.Labels(0).Left + aCell.Labels(0).Width + 3
                aLabel = aCell.Labels(2)
                aLabel.Left = aCell.Labels(1).Left + aCell.Labels(1).Width + 2
                ' The underline runs from the answer's start to the cell's right edge, so
                ' underline lengths differ by row while their right ends line up.
                aCell.Lines(0).X1 = aCell.Labels(2).Left
                aCell.Lines(0).X2 = aCell.Left + aCell.Width
                aLabel = aCell.Labels(3)
                aLabel.Left = aCell.Left + aCell.Width

                aCell = aRow.Cells(1)
                aLabel = aCell.Labels(0)
                ' The right bullet starts at the cell's left edge, and the second half follows 3
                ' units after it.
                aLabel.Left = aCell.Left
                aLabel = aCell.Labels(1)
                aLabel.Left = aCell.Labels(0).Left + aCell.Labels(0).Width + 3
            Next

            'Draw the answerlines
            'We will draw the answer lines from the connector circle in the wordlink1 column to the connector circle in the 
            'other wordlink. This could be done in any direction.
            Dim intWordLinkRowID As Integer = 0
            ' Lines and rows are one to one, so this counter gives both the line's index and the
            ' row whose left bullet it starts from.
            Dim intAnswerLineRowID As Integer = 0
            Dim intTargetRowId As Integer = 0

            'Loop through the answerlines
            For Each aLine In Me.WordLinksTable.Lines

                'Get the current answer line row
                'Get the answerline label Locations
                'Loop through the cells looking for a connector circle tag1 that matches the
                '  answerline id.
                'Set the answerline end points.

                'Get the current answer line row
                aRow = Me.WordLinksTable.Rows(intAnswerLineRowID)
                'Get the answerline label Locations
                aLabel = aRow.Cells(0).Labels(3)
                ' The line starts at the centre of the left bullet's label box.
                aLine.Y1 = aLabel.Top + aLabel.Height / 2
                aLine.X1 = aLabel.Left + aLabel.Width / 2

                'Loop through the cells looking for a connector circle tag1 that matches the answerline id.
                'The target row is the row with the first connector circle tag1 that matches the current row id.
                For intWordLinkRowID = 0 To intTotalNumberOfCells - 1
                    intTargetRowId = CInt(Me.WordLinksTable.Rows(intWordLinkRowID).Cells(1).Labels(0).Tag1)
                    If intTargetRowId = intAnswerLineRowID Then
                        aLabel = Me.WordLinksTable.Rows(intWordLinkRowID).Cells(1).Labels(0)
                        aLine.Y2 = aLabel.Top + aLabel.Height / 2
                        aLine.X2 = aLabel.Left + aLabel.Width / 2
                        Exit For
                    End If
                Next

                intAnswerLineRowID += 1

            Next

            'Respects Preferences
            If Me.Clues.CluesVisible = "Yes" Then
                ' Clues are built only after the table height is final, because AddClues starts
                ' them at the table's bottom.
                Me.MyClues.Visible = True
                AddClues()
            Else
                Me.MyClues.Visible = False
            End If

            ' The word bank must follow AddClues, because AddWordBank reads MyClues.Visible and
            ' the last clue table's position.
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
    ''' Places the clue block on page 0 directly below the word-links table.
    ''' </summary>
    Private Sub AddClues()

        Try

            Dim intPageNumber As Integer = 0
            Dim sngCluesLeft As Single = 0.0
            Dim sngBottomOfWordLinks As Single = 0.0
            Dim sngCluesWidth As Single = 0.0
            Dim sngCluesHeight As Single = 0.0

            'Add a Activity data
            intPageNumber = 0

            With Me.Pages(intPageNumber).WorkArea
                sngCluesLeft = .Left
                sngCluesWidth = .Width

                'Figure out top position and height available for the clues.
                sngBottomOfWordLinks = WordLinksTable.Top + WordLinksTable.Height
                ' The clues get the work area height left over after the table, for example 700 −
                ' 480 = 220. The table's bottom edge becomes their top.
                sngCluesHeight = .Height - WordLinksTable.Height
            End With

            'The activity class is the parent, we use its page list (just the same way as we use the workinglist)
            MyClues.Build(Me, Me.ActiveWordList, True, Me.Clues.MyCluesFont, _
                Me.Clues.MyCluesColor, sngCluesWidth, sngCluesLeft, sngBottomOfWordLinks, _
                sngCluesHeight, intPageNumber)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Positions the word bank after the activity content on the last page, adding a page when the
    ''' space left there is too small.
    ''' </summary>
    Private Sub AddWordBank()

        Try

            Dim intPageNumber As Integer = 0
            Dim sngAvailableHeight As Single
            Dim sngWordBankLeft As Single = 0.0
            Dim sngWordBankWidth As Single = 0.0
            Dim sngWordBankTop As Single = 0.0
            Dim sngRequiredHeight As Single = 0.0
            Dim sngWordBankHeight As Single = 0.0
            Dim sngActivityHeight As Single = 0.0

            'Activity data
            intPageNumber = Pages.Count - 1

            ' MyWordBank reports the height it needs for this width, word list, text case, font
            ' and column count, and that is compared with what the page has left.
            With Me.Pages(intPageNumber).WorkArea
                sngWordBankLeft = .Left
                sngWordBankWidth = .Width
                sngRequiredHeight = Me.MyWordBank.GetRequiredSpace(.Width, Me.WorkingWordList, Me.WordBank.WordBankTextCase, Me.WordBank.MyWordBankFont, CInt(Me.WordBank.WordBankColumns))
                sngWordBankHeight = .Height
            End With

            'If clues are visible then the word bank can be drawn in the column with the clues *OR*
            '  if there is room on the page it can be drawn near the activity data.
            If Me.MyClues.Visible = True Then

                ' The table height counts only when the last page is page 0; if the clues spilled
                ' onto a later page, only the last clue table is counted.
                If intPageNumber = 0 Then
                    sngActivityHeight = Me.WordLinksTable.Height
                End If

                ' For example, with a table of 480 and a last clue table 150 tall, the used height
                ' is 650, and the bank starts 10 below that clue table's bottom.
                sngActivityHeight += MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 20
                sngWordBankTop = MyClues.Tables(MyClues.Tables.Count - 1).Top + _
                    MyClues.Tables(MyClues.Tables.Count - 1).ActualHeight + 10
            Else
                ' Without clues, the bank starts 10 below the table, for example at top 72 + 480 +
                ' 10 = 562.
                sngActivityHeight = Me.WordLinksTable.Height
                sngWordBankTop = Me.Pages(intPageNumber).WorkArea.Top + sngActivityHeight + 10
            End If

            'Check available height on the page
            sngAvailableHeight = sngWordBankHeight - sngActivityHeight
            ' Available height is the work area height minus the used height, for example 700 −
            ' 650 = 50. A bank needing 120 then goes to a new page, 10 below the top of the object
            ' AddNewPage returns.
            If sngRequiredHeight > sngAvailableHeight Then
                'Add a new page and build the word bank there
                With AddNewPage()
                    intPageNumber = Pages.Count - 1
                    sngWordBankTop = .Top + 10
                End With
            End If

            ' The left and width measured on the previously last page are passed on unchanged,
            ' together with every word bank and border setting.
            MyWordBank.Build(sngWordBankLeft, sngWordBankWidth, sngWordBankTop, Me.WorkingWordList, _
                intPageNumber, Me.WordBank.WBBorder.MyWordBankBorderColor, _
                CSng(Me.WordBank.WBBorder.WordBankBorderWidth), Me.WordBank.WBBorder.WordBankBorderVisible, _
                Me.WordBank.WordBankTextCase, Me.WordBank.WordBankWordOrder, _
                Me.WordBank.MyWordBankFont, CInt(Me.WordBank.WordBankColumns), _
                Me.WordBank.MyWordBankColor, Me.WordBank.WordBankNumbered)


        Catch ex As Exception

            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Creates the activity content: it snapshots the words, splits each word into two halves,
    ''' fills the data cells in order, then shuffles the second halves across the rows.
    ''' </summary>
    Sub GenerateActivityData()

        Try

            Dim intCounter As Integer = 0
            Dim arrRandomNumberCache() As Integer
            Dim aRandomGenerator As CRandomGenerator
            Dim aDataCollection As CDataCollection
            Dim aRow As CRow
            Dim aCell As CCell
            Dim aWordItem As CWordItem

            'Reset
            intCounter = 0
            aRandomGenerator = New CRandomGenerator
            aDataCollection = New CDataCollection
            ' ActiveWordList is rebuilt with new items that carry only word and clue, so the clues
            ' match this generation.
            ActiveWordList.Clear()

            For intCounter = 0 To WorkingWordList.Count - 1

                aWordItem = New CWordItem
                aWordItem.Word = WorkingWordList(intCounter).Word
                aWordItem.Clue = WorkingWordList(intCounter).Clue
                ActiveWordList.Add(aWordItem)

            Next

            'Make a wordlink out of each word
            Dim intSeparationPoint As Integer
            Dim strWholeWord As String
            Dim strWordLink As String = String.Empty
            For Each aWordItem In ActiveWordList
                strWholeWord = aWordItem.Word
                strWordLink = String.Empty
                'Make a wordlink by inserting "|" in the center of the word.
                intSeparationPoint = CInt(strWholeWord.Length / 2)
                ' CInt rounds half to even: "cat" (1.5) splits at 2 to give "ca|t", "apple" (2.5)
                ' at 2 to give "ap|ple", "example" (3.5) at 4 to give "exam|ple". A one-letter
                ' word (0.5) splits at 0 and leaves an empty first half.
                strWordLink = strWholeWord.Substring(0, intSeparationPoint) & "|" & strWholeWord.Substring(intSeparationPoint)
                'Store the wordlink as the modified word
                aWordItem.ModifiedWord = strWordLink
            Next

            intCounter = 0
            Dim strWordLinkArray() As String

            ' Cells and ActiveWordList both come from WorkingWordList, so cell i pairs with word
            ' i.
            For Each aCell In Me.ActivityDataTable.Cells

                ' Row numbers are one-based with a trailing dot, for example "1.".
                aCell.Labels("number").Text = CStr(intCounter + 1) & "."
                strWordLink = Me.ActiveWordList(intCounter).ModifiedWord
                ' Splitting on "|" yields the two halves; a word that already contains "|" is
                ' split at its own bar first.
                strWordLinkArray = Split(strWordLink, "|")
                aCell.Labels("wordlink1").Text = strWordLinkArray(0)
                aCell.Labels("wordlink1").OriginalTextCase = strWordLinkArray(0)
                'These were arbitrarily set
                aCell.Labels("connector1").Tag1 = CStr(intCounter)
                aCell.Labels("connector1").Text = "•"

                aCell.Labels("wordlink2").Text = strWordLinkArray(1)
                aCell.Labels("wordlink2").OriginalTextCase = strWordLinkArray(1)
                'These were arbitrarily set
                aCell.Labels("connector2").Tag1 = CStr(intCounter)
                ' Both bullets start tagged with their own row index. The connector2 tag then
                ' travels with its second half through the shuffle, and ActivityLayout follows it
                ' to draw the connecting line.
                aCell.Labels("connector2").Text = "•"

                ' The answer is the whole unsplit word, drawn on the underline only when answers
                ' are shown.
                aCell.Labels("answer").Text = Me.ActiveWordList(intCounter).Word
                aCell.Labels("answer").OriginalTextCase = Me.ActiveWordList(intCounter).Word
                intCounter += 1

            Next

            'Randomize the second wordlink
            ReDim arrRandomNumberCache(Me.ActivityDataTable.Cells.Count - 1)
            ' Fills one index per cell; each entry picks the source cell whose second half goes
            ' into that row.
            aRandomGenerator.RandomNumbers(arrRandomNumberCache)
            ' The ListBox serves only as a list of strings. All "half|tag" pairs, for example
            ' "ple|1", are read before any are written back, because writing in place would
            ' overwrite halves not yet read.
            Dim aListBox As New ListBox

            Dim strListBoxItem As String = String.Empty

            For intCounter = 0 To Me.ActivityDataTable.Cells.Count - 1
                aCell = ActivityDataTable.Cells(arrRandomNumberCache(intCounter))
                strListBoxItem = aCell.Labels("wordlink2").Text & "|" & aCell.Labels("connector2").Tag1
                aListBox.Items.Add(strListBoxItem)
            Next

            Dim strItem As String
            ' Row i receives item i's second half and its original row tag; the first halves,
            ' numbers and answers keep their order.
            For intCounter = 0 To Me.ActivityDataTable.Cells.Count - 1
                aCell = ActivityDataTable.Cells(intCounter)
                strItem = CStr(aListBox.Items(intCounter))
                strWordLinkArray = Split(strItem, "|")

                aCell.Labels("wordlink2").Text = strWordLinkArray(0)
                aCell.Labels("connector2").Tag1 = strWordLinkArray(1)

            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the XML written by SaveSpecificProperties: common settings first, then this activity's
    ''' settings, then, unless told to stop, the word list, its source path and the active word
    ''' list.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, _
        ByVal blnLoadSettingsOnly As Boolean)

        Try

            '  This sub loads settings into an activity.
            '  A CDataItem is the "carrier" of different types of setting information, i.e. booleans, strings, integers, etc.

            LoadCommonActivitySettings(strFilePath)

            'Load activity specific values
            Dim aCollection As New CDataCollection
            Dim aCollection2 As New CDataCollection
            Dim aCollection3 As New CDataCollection
            Dim aBox1 As CDataItem
            Dim aWordItem As CWordItem
            Dim aDoc As XPathDocument
            Dim aNav As XPathNavigator
            Dim anIterator1 As XPathNodeIterator
            Dim anIterator2 As XPathNodeIterator
            Dim anIterator3 As XPathNodeIterator
            Dim anIterator4 As XPathNodeIterator
            Dim anIterator5 As XPathNodeIterator
            Dim strText As String

            ' NEW SCHEME 
            Try
                ' The reader skips DTD processing and resolves no external resources.
                Dim readerSettings As New XmlReaderSettings
                readerSettings.DtdProcessing = DtdProcessing.Ignore
                readerSettings.XmlResolver = Nothing
                Using aReader As XmlReader = XmlReader.Create(strFilePath, readerSettings)
                    aDoc = New XPathDocument(aReader)
                End Using
            Catch ex As Exception
                ' An unreadable or malformed file ends the load silently, after the common
                ' settings have already been applied.
                Exit Sub
            End Try

            aNav = aDoc.CreateNavigator()
            ' Finds the first ActivitySettings element in the settings namespace; its children are
            ' the Property elements written on save.
            anIterator1 = aNav.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            anIterator1.MoveNext()
            ' Each Property element holds Name, Type and an optional Value. Nested elements
            ' written by the group writers are read the same way, down to three levels below each
            ' Property.
            anIterator2 = anIterator1.Current.SelectChildren(XPathNodeType.Element)

            Do While anIterator2.MoveNext = True
                anIterator3 = anIterator2.Current.SelectChildren(XPathNodeType.Element)
                Do While anIterator3.MoveNext = True
                    strText = anIterator3.Current.Name
                    Select Case strText
                        Case "Name"
                            ' A Name element starts a new item and Type adds to it; a Value
                            ' element completes the item and adds it to the collection, so an
                            ' entry without a Value is never stored.
                            aBox1 = New CDataItem
                            aBox1.ItemA = anIterator3.Current.Value
                        Case "Type"
                            aBox1.ItemB = anIterator3.Current.Value
                        Case "Value"
                            aBox1.ItemC = anIterator3.Current.Value
                            aCollection.Add(aBox1)
                    End Select
                    anIterator4 = anIterator3.Current.SelectChildren(XPathNodeType.Element)
                    Do While anIterator4.MoveNext = True
                        strText = anIterator4.Current.Name
                        Select Case strText
                            Case "Name"
                                aBox1 = New CDataItem
                                aBox1.ItemA = anIterator4.Current.Value
                            Case "Type"
                                aBox1.ItemB = anIterator4.Current.Value
                            Case "Value"
                                aBox1.ItemC = anIterator4.Current.Value
                                aCollection.Add(aBox1)
                        End Select
                        anIterator5 = anIterator4.Current.SelectChildren(XPathNodeType.Element)
                        Do While anIterator5.MoveNext = True
                            strText = anIterator5.Current.Name
                            Select Case strText
                                Case "Name"
                                    aBox1 = New CDataItem
                                    aBox1.ItemA = anIterator5.Current.Value
                                Case "Type"
                                    aBox1.ItemB = anIterator5.Current.Value
                                Case "Value"
                                    aBox1.ItemC = anIterator5.Current.Value
                                    aCollection.Add(aBox1)
                            End Select
                        Loop
                    Loop
                Loop
            Loop

            ' LoadingProperties stays raised for the whole bulk assignment. Each setting has its
            ' own Try, so one bad value keeps that setting's default and the rest still load.
            LoadingProperties = True
            For Each aBox1 In aCollection
                Select Case aBox1.ItemA
                    Case "ActivityTextColor"
                        Try
                            ' Stored color and font texts are passed through the MUtilities
                            ' short-string helpers before assignment.
                            Me.General.ActivityTextColor = _
                                MUtilities.GetShortColorString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            Me.General.ActivityFont = _
                                MUtilities.GetShortFontString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            Me.General.ActivityTextCase = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            Me.General.ActivityMaximumWords = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            Me.General.AnswerColor = MUtilities.GetShortColorString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            Me.General.LineSpacing = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Randomized"
                        Try
                            Me.General.Randomized = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            Me.AnswerLines.AnswerLineColor = MUtilities.GetShortColorString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            Me.AnswerLines.AnswerLineWidth = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesVisible"
                        Try
                            Me.Clues.CluesVisible = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesColor"
                        Try
                            Me.Clues.CluesColor = MUtilities.GetShortColorString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesFont"
                        Try
                            Me.Clues.CluesFont = MUtilities.GetShortFontString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankFont"
                        Try
                            Me.WordBank.WordBankFont = MUtilities.GetShortFontString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            Me.WordBank.WordBankColor = MUtilities.GetShortColorString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            Me.WordBank.WordBankVisible = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            Me.WordBank.WordBankNumbered = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            Me.WordBank.WordBankTextCase = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            Me.WordBank.WordBankWordOrder = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderVisible = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderColor = _
                                MUtilities.GetShortColorString(aBox1.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderWidth = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            Me.WordBank.WordBankColumns = aBox1.ItemC
                        Catch ex As Exception
                        End Try
                    ' Unknown names, including the group property names themselves, are ignored.
                    Case Else
                        ' Do nothing, maintain default values
                End Select

            Next
            LoadingProperties = False

            'If only loading settings, stop here

            If blnLoadSettingsOnly = True Then

                ' Settings-only callers return here, before any word data is read.
                Exit Sub

            End If

            ' Get words for the wordlist
            anIterator1 = aNav.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            ' Each Item child becomes a CWordItem that is appended to WordList.
            anIterator1.MoveNext()
            anIterator2 = anIterator1.Current.SelectChildren(XPathNodeType.Element)
            Do While anIterator2.MoveNext = True
                aWordItem = New CWordItem
                anIterator3 = anIterator2.Current.SelectChildren(XPathNodeType.Element)
                Do While anIterator3.MoveNext = True
                    strText = anIterator3.Current.Name
                    Select Case strText
                        Case "Word"
                            aWordItem.Word = anIterator3.Current.Value
                        Case "Clue"
                            aWordItem.Clue = anIterator3.Current.Value
                        Case "Selected"
                            ' Boolean.Parse accepts the "True"/"False" text written on save; any
                            ' other text throws, and the remaining load is abandoned to the outer
                            ' handler.
                            aWordItem.Selected = Boolean.Parse(anIterator3.Current.Value)
                        Case "Active"
                            aWordItem.Active = Boolean.Parse(anIterator3.Current.Value)
                        Case "Placed"
                            aWordItem.Placed = Boolean.Parse(anIterator3.Current.Value)
                        Case "WordNumber"
                            aWordItem.WordNumber = CInt(anIterator3.Current.Value)
                    End Select
                Loop
                WordList.Add(aWordItem)
            Loop

            ' Get word list file path
            anIterator1 = aNav.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            ' The word list's source path is read from the FilePath child.
            anIterator1.MoveNext()
            anIterator2 = anIterator1.Current.SelectChildren(XPathNodeType.Element)
            Do While anIterator2.MoveNext = True
                strText = anIterator2.Current.Name
                Select Case strText
                    Case "FilePath"
                        WordListFilePath = anIterator2.Current.Value
                End Select
            Loop

            ' Get active word list
            anIterator1 = aNav.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            ' Restores the word and clue snapshot that AddClues uses, since GenerateFromFile never
            ' runs GenerateActivityData.
            anIterator1.MoveNext()
            anIterator2 = anIterator1.Current.SelectChildren(XPathNodeType.Element)
            Do While anIterator2.MoveNext = True
                aWordItem = New CWordItem
                anIterator3 = anIterator2.Current.SelectChildren(XPathNodeType.Element)
                Do While anIterator3.MoveNext = True
                    strText = anIterator3.Current.Name
                    Select Case strText
                        Case "Word"
                            aWordItem.Word = anIterator3.Current.Value
                        Case "Clue"
                            aWordItem.Clue = anIterator3.Current.Value
                    End Select
                Loop
                ActiveWordList.Add(aWordItem)
            Loop

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the existing data cells from the ActivityData block of the opened file, or of the
    ''' default settings file for an unsaved activity.
    ''' </summary>
    Private Sub GetActivityData()

        Try

            Dim strSettingsFilePath As String

            ' An empty ActivityFilePath means the activity was never opened from a file, so the
            ' default settings file is used.
            If Me.ActivityFilePath = String.Empty Then
                'After the activity has finished generating its default
                '  data (gen wordlist, set up activity table, etc)
                strSettingsFilePath = MStart.Workspace.ApplicationDataFolder & "\" & _
                    Me.ActivityName.ToLower & ".xml"
            Else
                strSettingsFilePath = Me.ActivityFilePath
            End If

            ' Without the file, the cells stay empty as built.
            If File.Exists(strSettingsFilePath) = True Then
                Dim aDoc As XPathDocument
                Dim aNav As XPathNavigator
                Dim aCell As CCell
                Dim aLabel As CLabel
                Dim aPage As CPage
                Dim strText As String
                Dim anIterator1 As XPathNodeIterator
                Dim anIterator2 As XPathNodeIterator
                Dim anIterator3 As XPathNodeIterator

                Try
                    Dim readerSettings As New XmlReaderSettings
                    readerSettings.DtdProcessing = DtdProcessing.Ignore
                    readerSettings.XmlResolver = Nothing
                    Using aReader As XmlReader = XmlReader.Create(strSettingsFilePath, readerSettings)
                        aDoc = New XPathDocument(aReader)
                    End Using
                Catch ex As Exception
                    Exit Sub
                End Try

                aNav = aDoc.CreateNavigator()

                ' Get ActivityData
                anIterator1 = aNav.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                anIterator1.MoveNext()
                anIterator2 = anIterator1.Current.SelectChildren(XPathNodeType.Element)
                Do While anIterator2.MoveNext = True
                    strText = anIterator2.Current.Name.ToString
                    ' Element names carry the cell index: "Cell12" minus its first four characters
                    ' gives 12. A saved index beyond the current cell count throws, and the
                    ' remaining cells stay unfilled.
                    aCell = Me.ActivityDataTable.Cells(CInt(strText.Substring(4)))
                    anIterator3 = anIterator2.Current.SelectChildren(XPathNodeType.Element)
                    Do While anIterator3.MoveNext = True
                        strText = anIterator3.Current.Name.ToString
                        ' "Label3" minus its first five characters gives 3, the positional
                        ' connector1 label in BuildActivityDataTable's order.
                        aLabel = aCell.Labels(CInt(strText.Substring(5)))
                        Dim anIterator As XPathNodeIterator = anIterator3.Current.SelectChildren(XPathNodeType.Element)
                        Do While anIterator.MoveNext
                            ' Restores the three fields written on save; Tag1 carries the shuffled
                            ' row links that ActivityLayout follows.
                            Select Case anIterator.Current.Name
                                Case "Text"
                                    aLabel.Text = anIterator.Current.Value
                                Case "Original"
                                    aLabel.OriginalTextCase = anIterator.Current.Value
                                Case "Tag1"
                                    aLabel.Tag1 = anIterator.Current.Value
                            End Select
                        Loop
                    Loop
                Loop

                ' Drops the document and navigator references once the cells are filled.
                aDoc = Nothing
                aNav = Nothing

            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes this activity's settings block, then, unless settings only are requested, its cell
    ''' data, word list, word list path and active word list, in the layout the two loaders expect.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, _
        ByVal blnSaveSettingsOnly As Boolean)

        Try

            ' Reflection covers every public property on the runtime type, inherited ones
            ' included, and each is written as a Property element with Name and Type.
            Dim props As PropertyInfo() = Me.GetType().GetProperties()
            Dim propertyinfo As PropertyInfo
            Dim strEnumerationName As String

            ' Write the beginning of the ActivitySettings Element
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each propertyinfo In props
                ' Settings for each property
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", propertyinfo.Name)
                objXMLTextWriter.WriteElementString("Type", _
                    propertyinfo.PropertyType.Name)
                ' Property classes write their own properties; fonts and colors get no value
                strEnumerationName = propertyinfo.PropertyType.Name
                ' The match is on the type's name: Font and Color get no Value, the four settings
                ' groups write their own nested entries, and every other property writes its
                ' ToString text.
                Select Case strEnumerationName
                    Case "Font", "Color"
                        ' No value is written
                    Case "CWordLinksProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.General)
                    Case "CAnswerLineProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.AnswerLines)
                    Case "CCluesPropertiesA"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Clues)
                    Case "CWordBankPropertiesA"
                        ' The word bank group writes itself, which also covers its nested border
                        ' settings.
                        Me.WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", _
                            propertyinfo.GetValue(Me, Nothing).ToString)
                End Select
                ' Closing element
                objXMLTextWriter.WriteEndElement()
            Next

            ' Save specific activity settings
            objXMLTextWriter.WriteEndElement()

            ' Settings-only callers stop after the ActivitySettings block.
            If blnSaveSettingsOnly = True Then
                Exit Sub
            End If

            ' Save activity related information
            Dim intCellCounter As Integer = 0
            Dim intLabelCounter As Integer = 0
            Dim aLabel As CLabel
            Dim aCell As CCell

            objXMLTextWriter.WriteStartElement("ActivityData")
            intCellCounter = 0

            For Each aCell In Me.ActivityDataTable.Cells

                ' The Cell and Label numbers in element names are the positions GetActivityData
                ' parses back with Substring.
                objXMLTextWriter.WriteStartElement("Cell" & CStr(intCellCounter))
                intCellCounter += 1
                intLabelCounter = 0

                For Each aLabel In aCell.Labels

                    objXMLTextWriter.WriteStartElement("Label" & CStr(intLabelCounter))
                    objXMLTextWriter.WriteElementString("Text", aLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", aLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("Tag1", aLabel.Tag1)
                    objXMLTextWriter.WriteEndElement()
                    intLabelCounter += 1

                Next

                objXMLTextWriter.WriteEndElement()

            Next

            objXMLTextWriter.WriteEndElement()

            ' Booleans are written with ToString, giving the "True"/"False" text that
            ' LoadActivitySettings parses with Boolean.Parse.
            objXMLTextWriter.WriteStartElement("WordList")

            For Each aWordItem As CWordItem In Me.WordList

                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", aWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", aWordItem.Clue)
                objXMLTextWriter.WriteElementString("Selected", aWordItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", aWordItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", aWordItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", aWordItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            ' Only word and clue are kept for the active list, matching what LoadActivitySettings
            ' reads back.
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each aWordItem As CWordItem In Me.ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", aWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", aWordItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' A full disk is recognised by its message text and rethrown to the caller; every
            ' other error goes to the handler.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw

            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)

            End If
        End Try

    End Sub

    ''' <summary>
    ''' Renders one page at the given zoom and scroll offsets.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, _
        ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, _
        ByVal intTopOffSet As Integer, ByVal sngZoom As Single, _
        ByVal objStringFormat As StringFormat)

        Try
            Dim rec As RectangleF
            Dim rect As Rectangle
            Dim newBrush As SolidBrush
            Dim aCapsule As CCapsule
            Dim aCell As CCell
            Dim aColumn As CColumn
            Dim stringFont As Font
            Dim aLabel As CLabel
            Dim labelHeight As Single
            Dim aLine As CLine
            Dim linePen As Pen
            Dim aRectangle As CRectangle
            Dim aRow As CRow
            Dim aTable As CTable
            Dim labelLeft As Single
            Dim labelTop As Single
            Dim labelWidth As Single
            Dim lineWidth As Single
            Dim line_x1 As Single
            Dim line_x2 As Single
            Dim line_y1 As Single
            Dim line_y2 As Single

            'Respects Preferences
            Me.MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, _
                sngZoom, objStringFormat)
            Me.MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, _
                sngZoom)

            ' Clues and the word bank are drawn on every page because either may sit on a later
            ' page; the word-links table exists only on page 0.
            If intPageNumber > 0 Then
                Exit Sub
            End If

            MUtilities.CatchFontError()

            ' Connecting lines are drawn only when answers are shown. Model coordinates map as
            ' value × zoom − offset, for example X1 of 100 at zoom 1.5 with offset 20 gives 130.
            If MGlobalVariables.Global.ShowAnswers = True Then

                For Each aLine In Me.WordLinksTable.Lines

                    If aLine.Visible = True Then

                        lineWidth = aLine.Width * sngZoom
                        line_x1 = aLine.X1 * sngZoom - intLeftOffSet
                        line_x2 = aLine.X2 * sngZoom - intLeftOffSet
                        line_y1 = aLine.Y1 * sngZoom - intTopOffSet
                        line_y2 = aLine.Y2 * sngZoom - intTopOffSet

                        ' A pen is created per line with the zoomed width and disposed straight
                        ' after drawing.
                        linePen = New Pen(aLine.Color, lineWidth)
                        objGraphics.DrawLine(linePen, line_x1, line_y1, line_x2, line_y2)
                        linePen.Dispose()

                    End If

                Next

            End If
                ' Rows are drawn whether or not answers are shown.
                For Each aRow In Me.WordLinksTable.Rows

                    For Each aCell In aRow.Cells

                        labelLeft = aCell.Left * sngZoom - intLeftOffSet
                        labelTop = aCell.Top * sngZoom - intTopOffSet
                        labelWidth = aCell.Width * sngZoom
                        labelHeight = aCell.Height * sngZoom

                        For Each aLabel In aCell.Labels

                            ' Answer labels are skipped when answers are hidden, while the cell
                            ' underlines below are still drawn, leaving a blank line to write on.
                            If aLabel.Answer = True And Not MGlobalVariables.Global.ShowAnswers Then
                                Continue For
                            End If

                            labelLeft = aLabel.Left * sngZoom - intLeftOffSet
                            labelTop = aLabel.Top * sngZoom - intTopOffSet
                            labelWidth = aLabel.Width * sngZoom
                            labelHeight = aLabel.Height * sngZoom

                            rec = New RectangleF(labelLeft, labelTop, labelWidth, labelHeight)

                            ' The font size is multiplied by zoom on each draw, and the font is
                            ' disposed after its label is drawn.
                            stringFont = New Font(aLabel.Font.Name, aLabel.Font.Size * sngZoom, _
                                aLabel.Font.Style)
                            '********************************************
                            objStringFormat.LineAlignment = aLabel.Format.LineAlignment
                            ' The caller's StringFormat is overwritten with each label's own
                            ' alignment before drawing.
                            objStringFormat.Alignment = aLabel.Format.Alignment

                            newBrush = New SolidBrush(aLabel.FontColor)
                            ' ActivityLayout sets DrawInRectangle False on all six label kinds, so
                            ' labels are drawn from their top-left point without clipping.
                            If aLabel.DrawInRectangle = True Then
                                objGraphics.DrawString(aLabel.Text, stringFont, _
                                    newBrush, rec, objStringFormat)
                            Else

                                objGraphics.DrawString(aLabel.Text, stringFont, _
                                    newBrush, labelLeft, labelTop, objStringFormat)
                            End If
                            stringFont.Dispose()
                            newBrush.Dispose()

                        Next

                        ' Cell lines are the row underlines; they are drawn whatever the answer
                        ' setting.
                        For Each aLine In aCell.Lines

                            If aLine.Visible = True Then

                                lineWidth = aLine.Width * sngZoom
                                line_x1 = aLine.X1 * sngZoom - intLeftOffSet
                                line_x2 = aLine.X2 * sngZoom - intLeftOffSet
                                line_y1 = aLine.Y1 * sngZoom - intTopOffSet
                                line_y2 = aLine.Y2 * sngZoom - intTopOffSet

                                linePen = New Pen(aLine.Color, lineWidth)
                                objGraphics.DrawLine(linePen, line_x1, line_y1, line_x2, line_y2)
                                linePen.Dispose()

                            End If

                        Next

                    Next
                Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

End Class
