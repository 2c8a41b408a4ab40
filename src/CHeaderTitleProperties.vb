' Holds the header title's text, font and color as grid-edited string properties, with hidden Font
' and Color objects kept alongside the font and color strings. There is no visibility setting
' here, and the property order starts with the text. Font and color changes are validated before
' either form is updated, and every browsable setter that accepts its value calls
' FireDocumentRefresh.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports PropGridX

<Description("Expand to view the title options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderTitleProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderTitleProperties"

#Region "declarations"
    Dim _text As String = "Vocabulary Challenge"
    ''' <summary>
    ''' Both font defaults use the argument 24, so the string and the Font start out describing the
    ''' same font.
    ''' </summary>
    Dim _font As String = GetDefaultWorksheetFontString(24)
    Dim _myFont As Font = GetDefaultWorksheetFont(24)
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
#End Region

    <PropGridX.DisplayNameAttribute("Title Text"), PropertyOrder(0), Description("Determines the text for the title.")> Public Property TitleText() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            ' Text is stored unchecked and always triggers a refresh; there is no editor
            ' attribute, so it is edited inline.
            _text = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font"), PropertyOrder(1), Description("The font used to display the title. Press the ellipsis button to display the font selection dialog."), EditorAttribute(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> Public Property TitleFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' A value that fails IsValidFont leaves the title font as it was and raises no
            ' refresh.
            If IsValidFont(Value) Then
                MyTitleFont = GetFontFromShortString(Value)
                ' The string is normalised by round-tripping through the Font, so _font is
                ' GetShortStringFromFont's form of the accepted input.
                _font = GetShortStringFromFont(MyTitleFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not browsable; writing it directly leaves _font stale and raises no refresh.
    ''' </summary>
    <Browsable(False)> Public Property MyTitleFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font Color"), PropertyOrder(2), Description("The color used to display the title. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor))> Public Property TitleColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' For example, "Blue" accepted by IsValidColor sets _color to "Blue" and _myColor to
            ' GetColorFromString("Blue"); a rejected value keeps "Black" and Color.Black.
            If IsValidColor(Value) Then
                _color = Value
                MyTitleColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden Color counterpart of TitleColor, not synced back to _color.
    ''' </summary>
    <Browsable(False)> Public Property MyTitleColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

End Class
