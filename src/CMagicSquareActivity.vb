Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Magic square worksheet. The words are listed in a word bank lettered A, B, C ... and their clues
''' are numbered 1 to 9 (3x3) or 1 to 16 (4x4). Each box of the square carries the letter of one word,
''' and the student writes in it the number of that word's clue. The numbers are placed so that every
''' row, column and diagonal adds to the same sum (15 for 3x3, 34 for 4x4), which lets the student
''' check the work; the answer key shows the filled square. ActivityDataTable holds one cell per box
''' in reading order, with label 0 the letter and label 1 the clue number, and box n belongs to word n
''' of ActiveWordList.
''' </summary>
<TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Public Class CMagicSquareActivity
    Inherits CWordListActivity

    ''' <summary>
    ''' Shared across instances and never decreased, so default titles keep counting up: the second
    ''' magic square made is titled "Magic Square 2".
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    Private m_strModuleName As String = "CMagicSquareActivity"
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' The words of the square in letter order: word n is lettered GetLetterForNumber(n + 1).
    ''' </summary>
    Private ActiveWordList As New CWordList
    Public MyClues As New CClues
    Public MyWordBank As New CMagicSquareWordBank

#Region "Properties Instantiation and Declaration"

    Private _general As New CMagicSquareProperties
    <PropGridX.DisplayNameAttribute("General"), _
    PropGridX.PropertyOrderAttribute(0)> _
    Public Property General() As CMagicSquareProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CMagicSquareProperties)
            _general = Value
        End Set
    End Property

    ''' <summary>
    ''' The clues are the puzzle itself, so the group has no Visible setting.
    ''' </summary>
    Private _clues As New CCluesPropertiesC
    <PropGridX.DisplayNameAttribute("Clues"), _
    PropGridX.PropertyOrderAttribute(1)> _
    Public Property Clues() As CCluesPropertiesC
        Get
            Return _clues
        End Get
        Set(ByVal Value As CCluesPropertiesC)
            _clues = Value
        End Set
    End Property

    ''' <summary>
    ''' The lettered word bank is always drawn, because the boxes refer to its letters, and its order
    ''' is the letter order. Only the font, colour, case, columns and border settings apply.
    ''' </summary>
    Private _wordbank As New CWordBankPropertiesA
    <PropGridX.DisplayNameAttribute("Word Bank"), _
    PropGridX.PropertyOrderAttribute(2)> _
    Public Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal Value As CWordBankPropertiesA)
            _wordbank = Value
        End Set
    End Property

#End Region

#Region "Methods of Class"

    ''' <summary>
    ''' Each settings group raises its own refresh and generate events; the nested word bank border
    ''' needs its own handlers.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ActivityCount += 1
            ActivityName = "Magic Square"
            Display.PropertyGrid.SelectedObject = Me
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new worksheet with the saved defaults ("magic square.xml"); only the settings are read
    ''' from that file.
    ''' </summary>
    Public Overrides Sub Initiate()
        Try
            Dim strPath As String = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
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
    ''' Opens a saved worksheet: settings, word lists and the active words come from the file.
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
    ''' Loads the defaults file in full, then puts the wizard's title in the header.
    ''' </summary>
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strPath As String = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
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
    ''' Starts with one empty page; nothing is laid out until Generate runs.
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
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the worksheet from a saved file, keeping the saved square instead of making a new
    ''' one. BuildActivityDataTable must create the boxes before GetActivityData fills them by index.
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
            AddNewPage()
            IncrementProgressBar(1)
            GetWorkingWordList()
            IncrementProgressBar(1)
            ' A file saved without a square (too few words) has no active words for it.
            If ActiveWordList.Count = GetMaximumWords() Then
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
            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            Pause(200)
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
    ''' Makes a new square from the checked words. With fewer checked words than boxes the page stays
    ''' empty and the user is told how many words the size needs.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1
            Pages.Clear()
            IncrementProgressBar(1)
            AddNewPage()
            IncrementProgressBar(1)

            UpdateWordList()
            IncrementProgressBar(1)
            LoadWorkingWordList()
            IncrementProgressBar(1)
            If WorkingWordList.Count > 0 Then
                GenerateActivityData()
                IncrementProgressBar(1)
                If ActivityDataTable.Cells.Count > 0 Then
                    GetFormattingProperties()
                    IncrementProgressBar(1)
                    ActivityLayout()
                    IncrementProgressBar(1)
                Else
                    MessageBox.Show("A " & General.MagicSquareSize & " magic square needs " & CStr(GetMaximumWords()) & _
                                    " words. Select more words or choose a smaller size.", _
                                    MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            DrawPage()
            IncrementProgressBar(1)
            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)
            ActivityIsDirty = True
            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            Pause(200)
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
    ''' Re-lays out the current square after a setting change, keeping its letters and numbers.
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
            If ActivityDataTable.Cells.Count > 0 Then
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
            Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The square takes exactly one word per box: 9 for "3x3" and 16 for "4x4".
    ''' </summary>
    Public Overrides Function GetMaximumWords() As Integer
        Try
            Return GetSquareOrder() * GetSquareOrder()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Boxes along one side: 4 for "4x4", otherwise 3.
    ''' </summary>
    Private Function GetSquareOrder() As Integer
        If General.MagicSquareSize = "4x4" Then
            Return 4
        End If
        Return 3
    End Function

    ''' <summary>
    ''' Creates one empty box per word of the square, each with a letter label and a number label.
    ''' The add order fixes the label indexes that saved files use (0 letter, 1 number).
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim intBox As Integer
            Dim objCell As CCell
            ActivityDataTable.Cells.Clear()
            For intBox = 0 To GetMaximumWords() - 1
                objCell = New CCell
                objCell.Labels.Add(New CLabel, "letter")
                objCell.Labels.Add(New CLabel, "number")
                ActivityDataTable.Cells.Add(objCell)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets fonts, colours and sizes. A box is three lines of the activity font high and wide, room
    ''' for the letter in its corner and a written number below it.
    ''' </summary>
    Public Sub GetFormattingProperties()
        Try
            Dim sngBoxSize As Single
            Dim objLabel As CLabel
            sngBoxSize = GetSingleLineStringHeight("SomeText", General.MyActivityFont) * 3
            For Each objCell As CCell In ActivityDataTable.Cells
                objCell.Width = sngBoxSize
                objCell.Height = sngBoxSize
                objCell.Borders.Color = General.MyActivityTextColor
                objCell.Borders.Width = 1
                objLabel = objCell.Labels("letter")
                ' The letter takes the word bank's case, so the box and the bank show it alike.
                objLabel.Text = GetTextCase(objLabel.OriginalTextCase, WordBank.WordBankTextCase)
                objLabel.DrawInRectangle = False
                objLabel.Font = General.MyActivityFont
                objLabel.FontColor = General.MyActivityTextColor
                objLabel = objCell.Labels("number")
                ' Marks the number as an answer, so Draw shows it only on the answer key.
                objLabel.Answer = True
                objLabel.DrawInRectangle = True
                objLabel.Format.Alignment = StringAlignment.Center
                objLabel.Format.LineAlignment = StringAlignment.Center
                objLabel.Font = General.MyActivityFont
                objLabel.FontColor = General.MyAnswerColor
                objLabel.Width = sngBoxSize
                objLabel.Height = sngBoxSize
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Centres the square at the top of the first page, then places the word bank under it and the
    ''' clues under the word bank.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intOrder As Integer = GetSquareOrder()
            Dim intBox As Integer
            Dim sngBoxSize As Single = ActivityDataTable.Cells(0).Width
            Dim objWorkArea As CTable = Pages(0).WorkArea
            ActivityDataTable.Width = sngBoxSize * intOrder
            ActivityDataTable.Height = ActivityDataTable.Width
            ActivityDataTable.Left = objWorkArea.Left + (objWorkArea.Width - ActivityDataTable.Width) / 2
            ActivityDataTable.Top = objWorkArea.Top
            For intBox = 0 To ActivityDataTable.Cells.Count - 1
                With ActivityDataTable.Cells(intBox)
                    ' Boxes run row by row: box 4 of a 3x3 square is row 1, column 1.
                    .Left = ActivityDataTable.Left + (intBox Mod intOrder) * sngBoxSize
                    .Top = ActivityDataTable.Top + (intBox \ intOrder) * sngBoxSize
                    .Labels("letter").Left = .Left + 3
                    .Labels("letter").Top = .Top + 2
                    .Labels("number").Left = .Left
                    .Labels("number").Top = .Top
                End With
            Next
            AddWordBank()
            AddClues()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the words as "A. word", "B. word" ... 20 below the square. A bank taller than the space
    ''' left is never split; it moves to the top of a new page.
    ''' </summary>
    Private Sub AddWordBank()
        Try
            Dim intWord As Integer
            ' Build lists elements 0 to UBound - 1, so the array has one spare slot at the end.
            Dim astrWords(ActiveWordList.Count) As String
            Dim objWorkArea As CTable = Pages(0).WorkArea
            For intWord = 0 To ActiveWordList.Count - 1
                astrWords(intWord) = GetLetterForNumber(intWord + 1, True) & ". " & ActiveWordList.Item(intWord).Word
            Next
            astrWords(ActiveWordList.Count) = String.Empty
            MyWordBank.PageNumber = 0
            BuildWordBank(astrWords, objWorkArea, ActivityDataTable.Top + ActivityDataTable.Height + 20)
            If MyWordBank.Table.Top + MyWordBank.Table.Height > objWorkArea.Top + objWorkArea.Height Then
                objWorkArea = AddNewPage()
                MyWordBank.PageNumber = Pages.Count - 1
                BuildWordBank(astrWords, objWorkArea, objWorkArea.Top + 10)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Private Sub BuildWordBank(ByVal astrWords() As String, ByVal objWorkArea As CTable, ByVal sngTop As Single)
        MyWordBank.Build(objWorkArea.Left, objWorkArea.Width, sngTop, astrWords, WordBank.WBBorder.MyWordBankBorderColor, _
                         CSng(WordBank.WBBorder.WordBankBorderWidth), WordBank.WBBorder.WordBankBorderVisible, _
                         WordBank.WordBankTextCase, WordBank.MyWordBankFont, CInt(WordBank.WordBankColumns), WordBank.MyWordBankColor)
    End Sub

    ''' <summary>
    ''' Numbers the clues from 10 below the word bank to the end of its page; CClues adds pages for
    ''' clues that do not fit.
    ''' </summary>
    Private Sub AddClues()
        Try
            Dim intPage As Integer = MyWordBank.PageNumber
            Dim sngTop As Single = MyWordBank.Table.Top + MyWordBank.Table.Height + 10
            With Pages(intPage).WorkArea
                MyClues.Build(Me, GetClueList(), True, Clues.MyCluesFont, Clues.MyCluesColor, _
                              .Width, .Left, sngTop, .Top + .Height - sngTop, intPage)
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns copies of the square's words in clue order: the word whose box holds k comes k-th, so
    ''' CClues, which numbers its list from 1, gives each clue the number that belongs in that word's
    ''' box.
    ''' </summary>
    Public Function GetClueList() As CWordList
        Dim objClueList As New CWordList
        Try
            Dim intBox As Integer
            Dim objWordItem As CWordItem
            Dim objOrdered(ActivityDataTable.Cells.Count - 1) As CWordItem
            For intBox = 0 To ActivityDataTable.Cells.Count - 1
                objWordItem = New CWordItem
                objWordItem.Word = ActiveWordList.Item(intBox).Word
                objWordItem.Clue = ActiveWordList.Item(intBox).Clue
                objOrdered(CInt(ActivityDataTable.Cells(intBox).Labels("number").Text) - 1) = objWordItem
            Next
            For Each objWordItem In objOrdered
                objClueList.Add(objWordItem)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
        Return objClueList
    End Function

#End Region

#Region "Data Generation Methods"

    ''' <summary>
    ''' Takes the first order² working words as the square's words, letters them A, B, C ... in that
    ''' order and gives box n, which holds the letter of word n, its number from a random magic square.
    ''' With fewer working words than boxes, no boxes are made.
    ''' </summary>
    Public Sub GenerateActivityData()
        Try
            Dim intOrder As Integer = GetSquareOrder()
            Dim intBox As Integer
            Dim intSquare(,) As Integer
            Dim objWordItem As CWordItem
            ActiveWordList.Clear()
            ActivityDataTable.Cells.Clear()
            If WorkingWordList.Count < intOrder * intOrder Then
                Exit Sub
            End If
            For intBox = 0 To intOrder * intOrder - 1
                objWordItem = New CWordItem
                objWordItem.Word = WorkingWordList.Item(intBox).Word
                objWordItem.Clue = WorkingWordList.Item(intBox).Clue
                ActiveWordList.Add(objWordItem)
            Next
            intSquare = GetRandomMagicSquare(intOrder)
            BuildActivityDataTable()
            For intBox = 0 To intOrder * intOrder - 1
                With ActivityDataTable.Cells(intBox)
                    .Labels("letter").Text = GetLetterForNumber(intBox + 1, True)
                    .Labels("letter").OriginalTextCase = .Labels("letter").Text
                    .Labels("number").Text = CStr(intSquare(intBox \ intOrder, intBox Mod intOrder))
                End With
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a magic square of order 3 or 4 holding 1 to order². A fixed square is rearranged at
    ''' random in ways that keep every row, column and diagonal sum: one reordering of both the rows
    ''' and the columns that keeps mirrored lines mirrored, a transpose, a reversal of the row order,
    ''' and replacing each number n by order² + 1 - n.
    ''' </summary>
    Private Function GetRandomMagicSquare(ByVal intOrder As Integer) As Integer(,)
        Dim intSquare(intOrder - 1, intOrder - 1) As Integer
        Try
            Dim intBase(,) As Integer
            Dim intHalf As Integer = intOrder \ 2
            Dim intPairs(intHalf - 1) As Integer
            Dim intChoices(CInt(2 ^ (3 + intHalf)) - 1) As Integer
            Dim intMap(intOrder - 1) As Integer
            Dim intChoice, intPair, intRow, intColumn, intSourceRow, intSourceColumn, intValue As Integer
            Dim objRandom As New CRandomGenerator

            If intOrder = 4 Then
                intBase = New Integer(,) {{16, 3, 2, 13}, {5, 10, 11, 8}, {9, 6, 7, 12}, {4, 15, 14, 1}}
            Else
                intBase = New Integer(,) {{2, 7, 6}, {9, 5, 1}, {4, 3, 8}}
            End If
            ' One random choice supplies every yes/no option as a bit: bit 0 transpose, bit 1 reverse
            ' the rows, bit 2 complement the numbers, bit 3 onward flip each mirrored pair of lines.
            objRandom.RandomNumbers(intChoices)
            intChoice = intChoices(0)
            objRandom.RandomNumbers(intPairs)
            ' Line k and line order-1-k always take a mirrored pair of base lines, and the middle
            ' line of a 3x3 stays, so each diagonal keeps its own numbers.
            For intPair = 0 To intHalf - 1
                If ((intChoice >> (3 + intPair)) And 1) = 1 Then
                    intMap(intPair) = intOrder - 1 - intPairs(intPair)
                Else
                    intMap(intPair) = intPairs(intPair)
                End If
                intMap(intOrder - 1 - intPair) = intOrder - 1 - intMap(intPair)
            Next
            If intOrder Mod 2 = 1 Then
                intMap(intHalf) = intHalf
            End If
            For intRow = 0 To intOrder - 1
                For intColumn = 0 To intOrder - 1
                    intSourceRow = intMap(intRow)
                    intSourceColumn = intMap(intColumn)
                    If (intChoice And 1) = 1 Then
                        intSourceRow = intMap(intColumn)
                        intSourceColumn = intMap(intRow)
                    End If
                    If (intChoice And 2) = 2 Then
                        intSourceRow = intOrder - 1 - intSourceRow
                    End If
                    intValue = intBase(intSourceRow, intSourceColumn)
                    If (intChoice And 4) = 4 Then
                        intValue = intOrder * intOrder + 1 - intValue
                    End If
                    intSquare(intRow, intColumn) = intValue
                Next
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
        Return intSquare
    End Function

#End Region

#Region "Loading Methods"

    ''' <summary>
    ''' Reads settings from the file, then, unless blnLoadSettingsOnly is set, the word list, its file
    ''' path and the active words. An unreadable file changes nothing.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            LoadCommonActivitySettings(strFilePath)

            Dim objPropertyCollection As New CDataCollection
            Dim objDataItem As CDataItem
            Dim objWordItem As CWordItem
            Dim objDocument As XPathDocument
            Dim objNavigator As XPathNavigator
            Dim objIterator_A, objIterator_B, objIterator_C, objIterator_D, objIterator_E As XPathNodeIterator
            Try
                Dim objReaderSettings As New XmlReaderSettings
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objDocument = New XPathDocument(objReader)
                End Using
            Catch ex As Exception
                Exit Sub
            End Try
            objNavigator = objDocument.CreateNavigator()

            ' Settings come as Name, Type and Value elements, up to three levels deep (the word
            ' bank border is nested in the word bank group). An item starts at Name and is added at
            ' Value.
            objIterator_A = objNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_C.MoveNext()
                    Select Case objIterator_C.Current.Name
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = objIterator_C.Current.Value
                        Case "Type"
                            objDataItem.ItemB = objIterator_C.Current.Value
                        Case "Value"
                            objDataItem.ItemC = objIterator_C.Current.Value
                            objPropertyCollection.Add(objDataItem)
                    End Select
                    objIterator_D = objIterator_C.Current.SelectChildren(XPathNodeType.Element)
                    While objIterator_D.MoveNext()
                        Select Case objIterator_D.Current.Name
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = objIterator_D.Current.Value
                            Case "Type"
                                objDataItem.ItemB = objIterator_D.Current.Value
                            Case "Value"
                                objDataItem.ItemC = objIterator_D.Current.Value
                                objPropertyCollection.Add(objDataItem)
                        End Select
                        objIterator_E = objIterator_D.Current.SelectChildren(XPathNodeType.Element)
                        While objIterator_E.MoveNext()
                            Select Case objIterator_E.Current.Name
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = objIterator_E.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = objIterator_E.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = objIterator_E.Current.Value
                                    objPropertyCollection.Add(objDataItem)
                            End Select
                        End While
                    End While
                End While
            End While

            LoadingProperties = True
            For Each objDataItem In objPropertyCollection
                ' Each setting has its own Try, so one bad value leaves the rest loaded. Names not
                ' listed here are ignored.
                Select Case objDataItem.ItemA
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextColor"
                        Try
                            General.ActivityTextColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "MagicSquareSize"
                        Try
                            General.MagicSquareSize = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesFont"
                        Try
                            Clues.CluesFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesColor"
                        Try
                            Clues.CluesColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = GetShortFontString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = GetShortColorString(objDataItem.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = objDataItem.ItemC
                        Catch ex As Exception
                        End Try
                End Select
            Next
            LoadingProperties = False
            If blnLoadSettingsOnly Then
                Exit Sub
            End If

            objIterator_A = objNavigator.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                objWordItem = New CWordItem
                objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_C.MoveNext()
                    Select Case objIterator_C.Current.Name
                        Case "Word"
                            objWordItem.Word = objIterator_C.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objIterator_C.Current.Value
                        Case "Selected"
                            objWordItem.Selected = Boolean.Parse(objIterator_C.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(objIterator_C.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(objIterator_C.Current.Value)
                        Case "WordNumber"
                            objWordItem.WordNumber = CInt(objIterator_C.Current.Value)
                    End Select
                End While
                WordList.Add(objWordItem)
            End While

            objIterator_A = objNavigator.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                If objIterator_B.Current.Name = "FilePath" Then
                    WordListFilePath = objIterator_B.Current.Value
                End If
            End While

            ' The active words keep the letter order of the saved square.
            objIterator_A = objNavigator.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            objIterator_A.MoveNext()
            objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
            While objIterator_B.MoveNext()
                objWordItem = New CWordItem
                objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_C.MoveNext()
                    Select Case objIterator_C.Current.Name
                        Case "Word"
                            objWordItem.Word = objIterator_C.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objIterator_C.Current.Value
                    End Select
                End While
                ActiveWordList.Add(objWordItem)
            End While
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the boxes made by BuildActivityDataTable with the saved letters and numbers, from the
    ''' activity's own file or, without one, the defaults file.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim strPath As String
            Dim strNodeName As String
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objDocument As XPathDocument
            Dim objNavigator As XPathNavigator
            Dim objIterator_A, objIterator_B, objIterator_C, objIterator_D As XPathNodeIterator

            If ActivityFilePath = String.Empty Then
                strPath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            Else
                strPath = ActivityFilePath
            End If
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
                objIterator_A = objNavigator.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                objIterator_A.MoveNext()
                objIterator_B = objIterator_A.Current.SelectChildren(XPathNodeType.Element)
                While objIterator_B.MoveNext()
                    ' "Cell4" is box 4 and "Label1" its label 1, as SaveSpecificProperties names them.
                    strNodeName = objIterator_B.Current.Name
                    objCell = ActivityDataTable.Cells(CInt(strNodeName.Substring(4)))
                    objIterator_C = objIterator_B.Current.SelectChildren(XPathNodeType.Element)
                    While objIterator_C.MoveNext()
                        strNodeName = objIterator_C.Current.Name
                        objLabel = objCell.Labels(CInt(strNodeName.Substring(5)))
                        objIterator_D = objIterator_C.Current.SelectChildren(XPathNodeType.Element)
                        While objIterator_D.MoveNext()
                            Select Case objIterator_D.Current.Name
                                Case "Text"
                                    objLabel.Text = objIterator_D.Current.Value
                                Case "Original"
                                    objLabel.OriginalTextCase = objIterator_D.Current.Value
                                Case "State"
                                    objLabel.Blank = GetBooleanFromString(objIterator_D.Current.Value)
                            End Select
                        End While
                    End While
                End While
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

#Region "Saving Methods"

    ''' <summary>
    ''' Writes the settings, then, unless blnSaveSettingsOnly is set, the boxes, the word list, its
    ''' path and the active words, in the element names LoadActivitySettings and GetActivityData read.
    ''' </summary>
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim intCell As Integer
            Dim intLabel As Integer

            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each objProperty As PropertyInfo In Me.GetType.GetProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                ' The groups write their own nested Name, Type and Value elements.
                Select Case objProperty.PropertyType.Name
                    Case "Font", "Color"
                    Case "CMagicSquareProperties"
                        SaveProperties(objXMLTextWriter, General)
                    Case "CCluesPropertiesC"
                        SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            If blnSaveSettingsOnly Then
                Exit Sub
            End If

            objXMLTextWriter.WriteStartElement("ActivityData")
            intCell = 0
            For Each objCell As CCell In ActivityDataTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & CStr(intCell))
                intCell += 1
                intLabel = 0
                For Each objLabel As CLabel In objCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & CStr(intLabel))
                    objXMLTextWriter.WriteElementString("Text", objLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intLabel += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordList")
            For Each objWordItem As CWordItem In WordList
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
            For Each objWordItem As CWordItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWordItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objWordItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' A full disk is passed on to the caller, which tells the user.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

#Region "Printing"

    ''' <summary>
    ''' Draws the word bank and clues of the page and, on the first page, the square. The clue
    ''' numbers in the boxes are answers and appear only on the answer key. Positions and font sizes
    ''' are scaled by sngZoom before the offsets are subtracted.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, _
                              ByVal objGraphics As Graphics, _
                              ByVal intLeftOffSet As Integer, _
                              ByVal intTopOffSet As Integer, _
                              ByVal sngZoom As Single, _
                              ByVal objStringFormat As StringFormat)
        Try
            Dim objFont As Font
            Dim objBrush As SolidBrush
            Dim objPen As Pen
            Dim sngX, sngY As Single

            ' Without a square the word bank and clues of an earlier square are not drawn either.
            If ActivityDataTable.Cells.Count = 0 Then Exit Sub
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            If intPageNumber <> 0 Then Exit Sub
            CatchFontError()
            For Each objCell As CCell In ActivityDataTable.Cells
                objPen = New Pen(objCell.Borders.Color, objCell.Borders.Width * sngZoom)
                objGraphics.DrawRectangle(objPen, objCell.Left * sngZoom - intLeftOffSet, objCell.Top * sngZoom - intTopOffSet, _
                                          objCell.Width * sngZoom, objCell.Height * sngZoom)
                objPen.Dispose()
                For Each objLabel As CLabel In objCell.Labels
                    If Not objLabel.Answer Or MGlobalVariables.Global.ShowAnswers Then
                        sngX = objLabel.Left * sngZoom - intLeftOffSet
                        sngY = objLabel.Top * sngZoom - intTopOffSet
                        objFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                        objBrush = New SolidBrush(objLabel.FontColor)
                        objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                        objStringFormat.Alignment = objLabel.Format.Alignment
                        If objLabel.DrawInRectangle Then
                            objGraphics.DrawString(objLabel.Text, objFont, objBrush, _
                                New RectangleF(sngX, sngY, objLabel.Width * sngZoom, objLabel.Height * sngZoom), objStringFormat)
                        Else
                            objGraphics.DrawString(objLabel.Text, objFont, objBrush, sngX, sngY, objStringFormat)
                        End If
                        objFont.Dispose()
                        objBrush.Dispose()
                    End If
                Next
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

End Class
