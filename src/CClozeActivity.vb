' Builds and draws a cloze worksheet. Source text is wrapped into pixel-measured lines and laid
' out twice on the document's pages: once from the cloze text as the exercise, and once from the
' answer text as the key. A word bank made from the cut words can follow. The Initiate overloads
' load settings from a defaults file or a saved activity. Generate, GenerateFromFile or Refresh
' then run ActivityLayout, which calls GetTextLines and AddWordBank to fill ModifiedTextPages and
' TextPages, and Draw picks one of these per page depending on whether answers are shown. Settings
' round-trip through SaveSpecificProperties and LoadActivitySettings as Name/Type/Value entries,
' and CurrentTextBlock records which source text the cloze settings were built from.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.VocabularyWF3.MyStructures

''' <summary>
''' The property grid library's converter, used when the constructor makes this object the grid's
''' SelectedObject.
''' </summary>
<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CClozeActivity
    Inherits CTextActivity

#Region "Private Fields"
    ''' <summary>
    ''' Passed to every exception handler call in this class so handled errors name this class.
    ''' </summary>
    Private m_strModuleName As String = "CClozeActivity"
    ''' <summary>
    ''' Shared by all instances, raised once per construction and never lowered. Initiate and
    ''' InitiateFromWizard append it to the title, so the third activity created while the program
    ''' runs is titled Cloze 3.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

#End Region

#Region "Object Declarations"

    'Activity Objects
    Public ActivityDataTable As New CTable
    Public ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Laid out by AddWordBank and drawn on each page by Draw; every ActivityLayout run sets its
    ''' Visible flag.
    ''' </summary>
    Public MyWordBank As New CWordBank2
    Public ModifiedTextBlock As New CLabel
    ''' <summary>
    ''' The source text the cloze data was last built from. GenerateActivityData compares it with
    ''' TextBlock to decide whether to reset the cloze settings, and GenerateFromFile sets it so a
    ''' loaded activity is not reset.
    ''' </summary>
    Public CurrentTextBlock As New CLabel
    ''' <summary>
    ''' Answer-key layout built from ClozeAnswerText, one CTextPage per document page, drawn only
    ''' when answers are shown.
    ''' </summary>
    Public TextPages As New CTextPageCollection
    ''' <summary>
    ''' Exercise layout built from ClozeText. The Height of its last page also tells AddWordBank
    ''' where the text ends.
    ''' </summary>
    Public ModifiedTextPages As New CTextPageCollection

    ''' <summary>
    ''' Rebuilt on every layout from the pipe-separated ClozeCutWords; an empty list keeps the word
    ''' bank hidden.
    ''' </summary>
    Public CutWordList As New CWordList

#End Region

#Region "Property Page Properties"
    Private _general As New CClozeProperties
    Private _wordbank As New CWordBankPropertiesA


#End Region

#Region "Property Page Property Accessors"
    ''' <summary>
    ''' Shown first in the property grid, under the name General.
    ''' </summary>
    <PropGridX.PropertyOrderAttribute(0), PropGridX.DisplayNameAttribute("General")> _
    Public Property General() As CClozeProperties
        Get
            General = _general
        End Get
        Set(ByVal Value As CClozeProperties)
            ' The constructor attaches the refresh and generate handlers to the object that exists
            ' at construction. An object assigned here does not get those handlers unless they are
            ' attached again.
            _general = Value
        End Set
    End Property

    <PropGridX.PropertyOrderAttribute(2), PropGridX.DisplayNameAttribute("Word Bank")> _
    Public Property WordBank() As CWordBankPropertiesA
        Get
            WordBank = _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            ' As with General, a replacement object here, and its WBBorder, does not receive the
            ' handlers attached in the constructor.
            _wordbank = Value
        End Set
    End Property

#End Region

#Region "Native Interface"

    Public Sub New()
        Try
            ' Counts the instance before anything else, so the number is ready when an Initiate
            ' overload builds the title.
            ActivityCount = ActivityCount + 1
            'Initiate object properties
            ActivityName = "Cloze"

            ' Puts this activity into its display's property grid, which reaches the settings
            ' through the General and WordBank accessors.
            Me.Display.PropertyGrid.SelectedObject = Me
            ' Connects the change events of General, WordBank and the word-bank border settings to
            ' DocumentRefresh and DocumentGenerate. Edits in any of the three objects can then ask
            ' this activity to redraw or regenerate.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub Initiate()
        Try
            ' Per-activity defaults file: the application data folder plus \cloze.xml, because
            ' ActivityName is set to Cloze in the constructor.
            Dim strActivities As String = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ActivityTitle = ActivityName & " " & ActivityCount
            ' True loads only the settings part, so the defaults file never supplies text here. A
            ' missing file leaves the built-in defaults.
            If System.IO.File.Exists(strActivities) Then LoadActivitySettings(strActivities, True)
            GetNewQuotation()
            GetPrintSettings()
            ShowTextFileDisplay()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ' The title is the file name with its extension, for example story.xml, not a numbered
            ' Cloze title.
            ActivityTitle = IO.Path.GetFileName(strFilePath)
            ' False loads the settings and also the saved TextBlock text. No new quotation is
            ' fetched afterwards, so the saved text is kept.
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowTextFileDisplay()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub InitiateFromWizard(ByVal struct As WizardOptions)
        Try
            Dim strActivities As String = String.Empty
            strActivities = Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            ' False here also reads a TextBlock element from the defaults file if it has one;
            ' GetNewQuotation still runs afterwards.
            If System.IO.File.Exists(strActivities) Then LoadActivitySettings(strActivities, False)
            ActivityTitle = ActivityName & " " & ActivityCount
            ' LoadingProperties is raised around the header change, the same flag
            ' LoadActivitySettings raises while it assigns settings.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False
            GetNewQuotation()
            GetPrintSettings()
            ShowTextFileDisplay()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Me.Display.SelectDataFile(name)
    End Sub

    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Adds a page without laying out any text. Earlier pages are not cleared here, unlike
            ' in Generate.
            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = Workspace.AppSettings.Zoom

            MyBase.DrawPage()

            Workspace.MenuUpdate()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Public Overrides Sub GenerateFromFile()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' Seven steps. The bar starts at 1, each IncrementProgressBar adds 1, and the end sets
            ' it to the maximum whichever branch ran.
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 7
            Workspace.MyProgressBar.Value = 1

            Zoom = Workspace.AppSettings.Zoom
            IncrementProgressBar(1)
            PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()

            IncrementProgressBar(1)
            ' Empty or whitespace-only text skips layout entirely.
            If Not TextBlock.Text.Trim = String.Empty Then
                ' Recording the loaded text as current means a later Generate finds no change in
                ' GenerateActivityData. The cloze text, answer text and cut words loaded from the
                ' file are therefore kept.
                CurrentTextBlock.Text = TextBlock.Text
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)

            Workspace.MenuUpdate()

            IncrementProgressBar(1)
            Workspace.MyProgressBar.Value = 7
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

    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' With text, the bar goes 1, then 2, 3, 4, 5, 6, 7, ending exactly at the maximum.
            ' Without text the increments stop at 5 and the final assignment sets 7.
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 7
            Workspace.MyProgressBar.Value = 1

            ' Starting with no pages means the page added next is the Pages(0) that both layout
            ' passes measure their width against.
            Pages.Clear()
            IncrementProgressBar(1)
            AddNewPage()
            IncrementProgressBar(1)

            If Not TextBlock.Text.Trim = String.Empty Then
                ' Must run before ActivityLayout so that changed source text resets the cloze
                ' settings first.
                GenerateActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            ActivityIsDirty = True

            Workspace.MyProgressBar.Value = 7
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

    Public Overrides Sub Refresh()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' Five steps: 1, then 2, 3, 4, 5 when there is cloze text to lay out.
            Workspace.MyProgressBar.Minimum = 1
            Workspace.MyProgressBar.Maximum = 5
            Workspace.MyProgressBar.Value = 1

            ' GenerateActivityData is not called here, so the cloze settings are laid out as they
            ' stand even if TextBlock has changed.
            SetupDocument()
            IncrementProgressBar(1)
            ' The test is on ClozeText, not TextBlock. ActivityLayout falls back to TextBlock when
            ' ClozeText is empty, but that fallback is never reached from Refresh.
            If Not Me.General.ClozeText.Trim = String.Empty Then
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            MyBase.DrawPage()
            IncrementProgressBar(1)
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            ActivityIsDirty = True

            Workspace.MyProgressBar.Value = 5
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

#End Region

#Region "Helper Methods"
    ''' <summary>
    ''' Calls Workspace.Update after each change so the bar's new value shows while the layout work
    ''' runs on the same thread.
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
    ''' Lays out the exercise and the answer key as two passes over the same pages, then places the
    ''' word bank. Both passes measure with a Graphics borrowed from a temporary TextBox, wrap text
    ''' to the first page's work-area width and stack lines at a fixed pitch. A new page begins
    ''' whenever the remaining height is less than one pitch. The exercise pass adds document pages
    ''' as it goes, and the answer pass reuses them.
    ''' </summary>
    Private Sub ActivityLayout()
        Dim intIndex1 As Integer = 0
        Dim intCounter As Integer = 0
        Dim intPageCount As Integer = 0
        Dim intLineSpacing As Single = 0
        Dim intPreviousLineWidth As Single = 0
        Dim intTopPosition As Single = 0
        Dim intNewLineWidth As Single = 0
        Dim objLine As CTextLine
        Dim objPage As CTextPage
        Dim arrWordList() As String
        Dim arrAnswerList() As String

        Try
            Dim txt As New TextBox
            Dim sngPageWidth As Single = 0
            Dim sngIncrement As Single = 0
            Dim intLastSpaceDistance As Integer = 0
            Dim intLineCount As Integer = 0
            Dim intMaxLines As Integer = 0
            Dim intMaxWidth As Integer = 0
            Dim intLineWidth As Single = 0
            Dim sngAvailableSpace As Single = 0
            Dim objActivityTable As CTable
            Dim objTextPage As CTextPage

            Dim copyFont As Font = Me.General.MyActivityFont
            Dim copyColor As Color = Me.General.MyActivityTextColor
            ' A TextBox supplies a screen Graphics for measuring; g and txt are disposed once both
            ' line pitches have been computed.
            Dim g As Graphics = txt.CreateGraphics()

            'set temporary answer and cloze text blocks
            Dim strCopyAnswer As String = String.Empty
            Dim strCopyCloze As String = String.Empty

            ' The exercise uses ClozeText when it is set, else the plain source. The answers
            ' follow the same rule with ClozeAnswerText, so with no cloze data both layouts show
            ' the same text.
            If Not General.ClozeText = String.Empty Then
                strCopyCloze = General.ClozeText
            Else
                strCopyCloze = TextBlock.Text
            End If

            If Not General.ClozeAnswerText = String.Empty Then
                strCopyAnswer = General.ClozeAnswerText
            Else
                strCopyAnswer = TextBlock.Text
            End If

            'Put new word list in CutWordList
            CutWordList.Clear()
            ' Split on |, so cat|dog|fish gives three CWordItem entries, and a trailing | adds an
            ' empty word.
            If Not Me.General.ClozeCutWords = String.Empty Then
                arrWordList = Split(Me.General.ClozeCutWords, "|")
                For intIndex1 = 0 To UBound(arrWordList)
                    Dim objWord As New CWordItem
                    objWord.Word = arrWordList(intIndex1)
                    CutWordList.Add(objWord)
                Next
            End If

            'Get array of text lines
            sngPageWidth = Pages(0).WorkArea.Width
            ' Both passes wrap to the width of the first page, and that width is used for every
            ' page.
            arrAnswerList = GetTextLines(strCopyCloze, sngPageWidth, copyFont)

            'Add blank TextPage
            ModifiedTextPages.Clear()
            objPage = New CTextPage
            ' Exercise pages start at Height 0 and grow by one pitch per line, so Height ends as
            ' the height of the text on that page; AddWordBank reads it.
            objPage.Height = 0
            objPage.Width = Pages(0).WorkArea.Width
            objPage.Left = Pages(0).WorkArea.Left
            objPage.Top = Pages(0).WorkArea.Top
            sngAvailableSpace = Pages(0).WorkArea.Height
            objPage.Font = copyFont
            objPage.FontColor = copyColor
            Me.ModifiedTextPages.Add(objPage)

            'Assign text lines to TextPages until all text is allocated
            intLineSpacing = copyFont.GetHeight(g) + CSng(Me.General.LineSpacing)

            ' The line pitch is the font height at the measuring device plus the LineSpacing
            ' setting. For example, 18.4 + 4 gives 22.4, so an 896-unit work area holds 40 lines
            ' before a new page starts.
            intCounter = 0
            intIndex1 = 0
            ' GetTextLines returns an array one slot longer than its line count, so UBound equals
            ' the count. The test counter < UBound therefore visits each line once: with 3 lines
            ' UBound is 3 and indexes 0 to 2 are used.
            intMaxLines = UBound(arrAnswerList)
            intPageCount = 0
            intNewLineWidth = ModifiedTextPages(0).Top
            intPreviousLineWidth = 0

            ' Each pass either places one line or opens one page, never both, so a page break
            ' consumes no line; the pending line is placed on the next pass.
            While intCounter < intMaxLines
                If sngAvailableSpace >= intLineSpacing Then
                    objLine = New CTextLine
                    objLine.Text = arrAnswerList(intCounter)
                    objLine.Height = intLineSpacing
                    ' Top is the page top plus the pitch times the line's index on that page. With
                    ' Top 72 and pitch 22.4, the third line (index 2) sits at 116.8.
                    intPreviousLineWidth = intNewLineWidth + intLineSpacing * intIndex1
                    objLine.Top = intPreviousLineWidth
                    Me.ModifiedTextPages(intPageCount).TextLines.Add(objLine)
                    Me.ModifiedTextPages(intPageCount).Height += intLineSpacing
                    sngAvailableSpace -= intLineSpacing
                    intIndex1 += 1
                    intCounter += 1
                Else
                    ' AddNewPage returns the new page's work area, whose position and height start
                    ' the next exercise page; intIndex1 resets so the lines restart at its top.
                    objActivityTable = AddNewPage()
                    objPage = New CTextPage
                    objPage.Height = 0
                    objPage.Width = objActivityTable.Width
                    objPage.Left = objActivityTable.Left
                    objPage.Top = objActivityTable.Top
                    intNewLineWidth = objPage.Top
                    objPage.Font = copyFont
                    objPage.FontColor = copyColor
                    Me.ModifiedTextPages.Add(objPage)
                    sngAvailableSpace = objActivityTable.Height
                    intPageCount += 1
                    intIndex1 = 0
                End If
            End While

            'get array of text lines
            sngPageWidth = Pages(0).WorkArea.Width
            ' The second pass uses the answer text, whose line count can differ from the exercise
            ' when the two texts differ.
            arrWordList = GetTextLines(strCopyAnswer, sngPageWidth, copyFont)

            'Add blank TextPage
            TextPages.Clear()
            objPage = New CTextPage
            ' Answer pages take the full work-area height from the start and never grow, unlike
            ' the exercise pages.
            objPage.Height = Pages(0).WorkArea.Height
            objPage.Width = Pages(0).WorkArea.Width
            objPage.Left = Pages(0).WorkArea.Left
            objPage.Top = Pages(0).WorkArea.Top
            objPage.Font = copyFont
            objPage.FontColor = copyColor
            TextPages.Add(objPage)

            'Assign text lines to TextPages until all text is allocated
            intLineSpacing = copyFont.GetHeight(g) + CSng(Me.General.LineSpacing)

            intCounter = 0
            intIndex1 = 0
            g.Dispose()
            txt.Dispose()
            intMaxLines = UBound(arrWordList)
            intPageCount = 0
            intNewLineWidth = TextPages(0).Top
            intPreviousLineWidth = 0
            sngAvailableSpace = TextPages(0).Height

            While intCounter < intMaxLines

                If sngAvailableSpace >= intLineSpacing Then
                    objLine = New CTextLine
                    objLine.Text = arrWordList(intCounter)
                    objLine.Height = intLineSpacing
                    intPreviousLineWidth = intNewLineWidth + intLineSpacing * intIndex1
                    objLine.Top = intPreviousLineWidth
                    Me.TextPages(intPageCount).TextLines.Add(objLine)
                    sngAvailableSpace -= intLineSpacing
                    intIndex1 += 1
                    intCounter += 1
                Else
                    intPageCount += 1
                    ' Pages is zero-based, so an index past Count - 1 means no document page
                    ' exists yet for this answer page.
                    If intPageCount > Pages.Count - 1 Then AddNewPage()
                    objTextPage = New CTextPage
                    ' This loop reuses the pages added by the exercise loop above and adds a page
                    ' only when the answer text runs past them.
                    objTextPage.Height = Pages(intPageCount).WorkArea.Height
                    objTextPage.Width = Pages(intPageCount).WorkArea.Width
                    objTextPage.Left = Pages(intPageCount).WorkArea.Left
                    objTextPage.Top = Pages(intPageCount).WorkArea.Top
                    intNewLineWidth = objTextPage.Top
                    objTextPage.Font = copyFont
                    objTextPage.FontColor = copyColor
                    Me.TextPages.Add(objTextPage)
                    sngAvailableSpace = objTextPage.Height
                    intIndex1 = 0
                End If

            End While

            'Manage drawing of word bank
            If Me.WordBank.WordBankVisible = "Yes" And Me.CutWordList.Count > 0 Then
                ' Built only when the setting is the string Yes and at least one cut word exists.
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
    ''' Places the word bank on the last page, 10 units under the last exercise line, or near the
    ''' top of a new page when it does not fit. It must run after both layout passes because it
    ''' reads the final page count and the height of the last exercise page.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intLastPage As Integer = 0
            Dim sngAvailableHeight As Single = 0
            Dim sngWordBankTop As Single = 0
            Dim sngWordBankLeft As Single = 0
            Dim sngWordBankWidth As Single = 0
            Dim sngWordBankHeight As Single = 0
            Dim sngTempAvailableHeight As Single = 0

            'Get available height from page offset to text area end offset
            intLastPage = Pages.Count - 1
            Dim objTable As CTable = Pages(intLastPage).WorkArea
            sngWordBankLeft = objTable.Left
            sngWordBankWidth = objTable.Width

            ' The height is measured for the work-area width, text case, font and column count.
            ' WordBankColumns is held as a string, so a non-numeric value makes Int32.Parse throw
            ' and the bank is not added.
            sngWordBankHeight = Me.MyWordBank.GetRequiredSpace(objTable.Width, Me.CutWordList, Me.WordBank.WordBankTextCase, Me.WordBank.MyWordBankFont, Int32.Parse(Me.WordBank.WordBankColumns))

            'Get available height from page offset to text area end offset less space occupied by modified text
            sngTempAvailableHeight = objTable.Height
            ' The available height assumes the last exercise page starts at the work-area top. For
            ' example, a 900-unit area with 400 units of text leaves 900 - 400 - 10 = 490.
            sngAvailableHeight = sngTempAvailableHeight - ModifiedTextPages(ModifiedTextPages.Count - 1).Height - 10

            'Create offset to be below last text line
            sngWordBankTop = ModifiedTextPages(ModifiedTextPages.Count - 1).Top + ModifiedTextPages(ModifiedTextPages.Count - 1).Height + 10

            'check for sufficient space to accommodate the word bank at current location
            If sngWordBankHeight > sngAvailableHeight Then
                ' A new page is added and the bank starts 5 units below its top; left and width
                ' are still those measured on the page above.
                objTable = AddNewPage()
                intLastPage = Pages.Count - 1
                sngWordBankTop = objTable.Top + 5
            End If

            'add word bank
            Me.MyWordBank.Build(sngWordBankLeft, sngWordBankWidth, sngWordBankTop, Me.CutWordList, intLastPage, Me.WordBank.WBBorder.MyWordBankBorderColor, CSng(Me.WordBank.WBBorder.WordBankBorderWidth), Me.WordBank.WBBorder.WordBankBorderVisible, Me.WordBank.WordBankTextCase, Me.WordBank.WordBankWordOrder, Me.WordBank.MyWordBankFont, Int32.Parse(Me.WordBank.WordBankColumns), Me.WordBank.MyWordBankColor, Me.WordBank.WordBankNumbered)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps text into lines no wider than sngWidth by measuring the growing line after each
    ''' character. A CR ends a line and a tab becomes ten spaces. An LF clears the current line
    ''' without saving it, which is why CR LF line ends must reach this method intact. An overlong
    ''' line is cut at its last space, which is dropped, or before the overflowing character when
    ''' the line has no space. The returned array has one spare trailing slot.
    ''' </summary>
    Private Function GetTextLines(ByVal strText As String, ByVal sngWidth As Single, ByVal objFont As Font) As String()
        Dim arrLines As String()

        Try
            ' At the start of each character this is one more than the length of strLine, with a
            ' tab counting as 10. The resets to 0 below become 1 after the increment at the end of
            ' the loop.
            Dim intCharIndex As Integer = 1
            Dim intIndex1 As Integer = 0
            ' Never changes from 0, so every saved line is taken from the start of strLine.
            Dim intIndex2 As Integer = 0
            Dim strChar As String = String.Empty
            Dim strLine As String = String.Empty
            Dim intLineCount As Integer = 0
            Dim intLineWidth As Single = 0
            Dim intLastSpaceDistance As Integer = 0
            Dim intMaxLines As Integer = 0
            Dim intMaxWidth As Integer = 0
            Dim intNextIndex As Integer = 0
            Dim intSpaceIndex As Integer = 0
            Dim sngLineWidth As SizeF
            Dim txt As New TextBox
            Dim strTempText As String = String.Empty
            Dim g As Graphics = txt.CreateGraphics()

            intMaxLines = strText.Length - 1

            For intIndex1 = 0 To intMaxLines
                strChar = strText.Substring(intIndex1, 1)
                ' At a CR the whole current line is saved: strLine abc gives intCharIndex 4 and
                ' Substring(0, 3). An empty line is saved as an empty string, so blank paragraphs
                ' are kept.
                If strChar = vbCr Then
                    intNextIndex = intCharIndex - 1
                    Try
                        If intNextIndex - intIndex2 > 0 Then
                            strTempText = strLine.Substring(intIndex2, intNextIndex)
                        Else
                            strTempText = String.Empty
                        End If
                        intLineCount += 1
                        ' ReDim Preserve to intLineCount keeps the earlier lines and leaves the
                        ' new last slot unused. That is why UBound equals the line count for
                        ' callers.
                        ReDim Preserve arrLines(intLineCount)
                        arrLines(intLineCount - 1) = strTempText
                    Catch ex As Exception

                    End Try
                    strLine = String.Empty
                    intLineWidth = 0
                    intCharIndex = 0
                Else
                    If strChar = vbLf Then
                        strLine = String.Empty
                        intLineWidth = 0
                        intCharIndex = 0
                    Else
                        If strChar = vbTab Then
                            strLine += "          "
                            intCharIndex += 9
                        Else
                            strLine += strText.Substring(intIndex1, 1)
                            ' Measuring after every added character means wrapping follows the
                            ' font's real width, not a character count.
                            sngLineWidth = g.MeasureString(strLine, objFont)
                            intLineWidth = sngLineWidth.Width
                            If intLineWidth >= sngWidth Then
                                intLastSpaceDistance = 0
                                ' Scans back from the newest character to the nearest space,
                                ' counting the characters visited including the space. For strLine
                                ' ab cd with d overflowing at index 4, the space at 2 is found
                                ' after 3 steps. ab is saved, and the rewind below makes the next
                                ' line start at c.
                                For intSpaceIndex = intCharIndex - 1 To 0 Step -1
                                    intLastSpaceDistance += 1
                                    If strLine.Substring(intSpaceIndex, 1) = " " Then
                                        Exit For
                                    End If
                                Next
                                ' With no space found, the For loop left the index at -1, so the
                                ' line is cut before the overflowing character. The distance of 2
                                ' rewinds by one, so that character starts the next line. A single
                                ' character wider than the page gets distance 1 and stays alone on
                                ' its own line.
                                If intSpaceIndex < 0 Then
                                    intSpaceIndex = Math.Max(intCharIndex - 1, 1)
                                    intLastSpaceDistance = intCharIndex - intSpaceIndex + 1
                                End If
                                intNextIndex = intSpaceIndex
                                intLineCount += 1
                                ReDim Preserve arrLines(intLineCount)
                                ' A space at the very start of strLine yields an empty saved line.
                                If intIndex2 = intNextIndex Then
                                    arrLines(intLineCount - 1) = String.Empty
                                Else
                                    arrLines(intLineCount - 1) = strLine.Substring(intIndex2, intNextIndex)
                                End If
                                ' Moves the text position back so the loop's step lands just after
                                ' the break point, and the characters that did not fit are read
                                ' again. Visual Basic allows the For variable to be changed inside
                                ' the loop.
                                intIndex1 -= intLastSpaceDistance - 1
                                strLine = String.Empty
                                intLineWidth = 0
                                intCharIndex = 0
                            End If
                        End If
                    End If
                End If
                ' At the last character, whatever remains in strLine becomes the final line; after
                ' a closing CR this adds an empty line.
                If intIndex1 = intMaxLines Then ' Save remaining line
                    intLineCount += 1
                    ReDim Preserve arrLines(intLineCount)
                    arrLines(intLineCount - 1) = strLine.Substring(intIndex2)
                End If
                intCharIndex += 1
            Next
            g.Dispose()
            txt.Dispose()
            Return arrLines

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    ''' <summary>
    ''' Resets the cloze settings when TextBlock differs from the text they were made from. Both
    ''' texts become the source, cut words are cleared and the increment becomes None. Unchanged
    ''' text leaves earlier cloze edits intact.
    ''' </summary>
    Private Sub GenerateActivityData()
        Try
            If CurrentTextBlock.Text <> TextBlock.Text Then
                Me.General.ClozeAnswerText = TextBlock.Text
                Me.General.ClozeText = TextBlock.Text
                Me.General.ClozeCutWords = String.Empty
                Me.General.ClozeWordIncrement = "None"
                CurrentTextBlock.Text = TextBlock.Text
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
#End Region

#Region " Load and Save "

    ''' <summary>
    ''' Reads an activity file in two parts. First come the Name/Type/Value entries under
    ''' ActivitySettings, flattened from up to three levels of nesting. Then, unless
    ''' blnLoadSettingsOnly is True, comes the Text of the TextBlock element. The inherited loader
    ''' applies the common settings before either part.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Dim objActivitySettings As CDataCollection
        Dim objMetaData As CDataCollection
        Dim objDataItem As CDataItem
        Dim objWordItem As CWordItem
        Dim strValue As String
        Dim xpd As XPathDocument
        Dim xpn As XPathNavigator
        Dim xpni, xpni2, xpni3, xpni4, xpni5 As XPathNodeIterator

        Try
            'Load common activity settings
            LoadCommonActivitySettings(strFilePath)

            objActivitySettings = New CDataCollection
            objMetaData = New CDataCollection

            Try
                Dim objReaderSettings As New XmlReaderSettings
                objReaderSettings.DtdProcessing = DtdProcessing.Prohibit
                objReaderSettings.XmlResolver = Nothing
                ' XmlTextReader keeps the text's CR LF line ends, which the text layout breaks lines on.
                Using objReader As XmlReader = New XmlTextReader(strFilePath) With {.DtdProcessing = objReaderSettings.DtdProcessing, .XmlResolver = Nothing}
                    xpd = New XPathDocument(objReader)
                End Using
            Catch ex As Exception
                ' An unreadable or malformed file ends the load here with no error shown. The
                ' common settings have already been applied, and this class's settings stay as
                ' they were.
                Exit Sub
            End Try

            xpn = xpd.CreateNavigator
            ' Looks up local names in the namespace URI given as the second argument; only the
            ' first ActivitySettings element found is read.
            xpni = xpn.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            xpni.MoveNext()
            xpni2 = xpni.Current.SelectChildren(XPathNodeType.Element)
            ' Children at each of three depths are read the same way. Name starts a new CDataItem,
            ' Type fills it, and Value adds it to the list. Entries must come in that order, and
            ' an entry with no Value element is never added.
            Do While xpni2.MoveNext = True
                xpni3 = xpni2.Current.SelectChildren(XPathNodeType.Element)
                Do While xpni3.MoveNext = True
                    Select Case xpni3.Current.Name
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = xpni3.Current.Value
                        Case "Type"
                            objDataItem.ItemB = xpni3.Current.Value
                        Case "Value"
                            objDataItem.ItemC = xpni3.Current.Value
                            objActivitySettings.Add(objDataItem)
                    End Select

                    xpni4 = xpni3.Current.SelectChildren(XPathNodeType.Element)
                    Do While xpni4.MoveNext = True
                        Select Case xpni4.Current.Name
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = xpni4.Current.Value
                            Case "Type"
                                objDataItem.ItemB = xpni4.Current.Value
                            Case "Value"
                                objDataItem.ItemC = xpni4.Current.Value
                                objActivitySettings.Add(objDataItem)
                        End Select

                        xpni5 = xpni4.Current.SelectChildren(XPathNodeType.Element)
                        Do While xpni5.MoveNext = True
                            Select Case xpni5.Current.Name
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = xpni5.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = xpni5.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = xpni5.Current.Value
                                    objActivitySettings.Add(objDataItem)
                            End Select
                        Loop
                    Loop
                Loop
            Loop

            LoadingProperties = True

            ' Settings are matched by name alone, so when a name appears at two depths both are
            ' applied and the later one wins. Unlisted names are ignored.
            For Each objDataItem In objActivitySettings
                strValue = objDataItem.ItemA
                Select Case strValue

                    Case "ActivityTextColor"
                        ' Each assignment has its own Try, so a bad value keeps that setting's
                        ' previous value and the rest still load. Colors and fonts pass through
                        ' GetShortColorString or GetShortFontString first.
                        Try
                            Me.General.ActivityTextColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ActivityFont"
                        Try
                            Me.General.ActivityFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "LineSpacing"
                        Try
                            Me.General.LineSpacing = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ClozeWordIncrement"
                        Try
                            Me.General.ClozeWordIncrement = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ClozeLine"
                        Try
                            Me.General.ClozeLine = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ClozeText"
                        Try
                            Me.General.ClozeText = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ClozeAnswerText"
                        Try
                            Me.General.ClozeAnswerText = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ClozeCutWords"
                        Try
                            Me.General.ClozeCutWords = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "ClozeNumbering"
                        Try
                            Me.General.ClozeNumbering = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankFont"
                        Try
                            Me.WordBank.WordBankFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankColor"
                        Try
                            Me.WordBank.WordBankColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankVisible"
                        Try
                            Me.WordBank.WordBankVisible = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankNumbered"
                        Try
                            Me.WordBank.WordBankNumbered = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankTextCase"
                        Try
                            Me.WordBank.WordBankTextCase = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankWordOrder"
                        Try
                            Me.WordBank.WordBankWordOrder = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankBorderVisible"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderVisible = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankBorderColor"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankBorderWidth"
                        Try
                            Me.WordBank.WBBorder.WordBankBorderWidth = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                    Case "WordBankColumns"
                        Try
                            Me.WordBank.WordBankColumns = objDataItem.ItemC
                        Catch ex As Exception
                            Exit Try
                        End Try

                End Select
            Next

            LoadingProperties = False

            ' Settings-only loads, used for the defaults file in Initiate, stop here and keep the
            ' current TextBlock text.
            If blnLoadSettingsOnly = True Then Exit Sub

            'Load activity data
            xpni = xpn.SelectDescendants("TextBlock", "Schoolhouse Technologies", True)
            xpni.MoveNext()
            xpni2 = xpni.Current.SelectChildren(XPathNodeType.Element)
            Do While xpni2.MoveNext = True
                Select Case xpni2.Current.Name
                    Case "Text"
                        TextBlock.Text = xpni2.Current.Value
                End Select
            Loop

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the ActivitySettings element that LoadActivitySettings reads back. It holds one
    ''' Property element per public property of this object, found by reflection, each with a Name,
    ''' a Type and, for plain values, a Value. Unless blnSaveSettingsOnly is True, the source text
    ''' follows in a TextBlock element.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Dim arrPropertyInfo() As Reflection.PropertyInfo
        Try

            ' GetProperties returns public instance and shared properties, inherited ones
            ' included, in no guaranteed order; the loader matches by name, so order does not
            ' matter.
            arrPropertyInfo = Me.GetType.GetProperties

            'Save Activity Settings
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each objPropertyInfo As Reflection.PropertyInfo In arrPropertyInfo
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objPropertyInfo.Name)
                objXMLTextWriter.WriteElementString("Type", objPropertyInfo.PropertyType.Name)

                Select Case objPropertyInfo.PropertyType.Name
                    ' Font and Color properties get no Value element, so the loader never adds
                    ' them; it reads colors and fonts only as named entries such as
                    ' ActivityTextColor and WordBankFont.
                    Case "Font", "Color"
                        'Do Nothing for now
                    Case "CClozeProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.General)
                    Case "CWordBankPropertiesA"
                        Me.WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        ' Any other property is stored as its ToString text, which is what the
                        ' loader assigns back for the names it recognises.
                        objXMLTextWriter.WriteElementString("Value", objPropertyInfo.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()

            If blnSaveSettingsOnly = True Then Exit Sub

            'Save activity data
            objXMLTextWriter.WriteStartElement("TextBlock")
            objXMLTextWriter.WriteElementString("Text", TextBlock.Text)
            objXMLTextWriter.WriteEndElement()

        Catch ex As Exception
            ' Only the exact English disk-full message is rethrown to the caller. Every other
            ' error, including that message in another language, is handled here and not seen by
            ' the caller.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub

#End Region

#Region "Drawing"

    ''' <summary>
    ''' Draws one page at the given zoom and scroll offsets. The word bank goes first, then the
    ''' lines of either the answer layout or the exercise layout for that page, chosen by the global
    ''' ShowAnswers flag. Page numbers past the chosen collection draw only the word bank.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Dim X As Single = 0
        Dim Y As Single = 0
        Dim Height As Single = 0
        Dim Width As Single = 0
        Dim FontHeight As Single = 0
        Dim LineSpacing As Single = 0

        Try
            ' Gets the page number and is drawn whether or not answers are shown.
            Me.MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)
            CatchFontError()

            If [Global].ShowAnswers = True Then
                ' The answer and exercise layouts can differ in page count, so each branch checks
                ' its own collection.
                If intPageNumber > Me.TextPages.Count - 1 Then Exit Sub
                'Draw Answer Key Lines
                If TextPages.Count > 0 Then
                    Dim textFont As Font = Nothing
                    Dim objPage As CTextPage
                    Dim objLine As CTextLine
                    Dim stringBrush As SolidBrush = Nothing
                    objPage = TextPages.Item(intPageNumber)
                    ' Page units are scaled by zoom and shifted by the scroll offset: Left 50 at
                    ' zoom 1.5 with offset 20 gives X 55. Line tops are converted the same way
                    ' with the top offset.
                    X = (objPage.Left * sngZoom) - intLeftOffSet
                    Width = (objPage.Width * sngZoom)
                    Height = (objPage.Height * sngZoom)
                    FontHeight = (objPage.Font.Size * sngZoom)
                    ' A scaled font is built and disposed on each call, so the stored font is
                    ' never resized; size 12 at zoom 1.25 becomes 15.
                    textFont = New Font(objPage.Font.Name, FontHeight, objPage.Font.Style)
                    ' The caller's StringFormat is set to near alignment and stays that way after
                    ' Draw returns.
                    objStringFormat.LineAlignment = StringAlignment.Near
                    objStringFormat.Alignment = StringAlignment.Near
                    stringBrush = New SolidBrush(objPage.FontColor)
                    For Each objLine In objPage.TextLines
                        Y = (objLine.Top * sngZoom) - intTopOffSet
                        objGraphics.DrawString(objLine.Text, textFont, stringBrush, X, Y, objStringFormat)
                    Next
                    textFont.Dispose()
                    stringBrush.Dispose()
                End If
            Else
                If intPageNumber > ModifiedTextPages.Count - 1 Then Exit Sub
                'Draw Exercise Lines
                If ModifiedTextPages.Count > 0 Then
                    Dim textFont As Font = Nothing
                    Dim objPage As CTextPage
                    Dim objLine As CTextLine
                    Dim stringBrush As SolidBrush = Nothing
                    objPage = ModifiedTextPages.Item(intPageNumber)
                    ' Same conversion as the answer branch, applied to the exercise page for this
                    ' page number.
                    X = (objPage.Left * sngZoom) - intLeftOffSet
                    Width = (objPage.Width * sngZoom)
                    Height = (objPage.Height * sngZoom)
                    FontHeight = (objPage.Font.Size * sngZoom)
                    textFont = New Font(objPage.Font.Name, FontHeight, objPage.Font.Style)
                    objStringFormat.LineAlignment = StringAlignment.Near
                    objStringFormat.Alignment = StringAlignment.Near
                    stringBrush = New SolidBrush(objPage.FontColor)
                    For Each objLine In objPage.TextLines
                        Y = (objLine.Top * sngZoom) - intTopOffSet
                        objGraphics.DrawString(objLine.Text, textFont, stringBrush, X, Y, objStringFormat)
                    Next
                    textFont.Dispose()
                    stringBrush.Dispose()
                End If
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

End Class
