' Lays out and paints a page footer made of three text labels sitting on a bottom edge, with an
' optional horizontal rule above them. The constructor creates the labels, and one of the two
' Update overloads copies fonts, colours, texts and line settings from a first-page or sub-page
' properties object, then computes every position in unzoomed page units, working upward from
' Bottom. Draw uses only those stored positions: it scales them by the zoom factor, subtracts the
' scroll offsets and paints onto the given Graphics, so Update must run before Draw. Exceptions in
' each method are passed to MExceptionHandler instead of propagating.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Public Class CFooter
    Private m_strModuleName As String = "CFooter"
    Public Property Labels() As CLabelCollection = New CLabelCollection
    Public Property Line() As CLine = New CLine

    ''' <summary>
    ''' The getters below return 0 for negative values, but the setters store whatever they are
    ''' given, so a negative value is kept internally and reads back as 0.
    ''' </summary>
    Private _sngLeft As Single = 0
    Private _sngTop As Single = 0
    Private _sngWidth As Single = 0
    Private _sngHeight As Single = 0
    Private _sngBottom As Single = 0

    ''' <summary>
    ''' Stays False until an Update finds the footer visible, so Draw paints nothing before that.
    ''' </summary>
    Private _visible As Boolean = False


    Public Property Width() As Single
        Get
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

    Public Property Bottom() As Single
        Get
            If _sngBottom < 0 Then Return 0 Else Return _sngBottom
        End Get

        Set(ByVal value As Single)
            _sngBottom = value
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
    ''' Index 0 is left-aligned, 1 is centred and 2 is right-aligned, and both Update overloads and
    ''' Draw depend on these indices. LineAlignment Far puts each label's text at the bottom of its
    ''' rectangle.
    ''' </summary>
    Public Sub New()
        Try
            Dim i As Integer
            For i = 0 To 2
                Dim lbl As CLabel = New CLabel
                lbl.Format.LineAlignment = StringAlignment.Far
                Labels.Add(lbl)
            Next

            Labels(0).Format.Alignment = StringAlignment.Near
            Labels(1).Format.Alignment = StringAlignment.Center
            Labels(2).Format.Alignment = StringAlignment.Far

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Width, Bottom and Left are stored before the visibility check, so a hidden footer still
    ''' reports its position. When hidden, Top is set to Bottom, which gives the footer zero height.
    ''' </summary>
    Public Sub Update(ByVal sngLeft As Single, ByVal sngBottom As Single, ByVal sngWidth As Single, ByVal objProperties As CFooterFirstPageProperties)
        Try
            Me.Width = sngWidth
            Me.Bottom = sngBottom
            Me.Left = sngLeft

            ' Only the exact string "No" hides the footer; any other value is treated as visible.
            If objProperties.FooterVisible = "No" Then
                Visible = False
                Top = Bottom
                Exit Sub
            End If

            ' This is set after the early exit above and is cleared in Finally, so it is reset
            ' even when an exception is handled.
            objProperties.LoadingProperties = True
            Me.Visible = True

            Dim f As Font
            Dim lbl As CLabel
            For Each lbl In Labels
                lbl.Font = MUtilities.GetFontFromShortString(objProperties.Fields.FieldsFont)
                lbl.FontColor = objProperties.Fields.MyFieldsColor
            Next

            Labels(0).Text = objProperties.Fields.Field1
            Labels(1).Text = objProperties.Fields.Field2
            Labels(2).Text = objProperties.Fields.Field3

            Dim booHaveSomeText As Boolean = False


            ' The footer only takes up label height if at least one field contains non-whitespace
            ' text.
            For intLabelCounter As Integer = 0 To 2
                If Labels(intLabelCounter).Text.Trim <> String.Empty Then
                    booHaveSomeText = True
                End If
            Next

            Dim sngMaxLabelHeight As Single

            If booHaveSomeText = True Then
                ' The height is measured from a fixed sample string in label 0's font. All three
                ' labels were just given the same font, so one measurement serves all of them.
                sngMaxLabelHeight = MUtilities.GetSingleLineStringHeight("Some Text", Labels(0).Font)
            Else
                sngMaxLabelHeight = 0
            End If

            ' Each label spans the full footer width, so the three rectangles overlap and only
            ' their alignments keep the texts apart. Each label's bottom edge sits on Bottom.
            For Each lbl In Labels
                lbl.Left = Left
                lbl.Width = Width
                lbl.Height = sngMaxLabelHeight
                lbl.Top = Bottom - lbl.Height
            Next


            Line.Visible = MUtilities.GetBooleanFromYesNo(objProperties.Line.LineVisible.ToString)
            Line.Width = CSng(objProperties.Line.LineWidth)
            Line.Color = objProperties.Line.MyLineColor


            ' The total height includes the rule's width plus a 3-unit gap. For example, a label
            ' height of 14 and a line width of 2 give 19; with Bottom at 1000, Top becomes 981,
            ' the rule lies at 981 and the labels occupy 986 to 1000.
            Height = sngMaxLabelHeight + Line.Width + 3
            Top = Bottom - Height


            ' The rule is horizontal, spans the whole footer width and sits on Top.
            Line.X1 = Left
            Line.X2 = Left + Width
            Line.Y1 = Top
            Line.Y2 = Top


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            objProperties.LoadingProperties = False
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as the first-page overload but reads sub-page properties, so any
    ''' layout change must be made in both overloads.
    ''' </summary>
    Public Sub Update(ByVal sngLeft As Single, ByVal sngBottom As Single, ByVal sngWidth As Single, ByVal objProperties As CFooterSubPageProperties)
        Try
            Me.Width = sngWidth
            Me.Bottom = sngBottom
            Me.Left = sngLeft

            If objProperties.FooterVisible = "No" Then
                Visible = False
                Top = Bottom
                Exit Sub
            End If

            objProperties.LoadingProperties = True
            Me.Visible = True

            Dim f As Font
            Dim lbl As CLabel
            For Each lbl In Labels
                lbl.Font = MUtilities.GetFontFromShortString(objProperties.Fields.FieldsFont)
                lbl.FontColor = objProperties.Fields.MyFieldsColor
            Next

            Labels(0).Text = objProperties.Fields.Field1
            Labels(1).Text = objProperties.Fields.Field2
            Labels(2).Text = objProperties.Fields.Field3

            Dim booHaveSomeText As Boolean = False


            For intLabelCounter As Integer = 0 To 2
                If Labels(intLabelCounter).Text.Trim <> String.Empty Then
                    booHaveSomeText = True
                End If
            Next

            Dim sngMaxLabelHeight As Single

            If booHaveSomeText = True Then
                sngMaxLabelHeight = MUtilities.GetSingleLineStringHeight("Some Text", Labels(0).Font)
            Else
                sngMaxLabelHeight = 0
            End If

            For Each lbl In Labels
                lbl.Left = Left
                lbl.Width = Width
                lbl.Height = sngMaxLabelHeight
                lbl.Top = Bottom - lbl.Height
            Next


            Line.Visible = MUtilities.GetBooleanFromYesNo(objProperties.Line.LineVisible.ToString)
            Line.Width = CSng(objProperties.Line.LineWidth)
            Line.Color = objProperties.Line.MyLineColor


            Height = sngMaxLabelHeight + Line.Width + 3
            Top = Bottom - Height


            Line.X1 = Left
            Line.X2 = Left + Width
            Line.Y1 = Top
            Line.Y2 = Top


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            objProperties.LoadingProperties = False
        End Try
    End Sub

    ''' <summary>
    ''' Each stored page coordinate is multiplied by sngZoom and then has the offset subtracted. For
    ''' example, X1 = 50 with zoom 1.5 and a left offset of 20 draws at 55. Widths and heights are
    ''' scaled but not offset.
    ''' </summary>
    Public Sub Draw(ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
        Try
            Dim sngLeft As Single = 0
            Dim sngTop As Single = 0
            Dim sngWidth As Single = 0
            Dim sngHeight As Single = 0

            Dim sngLineX1 As Single = 0
            Dim sngLineY1 As Single = 0
            Dim sngLineX2 As Single = 0
            Dim sngLineY2 As Single = 0
            Dim sngLineWidth As Single = 0

            If Visible = True Then

                MUtilities.CatchFontError()


                If Line.Visible = True Then
                    sngLineWidth = Line.Width * sngZoom
                    sngLineX1 = Line.X1 * sngZoom - intLeftOffSet
                    sngLineX2 = Line.X2 * sngZoom - intLeftOffSet
                    sngLineY1 = Line.Y1 * sngZoom - intTopOffSet
                    ' Both ends use Y1, so the rule is drawn horizontally whatever Y2 holds.
                    sngLineY2 = Line.Y1 * sngZoom - intTopOffSet
                    ' The pen width scales with zoom so the rule keeps its proportion to the text.
                    Dim linPen As Pen = New Pen(Line.Color, sngLineWidth)
                    objGraphics.DrawLine(linPen, sngLineX1, sngLineY1, sngLineX2, sngLineY2)
                    linPen.Dispose()
                End If


                For Each lbl As CLabel In Labels
                    sngLeft = lbl.Left * sngZoom - intLeftOffSet
                    sngTop = lbl.Top * sngZoom - intTopOffSet
                    sngWidth = lbl.Width * sngZoom
                    sngHeight = lbl.Height * sngZoom

                    Dim myRectFLabel As New RectangleF(sngLeft, sngTop, sngWidth, sngHeight)
                    ' A temporary font is built at the zoomed size for each label and is disposed
                    ' after drawing.
                    Dim f As New Font(lbl.Font.Name, lbl.Font.Size * sngZoom, lbl.Font.Style)
                    ' This writes into the caller's StringFormat, so after the loop it keeps the
                    ' alignment values of the last label.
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

End Class
