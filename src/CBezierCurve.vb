''' <summary>
''' Holds four PointF values with no logic beyond storing them: each property reads and writes its
''' own field with no checks. Nothing here computes or draws a curve, so callers must set all four
''' points before passing an instance to drawing code.
''' </summary>
Public Class CBezierCurve
    ' BezierPoint return Points (1 to 4) for drawing the outer Curve

    Private _point1 As PointF
    ''' <summary>
    ''' Any point left unset keeps the default PointF value.
    ''' </summary>
    Private _point2 As PointF
    Private _point3 As PointF
    Private _point4 As PointF


    'Property Methods
    Public Property Point1() As PointF
        Get
            Return Me._point1
        End Get
        Set(ByVal value As PointF)
            Me._point1 = value
        End Set
    End Property
    Public Property Point2() As PointF
        Get
            Return Me._point2
        End Get
        Set(ByVal value As PointF)
            Me._point2 = value
        End Set
    End Property
    Public Property Point3() As PointF
        Get
            Return Me._point3
        End Get
        Set(ByVal value As PointF)
            Me._point3 = value
        End Set
    End Property
    Public Property Point4() As PointF
        Get
            Return Me._point4
        End Get
        Set(ByVal value As PointF)
            Me._point4 = value
        End Set
    End Property
End Class
