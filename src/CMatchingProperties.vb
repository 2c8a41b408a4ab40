' Holds the editable settings of a matching activity that a property grid shows, ordered by
' PropertyOrder from 0 to 7. Every setting is stored as a string for the grid. Font and colour
' settings also keep a parsed Font or Color in a hidden companion property, which the string
' setter updates only when its input is valid. Setters that alter word count, order or layout call
' FireDocumentGenerate, while font, colour and case setters call FireDocumentRefresh.
Imports PropGridX
Imports System.Drawing.Design
Imports System.ComponentModel


<System.ComponentModel.Description("Expand to view the general options."), _
TypeConverter(GetType(OptionsConverter))> _
Public Class CMatchingProperties : Inherits CPropertiesBase

  Private m_strModuleName As String = "CMatchingProperties"

#Region " Properties "
  ''' <summary>
  ''' The default "25" is the same value the setter falls back to for nonnumeric input.
  ''' </summary>
  Private _activityMaximumWords As String = "25"
  <PropGridX.DisplayName("Maximum Words")> _
  <DescriptionAttribute("Determines the maximum number of words to use in the activity.")> _
  <PropertyOrder(0)> _
  Public Property ActivityMaximumWords() As String
    Get
      Return _activityMaximumWords
    End Get
    Set(ByVal Value As String)

      ' Nonnumeric input falls back to the default of 25, and numbers are clamped to 5..100, so
      ' "3" becomes "5" and "250" becomes "100". In-range input is stored as a whole number.
      If Microsoft.VisualBasic.IsNumeric(Value) = True Then

        ' The range checks use this parsed number, not the possibly replaced Value string, so
        ' "4.6" is caught by the lower bound and becomes "5".
        Dim dblVal As Double = CDbl(Value)

        If dblVal > 100 Then Value = "100"
        If dblVal < 5 Then Value = "5"
        ' CInt rounds halves to the nearest even number, so "12.5" is stored as "12" and "13.5" as
        ' "14".
        Value = CInt(Value).ToString()

      Else
        Value = "25"
      End If

      _activityMaximumWords = Value
      FireDocumentGenerate()

    End Set
  End Property


#Region " Randomized "

  ''' <summary>
  ''' Any string is stored without checking, so only the grid's converter limits it to its choices.
  ''' </summary>
  Private _randomized As String = "Yes"
  <DescriptionAttribute("Indicates whether the words in the activity are randomized or in the original word list order."), _
  TypeConverter(GetType(YesNoConverter))> _
  <PropGridX.DisplayName("Randomized")> _
  <PropertyOrder(1)> _
  Public Property Randomized() As String
    Get
      Return _randomized
    End Get
    Set(ByVal Value As String)
      _randomized = Value
      FireDocumentGenerate()
    End Set
  End Property

#End Region

#Region "FontActivity"
  ''' <summary>
  ''' This default must describe the same 12-point font as _myActivityFont's default so the two
  ''' agree before the first assignment.
  ''' </summary>
  Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
  <DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
  PropGridX.DisplayName("Activity Font"), PropertyOrder(2), _
  Editor(GetType(EditorFont), GetType(UITypeEditor))> _
  Public Property ActivityFont() As String
    Get
      Return _activityFont
    End Get
    Set(ByVal Value As String)
      ' An invalid font string is ignored, which keeps both the string and the Font unchanged and
      ' raises no refresh.
      If MUtilities.IsValidFont(Value) Then
        MyActivityFont = MUtilities.GetFontFromShortString(Value)
        ' Converting the parsed Font back to a string keeps the displayed text consistent with the
        ' Font object.
        _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
        FireDocumentRefresh()
      End If
    End Set
  End Property


  ''' <summary>
  ''' Hidden from the grid; it is set through ActivityFont so it stays paired with _activityFont.
  ''' </summary>
  Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
  <System.ComponentModel.Browsable(False)> _
  Public Property MyActivityFont() As Font
    Get
      Return _myActivityFont
    End Get
    Set(ByVal Value As Font)
      _myActivityFont = Value
    End Set
  End Property
#End Region

#Region "ColorActivity"
  ''' <summary>
  ''' "Black" matches the Color.Black default of _myColor.
  ''' </summary>
  Private _color As String = "Black"
  <DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
PropGridX.DisplayName("Font Color"), PropertyOrder(3), _
Editor(GetType(EditorColor), GetType(UITypeEditor))> _
  Public Property ActivityTextColor() As String
    Get
      Return _color
    End Get
    Set(ByVal Value As String)
      ' An invalid colour name is ignored, so the previous colour and Color stay in place and no
      ' refresh is raised.
      If MUtilities.IsValidColor(Value) Then
        ' Unlike the font, the colour string is kept exactly as entered rather than rebuilt from
        ' the parsed Color.
        _color = Value
        MyActivityTextColor = MUtilities.GetColorFromString(_color)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  Private _myColor As Color = Color.Black
  <System.ComponentModel.Browsable(False)> _
  Public Property MyActivityTextColor() As Color
    Get
      Return _myColor
    End Get
    Set(ByVal Value As Color)
      _myColor = Value
    End Set
  End Property
#End Region

#Region "Case"
  ''' <summary>
  ''' Stored unchecked; a case change calls only FireDocumentRefresh because it does not change
  ''' which words are placed.
  ''' </summary>
  Private _activityTextCase As String = "UPPERCASE"
  <PropertyOrder(4), _
    DescriptionAttribute("Specifies the case the activity text is displayed in."), _
    TypeConverter(GetType(TextCaseConverter)), _
    PropGridX.DisplayName("Case")> _
  Public Property ActivityTextCase() As String
    Get
      Return _activityTextCase
    End Get
    Set(ByVal Value As String)
      _activityTextCase = Value
      FireDocumentRefresh()
    End Set
  End Property
#End Region

#Region "AnswerColor"
  ''' <summary>
  ''' "Red" matches the Color.Red default of _myKeyColor.
  ''' </summary>
  Private _keyColor As String = "Red"
  <DescriptionAttribute("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
     PropGridX.DisplayName("Answer Key Color"), _
     PropertyOrder(5), _
     Editor(GetType(EditorColor), GetType(UITypeEditor))> _
  Public Property AnswerColor() As String
    Get
      Return _keyColor
    End Get
    Set(ByVal Value As String)

      If MUtilities.IsValidColor(Value) Then
        _keyColor = Value

        MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
        FireDocumentRefresh()
      End If

    End Set
  End Property

  Private _myKeyColor As Color = Color.Red
  <System.ComponentModel.Browsable(False)> Public Property MyAnswerColor() As Color
    Get
      Return _myKeyColor
    End Get
    Set(ByVal Value As Color)
      _myKeyColor = Value
    End Set
  End Property
#End Region

#Region "Columns"
  ''' <summary>
  ''' Stored unchecked as text; a change calls FireDocumentGenerate because the column count affects
  ''' the layout.
  ''' </summary>
  Private _columns As String = "2"
  <PropertyOrder(6), PropGridX.DisplayName("Columns"), _
      Description("Determines the number of columns."), _
  TypeConverter(GetType(ColumnsConverter))> _
  Public Property Columns() As String
    Get
      Return _columns
    End Get
    Set(ByVal Value As String)
      _columns = Value
      FireDocumentGenerate()
    End Set
  End Property
#End Region

#Region "ByLabel"
  ''' <summary>
  ''' Like Columns, any string is accepted, and a change calls FireDocumentGenerate.
  ''' </summary>
  Private _spacing As String = "16"
  <PropertyOrder(7), PropGridX.DisplayName("Vertical Spacing"), _
    Description("Specifies the spacing between the questions."), _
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

#End Region

#End Region

End Class
