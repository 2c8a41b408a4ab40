' Holds the settings for the line under the header text (visibility, color and width) as
' grid-edited string properties backed by private fields. Color is also kept as a hidden Color
' object, set only through LineColor when the string passes IsValidColor. Each browsable setter
' finishes with FireDocumentRefresh.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports PropGridX

<Description("Expand to view the line options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderLineProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderLineProperties"

#Region "declarations"
    Dim _visible As String = "Yes"
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
    ''' <summary>
    ''' Width is held as a string, starting at "1"; LineWidthConverter is attached to the property,
    ''' but the setter itself accepts any value.
    ''' </summary>
    Dim _width As String = "1"
#End Region

    <PropertyOrder(0), Description("Indicates whether a line is visible under the header text."), TypeConverterAttribute(GetType(YesNoConverter)), PropGridX.DisplayNameAttribute("Visible")> Public Property LineVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Color"), PropertyOrder(1), Description("The color used to display the line. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor))> Public Property LineColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' A rejected color keeps both the old string and the old Color and skips the refresh,
            ' so the two fields never diverge through this setter.
            If IsValidColor(Value) Then
                _color = Value
                MyLineColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not shown in the grid; setting it directly does not update _color or call
    ''' FireDocumentRefresh.
    ''' </summary>
    <Browsable(False)> Public Property MyLineColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Width"), PropertyOrder(2), Description("Determines the width of the line."), TypeConverterAttribute(GetType(LineWidthConverter))> Public Property LineWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            ' No validation here, unlike LineColor: the value is stored and the refresh raised
            ' unconditionally.
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class
