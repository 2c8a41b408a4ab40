Option Strict On
Option Explicit On 

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Drawing.Imaging

Imports ZallaLor.VocabularyWF3.MyStructures
Imports PropGridX

<TypeConverter(GetType(PropertiesDeluxeTypeConverter))> _
Public Class CHiddenLetterActivity
    Inherits ZallaLor.VocabularyWF3.CWordListActivity
    Private m_strModuleName As String = "CHiddenLetterActivity"
    Public ActivityDataTable As New CTable
    ''' <summary>
    ''' Holds one main table per page; Draw uses the page number as the index.
    ''' </summary>
    Public ActivityPageTables As New CTableCollection
    Private ActiveWordList As New CWordList
    ''' <summary>
    ''' Shared across all instances and never decremented, so default titles keep counting up, for
    ''' example "Hidden Letters 3" for the third activity opened.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

#Region "Class Properties"

    Private _general As New CHiddenLetterProperties
    <PropertyOrder(0)> _
    <PropGridX.DisplayName("General")> _
    Public Property General() As CHiddenLetterProperties
        Get
            Return _general
        End Get
        Set(ByVal value As CHiddenLetterProperties)
            _general = value
        End Set
    End Property
    Private _gridLines As New CGridLineProperties
    <PropertyOrder(2)> _
    <PropGridX.DisplayName("Grid Lines")> _
    Public Property GridLines() As CGridLineProperties
        Get
            Return _gridLines
        End Get
        Set(ByVal value As CGridLineProperties)
            _gridLines = value
        End Set
    End Property


#End Region

#Region "Constructors"

    Sub New()
        Try
            ActivityCount += 1
            ActivityName = "Hidden Letters"
            Display.PropertyGrid.SelectedObject = Me
            ' The handlers are attached to the objects created with the fields. Replacing General
            ' or GridLines through their setters does not move these handlers to the new objects.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler GridLines.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler GridLines.DocumentGenerate, AddressOf DocumentGenerate
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

#Region "Initiate"

    Public Overrides Sub Initiate()
        Try
            ' For this activity the file is "hidden letters.xml" in the application data folder.
            Dim strDefaultSettingsFilePath As String = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            ActivityTitle = ActivityName & " " & ActivityCount

            'Load Default settings
            If File.Exists(strDefaultSettingsFilePath) Then
                ' True loads only the property values, so a new activity starts from the saved
                ' defaults without their word lists.
                LoadActivitySettings(strDefaultSettingsFilePath, True)
            End If

            'Initialize the activity
            GetNewQuotation()
            GetPrintSettings()

            'Prepare the GUI
            ShowWordLists()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub
    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            'Set the file path
            ActivityFilePath = strFilePath
            ' The title is the file name, extension included.
            ActivityTitle = Path.GetFileName(strFilePath)

            'Load the default settings then apply newly loaded values
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()

            'Prepare the GUI
            ShowWordLists()
            ShowWordList()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub
    Public Overrides Sub InitiateFromWizard(ByVal struct As WizardOptions)
        Try
            Dim strDefaultSettingsFilePath As String = String.Empty
            strDefaultSettingsFilePath = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"

            'Load Default settings
            If File.Exists(strDefaultSettingsFilePath) Then
                ' Unlike Initiate, this passes False, so any word list and active word list stored
                ' in the default file are loaded as well.
                LoadActivitySettings(strDefaultSettingsFilePath, False)
            End If

            ActivityTitle = ActivityName & " " & ActivityCount

            'Initialize the activity
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False

            GetNewQuotation()
            GetPrintSettings()

            'Prepare the GUI
            ShowWordLists()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub


    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub
#End Region

#Region "Generate Activity"

    ''' <summary>
    ''' Sets up an empty worksheet without building any word data.
    ''' </summary>
    Public Overrides Sub GenerateNew()
        Try
            Cursor.Current = Cursors.WaitCursor

            'Clean out the drawing surface
            AddNewPage()

            'Determine which is the default control to display
            PropertyGridLayout(Display.PropertyGrid)

            'Zoom to equivalent screen level
            Zoom = MStart.Workspace.AppSettings.Zoom

            'Show the pages
            DrawPage()

            'Update the GUI
            MStart.Workspace.MenuUpdate()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds a saved worksheet. The cells are read back from the file by GetActivityData instead
    ''' of being generated, so the hidden letters match the saved ones.
    ''' </summary>
    Public Overrides Sub GenerateFromFile()
        Try
            'Adjust cursor properties
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            'Set the maximum and increment property for the progress bar
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Up to eight increments from the starting value of 1 reach 9 at most, so the bar is
            ' set to its maximum explicitly before it is cleared.
            MStart.Workspace.MyProgressBar.Maximum = 11
            MStart.Workspace.MyProgressBar.Value = 1

            'Zoom to equivalent screen level
            Zoom = MStart.Workspace.AppSettings.Zoom

            'Increment the progress bar
            IncrementProgressBar(1)

            'Determine which control to display
            PropertyGridLayout(Display.PropertyGrid)

            'Clean out the drawing surface
            AddNewPage()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Load the activity quotation made up of CWordItems
            GetWorkingWordList()

            'Increment the progress bar
            IncrementProgressBar(1)

            ' BuildActivityDataTable must come before GetActivityData, which writes into the cells
            ' by index. Both must come before ActivityLayout, which reads the answer lengths.
            If WorkingWordList.Count > 0 Then

                'Build the Activity data table
                BuildActivityDataTable()

                'Increment the progress bar
                IncrementProgressBar(1)

                'Get the random word sets
                GetActivityData()

                'Increment the progress bar
                IncrementProgressBar(1)

                'Build the layout for the book
                ActivityLayout()

                'Increment the progress bar
                IncrementProgressBar(1)
            End If

            'Draw new layout on screen
            DrawPage()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Update the GUI
            MStart.Workspace.MenuUpdate()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Increment the progress bar
            IncrementProgressBar(1)

            MStart.Workspace.MyProgressBar.Value = 11
            MStart.Workspace.Update()
            ' A short pause lets the full bar show before it is cleared.
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Clears all pages and adds a fresh first page before layout, because ActivityLayout sizes its
    ''' first table from page 0. New random hidden letters are drawn on every call.
    ''' </summary>
    Public Overrides Sub Generate()
        Try
            'Adjust cursor properties
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            'Set the maximum and increment property for the progress bar
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Up to ten increments from 1 reach 11, one short of this maximum, so the maximum is
            ' set explicitly at the end.
            MStart.Workspace.MyProgressBar.Maximum = 12
            MStart.Workspace.MyProgressBar.Value = 1

            'Reset the document pages
            Pages.Clear()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Add the first page
            AddNewPage()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Update the word list from the edit control
            UpdateWordList()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Load the activity quotation made up of CWordItems
            LoadWorkingWordList()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Check to see if there are any words to work with
            If WorkingWordList.Count > 0 Then
                'Build the Activity data table
                BuildActivityDataTable()

                'Increment the progress bar
                IncrementProgressBar(1)

                'Generate data for the activity
                GenerateActivityData()

                'Increment the progress bar
                IncrementProgressBar(1)

                'Create the activity layout
                ActivityLayout()

                'Increment the progress bar
                IncrementProgressBar(1)
            End If

            'Draw the pages
            DrawPage()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Update the GUI
            MStart.Workspace.MenuUpdate()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Increment the progress bar
            IncrementProgressBar(1)

            ' Only Generate and Refresh mark the activity as changed; loading from a file does
            ' not.
            ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 12
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lays out the existing cells again after a setting change, keeping the same hidden letters;
    ''' nothing is re-randomized.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try
            'Adjust cursor properties
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            'Set the maximum and increment property for the progress bar
            MStart.Workspace.MyProgressBar.Minimum = 1
            ' Up to four increments from 1 reach 5, so the maximum of 6 is set explicitly at the
            ' end.
            MStart.Workspace.MyProgressBar.Maximum = 6
            MStart.Workspace.MyProgressBar.Value = 1

            'Rebuild the current document
            SetupDocument()

            'Increment the progress bar
            IncrementProgressBar(1)

            'See if there are words to display
            If WorkingWordList.Count > 0 Then

                'Create the activity layout
                ActivityLayout()

                'Increment the progress bar
                IncrementProgressBar(1)

            End If

            'Redraw the pages
            DrawPage()

            'Increment the progress bar
            IncrementProgressBar(1)

            'Update the GUI
            MStart.Workspace.MenuUpdate()

            'Increment the progress bar
            IncrementProgressBar(1)


            ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 6
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            'Increment the progress bar
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Function GetMaximumWords() As Integer
        Try
            ' A value that is not a whole number throws and is handled, and the function then
            ' returns 0.
            Return Integer.Parse(General.ActivityMaximumWords)
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Function
    Public Overrides Function IsRandomized() As Boolean
        Try
            ' Only the exact, case-sensitive text "Yes" counts. After a handled error the function
            ' returns False.
            If General.Randomized = "Yes" Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates one empty cell per usable word. It also removes words shorter than two letters from
    ''' WorkingWordList itself, so the list stays shorter for every later step.
    ''' </summary>
    Private Sub BuildActivityDataTable()
        Try
            Dim intCount As Integer = 0
            Dim intCells As Integer = 0
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objLine As CLine

            'Clear out all cell contents from the table
            ActivityDataTable.Cells.Clear()

            'Remove all words less than 2 letters
            For intCount = WorkingWordList.Count - 1 To 0 Step -1
                ' The loop runs backwards so RemoveAt does not shift items that are still to be
                ' checked. GenerateActivityData relies on at least two letters; with one letter,
                ' the row's hidden-position list would be empty.
                If WorkingWordList.Item(intCount).Word.Length < 2 Then
                    WorkingWordList.RemoveAt(intCount)
                End If
            Next

            'Get number of cells needed for table
            intCells = WorkingWordList.Count

            'Builds the individual data cells
            For intCount = 0 To intCells - 1
                objCell = New CCell

                'Lazy initization will not show labels in the label collection until 
                'after they have been added to the collection
                'This allows you to always have the correct number of labels in the 
                'collection, even if they are empty
                objLabel = New CLabel()
                ' The labels are added in the order number, answer, question. Saved files name
                ' them Label0, Label1 and Label2 by this position, and GetActivityData reads them
                ' back by index, so this order must not change.
                objCell.Labels.Add(objLabel, "number")

                objLabel = New CLabel()
                objCell.Labels.Add(objLabel, "answer")

                objLabel = New CLabel()
                objCell.Labels.Add(objLabel, "question")

                objLine = New CLine
                objCell.Lines.Add(objLine)

                ActivityDataTable.Cells.Add(objCell)

            Next

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Builds one main table per page from the filled data cells. Each word becomes a square grid
    ''' of boxes, with one row per hidden-letter row and one box per letter. The grids are placed in
    ''' one or two columns and carried on to new pages as space runs out. The answer and question
    ''' labels must already be filled.
    ''' </summary>
    Private Sub ActivityLayout()
        Try
            Dim intCount As Integer = 0
            Dim intCells As Integer = 0
            Dim intColumns As Integer = 0
            Dim intRows As Integer = 0
            Dim intColumnWidth As Integer = 0

            Dim sngColumnHeight As Single = 0
            Dim sngCellHeight As Single = 0
            Dim strMaximumWordWidth As String = String.Empty

            Dim objCell As CCell
            Dim NumberFont As Font
            Dim FontColor As Color
            Dim objLabel As CLabel
            Dim objColumn As CColumn
            Dim objRow As CRow

            Dim objTable As CTable
            Dim objTables As CTableCollection
            Dim objMainTable As CTable
            Dim objTempTable As CTable

            Dim sngCellHeader1Width As Single = 0
            Dim sngRemainingHeight As Single = 0
            Dim sngTop As Single = 0
            Dim sngLineSpacing As Single = 0
            Dim sngMaximumHeight As Single = 0
            Dim sngMaximumWidth As Single = 0
            Dim intEvenColumnIncrements As Integer = 0
            Dim intSection As Integer = 0
            Dim intColumn As Integer = 0
            Dim intRow As Integer = 0
            Dim intLetterCount As Integer = 0
            Dim intWordNumber As Integer = 0
            Dim intQuestionCount As Integer = 0
            Dim intQuestionLines As Integer = 0
            Dim strLetters As String = String.Empty
            Dim strLine As String = String.Empty

            Dim QuestionLines() As String

            objTables = New CTableCollection()

            '************************************************************************************
            'Variable initialization
            '************************************************************************************

            intColumn = 0
            sngMaximumWidth = 0.0
            strLine = String.Empty
            strLetters = String.Empty
            NumberFont = General.MyActivityFont
            FontColor = General.MyActivityTextColor
            sngRemainingHeight = 0.0
            sngTop = 0.0

            intLetterCount = 0
            intSection = 0
            intQuestionLines = 0
            intRow = 0
            intColumn = 0
            intEvenColumnIncrements = 0
            intWordNumber = 0
            sngLineSpacing = 0.0
            intQuestionCount = 0


            'Set the tables and rows collection
            ActivityPageTables.Clear()

            'grab the number of columns
            intColumns = CInt(General.Columns)

            '************************************************************************************
            'Determine row and cell height based on column & row based layout
            '************************************************************************************

            'Initialize the main table with its properties
            objMainTable = New CTable
            ' Pages must already hold at least one page, because the first main table takes its
            ' size from the work area of page 0. ActivityPageTables index N is drawn on page N.
            objMainTable.Height = Pages.Item(0).WorkArea.Height
            objMainTable.Width = Pages.Item(0).WorkArea.Width
            objMainTable.Left = Pages.Item(0).WorkArea.Left
            objMainTable.Top = Pages.Item(0).WorkArea.Top


            ' Column width. For a 700-unit work area and two columns, each column is 350 wide.
            sngMaximumWidth = objMainTable.Width / intColumns

            'Get evenly spaced columns widths
            If intColumns = 1 Then
                objColumn = New CColumn
                objColumn.Left = objMainTable.Left
                objColumn.Width = sngMaximumWidth
                objMainTable.Columns.Add(objColumn)
            Else
                objColumn = New CColumn
                objColumn.Left = objMainTable.Left
                objColumn.Width = sngMaximumWidth
                objMainTable.Columns.Add(objColumn)

                objColumn = New CColumn
                objColumn.Left = objMainTable.Left + sngMaximumWidth
                objColumn.Width = sngMaximumWidth
                objMainTable.Columns.Add(objColumn)
            End If


            ActivityPageTables.Add(objMainTable)

            'Width for question numbers
            If ActivityDataTable.Cells.Count > 99 Then
                sngCellHeader1Width = MUtilities.GetStringWidth("100.", General.MyActivityFont)
            Else
                sngCellHeader1Width = MUtilities.GetStringWidth("99.", General.MyActivityFont)
            End If
            'Get height for the cells in each section
            sngCellHeight = MUtilities.GetSingleLineStringHeight("SomeText", NumberFont)

            'Equalize the cell widths if they will not fit on the line
            intLetterCount = 0
            For Each objCell In ActivityDataTable.Cells
                If objCell.Labels.Item("answer").Text.Length > intLetterCount Then intLetterCount = objCell.Labels.Item("answer").Text.Length
            Next

            ' Shrinks the boxes so the longest word fits beside its number. For a 350-wide column,
            ' a 30-wide number and a 12-letter word with 30-unit boxes, 360 exceeds 320, so the
            ' boxes become 320 / 12, about 26.7. The font itself is not scaled.
            If intLetterCount * sngCellHeight > sngMaximumWidth - sngCellHeader1Width Then
                sngCellHeight = (sngMaximumWidth - sngCellHeader1Width) / (intLetterCount)
            End If

            '************************************************************************************
            'Split the line into words, then into characters and add each to their appropriate cell
            '************************************************************************************
            For Each objCell In ActivityDataTable.Cells

                'Create the new table
                objTable = New CTable

                'Store the answer
                strLetters = objCell.Labels.Item("answer").Text

                'Begin removing letters
                QuestionLines = Split(objCell.Labels.Item("question").Text, "|")

                'Step through each line of the question, striking letters then add the line to the table
                For intQuestionCount = LBound(QuestionLines) To UBound(QuestionLines)

                    'Create new question line
                    objRow = New CRow

                    'Get the question line string
                    strLine = QuestionLines(intQuestionCount)

                    'Add letters to the rows labels collection
                    For intRow = 0 To strLine.Length - 1

                        objLabel = New CLabel

                        'Based on logic, insert the appropriate letter
                        If strLine.Substring(intRow, 1) = "_" Then
                            'Add a letter in its place
                            objLabel.Text = strLetters.Substring(intRow, 1)
                            ' The hidden box still carries the answer letter. Draw leaves its text
                            ' out unless answers are shown.
                            objLabel.Answer = True
                            objLabel.FontColor = General.MyAnswerColor
                        Else
                            'Show the letter as it appears in the line
                            objLabel.Text = strLine.Substring(intRow, 1)
                            objLabel.FontColor = FontColor
                        End If
                        ' Case is applied to each single letter after it is chosen, so hidden and
                        ' visible letters get the same case.
                        objLabel.Text = MUtilities.GetTextCase(objLabel.Text, General.ActivityTextCase)

                        'Prepare the text to be added
                        objLabel.Height = sngCellHeight
                        objLabel.Width = sngCellHeight
                        objLabel.DrawInRectangle = True
                        objLabel.Font = NumberFont
                        objLabel.Borders.Color = GridLines.MyGridlineColor
                        objLabel.Borders.Width = CSng(GridLines.GridLineWidth)
                        objLabel.Borders.Visible = True
                        objLabel.Borders.Top = True
                        objLabel.Borders.Left = True
                        objLabel.Borders.Right = True
                        objLabel.Borders.Bottom = True
                        objLabel.Format.Alignment = StringAlignment.Center
                        objLabel.Format.LineAlignment = StringAlignment.Center
                        objRow.Labels.Add(objLabel)
                    Next

                    'Set the question row height
                    objRow.Height = sngCellHeight
                    objTable.Rows.Add(objRow)
                Next

                'Set the table height based on question line height
                objTable.Height = objTable.Rows.Count * sngCellHeight

                'Add completed table to the list
                objTables.Add(objTable)

            Next

            '************************************************************************************
            'Add the minimal amount of tables to a new collection and assign their left and top
            'co-ordinates based on the number of works present per section
            '************************************************************************************

            intWordNumber = objTables.Count
            'Set the main table height for automatic distribution
            sngRemainingHeight = objMainTable.Height
            sngTop = objMainTable.Top
            sngLineSpacing = CSng(General.LineSpacing)
            ' Number of words each column takes before switching, as given by
            ' MUtilities.EvenDistribution for the word count and column count.
            intEvenColumnIncrements = MUtilities.EvenDistribution(intWordNumber, intColumns)

            intSection = 0
            intQuestionCount = 0
            intColumn = 0
            intRow = 0

            'Step through each table and add it to the appropriate column
            For Each objTable In objTables

                'Get the next column
                If sngRemainingHeight < objTable.Height Then

                    'Check if columns need to be incremented
                    If intColumn = 0 And intColumns = 2 Then
                        intColumn = 1
                        sngTop = objMainTable.Top
                        sngRemainingHeight = objMainTable.Height
                    Else
                        'Get the next available table
                        objTempTable = AddNewPage()
                        objMainTable = New CTable
                        objMainTable.Width = objTempTable.Width
                        objMainTable.Left = objTempTable.Left
                        objMainTable.Top = objTempTable.Top
                        objMainTable.Height = objTempTable.Height

                        If intColumns = 1 Then
                            objColumn = New CColumn
                            objColumn.Left = objMainTable.Left
                            objColumn.Width = sngMaximumWidth
                            objMainTable.Columns.Add(objColumn)
                        Else
                            objColumn = New CColumn
                            objColumn.Left = objMainTable.Left
                            objColumn.Width = sngMaximumWidth
                            objMainTable.Columns.Add(objColumn)

                            objColumn = New CColumn
                            ' The second column starts at half the page width, which for two
                            ' columns equals the page's left plus one column width.
                            objColumn.Left = objMainTable.Left + objMainTable.Width / 2
                            objColumn.Width = sngMaximumWidth
                            objMainTable.Columns.Add(objColumn)
                        End If

                        sngTop = objMainTable.Top
                        sngRemainingHeight = objMainTable.Height

                        'Add the new table to the collection
                        ActivityPageTables.Add(objMainTable)

                        'Restart the column increments
                        intColumn = 0

                        ' The per-column quota is recomputed for the words still to be placed.
                        ' With 30 words and 22 placed, the remaining 8 are shared between the
                        ' columns of the new page.
                        intRow = intWordNumber - intQuestionCount
                        intEvenColumnIncrements = MUtilities.EvenDistribution(intRow, intColumns)
                        intRow = 0

                    End If
                End If

                objTable.Top = sngTop

                'Add a section number to identify the respective question
                'and let the column know the width that has just been filled up
                objLabel = New CLabel

                objLabel.Top = sngTop
                objLabel.Width = sngCellHeader1Width
                objLabel.Left = objMainTable.Columns.Item(intColumn).Left
                objLabel.Height = sngCellHeight
                ' Numbers run on across pages, start at 1 and follow the cell order.
                objLabel.Text = CType(intQuestionCount + 1, String) & "."
                objLabel.DrawInRectangle = False
                objLabel.Format.Alignment = StringAlignment.Near
                objLabel.Format.LineAlignment = StringAlignment.Near
                objLabel.Font = NumberFont
                objLabel.FontColor = FontColor

                objMainTable.Columns(intColumn).Labels.Add(objLabel)
                objMainTable.Columns.Item(intColumn).Tables.Add(objTable)

                ' Line spacing is added after every table, including the last one in a column.
                sngTop = objTable.Top + objTable.Height + sngLineSpacing
                objMainTable.Columns.Item(intColumn).Height += objTable.Height + sngLineSpacing
                sngRemainingHeight -= objTable.Height + sngLineSpacing

                intQuestionCount += 1
                intRow += 1

                ' Balances the columns: once column 0 has its quota, the rest go to column 1 even
                ' if column 0 still has room.
                If intRow = intEvenColumnIncrements Then
                    If intColumn = 0 And intColumns = 2 Then
                        intColumn = 1
                        sngTop = objMainTable.Top
                        sngRemainingHeight = objMainTable.Height
                    End If
                End If
            Next

            '************************************************************************************
            'Get the location of each row and assign it to the representative cell
            '************************************************************************************
            For Each objMainTable In ActivityPageTables

                For Each objColumn In objMainTable.Columns
                    For Each objTable In objColumn.Tables
                        intLetterCount = 0
                        For Each objRow In objTable.Rows
                            objRow.Left = objColumn.Left + sngCellHeader1Width
                            objRow.Top = objTable.Top + sngCellHeight * intLetterCount
                            intLetterCount += 1
                            ' intColumn is reused here as the letter index within the row; the
                            ' placement loop above no longer needs it.
                            intColumn = 0
                            For Each objLabel In objRow.Labels
                                objLabel.Top = objRow.Top
                                objLabel.Left = objRow.Left + sngCellHeight * intColumn
                                intColumn += 1
                            Next

                        Next
                    Next
                Next
            Next

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub
    Public Sub GenerateActivityData()
        Try
            Dim blnRepeat As Boolean
            Dim intCount As Integer = 0
            Dim intRemove As Integer = 0
            Dim intWord As Integer = 0
            Dim intColumn As Integer = 0
            Dim intRow As Integer = 0
            Dim strTemp As String = String.Empty
            Dim strOutput As String = String.Empty
            Dim strQuestion As String = String.Empty
            Dim strAnswer As String = String.Empty
            Dim intAnswerLength As Integer = 0
            Dim intHidden As Integer = 0
            Dim intHide As Integer = 0
            Dim intPosition As Integer = 0
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objRow As CRow
            Dim objItem As CWordItem
            Dim RandNumber As CRandomGenerator
            Dim strHidden As String = String.Empty
            Dim strFirstRow As String = String.Empty
            ' The layout treats any "_" in a row as a hidden letter and splits rows on "|". A word
            ' containing either character is therefore drawn with extra blanks or extra rows.
            Dim strBlank As String = "_"
            Dim Positions() As String
            Dim RandomList() As Integer
            Dim RowList As New ListBox
            Dim RowSetList As New ListBox


            '************************************************************************************
            'Variable initialization
            '************************************************************************************
            intCount = 0
            intWord = 0
            intAnswerLength = 0
            intColumn = 0
            intHide = 0
            intHidden = 0
            intRemove = 0
            RandNumber = New CRandomGenerator
            strAnswer = String.Empty

            '************************************************************************************
            'Copy the current word list into the active word collection
            '************************************************************************************
            ActiveWordList.Clear()

            ' Only Word and Clue are copied. ModifiedWord is written on these copies, and the
            ' items of WorkingWordList are left unchanged.
            For intWord = 0 To WorkingWordList.Count - 1
                objItem = New CWordItem
                objItem.Word = WorkingWordList.Item(intWord).Word
                objItem.Clue = WorkingWordList.Item(intWord).Clue
                ActiveWordList.Add(objItem)
            Next

            '************************************************************************************
            'Determine the random position for hidden letters
            '************************************************************************************
            intHidden = CInt(General.HiddenLetters)
            intHide = 0
            strTemp = String.Empty
            blnRepeat = True

            For Each objItem In ActiveWordList
                strFirstRow = String.Empty
                strOutput = String.Empty

                strAnswer = objItem.Word
                intAnswerLength = strAnswer.Length

                '************************************************************************************
                'Do not attempt to mark more letters for removal than available in the word
                '************************************************************************************
                If intHidden >= intAnswerLength Then
                    intHide = intAnswerLength - 1
                Else
                    intHide = intHidden
                End If

                'Initialize letter order positions
                RowList.Items.Clear()
                RowSetList.Items.Clear()

                'Handle the case when one letter per row can be worked with
                If intHide = (strAnswer.Length - 1) Then
                    'Cycle through each line and get randomize the hidden letter for the line
                    For intWord = 0 To intAnswerLength - 1
                        'Repeat until the randomized number is not in the group
                        blnRepeat = True
                        ' Draws until an unused position comes up. It always ends because there
                        ' are as many rows as positions, but the last rows can take many draws as
                        ' the free positions run out.
                        While blnRepeat
                            'Randomize the letter position number
                            ReDim RandomList(intAnswerLength - 1)
                            RandNumber.RandomNumbers(RandomList)
                            ' Only the first entry of the random list is used here, as the one
                            ' visible position for this row.
                            strTemp = RandomList(0).ToString
                            For intRow = 0 To RowList.Items.Count - 1
                                If strTemp = CStr(RowList.Items.Item(intRow)) Then
                                    blnRepeat = True
                                    GoTo NextRepeat
                                End If
                            Next
                            RowList.Items.Add(strTemp)
                            blnRepeat = False

                            'Get the other non-changed row items
                            strOutput = String.Empty
                            ' Lists every position except the visible one, joined by "|". For four
                            ' letters with position 2 visible this gives "0|1|3". With position 0
                            ' visible the list starts at 1, giving "1|2|3".
                            For intPosition = 0 To intAnswerLength - 1
                                If Not intPosition = CInt(strTemp) Then
                                    If intPosition = 0 Then
                                        strOutput = intPosition.ToString
                                    ElseIf intPosition = 1 And CInt(strTemp) = 0 Then
                                        strOutput = intPosition.ToString
                                    Else
                                        strOutput &= "|" & intPosition
                                    End If
                                End If
                            Next
                            RowSetList.Items.Add(strOutput)
' A duplicate jumps here without adding anything, so the While loop draws again.
NextRepeat:
                        End While
                    Next
                    'Handle the cases of more than one letter per row
                Else


                    'Cycle through each line and get randomize the hidden letter for the line
                    For intWord = 0 To intAnswerLength - 1
                        'Repeat until the randomized number is not in the group
                        blnRepeat = True
                        ' Each row hides intHide positions, and no two rows may share the same
                        ' hidden-set string. A word of n letters needs n distinct strings. With
                        ' intHide of at least one there are always at least n different sets, so
                        ' the loop ends.
                        While blnRepeat
                            'Randomize the letter position number
                            ReDim RandomList(intAnswerLength - 1)
                            RandNumber.RandomNumbers(RandomList)
                            Array.Sort(RandomList, 0, intHide) ' the same letters hidden give the same string

                            strOutput = String.Empty
                            'Create a string representation of the group
                            For intColumn = 0 To intHide - 1
                                intCount = RandomList(intColumn)
                                If intColumn = 0 Then
                                    strOutput = RandomList(intColumn).ToString
                                Else
                                    strOutput &= "|" & RandomList(intColumn).ToString
                                End If
                            Next

                            'Check that this set is not yet existing
                            For intCount = 0 To RowSetList.Items.Count - 1
                                strTemp = CStr(RowSetList.Items.Item(intCount))
                                If strOutput = CStr(RowSetList.Items.Item(intCount)) Then
                                    blnRepeat = True
                                    GoTo NextSet
                                End If
                            Next
                            RowSetList.Items.Add(strOutput)
                            blnRepeat = False
NextSet:
                        End While
                    Next
                End If

                '************************************************************************************
                'Cycle through each hidden group and get the corresponding letters in that group
                '************************************************************************************
                intPosition = 0

                ' Turns each hidden set into one row of the word, with "_" in the hidden
                ' positions. For "cat" with the sets "2", "0" and "1" the rows are "ca_", "_at"
                ' and "c_t", stored as "ca_|_at|c_t".
                For intCount = 0 To intAnswerLength - 1
                    strOutput = String.Empty

                    'Cycle through each letter and insert a space or the associated letter
                    'depending on whether it is in the current hidden group
                    For intWord = 0 To intAnswerLength - 1

                        'Get the hidden position for this line
                        strTemp = CStr(RowSetList.Items.Item(intCount))

                        'Get number of hidden letters to check against
                        Positions = Split(strTemp, "|")

                        'Cycle through the hidden numbers and perform the comparison
                        For intRemove = LBound(Positions) To UBound(Positions)

                            'Get the position of the hidden letter
                            strTemp = Positions(intRemove)

                            'Determine if the letter is to be hidden
                            intPosition = CInt(strTemp)

                            If intWord = intPosition Then
                                strOutput &= strBlank
                                GoTo NextWord
                            End If
                        Next
                        strOutput &= strAnswer.Substring(intWord, 1)
NextWord:
                    Next

                    'Create a string fromt he resulting changed items
                    If intCount = 0 Then
                        ' Despite its name this holds all rows joined by "|". The layout splits on
                        ' the same character and matches each "_" against the answer letter at
                        ' that position.
                        strFirstRow &= strOutput
                    Else
                        strFirstRow &= "|" & strOutput
                    End If
                Next

                '************************************************************************************
                'Assign the finished string representation of the word to the buffer control
                '************************************************************************************
                objItem.ModifiedWord = strFirstRow
            Next

            '************************************************************************************
            'Assign the appropriate values to the layout cells at the correct offset
            '************************************************************************************

            intCount = 0

            ' Cells and ActiveWordList are matched by index. Both come from WorkingWordList after
            ' short words were removed, so BuildActivityDataTable must run before this step for
            ' the counts to stay equal.
            For Each objCell In ActivityDataTable.Cells
                objCell.Labels.Item("number").Text = CType(intCount + 1, String) & "."
                strTemp = ActiveWordList.Item(intCount).ModifiedWord
                objCell.Labels.Item("question").Text = ActiveWordList.Item(intCount).ModifiedWord
                objCell.Labels.Item("question").OriginalTextCase = ActiveWordList.Item(intCount).ModifiedWord
                objCell.Labels.Item("answer").Text = ActiveWordList.Item(intCount).Word
                ' The raw word is stored here. Text case is applied later, letter by letter, when
                ' the layout builds its boxes.
                objCell.Labels.Item("answer").OriginalTextCase = ActiveWordList.Item(intCount).Word

                intCount += 1
            Next


        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads a saved activity file. With blnLoadSettingsOnly True, only the property values are
    ''' applied. Otherwise the word list, its file path and the active word list are also loaded.
    ''' </summary>
    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try

            Dim objItem As CWordItem
            Dim objProperties As CDataCollection
            Dim objData As CDataItem
            Dim objTablesData As CDataCollection
            Dim objRowsData As CDataCollection

            'An XPathNavigator is needed to select what the XPathDocument will cycle through.
            'In order to select a node set, the namespace is used along with the element path to
            'those nodes. An XPathNodeIterator is needed to traverse the node set.
            '************************************************************************************
            Dim objXPathDoc As System.Xml.XPath.XPathDocument
            Dim objXPathNav As XPathNavigator
            Dim objNodeIterator As XPathNodeIterator
            Dim objParentNodes As XPathNodeIterator
            Dim objChildNodes As XPathNodeIterator
            Dim objLabelNodes As XPathNodeIterator
            Dim objTextNodes As XPathNodeIterator
            Dim strNodeName As String = String.Empty
            Dim strWordNodeName As String = String.Empty
            Dim strWordListFilePathName As String = String.Empty

            'Get the general activity data
            LoadCommonActivitySettings(strFilePath)
            objProperties = New CDataCollection
            objTablesData = New CDataCollection
            objRowsData = New CDataCollection

            '************************************************************************************
            'Open the passed in XML file for processing. Trap any errors that may have occured.
            '************************************************************************************
            Try
                Dim objReaderSettings As New XmlReaderSettings
                ' DTDs are ignored and no resolver is set, so reading never fetches an external
                ' DTD or entity.
                objReaderSettings.DtdProcessing = DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    objXPathDoc = New XPathDocument(objReader)
                End Using
            Catch ex As System.Exception
                Return
            End Try

            '************************************************************************************
            'Create a navigator to access information in the XML file
            '************************************************************************************
            objXPathNav = objXPathDoc.CreateNavigator

            '************************************************************************************
            ' Selects the parent XPathNodeIterator with the passed in values.
            ' This was done in two steps. First a description in a String Then the MoveNext was 
            ' performed to put it into motion. The Current method is what actually is selected.
            ' If your current does not have children there will be trouble.
            ' You cannont get to an element that does not have a parent or a child.
            '************************************************************************************
            objNodeIterator = objXPathNav.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)

            'set the node
            objNodeIterator.MoveNext()

            objChildNodes = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)

            ' Walks Name/Type/Value groups. Within each group Name must come first, because it
            ' creates the item; Value then adds it to the list. Type is optional.
            While objChildNodes.MoveNext()
                objParentNodes = objChildNodes.Current.SelectChildren(XPathNodeType.Element)

                While objParentNodes.MoveNext()
                    strNodeName = objParentNodes.Current.Name

                    If strNodeName = "Name" Then
                        objData = New CDataItem
                        objData.ItemA = objParentNodes.Current.Value
                    ElseIf strNodeName = "Type" Then
                        objData.ItemB = objParentNodes.Current.Value
                    ElseIf strNodeName = "Value" Then
                        objData.ItemC = objParentNodes.Current.Value
                        objProperties.Add(objData)
                    End If

                    ' The same pattern is read up to two levels deeper. Nested property groups
                    ' therefore land in the same flat list and are matched by name alone.
                    objLabelNodes = objParentNodes.Current.SelectChildren(XPathNodeType.Element)
                    While objLabelNodes.MoveNext()
                        strNodeName = objLabelNodes.Current.Name

                        If strNodeName = "Name" Then
                            objData = New CDataItem
                            objData.ItemA = objLabelNodes.Current.Value
                        ElseIf strNodeName = "Type" Then
                            objData.ItemB = objLabelNodes.Current.Value
                        ElseIf strNodeName = "Value" Then
                            objData.ItemC = objLabelNodes.Current.Value
                            objProperties.Add(objData)
                        End If

                        objTextNodes = objLabelNodes.Current.SelectChildren(XPathNodeType.Element)

                        While objTextNodes.MoveNext()
                            strNodeName = objTextNodes.Current.Name

                            If strNodeName = "Name" Then
                                objData = New CDataItem
                                objData.ItemA = objTextNodes.Current.Value
                            ElseIf strNodeName = "Type" Then
                                objData.ItemB = objTextNodes.Current.Value
                            ElseIf strNodeName = "Value" Then
                                objData.ItemC = objTextNodes.Current.Value
                                objProperties.Add(objData)
                            End If
                        End While

                    End While
                End While
            End While

            LoadingProperties = True
            '************************************************************************************
            'Load the representative values into the output collection for processing
            '************************************************************************************
            For Each objData In objProperties
                Select Case objData.ItemA
                    Case "ActivityTextColor"
                        Try
                            General.ActivityTextColor = MUtilities.GetShortColorString(objData.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(objData.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "ActivityTextCase"
                        Try
                            General.ActivityTextCase = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "HiddenLetters"
                        Try
                            General.HiddenLetters = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "ActivityMaximumWords"
                        Try
                            General.ActivityMaximumWords = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "AnswerColor"
                        Try
                            General.AnswerColor = MUtilities.GetShortColorString(objData.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "Columns"
                        Try
                            General.Columns = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "LineSpacing"
                        Try
                            General.LineSpacing = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "Randomized"
                        Try
                            General.Randomized = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case "GridLineColor"
                        Try
                            GridLines.GridLineColor = MUtilities.GetShortColorString(objData.ItemC)
                        Catch ex As System.Exception
                        End Try
                    Case "GridLineWidth"
                        Try
                            GridLines.GridLineWidth = objData.ItemC
                        Catch ex As System.Exception
                        End Try
                    Case Else
                End Select
            Next
            LoadingProperties = False

            '************************************************************************************
            'If only values are needed then exit before beginning to load the properties
            '************************************************************************************
            If blnLoadSettingsOnly Then
                Exit Sub
            End If
            '************************************************************************************
            'Select the word listing information
            '************************************************************************************

            '************************************************************************************
            'Load the word list
            '************************************************************************************
            objNodeIterator = objXPathNav.SelectDescendants("WordList", "Schoolhouse Technologies", True)

            'set the node
            objNodeIterator.MoveNext()

            ' Items are appended to WordList without clearing it first.
            objChildNodes = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)

            While objChildNodes.MoveNext()
                objItem = New CWordItem
                objParentNodes = objChildNodes.Current.SelectChildren(XPathNodeType.Element)

                While objParentNodes.MoveNext()
                    strWordNodeName = objParentNodes.Current.Name

                    If strWordNodeName = "Word" Then
                        objItem.Word = objParentNodes.Current.Value
                    ElseIf strWordNodeName = "Clue" Then
                        objItem.Clue = objParentNodes.Current.Value
                    ElseIf strWordNodeName = "Selected" Then
                        ' Boolean.Parse throws on anything other than "True" or "False" (any case,
                        ' surrounding spaces allowed). That ends the whole load in the outer
                        ' handler, and the rest of the file goes unread.
                        objItem.Selected = Boolean.Parse(objParentNodes.Current.Value)
                    ElseIf strWordNodeName = "Active" Then
                        objItem.Active = Boolean.Parse(objParentNodes.Current.Value)
                    ElseIf strWordNodeName = "Placed" Then
                        objItem.Placed = Boolean.Parse(objParentNodes.Current.Value)
                    ElseIf strWordNodeName = "WordNumber" Then
                        objItem.WordNumber = CInt(objParentNodes.Current.Value)
                    End If
                End While
                WordList.Add(objItem)
            End While


            '************************************************************************************
            'Load the word list file path
            '************************************************************************************
            objNodeIterator = objXPathNav.SelectDescendants("WordListFilePath", "Schoolhouse Technologies", True)
            'set the node
            objNodeIterator.MoveNext()
            objChildNodes = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)

            While objChildNodes.MoveNext()
                strWordListFilePathName = objChildNodes.Current.Name
                If strWordListFilePathName = "FilePath" Then
                    WordListFilePath = objChildNodes.Current.Value
                End If
            End While


            '************************************************************************************
            'Load the active word list
            '************************************************************************************
            objNodeIterator = objXPathNav.SelectDescendants("ActiveWordList", "Schoolhouse Technologies", True)
            'set the node
            objNodeIterator.MoveNext()
            objChildNodes = objNodeIterator.Current.SelectChildren(XPathNodeType.Element)

            While objChildNodes.MoveNext()
                objItem = New CWordItem
                objParentNodes = objChildNodes.Current.SelectChildren(XPathNodeType.Element)

                While objParentNodes.MoveNext()
                    strNodeName = objParentNodes.Current.Name

                    If strNodeName = "Word" Then
                        objItem.Word = objParentNodes.Current.Value
                    ElseIf strNodeName = "Clue" Then
                        objItem.Clue = objParentNodes.Current.Value
                    End If

                End While
                ' These items are also appended without clearing.
                ActiveWordList.Add(objItem)
            End While

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Restores the filled cells from the saved file instead of generating new ones, so a reopened
    ''' worksheet keeps the same hidden letters. ActivityDataTable must already have its cells.
    ''' </summary>
    Private Sub GetActivityData()
        Try
            Dim DataCell As CCell
            Dim DataLabel As CLabel
            Dim objPage As CPage
            Dim strActivityFilePathName As String = String.Empty
            Dim strCurrentLabel As String = String.Empty
            Dim strCurrentCell As String = String.Empty
            Dim XPathDoc As XPathDocument
            Dim XPathNav As XPathNavigator
            Dim NodeIterator As XPathNodeIterator
            Dim ParentNodes As XPathNodeIterator
            Dim PageNodes As XPathNodeIterator
            Dim LabelNodes As XPathNodeIterator
            Dim TextNodes As XPathNodeIterator

            'Get active document from window
            If ActivityFilePath = String.Empty Then
                strActivityFilePathName = MStart.Workspace.ApplicationDataFolder + "\" + ActivityName.ToLower + ".xml"
            Else
                strActivityFilePathName = ActivityFilePath
            End If

            If File.Exists(strActivityFilePathName) Then

                Try
                    Dim ReaderSettings As New XmlReaderSettings
                    ReaderSettings.DtdProcessing = DtdProcessing.Ignore
                    ReaderSettings.XmlResolver = Nothing
                    Using Reader As XmlReader = XmlReader.Create(strActivityFilePathName, ReaderSettings)
                        XPathDoc = New XPathDocument(Reader)
                    End Using
                Catch ex As System.Exception
                    ' An unreadable file returns quietly and leaves the cells as they were.
                    Return
                End Try

                XPathNav = XPathDoc.CreateNavigator

                '************************************************************************************
                ' Selects the parent XPathNodeIterator with the passed in values.
                ' This was done in two steps. First a description in a String Then the MoveNext was 
                ' performed to put it into motion. The Current method is what actually is selected.
                ' If your current does not have children there will be trouble.
                ' You cannont get to an element that does not have a parent or a child.
                '************************************************************************************

                ParentNodes = XPathNav.SelectDescendants("ActivityData", "Schoolhouse Technologies", True)

                'set the node
                ParentNodes.MoveNext()

                PageNodes = ParentNodes.Current.SelectChildren(XPathNodeType.Element)

                While PageNodes.MoveNext()
                    Try
                        strCurrentCell = PageNodes.Current.Name.ToString
                        ' Element names carry the index: "Cell12" gives cell 12 and "Label2" gives
                        ' the question label. A name that does not parse, or an index past the
                        ' cells, throws. The Try then skips the rest of that cell.
                        DataCell = ActivityDataTable.Cells.Item(CInt(strCurrentCell.Substring(4)))

                        LabelNodes = PageNodes.Current.SelectChildren(XPathNodeType.Element)

                        While LabelNodes.MoveNext()
                            strCurrentLabel = LabelNodes.Current.Name.ToString
                            DataLabel = DataCell.Labels.Item(CInt(strCurrentLabel.Substring(5)))

                            TextNodes = LabelNodes.Current.SelectChildren(XPathNodeType.Element)

                            While TextNodes.MoveNext()
                                Select Case TextNodes.Current.Name
                                    Case "Text"
                                        DataLabel.Text = TextNodes.Current.Value
                                    Case "Original"
                                        DataLabel.OriginalTextCase = TextNodes.Current.Value
                                    Case "State"
                                        DataLabel.Blank = MUtilities.GetBooleanFromString(TextNodes.Current.Value)
                                End Select
                            End While
                        End While
                    Catch ex As System.Exception
                    End Try
                End While

                XPathDoc = Nothing
                XPathNav = Nothing
            End If

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try
            Dim intCell As Integer = 0
            Dim intPage As Integer = 0
            Dim intLabel As Integer = 0
            Dim objPage As CPage
            Dim objProperty As PropertyInfo
            ' Reflection picks up every public property of the runtime type, inherited ones
            ' included. Each is written as a Name/Type/Value group.
            Dim arrObjProperties() As PropertyInfo = Me.GetType.GetProperties()
            Dim DataCell As CCell
            Dim DataLabel As CLabel
            Dim strContentValue As String = String.Empty
            Dim strTypeValue As String = String.Empty
            Dim objItem As CWordItem

            '************************************************************************************
            'Save the passed in settings, they are always needed
            '************************************************************************************

            'Save class properties to file
            objXMLTextWriter.WriteStartElement("ActivitySettings")
            For Each objProperty In arrObjProperties

                'Setup element fpr nest values
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                Select Case objProperty.PropertyType.Name
                    ' Font and Color properties get no Value element.
                    Case "Font", "Color"
                    Case "CHiddenLetterProperties"
                        ' General and GridLines are written as nested groups, which
                        ' LoadActivitySettings reads at its deeper levels.
                        MUtilities.SaveProperties(objXMLTextWriter, General)
                    Case "CGridLineProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, GridLines)
                    Case Else
                        ' Every other property must return a value here. Nothing would throw on
                        ' ToString and end the save in the handler.
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            '************************************************************************************
            'If only values are needed then exit before beginning to save the properties
            '************************************************************************************
            If blnSaveSettingsOnly Then
                ' Settings-only saves stop here and write no cells or word lists.
                Exit Sub
            End If
            '************************************************************************************

            intPage = 0
            intCell = 0

            'Save cells
            objXMLTextWriter.WriteStartElement("ActivityData")
            intCell = 0

            For Each DataCell In ActivityDataTable.Cells

                ' Names follow enumeration position, as in "Cell0" or "Label2". GetActivityData
                ' parses the number after these fixed prefixes, so the prefixes and the label
                ' order must stay in step.
                objXMLTextWriter.WriteStartElement("Cell" & CType(intCell, String))
                intCell += 1

                intLabel = 0

                'Save Labels in each cell
                For Each DataLabel In DataCell.Labels

                    objXMLTextWriter.WriteStartElement("Label" & CType(intLabel, String))

                    'Store the label text values
                    objXMLTextWriter.WriteElementString("Text", DataLabel.Text)
                    objXMLTextWriter.WriteElementString("Original", DataLabel.OriginalTextCase)
                    objXMLTextWriter.WriteElementString("State", DataLabel.Blank.ToString)

                    'End the Label element
                    objXMLTextWriter.WriteEndElement()

                    intLabel += 1
                Next
                'End the Cell element
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            'Save Word List properties
            objXMLTextWriter.WriteStartElement("WordList")
            For Each objItem In WordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objItem.Clue)
                objXMLTextWriter.WriteElementString("Selected", objItem.Selected.ToString)
                objXMLTextWriter.WriteElementString("Active", objItem.Active.ToString)
                objXMLTextWriter.WriteElementString("Placed", objItem.Placed.ToString)
                objXMLTextWriter.WriteElementString("WordNumber", objItem.WordNumber.ToString)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

            objXMLTextWriter.WriteStartElement("WordListFilePath")
            objXMLTextWriter.WriteElementString("FilePath", WordListFilePath)
            objXMLTextWriter.WriteEndElement()

            'Save Active Word List properties
            objXMLTextWriter.WriteStartElement("ActiveWordList")
            For Each objItem In ActiveWordList
                objXMLTextWriter.WriteStartElement("Item")
                objXMLTextWriter.WriteElementString("Word", objItem.Word)
                objXMLTextWriter.WriteElementString("Clue", objItem.Clue)
                objXMLTextWriter.WriteEndElement()
            Next
            objXMLTextWriter.WriteEndElement()

        Catch ex As System.Exception
            ' Only this exact message text is rethrown to the caller. Every other error is handled
            ' here, and the method returns normally.
            If ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            Else
                HandleException(m_strModuleName, ex)
            End If
        Finally
        End Try
    End Sub

#End Region
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try

            Dim objTable As CTable
            Dim objRectangle As CRectangle
            Dim objColumn As CColumn
            Dim objRow As CRow
            Dim objLabel As CLabel
            Dim fontCurrent As Font
            Dim SolidBrush As SolidBrush
            Dim dblSpace As Double
            Dim sngPosY As Single = 0
            Dim sngPosX As Single = 0
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0
            Dim objPen As Pen

            Dim objLine As CLine
            Dim sngStartX As Single = 0
            Dim sngEndX As Single = 0
            Dim sngStartY As Single = 0
            Dim sngEndY As Single = 0


            '************************************************************************************
            ' Resolves rounding issues per each page that was divided without wiping out the line
            '************************************************************************************

            If intPageNumber > ActivityPageTables.Count - 1 Then
                Return
            End If

            MUtilities.CatchFontError()

            '************************************************************************************
            'Cycle through each column and draw it on the page
            '************************************************************************************
            objTable = ActivityPageTables.Item(intPageNumber)

            For Each objColumn In objTable.Columns

                For Each objLabel In objColumn.Labels
                    ' Positions scale with zoom and then shift by the offsets: Left 100 at zoom
                    ' 1.5 with offset 20 lands at 130.
                    sngPosX = CType(objLabel.Left * sngZoom, Single) - intLeftOffSet
                    sngPosY = CType(objLabel.Top * sngZoom, Single) - intTopOffSet
                    fontCurrent = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                    objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                    objStringFormat.Alignment = objLabel.Format.Alignment
                    SolidBrush = New SolidBrush(objLabel.FontColor)
                    ' Number labels are drawn at a point, not inside a box.
                    objGraphics.DrawString(objLabel.Text, fontCurrent, SolidBrush, sngPosX, sngPosY, objStringFormat)
                    fontCurrent.Dispose()
                    SolidBrush.Dispose()
                Next

                'Draw the dispersed information
                For Each objTable In objColumn.Tables

                    For Each objRow In objTable.Rows

                        For Each objLabel In objRow.Labels
                            sngPosX = CType(objLabel.Left * sngZoom, Single) - intLeftOffSet
                            sngPosY = CType(objLabel.Top * sngZoom, Single) - intTopOffSet
                            sngWidth = CType(objLabel.Width * sngZoom, Single)
                            sngHeight = CType(objLabel.Height * sngZoom, Single)
                            If objLabel.Borders.Visible Then
                                ' Border width scales with zoom, as the text does.
                                dblSpace = CType(objLabel.Borders.Width * sngZoom, Single)
                                If objLabel.Borders.Top Then
                                    sngStartX = sngPosX
                                    sngEndX = sngStartX + sngWidth
                                    sngStartY = sngPosY
                                    sngEndY = sngPosY
                                    objPen = New Pen(objLabel.Borders.Color, CType(dblSpace, Single))
                                    objGraphics.DrawLine(objPen, sngStartX, sngStartY, sngEndX, sngEndY)
                                    objPen.Dispose()
                                End If
                                If objLabel.Borders.Left Then
                                    sngStartX = sngPosX
                                    sngEndX = sngPosX
                                    sngStartY = sngPosY
                                    sngEndY = sngPosY + sngHeight
                                    objPen = New Pen(objLabel.Borders.Color, CType(dblSpace, Single))
                                    objGraphics.DrawLine(objPen, sngStartX, sngStartY, sngEndX, sngEndY)
                                    objPen.Dispose()
                                End If
                                If objLabel.Borders.Right Then
                                    sngStartX = sngPosX + sngWidth
                                    sngEndX = sngPosX + sngWidth
                                    sngStartY = sngPosY
                                    sngEndY = sngPosY + sngHeight
                                    objPen = New Pen(objLabel.Borders.Color, CType(dblSpace, Single))
                                    objGraphics.DrawLine(objPen, sngStartX, sngStartY, sngEndX, sngEndY)
                                    objPen.Dispose()
                                End If
                                If objLabel.Borders.Bottom Then
                                    sngStartX = sngPosX
                                    sngEndX = sngPosX + sngWidth
                                    sngStartY = sngPosY + sngHeight
                                    sngEndY = sngPosY + sngHeight
                                    objPen = New Pen(objLabel.Borders.Color, CType(dblSpace, Single))
                                    objGraphics.DrawLine(objPen, sngStartX, sngStartY, sngEndX, sngEndY)
                                    objPen.Dispose()
                                End If
                            End If
                            ' Hidden letters keep their boxes, but their text is drawn only when
                            ' answers are shown.
                            If objLabel.Answer And Not MGlobalVariables.Global.ShowAnswers Then
                            Else
                                Dim drawRect As New RectangleF(sngPosX, sngPosY, sngWidth, sngHeight)

                                fontCurrent = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)


                                objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                                objStringFormat.Alignment = objLabel.Format.Alignment
                                SolidBrush = New SolidBrush(objLabel.FontColor)
                                objGraphics.DrawString(objLabel.Text, fontCurrent, SolidBrush, drawRect, objStringFormat)
                                fontCurrent.Dispose()
                                SolidBrush.Dispose()
                            End If

                        Next
                    Next
                Next
            Next

        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        Finally
        End Try
    End Sub
End Class
