Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' General options of the word shapes activity. The word count and order choose the words, so they
''' regenerate, as do the columns and spacing that size the layout; fonts and colors redraw.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the general options.")> _
Public Class CWordShapesProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CWordShapesProperties"

    ''' <summary>
    ''' Each option is held as the string the grid shows; the font and the two colours also keep a
    ''' parsed copy in the matching My field, which their String setters update together.
    ''' </summary>
    Private _activityMaximumWords As String = "25"
    Private _randomized As String = "Yes"
    ''' <summary>
    ''' Both font defaults are built from size 12, so the string and the Font start in step.
    ''' </summary>
    Private _activityFont As String = GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = GetDefaultWorksheetFont(12)
    Private _activityTextColor As String = "Black"
    Private _myActivityTextColor As Color = Color.Black
    Private _answerColor As String = "Red"
    Private _myAnswerColor As Color = Color.Red
    Private _columns As String = "2"
    Private _lineSpacing As String = "16"
    Private _languageScript As String = "English"

    <PropGridX.DisplayName("Maximum Words"), PropertyOrder(0), _
    Description("Determines the maximum number of words to use in the activity.")> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Numbers are clamped to 5-100 and anything non-numeric falls back to 25, as in the
            ' other activities: GetMaximumWords parses this value with Integer.Parse.
            If IsNumeric(Value) Then
                ' Worked values: "150" gives i = 150 and becomes "100"; "3.7" becomes "5"; "12.6"
                ' passes both checks and CInt rounds it to "13", while "12.5" rounds half to even
                ' and gives "12".
                Dim i As Double = CDbl(Value)
                If i > 100 Then Value = "100"
                If i < 5 Then Value = "5"
                Value = CInt(Value).ToString()
            Else
                ' Empty or non-numeric text, such as "abc", stores the default "25".
                Value = "25"
            End If
            _activityMaximumWords = Value
            ' Fires even when the clamped value equals the old one, so every edit regenerates the
            ' word selection.
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Randomized"), PropertyOrder(1), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the words in the activity are randomized or in the original word list order.")> _
    Public Property Randomized() As String
        Get
            Return _randomized
        End Get
        Set(ByVal Value As String)
            ' Stored without checking here; the YesNoConverter supplies the choices offered in the
            ' grid.
            _randomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Activity Font"), PropertyOrder(2), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog.")> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' A string that IsValidFont rejects changes nothing and fires no refresh.
            If IsValidFont(Value) Then
                MyActivityFont = GetFontFromShortString(Value)
                ' The stored text is rebuilt from the parsed Font rather than kept as typed, so
                ' after a valid set ActivityFont reads back in the short-string form of
                ' MyActivityFont.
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
        Set(ByVal Value As Font)
            ' A direct set changes neither ActivityFont nor the drawing; only the ActivityFont
            ' setter keeps the two in step and fires a refresh.
            _myActivityFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(3), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog.")> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal Value As String)
            ' Unlike the font, the colour text is kept as entered and only the Color is derived
            ' from it; an invalid name changes nothing.
            If IsValidColor(Value) Then
                _activityTextColor = Value
                MyActivityTextColor = GetColorFromString(_activityTextColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return _myActivityTextColor
        End Get
        Set(ByVal Value As Color)
            ' As with MyActivityFont, a direct set leaves ActivityTextColor as it was and fires
            ' nothing.
            _myActivityTextColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Answer Key Color"), PropertyOrder(4), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog.")> _
    Public Property AnswerColor() As String
        Get
            Return _answerColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _answerColor = Value
                MyAnswerColor = GetColorFromString(_answerColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerColor() As Color
        Get
            Return _myAnswerColor
        End Get
        Set(ByVal Value As Color)
            ' A direct set leaves AnswerColor as it was and fires nothing.
            _myAnswerColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Columns"), PropertyOrder(5), TypeConverter(GetType(ColumnsConverter)), _
    Description("Determines the number of columns.")> _
    Public Property Columns() As String
        Get
            Return _columns
        End Get
        Set(ByVal Value As String)
            ' Stored unchecked, with ColumnsConverter supplying the grid's choices; it regenerates
            ' rather than refreshes because the column count sizes the layout.
            _columns = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Vertical Spacing"), PropertyOrder(6), TypeConverter(GetType(LineSpacingConverter)), _
    Description("Specifies the spacing between the words.")> _
    Public Property LineSpacing() As String
        Get
            Return _lineSpacing
        End Get
        Set(ByVal Value As String)
            ' Stored unchecked, with LineSpacingConverter offering the choices; like Columns it
            ' regenerates because the spacing sizes the layout.
            _lineSpacing = Value
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' Hidden and fires nothing: the value is only saved with the settings and loaded back.
    ''' </summary>
    <Browsable(False)> _
    Public Property LanguageScript() As String
        Get
            Return _languageScript
        End Get
        Set(ByVal Value As String)
            _languageScript = Value
        End Set
    End Property

End Class
