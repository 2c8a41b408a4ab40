' Lays out a word list as a table of text labels, reports how tall that table will be, and paints
' it at a given zoom and scroll offset. Build and GetRequiredSpace share the same row-count rule,
' including dropping a spare column, so the height one predicts matches the table the other
' builds. Build fills the shared Table with columns, rows and labels and records PageNumber. Draw
' later reads only that Table, and only for the matching page while Visible is True. Visible must
' therefore be True before Build runs, or the table is left empty.
Option Explicit On

Public Class CFrameWordBank

    Private m_strModuleName As String = "CFrameWordBank"

#Region " Variables "

    ''' <summary>
    ''' Holds the last layout in unscaled units. Draw applies zoom and offsets at paint time, so
    ''' nothing stored here depends on zoom.
    ''' </summary>
    Private _table As New CTable

    Private _visible As Boolean = False
    Private _pageNumber As Integer = 0
#End Region

#Region " Properties "

    Public Property Table() As CTable
        Get
            Return Me._table
        End Get
        Set(ByVal value As CTable)
            Me._table = value
        End Set
    End Property
    Public Property PageNumber() As Integer
        Get
            Return Me._pageNumber
        End Get
        Set(ByVal Value As Integer)
            Me._pageNumber = Value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set(ByVal Value As Boolean)
            Me._visible = Value
        End Set
    End Property
#End Region

#Region " Methods "
    Public Sub Build(ByVal sngLeft As Single, ByVal sngWidth As Single, ByVal sngTop As Single, ByVal objWordList As CWordList, ByVal intPage As Integer, ByVal bordercolor As Color, ByVal borderwidth As Single, ByVal bordervisible As String, ByVal textcase As String, ByVal objFont As Font, ByVal intNumberOfColumns As Integer, ByVal objColor As Color)
        Try
            Dim i As Integer
            Dim c As Integer = 0
            Dim r As Integer
            Dim intRows As Integer

            ' Recorded before the early exit, so Draw's page test uses this page even when nothing
            ' is laid out.
            PageNumber = intPage

            ' Cleared first so that an empty list or a hidden bank yields an empty table instead
            ' of the previous layout.
            Table.Columns.Clear()
            Table.Rows.Clear()
            Table.Cells.Clear()

            If objWordList.Count = 0 Or Visible = False Then
                Exit Sub
            End If


            ' The ListBox serves only as an ordered string store. Entry n holds word n in the
            ' chosen case, and the label loop reads it by the same index.
            Dim TempList As New ListBox
            ' Lowercased so settings such as "UPPERCASE" match. A case name not listed leaves
            ' strTemp unchanged, so that entry repeats the previous word, or is empty for the
            ' first word.
            Dim strCase As String = textcase.ToLower
            Dim strTemp As String = String.Empty
            For Each wordItem As CWordItem In objWordList
                Select Case strCase
                    Case Is = "lowercase"
                        strTemp = wordItem.Word.ToLower
                    Case Is = "uppercase"
                        strTemp = wordItem.Word.ToUpper
                    Case Is = "originalcase", "original case"
                        strTemp = wordItem.Word.ToString
                    Case Else
                End Select
                TempList.Items.Add(strTemp)
            Next


            ' Only the exact text "Yes" turns borders on. With borders off the width keeps its
            ' previous value, and the size sums below still use it.
            If bordervisible = "Yes" Then
                Table.Borders.All = True
                Table.Borders.Color = bordercolor
                Table.Borders.Width = borderwidth
            Else
                Table.Borders.All = False
            End If


            ' Every row gets the height of one line of sample text in this font, so all rows are
            ' equal in height.
            Dim sngRowHeight As Single = GetSingleLineStringHeight("SomeText", objFont)
            intRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            ' If one fewer column would still hold every word at the computed row count, a column
            ' is dropped and the rows are recomputed. For example, if EvenDistribution gave 2 rows
            ' for 6 words in 4 columns, 2 × 3 = 6 covers all six, so 3 columns are used. At most
            ' one column is dropped. With one column the test is 0 >= count, which is false for
            ' any non-empty list.
            If intRows * (intNumberOfColumns - 1) >= objWordList.Count Then
                intNumberOfColumns = intNumberOfColumns - 1
                intRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            End If

            Table.Left = sngLeft
            Table.Width = sngWidth
            Table.Top = sngTop
            ' With a line height of 18, 5 rows and a border width of 1, this gives 19 × 5 + 2 =
            ' 97.
            Table.Height = (sngRowHeight + 1) * intRows + Table.Borders.Width * 2

            Dim sngColumnWidth As Single           ' Width of a column
            Dim sngRowWidth As Single              ' Width of each row
            i = 0                   ' Column index
            r = 0                   ' Row index

            ' Calculate height and width of columns
            Dim sngColumnLeft As Single = Table.Left + Table.Borders.Width          ' Left overall edge
            ' Columns share the inner width equally and sit side by side from the left border. A
            ' 500-wide table with a border of 1 and 3 columns gives 498 / 3 = 166 each.
            sngColumnWidth = (Table.Width - Table.Borders.Width * 2) / intNumberOfColumns                ' Width of columns
            Dim sngColumnTop As Single = Table.Top + Table.Borders.Width            ' Column top
            Dim sngColumnHeight As Single = Table.Height - Table.Borders.Width * 2            ' Height of columns

            For i = 0 To intNumberOfColumns - 1
                Dim Column As New CColumn
                Column.Top = sngColumnTop
                Column.Height = sngColumnHeight
                Column.Width = sngColumnWidth
                Column.Left = sngColumnLeft

                sngColumnLeft = sngColumnLeft + sngColumnWidth

                Table.Columns.Add(Column)
            Next

            ' Calculate position and width of rows
            Dim sngRowLeft As Single = Table.Left + Table.Borders.Width             ' Row left
            ' Rows span the full inner width and are stacked from the top border, each one
            ' starting where the previous one ended.
            sngRowWidth = Table.Width - Table.Borders.Width * 2                    ' Width of each row
            Dim sngRowTop As Single = Table.Top + Table.Borders.Width                ' Row top

            For r = 0 To intRows - 1
                Dim Row As New CRow
                Row.Width = sngRowWidth
                Row.Left = sngRowLeft
                Row.Top = sngRowTop
                Row.Height = sngRowHeight + 1      ' add 1 for descender when label size is calculated
                sngRowTop = Row.Top + Row.Height
                Table.Rows.Add(Row)
            Next

            Dim WordIndex As Integer = 0
            ' Words are placed down each column before moving to the next, so the list reads top
            ' to bottom, then left to right. Labels are stored on the row but take their x
            ' position and width from the column.
            For Each Column As CColumn In Table.Columns
                For c = 0 To Table.Rows.Count - 1
                    Dim Row As CRow = Table.Rows.Item(c)
                    ' Once every word is placed, the remaining cells stay empty. If the cells run
                    ' out first, the leftover words are not placed.
                    If WordIndex < objWordList.Count Then
                        strTemp = CType(TempList.Items(WordIndex), String)
                        ' A blank word that would land in the row whose Index is 0 is skipped:
                        ' WordIndex advances and c steps back, so the same row takes the next
                        ' word. Blank words in any other row still get an empty label.
                        If Row.Index = 0 And strTemp.Trim = String.Empty Then
                            WordIndex = WordIndex + 1
                            c = c - 1
                        Else
                            Dim Label As New CLabel
                            Label.Top = Row.Top
                            Label.Height = Row.Height
                            Label.Width = Column.Width
                            Label.Left = Column.Left
                            Label.Font = objFont
                            Label.FontColor = objColor
                            Label.Text = strTemp
                            WordIndex = WordIndex + 1
                            Row.Labels.Add(Label)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any exception ends the build, keeping whatever columns, rows and labels were added
            ' so far.
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Repeats Build's row and column rule without building anything, but writes the result into
    ''' Table.Height as it goes. It uses the border width Table already holds, so its answer matches
    ''' Build only when the border settings are the same. On an exception the function returns 0,
    ''' the default for an unassigned Single result.
    ''' </summary>
    Public Function GetRequiredSpace(ByVal sngWidth As Single, ByVal objWordList As CWordList, ByVal textcase As String, ByVal objFont As Font, ByVal intNumberOfColumns As Integer) As Single
        Try
            Dim c As Integer = 0                    ' Column index
            Dim intRows As Integer                        ' Number of rows needed

            Dim sngRowHeight As Single = GetSingleLineStringHeight("SomeText", objFont)

            intRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            If intRows * (intNumberOfColumns - 1) >= objWordList.Count Then
                intNumberOfColumns = intNumberOfColumns - 1
                intRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            End If

            Table.Height = (sngRowHeight + 1) * intRows + Table.Borders.Width * 2
            GetRequiredSpace = Table.Height

        Catch ex As Exception
            HandleException(m_strModuleName, ex)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Converts stored coordinates to screen ones by multiplying by sngZoom and subtracting the
    ''' offsets. A label at left 100 with zoom 1.5 and a left offset of 20 is drawn at x = 130.
    ''' </summary>
    Public Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single)
        Try

            Dim strFormat As New StringFormat()
            ' Draws nothing unless the bank belongs to the requested page and is shown: a bank the
            ' layout hid keeps its last table.
            If PageNumber = intPageNumber AndAlso Visible Then
                CatchFontError()
                Dim sngBorderWidth As Single
                Dim sngLeft As Single
                Dim sngTop As Single
                Dim sngWidth As Single
                Dim sngHeight As Single
                ' Draw the border if required
                If Table.Borders.All Then
                    sngBorderWidth = Table.Borders.Width * sngZoom
                    sngLeft = Table.Left * sngZoom - intLeftOffSet
                    sngTop = Table.Top * sngZoom - intTopOffSet
                    sngWidth = Table.Width * sngZoom
                    sngHeight = Table.Height * sngZoom
                    ' CInt rounds each value to the nearest whole pixel, with halves going to
                    ' even, for the integer Rectangle.
                    Dim rect As New Rectangle(CInt(sngLeft), CInt(sngTop), CInt(sngWidth), CInt(sngHeight))
                    Dim myPen As New Pen(Table.Borders.Color, sngBorderWidth)
                    objGraphics.DrawRectangle(myPen, rect)
                    myPen.Dispose()
                End If
                Dim objFont As Font
                Dim brush As SolidBrush
                For Each Row As CRow In Table.Rows
                    For Each Label As CLabel In Row.Labels
                        sngLeft = Label.Left * sngZoom - intLeftOffSet
                        sngTop = Label.Top * sngZoom - intTopOffSet
                        sngWidth = Label.Width * sngZoom
                        sngHeight = Label.Height * sngZoom
                        ' The font size is scaled with the zoom, so at 1.5 a 12-point font is
                        ' drawn at 18. A new font and brush are created and disposed for every
                        ' label.
                        objFont = New Font(Label.Font.Name, Label.Font.Size * sngZoom, Label.Font.Style)
                        brush = New SolidBrush(Label.FontColor)
                        ' Text is drawn from the label's top-left point only, so the scaled width
                        ' and height do not limit it.
                        objGraphics.DrawString(Label.Text, objFont, brush, sngLeft, sngTop)
                        brush.Dispose()
                        objFont.Dispose()
                    Next
                Next
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region


End Class
