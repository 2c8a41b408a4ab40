Partial Public Class CCryptogramActivity
    Inherits CTextActivity

    ''' <summary>
    ''' Layout coordinates are stored unscaled. Each one is multiplied by sngZoom and then shifted
    ''' by the scroll offsets.
    ''' </summary>
    Public Overrides Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As System.Drawing.Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As System.Drawing.StringFormat)
        ' Any exception goes to the module's handler, so a failure on one label or line ends the
        ' whole call and the rest of the page stays undrawn.
        Try
            Dim sngTop As Single = 0.0
            Dim sngLeft As Single = 0.0
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0.0
            Dim sngFontSize As Single = 0.0
            Dim sngPenWidth As Single
            Dim objFont As System.Drawing.Font
            Dim objBrush As System.Drawing.SolidBrush
            Dim objPage As CTextPage
            Dim objLine As CTextLine

            MUtilities.CatchFontError()
            '-------------------------------------------------------------------------------
            'Modified Text Block.-Only Draw textblock if global variables showanswers = true
            If MGlobalVariables.[Global].ShowAnswers Then
                ' Plain and encoded text are paged separately, so the two lists can differ in
                ' length; out-of-range pages draw nothing.
                If intPageNumber > TextPages.Count - 1 Then
                    ' Leaving here also skips the decoder. With no text pages, page 0 gives 0 >
                    ' -1, so the decoder table is not drawn either.
                    Exit Sub
                End If
                ' For a non-negative page number, the check above already guarantees at least one
                ' page here.
                If TextPages.Count > 0 Then

                    ' With answers shown, the plain text pages are drawn; the encoded pages are
                    ' drawn in the Else branch instead.
                    objPage = TextPages.Item(intPageNumber)
                    ' Example: Left 100, zoom 1.5, offset 20 gives 130.
                    sngLeft = objPage.Left * sngZoom - intLeftOffSet
                    sngWidth = objPage.Width * sngZoom
                    sngHeight = objPage.Height * sngZoom
                    ' The font size scales with zoom so text keeps its place relative to the
                    ' scaled line tops.
                    sngFontSize = objPage.Font.Size * sngZoom
                    ' A new Font is built on each call at the zoomed size and is disposed after
                    ' the loop. For example, 12 points at zoom 0.7 gives 8.4.
                    objFont = New System.Drawing.Font(objPage.Font.Name, sngFontSize, objPage.Font.Style)
                    ' Near alignment is used because each line is drawn from its top-left point.
                    objStringFormat.LineAlignment = System.Drawing.StringAlignment.Near
                    objStringFormat.Alignment = System.Drawing.StringAlignment.Near
                    ' One brush in the page's FontColor serves every line of the page.
                    objBrush = New System.Drawing.SolidBrush(objPage.FontColor)

                    For Each objLine In objPage.TextLines
                        ' Line tops from the layout are already absolute page positions; only zoom
                        ' and offset are applied.
                        sngTop = objLine.Top * sngZoom - intTopOffSet
                        ' DrawString at a point does not wrap, so each line must already fit the
                        ' page width from the layout.
                        objGraphics.DrawString(objLine.Text, objFont, objBrush, sngLeft, sngTop, objStringFormat)
                    Next
                    objFont.Dispose()
                    objBrush.Dispose()
                End If
            Else
                ' The encoded pages have the same out-of-range exit, which also skips the decoder
                ' when the student copy has no encoded pages.
                If intPageNumber > ModifiedTextPages.Count - 1 Then
                    Exit Sub
                End If

                If ModifiedTextPages.Count > 0 Then

                    ' This branch repeats the one above on ModifiedTextPages, so a change to how
                    ' text is placed must be made in both.
                    objPage = ModifiedTextPages.Item(intPageNumber)
                    sngLeft = objPage.Left * sngZoom - intLeftOffSet
                    sngWidth = objPage.Width * sngZoom
                    sngHeight = objPage.Height * sngZoom
                    sngFontSize = objPage.Font.Size * sngZoom
                    objFont = New System.Drawing.Font(objPage.Font.Name, sngFontSize, objPage.Font.Style)
                    objStringFormat.LineAlignment = System.Drawing.StringAlignment.Near
                    objStringFormat.Alignment = System.Drawing.StringAlignment.Near
                    objBrush = New System.Drawing.SolidBrush(objPage.FontColor)

                    For Each objLine In objPage.TextLines
                        sngTop = objLine.Top * sngZoom - intTopOffSet
                        objGraphics.DrawString(objLine.Text, objFont, objBrush, sngLeft, sngTop, objStringFormat)
                    Next
                    objFont.Dispose()
                    objBrush.Dispose()
                End If
            End If
            '-------------------------------------------------------------------------------
            'Decoder
            If intPageNumber = 0 And Decoder.DecoderVisible = "Yes" Then
                Dim objRow As CRow
                Dim objCell As CCell
                Dim objLabel As CLabel
                Dim objCellLine As CLine
                Dim objPen As System.Drawing.Pen
                Dim objrectf As RectangleF

                ' Each cell draws its borders, then its labels, then its lines, so lines paint
                ' over labels where they overlap.
                For Each objRow In DecoderTable.Rows
                    For Each objCell In objRow.Cells
                        ' This is the cell rectangle in screen units, used only by the border
                        ' sides below.
                        sngLeft = objCell.Left * sngZoom - intLeftOffSet
                        sngTop = objCell.Top * sngZoom - intTopOffSet
                        sngWidth = objCell.Width * sngZoom
                        sngHeight = objCell.Height * sngZoom

                        If objCell.Borders.Visible Then
                            Dim x1 As Single
                            Dim x2 As Single
                            Dim y1 As Single
                            Dim y2 As Single


                            ' Each border side is drawn as its own line, with the pen width scaled
                            ' by zoom.
                            sngPenWidth = objCell.Borders.Width * sngZoom

                            ' Each side has its own flag and its own pen. For example, a border
                            ' width of 1 at zoom 0.7 gives a 0.7 pen.
                            If objCell.Borders.Top Then
                                x1 = sngLeft
                                x2 = x1 + sngWidth
                                y1 = sngTop
                                y2 = sngTop

                                ' Each pen is disposed straight after its line is drawn, so no pen
                                ' outlives the call.
                                objPen = New System.Drawing.Pen(objCell.Borders.[Color], sngPenWidth)
                                objGraphics.DrawLine(objPen, x1, y1, x2, y2)
                                objPen.Dispose()
                            End If

                            If objCell.Borders.Left Then
                                x1 = sngLeft
                                x2 = sngLeft
                                y1 = sngTop
                                y2 = sngTop + sngHeight

                                objPen = New System.Drawing.Pen(objCell.Borders.[Color], sngPenWidth)
                                objGraphics.DrawLine(objPen, x1, y1, x2, y2)
                                objPen.Dispose()
                            End If

                            If objCell.Borders.Right Then
                                x1 = sngLeft + sngWidth
                                x2 = sngLeft + sngWidth
                                y1 = sngTop
                                y2 = sngTop + sngHeight

                                objPen = New System.Drawing.Pen(objCell.Borders.[Color], sngPenWidth)
                                objGraphics.DrawLine(objPen, x1, y1, x2, y2)
                                objPen.Dispose()
                            End If

                            If objCell.Borders.Bottom Then
                                x1 = sngLeft
                                x2 = sngLeft + sngWidth
                                y1 = sngTop + sngHeight
                                y2 = sngTop + sngHeight

                                objPen = New System.Drawing.Pen(objCell.Borders.[Color], sngPenWidth)
                                objGraphics.DrawLine(objPen, x1, y1, x2, y2)
                                objPen.Dispose()
                            End If
                        End If

                        ' Labels flagged Answer are hidden unless answers are shown, so only the
                        ' chosen hint letters appear on the student copy.
                        For Each objLabel In objCell.Labels
                            If objLabel.Answer And Not MGlobalVariables.[Global].ShowAnswers Then
                                Continue For
                            End If

                            ' This overwrites the cell's sngLeft and sngTop, so the cell borders
                            ' must be drawn before the labels.
                            sngLeft = objLabel.Left * sngZoom - intLeftOffSet
                            sngTop = objLabel.Top * sngZoom - intTopOffSet
                            sngWidth = objLabel.Width * sngZoom
                            sngHeight = objLabel.Height * sngZoom

                            objrectf = New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)
                            ' Label fonts scale like the page font, and each label creates and
                            ' disposes its own Font and brush.
                            objFont = New System.Drawing.Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)

                            ' These set the caller's StringFormat, which keeps the last label's
                            ' alignment after Draw returns. The text branches set Near themselves,
                            ' so they are not affected on the next call.
                            objStringFormat.LineAlignment = objLabel.Format.LineAlignment
                            objStringFormat.Alignment = objLabel.Format.Alignment
                            objBrush = New System.Drawing.SolidBrush(objLabel.FontColor)

                            ' Rectangle drawing lets the label's Center alignment center text
                            ' within its half of the cell; point drawing starts at the label's
                            ' top-left.
                            If objLabel.DrawInRectangle Then
                                ' With a rectangle, DrawString wraps long text within the label's
                                ' scaled width.
                                objGraphics.DrawString(objLabel.Text, objFont, objBrush, objrectf, objStringFormat)
                            Else
                                objGraphics.DrawString(objLabel.Text, objFont, objBrush, sngLeft, sngTop, objStringFormat)
                            End If
                            objFont.Dispose()
                            objBrush.Dispose()
                        Next

                        For Each objCellLine In objCell.Lines
                            ' Hidden lines are skipped; a visible one uses its own color and a
                            ' zoom-scaled width.
                            If objCellLine.Visible Then
                                Dim x1 As Single
                                Dim x2 As Single
                                Dim y1 As Single
                                Dim y2 As Single

                                sngPenWidth = objCellLine.Width * sngZoom

                                ' Cell line end points are absolute, so they are scaled and offset
                                ' directly.
                                x1 = objCellLine.X1 * sngZoom - intLeftOffSet
                                x2 = objCellLine.X2 * sngZoom - intLeftOffSet
                                y1 = objCellLine.Y1 * sngZoom - intTopOffSet
                                y2 = objCellLine.Y2 * sngZoom - intTopOffSet

                                objPen = New System.Drawing.Pen(objCellLine.Color, sngPenWidth)
                                objGraphics.DrawLine(objPen, x1, y1, x2, y2)
                                objPen.Dispose()
                            End If
                        Next

                    Next
                Next
            End If


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
