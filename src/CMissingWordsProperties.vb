' Holds the editable settings of a missing-words activity and exposes them to a property grid with
' fixed order, display names, converters and editors. Each browsable property is a string that the
' grid edits. Font and color also keep a parsed object, hidden from the grid, which the string
' setter updates. Randomized and AnswerLineLength call FireDocumentGenerate after a change, while
' font, color and spacing call FireDocumentRefresh.
Imports System.Drawing.Design
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Drawing
Imports PropGridX

<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the general options.")> _
Public Class CMissingWordsProperties : Inherits CPropertiesBase
    Private m_strModuleName As String = "CMissingWordsProperties"
    Private _strRandomized As String = "Yes"
    ''' <summary>
    ''' The string and the Font both come from the same 12-point default, so the pair starts out
    ''' matching.
    ''' </summary>
    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12.0F)
    Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12.0F)
    Private _activityTextColor As String = "Black"
    Private _myActivityTextColor As Color = color.Black
    Private _spacing As String = "16"
    Private _lineLength As String = "Auto Length"

    <Description("Indicates whether the sentences in the activity are randomized or in the original order."), PropertyOrderAttribute(0), PropGridX.DisplayName("Randomized"), TypeConverter(GetType(YesNoConverter))> _
 Public Property Randomized() As String
        Get
            Return _strRandomized
        End Get
        Set(ByVal Value As String)
            ' No check is made here, so the value is stored exactly as given before regeneration.
            _strRandomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    <Editor(GetType(EditorFont), GetType(UITypeEditor)), Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), PropGridX.DisplayName("Activity Font"), PropertyOrderAttribute(1)> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' Input that fails validation is dropped without an error, and the earlier font and
            ' string stay in place.
            If MUtilities.IsValidFont(Value) Then
                MyActivityFont = MUtilities.GetFontFromShortString(Value)
                ' The stored string is rebuilt from the parsed Font rather than copied from the
                ' input, so it always matches MyActivityFont.
                _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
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
            ' This setter changes only the object: ActivityFont keeps its old string and no
            ' refresh is raised.
            _myActivityFont = Value
        End Set
    End Property
    <Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), PropGridX.DisplayName("Font Color"), PropertyOrderAttribute(2)> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) Then
                ' Unlike the font, the color string is kept as typed and is not rebuilt from the
                ' parsed Color.
                _activityTextColor = Value
                MyActivityTextColor = MUtilities.GetColorFromString(_activityTextColor)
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
            ' As with the font, this updates only the object, not ActivityTextColor, and raises no
            ' refresh.
            _myActivityTextColor = Value
        End Set
    End Property
    <Description("Specifies the spacing between the items."), PropGridX.DisplayName("Vertical Spacing"), PropertyOrderAttribute(3), TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' The spacing stays a string here and is not parsed or range-checked before the
            ' refresh.
            _spacing = Value
            FireDocumentRefresh()
        End Set
    End Property
    <Description("Specifies the length of the answer lines."), PropGridX.DisplayName("Answer Line Length"), PropertyOrderAttribute(4), TypeConverter(GetType(ClozeLineLengthConverter))> _
    Public Property AnswerLineLength() As String
        Get
            Return _lineLength
        End Get
        Set(ByVal Value As String)
            _lineLength = Value
            FireDocumentGenerate()
        End Set
    End Property
End Class
