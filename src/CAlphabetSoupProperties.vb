' Holds the user-editable settings for an alphabet soup activity, which a property grid shows
' using the display name, order, description, editor and converter attributes on each property.
' Every visible property keeps its value as a string. The font and color properties also keep a
' parsed Font or Color in a hidden companion property that their setters update. Changing the word
' limit or the ordering calls FireDocumentGenerate, while appearance changes call
' FireDocumentRefresh. Font or color strings that fail validation are ignored, so the previous
' values stay.
Option Strict On
Option Explicit On

Imports PropGridX
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design

<TypeConverter(GetType(OptionsConverter)), _
Description("Expand to view the general options.")> _
Public Class CAlphabetSoupProperties


    Inherits CPropertiesBase
    Private m_strModuleName As String = "CAlphabetSoupProperties"


    ''' <summary>
    ''' The word limit is kept as text because the grid edits it as text; the setter below clamps it
    ''' to the range 5 to 100.
    ''' </summary>
    Private _activityMaximumWords As String = "25"
    Private _strRandomized As String = "Yes"
    ''' <summary>
    ''' Each string default has a typed twin set to the same size-12 font or the same named color,
    ''' so the two agree before any setter runs.
    ''' </summary>
    Private _activityFont As String = GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = GetDefaultWorksheetFont(12)
    Private _activityTextCase As String = "UPPERCASE"
    Private _activityTextColor As String = "Black"
    Private _myActivityTextColor As Color = Color.Black

    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Color.Red
    Private _lineWidth As String = "1"
    Private _answerStyle As String = "Capsules"
    Private _lineColor As String = "Blue"
    Private _myLineColor As Color = Color.Blue

    <Description("Determines the maximum number of words to use in the activity."), _
    PropGridX.DisplayName("Maximum Words"), PropertyOrder(0)> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Non-numeric input, including an empty string, falls back to "25". For example, "3"
            ' becomes 5, "250" becomes 100, and "7.6" is clamped to 7.6 and then rounded by CInt
            ' to "8".
            If IsNumeric(Value) Then
                Dim i As Integer = CInt(Math.Max(5, Math.Min(100, CDbl(Value))))
                Value = i.ToString()
            Else
                Value = "25"
            End If
            _activityMaximumWords = Value
            ' The word limit changes the content of the puzzle, so this asks for a full generate
            ' rather than a refresh.
            FireDocumentGenerate()
        End Set
    End Property

    <PropertyOrder(1), PropGridX.DisplayName("Randomized"), Description("Indicates whether the words in the activity are randomized or in the original word list order."), _
 TypeConverter(GetType(YesNoConverter))> _
    Public Property Randomized() As String
        Get
            Return _strRandomized
        End Get
        Set(ByVal Value As String)
            ' The YesNoConverter offers the choices in the grid, but this setter stores whatever
            ' string it receives without checking it.
            _strRandomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Activity Font"), _
        Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
        Editor(GetType(EditorFont), GetType(UITypeEditor)), PropertyOrder(2)> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' An invalid font string leaves both font fields unchanged and raises no event.
            If IsValidFont(Value) Then
                MyActivityFont = GetFontFromShortString(Value)
                ' The stored string is rebuilt from the parsed Font rather than copied from the
                ' input, so the grid shows the normalized form.
                _activityFont = GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is hidden from the grid. Setting it directly does not update ActivityFont or raise any
    ''' event, so the string and the Font can drift apart.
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

    <PropGridX.DisplayName("Font Color"), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrder(3), Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog.")> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal Value As String)
            ' The string is stored first and then parsed into the Color twin. An invalid color
            ' changes neither field.
            If IsValidColor(Value) Then
                _activityTextColor = Value
                MyActivityTextColor = GetColorFromString(_activityTextColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like MyActivityFont, assigning this directly skips validation, the string field and the
    ''' refresh.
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

    <Description("Specifies the case the activity text is displayed in."), _
    PropertyOrder(4), PropGridX.DisplayName("Case"), _
    TypeConverter(GetType(TextCaseConverter))> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal Value As String)
            ' The case value is not validated here. Only a refresh is raised, since the word set
            ' is unchanged.
            _activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropertyOrder(5), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
   PropGridX.DisplayName("Answer Key Color"), _
   Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog.")> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' This uses the same validate, store and parse pattern as ActivityTextColor, applied
            ' to the answer key color.
            If IsValidColor(Value) Then
                _keyColor = Value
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
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property

    <Description("Specifies the style of the markers used to identify the answers."), _
    PropGridX.DisplayName("Answer Key Style"), PropertyOrder(6), _
    TypeConverter(GetType(AnswerStyleConverter))> _
    Public Property AnswerStyle() As String
        Get
            Return _answerStyle
        End Get
        Set(ByVal Value As String)
            ' The style string is stored as given. The choices come only from AnswerStyleConverter
            ' in the grid.
            _answerStyle = Value
            FireDocumentRefresh()
        End Set
    End Property

    <TypeConverter(GetType(LineWidthConverter)), _
    Description("Determines the width of the marker lines."), _
    PropertyOrder(7), PropGridX.DisplayName("Answer Key Line Width")> _
    Public Property AnswerLineWidth() As String
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As String)
            ' The width stays a string and is not checked for being numeric here.
            _lineWidth = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropertyOrder(8), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    PropGridX.DisplayName("Answer Line Color"), _
    Description("The color used to display the answer lines on the answer key. Press the ellipsis button to display the color selection dialog.")> _
    Public Property AnswerLineColor() As String
        Get
            Return _lineColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _lineColor = Value
                ' This keeps the hidden Color twin in step with the validated string before the
                ' refresh is raised.
                MyAnswerLineColor = GetColorFromString(_lineColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerLineColor() As Color
        Get
            Return _myLineColor
        End Get
        Set(ByVal Value As Color)
            _myLineColor = Value
        End Set
    End Property

End Class
