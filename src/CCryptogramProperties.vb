' Holds the property-grid settings for a cryptogram activity: the font, text color and line
' spacing are exposed to the grid as strings. The parsed Font and Color values are kept in hidden
' companion properties. The font and color setters ignore invalid input and then ask for a
' document refresh. The spacing setter stores its value without any check and asks for a full
' document regeneration instead.
Imports PropGridX
Imports System.ComponentModel
Imports System.Drawing.Design

<Description("Expand to view the general options."), _
TypeConverter(GetType(OptionsConverter))> _
Public Class CCryptogramProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String

    Public Sub New()
        MyBase.New()
        m_strModuleName = "CCryptogramProperties"
    End Sub

    Private _activityFont As String = GetDefaultWorksheetFontString(12)

    <Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
        PropGridX.DisplayName("Activity Font"), _
        PropertyOrder(0), _
        Editor(GetType(ZallaLor.VocabularyWF3.EditorFont), GetType(UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' An invalid font string leaves the stored text and MyActivityFont unchanged, and no
            ' refresh is fired.
            If Not IsValidFont(Value) Then Return
            MyActivityFont = GetFontFromShortString(Value)
            ' The text is rebuilt from the parsed Font, so the stored string is the normalized
            ' form rather than the raw input.
            _activityFont = GetShortStringFromFont(MyActivityFont)
            FireDocumentRefresh()
        End Set
    End Property
    ''' <summary>
    ''' This is hidden from the grid and is kept in step by the ActivityFont setter, but it starts
    ''' from its own default of size 12.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityFont() As System.Drawing.Font = GetDefaultWorksheetFont(12)

    Private _activityTextColor As String = "Black"
    <Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
        PropGridX.DisplayName("Font Color"), _
        PropertyOrder(1), _
        Editor(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal Value As String)
            ' An invalid color leaves both the string and MyActivityTextColor unchanged, and no
            ' refresh is fired.
            If Not IsValidColor(Value) Then Return
            ' Unlike the font, the color text is stored exactly as entered.
            _activityTextColor = Value
            MyActivityTextColor = GetColorFromString(_activityTextColor)
            FireDocumentRefresh()
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyActivityTextColor() As System.Drawing.Color = System.Drawing.Color.Black

    Private _spacing As String = "16"
    <Description("Specifies the spacing between the lines."), _
    PropGridX.DisplayName("Vertical Spacing"), _
    PropertyOrder(2), _
    TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' There is no validation here, and a spacing change triggers a regeneration rather
            ' than a refresh.
            _spacing = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class
