' Holds the editable settings for a missing-letters worksheet activity and shows them in a
' property grid in the order given by PropertyOrder, with each value stored as a display string.
' Changes to word count, randomization, columns and spacing call FireDocumentGenerate. Changes to
' font, text color, case and answer color call FireDocumentRefresh instead. Font and color strings
' are checked first, and an accepted value is mirrored into a hidden Font or Color property so the
' string and the object stay in step.
Imports PropGridX
Imports DevComponents.DotNetBar
Imports System.Drawing
Imports System.ComponentModel

<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the general options.")> _
Public Class CMissingLettersProperties
    Inherits CPropertiesBase

    Dim m_strModuleName As String = "CMissingLettersProperties"

    'Defaults
    Dim _activityMaximumWords As String = "25"
    ''' <summary>
    ''' The default font string and the Font object are both built for size 12, so they agree before
    ''' any setter runs. Changing one default without the other would leave them out of step.
    ''' </summary>
    Dim _activityFont As String = GetDefaultWorksheetFontString(12)
    Dim _myActivityFont As Font = GetDefaultWorksheetFont(12)
    Dim _activityTextCase As String = "UPPERCASE"
    ''' <summary>
    ''' Each color default is kept as a name and as a matching Color, and the two must be edited
    ''' together.
    ''' </summary>
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
    Dim _keyColor As String = "Red"
    Dim _myKeyColor As Color = Color.Red
    Dim _columns As String = "2"
    Dim _spacing As String = "16"
    Dim _randomized As String = "Yes"


    <PropertyOrder(0), PropGridX.DisplayName("Maximum Words"), Description("Determines the maximum number of words to use in the activity.")> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Out-of-range numbers are clamped rather than rejected: "150" is stored as "100", "3"
            ' as "5". Any entry that is not a whole number resets to "25".
            Dim X As Integer
            ' A whole number from 5 to 100 is stored exactly as entered, so "40" stays "40".
            If Integer.TryParse(Value, X) Then
                If X > 100 Then Value = "100"
                If X < 5 Then Value = "5"
            Else
                Value = "25"
            End If
            _activityMaximumWords = Value
            ' This fires on every assignment, including ones that were clamped, reset or left the
            ' value unchanged.
            FireDocumentGenerate()
        End Set
    End Property

    <PropertyOrder(1), PropGridX.DisplayName("Randomized"), Description("Indicates whether the words in the activity are " & _
       "randomized or in the original word list order."), _
       TypeConverter(GetType(YesNoConverter))> _
       Public Property Randomized() As String
        Get
            Return _randomized
        End Get
        Set(ByVal Value As String)
            ' The setter accepts any string. YesNoConverter only limits the choices the grid
            ' offers.
            _randomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropertyOrder(2), PropGridX.DisplayName("Activity Font"), Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
        Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' An invalid font string is ignored silently. The old values are kept and no event
            ' fires.
            If IsValidFont(Value) Then
                Me.MyActivityFont = GetFontFromShortString(Value)
                ' The stored string is rebuilt from the parsed Font rather than copied from the
                ' input. This keeps the text in the form GetShortStringFromFont produces and
                ' matched to MyActivityFont.
                _activityFont = GetShortStringFromFont(Me.MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property


    ''' <summary>
    ''' This is hidden from the grid. Assigning it directly does not update _activityFont or fire
    ''' any event.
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

    <PropertyOrder(3), PropGridX.DisplayName("Font Color"), Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
       Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                ' Unlike the font, the color text is stored as entered, and the Color is derived
                ' from it.
                _color = Value
                Me.MyActivityTextColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this directly leaves _color unchanged, so the grid text and the color in use can
    ''' differ.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    <PropertyOrder(4), PropGridX.DisplayName("Case"), Description("Specifies the case the activity text is displayed in."), _
        TypeConverter(GetType(TextCaseConverter))> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal Value As String)
            ' No check is made here. The grid's choices come from TextCaseConverter, and the
            ' default is "UPPERCASE".
            _activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropertyOrder(5), PropGridX.DisplayName("Answer Key Color"), Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
       Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' This uses the same validate-then-mirror pattern as the text color, but for the
            ' answer key.
            If IsValidColor(Value) Then
                _keyColor = Value
                Me.MyAnswerColor = GetColorFromString(_keyColor)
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

    <PropertyOrder(6), PropGridX.DisplayName("Columns"), Description("Determines the number of columns."), _
        TypeConverter(GetType(ColumnsConverter))> _
    Public Property Columns() As String
        Get
            Return _columns
        End Get
        Set(ByVal Value As String)
            ' Columns and spacing are stored unchecked, since their converters supply the lists.
            ' Both call FireDocumentGenerate rather than FireDocumentRefresh.
            _columns = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropertyOrder(7), PropGridX.DisplayName("Vertical Spacing"), Description("Specifies the spacing between the questions."), _
        TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            _spacing = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class
