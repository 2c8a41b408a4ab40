' Turns a block of text into a punctuation worksheet. GenerateActivityData strips the selected
' marks, and optionally capitals, from TextBlock.Text into ModifiedTextBlock, tallying each
' removal in PunctuationList. ActivityLayout then wraps both texts with GetTextLines and spreads
' the lines over TextPages and ModifiedTextPages, one entry per page. It can also have
' AddAnswerBank place the tally after the text. Draw shows the original text when answers are
' shown and the stripped text otherwise. Settings round-trip through XML: SaveSpecificProperties
' writes Name/Type/Value groups that LoadActivitySettings reads back, with the text kept in a
' separate TextBlock element.
Option Strict On
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

''' <summary>
''' SaveSpecificProperties finds public properties by reflection, so adding a public property to
''' this class adds a Property entry to every saved file.
''' </summary>
<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CPunctuationActivity
    Inherits CTextActivity
    ''' <summary>
    ''' Shared by all instances and raised by each constructor call; this class never lowers it.
    ''' Titles built from it therefore number activities in creation order, e.g. the third one
    ''' created in a session is titled "Punctuation 3".
    ''' </summary>
    Private Shared ActivityCount As Integer = 0
    ''' <summary>
    ''' Passed to MExceptionHandler.HandleException by the catch blocks below to identify where an
    ''' error came from.
    ''' </summary>
    Private m_strModuleName As String = "CPunctuationActivity"
    '------------------------------------
    'Datatables to store activity data
    Public ActivityDataTable As New CTable
    Public ActivityPageTables As New CTableCollection
    '------------------------------------
    'Answer Bank object
    Public MyWordBank As New CWordBank2
    '------------------------------------
    Public ModifiedTextBlock As New CLabel
    '------------------------------------
    Public TextPages As New CTextPageCollection
    ''' <summary>
    ''' TextPages and ModifiedTextPages hold one CTextPage per document page, indexed by page number
    ''' in Draw. TextPages carries the original text, with a height that grows per line. The pages
    ''' here carry the stripped text and keep the full work-area height.
    ''' </summary>
    Public ModifiedTextPages As New CTextPageCollection
    '------------------------------------
    Public PunctuationList As New CWordList
    '------------------------------------
    Private _general As New CPunctuationProperties
    ''' <summary>
    ''' Backing objects for the three property-grid groups; the constructor subscribes to events on
    ''' the instances created here.
    ''' </summary>
    Private _punctuation As New CPunctuationItemProperties
    Private _answerBank As New CAnswerBankProperties

    ''' <summary>
    ''' The three grouped properties are saved by SaveSpecificProperties according to their type
    ''' names, through nested output rather than a single Value element.
    ''' </summary>
    <PropGridX.PropertyOrder(0), PropGridX.DisplayName("General")> _
    Public Property General() As CPunctuationProperties
        Get
            Return _general
        End Get
        Set(ByVal value As CPunctuationProperties)
            _general = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the per-mark switches and the CustomRemove list that GenerateActivityData tests; a
    ''' switch counts as on only when it equals the string "Yes".
    ''' </summary>
    <PropGridX.PropertyOrder(1), PropGridX.DisplayName("Remove Punctuation")> _
    Public Property Punctuation() As CPunctuationItemProperties
        Get
            Return _punctuation
        End Get
        Set(ByVal value As CPunctuationItemProperties)
            _punctuation = value
        End Set
    End Property
    ''' <summary>
    ''' Font, colour, column, numbering and border settings read by AddAnswerBank; AnswerBankVisible
    ''' is compared with "Yes" in ActivityLayout.
    ''' </summary>
    <PropGridX.DisplayName("Answer Bank"), PropGridX.PropertyOrder(2)> _
    Public Property AnswerBank() As CAnswerBankProperties
        Get
            Return _answerBank
        End Get
        Set(ByVal value As CAnswerBankProperties)
            _answerBank = value
        End Set
    End Property
    Public Sub New()
        Try
            ' Counts the instance, names the activity and hands itself to the property grid before
            ' wiring up the property groups' events.
            ActivityCount = ActivityCount + 1
            ' Initiate and InitiateFromWizard derive the settings file name from this, e.g.
            ' "Punctuation" gives punctuation.xml in the application data folder, so it must be
            ' set before either runs.
            ActivityName = "Punctuation"
            Display.PropertyGrid.SelectedObject = Me
            '-------------------------------------------
            AddHandler Me.General.DocumentRefresh, AddressOf DocumentRefresh
            ' These subscriptions route each property group's DocumentRefresh and DocumentGenerate
            ' events, including those of the answer bank's border group, to the matching handlers.
            ' A change made in the grid can then lead to a redraw or to a full regeneration.
            AddHandler Me.General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.Punctuation.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.Punctuation.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.AnswerBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.AnswerBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.AnswerBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.AnswerBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new activity from defaults: it sets the title, applies any saved defaults file,
    ''' then runs GetNewQuotation, GetPrintSettings and ShowTextFileDisplay in that order.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            Dim strSettingsFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ' The title uses the shared instance count, e.g. the second activity created becomes
            ' "Punctuation 2".
            ActivityTitle = ActivityName & " " & ActivityCount

            ' True means settings only, so any text stored in the defaults file is not read here.
            If IO.File.Exists(strSettingsFilePath) Then LoadActivitySettings(strSettingsFilePath, True)
            '------------------------------------------------
            GetNewQuotation()
            GetPrintSettings()
            ShowTextFileDisplay()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a saved activity file. Settings and the stored text are both loaded (False), so no new
    ''' quotation is fetched, and the title is the file name without its folder.
    ''' </summary>
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = IO.Path.GetFileName(strFilePath)
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowTextFileDisplay()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub InitiateFromWizard(ByVal [struct] As MyStructures.WizardOptions)
        Try
            Dim strSettingsFilePath As String = String.Empty
            ' Uses the same defaults file as Initiate(). Unlike Initiate(), it loads with
            ' blnLoadSettingsOnly False, so a TextBlock element in that file is also read before
            ' GetNewQuotation runs.
            strSettingsFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            '-------------------------------------------------------------
            If IO.File.Exists(strSettingsFilePath) Then LoadActivitySettings(strSettingsFilePath, False)
            ActivityTitle = ActivityName & " " & ActivityCount
            ' LoadingProperties is raised around the header change; LoadActivitySettings raises
            ' the same flag while it assigns properties.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = [struct].WorksheetTitle

            LoadingProperties = False
            '------------------------------------------------
            GetNewQuotation()
            GetPrintSettings()
            ShowTextFileDisplay()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub
    ''' <summary>
    ''' Produces an empty first page: no text is processed; a page is added, the grid laid out, the
    ''' zoom applied and the page drawn. The Finally block restores the cursor even if a step fails.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor
            AddNewPage() 'Add a page and set its page size

            PropertyGridLayout(Me.Display.PropertyGrid)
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
    ''' Lays out an activity just loaded from a file. Unlike Generate, it neither clears Pages first
    ''' nor marks the activity dirty.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' The bar runs from 1 to 7. On the full path, six IncrementProgressBar(1) calls take
            ' it from 1 to exactly 7. With blank text only four run, and the value is then set to
            ' 7 directly.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 7
            MStart.Workspace.MyProgressBar.Value = 1

            Zoom = MStart.Workspace.AppSettings.Zoom

            IncrementProgressBar(1)
            '------------------------------------
            PropertyGridLayout(Me.Display.PropertyGrid)
            AddNewPage() 'Add a page and set its page size

            IncrementProgressBar(1)
            '---------------------------------------------------------
            '------------------------------------
            If TextBlock.Text.Trim <> String.Empty Then
                ' Text that is blank or only whitespace skips data generation and layout, so only
                ' the empty page is drawn and GetTextLines never receives empty original text.
                GenerateActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            DrawPage()
            IncrementProgressBar(1)
            '------------------------------------
            MStart.Workspace.MenuUpdate()

            IncrementProgressBar(1)
            '------------------------------------
            MStart.Workspace.MyProgressBar.Value = 7
            MStart.Workspace.Update()
            ' Holds the full bar on screen briefly before it is reset to 0.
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
    ''' Rebuilds the whole document from TextBlock.Text. GenerateActivityData must run before
    ''' ActivityLayout, because layout wraps ModifiedTextBlock and the answer bank reads
    ''' PunctuationList, both filled by that step.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' Bar range 1 to 7 again: the six increments on the full path (clear, add page, data,
            ' layout, draw, menu) reach exactly 7.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 7
            MStart.Workspace.MyProgressBar.Value = 1
            '----------------------------------
            Pages.Clear()
            IncrementProgressBar(1)

            ' Pages were just cleared, so this becomes Pages(0), whose work area ActivityLayout
            ' uses for every wrap width; any pages added during layout follow it.
            AddNewPage() 'Add a page and set its page size

            IncrementProgressBar(1)
            '---------------------------------------------------------
            If TextBlock.Text.Trim <> String.Empty Then
                GenerateActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            DrawPage()
            IncrementProgressBar(1)
            '------------------------------------
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            '------------------------------------
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 7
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
    ''' Re-lays out and redraws without calling GenerateActivityData, so the existing
    ''' ModifiedTextBlock and PunctuationList are reused. Changes to which characters are removed
    ''' therefore appear only after Generate.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' The bar runs from 1 to 5 here: four increments on the full path (setup, layout,
            ' draw, menu) reach 5.
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 5
            MStart.Workspace.MyProgressBar.Value = 1
            '-------------------------------------------
            SetupDocument()
            IncrementProgressBar(1)
            '---------------------------------------------------------
            If TextBlock.Text.Trim <> String.Empty Then
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            '------------------------------------
            DrawPage()
            IncrementProgressBar(1)
            '------------------------------------
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            '------------------------------------
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 5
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
    ''' Workspace.Update repaints after each step, so the bar moves during the synchronous work;
    ''' callers keep the sum of increments within the Maximum they set.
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
    ''' Splits wrapped text into pages in two passes. The first pass, on the original text, calls
    ''' AddNewPage whenever a line no longer fits. The second pass, on the stripped text, adds no
    ''' pages and reuses Pages(n) from the first pass, so it depends on those pages already
    ''' existing.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intFirstLineIndex As Integer = 0
            Dim intLastLineIndex As Integer = 0
            Dim sngPageWidth As Single = 0
            Dim sngInterColumnSpacing As Single = 0
            Dim sngLineCount, sngLineHeight As Single
            Dim strLine As String
            Dim strLines() As String

            Dim strText As String
            Dim intStartPage As Integer = 0
            Dim intCurrentLine As Integer = 0
            Dim intLastLine As Integer = 0
            Dim intLastPage As Integer = 0
            Dim intCurrentPage As Integer = 0

            ' The hidden TextBox exists only to obtain a Graphics for measuring; it and the
            ' Graphics are disposed once the second line height is computed.
            Dim objTextBox As New TextBox

            Dim sngLineExtra As Single = 0

            Dim objFont As Font = General.MyActivityFont
            Dim objForeColor As Color = General.MyActivityTextColor
            Dim objGraphics As Graphics = objTextBox.CreateGraphics

            ' Both texts are wrapped to the width of the first page's work area, and that width is
            ' used for every later page too.
            sngPageWidth = Pages(0).WorkArea.Width
            strLines = GetTextLines(TextBlock.Text, sngPageWidth, objFont)
            TextPages.Clear()
            '--------------
            Dim objTextPage As New CTextPage
            ' Height starts at 0 and grows by one line height per added line; AddAnswerBank later
            ' reads it to find where the text ends on the last page.
            objTextPage.Height = 0
            objTextPage.Width = Pages(0).WorkArea.Width
            objTextPage.Left = Pages(0).WorkArea.Left
            objTextPage.Top = Pages(0).WorkArea.Top
            sngLineCount = Pages(0).WorkArea.Height 'Assume only one text column
            objTextPage.Font = objFont
            objTextPage.FontColor = objForeColor
            TextPages.Add(objTextPage)
            '----------------
            sngLineHeight = objFont.GetHeight(objGraphics) + CSng(General.LineSpacing)
            ' GetTextLines returns an array one slot longer than its line count, so UBound equals
            ' the number of lines and the < test visits indices 0 to count − 1. E.g. 3 lines give
            ' UBound 3 and indices 0, 1 and 2.
            intLastLineIndex = UBound(strLines, 1)
            '--------
            Dim objTextLine As CTextLine
            ' sngTop is the top of the current page's text area. Each line's top is sngTop plus
            ' its index on that page times the line height, e.g. the third line on a page starting
            ' at 72 with height 22.4 sits at 72 + 22.4 × 2 = 116.8.
            Dim sngTop As Single = TextPages.Item(0).Top
            Dim sngLineTop As Single = 0
            '--------------
            While intCurrentLine < intLastLineIndex
                'Check to see if we are still within the column
                If sngLineCount >= sngLineHeight Then

                    objTextLine = New CTextLine
                    objTextLine.Text = strLines(intCurrentLine)
                    objTextLine.Height = sngLineHeight
                    sngLineTop = sngTop + (sngLineHeight * intLastLine)
                    objTextLine.Top = sngLineTop
                    TextPages.Item(intCurrentPage).TextLines.Add(objTextLine)
                    TextPages.Item(intCurrentPage).Height += sngLineHeight
                    '------------------------------------------------
                    sngLineCount -= sngLineHeight
                    '-----------------------------------------------------
                    intLastLine += 1
                    intCurrentLine += 1
                Else 'Next column
                    ' The line that did not fit is not consumed: intCurrentLine stays put, so the
                    ' next iteration places it at the top of this new page. AddNewPage returns the
                    ' new page's work-area table, whose bounds become the text page's bounds.
                    Dim tblNewTable As CTable = AddNewPage()
                    objTextPage = New CTextPage
                    objTextPage.Height = 0
                    objTextPage.Width = tblNewTable.Width
                    objTextPage.Left = tblNewTable.Left
                    objTextPage.Top = tblNewTable.Top
                    sngTop = objTextPage.Top
                    objTextPage.Font = objFont
                    objTextPage.FontColor = objForeColor
                    TextPages.Add(objTextPage)
                    '-------------------
                    sngLineCount = tblNewTable.Height
                    intCurrentPage += 1
                    intLastLine = 0
                End If
            End While

            '-----------------------------------------------------------------------
            sngPageWidth = Pages(0).WorkArea.Width
            ' The stripped text is wrapped on its own because removing characters moves the line
            ' breaks, so its lines and page breaks need not match the original's.
            strLines = GetTextLines(ModifiedTextBlock.Text, sngPageWidth, objFont)
            ModifiedTextPages.Clear()

            '--------------
            Dim objModifiedTextPage As New CTextPage
            ' Unlike the first pass, these pages take the full work-area height, which serves here
            ' as the free-space budget rather than as a record of text used.
            objModifiedTextPage.Height = Pages(0).WorkArea.Height
            objModifiedTextPage.Width = Pages(0).WorkArea.Width
            objModifiedTextPage.Left = Pages(0).WorkArea.Left
            objModifiedTextPage.Top = Pages(0).WorkArea.Top
            objModifiedTextPage.Font = objFont
            objModifiedTextPage.FontColor = objForeColor
            ModifiedTextPages.Add(objModifiedTextPage)
            '----------------
            sngLineHeight = objFont.GetHeight(objGraphics) + CSng(General.LineSpacing)
            ' Disposed only after the line height above has been measured, since GetHeight needs
            ' this Graphics.
            objGraphics.Dispose()
            objTextBox.Dispose()
            intCurrentLine = 0
            intLastLine = 0
            intLastLineIndex = UBound(strLines, 1)
            intCurrentPage = 0
            '--------
            sngTop = ModifiedTextPages.Item(0).Top
            sngLineTop = 0
            sngLineCount = ModifiedTextPages.Item(0).Height
            '--------------
            While intCurrentLine < intLastLineIndex
                'Check to see if we are still within the column
                If sngLineCount >= sngLineHeight Then
                    objTextLine = New CTextLine
                    objTextLine.Text = strLines(intCurrentLine)
                    objTextLine.Height = sngLineHeight
                    sngLineTop = sngTop + (sngLineHeight * intLastLine)
                    objTextLine.Top = sngLineTop
                    ModifiedTextPages.Item(intCurrentPage).TextLines.Add(objTextLine)
                    '----------------------------
                    sngLineCount -= sngLineHeight
                    '-----------------------------------------------------
                    intLastLine += 1
                    intCurrentLine += 1
                Else 'Next column
                    ' Moves to the next page the first pass already created; no page is added
                    ' here, so Pages(intCurrentPage) must exist.
                    intCurrentPage += 1
                    objModifiedTextPage = New CTextPage
                    objModifiedTextPage.Height = Pages(intCurrentPage).WorkArea.Height
                    objModifiedTextPage.Width = Pages(intCurrentPage).WorkArea.Width
                    objModifiedTextPage.Left = Pages(intCurrentPage).WorkArea.Left
                    objModifiedTextPage.Top = Pages(intCurrentPage).WorkArea.Top
                    sngTop = objModifiedTextPage.Top
                    objModifiedTextPage.Font = objFont
                    objModifiedTextPage.FontColor = objForeColor
                    ModifiedTextPages.Add(objModifiedTextPage)
                    sngLineCount = objModifiedTextPage.Height
                    intLastLine = 0
                End If
            End While

            '-------------------------------------------------
            If AnswerBank.AnswerBankVisible = "Yes" Then
                ' Only the exact string "Yes" shows the bank and builds it; any other value hides
                ' it without calling AddAnswerBank.
                MyWordBank.Visible = True
                AddAnswerBank()
            Else
                MyWordBank.Visible = False
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places the answer bank on the last page, directly under the last page of original text, or
    ''' at the top of a new page when the space left is too small.
    ''' </summary>
    Private Sub AddAnswerBank()
        Try
            Dim intWordBankPageNumber As Integer = 0
            Dim sngWordBankLeft As Single = 0
            Dim sngWordBankRight As Single = 0
            Dim sngWordBankWidth As Single = 0
            Dim sngWordBankSpaceNeeded As Single = 0
            Dim sngWordBankSpaceAvailable As Single = 0
            Dim sngTop As Single = 0
            Dim sngLeft As Single = 0
            Dim sngWordBankHeight As Single = 0
            '--------------------------
            intWordBankPageNumber = Pages.Count - 1
            '----------------------------------------
            Dim objTable As CTable = Pages(intWordBankPageNumber).WorkArea
            sngLeft = objTable.Left
            sngWordBankWidth = objTable.Width
            ' The required height is computed by the bank itself from the full work-area width,
            ' the PunctuationList entries, the bank font and the column count.
            sngWordBankSpaceNeeded = MyWordBank.GetRequiredSpace(objTable.Width, Me.PunctuationList, "Original Case", Me.AnswerBank.MyAnswerBankFont, CInt(Me.AnswerBank.AnswerBankColumns))
            sngWordBankHeight = objTable.Height
            '----------------
            sngWordBankSpaceAvailable = sngWordBankHeight - _
            Me.TextPages.Item(Me.TextPages.Count - 1).Height
            ' Free space is the work-area height minus the height used on the last original-text
            ' page, e.g. 500 − 300 = 200. A bank needing 250 goes to a new page, starting 10 units
            ' below its top; otherwise it starts right where the text ends.
            sngTop = Me.TextPages.Item(Me.TextPages.Count - 1).Top + Me.TextPages.Item(Me.TextPages.Count - 1).Height
            '---------------------------------
            If sngWordBankSpaceNeeded > sngWordBankSpaceAvailable Then
                objTable = AddNewPage()
                intWordBankPageNumber = Pages.Count - 1
                sngTop = objTable.Top + 10
            End If
            '-----------------------------
            MyWordBank.Build(sngLeft, sngWordBankWidth, sngTop, Me.PunctuationList, _
            intWordBankPageNumber, Me.AnswerBank.WBBorder.MyWordBankBorderColor, _
            CSng(AnswerBank.WBBorder.WordBankBorderWidth), Me.AnswerBank.WBBorder.WordBankBorderVisible, _
            "Original Case", "Original", Me.AnswerBank.MyAnswerBankFont, _
            CInt(Me.AnswerBank.AnswerBankColumns), Me.AnswerBank.MyAnswerBankColor, _
            Me.AnswerBank.AnswerBankNumbered)
            '------------------------------------
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    'Returns all lines of text that should fit horizontally within the page
    Private Function GetTextLines(ByVal strText As String, ByVal sngWidth As Single, _
    ByVal objFont As Font) As String()
        Try
            Dim intTextLineCount As Integer = 0
            ' intPositionOnLine runs one ahead of strLine's length while characters are read, so
            ' intPositionOnLine − 1 is the index of the character just appended. A tab keeps this
            ' in step by adding 9 for its ten spaces, plus the usual 1 at the end of the loop.
            Dim intPositionOnLine As Integer = 1
            Dim intLineCount As Integer = 0
            Dim strCharacter As String = String.Empty
            Dim strLine As String = String.Empty
            Dim sngStringWidth As Single = 0
            Dim intIndex As Integer = 0
            Dim intLastSpaceIndex As Integer = 0
            Dim intLastCharacterIndex As Integer = 0
            Dim intLetterCount As Integer = 0
            Dim intLengthToLetter As Integer = 0
            Dim intLastLength As Integer = 0
            Dim strTextLine As String
            ' Measured with a throwaway TextBox's Graphics, the same kind that ActivityLayout uses
            ' for line heights.
            Dim objTextBox As New TextBox
            Dim objStringSize As SizeF
            strTextLine = String.Empty
            Dim objGraphics As Graphics = objTextBox.CreateGraphics
            ' For empty text the loop never runs and Nothing is returned, because the array is
            ' dimensioned only when a line is emitted.
            intLastCharacterIndex = strText.Length - 1
            Dim strLines() As String
            '-----------------------------------------
            While intIndex <= intLastCharacterIndex
                '-------------------------------
                strCharacter = strText.Substring(intIndex, 1)
                ' A carriage return emits strLine as it stands, or an empty line for a blank line,
                ' and starts a new line. In a CR LF pair the LF branch only repeats the reset, so
                ' the pair yields one line.
                If strCharacter = Chr(13) Then 'Line break detected
                    intLengthToLetter = intPositionOnLine - 1
                    Try
                        If intLengthToLetter - intLastLength > 0 Then
                            strTextLine = strLine.Substring(intLastLength, intLengthToLetter)
                        Else
                            strTextLine = String.Empty
                        End If
                        intTextLineCount += 1
                        ' ReDim Preserve to intTextLineCount leaves one spare slot past the last
                        ' stored line; ActivityLayout's loop bound relies on that trailing slot.
                        ReDim Preserve strLines(intTextLineCount)
                        strLines(intTextLineCount - 1) = strTextLine
                    Catch ex As Exception

                    End Try
                    strLine = String.Empty
                    sngStringWidth = 0
                    intPositionOnLine = 0
                ElseIf strCharacter = Chr(10) Then
                    strLine = String.Empty
                    sngStringWidth = 0
                    intPositionOnLine = 0
                ElseIf strCharacter = Chr(9) Then
                    ' A tab becomes ten spaces in the measured line.
                    strLine += "          "
                    intPositionOnLine = intPositionOnLine + 9
                Else 'Measure line
                    strLine += strText.Substring(intIndex, 1)
                    ' The whole line so far is measured again after every character, and wrapping
                    ' happens as soon as its width reaches sngWidth.
                    objStringSize = objGraphics.MeasureString(strLine, objFont)
                    sngStringWidth = objStringSize.Width
                    If sngStringWidth >= sngWidth Then
                        intLetterCount = 0
                        ' Scans back from the character just added to the nearest space, counting
                        ' the characters passed including the space. E.g. "the cat" overflowing on
                        ' the final t gives space index 3 and count 4, so "the" is emitted.
                        intLastSpaceIndex = intPositionOnLine - 1
                        While intLastSpaceIndex >= 0
                            intLetterCount += 1
                            If strLine.Substring(intLastSpaceIndex, 1) = " " Then Exit While
                            intLastSpaceIndex -= 1
                        End While
                        intLengthToLetter = intLastSpaceIndex
                        If intLastSpaceIndex < 0 Then
                            ' When no space is found, the line is cut before its last character
                            ' and intLetterCount becomes 2, so intIndex returns to the overflowing
                            ' character, which starts the next line. A single character wider than
                            ' the page is emitted alone (length 1, count 1).
                            intLengthToLetter = Math.Max(strLine.Length - 1, 1)
                            intLetterCount = strLine.Length - intLengthToLetter + 1
                        End If
                        intTextLineCount += 1
                        ReDim Preserve strLines(intTextLineCount)
                        ' The emitted line stops before the last space, or before the overflowing
                        ' character when the line has no space; intLastLength stays 0
                        ' here, so every line starts at the first character of strLine.
                        strLines(intTextLineCount - 1) = strLine.Substring(intLastLength, intLengthToLetter)
                        ' Rewinds the read position so that, after the increment at the end of the
                        ' loop, reading resumes at the first letter of the carried-over word. In
                        ' the "the cat" case it moves back 3 and forward 1, landing on the c and
                        ' dropping the space.
                        intIndex -= (intLetterCount - 1)
                        strLine = String.Empty
                        sngStringWidth = 0
                        ' Set to 0 because the increment at the end of the loop brings it back to
                        ' 1 for the new, empty line.
                        intPositionOnLine = 0
                    End If
                End If
                ' Emits whatever remains once the final character has been handled. A wrap rewinds
                ' intIndex first, so a wrap on the last character does not end the text early.
                ' Text ending in a carriage return therefore ends with an empty line.
                If intIndex = intLastCharacterIndex Then
                    intTextLineCount += 1
                    ReDim Preserve strLines(intTextLineCount)
                    strLines(intTextLineCount - 1) = strLine.Substring(intLastLength)
                End If
                intPositionOnLine += 1
                intIndex += 1
            End While
            objGraphics.Dispose()
            objTextBox.Dispose()
            Return strLines
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Each enabled option counts its mark in text already stripped by the earlier options, adds a
    ''' "count (mark)" entry even when the count is 0, then removes the mark. The order of the
    ''' blocks sets the order of the PunctuationList entries.
    ''' </summary>
    Private Sub GenerateActivityData()
        Try
            Dim intLastCharacterIndex As Integer = 0
            Dim strCurrentText As String = String.Empty
            Dim strRemovedCharacters As String = String.Empty
            Dim intRemovedCount As Integer = 0
            Dim objWordItem As CWordItem
            strCurrentText = TextBlock.Text
            ' Cleared so that each run lists only this run's removals.
            PunctuationList.Clear()
            '---------------------------------------------------------------
            'Check periods
            If Punctuation.Periods = "Yes" Then
                ' E.g. "Hi, Bob. Ok!" with periods, commas, exclamations and uppercase on gives
                ' the entries "1 (.)", "1 (,)", "1 (!)" and "3 (ABC)", and leaves "hi bob ok".
                intRemovedCount = CountCharacter(strCurrentText, "."c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (.)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace(".", "")
            End If
            '-----------------------------------------------------------
            'Check comma options
            If Punctuation.Commas = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, ","c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (,)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace(",", "")
            End If
            '-----------------------------------------------------------
            'Check colon choices
            If Punctuation.Colons = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, ":"c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (:)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace(":", "")
            End If
            '-----------------------------------------------------------
            'Check semicolons
            If Punctuation.Semicolons = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, ";"c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (;)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace(";", "")
            End If
            '------------------------------------------------------------
            'Check questions marks
            If Punctuation.Questions = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, "?"c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (?)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace("?", "")
            End If
            '------------------------------------------------------------
            'Check exclamations
            If Punctuation.Exclamations = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, "!"c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (!)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace("!", "")
            End If
            '------------------------------------------------------------
            'Check hyphens
            If Punctuation.Hyphens = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, "-"c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (-)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace("-", "")
            End If
            '------------------------------------------------------------
            'Check apostrophes
            If Punctuation.Apostrophes = "Yes" Then
                intRemovedCount = CountCharacter(strCurrentText, "'"c)
                ' Straight and typographic right single quotes are counted together into one "(')"
                ' entry, and both are removed.
                intRemovedCount += CountCharacter(strCurrentText, "’"c)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (')"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace("'", "")
                strCurrentText = strCurrentText.Replace("’", "")
            End If
            '-------------------------------------
            'Check quotations
            If Punctuation.Quotations = "Yes" Then
                ' ControlChars.Quote is only the straight double quote, so typographic double
                ' quotes are neither counted nor removed here.
                intRemovedCount = CountCharacter(strCurrentText, ControlChars.Quote)
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (" & ControlChars.Quote & ")"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.Replace(ControlChars.Quote, "")
            End If
            '-------------------------------------------------------------------------
            If Punctuation.CustomRemove.Trim <> String.Empty Then
                Try
                    Dim strCharacter As String = String.Empty
                    ' CustomRemove is a "/"-separated list whose entries are trimmed, with blank
                    ' entries skipped; e.g. "& / # / *" gives three entries. Custom marks run
                    ' after the built-in ones, so a custom "." while Periods is "Yes" counts 0. An
                    ' exception quietly ends the remaining entries, and earlier removals stay.
                    Dim strCharacters() As String = Split(Punctuation.CustomRemove, "/")
                    Dim i As Integer = 0
                    For i = 0 To UBound(strCharacters)
                        strCharacter = strCharacters(i).Trim
                        If strCharacter.Trim <> String.Empty Then
                            intRemovedCount = CountCharacter(strCurrentText, CChar(strCharacter))
                            objWordItem = New CWordItem
                            objWordItem.Word = intRemovedCount & " (" & strCharacter & ")"
                            PunctuationList.Add(objWordItem)
                            strCurrentText = strCurrentText.Replace(strCharacter, "")
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            '------------------------------------------------------------------------
            If Punctuation.Uppercase = "Yes" Then
                ' Capitals are counted with Char.IsUpper on the already stripped text, and then
                ' the whole text is lowered in one step.
                intRemovedCount = 0
                For i As Integer = 0 To strCurrentText.Length - 1
                    If Char.IsUpper(CChar(strCurrentText.Substring(i, 1))) Then
                        intRemovedCount += 1
                    End If
                Next
                objWordItem = New CWordItem
                objWordItem.Word = intRemovedCount & " (ABC)"
                PunctuationList.Add(objWordItem)
                strCurrentText = strCurrentText.ToLower
            End If
            ' Only ModifiedTextBlock is written; TextBlock keeps the original text, which Draw
            ' shows when answers are on.
            ModifiedTextBlock.Text = strCurrentText
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Counts occurrences by calling IndexOf again from just past each hit, e.g. "a.b.c" with "."
    ''' finds indices 1 and 3 and returns 2. Text without the character returns 0.
    ''' </summary>
    Private Function CountCharacter(ByVal input As String, ByVal character As Char) As Integer
        Try
            Dim intCount As Integer = 0
            Dim intIndex As Integer = input.IndexOf(character)
            While intIndex >= 0
                intCount += 1
                ' Look for another instance of the character.
                intIndex = input.IndexOf(character, intIndex + 1)
            End While
            Return intCount
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Reads settings in two phases: the XML is first flattened into Name/Type/Value items, then
    ''' known names are assigned to the property groups. With blnLoadSettingsOnly True it stops
    ''' before the stored text.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            ' The base class loads the shared settings first, so they apply even when this file
            ' fails to parse below.
            LoadCommonActivitySettings(strFilePath)
            '-----------------------------------------------
            Dim strSectionName As String
            '----------------------------
            Dim objProperty As CDataItem
            Dim objProperties As New CDataCollection
            '----------------------------
            Dim objNullProperties As New CDataCollection
            Dim objXPathDocument As XPathDocument
            Try
                Using objXmlReader As New XmlTextReader(strFilePath)
                    ' No external resolver is used and DTDs are refused; a document that cannot be
                    ' read ends the method quietly, leaving only the common settings applied.
                    objXmlReader.XmlResolver = Nothing
                    objXmlReader.DtdProcessing = DtdProcessing.Prohibit
                    objXPathDocument = New XPathDocument(objXmlReader)
                End Using
            Catch ex As Exception
                Exit Sub
            End Try
            Dim objXPathNavigator As XPathNavigator = objXPathDocument.CreateNavigator
            Dim objXPathNodeIterator1 As XPathNodeIterator
            Dim objXPathNodeIterator2 As XPathNodeIterator
            Dim objXPathNodeIterator3 As XPathNodeIterator
            Dim objXPathNodeIterator4 As XPathNodeIterator
            Dim objXPathNodeIterator5 As XPathNodeIterator
            Dim strName As String
            '----------
            objXPathNodeIterator1 = objXPathNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            objXPathNodeIterator1.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator1.Current.SelectChildren(XPathNodeType.Element)
            While objXPathNodeIterator2.MoveNext
                ' Walks up to three element levels beneath each child of ActivitySettings, so
                ' nested group properties written by SaveSpecificProperties land in the same flat
                ' list.
                objXPathNodeIterator3 = objXPathNodeIterator2.Current.SelectChildren(XPathNodeType.Element)
                While objXPathNodeIterator3.MoveNext
                    strSectionName = objXPathNodeIterator3.Current.Name
                    '-------------
                    If strSectionName = "Name" Then
                        ' A Name element starts a new item, Type fills it in, and Value completes
                        ' and stores it, so the three must come in that order. A group with a Name
                        ' but no Value is never stored.
                        objProperty = New CDataItem
                        objProperty.ItemA = objXPathNodeIterator3.Current.Value
                    ElseIf strSectionName = "Type" Then
                        objProperty.ItemB = objXPathNodeIterator3.Current.Value
                    ElseIf strSectionName = "Value" Then
                        objProperty.ItemC = objXPathNodeIterator3.Current.Value
                        objProperties.Add(objProperty)
                    End If
                    objXPathNodeIterator4 = objXPathNodeIterator3.Current.SelectChildren(XPathNodeType.Element)
                    While objXPathNodeIterator4.MoveNext
                        strSectionName = objXPathNodeIterator4.Current.Name
                        If strSectionName = "Name" Then
                            objProperty = New CDataItem
                            objProperty.ItemA = objXPathNodeIterator4.Current.Value
                        ElseIf strSectionName = "Type" Then
                            objProperty.ItemB = objXPathNodeIterator4.Current.Value
                        ElseIf strSectionName = "Value" Then
                            objProperty.ItemC = objXPathNodeIterator4.Current.Value
                            objProperties.Add(objProperty)
                        End If
                        objXPathNodeIterator5 = objXPathNodeIterator4.Current.SelectChildren(XPathNodeType.Element)
                        While objXPathNodeIterator5.MoveNext
                            strSectionName = objXPathNodeIterator5.Current.Name
                            If strSectionName = "Name" Then
                                objProperty = New CDataItem
                                objProperty.ItemA = objXPathNodeIterator5.Current.Value
                            ElseIf strSectionName = "Type" Then
                                objProperty.ItemB = objXPathNodeIterator5.Current.Value
                            ElseIf strSectionName = "Value" Then
                                objProperty.ItemC = objXPathNodeIterator5.Current.Value
                                objProperties.Add(objProperty)
                            End If
                        End While
                    End While
                End While
            End While
            '---------------
            LoadingProperties = True
            '---------------
            Dim strActivitySection As String
            ' LoadingProperties stays raised for the whole assignment loop and is lowered before
            ' the text is read.
            For Each objProperty In objProperties
                strActivitySection = objProperty.ItemA
                ' Each assignment has its own Try, so a value a property rejects skips only that
                ' setting. Names not listed here, such as the group entries themselves, are
                ' ignored.
                If strActivitySection = "ActivityTextColor" Then
                    Try
                        ' Colour and font strings go through the MUtilities short-form converters
                        ' before they are assigned.
                        General.ActivityTextColor = MUtilities.GetShortColorString(objProperty.ItemC)
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "ActivityFont" Then
                    Try
                        General.ActivityFont = MUtilities.GetShortFontString(objProperty.ItemC)
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "LineSpacing" Then
                    Try
                        General.LineSpacing = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoPeriods" OrElse strActivitySection = "Periods" Then
                    Try
                        ' The NoX and X spellings map to the same option, so files using either
                        ' name load the same setting.
                        Punctuation.Periods = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoCommas" OrElse strActivitySection = "Commas" Then
                    Try
                        Punctuation.Commas = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoApostrophes" OrElse strActivitySection = "Apostrophes" Then
                    Try
                        Punctuation.Apostrophes = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoColons" OrElse strActivitySection = "Colons" Then
                    Try
                        Punctuation.Colons = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoHyphens" OrElse strActivitySection = "Hyphens" Then
                    Try
                        Punctuation.Hyphens = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoExclamations" OrElse strActivitySection = "Exclamations" Then
                    Try
                        Punctuation.Exclamations = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoQuestions" OrElse strActivitySection = "Questions" Then
                    Try
                        Punctuation.Questions = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoQuotations" OrElse strActivitySection = "Quotations" Then
                    Try
                        Punctuation.Quotations = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoSemicolons" OrElse strActivitySection = "Semicolons" Then
                    Try
                        Punctuation.Semicolons = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "NoUppercase" OrElse strActivitySection = "Uppercase" Then
                    Try
                        Punctuation.Uppercase = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "CustomRemove" OrElse strActivitySection = "CustomRemove" Then
                    Try
                        Punctuation.CustomRemove = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankFont" Then
                    Try
                        AnswerBank.AnswerBankFont = MUtilities.GetShortFontString(objProperty.ItemC)
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankColor" Then
                    Try
                        AnswerBank.AnswerBankColor = MUtilities.GetShortColorString(objProperty.ItemC)
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankVisible" Then
                    Try
                        AnswerBank.AnswerBankVisible = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankNumbered" Then
                    Try
                        AnswerBank.AnswerBankNumbered = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankBorderVisible" OrElse _
                strActivitySection = "WordBankBorderVisible" Then
                    Try
                        ' Border settings are accepted under both the AnswerBank and WordBank
                        ' spellings of their names.
                        AnswerBank.WBBorder.WordBankBorderVisible = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankBorderColor" OrElse _
                strActivitySection = "WordBankBorderColor" Then
                    Try
                        AnswerBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(objProperty.ItemC)
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankBorderWidth" OrElse _
                strActivitySection = "WordBankBorderWidth" Then
                    Try
                        AnswerBank.WBBorder.WordBankBorderWidth = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                ElseIf strActivitySection = "AnswerBankColumns" Then
                    Try
                        AnswerBank.AnswerBankColumns = objProperty.ItemC
                    Catch ex As Exception

                    End Try
                Else

                End If
            Next
            LoadingProperties = False
            '-------------------------------------------------
            If blnLoadSettingsOnly = True Then Exit Sub
            '-------------TEXT BLOCK------
            objXPathNodeIterator1 = objXPathNavigator.SelectDescendants("TextBlock", "Schoolhouse Technologies", True)
            ' Read only when a whole activity is loaded; the Text child of the first TextBlock
            ' element replaces TextBlock.Text.
            objXPathNodeIterator1.MoveNext()
            objXPathNodeIterator2 = objXPathNodeIterator1.Current.SelectChildren(XPathNodeType.Element)
            While objXPathNodeIterator2.MoveNext
                strName = objXPathNodeIterator2.Current.Name
                If strName = "Text" Then
                    TextBlock.Text = objXPathNodeIterator2.Current.Value
                End If
            End While
            '------------------------------------------
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The counterpart of LoadActivitySettings. It writes an ActivitySettings element with one
    ''' Property element for each public property of the runtime type, each holding Name and Type,
    ''' followed by either a Value or the nested group output.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim myProperties() As System.Reflection.PropertyInfo = Me.GetType.GetProperties()
            '-----------------
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            Dim intValue As Integer
            Dim objValue As System.Drawing.Color
            Dim objProperty As System.Reflection.PropertyInfo
            Dim strName As String
            Dim strValue As String
            For Each objProperty In myProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                strName = objProperty.PropertyType.Name
                ' Properties of type Font or Color are written with Name and Type only.
                If strName = "Font" OrElse strName = "Color" Then
                ElseIf strName = "CPunctuationProperties" Then
                    MUtilities.SaveProperties(objXMLTextWriter, Me.General)
                ElseIf strName = "CPunctuationItemProperties" Then
                    MUtilities.SaveProperties(objXMLTextWriter, Me.Punctuation)
                ElseIf strName = "CAnswerBankProperties" Then
                    AnswerBank.SavePropertiesEx(objXMLTextWriter)
                Else
                    ' Any other property is written as its ToString text, which
                    ' LoadActivitySettings reads back as the item's value.
                    objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString())
                End If
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            ' Settings-only saves stop here; LoadActivitySettings likewise skips TextBlock when
            ' asked for settings only.
            If blnSaveSettingsOnly = True Then Exit Sub
            '-----------------------------
            objXMLTextWriter.WriteStartElement("TextBlock")
            objXMLTextWriter.WriteElementString("Text", Me.TextBlock.Text)
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' A full disk, recognised by its exact message text, is rethrown so the caller sees
            ' the failure; other errors are reported here.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Paints one page: the answer bank first, then the original text when answers are shown or the
    ''' stripped text otherwise. Every coordinate and the font size are scaled by sngZoom and
    ''' shifted by the offsets.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Try
            Dim sngLeft As Single = 0

            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0
            Dim sngTop As Single = 0
            Dim sngBottom As Single = 0
            Dim sngFontSize As Single = 0

            Dim objFont As Font
            Dim objTextPage As CTextPage
            Dim objTextLine As CTextLine
            Dim objBrush As SolidBrush
            Dim objTextRectangle As RectangleF
            Dim objLayoutRectangle As Rectangle

            'Draw the answer bank at the bottom of the page
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)

            MUtilities.CatchFontError()
            If MGlobalVariables.[Global].ShowAnswers Then
                ' A page past the last text page, such as one added only for the answer bank, gets
                ' just the bank drawn above.
                If intPageNumber > TextPages.Count - 1 Then Exit Sub
                If TextPages.Count > 0 Then
                    objTextPage = TextPages.Item(intPageNumber)
                    ' E.g. Left 50 at zoom 1.5 with offset 10 draws at 50 × 1.5 − 10 = 65.
                    sngLeft = objTextPage.Left * sngZoom - intLeftOffSet
                    sngWidth = objTextPage.Width * sngZoom
                    sngHeight = objTextPage.Height * sngZoom

                    '-----------------------
                    sngFontSize = objTextPage.Font.Size * sngZoom
                    ' A scaled Font is built on each call and disposed after the lines are drawn.
                    objFont = New Font(objTextPage.Font.Name, sngFontSize, objTextPage.Font.Style)
                    ' The caller's StringFormat is set to near alignment and keeps that setting
                    ' after the call.
                    objStringFormat.LineAlignment = StringAlignment.Near
                    objStringFormat.Alignment = StringAlignment.Near
                    objBrush = New SolidBrush(objTextPage.FontColor)

                    '--------------------------------
                    For Each objTextLine In objTextPage.TextLines
                        ' Each line top is scaled and shifted the same way as the page's left
                        ' edge.
                        sngTop = objTextLine.Top * sngZoom - intTopOffSet

                        objGraphics.DrawString(objTextLine.Text, objFont, objBrush, sngLeft, sngTop, objStringFormat)
                    Next
                    objFont.Dispose()
                    objBrush.Dispose()
                End If
            Else
                ' The same drawing for the stripped text, taken from ModifiedTextPages, whose page
                ' count can differ from that of TextPages.
                If intPageNumber > ModifiedTextPages.Count - 1 Then Exit Sub
                If ModifiedTextPages.Count > 0 Then
                    objTextPage = ModifiedTextPages.Item(intPageNumber)
                    sngLeft = objTextPage.Left * sngZoom - intLeftOffSet
                    sngWidth = objTextPage.Width * sngZoom
                    sngHeight = objTextPage.Height * sngZoom

                    '-----------------------
                    sngFontSize = objTextPage.Font.Size * sngZoom
                    objFont = New Font(objTextPage.Font.Name, sngFontSize, objTextPage.Font.Style)
                    objStringFormat.LineAlignment = StringAlignment.Near
                    objStringFormat.Alignment = StringAlignment.Near
                    objBrush = New SolidBrush(objTextPage.FontColor)

                    '--------------------------------
                    For Each objTextLine In objTextPage.TextLines
                        sngTop = objTextLine.Top * sngZoom - intTopOffSet

                        objGraphics.DrawString(objTextLine.Text, objFont, objBrush, sngLeft, sngTop, objStringFormat)
                    Next
                    objFont.Dispose()
                    objBrush.Dispose()
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class
