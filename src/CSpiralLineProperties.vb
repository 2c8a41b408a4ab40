Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The line drawn along the spiral path, carried by the letter label borders that
''' GetFormattingProperties sets.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the spiral line options.")> _
Public Class CSpiralLineProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CSpiralLineProperties"

    ''' <summary>
    ''' The string and the Color for the line color are both black by default. Only the
    ''' SpiralLineColor setter keeps them in step.
    ''' </summary>
    Private _spiralLineColor As String = "Black"
    Private _mySpiralLineColor As Color = Color.Black
    ''' <summary>
    ''' The default width is "3", thicker than the shape lines' "1". It is held as a string and not
    ''' parsed here.
    ''' </summary>
    Private _spiralLineWidth As String = "3"

    <PropGridX.DisplayName("Color"), PropertyOrder(0), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the spiral line. Press the ellipsis button to display the color selection dialog.")> _
    Public Property SpiralLineColor() As String
        Get
            Return _spiralLineColor
        End Get
        Set(ByVal Value As String)
            ' Invalid color text is ignored, leaving the old color in place and firing nothing.
            If IsValidColor(Value) Then
                _spiralLineColor = Value
                ' The Color is derived from the string after the string is stored, so the string
                ' stays exactly as typed.
                MySpiralLineColor = GetColorFromString(_spiralLineColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. Setting it directly skips both the string and the refresh.
    ''' </summary>
    <Browsable(False)> _
    Public Property MySpiralLineColor() As Color
        Get
            Return _mySpiralLineColor
        End Get
        Set(ByVal Value As Color)
            _mySpiralLineColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Width"), PropertyOrder(1), TypeConverter(GetType(LineWidthConverter)), _
    Description("Determines the width of the spiral line.")> _
    Public Property SpiralLineWidth() As String
        Get
            Return _spiralLineWidth
        End Get
        Set(ByVal Value As String)
            _spiralLineWidth = Value
            ' Refresh only, because the line is carried by label borders set during formatting,
            ' not by regenerated data.
            FireDocumentRefresh()
        End Set
    End Property

End Class
