' Holds the options for an alphabetical-order activity as properties edited in a property grid,
' mostly as strings, with a few hidden typed companions. The font and colour setters check the
' incoming string first and ignore input that fails, so the previous value stays. When input
' passes, they keep a matching Font or Color in step. Setters that change word count, order,
' columns or spacing call FireDocumentGenerate. Font, colour and case setters call
' FireDocumentRefresh instead.
Imports System.ComponentModel
Imports PropGridX

<DescriptionAttribute("Expand to view the general options."), _
TypeConverter(GetType(OptionsConverter))> _
Public Class CAlphabeticalProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CAlphabeticalProperties"

    Private _activityMaximumWords As String = "25"
    ''' <summary>
    ''' Both font defaults use the same 12-point size, so the string and the Font describe one font
    ''' from the start.
    ''' </summary>
    Private _activityFont As String = GetDefaultWorksheetFontString(12.0F)
    Private _myActivityFont As Font = GetDefaultWorksheetFont(12.0F)
    ''' <summary>
    ''' Each default colour name is paired with the Color it names, here and for the answer key
    ''' below, matching what the setters would produce.
    ''' </summary>
    Private _color As String = "Black"
    Private _myColor As Color = System.Drawing.Color.Black
    Private _activityTextCase As String = "UPPERCASE"
    Private _alphabeticalOrder As String = "Ascending"
    Private _columns As String = "2"
    Private _spacing As String = "16"
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = System.Drawing.Color.Red

    <DescriptionAttribute("Determines the maximum number of words to use in the activity."), _
    PropertyOrder(0), _
    PropGridX.DisplayName("Maximum Words")> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal value As String)
            ' Out-of-range numbers are clamped and anything non-numeric falls back to the default,
            ' so "150" becomes "100", "3" becomes "5" and "abc" becomes "25". In-range
            ' numbers are stored as whole numbers, fractions rounded.
            If IsNumeric(value) Then
                Dim d As Double = CDbl(value)
                If d > 100 Then value = "100"
                If d < 5 Then value = "5"
                ' Because d itself is never changed, this line does not undo the clamps above.
                ' CInt rounds halves to even, so "12.5" is stored as "12" and "13.5" as "14".
                If d >= 5 AndAlso d <= 100 Then value = CInt(d).ToString()
            Else
                value = "25"
            End If
            _activityMaximumWords = value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Alphabetical Order"), _
    DescriptionAttribute("Specifies the alphabetical order."), _
    PropertyOrder(1), _
    TypeConverter(GetType(AlphabeticalOrderConverter))> _
    Public Property AlphabeticalOrder() As String
        Get
            Return _alphabeticalOrder
        End Get
        Set(ByVal value As String)
            _alphabeticalOrder = value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Activity Font"), _
    PropertyOrder(2), _
    DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
    Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal value As String)
            If IsValidFont(value) Then
                MyActivityFont = GetFontFromShortString(value)
                ' The text is rebuilt from the parsed font instead of keeping the caller's string,
                ' so the grid's text always describes the stored Font object.
                _activityFont = GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal value As Font)
            _myActivityFont = value
        End Set
    End Property

    <DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayName("Font Color"), _
    PropertyOrder(3), _
    Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal value As String)
            If IsValidColor(value) Then
                ' Unlike the font, the colour text is kept exactly as entered, and the Color is
                ' derived from it afterwards.
                _color = value
                MyActivityTextColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    <DescriptionAttribute("Specifies the case the activity text is displayed in."), _
    PropGridX.DisplayName("Case"), _
    TypeConverter(GetType(TextCaseConverter)), _
    PropertyOrder(4)> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal value As String)
            _activityTextCase = value
            ' A case change calls only FireDocumentRefresh, not FireDocumentGenerate, and no check
            ' is made on the value here.
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Answer Key Color"), _
    DescriptionAttribute("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
    PropertyOrder(5), _
    Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal value As String)
            If IsValidColor(value) Then
                _keyColor = value
                MyAnswerColor = GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal value As Color)
            _myKeyColor = value
        End Set
    End Property

    <TypeConverter(GetType(ColumnsConverter)), _
    DescriptionAttribute("Determines the number of columns."), _
    PropertyOrder(6), _
    PropGridX.DisplayName("Columns")> _
    Public Property Columns() As String
        Get
            Return _columns
        End Get
        Set(ByVal value As String)
            ' The value is stored without any check in this setter, unlike ActivityMaximumWords,
            ' and then FireDocumentGenerate is called.
            _columns = value
            FireDocumentGenerate()
        End Set
    End Property

    <PropertyOrder(7), _
    DescriptionAttribute("Specifies the spacing between the items."), _
    TypeConverter(GetType(LineSpacingConverter)), _
    PropGridX.DisplayName("Vertical Spacing")> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal value As String)
            ' As with Columns, the spacing string is stored as given, with no numeric parsing
            ' here, before FireDocumentGenerate is called.
            _spacing = value
            FireDocumentGenerate()
        End Set
    End Property
End Class
