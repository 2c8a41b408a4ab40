' Holds the quotation settings for a worksheet header (visibility, text, font and color),
' following the same pattern as the instructions settings but with a smaller default font and a
' quotation as default text. The text property uses QuotationSelector as its editor, and the font
' and color properties use EditorFont and EditorColor. Font and color each live as a grid string
' plus a hidden Font or Color object, and each browsable setter calls FireDocumentRefresh once its
' value is accepted.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports PropGridX

<Description("Expand to view the quotation options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderQuotationProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderQuotationProperties"

#Region "declarations"
    Dim _text As String = "Life is either a daring adventure or nothing. - Helen Keller, US author and humanitarian"
    ''' <summary>
    ''' Both font defaults use the argument 9, against 12 for instructions and 24 for the title, and
    ''' share it so string and Font agree from construction.
    ''' </summary>
    Dim _font As String = GetDefaultWorksheetFontString(9)
    Dim _myFont As Font = GetDefaultWorksheetFont(9)
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
    Dim _visible As String = "Yes"
#End Region

    <PropGridX.DisplayNameAttribute("Visible"), Description("Indicates whether the quotation is visible."), TypeConverterAttribute(GetType(YesNoConverter)), PropertyOrder(0)> Public Property QuotationVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            ' No check on the value; YesNoConverter is attached to the property, but anything
            ' assigned in code is stored as is.
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropertyOrder(1), Description("Determines the text for the quotation. To select a different quotation or riddle, click the ellipsis button to display the Quotation Selector."), EditorAttribute(GetType(QuotationSelector), GetType(System.Drawing.Design.UITypeEditor)), PropGridX.DisplayNameAttribute("Quotation Text")> Public Property QuotationText() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            ' Any text, including an empty string, is accepted and triggers a refresh.
            _text = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font"), PropertyOrder(2), Description("The font used to display the quotation. Press the ellipsis button to display the font selection dialog."), EditorAttribute(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> Public Property QuotationFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' Invalid font strings are ignored, leaving the font unchanged and raising no refresh.
            If IsValidFont(Value) Then
                MyQuotationFont = GetFontFromShortString(Value)
                ' The stored string is produced from the parsed Font, so what the grid shows
                ' afterward is GetShortStringFromFont's form of the input, not the raw Value.
                _font = GetShortStringFromFont(MyQuotationFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; assigning it bypasses _font and the refresh, so callers that need both
    ''' updated must go through QuotationFont.
    ''' </summary>
    <Browsable(False)> Public Property MyQuotationFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property

    <PropertyOrder(3), Description("The color used to display the quotation. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), PropGridX.DisplayNameAttribute("Font Color")> Public Property QuotationColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' The color string is stored before conversion, so _color keeps the exact accepted
            ' text while _myColor holds GetColorFromString of it; a rejected value changes neither
            ' field.
            If IsValidColor(Value) Then
                _color = Value
                MyQuotationColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden Color form of QuotationColor; setting it does not touch _color.
    ''' </summary>
    <Browsable(False)> Public Property MyQuotationColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

End Class
