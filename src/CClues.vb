' Lays out a numbered two-column list of clues across one or more pages, then draws that list for
' a requested page. Build stores the layout settings and makes one cell per word, holding a number
' label and a text label. FormatClues sizes those cells, and ProcessClues flows them into CTable
' objects kept in Tables at the index of their page, asking the parent CActivity for extra pages
' as the columns fill. Draw reads only Tables, so nothing shows until Build has run.
Option Strict On
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Public Class CClues
    Private m_strModuleName As String = "CClues"

    ''' <summary>
    ''' One cell per word, in word order; ProcessClues adds these same cell objects to the table
    ''' columns, so positions set there also show through this collection.
    ''' </summary>
    Private _cells As New CCellCollection
    Private _column2Cells As New CCellCollection
    ''' <summary>
    ''' One table per page, indexed by page number; pages before StartingPage hold empty tables so
    ''' the index still lines up for Draw.
    ''' </summary>
    Private _tables As New CTableCollection

    Private _sngWidth As Single = 0
    Private _sngLeft As Single = 0
    ''' <summary>
    ''' Top and height of the space left for clues on the starting page; later pages take their size
    ''' from the table returned by the parent's AddNewPage.
    ''' </summary>
    Private _startPageTop As Single = 0
    Private _startPageHeight As Single = 0

    Private _font As Font
    Private _color As Color
    Private _visible As Boolean
    Private _objParent As CActivity
    ''' <summary>
    ''' Page index where the clues begin; ProcessClues raises it by one when even the first clue
    ''' does not fit on that page.
    ''' </summary>
    Private _intStartingPage As Integer = 0

#Region "Properties"
    Public Property Parent() As CActivity
        Get
            Return _objParent
        End Get
        Set(ByVal Value As CActivity)
            _objParent = Value
        End Set
    End Property
    Public Property Cells() As CCellCollection
        Get
            Return _cells
        End Get
        Set(ByVal Value As CCellCollection)
            _cells = Value
        End Set
    End Property
    Public Property Column2Cells() As CCellCollection
        Get
            Return _column2Cells
        End Get
        Set(ByVal Value As CCellCollection)
            _column2Cells = Value
        End Set
    End Property
    Public Property Tables() As CTableCollection
        Get
            Return _tables
        End Get
        Set(ByVal Value As CTableCollection)
            _tables = Value
        End Set
    End Property
    Public Property Width() As Single
        Get
            Return _sngWidth
        End Get
        Set(ByVal Value As Single)
            _sngWidth = Value
        End Set
    End Property
    Public Property Left() As Single
        Get
            Return _sngLeft
        End Get
        Set(ByVal Value As Single)
            _sngLeft = Value
        End Set
    End Property
    Public Property StartPageTop() As Single
        Get
            Return _startPageTop
        End Get
        Set(ByVal Value As Single)
            _startPageTop = Value
        End Set
    End Property
    Public Property StartPageHeight() As Single
        Get
            Return _startPageHeight
        End Get
        Set(ByVal Value As Single)
            _startPageHeight = Value
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property
    Public Property StartingPage() As Integer
        Get
            Return _intStartingPage
        End Get
        Set(ByVal Value As Integer)
            _intStartingPage = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The settings are stored first because FormatClues and ProcessClues read them back through
    ''' the properties; the cells are then rebuilt from the word list and laid out again.
    ''' </summary>
    Public Sub Build(ByVal objParent As CActivity, _
                     ByVal objWordList As CWordList, _
                     ByVal blnVisible As Boolean, _
                     ByVal objFont As Font, _
                     ByVal objColor As Color, _
                     ByVal sngWidth As Single, _
                     ByVal sngLeft As Single, _
                     ByVal sngStartPageTop As Single, _
                     ByVal sngStartPageHeight As Single, _
                     ByVal intStartingPage As Integer)
        Try
            Parent = objParent
            Visible = blnVisible
            Font = objFont
            Color = objColor
            Width = sngWidth
            Left = sngLeft
            StartPageTop = sngStartPageTop
            StartPageHeight = sngStartPageHeight
            StartingPage = intStartingPage

            Dim objCell As CCell
            Dim objLabel As CLabel
            Cells.Clear()
            Dim intPartitions As Integer
            Dim intColumnCount As Integer
            intPartitions = EvenDistribution(objWordList.Count, 2)
            intColumnCount = 0

            ' DETERMINE THE AMOUNT OF CELLS
            Dim objLabels As New CLabelCollection
            For intColumnCount = 0 To objWordList.Count - 1
                ' CREATE THE LABELS
                objCell = New CCell
                objLabel = New CLabel()
                objLabel.DrawInRectangle = False
                ' This number is provisional and is rewritten in ProcessClues once the cells have
                ' been placed.
                objLabel.Text = CStr(intColumnCount + 1) & ". "

                ' ADD THEM TO THE CELL
                objCell.Labels.Add(objLabel)

                ' CREATE THE LABELS
                objLabel = New CLabel()
                ' The text label is drawn inside its rectangle so long clues wrap within the label
                ' width, while the number label is drawn at a point.
                objLabel.DrawInRectangle = True

                ' set hints
                If objWordList.Item(intColumnCount).Clue = String.Empty Then
                    objLabel.Text = objWordList.Item(intColumnCount).Word
                Else
                    objLabel.Text = objWordList.Item(intColumnCount).Clue
                End If
                ' ADD THEM TO THE CELL
                objCell.Labels.Add(objLabel)


                ' ADD EACH CELL TO A LIST
                Cells.Add(objCell)
            Next

            FormatClues()
            ProcessClues()
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Gives each cell its first-pass size: half the total width less a 15-unit gutter, with the
    ''' text label placed right after a number slot wide enough for "999". For example, Width 600
    ''' gives cells 285 wide, and if "999" measures 30 the text label is 255 wide. The cell height
    ''' comes from the text label's measured height plus 4, and ProcessClues uses that height to
    ''' fill the columns.
    ''' </summary>
    Private Sub FormatClues()
        Try
            Dim intRowCount As Integer = 0

            For Each objCell As CCell In Cells
                objCell.Width = (Width / 2) - 15
                objCell.Left = Left

                Dim objNumberLabel As CLabel = objCell.Labels(0)
                objNumberLabel.Font = Font
                objNumberLabel.FontColor = Color
                objNumberLabel.Left = objCell.Left
                objNumberLabel.Width = GetStringWidth("999", Font)

                Dim objFiller As CLabel = objCell.Labels(1)
                objFiller.Font = Font
                objFiller.FontColor = Color
                objFiller.Left = objCell.Labels(0).Left + objCell.Labels(0).Width
                objFiller.Width = CInt(objCell.Width - objCell.Labels(0).Width)
                objFiller.Height = GetLabelHeight(objFiller) + 4
                objCell.Height = objFiller.Height
                intRowCount += 1
            Next objCell

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the formatted cells top to bottom in a left and a right column, moving to the right
    ''' column when the left one reaches its share of cells or runs out of space, and to a new page
    ''' when the right column runs out. It then sets each table's used height, renumbers the clues
    ''' and right-aligns the numbers.
    ''' </summary>
    Private Sub ProcessClues()
        Try
            Dim intRowCount As Integer = 0, intColumnCount As Integer = 0, intCount As Integer = 0
            Dim intTableCount As Integer = 0, intMaxRow As Integer = 0, intMissingStuff As Integer = 0
            Dim intPartitions As Integer
            Dim intLoopCount As Integer

            Dim intLastCellBottom As Single = 0
            Dim sngHeight As Single
            Dim sngTotalHeight As Single = 0
            Dim sngNumWidth As Single = 0
            Dim intRemainder As Integer = 0
            Dim blnFilledColumn As Boolean = False
            Dim intColumn As Integer = 0
            Dim intMaxRows As Integer = 0
            Dim intWordCount As Integer
            Dim intSubtractor As Integer = 0
            Dim objCell As CCell
            Dim objLabel As CLabel
            ' REMOVE ANY TRAILING TABLES BEFORE WE GO ON
            Tables.Clear()
            Dim objTable As CTable
            Dim objNewPage As CTable
            ' MAKE SURE WE HAVE ENOUGH TABLES 
            For intTableCount = 0 To StartingPage
                objTable = New CTable()
                Tables.Add(objTable)
            Next
            intTableCount = StartingPage
            objTable = Tables.Item(intTableCount)
            objTable.Width = Width
            ' The table starts 15 units below the given top and is 15 shorter, so it still ends at
            ' StartPageTop + StartPageHeight.
            objTable.Height = StartPageHeight - 15
            objTable.Left = Left
            objTable.Top = StartPageTop + 15

            Dim objColumn As CColumn
            objColumn = New CColumn
            objColumn.Left = objTable.Left
            ' Two equal columns split the width: with Left 100 and Width 600 they start at 100 and
            ' 400, each 300 wide.
            objColumn.Width = objTable.Width / 2
            objTable.Columns.Add(objColumn)

            objColumn = New CColumn
            objColumn.Left = objTable.Left + ((objTable.Width) / 2)
            objColumn.Width = (objTable.Width) / 2
            objTable.Columns.Add(objColumn)

            intLastCellBottom = objTable.Top
            sngHeight = objTable.Height

            Dim intCellCount As Integer = Cells.Count

            ' Only the first cell is tested here; if it cannot fit in an empty column on the
            ' starting page, the whole list moves to a fresh page.
            If intCellCount > 0 AndAlso sngHeight < Cells.Item(0).Height Then
                ' TOO BIG THEN BREAK IT TO A NEW TABLE
                StartingPage += 1

                objNewPage = Parent.AddNewPage
                ' SETUP THE TABLE 
                objTable = New CTable
                objTable.Width = objNewPage.Width
                objTable.Left = objNewPage.Left
                objTable.Top = objNewPage.Top
                objTable.Height = objNewPage.Height

                objColumn = New CColumn
                objColumn.Left = objTable.Left
                objColumn.Width = (objTable.Width) / 2
                objTable.Columns.Add(objColumn)

                objColumn = New CColumn
                objColumn.Left = objTable.Left + ((objTable.Width) / 2)
                objColumn.Width = (objTable.Width) / 2
                objTable.Columns.Add(objColumn)

                'keeps track of the heights in case we have multiple tables
                sngTotalHeight += objTable.Height
                intLastCellBottom = objTable.Top
                sngHeight = objTable.Height
                ' Tables already held entries 0 to the old StartingPage, so this Add puts the new
                ' table at the incremented StartingPage and leaves the old starting table empty.
                Tables.Add(objTable)
            End If
            sngHeight = objTable.Height
            ' This is the number of cells the left column takes before the layout switches to the
            ' right column, as EvenDistribution gives it for two columns.
            intPartitions = EvenDistribution(intCellCount, 2)
            intLoopCount = StartingPage
            intColumn = 0
            intWordCount = 0
            For Each objCell In Cells
                ' When the cell does not fit in the space left in its column, a left column gives
                ' way to the right column of the same table, and a right column gives way to a new
                ' page.
                If sngHeight < objCell.Height Then
                    If intColumn = 0 Then
                        intColumn = 1
                        intLastCellBottom = objTable.Top
                        sngHeight = objTable.Height
                    Else
                        objNewPage = Parent.AddNewPage

                        objTable = New CTable()
                        objTable.Width = objNewPage.Width
                        objTable.Left = objNewPage.Left
                        objTable.Top = objNewPage.Top
                        objTable.Height = objNewPage.Height


                        objColumn = New CColumn()
                        objColumn.Left = objTable.Left
                        objColumn.Width = (objTable.Width) / 2
                        objTable.Columns.Add(objColumn)

                        objColumn = New CColumn()
                        objColumn.Left = objTable.Left + ((objTable.Width) / 2)
                        objColumn.Width = (objTable.Width) / 2
                        objTable.Columns.Add(objColumn)

                        intLastCellBottom = objTable.Top
                        sngHeight = objTable.Height
                        Tables.Add(objTable)

                        intColumn = 0
                        ' The cells still to place, counting this one, are split afresh for the
                        ' new page: if 18 of 30 were placed, the remaining 12 are shared between
                        ' its two columns.
                        intMissingStuff = intCellCount - intCount
                        intPartitions = EvenDistribution(intMissingStuff, 2)
                        intSubtractor = 0

                    End If
                End If
                ' The labels take the cell's top so the number and the text sit on the same row.
                objCell.Top = intLastCellBottom
                For Each objLabel In objCell.Labels
                    objLabel.Top = intLastCellBottom
                Next
                objTable.Columns(intColumn).Cells.Add(objCell)
                ' The next cell starts at this cell's bottom, the column grows by this cell's
                ' height and the remaining space shrinks by it, which keeps the fit test above in
                ' step.
                intLastCellBottom = objCell.Top + objCell.Height
                objTable.Columns(intColumn).Height += objCell.Height
                sngHeight -= objCell.Height
                intCount += 1
                intSubtractor += 1
                ' Reaching the share count moves the later cells to the right column even if the
                ' left one still has room, which balances the columns; in the right column the
                ' count has no effect.
                If intSubtractor = intPartitions Then
                    If intColumn = 0 Then
                        intColumn = 1
                        intLastCellBottom = objTable.Top
                        sngHeight = objTable.Height
                    End If
                End If
            Next objCell

            ' SET EACH TABLE'S ACTUAL HEIGHT TO ITS TALLEST COLUMN
            For Each objTable In Tables
                Dim sngMax As Single = 0
                For Each objColumn In objTable.Columns
                    If objColumn.Height > sngMax Then
                        sngMax = objColumn.Height
                    End If
                Next objColumn
                ' A table's actual height is its taller column, so columns of 400 and 380 give
                ' 400.
                objTable.ActualHeight = sngMax
            Next objTable
            Dim intTotal As Integer
            intTotal = 1
            ' Numbers are reassigned in reading order, table by table, left column before right,
            ' top to bottom, starting at 1; empty placeholder tables add nothing.
            For Each objTable In Tables
                For Each objColumn In objTable.Columns
                    For Each objCell In objColumn.Cells
                        objCell.Labels.Item(0).Text = CStr(intTotal) & ". "
                        intTotal += 1
                    Next objCell
                Next 'objColumn
            Next 'objTable
            ' The reference width is that of the widest expected number: "100." once there are
            ' more than 99 clues, otherwise "99.".
            Dim sngStringWidth As Single
            ' finally set the number widths
            If intCellCount > 99 Then
                sngStringWidth = GetStringWidth("100.", Font)
            Else
                sngStringWidth = GetStringWidth("99.", Font)
            End If
            For Each objTable In Tables
                For Each objColumn In objTable.Columns
                    For Each objCell In objColumn.Cells
                        ' Cells now take their column's width less 15 and its left edge, replacing
                        ' the FormatClues values, so right-column cells move across.
                        objCell.Width = objColumn.Width - 15
                        objCell.Left = objColumn.Left
                        ' widen the numbers
                        objCell.Labels.Item(0).Width = GetStringWidth(objCell.Labels.Item(0).Text, objCell.Labels.Item(0).Font)
                        ' Right-aligns each number against the reference width so the periods line
                        ' up: if "99." is 20 wide and "7. " is 12 wide, the number starts 8 units
                        ' into the cell.
                        objCell.Labels.Item(0).Left = objCell.Left + sngStringWidth - objCell.Labels.Item(0).Width
                        ' The text label starts 3 units after the number's right edge.
                        objCell.Labels.Item(1).Left = objCell.Labels.Item(0).Left + objCell.Labels.Item(0).Width + 3
                    Next 'objCell
                Next 'objColumn
            Next 'objTable

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws only the table stored for the given page; a hidden list or a page number at or past
    ''' Tables.Count draws nothing, and pages before StartingPage hold empty tables.
    ''' </summary>
    Public Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            If Visible Then
                If intPageNumber < Tables.Count Then
                    For Each objColumn As CColumn In Tables.Item(intPageNumber).Columns
                        For Each objCell As CCell In objColumn.Cells
                            For Each objLabel As CLabel In objCell.Labels
                                ' determine the size of the label
                                Dim intLeft As Single = (objLabel.Left * sngZoom) - intLeftOffSet
                                Dim intTop As Single = (objLabel.Top * sngZoom) - intTopOffSet
                                Dim intWidth As Single = (objLabel.Width * sngZoom)
                                Dim intHeight As Single = (objLabel.Height * sngZoom)
                                ' create a Rectangle for the label
                                Dim objLabelBounds As RectangleF
                                objLabelBounds = New RectangleF(intLeft, intTop, intWidth, intHeight)
                                ' determine the label's font
                                Dim objLabelFont As Font
                                ' A font is built at the zoomed size for each label and disposed
                                ' after that label is drawn, along with its brush.
                                objLabelFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                                ' The caller's StringFormat is overwritten with each label's
                                ' alignment, so it keeps the last label's settings after Draw
                                ' returns.
                                objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                                objStringFormat.Alignment = objLabel.Format.Alignment
                                ' draw the label
                                Dim objBrush As New SolidBrush(objLabel.FontColor)
                                ' The rectangle form of DrawString wraps the text within the label
                                ' bounds, while the point form draws from the label's top-left
                                ' corner.
                                If objLabel.DrawInRectangle = True Then
                                    objGraphics.DrawString(objLabel.Text, objLabelFont, objBrush, objLabelBounds, objStringFormat)
                                Else
                                    objGraphics.DrawString(objLabel.Text, objLabelFont, objBrush, intLeft, intTop, objStringFormat)
                                End If
                                objBrush.Dispose()
                                objLabelFont.Dispose()
                            Next
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class
