''' <summary>
''' Lays out and paints a word bank, a bordered table of word labels in columns on one page. Build
''' orders the words from a CWordList and applies case, ordering and optional numbering. It then
''' sizes columns and rows from the font's line height and fills the rows column by column with
''' CLabel objects. GetRequiredSpace repeats only the height calculation and returns the table
''' height without making labels. Draw paints the stored table scaled by zoom and shifted by
''' offsets, but only on the page recorded by Build and only while Visible is set. Table, PageNumber
''' and Visible are the state these calls share.
''' </summary>
Public Class CWordBank

    Private m_strModuleName As String = "CWordBank"

#Region "Class Data Members"

#End Region

#Region "Class Properties"
    Public Property Table As New CTable

    ''' <summary>
    ''' Set by Build; Draw paints only when its page argument matches this value.
    ''' </summary>
    Public Property PageNumber As Integer = 0

    ''' <summary>
    ''' False by default, and while False, Build leaves the table empty and Draw paints nothing.
    ''' </summary>
    Public Property Visible As Boolean = False

#End Region

#Region "Class Constructors"
#End Region

#Region "Class Methods and Functions"

    ''' <summary>
    ''' String options are matched exactly: bordervisible and numbered must be "Yes", and wordorder
    ''' must be "Alphabetical", "Original" or "Random"; only textcase is lower-cased before
    ''' matching.
    ''' </summary>
    Public Sub Build(ByVal sngLeft As Single, ByVal sngWidth As Single, sngTop As Single, ByVal objWordList As CWordList, ByVal intPage As Integer, ByVal bordercolor As Color, ByVal borderwidth As Single, ByVal bordervisible As String, ByVal textcase As String, ByVal wordorder As String, ByVal objFont As Font, ByVal intNumberOfColumns As Integer, _
                    ByVal objColor As Color, ByVal numbered As String)
        Try
            Dim arrWordNumbers() As Integer
            Dim i, j, k As Integer
            Dim listbxTemp As ListBox
            Dim listbxWords As ListBox
            Dim col As CColumn
            Dim row As CRow
            Dim objLabels As CLabel

            Dim m As Integer = 0
            Dim sngColumnLeft, sngColumnTop, sngColumnWidth, sngColumnHeight As Single
            Dim sngRowLeft, sngRowTop, sngRowWidth, sngRowHeight As Single
            Dim strWordItemCase As String
            Dim strWord As String
            Dim numbers As List(Of Integer)
            Dim sngLineHeight As Single

            PageNumber = intPage
            ' The table is emptied even when the early exit below follows, so a hidden or empty
            ' bank keeps no stale layout.
            Table.Columns.Clear()
            Table.Rows.Clear()
            Table.Cells.Clear()

            If objWordList.Count = 0 Or Not Visible Then
                Exit Sub
            End If

            listbxTemp = New ListBox
            k = 0
            ' Create list box of numbers
            For Each item As CWordItem In objWordList
                listbxTemp.Items.Add(item.WordNumber)
            Next
            ' Get ordered numbers
            arrWordNumbers = MUtilities.GetNumericOrder(listbxTemp)
            listbxWords = New ListBox

            'Add items to list box in word number order
            strWordItemCase = textcase.ToLower
            strWord = String.Empty
            For i = 0 To UBound(arrWordNumbers) - 1
                'Cycle through item list until desired number is found
                For Each item As CWordItem In objWordList
                    If item.WordNumber = arrWordNumbers(i) Then
                        Select Case strWordItemCase
                            Case "lowercase"
                                strWord = item.Word.ToLower
                            Case "uppercase"
                                strWord = item.Word.ToUpper
                            Case "originalcase", "original case"
                                strWord = item.Word.ToString
                        End Select
                        listbxWords.Items.Add(strWord)
                        Exit For
                    End If
                Next
            Next

            ' Sort items
            Select Case wordorder
                Case "Alphabetical"
                    ' Setting Sorted on a ListBox sorts the items it already holds.
                    listbxWords.Sorted = True
                Case "Original"
                    ' Do nothing
                Case "Random"
                    Dim tmpRandomGenerator As New CRandomGenerator
                    ' tmpArray has one slot per word; after RandomNumbers fills it, entry i gives
                    ' the source index placed at position i.
                    Dim tmpArray(listbxWords.Items.Count - 1) As Integer
                    Call tmpRandomGenerator.RandomNumbers(tmpArray)
                    Dim lstTemp As New ListBox
                    For i = 0 To listbxWords.Items.Count - 1
                        lstTemp.Items.Add(listbxWords.Items(tmpArray(i)))
                    Next
                    listbxWords.Items.Clear()
                    listbxWords.Items.AddRange(lstTemp.Items)
            End Select

            'Set table properties
            If bordervisible = "Yes" Then
                Table.Borders.All = True
                Table.Borders.Color = bordercolor
                Table.Borders.Width = borderwidth
            Else
                ' Only the flag is cleared: Borders.Width keeps its value and still insets the
                ' columns and adds to the height below.
                Table.Borders.All = False
            End If

            ' Line height is measured once from a sample string in the chosen font and used for
            ' every row.
            sngLineHeight = MUtilities.GetSingleLineStringHeight("SomeText", objFont)

            ' Calculate words per column
            Dim intWordsPerColumn As Integer = MUtilities.EvenDistribution(objWordList.Count, intNumberOfColumns)
            ' If the words already fit in one column fewer, one column is dropped; e.g. if
            ' EvenDistribution gives 2 per column for 4 words in 3 columns, 2 × 2 = 4 holds all 4,
            ' so 2 columns of 2 are used.
            If intWordsPerColumn * (intNumberOfColumns - 1) >= objWordList.Count Then
                intNumberOfColumns -= 1
                intWordsPerColumn = MUtilities.EvenDistribution(objWordList.Count, intNumberOfColumns)
            End If

            Table.Left = sngLeft
            Table.Width = sngWidth
            Table.Top = sngTop
            ' Each row is one line height plus 1, and both borders are added: line height 15, 5
            ' words per column and border 2 give 16 × 5 + 4 = 84.
            Table.Height = ((sngLineHeight + 1) * intWordsPerColumn) + (Table.Borders.Width * 2)

            j = 0
            i = 0

            ' Go through each column
            sngColumnLeft = Table.Left + Table.Borders.Width
            ' Columns share the inner width equally and are placed left to right, each starting
            ' where the previous one ends.
            sngColumnWidth = (Table.Width - (Table.Borders.Width * 2)) / intNumberOfColumns
            sngColumnTop = Table.Top + Table.Borders.Width
            sngColumnHeight = Table.Height - (Table.Borders.Width * 2)
            For j = 0 To intNumberOfColumns - 1
                col = New CColumn
                col.Top = sngColumnTop
                col.Height = sngColumnHeight
                col.Width = sngColumnWidth
                col.Left = sngColumnLeft
                sngColumnLeft += sngColumnWidth
                Table.Columns.Add(col)
            Next

            'Load row properties
            sngRowLeft = Table.Left + Table.Borders.Width
            sngRowWidth = Table.Width - (Table.Borders.Width * 2)
            sngRowTop = Table.Top + Table.Borders.Width
            ' Rows span the full inner width and stack downward from the inner top edge.
            For i = 0 To intWordsPerColumn - 1
                row = New CRow
                row.Width = sngRowWidth
                row.Left = sngRowLeft
                row.Top = sngRowTop
                row.Height = sngLineHeight + 1
                sngRowTop = row.Top + row.Height
                Table.Rows.Add(row)
            Next

            ' k counts words across the whole table, so words fill the first column top to bottom
            ' before moving to the next.
            k = 0
            ' For each column go through each row and add a label
            For Each col In Table.Columns
                For m = 0 To Table.Rows.Count - 1
                    row = Table.Rows(m)
                    If k < objWordList.Count Then
                        If numbered = "Yes" Then
                            ' Numbering uses k + 1, and a numbered entry is never blank after
                            ' Trim, so the blank-word skip below only acts in unnumbered banks.
                            strWord = (k + 1).ToString & ". " & listbxWords.Items(k)

                        Else
                            strWord = listbxWords.Items(k)
                        End If
                        ' When row.Index is 0 and the word is blank, the word is passed over and m
                        ' is stepped back, so the same row is tried again with the next word.
                        If (row.Index = 0) And (strWord.Trim = String.Empty) Then
                            k += 1
                            m -= 1
                        Else
                            objLabels = New CLabel
                            ' Each label takes its row's top and height and its column's left and
                            ' width.
                            objLabels.Top = row.Top
                            objLabels.Height = row.Height
                            objLabels.Width = col.Width
                            objLabels.Left = col.Left
                            objLabels.Font = objFont
                            objLabels.FontColor = objColor
                            objLabels.Text = strWord
                            k += 1
                            row.Labels.Add(objLabels)
                        End If
                    End If

                Next
            Next

        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats Build's column reduction and height formula, using the Borders.Width currently in
    ''' Table, which Build changes only when borders are visible. It also stores the height in
    ''' Table.Height, and it returns 0 on an exception.
    ''' </summary>
    Public Function GetRequiredSpace(ByVal sngWidth As Single, ByVal objWordList As CWordList, ByVal textcase As String, ByVal objFont As Font, ByVal intNumberOfColumns As Integer) As Single
        Try
            Dim i As Integer = 0
            Dim sngLineHeight As Single

            sngLineHeight = MUtilities.GetSingleLineStringHeight("SomeText", objFont)
            ' Calculate words per column
            Dim intWordsPerColumn As Integer = MUtilities.EvenDistribution(objWordList.Count, intNumberOfColumns)
            If intWordsPerColumn * (intNumberOfColumns - 1) >= objWordList.Count Then
                intNumberOfColumns -= 1
                intWordsPerColumn = MUtilities.EvenDistribution(objWordList.Count, intNumberOfColumns)
            End If
            Table.Height = ((sngLineHeight + 1) * intWordsPerColumn) + (Table.Borders.Width * 2)
            Return Table.Height
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Positions are multiplied by sngZoom before the offsets are subtracted, so at zoom 0.5 with a
    ''' left offset of 10, a label at left 100 is drawn at 40.
    ''' </summary>
    Public Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single)

        Try
            Dim fntFont As Font
            Dim objLabel As CLabel
            Dim pen As Pen
            Dim row As CRow
            Dim strFormat As StringFormat
            Dim brush As SolidBrush
            Dim rectLayoutRectangle As Rectangle
            Dim rectLayoutRectangleF As RectangleF
            Dim sngBorderWidth As Single
            Dim sngTableWidth, sngTableLeft, sngTableTop, sngTableHeight As Single
            Dim sngLabelWidth, sngLabelLeft, sngLabelTop, sngLabelHeight As Single

            If Visible Then
                strFormat = New StringFormat

                If PageNumber = intPageNumber Then
                    Call MUtilities.CatchFontError()
                    ' The border is a single rectangle around the whole table with its pen width
                    ' scaled by zoom; no lines are drawn between cells.
                    If Table.Borders.All = True Then
                        sngBorderWidth = (Table.Borders.Width * sngZoom) 'Border width only
                        sngTableLeft = (Table.Left * sngZoom) - intLeftOffSet
                        sngTableTop = (Table.Top * sngZoom) - intTopOffSet
                        sngTableWidth = Table.Width * sngZoom
                        sngTableHeight = Table.Height * sngZoom
                        rectLayoutRectangle = New Rectangle(CInt(sngTableLeft), CInt(sngTableTop), CInt(sngTableWidth), CInt(sngTableHeight))
                        pen = New Pen(Table.Borders.Color, sngBorderWidth)
                        objGraphics.DrawRectangle(pen, rectLayoutRectangle)
                        pen.Dispose()

                    End If

                    For Each row In Table.Rows
                        For Each objLabel In row.Labels
                            sngLabelLeft = (objLabel.Left * sngZoom) - intLeftOffSet
                            sngLabelTop = (objLabel.Top * sngZoom) - intTopOffSet
                            sngLabelWidth = objLabel.Width * sngZoom
                            sngLabelHeight = objLabel.Height * sngZoom
                            ' A new Font at the zoomed size is made for each label and disposed
                            ' after drawing, e.g. 12 pt at zoom 0.5 draws at 6 pt.
                            fntFont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                            brush = New SolidBrush(objLabel.FontColor)
                            ' Text is drawn from the label's top-left point, so it is neither
                            ' clipped nor wrapped to the label's width and height.
                            objGraphics.DrawString(objLabel.Text, fntFont, brush, sngLabelLeft, sngLabelTop)
                            fntFont.Dispose()
                            brush.Dispose()
                        Next
                    Next
                End If
                strFormat.Dispose()

            End If

        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

#End Region

End Class
