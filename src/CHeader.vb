Imports System.Drawing
''' <summary>
''' Header laid out in page units by UpdatePrimary (first page) or UpdateAdditional (later pages)
''' and drawn by Draw at any zoom, like CFooter. Height covers everything shown, so the work area
''' starts below it; a hidden header has Height 0.
''' </summary>
Public Class CHeader
    Private m_strModuleName As String = "CHeader"

    ''' <summary>
    ''' Space between the parts of the header and above the line, in page units.
    ''' </summary>
    Private Const PART_GAP As Single = 5
    ''' <summary>
    ''' A picture is shrunk (never enlarged) to at most this height and a quarter of the header
    ''' width. One page unit is drawn as one pixel at zoom 1, so the image's pixel size is its size.
    ''' </summary>
    Private Const MAX_PICTURE_HEIGHT As Single = 100

    ''' <summary>
    ''' Only the parts shown by the last update; Draw paints each in its own font and alignment.
    ''' </summary>
    Public Property Labels() As CLabelCollection = New CLabelCollection
    Public Property Line() As CLine = New CLine
    ''' <summary>
    ''' The header picture of the first page, and the answer-key stamp on the other side.
    ''' </summary>
    Public Property Picture() As CPicture = New CPicture
    Public Property AnswerKeyPicture() As CPicture = New CPicture

    Private _sngLeft As Single = 0
    Private _sngTop As Single = 0
    Private _sngWidth As Single = 0
    Private _sngHeight As Single = 0
    Private _intPageNumber As Integer = 0

    Private _visible As Boolean = False

    Public Property Width() As Single
        Get
            ' Getters clamp negatives to 0, while setters store the raw value (as in CFooter).
            If _sngWidth < 0 Then Return 0 Else Return _sngWidth
        End Get
        Set(ByVal Value As Single)
            _sngWidth = Value
        End Set
    End Property

    Public Property Height() As Single
        Get
            If _sngHeight < 0 Then Return 0 Else Return _sngHeight
        End Get
        Set(ByVal Value As Single)
            _sngHeight = Value
        End Set
    End Property

    Public Property Left() As Single
        Get
            If _sngLeft < 0 Then Return 0 Else Return _sngLeft
        End Get
        Set(ByVal value As Single)
            _sngLeft = value
        End Set
    End Property

    Public Property Top() As Single
        Get
            If _sngTop < 0 Then Return 0 Else Return _sngTop
        End Get
        Set(ByVal value As Single)
            _sngTop = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    ''' <summary>
    ''' The zero-based number of the page this header belongs to (kept by CPage); later pages show
    ''' it as "Page n" with n = PageNumber + 1.
    ''' </summary>
    Public Property PageNumber() As Integer
        Get
            Return _intPageNumber
        End Get
        Set(ByVal value As Integer)
            _intPageNumber = value
        End Set
    End Property

    ''' <summary>
    ''' First-page header, from the top down: fields 1 and 2 (left and right), fields 3 and 4, the
    ''' title (centred), the instructions and the quotation, each only when it has text and, where
    ''' it has a Visible setting, is visible. The picture takes a column at its side, and while the
    ''' answer key is shown the answer-key stamp takes one at the other side. The line runs under
    ''' all of it.
    ''' </summary>
    Public Sub UpdatePrimary(ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single, ByVal objProperties As CHeaderFirstPageProperties)
        Try
            If Not BeginUpdate(sngLeft, sngTop, sngWidth, objProperties.HeaderVisible) Then Exit Sub

            ' Held True during the update and always cleared in Finally, as CFooter does.
            objProperties.LoadingProperties = True

            Dim blnPictureRight As Boolean = (objProperties.HeaderPicture.PictureAlign = "Right")
            Dim sngTakenLeft As Single = 0
            Dim sngTakenRight As Single = 0
            Dim sngTaken As Single

            If MUtilities.GetBooleanFromYesNo(objProperties.HeaderPicture.PictureVisible) Then
                Dim objImage As Image = objProperties.HeaderPicture.Picture
                If objImage Is Nothing Then objImage = GetWorkspaceImage(False)
                sngTaken = PlacePicture(Picture, objImage, blnPictureRight)
                If blnPictureRight Then sngTakenRight = sngTaken Else sngTakenLeft = sngTaken
            End If

            If [Global].ShowAnswers AndAlso MUtilities.GetBooleanFromYesNo(objProperties.AnswerKeyImage) Then
                sngTaken = PlacePicture(AnswerKeyPicture, GetWorkspaceImage(True), Not blnPictureRight)
                If blnPictureRight Then sngTakenLeft = sngTaken Else sngTakenRight = sngTaken
            End If

            Dim sngTextLeft As Single = Left + sngTakenLeft
            Dim sngTextWidth As Single = Width - sngTakenLeft - sngTakenRight
            Dim sngY As Single = Top

            With objProperties.Fields
                sngY = AddFieldRow(New String() {.Field1, .Field2}, .MyFieldsFont, .MyFieldsColor, sngTextLeft, sngY, sngTextWidth)
                sngY = AddFieldRow(New String() {.Field3, .Field4}, .MyFieldsFont, .MyFieldsColor, sngTextLeft, sngY, sngTextWidth)
            End With

            With objProperties.Title
                sngY = AddTextBlock(.TitleText, .MyTitleFont, .MyTitleColor, StringAlignment.Center, sngTextLeft, sngY, sngTextWidth)
            End With

            With objProperties.Instructions
                If MUtilities.GetBooleanFromYesNo(.InstructionsVisible) Then
                    sngY = AddTextBlock(.InstructionsText, .MyInstructionsFont, .MyInstructionsColor, StringAlignment.Near, sngTextLeft, sngY, sngTextWidth)
                End If
            End With

            With objProperties.Quotation
                If MUtilities.GetBooleanFromYesNo(.QuotationVisible) Then
                    sngY = AddTextBlock(.QuotationText, .MyQuotationFont, .MyQuotationColor, StringAlignment.Center, sngTextLeft, sngY, sngTextWidth)
                End If
            End With

            ' The pictures may reach lower than the text.
            For Each objPicture As CPicture In New CPicture() {Picture, AnswerKeyPicture}
                If objPicture.Visible Then sngY = Math.Max(sngY, objPicture.Top + objPicture.Height)
            Next

            EndUpdate(sngY, objProperties.Lines)

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            objProperties.LoadingProperties = False
        End Try
    End Sub

    ''' <summary>
    ''' Later-page header: one row with Field1 at the left, Field2 centred and Field3 at the right,
    ''' where "Page n" replaces the field that PageNumbering names, and the line under it.
    ''' </summary>
    Public Sub UpdateAdditional(ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single, ByVal objProperties As CHeaderSubPageProperties)
        Try
            If Not BeginUpdate(sngLeft, sngTop, sngWidth, objProperties.HeaderVisible) Then Exit Sub

            objProperties.LoadingProperties = True

            With objProperties.Fields
                Dim strFields() As String = New String() {.Field1, .Field2, .Field3}
                Dim intPageField As Integer = Array.IndexOf(New String() {"Left", "Center", "Right"}, .PageNumbering)
                If intPageField >= 0 Then strFields(intPageField) = "Page " & (PageNumber + 1).ToString

                EndUpdate(AddFieldRow(strFields, .MyFieldsFont, .MyFieldsColor, Left, Top, Width), objProperties.Line)
            End With

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            objProperties.LoadingProperties = False
        End Try
    End Sub

    ''' <summary>
    ''' Stored coordinates are in unzoomed page units. Each one is scaled by sngZoom first, and the
    ''' offsets are then subtracted in zoomed units, exactly as CFooter.Draw does.
    ''' </summary>
    Public Sub Draw(ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            If Visible = True Then

                MUtilities.CatchFontError()

                For Each objPicture As CPicture In New CPicture() {Picture, AnswerKeyPicture}
                    If objPicture.Visible Then
                        objGraphics.DrawImage(objPicture.Image, objPicture.Left * sngZoom - intLeftOffSet, objPicture.Top * sngZoom - intTopOffSet, _
                                              objPicture.Width * sngZoom, objPicture.Height * sngZoom)
                    End If
                Next

                If Line.Visible = True Then
                    Dim linPen As Pen = New Pen(Line.Color, Line.Width * sngZoom)
                    objGraphics.DrawLine(linPen, Line.X1 * sngZoom - intLeftOffSet, Line.Y1 * sngZoom - intTopOffSet, _
                                         Line.X2 * sngZoom - intLeftOffSet, Line.Y2 * sngZoom - intTopOffSet)
                    linPen.Dispose()
                End If

                For Each lbl As CLabel In Labels
                    Dim myRectFLabel As New RectangleF(lbl.Left * sngZoom - intLeftOffSet, lbl.Top * sngZoom - intTopOffSet, _
                                                       lbl.Width * sngZoom, lbl.Height * sngZoom)
                    ' The font size scales with the zoom so text keeps its proportion to the
                    ' scaled rectangles.
                    Dim f As New Font(lbl.Font.Name, lbl.Font.Size * sngZoom, lbl.Font.Style)
                    objStringFormat.LineAlignment = lbl.Format.LineAlignment
                    objStringFormat.Alignment = lbl.Format.Alignment

                    Dim objFontBrush As SolidBrush = New SolidBrush(lbl.FontColor)
                    objGraphics.DrawString(lbl.Text, f, objFontBrush, myRectFLabel, objStringFormat)
                    objFontBrush.Dispose()
                    f.Dispose()
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the page area and drops the parts of the last layout. A header whose Visible setting
    ''' is "No" is hidden with Height 0, and False is returned.
    ''' </summary>
    Private Function BeginUpdate(ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single, ByVal strVisible As String) As Boolean
        Left = sngLeft
        Top = sngTop
        Width = sngWidth
        Labels.Clear()
        Picture.Visible = False
        AnswerKeyPicture.Visible = False
        Line.Visible = False

        If strVisible = "No" Then
            Visible = False
            Height = 0
            Return False
        End If

        Visible = True
        Return True
    End Function

    ''' <summary>
    ''' Puts the line a gap below sngBottom (the lowest part shown) and sets Height to reach under
    ''' it. The line width counts even when the line is hidden, as in CFooter.
    ''' </summary>
    Private Sub EndUpdate(ByVal sngBottom As Single, ByVal objLineProperties As CHeaderLineProperties)
        Line.Visible = MUtilities.GetBooleanFromYesNo(objLineProperties.LineVisible)
        Line.Width = CSng(objLineProperties.LineWidth)
        Line.Color = objLineProperties.MyLineColor

        Line.X1 = Left
        Line.X2 = Left + Width
        Line.Y1 = sngBottom + PART_GAP + Line.Width / 2
        Line.Y2 = Line.Y1

        Height = sngBottom - Top + PART_GAP + Line.Width
    End Sub

    ''' <summary>
    ''' One row of fields sharing the row's rectangle: two fields go left and right, three go left,
    ''' centre and right. Empty fields are left out, and a row with no text takes no space. Returns
    ''' the top of what follows.
    ''' </summary>
    Private Function AddFieldRow(ByVal strFields() As String, ByVal objFont As Font, ByVal objColor As Color, _
                                 ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single) As Single
        Dim eAlignments() As StringAlignment
        If strFields.Length = 2 Then
            eAlignments = New StringAlignment() {StringAlignment.Near, StringAlignment.Far}
        Else
            eAlignments = New StringAlignment() {StringAlignment.Near, StringAlignment.Center, StringAlignment.Far}
        End If

        Dim sngRowHeight As Single = 0
        For intField As Integer = 0 To strFields.Length - 1
            If strFields(intField) IsNot Nothing AndAlso strFields(intField).Trim <> String.Empty Then
                ' All fields share one font, so one measured line gives the row height.
                sngRowHeight = MUtilities.GetSingleLineStringHeight("Some Text", objFont)
                AddLabel(strFields(intField), objFont, objColor, eAlignments(intField), sngLeft, sngTop, sngWidth).Height = sngRowHeight
            End If
        Next

        If sngRowHeight = 0 Then Return sngTop
        Return sngTop + sngRowHeight + PART_GAP
    End Function

    ''' <summary>
    ''' A block of text wrapped at the width, as high as its wrapped lines. Empty text is left out.
    ''' Returns the top of what follows.
    ''' </summary>
    Private Function AddTextBlock(ByVal strText As String, ByVal objFont As Font, ByVal objColor As Color, ByVal eAlignment As StringAlignment, _
                                  ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single) As Single
        If strText Is Nothing OrElse strText.Trim = String.Empty Then Return sngTop

        Dim lbl As CLabel = AddLabel(strText, objFont, objColor, eAlignment, sngLeft, sngTop, sngWidth)
        lbl.Height = MUtilities.GetLabelHeight(lbl)
        Return sngTop + lbl.Height + PART_GAP
    End Function

    Private Function AddLabel(ByVal strText As String, ByVal objFont As Font, ByVal objColor As Color, ByVal eAlignment As StringAlignment, _
                              ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single) As CLabel
        Dim lbl As New CLabel
        lbl.Text = strText
        lbl.Font = objFont
        lbl.FontColor = objColor
        lbl.Format.Alignment = eAlignment
        lbl.Format.LineAlignment = StringAlignment.Near
        lbl.Left = sngLeft
        lbl.Top = sngTop
        lbl.Width = sngWidth
        Labels.Add(lbl)
        Return lbl
    End Function

    ''' <summary>
    ''' Places the image at the top of the header, at the right or the left edge, shrunk to fit.
    ''' Returns the width it takes from the text, gap included (0 without an image).
    ''' </summary>
    Private Function PlacePicture(ByVal objPicture As CPicture, ByVal objImage As Image, ByVal blnRight As Boolean) As Single
        If objImage Is Nothing OrElse objImage.Width = 0 OrElse objImage.Height = 0 Then Return 0

        Dim sngScale As Single = Math.Min(1.0F, Math.Min(MAX_PICTURE_HEIGHT / objImage.Height, Width / 4 / objImage.Width))
        objPicture.Image = objImage
        objPicture.Width = objImage.Width * sngScale
        objPicture.Height = objImage.Height * sngScale
        objPicture.Top = Top
        If blnRight Then
            objPicture.Left = Left + Width - objPicture.Width
        Else
            objPicture.Left = Left
        End If
        objPicture.Visible = True
        Return objPicture.Width + PART_GAP
    End Function

    ''' <summary>
    ''' The main window's hidden pictures: the answer-key stamp, or the header picture used until
    ''' the user chooses one. Nothing while there is no main window.
    ''' </summary>
    Private Shared Function GetWorkspaceImage(ByVal blnAnswerKey As Boolean) As Image
        If MStart.Workspace Is Nothing Then Return Nothing
        If blnAnswerKey Then Return MStart.Workspace.picAnswerKeyImage.Image
        Return MStart.Workspace.picHeaderDefaultImage.Image
    End Function

End Class
