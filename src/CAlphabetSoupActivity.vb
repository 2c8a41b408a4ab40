Imports System.Xml
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports PropGridX
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml.XPath

<TypeConverter(GetType(PropertiesDeluxeTypeConverter))> Public Class CAlphabetSoupActivity
    Inherits CWordListActivity
    ''' <summary>
    ''' Module name passed to MExceptionHandler with every caught exception, so reports name this
    ''' class.
    ''' </summary>
    Private m_strModuleName As String = "CAlphabetSoupActivity"
    ''' <summary>
    ''' One cell per working word, each holding the labels "number", "question" and "answer" in that
    ''' order plus one line; filled by BuildActivityDataTable and then by GenerateActivityData or
    ''' GetActivityData, and read by ActivityLayout and the save code.
    ''' </summary>
    Private ActivityDataTable As New CTable
    ''' <summary>
    ''' One table per page that carries activity rows; table i belongs to page i, which AddClues,
    ''' AddWordBank and Draw rely on when they look a page's table up by page number.
    ''' </summary>
    Private ActivityPageTables As New CTableCollection
    ''' <summary>
    ''' Each item keeps the original word and clue plus, after GenerateActivityData, the padded
    ''' letter row in ModifiedWord; it is saved under ActiveWordList and handed to the clues
    ''' builder.
    ''' </summary>
    Private ActiveWordList As New CWordList 'Used to contain the word list actually laid out on the activity page
    ''' <summary>
    ''' Built during layout by AddClues and AddWordBank; Draw paints both for every page number
    ''' before it looks at the activity rows.
    ''' </summary>
    Public MyClues As New CClues
    Public MyWordBank As New CWordBank
    ''' <summary>
    ''' Shared by all instances and only ever incremented in the constructor, so the default title
    ''' number counts activities constructed in this process, not activities currently open.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0
    ''' <summary>
    ''' Property groups appear in the grid in PropertyOrder sequence; the constructor subscribes to
    ''' events on the instances created by these field initialisers.
    ''' </summary>
    <PropertyOrderAttribute(0), PropGridX.DisplayNameAttribute("General")> Public Property General() As CAlphabetSoupProperties
        Get
            Return _general
        End Get
        Set(ByVal value As CAlphabetSoupProperties)
            _general = value
        End Set
    End Property
    Private _general As New CAlphabetSoupProperties()
    <PropertyOrderAttribute(1), PropGridX.DisplayNameAttribute("Bad Word Checker")> Public Property BadWordChecker() As CBadWordCheckProperties
        Get
            Return _badWordChecker
        End Get
        Set(ByVal value As CBadWordCheckProperties)
            _badWordChecker = value
        End Set
    End Property
    Private _badWordChecker As New CBadWordCheckProperties()
    <PropertyOrderAttribute(2), PropGridX.DisplayNameAttribute("Clues")> Public Property Clues() As CCluesPropertiesA
        Get
            Return _clues
        End Get
        Set(ByVal value As CCluesPropertiesA)
            _clues = value
        End Set
    End Property
    Private _clues As New CCluesPropertiesA()
    <PropertyOrderAttribute(3), PropGridX.DisplayNameAttribute("Word Bank")> Public Property WordBank() As CWordBankPropertiesA
        Get
            Return _wordbank
        End Get
        Set(ByVal value As CWordBankPropertiesA)
            _wordbank = value
        End Set
    End Property
    Private _wordbank As New CWordBankPropertiesA()
    <PropertyOrderAttribute(4), PropGridX.DisplayNameAttribute("Grid Lines")> Public Property GridLines() As CGridLineProperties
        Get
            Return _gridLines
        End Get
        Set(ByVal value As CGridLineProperties)
            _gridLines = value
        End Set
    End Property
    Private _gridLines As New CGridLineProperties()

    Public Sub New()
        'Constructor
        Try
            ' Counted before any Initiate builds the title, so the first activity is numbered 1.
            ActivityCount = ActivityCount + 1
            ActivityName = "Alphabet Soup"
            ' Selecting this object places its five property groups in the grid.
            Display.PropertyGrid.SelectedObject = Me
            ' Change events from each property group route to DocumentRefresh or DocumentGenerate
            ' of this activity; the word bank border is a nested group inside WordBank and needs
            ' its own subscriptions, and the bad word group raises CheckBadWords instead.
            AddHandler Me.General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.GridLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.GridLines.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.Clues.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.Clues.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.WordBank.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.WordBank.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.WordBank.WBBorder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Me.WordBank.WBBorder.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Me.BadWordChecker.CheckBadWords, AddressOf CheckBadWords
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
#Region "Public functions"
    Public Overrides Sub Initiate()
        'Sets up the activity when it is first selected
        Try
            ' Defaults file: the lowercased activity name plus ".xml" in the application data
            ' folder; InitiateFromWizard and GetActivityData build the same path.
            Dim strActivitySettings As String = Workspace.ApplicationDataFolder & "\" & Me.ActivityName.ToLower & ".xml"
            ' The title uses the shared counter, for example "Alphabet Soup 3"; the load that
            ' follows passes True, so only property values are taken from the defaults file and
            ' its word lists are skipped.
            Me.ActivityTitle = ActivityName & " " & ActivityCount
            'Load activity settings
            If File.Exists(strActivitySettings) Then LoadActivitySettings(strActivitySettings, True)
            GetNewQuotation()
            'Any page settings specific to a paricular activity
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        'Sets up the activity when it is being opened from a file
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = System.IO.Path.GetFileName(strFilePath)
            ' Passing False loads the saved word list, list file path and active word list as well
            ' as the settings, which the word list views shown next depend on.
            LoadActivitySettings(strFilePath, False)
            'Any page settings specific to a particular activity 
            GetPrintSettings()
            ShowWordLists()
            ' ShowWordList is called only on this path, after the file's lists are in place.
            ShowWordList()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        'Sets up the activity when it is being opened from the wizard
        Try
            Dim strActivitySettings As String = String.Empty
            ' The load below passes False, so unlike Initiate the word lists stored in the
            ' defaults file are also appended to WordList.
            strActivitySettings = Workspace.ApplicationDataFolder & "\" & Me.ActivityName.ToLower & ".xml"
            'Load activity settings
            If File.Exists(strActivitySettings) Then LoadActivitySettings(strActivitySettings, False)

            'Turn Autoupdate off before updating the word list
            Me.ActivityTitle = ActivityName & " " & ActivityCount
            ' LoadingProperties is set around the header title change in the same way
            ' LoadActivitySettings sets it around its bulk assignments, and cleared straight
            ' after.
            LoadingProperties = True
            Me.Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False
            'Wordlist
            GetNewQuotation()
            'Any page settings specific to a paricular activity
            GetPrintSettings()
            ShowWordLists()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub SelectDataFile(name As String)
        ' Passes the choice straight to the display; no activity state changes here.
        Display.SelectDataFile(name)

    End Sub
    Public Overrides Sub GenerateNew()
        'Create a new worksheet
        Try
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Adds a page with no activity rows; no word data is built here, so DrawPage shows an
            ' empty page at the saved zoom.
            AddNewPage()
            PropertyGridLayout(Display.PropertyGrid)
            Zoom = Workspace.AppSettings.Zoom
            DrawPage()
            Workspace.MenuUpdate()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Runs whether or not a step threw, so the cursor is reset in every case.
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Public Overrides Sub GenerateFromFile()
        'Create a worksheet from the command line
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' The bar runs from 1 to 10: with words, the nine increments below land exactly on 10;
            ' without words the three layout steps are skipped and it stops at 7 before the
            ' explicit jump to 10.
            With Workspace.MyProgressBar
                .Minimum = 1
                .Maximum = 10
                .Value = 1
            End With
            Zoom = Workspace.AppSettings.Zoom
            IncrementProgressBar(1)
            PropertyGridLayout(Display.PropertyGrid)
            AddNewPage()
            IncrementProgressBar(1)
            IncrementProgressBar(1)

            ' Fills WorkingWordList; its count decides whether any layout happens and sets how
            ' many cells are built.
            GetWorkingWordList()
            IncrementProgressBar(1)
            'Only do activity setup if there is any data to work with.
            If WorkingWordList.Count > 0 Then
                BuildActivityDataTable()
                IncrementProgressBar(1)
                ' Unlike Generate, the cell texts come from the ActivityData section of the saved
                ' file, so the letter rows reappear exactly as saved instead of being randomised
                ' again; BuildActivityDataTable must run first because GetActivityData looks cells
                ' up by index.
                GetActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            DrawPage()
            IncrementProgressBar(1)
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            ' Shows the full bar for 200 ms, then clears it.
            With Workspace.MyProgressBar
                .Value = 10
                Workspace.Update()
                Pause(200)
                .Value = 0
                Workspace.Update()
            End With
            ' The check reads the laid-out page tables, so it must follow ActivityLayout.
            BadWordCheck()
            Display.ResumeLayout()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Public Overrides Sub Generate()
        'Create a worksheet
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            With Workspace.MyProgressBar
                .Minimum = 1
                .Maximum = 10
                .Value = 1
            End With
            ' Clearing first leaves exactly one page after AddNewPage, which ActivityLayout sizes
            ' its first table from and which keeps page indexes and table indexes aligned.
            Pages.Clear()
            IncrementProgressBar(1)
            AddNewPage()
            IncrementProgressBar(1)
            UpdateWordList()
            IncrementProgressBar(1)
            LoadWorkingWordList() 'Get the words actually being used on the page.
            IncrementProgressBar(1)
            'Only do activity setup if there is any data to work with.
            If WorkingWordList.Count > 0 Then
                ' BuildActivityDataTable must run before GenerateActivityData so each word has a
                ' cell to receive its number, letter row and answer.
                BuildActivityDataTable()
                IncrementProgressBar(1)
                ' Padding and the hidden letter's position are random on every call, so generating
                ' again gives different rows for the same words.
                GenerateActivityData()
                IncrementProgressBar(1)
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            DrawPage()
            IncrementProgressBar(1)
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            'Mark the activity as dirty because it has not yet been saved
            ActivityIsDirty = True
            With Workspace.MyProgressBar
                .Value = 10
                Workspace.Update()
                Pause(200)
                .Value = 0
                Workspace.Update()
            End With
            ' Runs after drawing, so any warning appears over the finished page.
            BadWordCheck()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Public Overrides Sub Refresh()
        ' Reruns the layout on the existing cells rather than building new ones; neither
        ' BuildActivityDataTable nor GenerateActivityData is called, so the letter rows stay the
        ' same while font, colour, grid, clue and word bank settings are reapplied. The bar runs
        ' from 1 to 5: four increments with words, three without.
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            With Workspace.MyProgressBar
                .Minimum = 1
                .Maximum = 5
                .Value = 1
            End With
            SetupDocument()
            IncrementProgressBar(1)
            If WorkingWordList.Count > 0 Then
                ActivityLayout()
                IncrementProgressBar(1)
            End If
            DrawPage()
            IncrementProgressBar(1)
            Workspace.MenuUpdate()
            IncrementProgressBar(1)
            'Mark the activity as dirty because it has not yet been saved
            ActivityIsDirty = True
            With Workspace.MyProgressBar
                .Value = 5
                Workspace.Update()
                Pause(200)
                .Value = 0
                Workspace.Update()
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region
#Region "Private Functions"
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            ' Adds to the shared bar and updates the workspace so the new value shows before the
            ' next step starts.
            With Workspace.MyProgressBar
                .Value += intIncrement
                Workspace.Update()
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
#End Region
#Region "Abstract functions"
    Public Overrides Function GetMaximumWords() As Integer
        'Returns the maximum number of words to be used in the activity
        Try
            ' The setting is stored as text; if it does not parse, the handler reports the error
            ' and the function falls through to return 0.
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    Public Overrides Function IsRandomized() As Boolean
        'Returns True if the words are to be randomized, False otherwise.
        Try
            ' Only the exact text "Yes" counts as true; any other value, including a different
            ' case, returns False.
            If General.Randomized = "Yes" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function
    Private Sub BuildActivityDataTable()
        ' builds the basic tables from which the activity layouts will be constructed
        Try
            Dim intCount As Integer = 0
            Dim objCell As CCell
            Dim lblLabel As CLabel
            Dim objLine As CLine
            ' Clearing first makes the cell count equal the working word count, which
            ' GenerateActivityData and the layout rely on; an empty list leaves the table empty.
            ActivityDataTable.Cells.Clear()
            Dim intItemCount As Integer = Me.WorkingWordList.Count
            For intCount = 0 To intItemCount - 1
                objCell = New CCell
                lblLabel = New CLabel
                ' Label order matters: index 0 is the number, 1 the letter row, 2 the answer;
                ' ActivityLayout reads Labels(0) for the number, and the save code and
                ' GetActivityData address labels by this index.
                objCell.Labels.Add(lblLabel, "number")
                lblLabel = New CLabel
                objCell.Labels.Add(lblLabel, "question")
                lblLabel = New CLabel
                objCell.Labels.Add(lblLabel, "answer")
                objLine = New CLine
                objCell.Lines.Add(objLine)
                ActivityDataTable.Cells.Add(objCell)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns each data cell into a centred row of square letter cells, spreads the rows over as
    ''' many pages as needed, then adds clues and the word bank below the last rows. Two passes
    ''' share the same height arithmetic: the first adds a page table whenever the next row no
    ''' longer fits, the second walks the cells and moves to the next table at exactly the same
    ''' points. It needs at least one cell, because the row width comes from the first cell's letter
    ''' row and all rows are taken to be that length.
    ''' </summary>
    Private Sub ActivityLayout()
        Dim intCount As Integer = 0
        Dim sngTopMargin As Single = 0
        Dim sngPageRemainingHeight As Single = 0 'Remaining height available for the activity
        Dim intWordLength As Integer = 0
        Dim intLineLength As Integer = 0
        Dim objCapsule As CCapsule
        Dim objNewCell As CCell
        Dim objNewLabel As CLabel
        Dim objNewRow As CRow
        Dim tblActivityTable As CTable
        Dim tblNewPage As CTable
        Dim intAnswerStart As Integer
        Dim intAnswerEnd As Integer
        Dim strQuestion As String
        Dim strAnswer As String
        Dim sngNumberWidth As Single
        Dim sngLetterWidth As Single
        Dim sngLineWidth As Single
        Dim sngRowHeight As Single
        Dim intRowCount As Integer = 0
        Dim intPageCount As Integer = 0
        Try
            ' Clearing drops the tables of any earlier layout; the first table takes the first
            ' page's work area, so pages added later match table indexes 1, 2 and so on.
            ActivityPageTables.Clear() 'Initialize page tables collection
            tblActivityTable = New CTable 'Initialize a CTable for the current page
            tblActivityTable.Height = Pages(0).WorkArea.Height
            tblActivityTable.Width = Pages(0).WorkArea.Width
            tblActivityTable.Left = Pages(0).WorkArea.Left
            tblActivityTable.Top = Pages(0).WorkArea.Top
            ActivityPageTables.Add(tblActivityTable)
            'Determine half length of longest word (Used to determine where the answer lines needs to be drawn).
            intRowCount = ActivityDataTable.Cells.Count
            ' Letter rows all have 2L − 1 letters for a longest word of length L, so the line
            ' holds 2L slots counting the number column, and the integer half L is the label index
            ' of the middle letter. Example: a longest word of 5 gives rows of 9 letters,
            ' intLineLength 10 and intWordLength 5, so label 5 shows the row's fifth letter.
            intLineLength = (ActivityDataTable.Cells.Item(0).Labels("question").Text.Length) + 1
            intWordLength = (intLineLength) \ 2
            'Determine the cell width. SINGLE COLUMN ONLY
            sngNumberWidth = GetStringWidth("100.", General.MyActivityFont)
            sngLetterWidth = GetStringWidth("M", General.MyActivityFont) + 6
            ' Example: letter cells 20 wide, a number column 30 wide and 10 slots give 9 × 20 + 30
            ' = 210. If that exceeds the work area, the row is clamped to it and the letter cells
            ' shrink to share what is left after the number column.
            sngLineWidth = CType(intLineLength - 1, Single) * sngLetterWidth + sngNumberWidth
            If sngLineWidth > Pages(0).WorkArea.Width Then
                sngLineWidth = Pages(0).WorkArea.Width
                sngLetterWidth = (sngLineWidth - sngNumberWidth) / CType(intLineLength - 1, Single)
            End If
            ' Cells are square: the row height equals the letter width, so shrinking the cells for
            ' a long word also shortens the rows and fits more per page.
            sngRowHeight = sngLetterWidth
            sngPageRemainingHeight = ActivityPageTables.Item(0).Height
            ' This first pass only decides page breaks; AddNewPage returns the new page's area,
            ' which gives the size and place of the next table.
            For intCount = 0 To intRowCount - 1
                If sngPageRemainingHeight < sngRowHeight Then
                    'Add a new tablerectangle
                    tblNewPage = AddNewPage()
                    tblActivityTable = New CTable
                    tblActivityTable.Height = tblNewPage.Height
                    tblActivityTable.Width = tblNewPage.Width
                    tblActivityTable.Left = tblNewPage.Left
                    tblActivityTable.Top = tblNewPage.Top
                    ActivityPageTables.Add(tblActivityTable)
                    sngPageRemainingHeight = tblActivityTable.Height
                End If 'Add a new tablerectangle

                ' A row goes on a new page whenever less than a full row height remains on the
                ' current one.
                sngPageRemainingHeight -= sngRowHeight
            Next
            ' The second pass restarts from the first table with the same row height, so it meets
            ' the breaks the first pass created; changing either check alone would index past the
            ' tables or leave tables empty.
            intPageCount = 0
            tblActivityTable = ActivityPageTables.Item(intPageCount)
            sngTopMargin = tblActivityTable.Top
            sngPageRemainingHeight = tblActivityTable.Height
            For Each objNewCell In ActivityDataTable.Cells
                If sngPageRemainingHeight < sngRowHeight Then
                    intPageCount += 1
                    tblActivityTable = ActivityPageTables.Item(intPageCount)
                    sngTopMargin = tblActivityTable.Top
                    sngPageRemainingHeight = tblActivityTable.Height
                End If
                'Initialize row
                objNewRow = New CRow
                objNewRow.Top = sngTopMargin
                objNewRow.Height = sngRowHeight
                objNewRow.Width = sngLineWidth
                ' Centres the row horizontally in its page table.
                objNewRow.Left = tblActivityTable.Left + tblActivityTable.Width / 2 - objNewRow.Width / 2
                'Initialize cell
                Dim chars() As Char = objNewCell.Labels("question").Text.ToCharArray
                Dim charsToRemove() As Char = {"-"c, "'"c, "."c, ","c, "’"c, " "c}
                ' Punctuation and spaces are removed with the same characters GenerateActivityData
                ' strips before padding, so the cleaned answer matches the run of letters actually
                ' in the row.
                strAnswer = objNewCell.Labels("answer").Text.Trim
                While strAnswer.IndexOfAny(charsToRemove) >= 0
                    strAnswer = strAnswer.Remove(strAnswer.IndexOfAny(charsToRemove), 1)
                End While
                strQuestion = objNewCell.Labels("question").Text
                ' The word always covers the middle column, so the search starts at the first
                ' position from which it can reach that column, past padding further left.
                intAnswerStart = strQuestion.IndexOf(strAnswer, If(strAnswer = String.Empty, 0, Math.Max(0, intWordLength - strAnswer.Length)))
                ' Example with a longest word of 5 and "CAT" placed with its second letter in the
                ' middle: the row is 3 pad letters, CAT, 3 pad letters; the search starts at 2,
                ' finds CAT at 3 and gives an end of 6, so the capsule runs from label 4 to label
                ' 6. An empty answer gives start and end 0, and no capsule is added for that row.
                intAnswerEnd = intAnswerStart + strAnswer.Length
                For intCount = 0 To intLineLength - 1
                    ' Label 0 takes the cell's number text and the narrower number width; the
                    ' letters follow it.
                    If intCount = 0 Then
                        objNewLabel = New CLabel
                        objNewLabel.Top = objNewRow.Top
                        objNewLabel.Width = sngNumberWidth
                        objNewLabel.Height = objNewRow.Height
                        objNewLabel.Left = objNewRow.Left
                        objNewLabel.Text = objNewCell.Labels(0).Text
                        objNewLabel.FontColor = General.MyActivityTextColor
                        objNewLabel.DrawInRectangle = True
                        objNewLabel.Format.Alignment = StringAlignment.Center
                        objNewLabel.Format.LineAlignment = StringAlignment.Center
                        objNewLabel.Font = General.MyActivityFont
                        objNewRow.Labels.Add(objNewLabel)
                    Else
                        ' All the following labels the letters
                        objNewLabel = New CLabel
                        objNewLabel.Top = objNewRow.Top
                        objNewLabel.Width = sngLetterWidth
                        objNewLabel.Height = objNewRow.Height
                        ' Each letter label starts where the previous label ends, so cells sit
                        ' edge to edge from the number column rightwards.
                        objNewLabel.Left = objNewRow.Labels(intCount - 1).Left + objNewRow.Labels(intCount - 1).Width
                        objNewLabel.Text = chars(intCount - 1).ToString
                        ' GetTextCase applies the activity's case setting to each letter shown;
                        ' the answer search above ran on the text before this change.
                        objNewLabel.Text = GetTextCase(objNewLabel.Text, General.ActivityTextCase)
                        ' Only the middle column is flagged as an answer; Draw hides the text of
                        ' flagged labels when answers are off, so that column shows as empty
                        ' bordered cells.
                        If intCount = intWordLength Then
                            objNewLabel.FontColor = General.MyAnswerColor
                            objNewLabel.Answer = True
                        Else
                            objNewLabel.FontColor = General.MyActivityTextColor
                        End If
                        objNewLabel.Borders.Color = GridLines.MyGridlineColor
                        objNewLabel.Borders.Visible = True
                        objNewLabel.Borders.Bottom = True
                        objNewLabel.Borders.Top = True
                        objNewLabel.Borders.Left = True
                        objNewLabel.Borders.Right = True
                        objNewLabel.Borders.Width = GridLines.GridLineWidth
                        objNewLabel.DrawInRectangle = True
                        objNewLabel.Format.Alignment = StringAlignment.Center
                        objNewLabel.Format.LineAlignment = StringAlignment.Center
                        objNewLabel.Font = General.MyActivityFont
                        ' Capsule ends are cell centres in page units, scaled by zoom only when
                        ' drawn; the first letter of the word sets X1 and Y1.
                        If intCount = intAnswerStart + 1 Then ' Starting letter of the word
                            objNewLabel.Tag1 = "StartWord"
                            objCapsule = New CCapsule
                            objCapsule.X1 = objNewLabel.Left + objNewLabel.Width / 2
                            objCapsule.Y1 = objNewLabel.Top + objNewLabel.Height / 2
                            objCapsule.CellWidth = objNewLabel.Width
                            objCapsule.Direction = CapsuleDirection.Left
                            objCapsule.Visible = True
                            objCapsule.Color = General.MyAnswerLineColor
                            objCapsule.LineWidth = General.AnswerLineWidth
                            objCapsule.Style = General.AnswerStyle
                        End If
                        ' intAnswerEnd equals the label index of the word's last letter, so the
                        ' capsule is completed and added to the page table on that cell, using the
                        ' capsule begun earlier in the same row.
                        If intCount = intAnswerEnd Then
                            objCapsule.X2 = objNewLabel.Left + objNewLabel.Width / 2
                            objCapsule.Y2 = objNewLabel.Top + objNewLabel.Height / 2
                            tblActivityTable.Capsules.Add(objCapsule)
                        End If
                        objNewRow.Labels.Add(objNewLabel)
                    End If
                Next
                tblActivityTable.Rows.Add(objNewRow)
                ' ActualHeight grows by one row height per row placed; AddClues and AddWordBank
                ' use it to find the free space below the rows.
                sngTopMargin = objNewRow.Top + sngRowHeight
                tblActivityTable.ActualHeight += sngRowHeight
                sngPageRemainingHeight -= sngRowHeight
            Next
            'Add the cluest to the page if required and wordbank if required
            If Clues.CluesVisible = "Yes" Then
                ' The Visible flags are set on every layout, and clues are placed before the word
                ' bank; AddWordBank reads MyClues.Visible to decide whether to stack below the
                ' clues or below the rows.
                MyClues.Visible = True
                AddClues() 'First add clues
            Else
                MyClues.Visible = False
            End If
            If WordBank.WordBankVisible = "Yes" Then
                MyWordBank.Visible = True
                AddWordBank()
            Else
                MyWordBank.Visible = False
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Private Sub AddClues()
        Try
            Dim intPageCount As Integer = 0
            Dim sngCluesLeft As Single = 0
            Dim sngCluesWidth As Single = 0
            Dim sngCluesHeight As Single = 0
            Dim sngCluesTop As Single = 0
            Dim tblTable As CTable
            ' Clues go on the last page; its table in ActivityPageTables has the same index, so
            ' the clue area starts right under the last row and takes the rest of that page.
            ' Example: a 700-high work area with 420 used by rows gives the clues a top 420 below
            ' the area's top and 280 of height.
            intPageCount = Me.Pages.Count - 1
            tblTable = Pages(intPageCount).WorkArea
            sngCluesLeft = tblTable.Left
            sngCluesWidth = tblTable.Width
            sngCluesTop = tblTable.Top + ActivityPageTables.Item(intPageCount).ActualHeight
            sngCluesHeight = tblTable.Height - ActivityPageTables.Item(intPageCount).ActualHeight
            'Add the Crucial details to myClue
            MyClues.Build(Me, Me.ActiveWordList, True, Clues.MyCluesFont, Clues.MyCluesColor, sngCluesWidth, sngCluesLeft, sngCluesTop, sngCluesHeight, intPageCount)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Private Sub AddWordBank()
        Try
            Dim intPageCount As Integer = 0
            Dim sngLeft As Single = 0 'Page left
            Dim sngWidth As Single = 0 'Page width
            Dim sngTop As Single = 0   'Word bank top
            Dim sngRequiredHeight As Single = 0
            Dim sngAvailableHeight As Single = 0
            Dim sngHeightUsed As Single = 0
            Dim sngHeight As Single = 0 'Page height
            Dim tblTable As CTable
            intPageCount = Me.Pages.Count - 1
            tblTable = Pages(intPageCount).WorkArea
            sngLeft = tblTable.Left
            sngWidth = tblTable.Width
            ' The column count is stored as text and parsed here and again in the Build call; a
            ' non-numeric value throws, and the handler runs before the word bank is built.
            sngRequiredHeight = MyWordBank.GetRequiredSpace(tblTable.Width, Me.WorkingWordList, WordBank.WordBankTextCase, WordBank.MyWordBankFont, Integer.Parse(WordBank.WordBankColumns))
            sngHeight = tblTable.Height
            'Check if clues have been added if so add to the word bank top
            Dim intPageRemainingHeight As Single = 0
            ' intPageRemainingHeight gathers the height already used on the last page. With clues
            ' shown it is the last clue table's ActualHeight plus 20, plus the activity rows and
            ' 10 only when there are as many page tables as pages; the bank then starts 10 below
            ' the last clue table.
            If MyClues.Visible = True Then
                If Me.ActivityPageTables.Count = Me.Pages.Count Then
                    intPageRemainingHeight = Me.ActivityPageTables.Item(Me.ActivityPageTables.Count - 1).ActualHeight + 10
                End If
                intPageRemainingHeight += MyClues.Tables.Item(MyClues.Tables.Count - 1).ActualHeight + 20
                sngTop = MyClues.Tables.Item(MyClues.Tables.Count - 1).Top + MyClues.Tables.Item(MyClues.Tables.Count - 1).ActualHeight + 10
            Else
                ' Without clues the bank sits below the rows: used height is the rows plus 10, and
                ' the top adds another 10. Example: rows 400 high on a 700-high page leave 700 −
                ' 410 = 290 available, with the bank starting 420 below the table's top.
                intPageRemainingHeight = Me.ActivityPageTables.Item(Me.ActivityPageTables.Count - 1).ActualHeight + 10
                sngTop = Me.ActivityPageTables.Item(Me.ActivityPageTables.Count - 1).Top + intPageRemainingHeight + 10
            End If
            sngAvailableHeight = sngHeight - intPageRemainingHeight
            ' When the bank needs more than is left, it moves to a fresh page 10 below that page's
            ' top, and intPageCount follows so the bank is drawn on the new page.
            If sngRequiredHeight > sngAvailableHeight Then
                tblTable = AddNewPage()
                intPageCount = Me.Pages.Count - 1
                sngTop = tblTable.Top + 10
            End If
            MyWordBank.Build(sngLeft, sngWidth, sngTop, WorkingWordList, intPageCount, WordBank.WBBorder.MyWordBankBorderColor, WordBank.WBBorder.WordBankBorderWidth, WordBank.WBBorder.WordBankBorderVisible, WordBank.WordBankTextCase, WordBank.WordBankWordOrder, WordBank.MyWordBankFont, Integer.Parse(WordBank.WordBankColumns), WordBank.MyWordBankColor, WordBank.WordBankNumbered)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub GenerateActivityData()
        'Loads the data from the commonwordlist into the activity tables
        Try
            Dim intCount As Integer = 0
            Dim intCountRow As Integer = 0
            Dim objRandomGenerator As CRandomGenerator = New CRandomGenerator()
            Dim newCollection As CDataCollection = New CDataCollection()
            Dim strWord As String
            Dim objWordItem As CWordItem
            ' ActiveWordList is rebuilt from new items holding each working word and clue, so the
            ' padded rows written to ModifiedWord stay off the working list items.
            ActiveWordList.Clear()
            For intCount = 0 To WorkingWordList.Count - 1
                objWordItem = New CWordItem()
                objWordItem.Word = WorkingWordList.Item(intCount).Word
                objWordItem.Clue = WorkingWordList.Item(intCount).Clue
                ActiveWordList.Add(objWordItem)
            Next
            'First remove all non alpha charactors from the word as these need to remain in the capsule
            Dim chars() As Char = {"-"c, "'"c, "."c, ","c, "’"c, " "c}
            For intCount = 0 To ActiveWordList.Count - 1
                strWord = ActiveWordList.Item(intCount).Word
                While strWord.IndexOfAny(chars) >= 0
                    strWord = strWord.Remove(strWord.IndexOfAny(chars), 1)
                End While
                ActiveWordList.Item(intCount).ModifiedWord = strWord
            Next
            'Determine the maximum word length.
            Dim strScript As String
            Dim strOrg As String
            ' Pad letters come from the language script setting; doubling it doubles the length of
            ' the position arrays below, which bounds how many pad letters one side can have.
            strScript = MStart.Workspace.AppSettings.LangScript
            strScript = strScript & strScript
            Dim intLongestWord As Integer = 0
            ' L is measured on Word, punctuation included, so a hyphenated word can widen every
            ' row beyond its stripped length.
            For intCount = 0 To ActiveWordList.Count - 1
                strWord = ActiveWordList.Item(intCount).Word
                If strWord.Length > intLongestWord Then intLongestWord = strWord.Length
            Next
            ' The row length is 2L − 1, so intHalfWord is 2L − 1 and intAverageWord is L, the
            ' 1-based middle position. Example: L = 5 gives 9 letters per row and a middle at
            ' position 5.
            Dim intPageLength As Integer = intLongestWord * 2 - 1 'Number of characters on each page
            Dim intHalfWord As Integer
            If intPageLength Mod 2 = 0 Then
                intHalfWord = intPageLength + 1
            Else
                intHalfWord = intPageLength
            End If
            Dim intAverageWord As Integer = intHalfWord \ 2 + 1
            Dim intCharactersRequired As Integer = 0
            Dim intCharacterCount As Integer = 0
            Dim intRight As Integer = 0
            Dim intLength As Integer = 0
            Dim intLeft As Integer = 0
            Dim intWordLength As Integer = 0
            Dim intMidWord As Integer = 0
            Dim intMiddleWord As Integer = 0
            Dim strLeftPad As String = String.Empty
            Dim intRightLength As Integer = 0
            Dim strRightPad As String = String.Empty
            For intCount = 0 To ActiveWordList.Count - 1
                strWord = ActiveWordList.Item(intCount).ModifiedWord
                intWordLength = strWord.Length
                ' intLeft is a random index into the stripped word, 0 to n − 1 because Rnd is
                ' below 1; that letter lands in the middle column. The left pad then has L −
                ' intLeft − 1 letters and the right pad L − 1 − intRight, so every row totals 2L −
                ' 1.
                intLeft = CInt(Int(intWordLength * Rnd()))
                intRight = intWordLength - intLeft - 1
                intMidWord = intAverageWord - intLeft - 1
                ' Example: L = 5 and "CAT" with intLeft 1 give intRight 1, a left pad of 3 and a
                ' right pad of 3, so the row is 3 + 3 + 3 = 9 letters with A in the middle.
                intRightLength = intHalfWord - intAverageWord - intRight
                Dim intLeftPositions(strScript.Length - 1) As Integer
                ' Each pad letter is the script character at the index held in the matching array
                ' slot, one slot per pad letter, so the values RandomNumbers writes must be valid
                ' indexes into the doubled script.
                Call objRandomGenerator.RandomNumbers(intLeftPositions)
                strLeftPad = String.Empty
                For intCharacterCount = 0 To intMidWord - 1
                    strLeftPad = strLeftPad & strScript.Substring(intLeftPositions(intCharacterCount), 1)
                Next
                Dim intStringLength As Integer = strScript.Length
                Dim intRightPositions As Integer() = New Integer(intStringLength - 1) {}
                ' The right pad reads its own array, so its letters are picked separately from the
                ' left pad's.
                objRandomGenerator.RandomNumbers(intRightPositions)
                strRightPad = String.Empty
                For intCharacterCount = 0 To intRightLength - 1
                    strRightPad = strRightPad & strScript.Substring(intRightPositions(intCharacterCount), 1)
                Next
                strOrg = strLeftPad & strWord & strRightPad
                ActiveWordList.Item(intCount).ModifiedWord = strOrg
            Next
            intCount = 0
            ' Cells and active words share one order; the number label gets "1.", "2." and so on,
            ' the question label the padded row, and the answer label the original word.
            For Each objCell As CCell In ActivityDataTable.Cells
                objCell.Labels("number").Text = (intCount + 1).ToString & "."
                strOrg = ActiveWordList.Item(intCount).ModifiedWord
                objCell.Labels("question").Text = ActiveWordList.Item(intCount).ModifiedWord
                objCell.Labels("question").OriginalTextCase = ActiveWordList.Item(intCount).ModifiedWord
                objCell.Labels("answer").Text = ActiveWordList.Item(intCount).Word
                objCell.Labels("answer").OriginalTextCase = ActiveWordList.Item(intCount).Word
                intCount += 1
                ' Stops once every active word has been placed, in case the table holds more cells
                ' than words.
                If intCount = ActiveWordList.Count Then Exit For
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub BadWordCheck()
        Try
            ' Only the exact value "No" skips the check; any other value runs it.
            If BadWordChecker.BadWordCheck = "No" Then Exit Sub
            Dim strBadWord As String = String.Empty
            Dim intBadWordCount As Integer = 0
            Dim intLetterCount As Integer = 0
            For Each itm As CWordItem In MStart.Workspace.AppSettings.BadWordList
                intLetterCount = 0
                If itm.Word.Trim = String.Empty Then
                    Continue For
                Else
                    ' Each non-blank entry of the application bad word list goes through
                    ' SimpleCrypt, and the result is used directly as a case-insensitive regular
                    ' expression, so any pattern characters in it keep their meaning.
                    strBadWord = SimpleCrypt(itm.Word)
                End If
                ' Rows: each row's label texts are joined, number label included (for example "3."
                ' followed by the nine letters), and tested forwards and reversed; each direction
                ' that matches adds one, however many times the word occurs in it.
                For Each objTable As CTable In Me.ActivityPageTables
                    For Each row As CRow In objTable.Rows
                        Dim strLine As String = String.Empty
                        For Each lbl As CLabel In row.Labels
                            strLine += lbl.Text
                            intLetterCount += 1
                        Next
                        If strLine.Trim <> String.Empty Then
                            If System.Text.RegularExpressions.Regex.IsMatch(strLine, strBadWord, System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then
                                intBadWordCount += 1
                            End If
                            strLine = MUtilities.ReverseString(strLine)
                            If System.Text.RegularExpressions.Regex.IsMatch(strLine, strBadWord, System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then
                                intBadWordCount += 1
                            End If
                        End If
                    Next
                Next
            Next
            Dim strMessageText As String
            For Each itm As CWordItem In MStart.Workspace.AppSettings.BadWordList
                intLetterCount = 0
                If itm.Word.Trim = String.Empty Then
                    Continue For
                Else
                    strBadWord = SimpleCrypt(itm.Word)
                End If
                For Each objTable As CTable In Me.ActivityPageTables
                    Dim intLabelCount As Integer
                    ' Columns: the first row's label count gives the column count, which holds
                    ' because all rows of one layout have the same length; label i of every row on
                    ' the page is joined top to bottom and tested both ways, column 0 being the
                    ' numbers.
                    For intLabelCount = 0 To objTable.Rows.Item(0).Labels.Count - 1
                        Dim strLine As String = String.Empty
                        Dim objLabel As CLabel
                        For Each row As CRow In objTable.Rows
                            objLabel = row.Labels(intLabelCount)
                            strLine += objLabel.Text
                        Next
                        If strLine.Trim <> String.Empty Then
                            If System.Text.RegularExpressions.Regex.IsMatch(strLine, strBadWord, System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then
                                intBadWordCount += 1
                            End If
                            strLine = MUtilities.ReverseString(strLine)
                            If System.Text.RegularExpressions.Regex.IsMatch(strLine, strBadWord, System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then
                                intBadWordCount += 1
                            End If
                        End If
                    Next
                Next
            Next
            ' The total counts matches over all bad words, rows, columns and both directions, and
            ' the message shows it with singular or plural wording.
            If intBadWordCount > 0 Then
                If intBadWordCount = 1 Then
                    strMessageText = " bad word found in activity. Generate" & vbCrLf & "again to remove the bad word. Also check that the bad" & vbCrLf & "word is not part of any of your list words either forward " & vbCrLf & "or reverse."
                Else
                    strMessageText = " bad words found in activity. Generate" & vbCrLf & "again to remove the bad words. Also check that the bad" & vbCrLf & "words are not parts of any of your list words either forward " & vbCrLf & "or reverse."
                End If
                MessageBox.Show(CStr(intBadWordCount) & strMessageText, Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Dim colGeneral As CDataCollection
        Dim colListFilePath As CDataCollection
        Dim colWordBankItems As CDataCollection
        Dim objWordItem As CWordItem
        Dim objXPathDoc As XPathDocument
        Dim objXPathNav As XPathNavigator
        Dim objXPNI1 As XPathNodeIterator
        Dim objXPNI2 As XPathNodeIterator
        Dim objXPNI3 As XPathNodeIterator
        Dim objXPNI4 As XPathNodeIterator
        Dim objXPNI5 As XPathNodeIterator
        Try
            ' The base class loads the shared settings first; this method then reads the sections
            ' this activity writes in SaveSpecificProperties.
            LoadCommonActivitySettings(strFilePath)
            colListFilePath = New CDataCollection
            colWordBankItems = New CDataCollection
            colGeneral = New CDataCollection
            Dim objGeneral As CDataItem
            'Load the activity word list
            Dim strTempFilePath As String
            Dim strName As String
            Dim strActiveWordList As String
            Dim strGroup As String
            Dim strTempGroup As String
            Try
                ' DTDs are refused and no resolver is given, so external entities are not fetched;
                ' a file that fails to parse ends this method quietly after the common settings
                ' have already been applied.
                Using objReader As XmlReader = XmlReader.Create(strFilePath, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing})
                    objXPathDoc = New XPathDocument(objReader)
                End Using
            Catch ex As Exception
                Return 'Return if there is an error reading the file.
            End Try
            objXPathNav = objXPathDoc.CreateNavigator
            ' Elements are matched in the "Schoolhouse Technologies" namespace. Name/Type/Value triples are
            ' collected up to three levels deep, to cover the nested property groups.
            objXPNI1 = objXPathNav.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            objXPNI1.MoveNext()
            ' Inside each Property, Name starts a new item, Type fills ItemB, and Value fills
            ' ItemC and adds the item, so the elements must come in that order and a Name without
            ' a Value is dropped; the same rule applies at both deeper levels, gathering every
            ' triple into one flat list.
            objXPNI2 = objXPNI1.Current.SelectChildren(XPathNodeType.Element)
            Do While objXPNI2.MoveNext
                objXPNI3 = objXPNI2.Current.SelectChildren(XPathNodeType.Element)
                Do While objXPNI3.MoveNext
                    strTempGroup = objXPNI3.Current.Name
                    Select Case strTempGroup
                        Case "Name"
                            objGeneral = New CDataItem()
                            objGeneral.ItemA = objXPNI3.Current.Value
                        Case "Type"
                            objGeneral.ItemB = objXPNI3.Current.Value
                        Case "Value"
                            objGeneral.ItemC = objXPNI3.Current.Value
                            colGeneral.Add(objGeneral)
                    End Select
                    objXPNI4 = objXPNI3.Current.SelectChildren(XPathNodeType.Element)
                    Do While objXPNI4.MoveNext
                        strTempGroup = objXPNI4.Current.Name
                        Select Case strTempGroup
                            Case "Name"
                                objGeneral = New CDataItem()
                                objGeneral.ItemA = objXPNI4.Current.Value
                            Case "Type"
                                objGeneral.ItemB = objXPNI4.Current.Value
                            Case "Value"
                                objGeneral.ItemC = objXPNI4.Current.Value
                                colGeneral.Add(objGeneral)
                        End Select
                        objXPNI5 = objXPNI4.Current.SelectChildren(XPathNodeType.Element)
                        Do While objXPNI5.MoveNext
                            strTempGroup = objXPNI5.Current.Name
                            Select Case strTempGroup
                                Case "Name"
                                    objGeneral = New CDataItem()
                                    objGeneral.ItemA = objXPNI5.Current.Value
                                Case "Type"
                                    objGeneral.ItemB = objXPNI5.Current.Value
                                Case "Value"
                                    objGeneral.ItemC = objXPNI5.Current.Value
                                    colGeneral.Add(objGeneral)
                            End Select
                        Loop
                    Loop
                Loop
            Loop
            ' LoadingProperties stays set while values are assigned, and each assignment has its
            ' own empty handler, so a bad value leaves that property unchanged and the rest still
            ' load; names not listed below are ignored.
            LoadingProperties = True
            For Each objGeneral In colGeneral
                strName = objGeneral.ItemA
                Select Case strName
                    Case "ActivityTextColor"
                        Try
                            ' Colours and fonts pass through the short-string converters before
                            ' assignment; the other settings are assigned as the saved text.
                            General.ActivityTextColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "Randomized"
                        Try
                            General.Randomized = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineWidth"
                        Try
                            General.AnswerLineWidth = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerStyle"
                        Try
                            General.AnswerStyle = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "AnswerLineColor"
                        Try
                            General.AnswerLineColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try

                    Case "GridLineColor"
                        Try
                            GridLines.GridLineColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "GridLineWidth"
                        Try
                            GridLines.GridLineWidth = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "BadWordCheck"
                        Try
                            BadWordChecker.BadWordCheck = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesVisible"
                        Try
                            Clues.CluesVisible = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "CluesColor"
                        Try
                            Clues.CluesColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "CluesFont"
                        Try
                            Clues.CluesFont = MUtilities.GetShortFontString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankFont"
                        Try
                            WordBank.WordBankFont = MUtilities.GetShortFontString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankColor"
                        Try
                            WordBank.WordBankColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankVisible"
                        Try
                            WordBank.WordBankVisible = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankNumbered"
                        Try
                            WordBank.WordBankNumbered = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankTextCase"
                        Try
                            WordBank.WordBankTextCase = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankWordOrder"
                        Try
                            WordBank.WordBankWordOrder = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankColumns"
                        Try
                            WordBank.WordBankColumns = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderVisible"
                        Try
                            WordBank.WBBorder.WordBankBorderVisible = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderColor"
                        Try
                            WordBank.WBBorder.WordBankBorderColor = MUtilities.GetShortColorString(objGeneral.ItemC)
                        Catch ex As Exception
                        End Try
                    Case "WordBankBorderWidth"
                        Try
                            WordBank.WBBorder.WordBankBorderWidth = objGeneral.ItemC
                        Catch ex As Exception
                        End Try
                    Case Else
                End Select
            Next
            LoadingProperties = False
            ' With settings only, the word lists in the file are skipped; Initiate uses this for
            ' the defaults file.
            If blnLoadSettingsOnly Then Exit Sub
            '
            'Load the all words list 
            '
            objXPNI1 = objXPathNav.SelectDescendants("WordList", "Schoolhouse Technologies", True)
            objXPNI1.MoveNext()
            objXPNI2 = objXPNI1.Current.SelectChildren(XPathNodeType.Element)
            Do While objXPNI2.MoveNext
                objWordItem = New CWordItem()
                objXPNI3 = objXPNI2.Current.SelectChildren(XPathNodeType.Element)
                Do While objXPNI3.MoveNext
                    strGroup = objXPNI3.Current.Name
                    Select Case strGroup
                        Case "Word"
                            objWordItem.Word = objXPNI3.Current.Value
                        Case "Clue"
                            objWordItem.Clue = objXPNI3.Current.Value
                        Case "Selected"
                            objWordItem.Selected = Boolean.Parse(objXPNI3.Current.Value)
                        Case "Active"
                            objWordItem.Active = Boolean.Parse(objXPNI3.Current.Value)
                        Case "Placed"
                            objWordItem.Placed = Boolean.Parse(objXPNI3.Current.Value)
                        Case "WordNumber"
                            objWordItem.WordNumber = CType(objXPNI3.Current.Value, Integer)
                    End Select
                Loop
                Me.WordList.Add(objWordItem) 'Add the object to the collection
            Loop
            '
            'Load the list file path
            '
            objXPNI1 = objXPathNav.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            objXPNI1.MoveNext()
            objXPNI2 = objXPNI1.Current.SelectChildren(XPathNodeType.Element)
            ' Only a FilePath child sets WordListFilePath; if several are present, the last one
            ' wins.
            Do While objXPNI2.MoveNext
                strTempFilePath = objXPNI2.Current.Name
                Select Case strTempFilePath
                    Case "FilePath"
                        Me.WordListFilePath = (objXPNI2.Current.Value)
                End Select
            Loop
            '
            'Load the active word list - words that actually needs to be drawn on the page
            '
            objXPNI1 = objXPathNav.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            ' Only Word and Clue are read for active words, matching what SaveSpecificProperties
            ' writes; the items are appended to ActiveWordList.
            objXPNI1.MoveNext()
            objXPNI2 = objXPNI1.Current.SelectChildren(XPathNodeType.Element)
            Do While objXPNI2.MoveNext
                objWordItem = New CWordItem()
                objXPNI3 = objXPNI2.Current.SelectChildren(XPathNodeType.Element)
                Do While objXPNI3.MoveNext
                    strActiveWordList = objXPNI3.Current.Name
                    Select Case strActiveWordList
                        Case "Word"
                            objWordItem.Word = (objXPNI3.Current.Value)
                        Case "Clue"
                            objWordItem.Clue = (objXPNI3.Current.Value)
                    End Select
                Loop
                Me.ActiveWordList.Add(objWordItem) 'Add the object to the collection
            Loop
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Private Sub GetActivityData()
        'Loads the activity data from file
        Try
            Dim strFilePath As String
            ' Reads from the activity's own file when it has one, otherwise from the defaults file
            ' named as in Initiate; a missing file leaves the cells as built.
            If ActivityFilePath = String.Empty Then
                strFilePath = Workspace.ApplicationDataFolder & "\" & Me.ActivityName.ToLower & ".xml"
            Else
                strFilePath = ActivityFilePath
            End If
            If File.Exists(strFilePath) Then
                Dim objXPathDoc As XPathDocument
                Dim objXPathNav As XPathNavigator
                Try
                    ' Same reader settings as LoadActivitySettings; a parse failure leaves the
                    ' cells unchanged.
                    Using objReader As XmlReader = XmlReader.Create(strFilePath, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing})
                        objXPathDoc = New XPathDocument(objReader)
                    End Using
                Catch ex As Exception
                    Exit Sub
                End Try
                objXPathNav = objXPathDoc.CreateNavigator
                Dim strTempString As String
                Dim objXPNI1 As XPathNodeIterator
                Dim objXPNI2 As XPathNodeIterator
                Dim objXPNI3 As XPathNodeIterator
                objXPNI1 = objXPathNav.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)
                objXPNI1.MoveNext()
                objXPNI2 = objXPNI1.Current.SelectChildren(XPathNodeType.Element)
                Dim objCell As CCell
                Dim objLabel As CLabel
                Do While objXPNI2.MoveNext
                    strTempString = objXPNI2.Current.Name.ToString
                    ' Element names carry the index: "Cell12" without its first four characters
                    ' gives cell 12, and "Label2" without its first five gives label 2, the
                    ' answer. The cells must already exist from BuildActivityDataTable, and a name
                    ' with no number after the prefix throws into the handler.
                    objCell = ActivityDataTable.Cells(Integer.Parse(strTempString.Substring(4)))
                    objXPNI3 = objXPNI2.Current.SelectChildren(XPathNodeType.Element)
                    Do While objXPNI3.MoveNext
                        strTempString = objXPNI3.Current.Name.ToString
                        objLabel = objCell.Labels(Integer.Parse(strTempString.Substring(5)))
                        Dim objNode As XPathNodeIterator
                        objNode = objXPNI3.Current.SelectChildren(XPathNodeType.Element)
                        Do While objNode.MoveNext
                            Dim strSetting As String
                            strSetting = objNode.Current.Name
                            Select Case strSetting
                                Case "Text"
                                    objLabel.Text = (objNode.Current.Value)
                                Case "Original"
                                    objLabel.OriginalTextCase = (objNode.Current.Value)
                                Case "State"
                                    ' State holds the Blank flag as text, turned back into a
                                    ' Boolean by GetBooleanFromString.
                                    objLabel.Blank = GetBooleanFromString(objNode.Current.Value)
                            End Select
                        Loop
                    Loop
                Loop
                objXPathDoc = Nothing
                objXPathNav = Nothing
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Dim objProperties() As System.Reflection.PropertyInfo
        Dim intCount As Integer = 0
        Dim intRow As Integer = 0
        Dim objNewCell As CCell
        Dim objNewLabel As CLabel
        Dim objProperty As PropertyInfo
        Dim objWord As CWordItem
        Dim strType As String
        Try
            'Save the properties
            objProperties = Me.GetType.GetProperties
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each objProperty In objProperties
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                strType = objProperty.PropertyType.Name
                Select Case strType
                    Case "Font"
                    Case "Color"
                    Case "CAlphabetSoupProperties"
                        SaveProperties(objXMLTextWriter, General)
                    Case "CGridLineProperties"
                        SaveProperties(objXMLTextWriter, GridLines)
                    Case "CBadWordCheckProperties"
                        SaveProperties(objXMLTextWriter, BadWordChecker)
                    Case "CCluesPropertiesA"
                        SaveProperties(objXMLTextWriter, Clues)
                    Case "CWordBankPropertiesA"
                        WordBank.SavePropertiesEx(objXMLTextWriter)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            ' Settings-only saves stop here, matching what LoadActivitySettings reads when
            ' blnLoadSettingsOnly is True.
            If blnSaveSettingsOnly Then Exit Sub

            intCount = 0
            intRow = 0
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCount = 0
            ' Cells and labels are numbered in collection order, "Cell0" and "Label0" upward,
            ' which is the index GetActivityData parses back; label order is number, letter row,
            ' answer.
            For Each objNewCell In ActivityDataTable.Cells
                objXMLTextWriter.WriteStartElement("Cell" & intCount.ToString)
                intCount += 1
                intRow = 0
                For Each objNewLabel In objNewCell.Labels
                    objXMLTextWriter.WriteStartElement("Label" & intRow.ToString)
                    objXMLTextWriter.WriteElementString("Text", objNewLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", objNewLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", objNewLabel.Blank.ToString)
                    objXMLTextWriter.WriteEndElement()
                    intRow += 1
                Next
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            '
            'Save the wordlist
            '
            objXMLTextWriter.WriteStartElement("WordList")
            ' Each word item writes the six fields LoadActivitySettings reads, with the flags as
            ' True or False so Boolean.Parse accepts them on load.
            For Each objWord In Me.WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWord.Word)
                objXMLTextWriter.WriteElementString("Clue", objWord.Clue)
                objXMLTextWriter.WriteElementString("Selected", objWord.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objWord.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objWord.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objWord.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", Me.WordListFilePath)
            objXMLTextWriter.WriteEndElement()
            '
            'Save the current wordlist 
            '
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each objWord In Me.ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objWord.Word)
                objXMLTextWriter.WriteElementString("Clue", objWord.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()
        Catch ex As Exception
            ' Only an exception whose trimmed message is exactly this text is rethrown to the
            ' caller; every other failure is reported here and not passed on.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End If
        End Try
    End Sub
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            'First draw the clues
            MyClues.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            MyWordBank.Draw(intPageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom)
            If intPageNumber > ActivityPageTables.Count - 1 Then Exit Sub
            CatchFontError()
            Dim objCapsule As CCapsule
            Dim objFont As Font
            Dim objLabel As CLabel
            Dim myPen As Pen
            Dim objRow As CRow
            Dim objTable As CTable
            Dim brushFont As SolidBrush
            Dim rectDraw As RectangleF
            Dim rectDrawF As RectangleF 'To improve quality of text as printed using a floating point rectangle
            Dim sngLabelHeight As Single
            Dim sngLabelWidth As Single
            Dim sngLabelLeft As Single
            Dim sngLabelTop As Single
            Dim sngLineWidth As Single
            Dim sngX1 As Single
            Dim sngX2 As Single
            Dim sngY1 As Single
            Dim sngY2 As Single
            ' The table index equals the page number, which holds because ActivityLayout created
            ' one table per page starting from the first page.
            objTable = ActivityPageTables.Item(intPageNumber)
            'Draw the capsules
            If MGlobalVariables.[Global].ShowAnswers Then
                For Each objCapsule In objTable.Capsules
                    ' Line width scales with zoom, so a width of 2 draws 3 wide at zoom 1.5.
                    sngLineWidth = CType(objCapsule.LineWidth, Single) * sngZoom
                    If objCapsule.Style = "Capsules" Then
                        objCapsule.GetCapsuleDimensions(sngZoom, intLeftOffSet, intTopOffSet)
                        myPen = New Pen(objCapsule.Color, sngLineWidth)
                        objGraphics.DrawLine(myPen, objCapsule.LineL.X1, objCapsule.LineL.Y1, objCapsule.LineL.X2, objCapsule.LineL.Y2)
                        objGraphics.DrawLine(myPen, objCapsule.LineR.X1, objCapsule.LineR.Y1, objCapsule.LineR.X2, objCapsule.LineR.Y2)
                        objGraphics.DrawBezier(myPen, objCapsule.BezierStart.Point1, objCapsule.BezierStart.Point2, objCapsule.BezierStart.Point3, objCapsule.BezierStart.Point4)
                        objGraphics.DrawBezier(myPen, objCapsule.BezierEnd.Point1, objCapsule.BezierEnd.Point2, objCapsule.BezierEnd.Point3, objCapsule.BezierEnd.Point4)
                        myPen.Dispose()
                    End If
                    If objCapsule.Style = "Lines" Then
                        objCapsule.GetLineDimensions(sngZoom, intLeftOffSet, intTopOffSet)
                        sngX1 = objCapsule.LineC.X1
                        sngX2 = objCapsule.LineC.X2
                        sngY1 = objCapsule.LineC.Y1
                        sngY2 = objCapsule.LineC.Y2
                        myPen = New Pen(objCapsule.Color, sngLineWidth)
                        objGraphics.DrawLine(myPen, sngX1, sngY1, sngX2, sngY2)
                        myPen.Dispose()
                    End If
                Next
            End If
            For Each objRow In objTable.Rows
                For Each objLabel In objRow.Labels
                    ' Page units map to the screen by multiplying by zoom and subtracting the
                    ' scroll offset. Example: a left of 100 at zoom 1.5 with an offset of 20 draws
                    ' at 130.
                    sngLabelLeft = objLabel.Left * sngZoom - intLeftOffSet
                    sngLabelTop = objLabel.Top * sngZoom - intTopOffSet
                    sngLabelWidth = objLabel.Width * sngZoom
                    sngLabelHeight = objLabel.Height * sngZoom
                    ' Each side is drawn as its own line, so neighbouring cells both draw their
                    ' shared edge.
                    If objLabel.Borders.Visible Then
                        sngLineWidth = objLabel.Borders.Width * sngZoom
                        If objLabel.Borders.Top Then
                            sngX1 = sngLabelLeft
                            sngX2 = sngX1 + sngLabelWidth
                            sngY1 = sngLabelTop
                            sngY2 = sngLabelTop
                            myPen = New Pen(objLabel.Borders.Color, sngLineWidth)
                            objGraphics.DrawLine(myPen, sngX1, sngY1, sngX2, sngY2)
                            myPen.Dispose()
                        End If
                        If objLabel.Borders.Left Then
                            sngX1 = sngLabelLeft
                            sngX2 = sngLabelLeft
                            sngY1 = sngLabelTop
                            sngY2 = sngLabelTop + sngLabelHeight
                            myPen = New Pen(objLabel.Borders.Color, sngLineWidth)
                            objGraphics.DrawLine(myPen, sngX1, sngY1, sngX2, sngY2)
                            myPen.Dispose()
                        End If
                        If objLabel.Borders.Right Then
                            sngX1 = sngLabelLeft + sngLabelWidth
                            sngX2 = sngLabelLeft + sngLabelWidth
                            sngY1 = sngLabelTop
                            sngY2 = sngLabelTop + sngLabelHeight
                            myPen = New Pen(objLabel.Borders.Color, sngLineWidth)
                            objGraphics.DrawLine(myPen, sngX1, sngY1, sngX2, sngY2)
                            myPen.Dispose()
                        End If
                        If objLabel.Borders.Bottom Then
                            sngX1 = sngLabelLeft
                            sngX2 = sngLabelLeft + sngLabelWidth
                            sngY1 = sngLabelTop + sngLabelHeight
                            sngY2 = sngLabelTop + sngLabelHeight
                            myPen = New Pen(objLabel.Borders.Color, sngLineWidth)
                            objGraphics.DrawLine(myPen, sngX1, sngY1, sngX2, sngY2)
                            myPen.Dispose()
                        End If
                    End If
                    ' Answer cells skip only their text; their borders are already drawn above, so
                    ' the middle column still shows as boxes when answers are hidden.
                    If (objLabel.Answer = True) And (MGlobalVariables.[Global].ShowAnswers = False) Then Continue For
                    rectDrawF = New RectangleF(sngLabelLeft, sngLabelTop, sngLabelWidth, sngLabelHeight)
                    rectDraw = rectDrawF
                    ' A scaled font is made for each label and disposed after use; the caller's
                    ' StringFormat is changed in place to each label's alignment.
                    objFont = New Font(objLabel.Font.Name, CType(objLabel.Font.Size * sngZoom, Single), objLabel.Font.Style)
                    objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                    objStringFormat.Alignment = objLabel.Format.Alignment
                    brushFont = New SolidBrush(objLabel.FontColor)
                    ' Labels with DrawInRectangle are placed and aligned within their cell
                    ' rectangle; the others draw from their top-left point.
                    If objLabel.DrawInRectangle Then
                        objGraphics.DrawString(objLabel.Text, objFont, brushFont, rectDraw, objStringFormat)
                    Else
                        objGraphics.DrawString(objLabel.Text, objFont, brushFont, sngLabelLeft, sngLabelTop, objStringFormat)
                    End If
                    objFont.Dispose()
                    brushFont.Dispose()
                Next
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
#End Region
End Class
