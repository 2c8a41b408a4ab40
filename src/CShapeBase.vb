Option Explicit On

''' <summary>
''' Base of every placed shape (cells, columns, rows, sections, tables, labels, pictures,
''' rectangles and pages). Position and size are in unzoomed page units and start at 0; the drawing
''' code scales them by the zoom and subtracts the scroll offsets.
''' </summary>
<Serializable()> Public Class CShapeBase

    Inherits CObjectBase

    Private _sngLeft As Single = 0
    Private _sngTop As Single = 0
    Private _sngWidth As Single = 0
    Private _sngHeight As Single = 0
    ''' <summary>
    ''' Shapes start with no border side selected and with no lines.
    ''' </summary>
    Private _objBorders As CBorders = New CBorders
    Private _objLines As CLineCollection = New CLineCollection
    ''' <summary>
    ''' White, so a shape filled with its BackColor paints over the white page without showing.
    ''' </summary>
    Private _objBackColor As Color = Color.White

    Public Property Left() As Single
        Get
            Return _sngLeft
        End Get
        Set(ByVal Value As Single)
            _sngLeft = Value
        End Set
    End Property

    Public Property Top() As Single
        Get
            Return _sngTop
        End Get
        Set(ByVal Value As Single)
            _sngTop = Value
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

    Public Property Height() As Single
        Get
            Return _sngHeight
        End Get
        Set(ByVal Value As Single)
            _sngHeight = Value
        End Set
    End Property

    Public Property Borders() As CBorders
        Get
            Return _objBorders
        End Get
        Set(ByVal Value As CBorders)
            _objBorders = Value
        End Set
    End Property

    Public Property Lines() As CLineCollection
        Get
            Return _objLines
        End Get
        Set(ByVal Value As CLineCollection)
            _objLines = Value
        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return _objBackColor
        End Get
        Set(ByVal Value As Color)
            _objBackColor = Value
        End Set
    End Property

    Public Sub New()

    End Sub

End Class
