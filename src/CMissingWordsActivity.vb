Option Explicit On
Option Strict Off

Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports System.Xml
Imports System.Reflection
Imports PrintAdjust
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports PropGridX


''' <summary>
''' A missing words worksheet: each sentence gets a numbered cell holding the sentence, a copy with
''' chosen words blanked, and a lettered, shuffled list of those words. Cells are laid out down the
''' pages and drawn with or without answers.
''' </summary>
<TypeConverter(GetType(PropertiesDeluxeTypeConverter))> _
Public Class CMissingWordsActivity
    Inherits CSentenceActivity
    Dim m_strModuleName As String = "CMissingWordsActivity"


#Region " Public Properties "
    Public ActivityDataTable As New CTable
    Public ActivityPageTables As New CTableCollection
    Shared ActivityCount As Integer = 0

    <PropertyOrder(0), PropGridX.DisplayName("General")> _
    Public Property General() As CMissingWordsProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CMissingWordsProperties)
            ' The DocumentRefresh and DocumentGenerate handlers added in the constructor stay on
            ' the replaced object.
            _general = Value
        End Set
    End Property

    <PropGridX.DisplayName("Missing Words"), PropertyOrder(2)> _
    Public Property MissingWordOptions() As CMissingWordProperties
        Get
            Return _missingWords
        End Get
        Set(ByVal Value As CMissingWordProperties)
            ' The DocumentRefresh and DocumentGenerate handlers added in the constructor stay on
            ' the replaced object.
            _missingWords = Value
        End Set
    End Property

    Public Overrides Sub Initiate()
        Try
            Dim strFilePath As String
            Dim strFileName As String

            strFileName = Me.ActivityName.ToLower & ".xml"
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & strFileName

            Me.ActivityTitle = Me.ActivityName & " " & ActivityCount

            If IO.File.Exists(strFilePath) Then
                ' Passing True takes only the settings from the default file. The sentences come
                ' from GetNewQuotation.
                Me.LoadActivitySettings(strFilePath, True)
            End If

            Me.GetNewQuotation()

            Me.GetPrintSettings()

            Me.ShowSentenceCollectionDisplay()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try
    End Sub

    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            Me.ActivityTitle = System.IO.Path.GetFileName(strFilePath)

            Me.LoadActivitySettings(strFilePath, False)

            Me.GetPrintSettings()

            Me.ShowSentenceCollectionDisplay()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try
    End Sub


    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strFilePath As String = String.Empty
            Dim strFileName As String

            strFileName = Me.ActivityName.ToLower & ".xml"
            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & strFileName

            If System.IO.File.Exists(strFilePath) Then
                Me.LoadActivitySettings(strFilePath, False)
            End If

            Me.ActivityTitle = Me.ActivityName & " " & ActivityCount

            Me.LoadingProperties = True
            Me.Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            Me.LoadingProperties = False

            Me.GetNewQuotation()

            Me.GetPrintSettings()

            Me.ShowSentenceCollectionDisplay()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try
    End Sub


    Public Overrides sub SelectDataFile(Byval name As string)
      Me.Display.SelectDataFile(name)
    End sub


    Public Overrides Sub GenerateNew()

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Me.AddNewPage()

            Me.PropertyGridLayout(Me.Display.PropertyGrid)

            Me.Zoom = MStart.Workspace.AppSettings.Zoom

            MyBase.DrawPage()

            MStart.Workspace.MenuUpdate()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        Finally
            Windows.Forms.Cursor.Current = Cursors.Default

        End Try

    End Sub


    Public Overrides Sub GenerateFromFile()

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Windows.Forms.Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1
            Me.Zoom = MStart.Workspace.AppSettings.Zoom

            Me.IncrementProgressBar(1)

            Me.PropertyGridLayout(Me.Display.PropertyGrid)

            Me.AddNewPage()

            Me.IncrementProgressBar(1)

            Me.LoadActiveSentences()

            Me.IncrementProgressBar(1)

            If Me.SentenceCollection.Count > 0 Then
                Me.BuildActivityDataTable()

                Me.IncrementProgressBar(1)

                ' The saved label text is loaded after the table is built and before formatting,
                ' because the number width is measured from that text.
                Me.GetActivityData()

                Me.IncrementProgressBar(1)

                Me.GetFormattingProperties()

                Me.IncrementProgressBar(1)

                Me.ActivityLayout()

                Me.IncrementProgressBar(1)

            End If

            MyBase.DrawPage()

            Me.IncrementProgressBar(1)

            MStart.Workspace.MenuUpdate()

            Me.IncrementProgressBar(1)
            ' The full bar stays on screen for the pause before it is reset to 0.
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            MUtilities.Pause(200)

            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Windows.Forms.Cursor.Current = Cursors.Default

        End Try

    End Sub


    Public Overrides Sub Generate()

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Windows.Forms.Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            ' Pages are cleared and one page is added before formatting, because
            ' GetFormattingProperties and ActivityLayout read Pages(0).
            Me.Pages.Clear()

            Me.IncrementProgressBar(1)

            Me.AddNewPage()

            Me.IncrementProgressBar(1)

            If Me.SentenceCollection.Count > 0 Then
                Me.BuildActivityDataTable()

                Me.IncrementProgressBar(1)

                Me.GenerateActivityData()

                Me.IncrementProgressBar(1)

                Me.GetFormattingProperties()

                Me.IncrementProgressBar(1)

                Me.ActivityLayout()

                Me.IncrementProgressBar(1)
            End If

            MyBase.DrawPage()

            Me.IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()

            Me.IncrementProgressBar(1)
            ' A newly generated worksheet is marked dirty. GenerateFromFile leaves the flag as it
            ' is, since its data came from a file.
            Me.ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            MUtilities.Pause(200)

            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Windows.Forms.Cursor.Current = Cursors.Default

        End Try

    End Sub


    Public Overrides Sub Refresh()
        Try

            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Windows.Forms.Cursor.Show()

            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            ' Refresh re-measures and re-lays out the existing text without drawing new random
            ' words.
            Me.SetupDocument()

            Me.IncrementProgressBar(1)

            If Me.SentenceCollection.Count > 0 Then

                Me.GetFormattingProperties()

                Me.IncrementProgressBar(1)

                Me.ActivityLayout()

                Me.IncrementProgressBar(1)
            End If

            MyBase.DrawPage()

            Me.IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()

            Me.IncrementProgressBar(1)
            Me.ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            MUtilities.Pause(200)

            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Windows.Forms.Cursor.Current = Cursors.Default

        End Try

    End Sub


    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            ' Update repaints the workspace after each step while the work runs on the UI thread.
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub


    Private Sub BuildActivityDataTable()
        'this procedure builds the table structure which will accomodate the 
        'data which will be generated for the activity.
        'The number of cells is the number of sentences.
        'Each cell gets a number, a sentence, a modified sentence and
        'a missing words label; their text and sizes are set later.

        Try
            Dim intCount As Integer = 0
            Dim intSentenceCount As Integer
            Dim cell As CCell
            Dim lbl As CLabel
            Dim Line As CLine
            Dim row As CRow

            Me.ActivityDataTable.Cells.Clear()

            intSentenceCount = Me.SentenceCollection.Count
            For intCount = 0 To intSentenceCount - 1
                'create a new cell
                cell = New CCell

                ' Labels must be added in this order. SaveSpecificProperties writes them as Label0
                ' to Label3 in enumeration order, GetActivityData reads them back by that index,
                ' and GetFormattingProperties treats Labels(0) as the number label.
                lbl = New CLabel
                cell.Labels.Add(lbl, "number")

                'add labels to the cell
                lbl = New CLabel
                cell.Labels.Add(lbl, "sentence")

                lbl = New CLabel
                cell.Labels.Add(lbl, "modifiedsentence")

                lbl = New CLabel
                cell.Labels.Add(lbl, "missingwords")

                'add the cell to the table
                Me.ActivityDataTable.Cells.Add(cell)
            Next

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub


    Public Sub GetFormattingProperties()
        'This function takes the activity properties
        'and assigns them as appropriate to cell sizes and labels properties
        Try
            Dim intLineCount As Integer = 0
            Dim intLineSpace As Integer = 0
            Dim cell As CCell
            Dim column As CColumn
            Dim lbl As CLabel
            Dim Line As CLine
            Dim sngTotalHeight As Single = 0
            Dim sngLineSpacing As Single = 0
            Dim sngMissingWordsHeight As Single = 0
            Dim sngMaxWidth As Single = 0
            Dim sngNumberWidth As Single
            Dim intCellSpacing As Integer = 0
            Dim sngTitleHeight As Single = 0
            Dim sngSubtitleHeight As Single = 0
            Dim sngBodyHeight As Single = 0
            Dim sngPageHeight As Single = 0


            ' This needs at least one page, which every caller adds or keeps before calling this
            ' method.
            Me.ActivityDataTable.Width = Me.Pages(0).WorkArea.Width
            Me.ActivityDataTable.Left = Me.Pages(0).WorkArea.Left
            'get the height for one line of blank text in the selected font
            sngMissingWordsHeight = MUtilities.GetSingleLineStringHeight("SomeText", Me.General.MyActivityFont)


            'get the linespacing setting to add it to each cell height
            sngLineSpacing = CType(Me.General.LineSpacing, Single)

            'Get the width of the first page WorkArea
            sngMaxWidth = Me.Pages(0).WorkArea.Width

            sngNumberWidth = 20

            'set the label and width for any numbering labels
            'the cell height is made of the modified sentence label
            'and the missing words label heights plus the line spacing

            For Each cell In Me.ActivityDataTable.Cells


                'set the width of the cell to the maximum possible width
                cell.Width = sngMaxWidth

                'number label
                lbl = cell.Labels.Item("number")
                lbl.DrawInRectangle = False
                lbl.FontColor = Me.General.MyActivityTextColor
                lbl.Font = Me.General.MyActivityFont
                ' The number width is measured from text already set by GenerateActivityData or
                ' GetActivityData, so the label text must be filled before this runs.
                lbl.Width = MUtilities.GetStringWidth(lbl.Text, lbl.Font)
                lbl.Height = sngMissingWordsHeight

                'sentence label
                lbl = cell.Labels.Item("sentence")
                lbl.DrawInRectangle = True
                lbl.FontColor = Me.General.MyActivityTextColor
                lbl.Font = Me.General.MyActivityFont
                lbl.Answer = True
                ' For example, on a 600-wide work area with an 18-wide number label, the width is
                ' 600 - 18 - 20 - 10 = 552.
                lbl.Width = cell.Width - cell.Labels(0).Width - sngNumberWidth - 10
                ' GetLabelHeight is called after Font and Width are set, and 4 is added as
                ' padding. Setting Height before them would measure with old values.
                lbl.Height = MUtilities.GetLabelHeight(lbl) + 4

                'modifiedsentence label
                lbl = cell.Labels.Item("modifiedsentence")
                lbl.DrawInRectangle = True
                lbl.FontColor = Me.General.MyActivityTextColor
                ' The sentence label and this label share one position. Only one of them is drawn,
                ' depending on ShowAnswers.
                lbl.Tag1 = "hide"
                lbl.Font = Me.General.MyActivityFont
                lbl.Width = cell.Width - cell.Labels(0).Width - sngNumberWidth - 10
                lbl.Height = MUtilities.GetLabelHeight(lbl) + 4

                'missing words label
                lbl = cell.Labels.Item("missingwords")
                lbl.DrawInRectangle = True
                lbl.FontColor = Me.MissingWordOptions.MyMissingWordsTextColor
                lbl.Font = Me.MissingWordOptions.MyMissingWordsFont
                lbl.Width = cell.Width - cell.Labels(0).Width - sngNumberWidth - 10
                lbl.Height = MUtilities.GetLabelHeight(lbl) + 4

                'set the cell height and total height variable
                cell.Height = cell.Labels("missingwords").Height + cell.Labels("modifiedsentence").Height + sngLineSpacing

                ' The height just set is the missing words height plus the modified sentence
                ' height plus line spacing, for example 20 + 40 + 10 = 70. The full sentence label
                ' is not counted.
                sngTotalHeight += cell.Height
            Next

            Me.ActivityDataTable.Height = sngTotalHeight

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Private Sub ActivityLayout()
        Try
            'this procedure fits the activity cells in the documents pages
            Dim intCount As Integer = 0
            Dim cell As CCell
            Dim column As CColumn
            Dim lbl As CLabel
            Dim Line As CLine
            Dim pageTable As CTable
            Dim pageTableNext As CTable
            Dim sngAvailableHeight As Single = 0
            Dim sngAvailableWidth As Single = 0
            Dim sngAvailableLeft As Single = 0
            Dim sngAvailableTop As Single = 0
            Dim intColumnNumber As Integer = 0
            Dim intCellNumber As Integer = 0
            Dim sngTotalHeight As Single = 0
            Dim intPageNumber As Integer = 0
            Dim sngNumberWidth As Single
            Dim sngColumnWidth As Single
            Dim sngCellX As Single = 0
            Dim sngCellWidth As Single = 0

            Me.ActivityPageTables.Clear()

            'create the first table
            pageTable = New CTable
            pageTable.Height = Me.Pages(0).WorkArea.Height
            pageTable.Width = Me.Pages(0).WorkArea.Width
            pageTable.Left = Me.Pages(0).WorkArea.Left
            pageTable.Top = Me.Pages(0).WorkArea.Top

            'create the first column
            column = New CColumn
            column.Left = pageTable.Left
            column.Width = pageTable.Width


            'add the columns to the table
            pageTable.Columns.Add(column)

            'add the table to the pages
            Me.ActivityPageTables.Add(pageTable)

            intCount = Me.ActivityDataTable.Cells.Count

            'set the initial page parameters
            sngAvailableHeight = pageTable.Height
            sngAvailableTop = pageTable.Top
            intColumnNumber = 0
            intPageNumber = 0

            For Each cell In Me.ActivityDataTable.Cells
                'to work out whether to add this cell to this page
                'or the next page, we need to work out whether it will 
                'fit in the remaining space.  We know that this
                'cell will fit on an empty page (cant be higher than the page)
                'so the only thing to change will be the creation of a new 
                'page in case it will not fit on this one.
                If sngAvailableHeight < cell.Height Then
                    'the space left on this page is not enough
                    'and we cant split the cell over
                    'two pages, so start a new page

                    'create a new page
                    pageTableNext = Me.AddNewPage
                    'add a new table to the page (temporary)
                    pageTable = New CTable
                    ' The new table takes the geometry of the table returned by AddNewPage.
                    pageTable.Width = pageTableNext.Width
                    pageTable.Left = pageTableNext.Left
                    pageTable.Top = pageTableNext.Top
                    pageTable.Height = pageTableNext.Height
                    'add the columns to the table
                    column = New CColumn
                    column.Left = pageTable.Left
                    column.Width = pageTable.Width
                    pageTable.Columns.Add(column)

                    'set the new page top position and available
                    'height for the table
                    sngAvailableTop = pageTable.Top
                    sngAvailableHeight = pageTable.Height
                    'add the new table to the pagetables collection
                    Me.ActivityPageTables.Add(pageTable)
                End If

                'set the top variable for the cell
                cell.Top = sngAvailableTop
                cell.Labels.Item("sentence").Top = sngAvailableTop
                cell.Labels.Item("modifiedsentence").Top = sngAvailableTop
                cell.Labels.Item("number").Top = sngAvailableTop
                ' The missing words line sits directly below the modified sentence. The full
                ' sentence shares the modified sentence's top.
                cell.Labels.Item("missingwords").Top = sngAvailableTop + cell.Labels.Item("modifiedsentence").Height

                'add the cell to the column in the current table
                pageTable.Columns.Item(0).Cells.Add(cell)

                'set the new top for the next cell and available height
                'for the remaining cells in the columns
                sngAvailableTop = cell.Top + cell.Height
                pageTable.Columns(0).Height += cell.Height
                ' A cell is never split. When the remaining height is smaller than the next cell,
                ' a new page starts.
                sngAvailableHeight -= cell.Height
            Next

            'passed through all the cells
            'set each table height to the height of its
            'tallest column.
            'This is to insure that if there is a footer, it will be positioned
            'correctly
            For Each pageTable In Me.ActivityPageTables
                ' Here sngColumnWidth collects the largest column Height. Each table is shrunk to
                ' its content, so anything placed after the table follows the last cell.
                sngColumnWidth = 0

                For Each column In pageTable.Columns
                    If column.Height > sngColumnWidth Then
                        sngColumnWidth = column.Height
                    End If
                Next
                pageTable.Height = sngColumnWidth
            Next

            'set the left property of the cells and their labels
            'in the columns
            If intCount > 99 Then
                ' With more than 99 cells, the numbers have three digits, so a three-digit sample
                ' is measured.
                sngNumberWidth = MUtilities.GetStringWidth("100.", Me.General.MyActivityFont)
            Else
                sngNumberWidth = MUtilities.GetStringWidth("99.", Me.General.MyActivityFont)

            End If
            For Each pageTable In Me.ActivityPageTables
                For Each column In pageTable.Columns
                    For Each cell In column.Cells
                        cell.Left = column.Left

                        cell.Left = column.Left
                        cell.Labels("number").Left = cell.Left
                        ' The text column starts 2 units after the widest number.
                        cell.Labels("sentence").Left = cell.Labels("number").Left + sngNumberWidth + 2
                        cell.Labels("modifiedsentence").Left = cell.Labels("sentence").Left
                        cell.Labels("missingwords").Left = cell.Labels("sentence").Left
                    Next 'cell
                Next 'column
            Next 'pageTable
        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Sub GenerateActivityData()
        Dim blnJustAddedSpace As Boolean
        Dim intSentenceLength As Integer
        Dim intNextWordIndex As Integer
        Dim intModifiedSentenceIndex As Integer
        Dim intCount1 As Integer
        Dim intRandIndex As Integer
        Dim intAnswerArrayLength As Integer
        Dim intFoundIndex As Integer
        Dim intWordsRand() As Integer
        Dim intFirstMissingWordCharacterIndexes() As Integer
        Dim intMWIndex As Integer
        Dim intCellNumber As Integer
        Dim intMissingWordCharacterCount As Integer
        Dim intSentenceWordCount As Integer
        Dim intMissingWordsCount As Integer
        Dim intMissingWordIndex As Integer
        Dim lb As Windows.Forms.ListBox
        Dim lbMissingWordsListBox As Windows.Forms.ListBox
        Dim cell As CCell
        Dim sentence As CSentence
        Dim missingWord As CWordItem
        Dim strMissingWordLine() As String
        Dim strMissingWordNumber As String
        Dim strSentenceCharacter As String
        Dim strUnWantedTrailingCharacters As String
        Dim strLetteringCharacters As String
        Dim strMissingWordsLine As String
        Dim strMissingWords() As String
        Dim strModifiedSentence As String
        Dim strSentence As String
        Dim strBlankLine As String
        Dim strCharactersToSearchFor As String
        Dim strFinalSentence As String
        Dim strMissingWord As String
        Dim blnSpaceFound As Boolean
        Dim strModifiedSentenceWords() As String
        Dim strMissingWordNumberStartString As String
        Dim strSentenceLine As String

        Try
            'build the list of active sentences in the
            'order requested by the user

            intCount1 = 0
            Dim objRandom As New CRandomGenerator()
            Me.ActiveSentences.Clear()


            If Me.General.Randomized = "Yes" Then
                ReDim intWordsRand(Me.SentenceCollection.Count - 1)
                ' The values are used as indexes into SentenceCollection, so they must lie between
                ' 0 and Count - 1.
                objRandom.RandomNumbers(intWordsRand)

                For intCount1 = 0 To Me.SentenceCollection.Count - 1
                    sentence = New CSentence
                    sentence.Text = Me.SentenceCollection(intWordsRand(intCount1)).Text
                    Me.ActiveSentences.Add(sentence)
                Next
            Else
                For intCount1 = 0 To Me.SentenceCollection.Count - 1
                    sentence = New CSentence
                    sentence.Text = Me.SentenceCollection(intCount1).Text
                    Me.ActiveSentences.Add(sentence)
                Next
            End If


            Dim intUnderscoreCount As Integer = 0
            Dim strUnderScoreCount As String

            strBlankLine = String.Empty
            strUnderScoreCount = Me.General.AnswerLineLength
            ' Auto Length starts at 5 but is replaced for each missing word below. A value that
            ' matches none of these leaves the count at 0, so blanks are empty.
            If strUnderScoreCount = "Auto Length" Then
                intUnderscoreCount = 5
            ElseIf strUnderScoreCount = "Standard" Then
                intUnderscoreCount = 6
            ElseIf strUnderScoreCount = "Longer" Then
                intUnderscoreCount = 9
            ElseIf strUnderScoreCount = "Longest" Then
                intUnderscoreCount = 12
            End If


            For intCount1 = 0 To intUnderscoreCount - 1
                strBlankLine &= "_"
            Next

            'set up the lettering character for the case selected
            strLetteringCharacters = String.Empty
            If Me.MissingWordOptions.MissingWordsLetteringCase.ToLower = "uppercase" Then
                strLetteringCharacters = MStart.Workspace.AppSettings.Alphabet.ToUpper.Substring(0, 12) '"ABCDEFGHIJKL"
            Else
                strLetteringCharacters = MStart.Workspace.AppSettings.Alphabet.ToLower.Substring(0, 12) ' "abcdefghijkl"
            End If

            'initialise the local variables
            strSentence = String.Empty
            strFinalSentence = String.Empty
            strModifiedSentence = String.Empty
            intModifiedSentenceIndex = 0
            intNextWordIndex = 0
            intSentenceLength = 0
            strSentenceCharacter = String.Empty
            strMissingWord = String.Empty
            intMissingWordCharacterCount = 0
            intMissingWordsCount = 0
            blnJustAddedSpace = False
            strCharactersToSearchFor = String.Empty
            strMissingWordNumber = String.Empty
            intFoundIndex = 0
            lbMissingWordsListBox = New Windows.Forms.ListBox()
            intSentenceWordCount = 0
            intAnswerArrayLength = 0
            intCellNumber = 0
            intMWIndex = 0

            'Create the missing words array - a simple string array
            'which will hold the missing words line for each sentence
            ReDim strMissingWords(ActiveSentences.Count)

            ReDim strMissingWordLine(ActiveSentences.Count)

            intMissingWordIndex = 0
            strMissingWordsLine = String.Empty
            lb = New Windows.Forms.ListBox()
            intRandIndex = 0
            strUnWantedTrailingCharacters = String.Empty

            'the characters allowed in words
            strCharactersToSearchFor = MStart.Workspace.AppSettings.LangScript + "'-’"

            lb.Sorted = True
            For Each sentence In Me.ActiveSentences
                strSentence = sentence.Text.Trim

                'Remove all double spaces from the sentence
                blnSpaceFound = False
                strFinalSentence = String.Empty
                ' Runs of spaces are reduced to one, so Split returns no empty entries and the
                ' word count matches the words the scan below counts.
                For intCount1 = 0 To strSentence.Length - 1
                    strSentenceCharacter = strSentence.Substring(intCount1, 1)
                    'if the current character is a space, only add it
                    'when the previous character was not a space
                    If strSentenceCharacter = " " Then
                        If blnSpaceFound = False Then
                            strFinalSentence &= strSentenceCharacter
                            blnSpaceFound = True
                        End If
                    Else
                        strFinalSentence &= strSentenceCharacter
                        blnSpaceFound = False
                    End If
                Next

                'get the length of the sentence to use as the upper 
                'limit of the main loop below
                intSentenceLength = strFinalSentence.Length
                'set up the loop index
                intNextWordIndex = 0
                ' The last character is held back and appended after the scan, and the scan stops
                ' before it. In "The cat sat." (length 12), indexes 0 to 10 are scanned and the
                ' "." is added at the end. An empty sentence makes the Substring below throw,
                ' which ends the whole generation in the handler.
                strModifiedSentence = String.Empty

                'the last character of the sentence is kept apart and
                'added back to the end of the modified sentence
                strUnWantedTrailingCharacters = strFinalSentence.Substring(strFinalSentence.Length - 1, 1)

                'split the sentence into its words
                strModifiedSentenceWords = Split(strFinalSentence, " ")
                intAnswerArrayLength = UBound(strModifiedSentenceWords) + 1

                'if there are not enough words in the sentence to 
                'have the requested number of missing words, set the 
                'number of missing words to the number of words 
                'in the sentence minus 1
                intMissingWordsCount = CType(Me.MissingWordOptions.MissingWords, Integer)

                'get a random number array for the missing words
                ReDim intWordsRand(intAnswerArrayLength - 1)
                objRandom.RandomNumbers(intWordsRand)

                ' Because word 0 is never chosen, at most words minus one can be blanked. For
                ' example, 5 requested in a 3-word sentence gives 2. A one-word sentence gives 0,
                ' intMWIndex stays 0, and no word matches it.
                If intMissingWordsCount >= intAnswerArrayLength Then
                    intMissingWordsCount = intAnswerArrayLength - 1
                End If

                'redimension the array which will hold the indexes
                'of the words which will become the missing words
                ReDim intFirstMissingWordCharacterIndexes(intMissingWordsCount - 1)

                intRandIndex = 0

                ' Zero is skipped by stepping the loop counter back while intRandIndex still
                ' advances, so the first word of a sentence never becomes a missing word. This
                ' relies on intWordsRand holding enough non-zero values within its length.
                For intCount1 = 0 To intMissingWordsCount - 1
                    intMWIndex = intWordsRand(intRandIndex)

                    'Make sure we get a non-zero value and increment
                    'the variable which will dictate where the next random
                    'number will be pulled from - until we have
                    'all the non-zero random numbers that we need
                    If intWordsRand(intRandIndex) <> 0 Then
                        intFirstMissingWordCharacterIndexes(intCount1) = intWordsRand(intRandIndex)
                    Else
                        'if we found a zero value, retract
                        'the for loop index by one
                        intCount1 = intCount1 - 1
                    End If
                    intRandIndex += 1
                Next

                'Make sure that these numbers are put in order
                MUtilities.IntegerSort(intFirstMissingWordCharacterIndexes)

                ' The word positions were sorted ascending above. The scan walks the sentence left
                ' to right and only ever waits for the next position, so unsorted positions would
                ' skip words.
                intMissingWordIndex = 0

                'get the first word number to become a missing word
                If intMissingWordsCount > 0 Then
                    ' The stored values are zero-based word positions, and intSentenceWordCount
                    ' counts from 1, so 1 is added. For example, a drawn value of 2 blanks the
                    ' third word.
                    intMWIndex = intFirstMissingWordCharacterIndexes(intMissingWordIndex) + 1
                Else
                    intMWIndex = 0
                End If

                'start counting the words of the sentence
                intSentenceWordCount = 1
                'missing words list - first remove all words from it
                lbMissingWordsListBox.Items.Clear()

                While intNextWordIndex < intSentenceLength - 1
                    'Get the current sentence character
                    strSentenceCharacter = strFinalSentence.Substring(intNextWordIndex, 1)

                    If strSentenceCharacter = " " Then
                        'a space ends the current word
                        strModifiedSentence &= strSentenceCharacter
                        intNextWordIndex += 1

                        ' A word is counted only on the first space after it, so consecutive
                        ' spaces cannot advance the word count twice.
                        If blnJustAddedSpace = False Then
                            intSentenceWordCount += 1
                        End If
                        blnJustAddedSpace = True
                    Else
                        blnJustAddedSpace = False

                        If intSentenceWordCount <> intMWIndex Then
                            'this word is not a missing word, so
                            'add the character to the modified sentence
                            strModifiedSentence &= strSentenceCharacter
                            intNextWordIndex += 1
                        Else

                            'Test if the character appears in the
                            'current language's script
                            intFoundIndex = strCharactersToSearchFor.IndexOf(strSentenceCharacter.ToLower)

                            ' Characters are looked up lower-cased in LangScript plus the
                            ' apostrophe, hyphen and right single quote. If the target word starts
                            ' with anything else, such as an opening bracket, that character is
                            ' copied and the next character of the same word is tested. The
                            ' bracket stays and the word after it is still blanked.
                            If intFoundIndex <> -1 Then
                                'collect the characters of the missing word
                                strMissingWord = String.Empty
                                intMissingWordCharacterCount = 0
                                intCount1 = 0
                                ' Characters are collected until a non-word character, the
                                ' character before the last, or 31 characters (intCount1 0 to 30).
                                ' Trailing punctuation stays in the sentence, so "cat," becomes
                                ' "____,".
                                Do
                                    strSentenceCharacter = strFinalSentence.Substring(intNextWordIndex, 1)

                                    intFoundIndex = strCharactersToSearchFor.IndexOf(strSentenceCharacter.ToLower)
                                    If intFoundIndex = -1 Then
                                        Exit Do
                                    Else
                                        strMissingWord &= strSentenceCharacter
                                        intNextWordIndex += 1
                                        intMissingWordCharacterCount += 1
                                        If intNextWordIndex >= intSentenceLength - 1 Then
                                            Exit Do
                                        End If
                                    End If
                                    intCount1 += 1

                                Loop While intCount1 <= 30

                                'if Auto Length is the answer line choice, each
                                'blank line gets the length of its missing word
                                If Me.General.AnswerLineLength = "Auto Length" Then

                                    strBlankLine = String.Empty

                                    ' The loop runs from 0 to the count, so Auto Length gives one
                                    ' more underscore than the word has letters. For example,
                                    ' "cat" gets four.
                                    For intCount1 = 0 To intMissingWordCharacterCount
                                        strBlankLine &= "_"
                                    Next

                                End If

                                strModifiedSentence &= strBlankLine
                                lbMissingWordsListBox.Items.Add(strMissingWord)

                                intMissingWordIndex += 1
                                If intMissingWordIndex < intMissingWordsCount Then
                                    intMWIndex = intFirstMissingWordCharacterIndexes(intMissingWordIndex) + 1
                                End If
                            Else
                                'if the character is not a letter,
                                'keep it in the modified sentence
                                strModifiedSentence &= strSentenceCharacter
                                intNextWordIndex += 1
                            End If
                        End If
                    End If
                End While

                'build the missing words line of the cell
                strMissingWordsLine = String.Empty
                strSentenceLine = String.Empty
                strMissingWordNumberStartString = String.Empty

                'Assign each missing word item in the listbox
                'a random number and take the items one by one
                'as they come from the random number array
                'in the loop below
                ReDim intWordsRand(lbMissingWordsListBox.Items.Count - 1)
                ' The values index the list box items, which shuffles the order in which the
                ' missing words are listed and lettered.
                objRandom.RandomNumbers(intWordsRand)

                For intCount1 = 0 To lbMissingWordsListBox.Items.Count - 1

                    strMissingWord = lbMissingWordsListBox.Items(intWordsRand(intCount1)).ToString.Trim

                    'Make sure that the answer has some text in it or 
                    'dont include it in the missingwords line.
                    If strMissingWord <> String.Empty Then
                        'only add the separating spaces if the word added
                        'is not the first one in the line.


                        If intCount1 = 0 Then
                            strSentenceLine = ""
                        Else
                            ' Entries after the first are separated by three spaces, giving a line
                            ' such as "a. cat   b. dog".
                            strSentenceLine = "   "
                        End If

                        If MissingWordOptions.MissingWordsTextCase.ToLower = "uppercase" Then
                            strMissingWord = strMissingWord.ToUpper
                        ElseIf MissingWordOptions.MissingWordsTextCase.ToLower = "lowercase" Then
                            strMissingWord = strMissingWord.ToLower
                        End If
                        ' The letter comes from the word's position in the shuffled list, not from
                        ' the blank it fills. For example, "a." is whichever word was drawn first.
                        ' At most 12 letters exist, so a sentence with more missing words makes
                        ' this Substring throw.
                        strMissingWordNumberStartString = strLetteringCharacters.Substring(intCount1, 1) & ". " '0 - 11

                        'Make the string that is added to the label line string with
                        'each missing word added to it.
                        strMissingWordsLine &= strSentenceLine _
                                             & strMissingWordNumberStartString _
                                             & strMissingWord
                    End If
                Next

                'Put the missing words line in the array at the
                'current cell number index
                strMissingWords(intCellNumber) = strMissingWordsLine

                ' This is the sentence with its blanks plus the last character held back above.
                sentence.ModifiedText = strModifiedSentence & strUnWantedTrailingCharacters
                intCellNumber += 1

            Next

            'Now add the information to the cells
            intCount1 = 0
            ' Cells are filled in order from ActiveSentences. This requires the table to have been
            ' built with one cell per sentence, as Generate does before calling this method.
            For Each cell In Me.ActivityDataTable.Cells
                cell.Labels.Item("number").Text = CStr(intCount1 + 1) & "."
                cell.Labels.Item("modifiedsentence").Text = Me.ActiveSentences(intCount1).ModifiedText
                cell.Labels.Item("sentence").Text = Me.ActiveSentences(intCount1).Text
                cell.Labels.Item("missingwords").Text = strMissingWords(intCount1)
                cell.Labels.Item("missingwords").OriginalTextCase = strMissingWords(intCount1)
                intCount1 += 1
            Next

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        'this procedure loads the activity settings, and unless only
        'the settings are wanted, the active sentences from the file

        Dim dataLeft As CDataCollection
        Dim dataRight As CDataCollection
        Dim dataItemLeft As CDataItem
        Dim Sentence As CSentence
        Dim strSentenceType As String

        Try
            Me.LoadCommonActivitySettings(strFilePath)

            'Load the activity settings
            dataLeft = New CDataCollection
            dataRight = New CDataCollection
            'load the XML document with the file path specified
            Dim objXPathDocument As XPathDocument
            Try
                Dim objReaderSettings As New XmlReaderSettings()
                ' With DTD processing ignored and no resolver, the reader neither processes a DTD
                ' nor fetches external resources while loading the file.
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Using objXmlReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objXPathDocument = New XPathDocument(objXmlReader)
                End Using
            Catch ex As System.Exception
                ' An unreadable file returns here without a message, and the settings keep their
                ' current values.
                Exit Sub
            End Try

            'Create an Xpath Navigator for the xml document 
            'and use that to get access to the xml data
            Dim objXPathNavigator As XPathNavigator = objXPathDocument.CreateNavigator()

            'Select the activity settings element and
            'drill down to the properties it holds
            Dim objNodeIterator As XPathNodeIterator = objXPathNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            ' SelectDescendants matches only elements in this namespace URI, including the
            ' starting node.
            objNodeIterator.MoveNext()
            Dim objNodeIterator2 As XPathNodeIterator = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)

            'load properties for specific instance of this type of object
            While objNodeIterator2.MoveNext()

                'get all of the properties for the current object,
                'each one a name, type and value
                Dim objNodeIterator3 As XPathNodeIterator = objNodeIterator2.Current.SelectChildren(XPathNodeType.Element)
                ' Property triples appear at three nesting levels. Plain values sit at this level,
                ' and the General and MissingWordOptions properties written by SaveProperties sit
                ' deeper. A Value element completes an item, so within each triple Name must come
                ' before Type and Value.
                While objNodeIterator3.MoveNext()
                    Select Case objNodeIterator3.Current.Name()
                        Case "Name"
                            'Put the object into the local variable
                            dataItemLeft = New CDataItem
                            dataItemLeft.ItemA = objNodeIterator3.Current.Value
                        Case "Type"
                            'Put the object into the local variable
                            dataItemLeft.ItemB = objNodeIterator3.Current.Value
                        Case "Value"
                            'Put the object into the local variable
                            dataItemLeft.ItemC = objNodeIterator3.Current.Value
                            dataLeft.Add(dataItemLeft)
                    End Select


                    Dim objNodeIterator5 As XPathNodeIterator = objNodeIterator3.Current.SelectChildren(XPathNodeType.Element)
                    While objNodeIterator5.MoveNext()
                        Select Case objNodeIterator5.Current.Name()
                            Case "Name"
                                'Put the object into the local variable
                                dataItemLeft = New CDataItem
                                dataItemLeft.ItemA = objNodeIterator5.Current.Value
                            Case "Type"
                                'Put the object into the local variable
                                dataItemLeft.ItemB = objNodeIterator5.Current.Value
                            Case "Value"
                                'Put the object into the local variable
                                dataItemLeft.ItemC = objNodeIterator5.Current.Value
                                dataLeft.Add(dataItemLeft)
                        End Select

                        Dim objNodeIterator6 As XPathNodeIterator = objNodeIterator5.Current.SelectChildren(XPathNodeType.Element)
                        While objNodeIterator6.MoveNext()
                            Select Case objNodeIterator6.Current.Name()
                                Case "Name"
                                    'Put the object into the local variable
                                    dataItemLeft = New CDataItem
                                    dataItemLeft.ItemA = objNodeIterator6.Current.Value
                                Case "Type"
                                    'Put the object into the local variable
                                    dataItemLeft.ItemB = objNodeIterator6.Current.Value
                                Case "Value"
                                    'Put the object into the local variable
                                    dataItemLeft.ItemC = objNodeIterator6.Current.Value
                                    dataLeft.Add(dataItemLeft)
                            End Select
                        End While
                    End While
                End While
            End While

            Me.LoadingProperties = True

            ' Items from every level are matched by Name alone, so a setting name must be unique
            ' across General and MissingWordOptions.
            For Each dataItemLeft In dataLeft

                Select Case dataItemLeft.ItemA
                    Case "ActivityTextColor"
                        ' Each assignment has its own empty Catch, so one unreadable saved value
                        ' leaves only that setting unchanged and the rest still load.
                        Try
                            Me.General.ActivityTextColor = MUtilities.GetShortColorString(dataItemLeft.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            Me.General.ActivityFont = MUtilities.GetShortFontString(dataItemLeft.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            Me.General.LineSpacing = dataItemLeft.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "Randomized"
                        Try
                            Me.General.Randomized = dataItemLeft.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "AnswerLineLength"
                        Try
                            Me.General.AnswerLineLength = dataItemLeft.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "MissingWords"
                        Try
                            Me.MissingWordOptions.MissingWords = dataItemLeft.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "MissingWordsTextColor"
                        Try
                            Me.MissingWordOptions.MissingWordsTextColor = MUtilities.GetShortColorString(dataItemLeft.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "MissingWordsFont"
                        Try
                            Me.MissingWordOptions.MissingWordsFont = MUtilities.GetShortFontString(dataItemLeft.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "MissingWordsTextCase"
                        Try
                            Me.MissingWordOptions.MissingWordsTextCase = dataItemLeft.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "MissingWordsLetteringCase"
                        Try
                            Me.MissingWordOptions.MissingWordsLetteringCase = dataItemLeft.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case Else

                End Select
            Next
            Me.LoadingProperties = False

            ' Initiate() passes True for the default settings file, so only settings come from it.
            ' Initiate(path) and InitiateFromWizard pass False and also load sentences.
            If blnLoadSettingsOnly Then
                Exit Sub
            End If

            'Load the sentence collection file path
            objNodeIterator = objXPathNavigator.SelectDescendants("SentenceCollectionFilePath", "Schoolhouse Technologies", True)
            objNodeIterator.MoveNext()
            objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)
            Dim strType As String
            While objNodeIterator2.MoveNext()
                strType = objNodeIterator2.Current.Name
                If strType = "FilePath" Then
                    Me.SentenceCollectionFilePath = objNodeIterator2.Current.Value
                End If
            End While

            'Load the active sentences
            objNodeIterator = objXPathNavigator.SelectDescendants("ActiveSentences", "Schoolhouse Technologies", True)
            objNodeIterator.MoveNext()
            objNodeIterator2 = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)

            While objNodeIterator2.MoveNext()
                Sentence = New CSentence
                Dim objNodeIterator3 As XPathNodeIterator = objNodeIterator2.Current.SelectChildren(XPathNodeType.Element)
                While objNodeIterator3.MoveNext()
                    strSentenceType = objNodeIterator3.Current.Name
                    If strSentenceType = "Sentence" Then
                        Sentence.Text = objNodeIterator3.Current.Value
                    ElseIf strSentenceType = "ModifiedSentence" Then
                        Sentence.ModifiedText = objNodeIterator3.Current.Value
                    End If
                End While
                ' Sentences are appended. ActiveSentences is not cleared here, so loading twice
                ' keeps both sets until GenerateActivityData clears it.
                Me.ActiveSentences.Add(Sentence)
            End While

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub


    Private Sub GetActivityData()
        Dim strFilePath As String
        Dim intCellNumber As Integer
        Dim cell As CCell
        Dim lbl As CLabel
        Dim page As CPage

        Try
            'sets of labels:
            'number
            'sentence
            'modifiedsentence
            'missingwords

            'Load the saved data of the cell labels
            If Me.ActivityFilePath = String.Empty Then
                ' When no file has been opened, the default settings file in the application data
                ' folder is used.
                strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & Me.ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If

            If IO.File.Exists(strFilePath) Then
                Dim objXPathDocument As XPathDocument
                Try
                    Dim objReaderSettings As New XmlReaderSettings()
                    objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                    objReaderSettings.XmlResolver = Nothing
                    Using objXmlReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                        objXPathDocument = New XPathDocument(objXmlReader)
                    End Using
                Catch ex As System.Exception
                    ' An unreadable file returns here without a message, and the labels keep their
                    ' current text.
                    Exit Sub
                End Try

                'Create an Xpath Navigator for the xml document 
                'and use that to get access to the xml data
                Dim objXPathNavigator As XPathNavigator = objXPathDocument.CreateNavigator()

                'Select the activity data element and drill
                'down to the cells and labels it holds
                Dim objNodeIterator As XPathNodeIterator = objXPathNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                objNodeIterator.MoveNext()
                Dim objNodeIterator2 As XPathNodeIterator = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)
                Dim strObjectType As String
                'load each cell
                While objNodeIterator2.MoveNext()
                    strObjectType = objNodeIterator2.Current.Name.ToString
                    ' The cell index is the element name after its four-letter prefix, so "Cell12"
                    ' loads into cell 12. The index must exist in the table that
                    ' BuildActivityDataTable built from SentenceCollection. An index outside it
                    ' throws, and the remaining cells stay unloaded.
                    cell = Me.ActivityDataTable.Cells(CInt(strObjectType.Substring(4)))

                    'load each label of the cell
                    Dim objNodeIterator3 As XPathNodeIterator = objNodeIterator2.Current.SelectChildren(XPathNodeType.Element)
                    While objNodeIterator3.MoveNext()
                        strObjectType = objNodeIterator3.Current.Name.ToString
                        ' The label index is the name after its five-letter prefix, so "Label3" is
                        ' the missingwords label, following the order in BuildActivityDataTable.
                        lbl = cell.Labels.Item(CInt(strObjectType.Substring(5)))
                        Dim objNodeIterator4 As XPathNodeIterator = objNodeIterator3.Current.SelectChildren(XPathNodeType.Element)
                        While objNodeIterator4.MoveNext()
                            Select Case objNodeIterator4.Current.Name()
                                Case "Text"
                                    lbl.Text = objNodeIterator4.Current.Value
                                Case "Original"
                                    lbl.OriginalTextCase = objNodeIterator4.Current.Value
                                Case "State"
                                    lbl.Blank = MUtilities.GetBooleanFromString(objNodeIterator4.Current.Value)
                                Case Else

                            End Select
                        End While
                    End While
                End While

                objXPathDocument = Nothing
                objXPathNavigator = Nothing

            End If

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Dim objProperties As PropertyInfo()
        Dim intCellCounter As Integer
        Dim intLabelCounter As Integer
        Dim cell As CCell
        Dim lbl As CLabel
        Dim page As CPage
        Dim Prop As PropertyInfo
        Dim strPropertyName As String
        Dim strPropertyType As String
        Dim sentence As CSentence
        Dim strLabelName As String
        Dim blnTemp As Boolean

        Try

            objProperties = Me.GetType.GetProperties

            objXMLTextWriter.WriteStartElement("ActivitySettings")
            'Loop through the properties, saving each one
            For Each Prop In objProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", Prop.Name)
                objXMLTextWriter.WriteElementString("Type", Prop.PropertyType.Name)

                'get the name of the complex object as a string
                strPropertyName = Prop.PropertyType.Name

                ' Font and Color properties get a Name and Type but no Value element, so the
                ' loader never adds an entry for them.
                If strPropertyName = "Font" OrElse strPropertyName = "Color" Then
                    'fonts and colors are not saved here

                ElseIf strPropertyName = "CMissingWordsProperties" Then
                    MUtilities.SaveProperties(objXMLTextWriter, Me.General)

                ElseIf strPropertyName = "CMissingWordProperties" Then
                    MUtilities.SaveProperties(objXMLTextWriter, Me.MissingWordOptions)
                Else

                    ' A property whose value is Nothing makes ToString throw. That ends this
                    ' method in the handler with the rest of the data unwritten.
                    objXMLTextWriter.WriteElementString("Value", Prop.GetValue(Me, Nothing).ToString)
                End If

                objXMLTextWriter.WriteEndElement()

            Next
            objXMLTextWriter.WriteEndElement()

            ' This mirrors blnLoadSettingsOnly in LoadActivitySettings: a settings-only save
            ' writes no cells and no sentences.
            If blnSaveSettingsOnly Then
                Exit Sub
            End If

            intCellCounter = 0
            intLabelCounter = 0

            'save the cells and their labels
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCellCounter = 0
            For Each cell In Me.ActivityDataTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & CType(intCellCounter, String))
                intCellCounter += 1
                intLabelCounter = 0
                For Each lbl In cell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CType(intLabelCounter, String))
                    objXMLTextWriter.WriteElementString("Text", lbl.Text)
                    objXMLTextWriter.WriteElementString("Original", lbl.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", lbl.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLabelCounter += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            'save the sentence collection file path
            objXMLTextWriter.WriteStartElement("SentenceCollectionFilePath")
            objXMLTextWriter.WriteElementString("FilePath", Me.SentenceCollectionFilePath)
            objXMLTextWriter.WriteEndElement()

            'save the active sentences
            objXMLTextWriter.WriteStartElement("ActiveSentences")
            For Each sentence In Me.ActiveSentences
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Sentence", sentence.Text)
                objXMLTextWriter.WriteElementString("ModifiedSentence", sentence.ModifiedText)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch ex As System.Exception
            ' Only a failure whose message exactly matches this text is rethrown to the caller.
            ' Every other error is reported here and not passed on.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

#End Region

#Region " Protected Methods "


    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        Try
            'drawing a missing words activity
            Dim sngCellwidth As Single
            Dim sngTopPosition As Single
            Dim sngLeftPosition As Single
            Dim sngLineHeight As Single
            Dim sngLineWidth As Single
            Dim sngSpace As Single
            Dim sngWordWidth As Single
            Dim RagRightRect As RectangleF
            Dim RagRightBrush As SolidBrush
            Dim PaintRect As Rectangle
            Dim sngDrawingRectangleWidth As Single
            Dim sngDrawingRectangleHeight As Single
            Dim sngDrawingRectangleLeft As Single
            Dim rectf As RectangleF
            Dim fnt As Font
            Dim drawRect As RectangleF
            Dim brush As SolidBrush


            ' Pages without a layout table draw nothing from this activity.
            If intPageNumber > Me.ActivityPageTables.Count - 1 Then
                Exit Sub
            End If

            'catch font errors
            MUtilities.CatchFontError()

            Dim pageTable As CTable
            Dim column As CColumn
            Dim cell As CCell
            Dim lbl As CLabel
            Dim Line As CLine


            'draw the cells of the table for this page
            pageTable = Me.ActivityPageTables.Item(intPageNumber)
            For Each column In pageTable.Columns
                For Each cell In column.Cells
                    sngLeftPosition = cell.Left * sngZoom - intLeftOffSet
                    sngTopPosition = cell.Top * sngZoom - intTopOffSet
                    sngLineWidth = cell.Width * sngZoom
                    sngLineHeight = cell.Height * sngZoom

                    For Each lbl In cell.Labels
                        ' The full sentence is marked Answer and the modified sentence is tagged
                        ' "hide". The answer view therefore shows the full sentence in the place
                        ' of the blanked one, while the number and missing-words labels are always
                        ' drawn.
                        If lbl.Answer And Not MGlobalVariables.Global.ShowAnswers Then

                        ElseIf lbl.Tag1 = "hide" And MGlobalVariables.Global.ShowAnswers Then

                        Else
                            ' Positions are scaled and then offset. For example, Left 100 at zoom
                            ' 1.5 with offset 20 draws at 130.
                            sngLeftPosition = lbl.Left * sngZoom - intLeftOffSet
                            sngTopPosition = lbl.Top * sngZoom - intTopOffSet
                            sngLineWidth = lbl.Width * sngZoom
                            sngLineHeight = lbl.Height * sngZoom

                            drawRect = New RectangleF(sngLeftPosition, sngTopPosition, sngLineWidth, sngLineHeight)

                            rectf = drawRect

                            ' The font size is scaled by the zoom so the text keeps its size
                            ' relative to the scaled rectangle.
                            fnt = New Font(lbl.Font.Name, lbl.Font.Size * sngZoom, lbl.Font.Style)

                            ' objStringFormat is changed in place, so every label sets both
                            ' alignments before it draws.
                            objStringFormat.LineAlignment = lbl.Format.LineAlignment
                            objStringFormat.Alignment = lbl.Format.Alignment

                            brush = New SolidBrush(lbl.FontColor)

                            ' Rectangle drawing wraps text within the label width. The number
                            ' label is drawn at a point without wrapping.
                            If lbl.DrawInRectangle Then

                                objGraphics.DrawString(lbl.Text, fnt, brush, rectf, objStringFormat)
                            Else
                                objGraphics.DrawString(lbl.Text, fnt, brush, sngLeftPosition, sngTopPosition, objStringFormat)

                            End If
                            fnt.Dispose()
                            brush.Dispose()

                        End If   'if the cell label is an answer and we are not showing answers
                    Next   'label for each
                Next   'cell for each
            Next   'column for each

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub

#End Region

#Region " Private Declarations "
    Private _general As New CMissingWordsProperties

    Private _missingWords As New CMissingWordProperties


#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        Try
            ' This is shared across instances, so Initiate titles the third instance created in
            ' this process "Missing Words 3".
            ActivityCount += 1
            Me.ActivityName = "Missing Words"
            Me.Display.PropertyGrid.SelectedObject = Me

            ' Handlers are attached to the property objects that exist at construction. Assigning
            ' a new object through General or MissingWordOptions does not move them.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate

            AddHandler MissingWordOptions.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler MissingWordOptions.DocumentGenerate, AddressOf DocumentGenerate

        Catch ex As System.Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try

    End Sub


#End Region

End Class 'CMissingWordsActivity
