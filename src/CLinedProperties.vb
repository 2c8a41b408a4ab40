' Holds the settings of a lined worksheet activity as string properties that a property grid
' displays and edits. Each setter stores its value and then calls FireDocumentGenerate for word
' count, word selection, numbering and layout settings, or FireDocumentRefresh for font, color and
' letter case. Font and color are also kept as Font and Color objects, hidden from the grid, which
' the string setters update.
Option Explicit On 

Imports System.ComponentModel
Imports System.Drawing
Imports PropGridX

<Description("Expand to view the general options."), TypeConverter(GetType(OptionsConverter))> _
Public Class CLinedProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CLinedProperties"

    ''' <summary>
    ''' Every field starts with a default, so a new instance is usable before any property is set.
    ''' </summary>
    Private _activityMaximumWords As String = "25"
    ''' <summary>
    ''' The font string and the Font object are built separately from the same size of 12, not
    ''' derived from each other.
    ''' </summary>
    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
    Private _activityTextCase As String = "UPPERCASE"
    ''' <summary>
    ''' The color name and the Color value start as a matching pair; afterwards only
    ''' ActivityTextColor keeps them in step.
    ''' </summary>
    Private _color As String = "Black"
    Private _myColor As Color = Color.Black
    Private _columns As String = "2"
    Private _spacing As String = "16"
    Private _randomized As String = "Yes"
    Private _strShowWords As String = "Yes"
    Private _strShowNumbers As String = "Yes"
    Private _strRemovePunctuation As String = "No"


    <Description("Determines the maximum number of words to use in the activity."), PropGridX.DisplayName("Maximum Words"), PropertyOrder(0)> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal value As String)
            ' Integer.TryParse is used so that text which is not a whole number never throws.
            ' Text that is not a whole number falls back to the default of "25".
            Dim val As Integer
            ' TryParse accepts surrounding spaces and stores the text unchanged, so " 40 " is kept
            ' as typed. Text too large for an Integer fails to parse and becomes "25", not "100".
            If Integer.TryParse(value, val) Then
                ' The value is clamped to 5 through 100: "250" becomes "100", "3" becomes "5" and
                ' "40" stays "40".
                If val > 100 Then value = "100"
                If val < 5 Then value = "5"
            Else
                value = "25"
            End If
            _activityMaximumWords = value
            ' Regeneration runs on every assignment, even when the value has not changed.
            FireDocumentGenerate()
        End Set
    End Property

    <Description("Indicates whether the words in the activity are randomized or in the original word list order."), PropGridX.DisplayName("Randomized"), PropertyOrder(1), TypeConverter(GetType(YesNoConverter))> _
    Public Property Randomized() As String
        Get
            Return _randomized
        End Get
        Set(ByVal value As String)
            ' No check is made here; any string is stored as given.
            _randomized = value
            FireDocumentGenerate()
        End Set
    End Property

    <Description("Indicates whether the words are visible."), PropGridX.DisplayName("Show Words"), PropertyOrder(2), TypeConverter(GetType(YesNoConverter))> _
    Public Property ShowWords() As String
        Get
            Return _strShowWords
        End Get
        Set(ByVal value As String)
            _strShowWords = value
            FireDocumentGenerate()
        End Set
    End Property

    <Description("Indicates whether items are numbered."), PropGridX.DisplayName("Show Numbers"), PropertyOrder(3), TypeConverter(GetType(YesNoConverter))> _
    Public Property ShowNumbers() As String
        Get
            Return _strShowNumbers
        End Get
        Set(ByVal value As String)
            ' Like the other Yes/No settings, the text is stored without checking.
            _strShowNumbers = value
            FireDocumentGenerate()
        End Set
    End Property

    <Description("Indicates whether any punctuation in the words is removed."), PropGridX.DisplayName("Remove Punctuation"), PropertyOrder(4), TypeConverter(GetType(YesNoConverter))> _
    Public Property RemovePunctuation() As String
        Get
            Return _strRemovePunctuation
        End Get
        Set(ByVal value As String)
            _strRemovePunctuation = value
            FireDocumentGenerate()
        End Set
    End Property

    <Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), PropGridX.DisplayName("Activity Font"), PropertyOrder(5), Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal value As String)
            ' Font text that fails validation is ignored without an error, and no refresh happens.
            If MUtilities.IsValidFont(value) Then
                ' This must run before the next line, which reads the Font back.
                Me.MyActivityFont = MUtilities.GetFontFromShortString(value)
                ' The stored string is rebuilt from the parsed Font, so the grid shows the
                ' normalized short form rather than the text as typed.
                _activityFont = MUtilities.GetShortStringFromFont(Me.MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; setting this directly does not update ActivityFont or trigger a
    ''' refresh.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal value As Font)
            _myActivityFont = value
        End Set
    End Property

    <Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), PropGridX.DisplayName("Font Color"), PropertyOrder(6), Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
     Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal value As String)
            If MUtilities.IsValidColor(value) Then
                ' Unlike the font, the color name is kept exactly as typed, and the Color value is
                ' derived from it.
                _color = value
                Me.MyActivityTextColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; assigning it directly leaves ActivityTextColor unchanged and triggers
    ''' no refresh.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property


    <Description("Specifies the case the activity text is displayed in."), PropGridX.DisplayName("Case"), PropertyOrder(7), TypeConverter(GetType(TextCaseConverter))> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal value As String)
            ' A case change only refreshes the display; the word content is not regenerated.
            _activityTextCase = value
            FireDocumentRefresh()
        End Set
    End Property

    <Description("Determines the number of columns."), PropGridX.DisplayName("Columns"), PropertyOrder(9), TypeConverter(GetType(ColumnsConverter))> _
    Public Property Columns() As String
        Get
            Return _columns
        End Get
        Set(ByVal value As String)
            ' Any string is accepted here without validation.
            _columns = value
            FireDocumentGenerate()
        End Set
    End Property

    <Description("Specifies the spacing between the lines."), PropGridX.DisplayName("Vertical Spacing"), PropertyOrder(10), TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal value As String)
            ' Spacing is stored unchecked, and a change regenerates the document because the line
            ' layout changes.
            _spacing = value
            FireDocumentGenerate()
        End Set
    End Property

End Class
