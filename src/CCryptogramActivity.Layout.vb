' Places the decoder grid and both texts onto pages. ActivityLayout first calls AddDecoder, whose
' DecoderTable height pushes the first page's text down. It then wraps the encoded text into
' ModifiedTextPages, adding a page whenever one fills, and then wraps the plain text into
' TextPages over those same pages, adding more only when needed. Wrapping comes from GetTextLines,
' and line height is the activity font's height plus General.LineSpacing. AddDecoder builds the
' table's rows and cells from the comma-separated DecoderKey and DecoderScript, and marks solution
' letters according to DecoderSolution.
Partial Public Class CCryptogramActivity
    Inherits CTextActivity


    Private Sub ActivityLayout()
        Dim objGraphics As System.Drawing.Graphics = Nothing
        Dim objTempTextBox As New TextBox
        Try

            Dim strLines() As String
            Dim intStringLocation As Integer = 0
            Dim intLineLocation As Integer = 0
            Dim intArraySize As Integer = 0
            Dim intLastBreak As Integer = 0
            Dim intTotalPages As Integer = 0
            Dim intLineCounter As Integer = 0
            Dim objFont As System.Drawing.Font
            Dim objColor As System.Drawing.Color
            Dim sngLineHeight As Single = 0.0
            Dim sngMaxWidth As Single = 0.0
            Dim sngPageTop As Single = 0.0
            Dim sngWorkAreaHeight As Single = 0.0
            Dim sngTempWidth As Single = 0.0
            Dim sngTempHeight As Single = 0.0
            Dim sngLeft As Single = 0.0
            Dim sngTop As Single = 0.0
            Dim sngLineTop As Single = 0.0
            Dim objNewLine As CTextLine
            Dim intPageCount As Integer = 0
            Dim objTable As CTable

            objFont = General.MyActivityFont
            objColor = General.MyActivityTextColor

            ' A throwaway TextBox supplies a Graphics so font heights can be measured; it is
            ' disposed on both the normal and the error path.
            objGraphics = objTempTextBox.CreateGraphics
            ' Must run before the text pages are positioned, since the first page starts below
            ' DecoderTable and shrinks by its height; a hidden decoder has height 0.
            AddDecoder()
            sngMaxWidth = Pages(0).WorkArea.Width
            ' Wraps to the first page's work area width, and the same width is used for every
            ' later page's lines.
            strLines = GetTextLines(ModifiedTextBlock.Text, sngMaxWidth, objFont)

            ModifiedTextPages.Clear()
            'create substitution text pages
            Dim objPage As CTextPage
            'Creating first page of substitution
            objPage = New CTextPage
            ' Height starts at 0 and grows with each line added, so on encoded pages it ends as
            ' the space the lines actually fill.
            objPage.Height = 0
            objPage.Width = Pages(0).WorkArea.Width
            objPage.Left = Pages(0).WorkArea.Left
            objPage.Top = Pages(0).WorkArea.Top + DecoderTable.Height

            ' This is the room left on page one. For example, a 700-high work area under a
            ' 100-high decoder leaves 600, which fits 30 lines at a line height of 20.
            sngWorkAreaHeight = Pages(0).WorkArea.Height - DecoderTable.Height

            objPage.Font = objFont
            objPage.FontColor = objColor

            ModifiedTextPages.Add(objPage)



            'Figuring out height of text lines.
            sngLineHeight = (objFont.GetHeight(objGraphics) + CSng(General.LineSpacing))

            intStringLocation = 0
            intLineLocation = 0
            ' GetTextLines leaves an unfilled last slot in its array, so UBound equals the number
            ' of real lines and the loop stops just before that slot.
            intArraySize = UBound(strLines)
            intPageCount = 0
            sngLineTop = (ModifiedTextPages.Item(0).Top)
            sngTop = 0
            intTotalPages = Pages.Count

            Do While intStringLocation < intArraySize

                ' A line is placed only if it fits whole. Otherwise the branch below opens a page,
                ' and the loop retries the same line because neither index advances there.
                If sngWorkAreaHeight >= sngLineHeight Then
                    'Adding text lines
                    objNewLine = New CTextLine
                    objNewLine.Text = strLines(intStringLocation)
                    objNewLine.Height = sngLineHeight
                    ' Tops are computed from the page's first line top rather than accumulated;
                    ' for example, the fourth line on a page starting at 120 with 20-high lines
                    ' sits at 180.
                    sngTop = sngLineTop + (sngLineHeight * intLineLocation)
                    objNewLine.Top = sngTop
                    ModifiedTextPages.Item(intPageCount).TextLines.Add(objNewLine)
                    ModifiedTextPages.Item(intPageCount).Height += sngLineHeight


                    'decrimenting remaining workarea space ..
                    sngWorkAreaHeight -= sngLineHeight
                    intLineLocation += 1
                    intStringLocation += 1
                Else
                    'Add page..
                    objTable = AddNewPage()
                    objPage = New CTextPage
                    objPage.Height = 0
                    objPage.Width = objTable.Width
                    objPage.Left = objTable.Left
                    objPage.Top = objTable.Top
                    sngLineTop = (objPage.Top)
                    objPage.Font = objFont
                    objPage.FontColor = objColor
                    ModifiedTextPages.Add(objPage)
                    sngWorkAreaHeight = (objTable.Height)
                    ' intLineLocation resets so the next line is placed at the new page's top.
                    intPageCount += 1
                    intLineLocation = 0
                End If
            Loop


            'Real Text
            intTotalPages = Pages.Count

            'setting up real text
            sngMaxWidth = Pages(0).WorkArea.Width
            ' Uses the same width and font as the encoded pass, so the plain text normally wraps
            ' into a similar number of pages.
            strLines = GetTextLines(TextBlock.Text, sngMaxWidth, objFont)


            TextPages.Clear()

            'Creating first page of real text.
            objPage = New CTextPage

            ' Unlike the encoded pages, Height here is fixed to the usable area and then serves as
            ' the starting room for the line loop.
            objPage.Height = Pages(0).WorkArea.Height - DecoderTable.Height
            objPage.Width = Pages(0).WorkArea.Width
            objPage.Left = Pages(0).WorkArea.Left
            objPage.Top = Pages(0).WorkArea.Top + DecoderTable.Height
            objPage.Font = objFont
            objPage.FontColor = objColor

            'adding Page
            TextPages.Add(objPage)

            'Figuring out height of text lines.
            sngLineHeight = (objFont.GetHeight(objGraphics) + CSng(General.LineSpacing))

            intStringLocation = 0
            intLineLocation = 0
            intArraySize = UBound(strLines)
            intPageCount = 0
            sngLineTop = (TextPages.Item(0).Top)
            sngTop = 0
            sngWorkAreaHeight = TextPages.Item(0).Height

            Do While intStringLocation < intArraySize

                If sngWorkAreaHeight >= sngLineHeight Then
                    'Adding text lines
                    objNewLine = New CTextLine
                    objNewLine.Text = strLines(intStringLocation)
                    objNewLine.Height = sngLineHeight
                    sngTop = sngLineTop + (sngLineHeight * intLineLocation)
                    objNewLine.Top = sngTop
                    TextPages.Item(intPageCount).TextLines.Add(objNewLine)

                    'decrimenting remaining workarea space ..
                    sngWorkAreaHeight -= sngLineHeight
                    intLineLocation += 1
                    intStringLocation += 1
                Else
                    'Add page..
                    intPageCount += 1
                    ' Pages made during the encoded pass are reused first; a new one is added only
                    ' when the plain text runs longer.
                    If intPageCount >= Pages.Count Then
                        AddNewPage()
                    End If

                    objPage = New CTextPage
                    ' Uses the page added by the encoded-text pass, or one added above.
                    objPage.Height = Pages(intPageCount).WorkArea.Height
                    objPage.Width = Pages(intPageCount).WorkArea.Width
                    objPage.Left = Pages(intPageCount).WorkArea.Left
                    objPage.Top = Pages(intPageCount).WorkArea.Top
                    sngLineTop = objPage.Top
                    objPage.Font = objFont
                    objPage.FontColor = objColor
                    TextPages.Add(objPage)
                    sngWorkAreaHeight = objPage.Height

                    intLineLocation = 0

                End If
            Loop

            ' Released here and set to Nothing so Finally does not dispose it a second time;
            ' Finally still releases it when an exception skipped this point.
            objGraphics.Dispose()
            objGraphics = Nothing

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            If objGraphics IsNot Nothing Then
                objGraphics.Dispose()
            End If
            objTempTextBox.Dispose()
        End Try

    End Sub

    Private Sub AddDecoder()
        Try

            Dim intArrayCount As Integer = 0
            Dim intColumnCount As Integer = 0
            Dim strScript As String = String.Empty
            Dim strKey As String = String.Empty
            Dim strScripts() As String
            Dim strKeys() As String
            Dim intRows As Integer = 0
            Dim intCols As Integer = 1
            Dim intLabelHeight As Integer = 0
            Dim sngLabelWidth As Single = 0.0

            Dim intScriptSize As Integer = 0
            Dim intSelection As Integer = 0
            Dim sngCellWidth As Single = 0.0
            Dim sngCellHeight As Single = 0.0
            Dim sngCellLeft As Single
            Dim strRow() As String
            Dim strColumn() As String
            Dim sngRowTop As Single = 0.0
            Dim sngRowLeft As Single = 0.0
            Dim intCellCount As Integer = 0
            Dim objCell As CCell
            Dim objLabel As CLabel
            Dim objTable As CTable
            Dim objRowTable As CRow
            Dim intSolutionRandom As Integer = 0

            ' Rows are cleared first so each layout rebuilds the grid rather than appending to it.
            DecoderTable.Rows.Clear()

            ' With the decoder hidden, the table collapses to zero size, the layout subtracts 0,
            ' and no cells are built.
            If Decoder.DecoderVisible = "No" Then
                DecoderTable.Width = 0
                DecoderTable.Top = 0
                DecoderTable.Left = 0
                DecoderTable.Height = 0
                Exit Sub
            End If

            DecoderTable.Width = Pages(0).WorkArea.Width
            DecoderTable.Top = Pages(0).WorkArea.Top
            DecoderTable.Left = Pages(0).WorkArea.Left


            ' Both strings are comma-joined single characters, so splitting them gives one entry
            ' per cipher letter; for example, "a,b,c" gives three.
            strScript = Decoder.DecoderScript
            strKey = Decoder.DecoderKey


            'Creating Script and Key arrays
            strRow = Split(strScript, ",")
            ReDim strScripts(UBound(strRow))
            For intArrayCount = 0 To UBound(strRow)
                strScripts(intArrayCount) = strRow(intArrayCount)
            Next

            strColumn = Split(strKey, ",")
            ReDim strKeys(UBound(strColumn))
            For intArrayCount = 0 To UBound(strColumn)
                strKeys(intArrayCount) = strColumn(intArrayCount)
            Next

            ' One cell is made per entry. The width of "M" in the key font, measured next, is
            ' treated as the narrowest cell, and it also sets the cell height to twice that width
            ' plus 4.
            intScriptSize = UBound(strScripts) + 1

            'Figuring out label width
            sngLabelWidth = MUtilities.GetStringWidth("M", Decoder.MyDecoderKeyFont)

            'working out if it can fit on one row
            If (intScriptSize * sngLabelWidth) > DecoderTable.Width Then
                ' At most two rows are used. For example, 26 entries at an "M" width of 12.3 need
                ' 319.8, so they split in a 300-wide table. The cell height is then 28.6, rounded
                ' to 29 when assigned to the Integer, which makes the table 2 × 29 + 15 = 73 high.
                ' The cells themselves keep the unrounded 28.6.
                intRows = 2
            Else
                intRows = 1
            End If

            'generating columns
            intCols = MUtilities.EvenDistribution(intScriptSize, intRows)

            'working out column width
            sngCellWidth = DecoderTable.Width / intCols

            'working out label height
            sngCellHeight = (sngLabelWidth * 2) + 4

            'getting rid of decimals to avoid gaping problems
            intLabelHeight = sngCellHeight

            'setting decoder tables height
            DecoderTable.Height = (intRows * intLabelHeight) + 15

            sngRowLeft = DecoderTable.Left


            'generating rows
            For intArrayCount = 0 To (intRows - 1)
                objRowTable = New CRow
                objRowTable.Left = DecoderTable.Left
                objRowTable.Width = DecoderTable.Width
                objRowTable.Height = intLabelHeight

                ' Only two rows can exist, so the second row starts one rounded row height below
                ' the first.
                If intArrayCount = 0 Then
                    objRowTable.Top = DecoderTable.Top
                Else
                    objRowTable.Top = DecoderTable.Top + intLabelHeight
                End If

                DecoderTable.Rows.Add(objRowTable)

            Next

            'generating cells
            intCellCount = 0
            sngCellLeft = 0

            For Each objRowTable In DecoderTable.Rows
                sngCellLeft = objRowTable.Left
                ' Columns come from MUtilities.EvenDistribution and share the table width equally.
                ' Every row gets the full column count, and surplus cells stay empty because
                ' filling stops at the last entry.
                For intColumnCount = 0 To (intCols - 1)
                    objCell = New CCell
                    objCell.Width = sngCellWidth
                    objCell.Top = objRowTable.Top
                    objCell.Height = sngCellHeight

                    objCell.Left = sngCellLeft
                    objCell.Borders.Left = True
                    objCell.Borders.Top = True
                    objCell.Borders.Bottom = True
                    objCell.Borders.Right = True
                    objRowTable.Cells.Add(objCell)

                    sngCellLeft = sngCellLeft + sngCellWidth
                Next
            Next

            ' Rnd returns a value in [0,1), so Int of it times the entry count picks a cell index
            ' from 0 to count minus 1; the "1" solution mode uses it.
            intSolutionRandom = Int((intScriptSize) * Rnd())


            Dim intFirstFive(5) As Integer
            Dim intFirstTen(10) As Integer

            Dim objRandomGenerator As New CRandomGenerator
            Dim arrintRandomNumbers() As Integer


            ' Slots beyond the script size are filled with -1, which matches no cell.
            ReDim arrintRandomNumbers(intScriptSize - 1)

            ' Fills the array with random indices; the first five or ten pick the cells that the
            ' "5" and "10" modes single out.
            objRandomGenerator.RandomNumbers(arrintRandomNumbers)

            For intArrayCount = 0 To 4 Step +1
                intFirstFive(intArrayCount) = If(intArrayCount < intScriptSize, arrintRandomNumbers(intArrayCount), -1)
            Next
            For intArrayCount = 0 To 9 Step +1
                intFirstTen(intArrayCount) = If(intArrayCount < intScriptSize, arrintRandomNumbers(intArrayCount), -1)
            Next
            'CharList: Filling table
            intCellCount = 0
            For Each objRowTable In DecoderTable.Rows
                For Each objCell In objRowTable.Cells
                    objLabel = New CLabel
                    objLabel.Font = General.MyActivityFont
                    objLabel.FontColor = General.MyActivityTextColor
                    objLabel.DrawInRectangle = False
                    ' The top label holds the uppercase key letter in the activity font, centred
                    ' across the cell two units below its top.
                    objLabel.Text = strKeys(intCellCount).ToUpper
                    objLabel.Width = MUtilities.GetStringWidth(objLabel.Text, objLabel.Font)
                    objLabel.Height = MUtilities.GetSingleLineStringHeight(objLabel.Text, objLabel.Font)
                    objLabel.Top = objCell.Top + 2
                    objLabel.Left = objCell.Left + objCell.Width / 2 - objLabel.Width / 2
                    objCell.Labels.Add(objLabel)

                    objLabel = New CLabel
                    objLabel.Font = Decoder.MyDecoderKeyFont
                    objLabel.FontColor = Decoder.MyDecoderKeyColor
                    objLabel.Format.Alignment = StringAlignment.Center
                    objLabel.Format.LineAlignment = StringAlignment.Center
                    objLabel.DrawInRectangle = True

                    ' The lower label holds the lowercase script letter in "All" and in the
                    ' numbered modes, and is blank for "None"; any other value sets no text. The
                    ' numbered modes mark the chosen cells with Answer False and all other cells
                    ' True.
                    Select Case Decoder.DecoderSolution
                        Case Is = "All"
                            objLabel.Text = strScripts(intCellCount).ToLower
                        Case Is = "None"
                            objLabel.Text = ""
                        Case Is = "1"
                            objLabel.Text = strScripts(intCellCount).ToLower
                            If intCellCount = intSolutionRandom Then
                                objLabel.Answer = False
                            Else
                                objLabel.Answer = True
                            End If
                        Case Is = "5"
                            ' In "5" mode, a cell is chosen when its index appears among the first
                            ' five random numbers. Exit For keeps that False; otherwise the last
                            ' comparison leaves True.
                            For intArrayCount = 0 To 4 Step +1
                                objLabel.Text = strScripts(intCellCount).ToLower
                                If intCellCount = intFirstFive(intArrayCount) Then
                                    objLabel.Answer = False
                                    Exit For
                                Else
                                    objLabel.Answer = True
                                End If
                            Next
                        Case Is = "10"
                            For intArrayCount = 0 To 9 Step +1
                                objLabel.Text = strScripts(intCellCount).ToLower
                                If intCellCount = intFirstTen(intArrayCount) Then
                                    objLabel.Answer = False
                                    Exit For
                                Else
                                    objLabel.Answer = True
                                End If
                            Next

                        Case Else

                    End Select

                    ' The lower label fills the bottom half of the cell, so the centred format
                    ' places the letter in the middle of that half.
                    objLabel.Width = objCell.Width
                    objLabel.Height = objCell.Height / 2
                    objLabel.Top = objCell.Top + objLabel.Height
                    objLabel.Left = objCell.Left
                    objCell.Labels.Add(objLabel)

                    intCellCount += 1

                    ' Stops once every entry has a cell, so trailing cells of the last row get no
                    ' labels and strKeys is never read past its end.
                    If intCellCount = intScriptSize Then
                        Exit Sub
                    End If
                Next
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


End Class
