' Builds, saves, reloads and draws a worksheet where each sentence from the sentence collection
' appears with its words shuffled, followed by answer lines, with the original sentence shown on
' the answer view. Generate builds one three-label cell per sentence, shuffles and fills the cells
' with GenerateActivityData, sizes them with GetFormattingProperties, spreads them over page
' tables with ActivityLayout, and lets Draw paint one page table at a time. GenerateFromFile takes
' the same path but refills the cells from saved XML through GetActivityData. Refresh only
' re-sizes and re-lays out the existing cells. SaveSpecificProperties writes the XML layout that
' LoadActivitySettings and GetActivityData read back.
Option Strict On
Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Xml
Imports System.Drawing
Imports System.ComponentModel
Imports System.Resources

Imports ZallaLor.VocabularyWF3.MDataItemStructures
Imports ZallaLor.VocabularyWF3.MStart
Imports ZallaLor.VocabularyWF3.MGlobalVariables
Imports ZallaLor.VocabularyWF3.MyStructures
Imports ZallaLor.VocabularyWF3.MExceptionHandler
Imports ZallaLor.VocabularyWF3.DotNetBarExtensions
Imports ZallaLor.VocabularyWF3.DotNetMagic

<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CScrambledSentencesActivity : Inherits CSentenceActivity

#Region "Variables"
    ''' <summary>
    ''' Module name passed to HandleException by every catch block in the class, so any error is
    ''' reported against this activity.
    ''' </summary>
    Private m_strModuleName As String = "CScrambledSentencesActivity"
    ''' <summary>
    ''' Master table with one cell per sentence, in sentence order. BuildActivityDataTable creates
    ''' the cells, GenerateActivityData or GetActivityData fills their text, and
    ''' GetFormattingProperties sizes them. They are saved cell by cell in that same order.
    ''' </summary>
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' One table per page, rebuilt by ActivityLayout. Each table has a single column whose cells
    ''' are the same CCell objects held in ActivityDataTable, and Draw picks a table by page index.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Shared by all instances and only ever incremented. The title of a new activity therefore
    ''' counts every instance created in this session, e.g. the third becomes "Scrambled Sentences
    ''' 3".
    ''' </summary>
    Shared ActivityCount As Integer = 0
#End Region

#Region "Properties"
    ''' <summary>
    ''' General settings group, shown first in the grid. Its font, text and answer colours, line
    ''' spacing and Randomized flag drive formatting, drawing and the choice of sentence order.
    ''' </summary>
    Private _general As New CScrambledSentencesProperties
    <PropGridX.PropertyOrderAttribute(0)> _
    <PropGridX.DisplayName("General")> _
    Public Property General() As CScrambledSentencesProperties
        Get
            Return _general
        End Get
        Set(ByVal value As CScrambledSentencesProperties)
            _general = value
        End Set
    End Property

    ''' <summary>
    ''' Answer line settings. AnswerLineWidth becomes the stroke width of each answer line and
    ''' MyAnswerlineColor becomes its colour when GetFormattingProperties creates the lines.
    ''' </summary>
    Private _answerLines As New CAnswerLineProperties
    <PropGridX.DisplayName("Answer Lines")> _
    <PropGridX.PropertyOrderAttribute(2)> _
    Public Property AnswerLines() As CAnswerLineProperties
        Get
            Return _answerLines
        End Get
        Set(ByVal value As CAnswerLineProperties)
            _answerLines = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Wires the change events of both setting groups to the inherited DocumentRefresh and
    ''' DocumentGenerate handlers, so editing a setting in the grid triggers a refresh or a
    ''' regeneration. The handlers are bound to the objects that exist at construction; an object
    ''' later assigned through the General or AnswerLines setter gets no handlers from this code.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ActivityCount += 1
            ActivityName = "Scrambled Sentences"
            ' Points the shared property grid at this activity, so the user edits its General and
            ' AnswerLines groups.
            Display.PropertyGrid.SelectedObject = Me
            AddHandler General.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf Me.DocumentGenerate
            AddHandler AnswerLines.DocumentRefresh, AddressOf Me.DocumentRefresh
            AddHandler AnswerLines.DocumentGenerate, AddressOf Me.DocumentGenerate
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Start for a new, unsaved activity. It applies any default settings stored for this activity
    ''' type, then picks a quotation, reads print settings and shows the sentence collection
    ''' display.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            'Normal initiation at program start
            Dim strDefaultPropertyPath As String = workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ' The title number comes from the shared counter incremented in the constructor.
            ActivityTitle = ActivityName & " " & ActivityCount
            If File.Exists(strDefaultPropertyPath) = True Then
                ' Passing True stops LoadActivitySettings after the general settings, so the
                ' default file never supplies a sentence file path or saved sentences here.
                LoadActivitySettings(strDefaultPropertyPath, True)
            End If
            GetNewQuotation()
            GetPrintSettings()
            ShowSentenceCollectionDisplay()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a saved activity. The path is kept in ActivityFilePath, which GetActivityData reads
    ''' again later to refill the cells, and the title becomes the bare file name. Passing False
    ''' makes LoadActivitySettings also read the sentence collection path and the saved active
    ''' sentences.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = Path.GetFileName(strFilePath)
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowSentenceCollectionDisplay()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Start from the wizard. It loads the default settings file for this activity type when one
    ''' exists, gives the activity a numbered title and puts the worksheet title chosen in the
    ''' wizard on the first page header.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As WizardOptions)
        Try
            Dim strPropertyPath As String = String.Empty

            strPropertyPath = workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            If File.Exists(strPropertyPath) = True Then
                ' Unlike the parameterless Initiate, this passes False, so a default file that
                ' holds sentence data also contributes its collection path and active sentences.
                LoadActivitySettings(strPropertyPath, False)
            End If
            ActivityTitle = ActivityName & " " & ActivityCount

            ' LoadingProperties is raised around the header title assignment, just as
            ' LoadActivitySettings raises it around its batch of setting assignments.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False

            GetNewQuotation()
            GetPrintSettings()

            ShowSentenceCollectionDisplay()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub SelectDataFile(ByVal name As String)
        ' Hands the chosen data file name to the display that manages the sentence collection.
        Display.SelectDataFile(name)
    End Sub
    ''' <summary>
    ''' Produces a first page with no sentence cells. It neither builds, fills nor lays out data; it
    ''' only adds a page, arranges the grid, applies the saved zoom and draws.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor

            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)

            Zoom = workspace.AppSettings.Zoom

            DrawPage()

            workspace.MenuUpdate()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds a saved activity. The order matters: cells must exist before GetActivityData looks
    ''' them up by index, and GetFormattingProperties must set cell heights before ActivityLayout
    ''' paginates on them. The text comes from the file rather than from a new shuffle.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' The bar runs from 1 to 11. With sentences, the nine increments bring it to 10;
            ' without them, the five increments bring it to 6. The explicit assignment of 11 below
            ' completes it in both cases.
            workspace.MyProgressBar.Minimum = 1
            workspace.MyProgressBar.Maximum = 11
            workspace.MyProgressBar.Value = 1

            Zoom = workspace.AppSettings.Zoom

            IncrementProgressBar(1)

            PropertyGridLayout(Display.PropertyGrid)

            AddNewPage()
            IncrementProgressBar(1)

            ' The count check that follows looks at SentenceCollection, not at the active
            ' sentences just loaded; cells are built and filled only when the collection is not
            ' empty.
            LoadActiveSentences()
            IncrementProgressBar(1)

            If SentenceCollection.Count > 0 Then
                BuildActivityDataTable()
                IncrementProgressBar(1)

                ' Fills the cells from the ActivityData section of the file instead of
                ' reshuffling, so a reopened worksheet shows the same scramble it was saved with.
                GetActivityData()
                IncrementProgressBar(1)

                GetFormattingProperties()
                IncrementProgressBar(1)

                ActivityLayout()
                IncrementProgressBar(1)

            End If

            ' DrawPage runs even when there are no sentences, so the bare page is still displayed.
            DrawPage()
            IncrementProgressBar(1)

            workspace.MenuUpdate()
            IncrementProgressBar(1)

            workspace.MyProgressBar.Value = 11
            workspace.Update()

            ' The short pause keeps the full bar visible briefly before it is cleared.
            MUtilities.Pause(200)
            workspace.MyProgressBar.Value = 0
            workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            ' The Finally block resets the bar and cursor even when a step above failed.
            workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Full regeneration. It discards all pages, restarts from one page, reshuffles every sentence
    ''' through GenerateActivityData, lays the cells out again and marks the activity as changed.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            workspace.MyProgressBar.Minimum = 1
            ' The bar runs from 1 to 12. With sentences, the eight increments bring it to 9;
            ' without them, the four increments bring it to 5. The explicit assignment of 12 below
            ' completes it.
            workspace.MyProgressBar.Maximum = 12
            workspace.MyProgressBar.Value = 1

            ' Pages are cleared before AddNewPage, so ActivityLayout starts from a single first
            ' page and adds any further pages itself as cells overflow.
            Pages.Clear()
            IncrementProgressBar(1)


            AddNewPage()
            IncrementProgressBar(1)
            If SentenceCollection.Count > 0 Then

                BuildActivityDataTable()
                IncrementProgressBar(1)

                ' New sentence order and new word shuffles each time, unlike GenerateFromFile,
                ' which reuses saved text.
                GenerateActivityData()
                IncrementProgressBar(1)

                GetFormattingProperties()
                IncrementProgressBar(1)

                ActivityLayout()
                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)

            workspace.MenuUpdate()
            IncrementProgressBar(1)


            ActivityIsDirty = True

            workspace.MyProgressBar.Value = 12
            workspace.Update()

            MUtilities.Pause(200)
            workspace.MyProgressBar.Value = 0
            workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Re-renders after a setting change without touching the words. Cell text and order stay the
    ''' same, while sizes, answer line counts and positions are recomputed from the current font,
    ''' spacing and line settings. With sentences, the five increments take the bar from 1 to
    ''' exactly 6.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            workspace.MyProgressBar.Minimum = 1
            workspace.MyProgressBar.Maximum = 6
            workspace.MyProgressBar.Value = 1

            SetupDocument()
            IncrementProgressBar(1)

            If SentenceCollection.Count > 0 Then
                GetFormattingProperties()
                IncrementProgressBar(1)

                ActivityLayout()
                IncrementProgressBar(1)
            End If


            DrawPage()
            IncrementProgressBar(1)

            workspace.MenuUpdate()
            IncrementProgressBar(1)


            ' Marked as changed because formatting may differ from what was last saved.
            ActivityIsDirty = True


            workspace.MyProgressBar.Value = 6
            workspace.Update()

            MUtilities.Pause(200)
            workspace.MyProgressBar.Value = 0
            workspace.Update()

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        Finally
            workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds to the bar and repaints the workspace at once, so each step's progress is visible while
    ''' the calling method is still running.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            workspace.MyProgressBar.Value += intIncrement
            workspace.Update()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    '==================================================================================================
    'Activity Setup Subroutines
    '================================================================================================== 
    Private Sub BuildActivityDataTable()
        ' Creates one empty cell for each sentence in SentenceCollection, replacing any earlier
        ' cells. Text is filled in later by GenerateActivityData or GetActivityData, and sizes by
        ' GetFormattingProperties.
        Try
            'this routine determines the cell array and cell properties for a new activity
            Dim i As Integer = 0
            Dim intCells As Integer = 0
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objLine As CLine
            Dim objRow As CRow


            ActivityDataTable.Cells.Clear()

            intCells = SentenceCollection.Count

            'Cell Creation and properties
            For i = 0 To intCells - 1
                objCell = New CCell
                objLabel = New CLabel
                ' The labels are added as number, sentence, modifiedsentence. Everywhere else they
                ' are looked up by these keys, except in GetActivityData, which matches saved
                ' Label0 to Label2 elements by numeric position. Changing the add order changes
                ' which saved text lands in which label.
                objCell.Labels.Add(objLabel, "number")
                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "sentence")
                objLabel = New CLabel
                objCell.Labels.Add(objLabel, "modifiedsentence")

                'Activity Data Table
                ActivityDataTable.Cells.Add(objCell)
            Next i
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sizes every cell in ActivityDataTable from the current settings. The labels must already
    ''' hold their text, because widths and heights are measured from it. Only heights and widths
    ''' are set here; ActivityLayout assigns the positions.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim objCell As CCell
        Dim ColWidth As Single
        Dim objLabel As CLabel
        Dim objLine As CLine
        Dim sngTempHeight As Single = 0.0F
        Dim sngTotalHeight As Single = 0.0F
        Dim sngSingleLineHeight As Single = 0.0F
        Dim sngSpaceWidth As Single = 0.0F
        Dim intLineSpacing As Integer = 0
        Dim sngAnswerWidth As Single = 0.0F
        Dim sngMaxSentenceWidth As Single = 0.0F
        Dim intLines As Integer = 0
        Dim sngAnswerBoxHeight As Single = 0.0F
        Dim sngNumberSpace As Single = 0.0F
        Dim sngOffSet As Single = 0.0F
        Dim intMaxLines As Integer = 0

        'this routine determines the formatting properties for the activity
        Try
            ' The data table spans the first page's work area, and every cell takes that full
            ' width as a single column.
            ActivityDataTable.Width = Pages.Item(0).WorkArea.Width
            ActivityDataTable.Left = Pages.Item(0).WorkArea.Left
            ' Height of one line of text in the activity font, measured on sample text; used as
            ' the number label's height.
            sngSingleLineHeight = MUtilities.GetSingleLineStringHeight("SomeText", General.MyActivityFont)
            ' Reserves a number column wide enough for the widest number: "100." once there are
            ' more than 99 cells, otherwise "99.". ActivityLayout repeats this rule, so both use
            ' the same width.
            If ActivityDataTable.Cells.Count > 99 Then
                sngNumberSpace = MUtilities.GetStringWidth("100.", General.MyActivityFont)
            Else
                sngNumberSpace = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If
            sngAnswerBoxHeight = CSng(General.LineSpacing)
            ColWidth = Pages.Item(0).WorkArea.Width
            sngOffSet = 20.0F

            'Cell Formatting
            For Each objCell In ActivityDataTable.Cells

                objCell.Width = ColWidth

                'Number Label Formatting
                objLabel = objCell.Labels("number")
                ' The number label is drawn at a point rather than wrapped, so its width is just
                ' its measured text width. ActivityLayout uses that width to right-align it within
                ' the number column.
                objLabel.DrawInRectangle = False
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                objLabel.Width = MUtilities.GetStringWidth(objLabel.Text, objLabel.Font)
                objLabel.Height = sngSingleLineHeight

                'Modified Sentence Formatting
                objLabel = objCell.Labels("modifiedsentence")
                objLabel.DrawInRectangle = True
                objLabel.FontColor = General.MyActivityTextColor
                objLabel.Font = General.MyActivityFont
                ' Both sentence labels take the cell width minus the number column. Their height
                ' is the wrapped text height at that width plus 4 units of padding.
                objLabel.Width = CInt(objCell.Width - CSng(sngNumberSpace))

                objLabel.Height = MUtilities.GetLabelHeight(objLabel) + 4.0F

                'Sentence Formatting
                objLabel = objCell.Labels("sentence")
                objLabel.DrawInRectangle = True
                objLabel.FontColor = General.MyAnswerColor
                objLabel.Font = General.MyActivityFont
                ' Answer = True makes Draw skip this label unless answers are being shown.
                objLabel.Answer = True

                ' Answer line count is estimated from the unwrapped width of the original sentence
                ' compared with the column width, plus one. CInt rounds to the nearest whole
                ' number, with halves going to even: a 900-wide sentence in a 600 column gives
                ' 1.5, rounded to 2, so 3 lines; a 500-wide one gives 0.83, rounded to 1, so 2
                ' lines.
                sngAnswerWidth = MUtilities.GetStringWidth(objLabel.Text, objLabel.Font)
                intLines = CInt(sngAnswerWidth / ColWidth) + 1

                objLabel.Width = CInt(objCell.Width - CSng(sngNumberSpace))
                objLabel.Height = MUtilities.GetLabelHeight(objLabel) + 4.0F

                ' Lines are cleared first so that repeated refreshes do not pile up extra answer
                ' lines.
                objCell.Lines.Clear()

                For j = 0 To intLines - 1
                    objLine = New CLine
                    ' A line's Width is its stroke thickness, which Draw uses as the pen width. X
                    ' and Y positions are set later by ActivityLayout.
                    objLine.Width = CSng(AnswerLines.AnswerLineWidth)
                    objLine.Color = AnswerLines.MyAnswerlineColor
                    objCell.Lines.Add(objLine)
                Next j

                sngAnswerBoxHeight = intLines * CInt(General.LineSpacing)

                ' Cell height is the scrambled label, plus one LineSpacing per answer line, plus
                ' one more LineSpacing. For example, label 24, 3 lines, spacing 30 gives 24 + 90 +
                ' 30 = 144. ActivityLayout puts the first line one spacing below the label, so the
                ' lines sit at 54, 84 and 114 and the cell ends one spacing after the last.
                objCell.Height = objCell.Labels("modifiedsentence").Height + sngAnswerBoxHeight + CSng(General.LineSpacing)
                ' Heights can be easy if you set them up like this...
                sngTotalHeight += objCell.Height
            Next objCell
            ' Total height as one unbroken column, before ActivityLayout splits the cells across
            ' pages.
            ActivityDataTable.Height = sngTotalHeight
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places the cells top to bottom on pages. Each page gets a CTable with one column covering
    ''' its work area, and cells are appended while they fit. It needs the heights from
    ''' GetFormattingProperties. Because the cells are shared with ActivityDataTable, the positions
    ''' set here are what Draw uses.
    ''' </summary>
    Private Sub ActivityLayout()
        Dim p As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim l As Integer = 0
        Dim z As Integer = 0
        Dim intSentence As Integer = 0
        Dim objCell As CCell
        Dim objCol As CColumn
        Dim objLabel As CLabel
        Dim objLine As CLine
        Dim objTable As CTable
        Dim objNewTable As CTable
        Dim sngCurrentSpaceLeft As Single = 0.0F
        Dim sngCurrentTop As Single = 0.0F
        Dim sngNumberSpace As Single = 0.0F
        Dim intPages As Integer = 0
        Dim sngResponseY As Single = 0.0F
        Dim sngEndBuffer As Single = 0.0F
        Dim sngHeight As Single = 0.0F

        'this routine lays out the cells
        Try

            ' Page tables are rebuilt from nothing on every call. The first one uses the work area
            ' of the page that already exists.
            ActivityPageTables.Clear()

            objTable = New CTable
            objTable.Height = Pages(0).WorkArea.Height
            objTable.Width = Pages(0).WorkArea.Width
            objTable.Left = Pages(0).WorkArea.Left
            objTable.Top = Pages(0).WorkArea.Top

            objCol = New CColumn
            objCol.Left = objTable.Left
            objCol.Width = objTable.Width
            objTable.Columns.Add(objCol)

            ActivityPageTables.Add(objTable)

            intSentence = ActivityDataTable.Cells.Count

            sngCurrentSpaceLeft = objTable.Height
            sngCurrentTop = objTable.Top

            j = 0
            l = 0

            For Each objCell In ActivityDataTable.Cells
                ' A new page starts when the remaining height cannot hold the cell. For example,
                ' with a 1000-high page and 400-high cells, two cells fit and leave 200, so the
                ' third goes to page two. The check runs once per cell, so a cell taller than a
                ' whole page is still placed on the fresh page.
                If sngCurrentSpaceLeft < objCell.Height Then

                    ' AddNewPage returns a table describing the new page's work area. Its size and
                    ' position are copied into a fresh single-column table for that page.
                    objNewTable = AddNewPage()
                    objTable = New CTable
                    objTable.Width = objNewTable.Width
                    objTable.Left = objNewTable.Left
                    objTable.Top = objNewTable.Top
                    objTable.Height = objNewTable.Height
                    objCol = New CColumn
                    objCol.Left = objTable.Left
                    objCol.Width = objTable.Width
                    objTable.Columns.Add(objCol)
                    sngCurrentTop = objTable.Top
                    sngCurrentSpaceLeft = objTable.Height
                    ActivityPageTables.Add(objTable)
                End If
                objCell.Top = sngCurrentTop

                'Set Label Cell Position
                objCell.Labels.Item("number").Top = sngCurrentTop
                objCell.Labels.Item("modifiedsentence").Top = sngCurrentTop
                ' The number and scrambled labels share the cell top. The original sentence label
                ' sits directly below the scrambled one, so on the answer view it occupies the
                ' space where the answer lines are drawn.
                objCell.Labels.Item("sentence").Top = sngCurrentTop + objCell.Labels.Item("modifiedsentence").Height

                'Set Line Cell Position
                sngResponseY = objCell.Top + objCell.Labels.Item("modifiedsentence").Height + CSng(General.LineSpacing)

                For Each objLine In objCell.Lines
                    objLine.Y1 = sngResponseY
                    objLine.Y2 = sngResponseY
                    sngResponseY += CSng(General.LineSpacing)

                Next objLine

                objTable.Columns(0).Cells.Add(objCell)

                sngCurrentTop = objCell.Top + objCell.Height
                ' Column height builds up cell by cell; it is used below to shrink each page table
                ' to its content.
                objTable.Columns(0).Height += objCell.Height
                sngCurrentSpaceLeft -= objCell.Height

            Next objCell

            ' Each page table's height is reduced from the full work area to its tallest column,
            ' which is the height of the cells actually placed on that page.
            For Each objTable In ActivityPageTables
                sngHeight = 0.0F
                For Each objCol In objTable.Columns
                    If objCol.Height > sngHeight Then
                        sngHeight = objCol.Height
                    End If
                Next objCol
                objTable.Height = sngHeight
            Next objTable

            ' Same number-column rule as GetFormattingProperties, so label widths computed there
            ' match the positions set here.
            If intSentence > 99 Then
                sngNumberSpace = MUtilities.GetStringWidth("100.", General.MyActivityFont)
            Else
                sngNumberSpace = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If

            For Each objTable In ActivityPageTables
                For Each objCol In objTable.Columns
                    For Each objCell In objCol.Cells
                        objCell.Left = objCol.Left
                        objCell.Left = objCol.Left
                        ' The number label is right-aligned so that it ends at the cell's left
                        ' edge plus the number column width. Both sentence labels start 5 units
                        ' after the number's end. For example, cell left 50, column 20 and "7." 12
                        ' wide put the number at 58 and the sentences at 75.
                        objCell.Labels.Item("number").Left = objCell.Left + sngNumberSpace - objCell.Labels.Item("number").Width
                        objCell.Labels.Item("sentence").Left = objCell.Labels.Item("number").Left + objCell.Labels.Item("number").Width + 5.0F
                        objCell.Labels.Item("modifiedsentence").Left = objCell.Labels.Item("number").Left + objCell.Labels.Item("number").Width + 5.0F


                        For Each objLine In objCell.Lines
                            ' Each answer line runs from the sentence labels' left edge to the
                            ' cell's right edge, so it lines up under the text above it.
                            objLine.X1 = objCell.Labels.Item("sentence").Left
                            objLine.X2 = objCell.Left + objCell.Width
                        Next objLine

                    Next objCell
                Next objCol
            Next objTable
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the sentence order, shuffles the words of each sentence, and writes number, original
    ''' and scrambled text into the cells. ActiveSentences is replaced on every call, so each
    ''' Generate produces a new scramble. Cells must already exist, one per sentence.
    ''' </summary>
    Public Sub GenerateActivityData()
        Dim j As Integer = 0
        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim intOrder() As Integer
        Dim intWordCount As Integer = 0
        Dim objCell As CCell
        Dim objLabel As CLabel
        Dim objRow As CRow
        Dim objRandomGenerator As CRandomGenerator
        Dim objTempSentence As CSentence
        Dim strSentence As String = String.Empty
        Dim strTempString As String = String.Empty
        Dim strSentenceEnd As String = String.Empty
        Dim strSentenceFirstWord As String = String.Empty
        Dim strFirstLetterOfSentence As String = String.Empty
        Dim strWordsInSentence As String = String.Empty
        Dim strTempSentence() As String

        'this routine generates the data that will be used for this activity
        Try
            j = 0
            objRandomGenerator = New CRandomGenerator

            'create active sentence collection
            ActiveSentences.Clear()

            'Randomized
            If General.Randomized = "Yes" Then
                ReDim intOrder(SentenceCollection.Count - 1)
                objRandomGenerator.RandomNumbers(intOrder)

                For j = 0 To SentenceCollection.Count - 1
                    ' A new CSentence is made for each entry, so the ModifiedText set below
                    ' belongs to the ActiveSentences entries, not to the collection's own
                    ' sentences.
                    objTempSentence = New CSentence
                    objTempSentence.Text = SentenceCollection.Item(intOrder(j)).Text
                    ActiveSentences.Add(objTempSentence)
                Next j

                'Not Randomized
            Else
                For j = 0 To SentenceCollection.Count - 1
                    objTempSentence = New CSentence
                    objTempSentence.Text = SentenceCollection.Item(j).Text
                    ActiveSentences.Add(objTempSentence)
                Next j
            End If

            k = 0
            strSentence = String.Empty
            strTempString = String.Empty
            intWordCount = 0
            i = 0
            strSentenceEnd = String.Empty
            strSentenceFirstWord = String.Empty
            strFirstLetterOfSentence = String.Empty
            strWordsInSentence = String.Empty

            For Each objTempSentence In ActiveSentences
                strTempString = objTempSentence.Text.Trim

                'save end of the sentence and remove it from the temp string
                strSentenceEnd = strTempString.Substring(strTempString.Length - 1, 1)
                strTempString = strTempString.Remove(strTempString.Length - 1, 1)
                ' The whole sentence is lower-cased before splitting, so every capital, including
                ' names, is lost. Only the first letter of the new first word is capitalised
                ' again.
                strTempString = strTempString.ToLower
                ' Words are split on single spaces. Two spaces in a row produce an empty word,
                ' which is shuffled like any other.
                strTempSentence = Split(strTempString, " ", , CompareMethod.Binary)

                intWordCount = UBound(strTempSentence) + 1
                ReDim intOrder(intWordCount - 1)

                ' The order array is resized to the word count; its filled values decide which
                ' original word goes in each position.
                objRandomGenerator.RandomNumbers(intOrder)
                strSentence = String.Empty

                For k = 0 To intWordCount - 1
                    ' For example, the words "the", "cat", "sat" with order 2, 0, 1 give "Sat the
                    ' cat", and the saved "." makes it "Sat the cat.". If the first word picked is
                    ' blank, nothing is capitalised and the result begins with the next word after
                    ' a leading space.
                    If k = 0 Then
                        strWordsInSentence = strTempSentence(intOrder(k)).ToString
                        If strWordsInSentence.Trim <> String.Empty Then
                            strFirstLetterOfSentence = strWordsInSentence.Substring(0, 1).ToUpper
                            strWordsInSentence = strWordsInSentence.Remove(0, 1)

                            strSentence = strFirstLetterOfSentence & strWordsInSentence
                        End If

                    Else
                        strSentence += " " & strTempSentence(intOrder(k)).ToString
                    End If
                Next k

                objTempSentence.ModifiedText = strSentence & strSentenceEnd

            Next objTempSentence

            j = 0
            ' Cells and ActiveSentences both come from SentenceCollection.Count, so they pair up
            ' index by index. Numbers are 1-based, e.g. the third cell gets "3.".
            For Each objCell In ActivityDataTable.Cells
                objCell.Labels("number").Text = CStr(j + 1) & "."
                objCell.Labels("sentence").Text = ActiveSentences(j).Text
                objCell.Labels("modifiedsentence").Text = ActiveSentences(j).ModifiedText
                j += 1
            Next objCell
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads an activity XML file in two phases. The settings are always applied. Unless
    ''' blnLoadSettingsOnly is True, the sentence collection path and the saved active sentences are
    ''' read as well.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            Dim objFile As XPath.XPathDocument
            Dim objDoc As XPath.XPathNavigator
            Dim itNext, itActivitySettings, it3rdLevel, it4thLevel, it5thLevel As XPath.XPathNodeIterator
            Dim strNodeName, strName, strType As String
            Dim objDataItem As CDataItem

            ' The base class loads the common settings from the same file first; per the note in
            ' SaveSpecificProperties, fonts and colours are saved through the common settings.
            LoadCommonActivitySettings(strFilePath)

            Dim objGeneralProperties As New CDataCollection
            Dim objTempProperties As New CDataCollection

            'create document
            Try
                Dim objReaderSettings As New XmlReaderSettings
                ' The reader refuses DTDs and resolves no external resources. A file that cannot
                ' be opened or parsed ends the load silently, after the common settings have
                ' already been applied.
                objReaderSettings.DtdProcessing = DtdProcessing.Prohibit
                objReaderSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objFile = New XPath.XPathDocument(objReader)
                End Using
            Catch
                Exit Sub
            End Try

            objDoc = objFile.CreateNavigator()


            ' Only elements in the "Schoolhouse Technologies" namespace URI match.
            itActivitySettings = objDoc.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            itActivitySettings.MoveNext()

            'Load Labels
            itNext = itActivitySettings.Current.SelectChildren(XPath.XPathNodeType.Element)

            While itNext.MoveNext()
                it3rdLevel = itNext.Current.SelectChildren(XPath.XPathNodeType.Element)

                ' Inside each Property element, a data item is created at Name, given its Type,
                ' and stored at Value. The three must appear in Name, Type, Value order, which is
                ' how SaveSpecificProperties writes them.
                While it3rdLevel.MoveNext
                    strNodeName = it3rdLevel.Current.Name
                    Select Case strNodeName
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = it3rdLevel.Current.Value

                        Case "Type"
                            objDataItem.ItemB = it3rdLevel.Current.Value

                        Case "Value"
                            objDataItem.ItemC = it3rdLevel.Current.Value
                            objGeneralProperties.Add(objDataItem)

                    End Select

                    ' The same Name/Type/Value matching is repeated one and two levels deeper.
                    ' Groups nested under a property element land in the same flat list and are
                    ' matched by name like top-level ones.
                    it4thLevel = it3rdLevel.Current.SelectChildren(XPath.XPathNodeType.Element)
                    While it4thLevel.MoveNext
                        strNodeName = it4thLevel.Current.Name
                        Select Case strNodeName
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = it4thLevel.Current.Value

                            Case "Type"
                                objDataItem.ItemB = it4thLevel.Current.Value

                            Case "Value"
                                objDataItem.ItemC = it4thLevel.Current.Value
                                objGeneralProperties.Add(objDataItem)

                        End Select

                        it5thLevel = it4thLevel.Current.SelectChildren(XPath.XPathNodeType.Element)

                        While it5thLevel.MoveNext
                            strNodeName = it5thLevel.Current.Name
                            Select Case strNodeName
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = it5thLevel.Current.Value

                                Case "Type"
                                    objDataItem.ItemB = it5thLevel.Current.Value

                                Case "Value"
                                    objDataItem.ItemC = it5thLevel.Current.Value
                                    objGeneralProperties.Add(objDataItem)

                            End Select
                        End While
                    End While
                End While
            End While

            ' LoadingProperties stays raised for the whole batch of assignments and is lowered
            ' only after the last one.
            LoadingProperties = True

            'Load general properties
            For Each objDataItem In objGeneralProperties
                ' Matching uses the Name text held in ItemA, and the value comes from ItemC; the
                ' saved Type text is not consulted. Names not listed fall through to Case Else and
                ' are ignored.
                strType = objDataItem.ItemA

                Select Case strType
                    Case "ActivityTextColor"
                        Try
                            ' Colours and fonts are converted from their saved strings by
                            ' MUtilities. Each assignment has its own Try, so a value that fails
                            ' leaves that one setting unchanged while the rest still load.
                            General.ActivityTextColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                            'Catch any errors that are occurring with the cancel button.
                        End Try

                    Case "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                            'Catch and ignore errors finding fonts, this was happening on a computer with limited fonts
                        End Try

                    Case "AnswerColor"
                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                            'Catch any errors that are occurring with the cancel button.
                        End Try

                    Case "LineSpacing"
                        Try
                            General.LineSpacing = objDataItem.ItemC
                        Catch ex As Exception
                            'Catch any errors that are occurring with the cancel button.
                        End Try

                    Case "Randomized"
                        Try
                            General.Randomized = objDataItem.ItemC
                        Catch ex As Exception
                            'Catch any errors that are occurring with the cancel button.
                        End Try

                    Case "AnswerLineColor"
                        Try
                            AnswerLines.AnswerLineColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                            'Catch any errors that are occurring with the cancel button.
                        End Try

                    Case "AnswerLineWidth"
                        Try
                            AnswerLines.AnswerLineWidth = objDataItem.ItemC
                        Catch ex As Exception
                            'Catch any errors that are occurring with the cancel button.
                        End Try

                    Case Else

                End Select
            Next objDataItem

            LoadingProperties = False

            'Skip rest of routine if only loading settings
            If blnLoadSettingsOnly = True Then
                Exit Sub
            End If

            'Load sentence collection filepath and active sentences
            itNext = objDoc.SelectDescendants("SentenceCollectionFilePath", "Schoolhouse Technologies", True)
            itNext.MoveNext()

            itActivitySettings = itNext.Current.SelectChildren(XPath.XPathNodeType.Element)
            While itActivitySettings.MoveNext()
                strName = itActivitySettings.Current.Name
                If strName = "FilePath" Then
                    SentenceCollectionFilePath = itActivitySettings.Current.Value
                End If
            End While

            ' Each Item becomes a CSentence holding its Sentence and ModifiedSentence text. Items
            ' are appended to ActiveSentences, which is not cleared in this method.
            itNext = objDoc.SelectDescendants("ActiveSentences", "Schoolhouse Technologies", True)
            itNext.MoveNext()

            Dim objTempSentence As CSentence

            itActivitySettings = itNext.Current.SelectChildren(XPath.XPathNodeType.Element)
            While itActivitySettings.MoveNext()
                objTempSentence = New CSentence
                it3rdLevel = itActivitySettings.Current.SelectChildren(XPath.XPathNodeType.Element)

                While it3rdLevel.MoveNext
                    strName = it3rdLevel.Current.Name
                    If strName = "Sentence" Then
                        objTempSentence.Text = it3rdLevel.Current.Value
                    ElseIf strName = "ModifiedSentence" Then
                        objTempSentence.ModifiedText = it3rdLevel.Current.Value
                    End If
                End While

                ActiveSentences.Add(objTempSentence)
            End While

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refills the label text of existing cells from the ActivityData section of the activity file:
    ''' ActivityFilePath when set, otherwise the default settings file. The cells must already
    ''' exist, created by BuildActivityDataTable, since saved cells are looked up by index.
    ''' </summary>
    Private Sub GetActivityData()
        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim j As Integer = 0
        Dim strActivityFileName As String = String.Empty
        Dim objFile As XPath.XPathDocument
        Dim objDoc As XPath.XPathNavigator
        Dim strCellInt As String = String.Empty
        Dim strLabelInt As String = String.Empty
        Dim itNext, itLabelData As XPath.XPathNodeIterator
        Dim it3rdLevel, it4thLevel As XPath.XPathNodeIterator
        Dim strNodeName As String = String.Empty
        Dim objCell As CCell
        Dim objLabel As CLabel
        Dim objPage As CPage


        'This routine Gets the Activity Data from Generate From File, (when an Activity is selected)
        Try
            ' An empty ActivityFilePath means the activity was not opened from a file, so the
            ' default settings file named after the activity is used.
            If ActivityFilePath = String.Empty Then
                strActivityFileName = MStart.workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strActivityFileName = ActivityFilePath
            End If

            If File.Exists(strActivityFileName) = True Then

                'create document
                Try
                    Dim objReaderSettings As New XmlReaderSettings
                    objReaderSettings.DtdProcessing = DtdProcessing.Prohibit
                    objReaderSettings.XmlResolver = Nothing
                    Using objReader As XmlReader = XmlReader.Create(strActivityFileName, objReaderSettings)
                        objFile = New XPath.XPathDocument(objReader)
                    End Using
                Catch
                    Exit Sub
                End Try

                objDoc = objFile.CreateNavigator()


                itNext = objDoc.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                itNext.MoveNext()

                itLabelData = itNext.Current.SelectChildren(XPath.XPathNodeType.Element)

                While itLabelData.MoveNext()
                    strCellInt = itLabelData.Current.Name.ToString
                    ' The cell index is the element name after its first 4 characters, so "Cell12"
                    ' gives 12. Labels are handled the same way after 5 characters, so "Label2"
                    ' gives 2. These names come from SaveSpecificProperties.
                    objCell = ActivityDataTable.Cells.Item(CInt(strCellInt.Substring(4)))

                    it3rdLevel = itLabelData.Current.SelectChildren(XPath.XPathNodeType.Element)

                    While it3rdLevel.MoveNext
                        strLabelInt = it3rdLevel.Current.Name.ToString
                        objLabel = objCell.Labels.Item(CInt(strLabelInt.Substring(5)))

                        it4thLevel = it3rdLevel.Current.SelectChildren(XPath.XPathNodeType.Element)

                        While it4thLevel.MoveNext
                            strNodeName = it4thLevel.Current.Name
                            Select Case strNodeName
                                ' Text, Original and State are the three values
                                ' SaveSpecificProperties writes per label. State is parsed back
                                ' into the Blank flag.
                                Case "Text"
                                    objLabel.Text = it4thLevel.Current.Value
                                Case "Original"
                                    objLabel.OriginalTextCase = it4thLevel.Current.Value
                                Case "State"
                                    objLabel.Blank = MUtilities.GetBooleanFromString(it4thLevel.Current.Value)
                            End Select
                        End While
                    End While
                End While

                objFile = Nothing
                objDoc = Nothing
            End If

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    'Methods come here.
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        ' Writes the activity-specific XML. ActivitySettings is always written. Unless
        ' blnSaveSettingsOnly is True, it also writes ActivityData, SentenceCollectionFilePath and
        ' ActiveSentences, the sections that GetActivityData and LoadActivitySettings read back.
        Try
            Dim objProperties() As Reflection.PropertyInfo
            Dim objProperty As Reflection.PropertyInfo
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objPage As CPage

            Dim strOpening, strClosing As String
            Dim i, j As Integer
            Dim objTempSentence As CSentence

            ' Takes every public property of the runtime type, inherited ones included. Each is
            ' written as a Property element with its Name and Type.
            objProperties = Me.GetType.GetProperties

            'write settings
            objXMLTextWriter.WriteStartElement("ActivitySettings")

            'write properties
            For Each objProperty In objProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                Select Case objProperty.PropertyType.Name

                    ' Font and Color properties get only Name and Type here, no Value.
                    Case "Font", "Color"
                        'Now handled by SaveCommonActivitySettings, because of license issues

                    Case "CScrambledSentencesProperties"
                        ' Both setting groups are written through MUtilities.SaveProperties,
                        ' inside their own Property element.
                        MUtilities.SaveProperties(objXMLTextWriter, General)


                    Case "CAnswerLineProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, AnswerLines)

                    Case Else
                        ' Any other property is saved as its ToString text. The loader ignores it
                        ' unless its name matches one of the keys it handles.
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()

            Next

            objXMLTextWriter.WriteEndElement()

            'Skip rest of routine if only saving settings
            If blnSaveSettingsOnly = True Then
                Exit Sub
            End If

            i = 0
            j = 0

            'ActivityDataTable

            objXMLTextWriter.WriteStartElement("ActivityData")
            ' Cells are numbered from 0 in ActivityDataTable order, and labels from 0 in
            ' enumeration order, giving names such as "Cell3" and "Label1" that GetActivityData
            ' decodes by position.
            i = 0
            For Each objCell In ActivityDataTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & CStr(i))
                i += 1
                j = 0

                For Each objLabel In objCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(j))
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", (objLabel.Blank).ToString)
                    objXMLTextWriter.WriteEndElement()
                    j += 1
                Next

                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            'SentenceCollectionFilePath
            objXMLTextWriter.WriteStartElement("SentenceCollectionFilePath")
            objXMLTextWriter.WriteElementString("FilePath", SentenceCollectionFilePath)
            objXMLTextWriter.WriteEndElement()

            'ActiveSentences
            objXMLTextWriter.WriteStartElement("ActiveSentences")
            ' Both the original and the scrambled text are saved, so a reloaded activity keeps the
            ' same scramble.
            For Each objTempSentence In ActiveSentences
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Sentence", objTempSentence.Text)
                objXMLTextWriter.WriteElementString("ModifiedSentence", objTempSentence.ModifiedText)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' Only a disk-full error, recognised by its message text, is rethrown to the caller;
            ' every other error goes to HandleException.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub

    'Activity specific methods come here.
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        ' Paints one page, chosen by index in ActivityPageTables. Model positions are multiplied
        ' by the zoom and shifted by the scroll offsets. Labels are drawn first, then answer lines
        ' when answers are hidden.
        Dim objRectangle, objSentenceRect As RectangleF
        Dim objFormat As StringFormat
        Dim objFont As Font
        Dim objLabel As CLabel
        Dim objCell As CCell
        Dim objRow As CRow
        Dim objBrush As SolidBrush
        Dim objPen As Pen
        Dim objSentenceBox As CRectangle
        Dim dblRowHeight As Double = 0.0F
        Dim intPen As Integer = 0
        Dim sngWidth As Single = 0.0F
        Dim sngHeight As Single = 0.0F
        Dim sngTop As Single = 0.0F
        Dim sngLeft As Single = 0.0F
        Dim sngLeftTemp As Single = 0.0F
        Dim sngCurrentTop As Single = 0.0F
        Dim UnderlineSize As Single = 0.0F
        Dim objCol As CColumn
        Dim objTable As CTable
        Dim objLine As CLine
        Dim objBlankRectangle As Rectangle
        Dim objSentenceCapsule As CCapsule
        Dim objSentence As CSentence
        Dim objTestRectangle As RectangleF
        Dim r1 As RectangleF
        Dim sngLeftOffSet As Single = 0.0F
        Dim sngTopOffSet As Single = 0.0F
        Dim sngX2 As Single = 0.0F
        Dim sngY2 As Single = 0.0F
        Dim i, j As Integer
        Dim objCurrentTable As CTable
        Try

            ' A page index past the last page table draws nothing.
            If intPageNumber > ActivityPageTables.Count - 1 Then
                Exit Sub
            End If

            MUtilities.CatchFontError()

            objTable = ActivityPageTables.Item(intPageNumber)

            For Each objCol In objTable.Columns
                For Each objCell In objCol.Cells
                    ' These cell-level offsets are overwritten by the per-label values below
                    ' before any drawing uses them.
                    sngTopOffSet = objCell.Top * sngZoom - intTopOffSet
                    sngLeftOffSet = objCell.Left * sngZoom - intLeftOffSet

                    sngWidth = objCell.Width * sngZoom
                    sngHeight = objCell.Height * sngZoom

                    ' Labels with Answer set, which is the original sentence, are skipped unless
                    ' ShowAnswers is on, so the worksheet shows only the number and the scrambled
                    ' text.
                    For Each objLabel In objCell.Labels
                        'Don't draw the label if it is set to not display on the answer page
                        If objLabel.Answer = True And MGlobalVariables.[Global].ShowAnswers = False Then Continue For

                        ' Screen position is model value times zoom minus offset. For example, top
                        ' 100 at zoom 1.5 with a top offset of 30 gives 120.
                        sngLeftOffSet = objLabel.Left * sngZoom - intLeftOffSet
                        sngTopOffSet = objLabel.Top * sngZoom - intTopOffSet
                        sngWidth = objLabel.Width * sngZoom
                        sngHeight = objLabel.Height * sngZoom

                        r1 = New RectangleF(sngLeftOffSet, sngTopOffSet, sngWidth, sngHeight)
                        objRectangle = r1

                        ' Font size is scaled by the zoom. A new font and brush are made for each
                        ' label and disposed right after drawing.
                        objFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                        ' The caller's StringFormat is changed to each label's alignment, so after
                        ' Draw returns it holds the alignment of the last label drawn.
                        objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                        objStringFormat.Alignment = objLabel.Format.Alignment
                        objBrush = New SolidBrush(objLabel.FontColor)

                        ' Sentence labels wrap inside their scaled rectangle. The number label,
                        ' whose DrawInRectangle is False, is drawn from its top-left point without
                        ' wrapping.
                        If objLabel.DrawInRectangle Then
                            objGraphics.DrawString(objLabel.Text, objFont, objBrush, objRectangle, objStringFormat)
                        Else
                            objGraphics.DrawString(objLabel.Text, objFont, objBrush, sngLeftOffSet, sngTopOffSet, objStringFormat)
                        End If
                        objFont.Dispose()
                        objBrush.Dispose()

                    Next

                    ' Answer lines are drawn only when answers are hidden; on the answer view the
                    ' original sentence fills that space instead.
                    If MGlobalVariables.[Global].ShowAnswers = False Then
                        For Each objLine In objCell.Lines
                            If objLine.Visible Then
                                'Draw Line

                                UnderlineSize = objLine.Width * sngZoom

                                sngLeftOffSet = objLine.X1 * sngZoom - intLeftOffSet
                                sngX2 = objLine.X2 * sngZoom - intLeftOffSet

                                sngTopOffSet = objLine.Y1 * sngZoom - intTopOffSet
                                sngY2 = objLine.Y2 * sngZoom - intTopOffSet

                                ' The pen thickness is the line's Width scaled by the zoom, so
                                ' lines thicken with the text when zoomed.
                                objPen = New Pen(objLine.Color, UnderlineSize)

                                objGraphics.DrawLine(objPen, sngLeftOffSet, sngTopOffSet, sngX2, sngY2)
                                objPen.Dispose()

                            End If
                        Next objLine
                    End If
                Next objCell
            Next objCol
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

End Class
