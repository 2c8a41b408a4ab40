' Holds the user-editable settings of a multiple-choice activity for a property grid, each kept as
' a string so the grid can show and edit it. Setters for content settings (word count,
' randomization, spacing) call FireDocumentGenerate, while setters for appearance (font and
' colors) call FireDocumentRefresh. Font and colors are kept twice: as the string shown in the
' grid and as a parsed Font or Color exposed through hidden My… properties, which the string
' setters keep in step.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.Design

<DescriptionAttribute("Expand to view the general options."), TypeConverter(GetType(OptionsConverter))> _
Public Class CMultipleChoiceProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CMultipleChoiceProperties"

    Private _activityMaximumWords As String = "25"
    <DescriptionAttribute("Determines the maximum number of words to use in the activity."), PropGridX.DisplayName("Maximum Words"), PropGridX.PropertyOrder(0)> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Non-numeric input falls back to the default "25"; numbers are clamped to 5..100 and
            ' rounded to a whole number, e.g. "150" becomes "100", "3" becomes "5", and "12.5"
            ' becomes "12" because CInt rounds halves to even.
            If IsNumeric(Value) Then
                Dim dValue As Double = CDbl(Value)
                If dValue > 100 Then Value = "100"
                If dValue < 5 Then Value = "5"
                ' The range test reads dValue, not Value, so it cannot undo a clamp made on the
                ' lines above.
                If dValue >= 5 AndAlso dValue <= 100 Then Value = CInt(dValue).ToString()
            Else : Value = "25"
            End If
            _activityMaximumWords = Value
            FireDocumentGenerate()
        End Set
    End Property

    Private _randomized As String = "Yes"
    <PropGridX.DisplayName("Randomized"), TypeConverter(GetType(YesNoConverter)), DescriptionAttribute("Indicates whether the words in the activity are randomized or in the original word list order."), PropGridX.PropertyOrder(1)> _
    Public Property Randomized() As String
        Get
            Return _randomized
        End Get
        Set(ByVal Value As String)
            ' Any text is stored as given, with no check.
            _randomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
    <PropGridX.DisplayName("Activity Font"), Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor)), DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), PropGridX.PropertyOrder(2)> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' Strings that fail validation are ignored, which keeps the old font and skips the
            ' refresh.
            If MUtilities.IsValidFont(Value) Then
                MyActivityFont = MUtilities.GetFontFromShortString(Value)
                ' The stored text is rebuilt from the parsed font, so after this setter it matches
                ' MyActivityFont in a normalized form.
                _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; assigning it directly changes neither ActivityFont's text nor triggers
    ''' a refresh.
    ''' </summary>
    <Browsable(False)> Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal Value As Font)
            _myActivityFont = Value
        End Set
    End Property
    Private _color As String = "Black"
    Private _myColor As Color = Color.Black
    <PropGridX.DisplayName("Font Color"), Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), PropGridX.PropertyOrder(3)> _
    Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' Invalid color strings are ignored; a valid one is stored as typed and parsed into
            ' MyActivityTextColor.
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                MyActivityTextColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' As with MyActivityFont, setting this directly leaves the string and the document untouched.
    ''' </summary>
    <Browsable(False)> Public Property MyActivityTextColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Color.Red
    <PropGridX.DisplayName("Answer Key Color"), Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), DescriptionAttribute("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), PropGridX.PropertyOrder(4)> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' Follows the same pattern as the text color, feeding MyAnswerColor.
            If MUtilities.IsValidColor(Value) Then
                _keyColor = Value
                MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property
    Private _spacing As String = "16"
    <DescriptionAttribute("Specifies the spacing between the questions."), PropGridX.DisplayName("Vertical Spacing"), PropGridX.PropertyOrder(5), TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' Stored without a check, and it triggers a full regeneration like the other layout
            ' settings.
            _spacing = Value
            FireDocumentGenerate()
        End Set
    End Property
End Class
