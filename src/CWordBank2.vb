' Lays out a list of words as a bordered grid of text labels on one page, and paints that grid
' scaled to a zoom level. Build clears the CTable held in Table and cases the words. It then
' orders them, sizes columns and rows from one measured line height, and fills the labels one
' column at a time. GetRequiredSpace repeats Build's row arithmetic to report the height alone.
' Draw reads only what Build left in Table, and paints only when Visible is True and PageNumber
' matches the page being drawn. Set Visible before calling Build, because Build leaves the table
' empty while Visible is False.
Imports System
Imports System.Xml.Serialization

Public Class CWordBank2

    Private m_strModuleName As String = "CWordBank2"
    Public Property Table() As CTable
        Get
            Return _table
        End Get
        Set(ByVal s As CTable)
            _table = s
        End Set
    End Property
    Public Property PageNumber() As Integer
        Get
            Return _pageNumber
        End Get
        Set(ByVal s As Integer)
            _pageNumber = s
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal s As Boolean)
            _visible = s
        End Set
    End Property
    ''' <summary>
    ''' Build rebuilds this table on every call and GetRequiredSpace overwrites its Height, so Draw
    ''' always paints whatever was set last.
    ''' </summary>
    Private _table As New CTable
    Private _visible As Boolean = False
    ''' <summary>
    ''' Build stores the page given to it here, and Draw compares it with the page it is asked to
    ''' paint.
    ''' </summary>
    Private _pageNumber As Integer = 0

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Words are cased and ordered in a ListBox, which is used only as a sortable item store, and
    ''' are then placed into the columns and rows created here. Positions are in unzoomed page
    ''' units; Draw applies the zoom and offsets later.
    ''' </summary>
    Public Sub Build(ByVal sngLeft As Single, ByVal sngWidth As Single, ByVal sngTop As Single, ByVal objWordList As CWordList, ByVal intPage As Integer, ByVal bordercolor As Color, ByVal borderwidth As Single, ByVal bordervisible As String, ByVal textcase As String, ByVal wordorder As String, ByVal objFont As Font, ByVal intNumberOfColumns As Integer, ByVal objColor As Color, ByVal numbered As String)
        Try
            Dim intLoop1 As Integer = 0
            Dim intLoop2 As Integer = 0
            Dim intNumberOfRows As Integer
            Dim objC1 As CCell
            Dim objCol As CColumn
            Dim objLabel As CLabel
            Dim objList As ListBox
            Dim objR1 As CRow
            Dim objWordItem As CWordItem
            Dim sngLabelHeight As Single
            Dim strText As String
            Dim strTextCase As String
            Dim strWord As String

            ' The table is cleared before the early return below, so an empty list or a hidden
            ' bank leaves no columns, rows or labels for Draw to paint. Borders then keep their
            ' earlier settings.
            PageNumber = intPage
            Table.Columns.Clear()
            Table.Rows.Clear()
            Table.Cells.Clear()

            ' check to see if there are any words to add and the wordbank is visible
            If objWordList.Count = 0 Or Me.Visible = False Then Return
            ' add the words to the listbox then sort them
            objList = New ListBox
            ' Lowercasing makes the textcase match case-insensitive. Any value outside the three
            ' cases leaves strWord as it was for the previous word, or empty for the first word.
            strTextCase = textcase.ToLower
            strWord = String.Empty
            For Each objWordItem In objWordList
                Select Case strTextCase
                    Case "lowercase"
                        strWord = objWordItem.Word.ToLower
                    Case "uppercase"
                        strWord = objWordItem.Word.ToUpper
                    Case "originalcase", "original case"
                        strWord = objWordItem.Word.ToString
                End Select
                objList.Items.Add(strWord)
            Next
            ' Unlike textcase, wordorder is matched with exact case. A value that matches nothing
            ' keeps the original order, as "Original" does.
            Select Case wordorder
                Case "Alphabetical"
                    objList.Sorted = True
                Case "Original"
                    ' do nothing
                Case "Random"
                    Dim objRand As New CRandomGenerator
                    Dim intNumbers() As Integer
                    Dim objListTemp As ListBox
                    ' Item i of the new order is taken from position intNumbers(i) of the old
                    ' list, so the result depends on the indices that RandomNumbers writes into
                    ' the array sized here.
                    ReDim intNumbers(objList.Items.Count - 1)
                    objRand.RandomNumbers(intNumbers)
                    objListTemp = New ListBox
                    For intLoop1 = 0 To objList.Items.Count - 1
                        objListTemp.Items.Add(objList.Items(intNumbers(intLoop1)))
                    Next
                    objList.Items.Clear()
                    objList.Items.AddRange(objListTemp.Items)
            End Select

            ' add the borders if they are required
            If bordervisible = "Yes" Then
                Table.Borders.All = True
                Table.Borders.Color = bordercolor
                Table.Borders.Width = borderwidth
            Else
                ' Only the flag is cleared here; Borders.Width keeps its previous value and is
                ' still used below to inset the columns and rows and to pad the height.
                Table.Borders.All = False
            End If

            ' determine the height of a label
            sngLabelHeight = GetSingleLineStringHeight("SomeText", objFont)

            ' determine the number of rows
            intNumberOfRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            ' check to see if the last column has any labels in it
            If intNumberOfRows * (intNumberOfColumns - 1) >= objWordList.Count Then
                ' If the first columns alone can already hold every word, the last column would
                ' stay empty, so one column is dropped and the rows are recomputed. For example,
                ' if 6 words in 4 columns give 2 rows, then 2 * 3 = 6 covers all the words and 3
                ' columns are used.
                intNumberOfColumns = intNumberOfColumns - 1
                intNumberOfRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            End If
            ' set the overall provisional height and width of the table
            Table.Left = sngLeft
            Table.Width = sngWidth
            Table.Top = sngTop
            ' Each row is one text line plus 1 unit, and a border width is added at the top and at
            ' the bottom. For example, a line height of 15, 4 rows and a border of 2 give 16 * 4 +
            ' 4 = 68.
            Table.Height = (sngLabelHeight + 1) * intNumberOfRows + Table.Borders.Width * 2

            ' create the provisional columns and add them to the table
            intLoop1 = 0
            intLoop2 = 0
            sngLeft = Table.Left + Table.Borders.Width
            ' The width inside both borders is split evenly. For example, a width of 500 with a
            ' border of 2 and 3 columns gives 496 / 3, about 165.33 per column.
            Dim columnwidth As Single = (Table.Width - Table.Borders.Width * 2) / intNumberOfColumns
            Dim columntop As Single = Table.Top + Table.Borders.Width
            Dim columnheight As Single = Table.Height - Table.Borders.Width * 2
            For intLoop1 = 0 To intNumberOfColumns - 1
                objCol = New CColumn
                objCol.Top = columntop
                objCol.Height = columnheight
                objCol.Width = columnwidth
                objCol.Left = sngLeft
                sngLeft = sngLeft + columnwidth
                Table.Columns.Add(objCol)
            Next

            ' create the provisional rows and add them to the table
            Dim sngHeight As Single
            ' In this block sngWidth holds each row's left edge and sngHeight holds each row's
            ' width, which is the table width less both borders.
            sngWidth = Table.Left + Table.Borders.Width
            sngHeight = Table.Width - Table.Borders.Width * 2
            sngTop = Table.Top + Table.Borders.Width
            For intLoop2 = 0 To intNumberOfRows - 1
                objR1 = New CRow
                objR1.Width = sngHeight
                objR1.Left = sngWidth
                objR1.Top = sngTop
                objR1.Height = sngLabelHeight + 1
                ' Each row starts where the previous one ends, so the rows stack downward from
                ' just inside the top border.
                sngTop = objR1.Top + objR1.Height
                Table.Rows.Add(objR1)
            Next

            ' add the labels to the wordbank
            Dim intWordNumber As Integer = 0
            ' Labels fill the first column top to bottom, then the next column. Cells left over
            ' after the last word get no label.
            For Each objCol In Table.Columns
                For intLoop1 = 0 To Table.Rows.Count - 1
                    objR1 = Table.Rows(intLoop1)
                    If intWordNumber < objWordList.Count Then
                        If numbered = "Yes" Then
                            strText = (intWordNumber + 1).ToString & ". " & CStr(objList.Items(intWordNumber))
                        Else
                            strText = CStr(objList.Items(intWordNumber))
                        End If
                        ' make sure that the first line is not empty
                        If objR1.Index = 0 And strText.Trim = String.Empty Then
                            ' A blank word that would land in the row whose Index is 0 is used up
                            ' without a label, and intLoop1 is stepped back so the next word is
                            ' tried in the same row. When numbered is "Yes" the text always begins
                            ' with a number, so this skip cannot happen.
                            intWordNumber += 1
                            intLoop1 -= 1
                        Else
                            objLabel = New CLabel
                            objLabel.Top = objR1.Top
                            objLabel.Height = objR1.Height
                            objLabel.Width = objCol.Width
                            objLabel.Left = objCol.Left
                            objLabel.Font = objFont
                            objLabel.FontColor = objColor
                            objLabel.Text = strText
                            intWordNumber += 1
                            objR1.Labels.Add(objLabel)
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            ' An exception stops the layout partway, so the table may hold only some of its
            ' columns, rows or labels.
            HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same line height, row count and column-dropping rule as Build, and uses the border
    ''' width already stored in Table, which Build last set. It writes the result into Table.Height
    ''' and returns it.
    ''' </summary>
    Public Function GetRequiredSpace(ByVal sngWidth As Single, ByVal objWordList As CWordList, ByVal textcase As String, ByVal objFont As Font, ByVal intNumberOfColumns As Integer) As Single
        Try
            Dim intNumberOfRows As Integer
            Dim intLoop1 As Integer = 0
            Dim sngLabelHeight As Single
            ' determine the height of a label
            sngLabelHeight = GetSingleLineStringHeight("SomeText", objFont)
            ' determine the number of rows
            intNumberOfRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            ' check to see if the last column has any labels in it
            If intNumberOfRows * (intNumberOfColumns - 1) >= objWordList.Count Then
                intNumberOfColumns = intNumberOfColumns - 1
                intNumberOfRows = EvenDistribution(objWordList.Count, intNumberOfColumns)
            End If
            Table.Height = (sngLabelHeight + 1) * intNumberOfRows + Table.Borders.Width * 2
            Return Table.Height
        Catch ex As Exception
            ' After the exception is handled the function falls through without a Return, so the
            ' caller receives 0.
            HandleException(m_strModuleName, ex)
        End Try
    End Function

    ''' <summary>
    ''' Every page coordinate is multiplied by sngZoom, then the offsets are subtracted, so a label
    ''' at Left 100 with zoom 0.5 and left offset 10 is drawn at x = 40.
    ''' </summary>
    Public Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single)
        Try

            Dim objOldFont As Font
            Dim objNewLabel As CLabel
            Dim objPen As Pen
            Dim objRow As CRow
            Dim objSF As StringFormat
            Dim sngHeight As Single
            Dim sngLeft As Single
            Dim sngTop As Single
            Dim sngWidth As Single
            Dim sngBorderWidth As Single
            Dim solidBrushText As SolidBrush
            Dim strText As String

            ' draw the word bank
            If Me.Visible = True Then
                objSF = New StringFormat
                If PageNumber = intPageNumber Then
                    CatchFontError()
                    ' draw the border if required
                    If Table.Borders.All = True Then
                        ' The pen width is scaled like the coordinates, and the rectangle is
                        ' rounded to whole pixels by CInt.
                        sngBorderWidth = Table.Borders.Width * sngZoom
                        sngLeft = (Table.Left * sngZoom - intLeftOffSet)
                        sngTop = (Table.Top * sngZoom - intTopOffSet)
                        sngWidth = (Table.Width * sngZoom)
                        sngHeight = (Table.Height * sngZoom)
                        Dim rect1 As New Rectangle(CInt(sngLeft), CInt(sngTop), CInt(sngWidth), CInt(sngHeight))
                        objPen = New Pen(Table.Borders.Color, sngBorderWidth)
                        objGraphics.DrawRectangle(objPen, rect1)
                        objPen.Dispose()
                    End If
                    'draw each row
                    For Each objRow In Table.Rows
                        ' draw the text
                        For Each objNewLabel In objRow.Labels
                            sngLeft = (objNewLabel.Left * sngZoom - intLeftOffSet)
                            sngTop = (objNewLabel.Top * sngZoom - intTopOffSet)
                            sngWidth = (objNewLabel.Width * sngZoom)
                            sngHeight = (objNewLabel.Height * sngZoom)
                            ' A font of the zoomed size is made for each label and disposed right
                            ' after drawing. For example, a 12 pt label at zoom 0.5 is drawn at 6
                            ' pt.
                            objOldFont = New Font(objNewLabel.Font.Name, (objNewLabel.Font.Size * sngZoom), objNewLabel.Font.Style)
                            solidBrushText = New SolidBrush(objNewLabel.FontColor)
                            strText = objNewLabel.Text
                            objGraphics.DrawString(strText, objOldFont, solidBrushText, sngLeft, sngTop)
                            objOldFont.Dispose()
                            solidBrushText.Dispose()
                        Next
                    Next
                End If
                objSF.Dispose()
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
