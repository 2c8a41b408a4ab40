' Holds the user-editable settings for a letter patterns worksheet, shown in a property grid. Each
' visible property is a string. The font and color ones also keep a hidden Font or Color copy in
' step. Setters for count, columns and spacing call FireDocumentGenerate, while those for font,
' colors and case call FireDocumentRefresh. Attributes set each entry's label, order, editor or
' converter.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports PropGridX

<TypeConverter(GetType(OptionsConverter)), _
Description("Expand to view the general options.")> _
Public Class CLetterPatternsProperties
    Inherits CPropertiesBase

    'Private members
    Private m_strModuleName As String = "CLetterPatternsProperties"
    ''' <summary>
    ''' Numeric settings are stored as strings because the grid edits them through string
    ''' properties.
    ''' </summary>
    Private _numberOfQuestions As String = "20"
    ''' <summary>
    ''' The font is kept twice, as a short string for the grid and as a Font object, both defaulting
    ''' to size 12.
    ''' </summary>
    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
    ''' <summary>
    ''' Each color pair starts in agreement, "Black" with Color.Black and "Red" with Color.Red
    ''' below.
    ''' </summary>
    Private _activityTextColor As String = "Black"
    Private _myActivityTextColor As Color = Color.Black
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Color.Red
    Private _activityTextCase As String = "UPPERCASE"
    Private _columns As String = "2"
    Private _spacing As String = "16" 'Vertical gap

    ''' <summary>
    ''' Nothing to do here, because every field gets its default from its initializer.
    ''' </summary>
    Sub New()

    End Sub

#Region "All Worksheets"

    <PropGridX.DisplayName("Number of Questions"), _
    Description("Determines the number of questions in the activity."), _
    PropertyOrder(0)> _
    Public Property NumberOfQuestions() As String
        Get
            Return _numberOfQuestions
        End Get
        Set(ByVal Value As String)

            ' Clamps to the range 2 to 100, and non-numeric text resets to "20". For example "150"
            ' becomes "100", "1" becomes "2", "abc" becomes "20", and "7.6" rounds through CInt to
            ' "8".
            If IsNumeric(Value) Then
                Dim m_intValue As Integer = CInt(Value)
                ' Writing the integer back normalizes the text, so " 05" is stored as "5".
                Value = CStr(m_intValue)
                If m_intValue > 100 Then
                    Value = "100"
                End If
                If m_intValue < 2 Then
                    Value = "2"
                End If
            Else
                Value = "20"
            End If

            _numberOfQuestions = Value
            ' A new count calls FireDocumentGenerate rather than FireDocumentRefresh.
            FireDocumentGenerate()

        End Set
    End Property

    <PropGridX.DisplayName("Activity Font"), _
    Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
    PropertyOrder(1), _
    Editor(GetType(EditorFont), GetType(UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)

            ' An invalid font string is ignored with no event fired. A valid one is round-tripped
            ' through a Font so the stored string takes the canonical short form.
            If MUtilities.IsValidFont(Value) Then
                MyActivityFont = MUtilities.GetFontFromShortString(Value)
                _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If

        End Set
    End Property

    ''' <summary>
    ''' This is hidden from the grid. Setting it directly neither updates _activityFont nor fires an
    ''' event.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal Value As Font)
            _myActivityFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), _
    Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
    PropertyOrder(2), _
    Editor(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal Value As String)

            ' Unlike the font, the color text is stored exactly as entered once it passes
            ' validation.
            If MUtilities.IsValidColor(Value) Then
                _activityTextColor = Value
                MyActivityTextColor = MUtilities.GetColorFromString(_activityTextColor)
                FireDocumentRefresh()
            End If

        End Set
    End Property
    ''' <summary>
    ''' This is hidden from the grid and set by ActivityTextColor. A direct set fires no event.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return _myActivityTextColor
        End Get
        Set(ByVal Value As Color)
            _myActivityTextColor = Value
        End Set
    End Property

    <PropertyOrder(3), _
    TypeConverter(GetType(TextCaseShortConverter)), _
    PropGridX.DisplayName("Case"), _
    Description("Specifies the case the activity text is displayed in.")> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal Value As String)
            ' There is no validation here, and the choices offered come from
            ' TextCaseShortConverter.
            _activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property

#End Region
#Region "Answer Key"

    <PropertyOrder(4), _
    Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
    Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    PropGridX.DisplayName("Answer Key Color")> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)

            ' Invalid color text leaves both the string and the Color unchanged.
            If MUtilities.IsValidColor(Value) Then
                _keyColor = Value
                MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If

        End Set
    End Property
    ''' <summary>
    ''' This is the Color form of AnswerColor. A direct set does not touch _keyColor.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property

#End Region
#Region "Layout"

    <Description("Determines the number of columns."), _
    TypeConverter(GetType(ColumnsConverter)), _
    PropertyOrder(5), _
    PropGridX.DisplayName("Columns")> _
    Public Property Columns() As String
        Get
            Return _columns
        End Get
        Set(ByVal Value As String)
            ' This is stored unvalidated, with the choices supplied by ColumnsConverter. A change
            ' calls FireDocumentGenerate.
            _columns = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Vertical Spacing"), _
    PropertyOrder(6), _
    Description("Specifies the spacing between the questions."), _
    TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' This is the vertical gap between questions, stored unvalidated, with the choices
            ' from LineSpacingConverter.
            _spacing = Value
            FireDocumentGenerate()
        End Set
    End Property

#End Region

End Class
