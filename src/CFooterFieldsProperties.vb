' Holds the three text fields of a footer plus one font and one colour for all three. The font and
' colour are each kept twice: a string the property grid shows and edits, and a Font or Color
' object used for drawing, which the string setters keep in step. Every grid-visible setter that
' accepts a value calls FireDocumentRefresh so the worksheet redraws at once.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The three text fields of a footer (or of the header on later pages): Field1 is drawn at the
''' left, Field2 centred and Field3 at the right, all in one font and colour.
''' </summary>
<Description("Expand to view the field options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CFooterFieldsProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CFooterFieldsProperties"

#Region "declarations"
    Dim _field1 As String = String.Empty
    Dim _field2 As String = String.Empty
    Dim _field3 As String = String.Empty
    ''' <summary>
    ''' Both font defaults use size 10 and must describe the same font.
    ''' </summary>
    Dim _font As String = GetDefaultWorksheetFontString(10)
    Dim _myFont As Font = GetDefaultWorksheetFont(10)
    ''' <summary>
    ''' The colour name and the Color below must describe the same colour; FieldsColor's setter
    ''' keeps them together.
    ''' </summary>
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
#End Region

    <PropGridX.DisplayNameAttribute("Left Field"), PropertyOrder(0), Description("Determines the text shown at the left.")> Public Property Field1() As String
        Get
            Return _field1
        End Get
        Set(ByVal Value As String)
            _field1 = Value
            ' There is no comparison with the old text, so assigning the same value still triggers
            ' a redraw.
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Center Field"), PropertyOrder(1), Description("Determines the text shown in the center.")> Public Property Field2() As String
        Get
            Return _field2
        End Get
        Set(ByVal Value As String)
            _field2 = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Right Field"), PropertyOrder(2), Description("Determines the text shown at the right.")> Public Property Field3() As String
        Get
            Return _field3
        End Get
        Set(ByVal Value As String)
            _field3 = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font"), PropertyOrder(3), Description("The font used to display the fields. Press the ellipsis button to display the font selection dialog."), EditorAttribute(GetType(EditorFont), GetType(UITypeEditor))> Public Property FieldsFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' An invalid font string is dropped without notice: neither stored font changes and
            ' nothing redraws.
            If IsValidFont(Value) Then
                MyFieldsFont = GetFontFromShortString(Value)
                ' The stored string is rebuilt from the parsed Font rather than copied from Value,
                ' so the grid shows it as GetShortStringFromFont writes it, not as typed.
                _font = GetShortStringFromFont(MyFieldsFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. Setting it directly leaves FieldsFont stale and does not redraw.
    ''' </summary>
    <Browsable(False)> Public Property MyFieldsFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font Color"), PropertyOrder(4), Description("The color used to display the fields. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor))> Public Property FieldsColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                ' Unlike FieldsFont, the colour string is kept exactly as given and only the Color
                ' is derived from it.
                _color = Value
                MyFieldsColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; setting it directly leaves FieldsColor unchanged and does not redraw.
    ''' </summary>
    <Browsable(False)> Public Property MyFieldsColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

End Class
