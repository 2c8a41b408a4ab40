Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The boxes drawn round each letter of the word shapes.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the shape line options.")> _
Public Class CShapesProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CShapesProperties"

    ''' <summary>
    ''' The line color is held as the string the grid shows and as the Color the drawing reads. Both
    ''' defaults are black and must stay matched.
    ''' </summary>
    Private _shapeLineColor As String = "Black"
    Private _myShapeLineColor As Color = Color.Black
    ''' <summary>
    ''' The width is kept as a string, e.g. "1", from LineWidthConverter's choices. The setter
    ''' stores it without parsing.
    ''' </summary>
    Private _shapeLineWidth As String = "1"

    <PropGridX.DisplayName("Color"), PropertyOrder(0), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the shape lines. Press the ellipsis button to display the color selection dialog.")> _
    Public Property ShapeLineColor() As String
        Get
            Return _shapeLineColor
        End Get
        Set(ByVal Value As String)
            ' An invalid color is ignored: both fields and the page stay as they were.
            If IsValidColor(Value) Then
                _shapeLineColor = Value
                MyShapeLineColor = GetColorFromString(_shapeLineColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. Assigning it directly neither updates the string nor redraws.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyShapeLineColor() As Color
        Get
            Return _myShapeLineColor
        End Get
        Set(ByVal Value As Color)
            _myShapeLineColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Width"), PropertyOrder(1), TypeConverter(GetType(LineWidthConverter)), _
    Description("Determines the width of the shape lines.")> _
    Public Property ShapeLineWidth() As String
        Get
            Return _shapeLineWidth
        End Get
        Set(ByVal Value As String)
            _shapeLineWidth = Value
            ' Refresh, not Generate: the boxes change how letters are framed, not which letters
            ' appear.
            FireDocumentRefresh()
        End Set
    End Property

End Class
