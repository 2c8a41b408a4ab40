' Builds and paints the clue section of a crossword worksheet. LoadClues copies settings from the
' parent activity and turns its crosswords into two columns of cells, each a heading cell followed
' by numbered clue cells. It then calls FormatClues to size the cells and place the columns side
' by side, and ProcessClues to split them over per-page tables. The taller column is laid out
' first and may add pages through the parent, and the other column then fills the same tables.
' Layout is computed only in LoadClues, so Draw paints whatever the last LoadClues produced, one
' table per requested page.
Option Explicit On 

Imports System.Drawing   '  needed for the Graphics datatype

''' <summary>
''' All layout state lives in the column collections and Tables, and each LoadClues call clears and
''' rebuilds them.
''' </summary>
Public Class CCrosswordClues

    Private m_strModuleName As String = "CCrosswordClues"

    ''' <summary>
    ''' Column cells in display order: index 0 is the heading cell, and the rest are clues in
    ''' ascending number order.
    ''' </summary>
    Private _cluesAcross As New CCellCollection
    Private _cluesDown As New CCellCollection
    ''' <summary>
    ''' Across cells followed by down cells. The layout and drawing code in this class works from
    ''' CluesAcross, CluesDown and Tables instead.
    ''' </summary>
    Private _cluesAll As New CCellCollection

    Private _strAcrossHeading As String = "Across"
    Private _strDownHeading As String = "Down"

    Private _layout As LayoutEnum = LayoutEnum.CluesBeginPg2
    ''' <summary>
    ''' Holds the clue region of each page. Table 0 sits below the crossword grid on page 0, and
    ''' later tables fill a whole page work area.
    ''' </summary>
    Private _tables As New CTableCollection
    ''' <summary>
    ''' Copied from page 0 in LoadClues; FormatClues splits this width into the two columns.
    ''' </summary>
    Private _sngWidth As Single = 0
    Private _sngLeft As Single = 0

    ''' <summary>
    ''' Clue text font and color, copied in LoadClues and applied to every non-heading label in
    ''' FormatClues.
    ''' </summary>
    Private _font As Font
    Private _color As Color
    Private _headingFont As Font
    Private _headingColor As Color

    Private _pages As CPageCollection
    ''' <summary>
    ''' When False, LoadClues stops right after clearing and Draw paints nothing.
    ''' </summary>
    Private _visible As Boolean

    Public Property CluesAcross() As CCellCollection
        Get
            Return _cluesAcross
        End Get
        Set(ByVal Value As CCellCollection)
            _cluesAcross = Value
        End Set
    End Property

    Public Property Pages() As CPageCollection
        Get
            Return _pages
        End Get
        Set(ByVal Value As CPageCollection)
            _pages = Value
        End Set
    End Property

    Public Property CluesDown() As CCellCollection
        Get
            Return _cluesDown
        End Get
        Set(ByVal Value As CCellCollection)
            _cluesDown = Value
        End Set
    End Property

    Public Property CluesAll() As CCellCollection
        Get
            Return _cluesAll
        End Get
        Set(ByVal Value As CCellCollection)
            _cluesAll = Value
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

    Public Property AcrossHeading() As String
        Get
            Return _strAcrossHeading
        End Get
        Set(ByVal Value As String)
            _strAcrossHeading = Value
        End Set
    End Property

    Public Property DownHeading() As String
        Get
            Return _strDownHeading
        End Get
        Set(ByVal Value As String)
            _strDownHeading = Value
        End Set
    End Property

    Public Enum LayoutEnum As Integer
        CluesBeginPg1
        CluesBeginPg2
    End Enum

    Public Property Layout() As LayoutEnum
        Get
            Return _layout
        End Get
        Set(ByVal Value As LayoutEnum)
            _layout = Value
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

    Public Property HeadingFont() As Font
        Get
            Return _headingFont
        End Get
        Set(ByVal Value As Font)
            _headingFont = Value
        End Set
    End Property

    Public Property HeadingColor() As Color
        Get
            Return _headingColor
        End Get
        Set(ByVal value As Color)
            _headingColor = value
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

    ''' <summary>
    ''' Rebuilds every clue structure from objParent. Clearing comes first, so a hidden clue section
    ''' leaves empty collections and tables, and nothing from an earlier load survives.
    ''' </summary>
    Public Sub LoadClues(ByVal objParent As CCrosswordActivity)

        Try
            Me.CluesAcross.Clear()
            Me.CluesDown.Clear()
            Me.CluesAll.Clear()
            Me.Tables.Clear()

            ' GetBooleanFromYesNo turns the stored yes/no setting into the visibility flag.
            Me.Visible = GetBooleanFromYesNo(objParent.Clues.CluesVisible)

            If Not Me.Visible Then
                Exit Sub
            End If

            Me.Font = objParent.Clues.MyCluesFont
            Me.Color = objParent.Clues.MyCluesColor
            Me.AcrossHeading = objParent.Clues.Headings.CluesHeadingAcross
            Me.DownHeading = objParent.Clues.Headings.CluesHeadingDown

            Me.HeadingFont = objParent.Clues.Headings.MyCluesHeadingFont
            Me.HeadingColor = objParent.Clues.Headings.MyCluesHeadingColor
            ' Both columns on every page take their left edge and width from page 0.
            Me.Width = objParent.Pages(0).Width
            Me.Left = objParent.Pages(0).Left


            Dim intCount As Integer = 0

            Dim exLabels As New CLabelCollection
            Dim exCell As New CCell
            Dim exLabel As New CLabel

            ' The heading cell gets an empty first label in the number slot and the heading text
            ' as its second label. Every cell therefore has exactly two labels, which FormatClues
            ' and ProcessClues read as Labels(0) and Labels(1).
            exCell.Labels.Add(exLabel)
            exLabel = New CLabel
            exLabel.Text = Me.AcrossHeading
            exCell.Labels.Add(exLabel)

            Me.CluesAcross.Add(exCell)

            Dim objCrossword As CCrossword
            Dim intLoop As Integer

            ' For each clue number n from 1 to the crossword count, the inner scan takes the first
            ' across entry whose IndexNumber is n, and Exit For leaves only the inner loop. Clues
            ' thus come out in ascending number order whatever the collection order. Example: with
            ' entries numbered 1 across, 2 down and 3 across, this column gets the heading, then 1
            ' and 3, and the down loop gets 2.
            For intCount = 0 To objParent.MyCrosswords.Count - 1
                For Each objCrossword In objParent.MyCrosswords
                    If objCrossword.Orientation = "across" Then
                        If objCrossword.IndexNumber = intCount + 1 Then
                            exCell = New CCell
                            exLabel = New CLabel
                            ' The number label is drawn at a point without wrapping, while the
                            ' clue label below is drawn inside its rectangle so long clues wrap
                            ' within the column.
                            exLabel.DrawInRectangle = False
                            exLabel.Text = (intCount + 1) & ". "
                            exCell.Labels.Add(exLabel)
                            exLabel = New CLabel
                            exLabel.DrawInRectangle = True
                            ' An entry without a clue shows its answer word instead.
                            If objCrossword.Clue = String.Empty Then
                                exLabel.Text = objCrossword.Word
                            Else
                                exLabel.Text = objCrossword.Clue
                            End If
                            exCell.Labels.Add(exLabel)
                            Me.CluesAcross.Add(exCell)

                            Exit For
                        End If
                    End If
                Next
            Next


            ' Builds the down column the same way as the across column, a heading cell and then
            ' numbered clues, matching Orientation "down".
            exCell = New CCell
            exLabel = New CLabel
            exCell.Labels.Add(exLabel)
            exLabel = New CLabel
            exLabel.Text = Me.DownHeading
            exCell.Labels.Add(exLabel)
            Me.CluesDown.Add(exCell)

            For intCount = 0 To objParent.MyCrosswords.Count - 1
                For Each objCrossword In objParent.MyCrosswords
                    If objCrossword.Orientation = "down" Then
                        If objCrossword.IndexNumber = intCount + 1 Then
                            exCell = New CCell
                            exLabel = New CLabel
                            exLabel.DrawInRectangle = False
                            exLabel.Text = (intCount + 1) & ". "
                            exCell.Labels.Add(exLabel)
                            exLabel = New CLabel
                            exLabel.DrawInRectangle = True
                            If objCrossword.Clue = String.Empty Then
                                exLabel.Text = objCrossword.Word
                            Else
                                exLabel.Text = objCrossword.Clue
                            End If
                            exCell.Labels.Add(exLabel)
                            Me.CluesDown.Add(exCell)
                            Exit For
                        End If
                    End If
                Next
            Next

            Dim exCellSave As CCell

            ' Across cells go in first and then down cells, so CluesAll keeps both columns in
            ' display order.
            For Each exCell In Me.CluesAcross
                exCellSave = New CCell
                exCellSave = exCell
                Me.CluesAll.Add(exCellSave)
            Next

            For Each exCell In Me.CluesDown
                exCellSave = New CCell
                exCellSave = exCell
                Me.CluesAll.Add(exCellSave)
            Next

            ' FormatClues must run before ProcessClues, because page breaking compares each cell's
            ' Height and that value is set only during formatting.
            FormatClues()
            ProcessClues(objParent)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the clue width into two columns with a 30-unit gap, across on the left and down on
    ''' the right. Example: Width 600 and Left 50 give across cells Left 50 and Width 285, and down
    ''' cells Left 365 and Width 285, ending at 650.
    ''' </summary>
    Private Sub FormatClues()
        Try
            Dim intCount As Integer = 0

            For Each exCell As CCell In CluesAcross
                exCell.Width = (Me.Width / 2) - 15
                exCell.Left = Me.Left
                With exCell.Labels(0)
                    .Font = Me.Font
                    .FontColor = Me.Color
                    .Left = exCell.Left
                    ' The number label is exactly as wide as its text. The clue label starts right
                    ' after it and takes the rest of the cell width.
                    .Width = GetStringWidth(.Text, Me.Font)
                End With
                With exCell.Labels(1)
                    ' Position 0 is the heading cell, so only its second label gets the heading
                    ' font and color; its empty number label still uses the clue font.
                    If intCount = 0 Then
                        .Font = Me.HeadingFont
                        .FontColor = Me.HeadingColor
                    Else
                        .Font = Me.Font
                        .FontColor = Me.Color
                    End If
                    .Left = exCell.Labels(0).Left + exCell.Labels(0).Width
                    .Width = CInt(exCell.Width - exCell.Labels(0).Width)
                    ' The cell is as tall as its clue label plus padding: 4 in this column and 5
                    ' in the down column. This is the height ProcessClues uses for page breaking.
                    ' The number label is drawn at a point, so its height is not set.
                    .Height = GetLabelHeight(exCell.Labels(1)) + 4
                    exCell.Height = .Height
                End With

                intCount += 1
            Next

            intCount = 0

            For Each exCell As CCell In CluesDown
                exCell.Width = (Me.Width / 2) - 15
                exCell.Left = Me.Left + (Me.Width / 2) + 15
                With exCell.Labels(0)
                    .Font = Me.Font
                    .FontColor = Me.Color
                    .Left = exCell.Left
                    .Width = GetStringWidth(.Text, Me.Font)
                End With
                With exCell.Labels(1)


                    If intCount = 0 Then
                        .Font = Me.HeadingFont
                        .FontColor = Me.HeadingColor
                    Else
                        .Font = Me.Font
                        .FontColor = Me.Color
                    End If
                    .Left = exCell.Labels(0).Left + exCell.Labels(0).Width
                    .Width = CInt(exCell.Width - exCell.Labels(0).Width)

                    .Height = GetLabelHeight(exCell.Labels(1)) + 5
                    exCell.Height = .Height
                End With

                intCount += 1
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sums each column's cell heights and returns True when the across column is at least as tall,
    ''' so a tie favours across. ProcessClues uses the result to choose which column to lay out
    ''' first. If an exception is handled, the function ends without a Return and yields False.
    ''' </summary>
    Public Function GetVerticalSpace() As Boolean
        Try
            Dim sngLargestAcross As Single = 0
            Dim sngLargestDown As Single = 0

            For Each exCell As CCell In Me.CluesAcross
                sngLargestAcross += exCell.Height
            Next

            For Each exCell As CCell In Me.CluesDown
                sngLargestDown += exCell.Height
            Next

            If sngLargestAcross >= sngLargestDown Then
                Return True
            End If

            Return False

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Places the taller column first, so it usually creates the pages. The second column
    ''' reuses the tables it created and adds a page only when it needs more. Every new table
    ''' is paired with a new page, which keeps Tables(i) on page i, the index Draw relies on.
    ''' </summary>
    Private Sub ProcessClues(ByVal objParent As CCrosswordActivity)
        Try
            Dim intTableNumber As Integer = 0
            Dim sngTableTop As Single = 0
            Dim sngRemainingHeight As Single = 0
            Dim sngRemainingHeightSaved As Single = 0
            Dim intPageNumber As Integer = 0
            Dim blnIsAcross As Boolean = False
            Dim objCells As CCellCollection
            Dim objCell As CCell
            Dim objTable As CTable
            Dim objLabel As CLabel
            Dim objWorkAreaRectangle As CTable
            Dim objCurrentTable As CTable
            Dim sngClueHeadingHeight As Single

            Dim intSecondGroupBeginPage As Integer = 0

            Dim intCount As Integer = 0

            ' Page 0's work area frames the first table, and this variable is replaced each time a
            ' page is added.
            objWorkAreaRectangle = objParent.Pages(0).WorkArea

            Dim intCrossCount As Integer = 0
            Dim intDownCount As Integer = 0

            blnIsAcross = GetVerticalSpace()

            If blnIsAcross Then
                objCells = Me.CluesAcross
            Else
                objCells = Me.CluesDown
            End If


            ' The first table fills page 0 below the crossword grid, with a 20-unit gap. Example:
            ' a work area with Top 72 and Height 900 and a 400-high grid give a table at Top 492
            ' with Height 480.
            objTable = New CTable
            objTable.Width = objWorkAreaRectangle.Width
            objTable.Height = objWorkAreaRectangle.Height - objParent.CrosswordTable.Height - 20
            objTable.Left = objWorkAreaRectangle.Left
            objTable.Top = objWorkAreaRectangle.Top + objParent.CrosswordTable.Height + 20
            Me.Tables.Add(objTable)

            intTableNumber = 0
            objCurrentTable = Me.Tables(intTableNumber)
            sngTableTop = objCurrentTable.Top
            sngRemainingHeight = objCurrentTable.Height

            intPageNumber = 0

            For Each objCell In objCells
                ' Applies only to the first cell, the heading, and only when the heading text is
                ' not empty and at least one clue follows. If the rest of the table cannot hold
                ' the heading plus the first clue's label height, a new page starts so the heading
                ' is not left alone at the bottom. FormatClues made that label height equal to the
                ' first clue cell's height.
                If intCrossCount = 0 Then
                    If objCell.Labels(1).Text <> String.Empty Then
                        If objCells.Count > 1 Then
                            sngClueHeadingHeight = objCells(1).Labels(1).Height

                            If sngRemainingHeight < objCell.Height + sngClueHeadingHeight Then
                                intPageNumber += 1

                                ' In this pass intPageNumber moves in step with intTableNumber,
                                ' which keeps table i on page i.
                                objParent.AddNewPage()
                                objWorkAreaRectangle = objParent.Pages(intPageNumber).WorkArea

                                objTable = New CTable
                                objTable.Width = objWorkAreaRectangle.Width
                                objTable.Left = objWorkAreaRectangle.Left
                                objTable.Top = objWorkAreaRectangle.Top
                                objTable.Height = objWorkAreaRectangle.Height
                                Me.Tables.Add(objTable)

                                sngRemainingHeightSaved += objTable.Height

                                intTableNumber += 1
                                objCurrentTable = Me.Tables(intTableNumber)
                                sngTableTop = objCurrentTable.Top
                                sngRemainingHeight = objCurrentTable.Height

                                ' Both columns then begin on table 1, and table 0 below the grid
                                ' stays empty.
                                intSecondGroupBeginPage = 1

                            End If
                        End If
                    End If
                End If

                ' A cell that does not fit in the remaining height opens a new page and table.
                ' Nothing splits a cell, so one taller than a whole work area is still placed on
                ' the new table.
                If sngRemainingHeight < objCell.Height Then
                    intPageNumber += 1

                    objParent.AddNewPage()
                    objWorkAreaRectangle = objParent.Pages(intPageNumber).WorkArea

                    objTable = New CTable
                    objTable.Width = objWorkAreaRectangle.Width
                    objTable.Left = objWorkAreaRectangle.Left
                    objTable.Top = objWorkAreaRectangle.Top
                    objTable.Height = objWorkAreaRectangle.Height

                    Me.Tables.Add(objTable)

                    sngRemainingHeightSaved += objTable.Height

                    intTableNumber += 1
                    objCurrentTable = Me.Tables(intTableNumber)
                    sngTableTop = objCurrentTable.Top
                    sngRemainingHeight = objCurrentTable.Height
                End If

                ' The cell and all its labels share one top so that the number and the clue text
                ' line up. The running top then moves down by the cell height.
                objCell.Top = sngTableTop
                For Each objLabel In objCell.Labels
                    objLabel.Top = sngTableTop
                Next

                objCurrentTable.Cells.Add(objCell)
                sngTableTop = objCell.Top + objCell.Height
                ' In this pass cells stack with no gaps, so the sum of their heights is the used
                ' height.
                objCurrentTable.ActualHeight += objCell.Height
                sngRemainingHeight -= objCell.Height

                intCrossCount += 1

            Next

            If blnIsAcross Then
                objCells = Me.CluesDown
            Else
                objCells = Me.CluesAcross
            End If

            ' The second column restarts at the first table the first column used, table 0 or 1,
            ' with that table's full height. It therefore runs beside the first column, not below
            ' it.
            intTableNumber = intSecondGroupBeginPage
            intCrossCount = 0


            objCurrentTable = Me.Tables(intTableNumber)
            sngTableTop = objCurrentTable.Top
            sngRemainingHeight = objCurrentTable.Height

            For Each objCell In objCells

                ' Moves on to the next table, adding a page when the first pass made too few.
                If sngRemainingHeight < objCell.Height Then
                    intTableNumber += 1
                    If intTableNumber >= Me.Tables.Count Then
                        ' intPageNumber still holds the last page index from the first pass, so
                        ' the added page is the next one. The new table lands at index
                        ' intTableNumber, which matches that page.
                        intPageNumber += 1

                        objParent.AddNewPage()
                        objWorkAreaRectangle = objParent.Pages(intPageNumber).WorkArea

                        objTable = New CTable
                        objTable.Width = objWorkAreaRectangle.Width
                        objTable.Left = objWorkAreaRectangle.Left
                        objTable.Top = objWorkAreaRectangle.Top
                        objTable.Height = objWorkAreaRectangle.Height

                        Me.Tables.Add(objTable)
                    End If
                    objCurrentTable = Me.Tables(intTableNumber)
                    sngTableTop = objCurrentTable.Top
                    sngRemainingHeight = objCurrentTable.Height
                End If

                objCell.Top = sngTableTop
                For Each objLabel In objCell.Labels
                    objLabel.Top = sngTableTop
                Next

                objCurrentTable.Cells.Add(objCell)
                sngTableTop = objCell.Top + objCell.Height
                ' Both columns share each table, so its used height is whichever column reaches
                ' lower. Example: a table at Top 492 whose first column used 300 gets ActualHeight
                ' 350 once a second-column cell ends at 842.
                objCurrentTable.ActualHeight = Math.Max(objCurrentTable.ActualHeight, sngTableTop - objCurrentTable.Top)
                sngRemainingHeight -= objCell.Height

                intCrossCount += 1
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.m_strModuleName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Paints the cells of the table whose index equals intPageNumber, and a page number with no
    ''' table draws nothing. Each label's box is scaled by sngZoom and then shifted by the offsets:
    ''' a label Top of 500 at zoom 1.5 with top offset 100 is drawn at 650.
    ''' </summary>
    Public Sub Draw(ByVal intPageNumber As Integer, _
                    ByVal objGraphics As Graphics, _
                    ByVal intLeftOffSet As Integer, _
                    ByVal intTopOffSet As Integer, _
                    ByVal sngZoom As Single, _
                    ByVal objStringFormat As StringFormat)
        Try
            If Not Me.Visible Then
                Exit Sub
            End If

            If intPageNumber < Tables.Count Then
                For Each exCell As CCell In Tables(intPageNumber).Cells
                    For Each exLabel As CLabel In exCell.Labels
                        Dim sngTop As Single = exLabel.Top * sngZoom - intTopOffSet
                        Dim sngLeft As Single = exLabel.Left * sngZoom - intLeftOffSet
                        Dim sngWidth As Single = exLabel.Width * sngZoom
                        Dim sngHeight As Single = exLabel.Height * sngZoom
                        Dim rectDraw As RectangleF = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)
                        ' A font at the zoomed size is created for each label and disposed after
                        ' drawing along with the brush, so the label's own font stays unchanged.
                        Dim fontDrawing As Font = New Font(exLabel.Font.Name, exLabel.Font.Size * sngZoom, exLabel.Font.Style)

                        ' The caller's StringFormat is reused and each label overwrites its
                        ' alignments, so it returns holding the last label's settings.
                        objStringFormat.LineAlignment = exLabel.Format.LineAlignment
                        objStringFormat.Alignment = exLabel.Format.Alignment

                        Dim myBrush As SolidBrush
                        myBrush = New SolidBrush(exLabel.FontColor)
                        ' Labels marked DrawInRectangle wrap inside their scaled box. Other labels
                        ' are drawn from their top-left point without a width limit.
                        If exLabel.DrawInRectangle Then
                            objGraphics.DrawString(exLabel.Text, _
                                                fontDrawing, _
                                                myBrush, _
                                                    rectDraw, _
                                                    objStringFormat)
                        Else
                            objGraphics.DrawString(exLabel.Text, _
                                                fontDrawing, _
                                                myBrush, _
                                                    sngLeft, _
                                                    sngTop, _
                                                    objStringFormat)

                        End If
                        myBrush.Dispose()
                        fontDrawing.Dispose()
                    Next
                Next
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.m_strModuleName, ex)
        End Try

    End Sub
End Class
