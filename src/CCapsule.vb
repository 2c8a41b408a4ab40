Option Explicit On

''' <summary>
''' The answer mark round one hidden word: a capsule (two parallel sides joined by half-round ends)
''' or a single line from the centre of the first letter cell to the centre of the last. X1, Y1,
''' X2, Y2 and CellWidth are page units; GetCapsuleDimensions and GetLineDimensions turn them into
''' screen coordinates for one zoom and scroll position, which the activity's Draw then paints.
''' </summary>
Public Class CCapsule

    Inherits CObjectBase

    Private m_strModuleName As String = "CCapsule"

    ''' <summary>
    ''' A single cubic Bezier through the apex of a half circle of radius r needs its two inner
    ''' control points 4/3 r beyond the ends.
    ''' </summary>
    Private Const BEZIER_HALF_CIRCLE As Single = 4.0F / 3.0F

    Private _sngX1 As Single = 0
    Private _sngY1 As Single = 0
    Private _sngX2 As Single = 0
    Private _sngY2 As Single = 0
    Private _intCellStart As Integer = 0
    Private _intCellEnd As Integer = 0
    Private _sngCellWidth As Single = 0
    Private _intDirection As Integer = 0
    Private _objColor As Color = Color.Black
    Private _sngLineWidth As Single = 1
    Private _strStyle As String = "Capsules"
    Private _objLineL As CLine = New CLine
    Private _objLineR As CLine = New CLine
    Private _objLineC As CLine = New CLine
    Private _objBezierStart As CBezierCurve = New CBezierCurve
    Private _objBezierEnd As CBezierCurve = New CBezierCurve

    ''' <summary>
    ''' Centre of the first letter cell, in page units.
    ''' </summary>
    Public Property X1() As Single
        Get
            Return _sngX1
        End Get
        Set(ByVal Value As Single)
            _sngX1 = Value
        End Set
    End Property

    Public Property Y1() As Single
        Get
            Return _sngY1
        End Get
        Set(ByVal Value As Single)
            _sngY1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Centre of the last letter cell, in page units.
    ''' </summary>
    Public Property X2() As Single
        Get
            Return _sngX2
        End Get
        Set(ByVal Value As Single)
            _sngX2 = Value
        End Set
    End Property

    Public Property Y2() As Single
        Get
            Return _sngY2
        End Get
        Set(ByVal Value As Single)
            _sngY2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Index (BaseIndex) of the first letter cell in the word search table.
    ''' </summary>
    Public Property CellStart() As Integer
        Get
            Return _intCellStart
        End Get
        Set(ByVal Value As Integer)
            _intCellStart = Value
        End Set
    End Property

    Public Property CellEnd() As Integer
        Get
            Return _intCellEnd
        End Get
        Set(ByVal Value As Integer)
            _intCellEnd = Value
        End Set
    End Property

    ''' <summary>
    ''' The capsule's thickness in page units: the smaller side of a letter cell.
    ''' </summary>
    Public Property CellWidth() As Single
        Get
            Return _sngCellWidth
        End Get
        Set(ByVal Value As Single)
            _sngCellWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' The direction the word reads in: a CapsuleDirection, or in a word search the index (0 to 7)
    ''' of the search direction it was placed in. It is saved with the worksheet; the shape itself
    ''' follows the two end points.
    ''' </summary>
    Public Property Direction() As Integer
        Get
            Return _intDirection
        End Get
        Set(ByVal Value As Integer)
            _intDirection = Value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _objColor
        End Get
        Set(ByVal Value As Color)
            _objColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Pen width in page units; the activities multiply it by the zoom.
    ''' </summary>
    Public Property LineWidth() As Single
        Get
            Return _sngLineWidth
        End Get
        Set(ByVal Value As Single)
            _sngLineWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' "Capsules" or "Lines" (AnswerStyleConverter).
    ''' </summary>
    Public Property Style() As String
        Get
            Return _strStyle
        End Get
        Set(ByVal Value As String)
            _strStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' The side of the capsule on the left when looking from the first letter to the last.
    ''' </summary>
    Public Property LineL() As CLine
        Get
            Return _objLineL
        End Get
        Set(ByVal Value As CLine)
            _objLineL = Value
        End Set
    End Property

    Public Property LineR() As CLine
        Get
            Return _objLineR
        End Get
        Set(ByVal Value As CLine)
            _objLineR = Value
        End Set
    End Property

    ''' <summary>
    ''' The centre line used by the "Lines" style.
    ''' </summary>
    Public Property LineC() As CLine
        Get
            Return _objLineC
        End Get
        Set(ByVal Value As CLine)
            _objLineC = Value
        End Set
    End Property

    ''' <summary>
    ''' The half-round end round the first letter, from the end of LineL to the end of LineR.
    ''' </summary>
    Public Property BezierStart() As CBezierCurve
        Get
            Return _objBezierStart
        End Get
        Set(ByVal Value As CBezierCurve)
            _objBezierStart = Value
        End Set
    End Property

    Public Property BezierEnd() As CBezierCurve
        Get
            Return _objBezierEnd
        End Get
        Set(ByVal Value As CBezierCurve)
            _objBezierEnd = Value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets LineL and LineR parallel to the centre line at 0.4 CellWidth on either side, inside the
    ''' letter cells (at CellWidth / 2 the grid lines drawn over the cells would hide them), and the two
    ''' end curves bulging as far beyond the first and last centres, all in screen units
    ''' (page value * zoom - offset). A one-letter capsule (both ends the same) becomes a circle.
    ''' </summary>
    Public Sub GetCapsuleDimensions(ByVal sngZoom As Single, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer)
        Try
            Dim ptStart As PointF = ToScreen(X1, Y1, sngZoom, intLeftOffSet, intTopOffSet)
            Dim ptEnd As PointF = ToScreen(X2, Y2, sngZoom, intLeftOffSet, intTopOffSet)
            Dim sngRadius As Single = CellWidth * 0.4F * sngZoom

            ' Unit vector from the first letter to the last; any direction does for one letter.
            Dim sngLength As Single = CSng(Math.Sqrt((ptEnd.X - ptStart.X) ^ 2 + (ptEnd.Y - ptStart.Y) ^ 2))
            Dim sngUX As Single = 1
            Dim sngUY As Single = 0
            If sngLength > 0 Then
                sngUX = (ptEnd.X - ptStart.X) / sngLength
                sngUY = (ptEnd.Y - ptStart.Y) / sngLength
            End If

            ' Offset to the left-hand side (screen Y grows downwards), and the end bulge.
            Dim sngSideX As Single = sngUY * sngRadius
            Dim sngSideY As Single = -sngUX * sngRadius
            Dim sngBulgeX As Single = sngUX * sngRadius * BEZIER_HALF_CIRCLE
            Dim sngBulgeY As Single = sngUY * sngRadius * BEZIER_HALF_CIRCLE

            SetLine(LineL, ptStart.X + sngSideX, ptStart.Y + sngSideY, ptEnd.X + sngSideX, ptEnd.Y + sngSideY)
            SetLine(LineR, ptStart.X - sngSideX, ptStart.Y - sngSideY, ptEnd.X - sngSideX, ptEnd.Y - sngSideY)

            BezierStart.Point1 = New PointF(ptStart.X + sngSideX, ptStart.Y + sngSideY)
            BezierStart.Point2 = New PointF(ptStart.X + sngSideX - sngBulgeX, ptStart.Y + sngSideY - sngBulgeY)
            BezierStart.Point3 = New PointF(ptStart.X - sngSideX - sngBulgeX, ptStart.Y - sngSideY - sngBulgeY)
            BezierStart.Point4 = New PointF(ptStart.X - sngSideX, ptStart.Y - sngSideY)

            BezierEnd.Point1 = New PointF(ptEnd.X + sngSideX, ptEnd.Y + sngSideY)
            BezierEnd.Point2 = New PointF(ptEnd.X + sngSideX + sngBulgeX, ptEnd.Y + sngSideY + sngBulgeY)
            BezierEnd.Point3 = New PointF(ptEnd.X - sngSideX + sngBulgeX, ptEnd.Y - sngSideY + sngBulgeY)
            BezierEnd.Point4 = New PointF(ptEnd.X - sngSideX, ptEnd.Y - sngSideY)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets LineC from the first letter's centre to the last's, in screen units.
    ''' </summary>
    Public Sub GetLineDimensions(ByVal sngZoom As Single, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer)
        Try
            Dim ptStart As PointF = ToScreen(X1, Y1, sngZoom, intLeftOffSet, intTopOffSet)
            Dim ptEnd As PointF = ToScreen(X2, Y2, sngZoom, intLeftOffSet, intTopOffSet)
            SetLine(LineC, ptStart.X, ptStart.Y, ptEnd.X, ptEnd.Y)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Private Shared Function ToScreen(ByVal sngX As Single, ByVal sngY As Single, ByVal sngZoom As Single, _
                                     ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer) As PointF
        Return New PointF(sngX * sngZoom - intLeftOffSet, sngY * sngZoom - intTopOffSet)
    End Function

    Private Shared Sub SetLine(ByVal objLine As CLine, ByVal sngX1 As Single, ByVal sngY1 As Single, _
                               ByVal sngX2 As Single, ByVal sngY2 As Single)
        objLine.X1 = sngX1
        objLine.Y1 = sngY1
        objLine.X2 = sngX2
        objLine.Y2 = sngY2
    End Sub

End Class

''' <summary>
''' Reading directions a capsule can be given by name (CCapsule.Direction).
''' </summary>
Public Enum CapsuleDirection
    Left
    Right
    Up
    Down
End Enum
