''' <summary>
''' Holds the settings for a hidden-letter activity as strings for a property grid, shown in the
''' order set by PropertyOrder 0 to 8. Each setter stores its value and then signals the document.
''' Maximum Words, Randomized, Hidden Letters and Columns call FireDocumentGenerate, while font,
''' colors, case and spacing call FireDocumentRefresh. Font and color settings keep a string for the
''' grid and a parsed Font or Color in a hidden companion property. The string setter updates both,
''' and it ignores an invalid string without raising any event.
''' </summary>
<System.ComponentModel.Description("Expand to view the general options."), _
  System.ComponentModel.TypeConverter(GetType(OptionsConverter))> _
Public Class CHiddenLetterProperties : Inherits CPropertiesBase

  Private m_strModuleName As String = "CHiddenLetterProperties"

  ''' <summary>
  ''' The default "25" is also the value that the setter falls back to when it gets non-numeric
  ''' text.
  ''' </summary>
  Private _activityMaximumWords As String = "25"
  <PropGridX.PropertyOrder(0), PropGridX.DisplayName("Maximum Words"), System.ComponentModel.Description("Determines the maximum number of words to use in the activity.")> _
  Property ActivityMaximumWords() As String
    Get
      Return _activityMaximumWords
    End Get
    Set(ByVal Value As String)
      ' Non-numeric text resets to "25". Numeric text is clamped to 5..100, so "250" is stored as
      ' "100" and "2" as "5". In-range text is stored as a whole number.
      If IsNumeric(Value) Then
        Dim i As Double = CDbl(Value)
        If i > 100 Then
          Value = "100"
        End If
        If i < 5 Then
          Value = "5"
        End If
        ' CInt rounds halves to even, so "6.5" is stored as "6" and "7.5" as "8". A clamped value
        ' is already whole, so it passes through unchanged.
        Value = CInt(Value).ToString()
      Else
        Value = "25"
      End If
      _activityMaximumWords = Value
      FireDocumentGenerate()
    End Set
  End Property

  Private _randomized As String = "Yes"
  <PropGridX.PropertyOrder(1), PropGridX.DisplayName("Randomized"), System.ComponentModel.TypeConverter(GetType(YesNoConverter)), _
     System.ComponentModel.Description("Indicates whether the words in the activity are randomized or in the original word list order.")> _
  Property Randomized() As String
    Get
      Return _randomized
    End Get
    Set(ByVal Value As String)
      ' This setter checks nothing, so any string is stored and regeneration is still triggered.
      _randomized = Value
      FireDocumentGenerate()
    End Set
  End Property

  ''' <summary>
  ''' This is kept as text. Any limit on the count comes from HiddenLettersConverter in the grid,
  ''' not from this class.
  ''' </summary>
  Private _strHiddenLetters As String = "1"
  <PropGridX.PropertyOrder(2), PropGridX.DisplayName("Hidden Letters"), _
      System.ComponentModel.TypeConverter(GetType(HiddenLettersConverter)), _
  System.ComponentModel.Description("Specifies the number of letters to hide.")> _
  Public Property HiddenLetters() As String
    Get
      Return _strHiddenLetters
    End Get
    Set(ByVal Value As String)
      ' As with Randomized, there is no range or format check before the value is stored.
      _strHiddenLetters = Value
      FireDocumentGenerate()
    End Set
  End Property

  ''' <summary>
  ''' The string and Font defaults are both built for size 12 so that the pair starts in agreement.
  ''' </summary>
  Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
  Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
  <PropGridX.PropertyOrder(3), PropGridX.DisplayName("Activity Font"), _
  System.ComponentModel.Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor)), _
  System.ComponentModel.Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog.")> _
  Public Property ActivityFont() As String
    Get
      Return _activityFont
    End Get
    Set(ByVal Value As String)
      If MUtilities.IsValidFont(Value) Then
        ' The Font is set first because the stored string is rebuilt from it on the next line.
        ' This keeps the grid text in the canonical short form rather than the text the user
        ' typed.
        MyActivityFont = MUtilities.GetFontFromShortString(Value)
        _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  ''' <summary>
  ''' This is hidden from the grid. Setting it directly leaves ActivityFont unchanged and fires no
  ''' event, so the two can drift apart.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> Public Property MyActivityFont() As Font
    Get
      Return _myActivityFont
    End Get
    Set(ByVal myval As Font)
      _myActivityFont = myval
    End Set
  End Property

  Private _color As String = "Black"
  Private _myColor As Color = Color.Black
  <System.ComponentModel.Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
  System.ComponentModel.Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
 PropGridX.DisplayName("Font Color"), _
 PropGridX.PropertyOrder(4)> _
  Public Property ActivityTextColor() As String
    Get
      Return _color
    End Get
    Set(ByVal Value As String)
      If MUtilities.IsValidColor(Value) Then
        ' Unlike the font, the color text is kept exactly as entered and is not normalized from
        ' the parsed Color.
        _color = Value
        MyActivityTextColor = MUtilities.GetColorFromString(_color)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Assigning this directly bypasses ActivityTextColor, so the string form and the document are
  ''' not updated.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> Public Property MyActivityTextColor() As Color
    Get
      Return _myColor
    End Get
    Set(ByVal myval As Color)
      _myColor = myval
    End Set
  End Property

  ''' <summary>
  ''' The setter stores any text unchecked. The allowed choices are offered only through
  ''' TextCaseConverter.
  ''' </summary>
  Private _activityTextCase As String = "UPPERCASE"
  <PropGridX.PropertyOrder(5), PropGridX.DisplayName("Case"), System.ComponentModel.TypeConverter(GetType(TextCaseConverter)), _
  System.ComponentModel.Description("Specifies the case the activity text is displayed in.")> _
  Public Property ActivityTextCase() As String
    Get
      Return _activityTextCase
    End Get
    Set(ByVal Value As String)
      _activityTextCase = Value
      FireDocumentRefresh()
    End Set
  End Property

  ''' <summary>
  ''' The answer-key color defaults to red, and the text color defaults to black. Each has a
  ''' matching Color field so that the pair agrees before any set.
  ''' </summary>
  Private _keyColor As String = "Red"
  Private _myKeyColor As Color = Color.Red
  <System.ComponentModel.Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
  System.ComponentModel.Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
  PropGridX.DisplayName("Answer Key Color"), _
  PropGridX.PropertyOrder(6)> _
  Public Property AnswerColor() As String
    Get
      Return _keyColor
    End Get
    Set(ByVal Value As String)
      If MUtilities.IsValidColor(Value) Then
        _keyColor = Value
        ' This follows the same order as the text color: the setter validates, stores the string,
        ' parses the hidden Color, and then refreshes.
        MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> Public Property MyAnswerColor() As Color
    Get
      Return _myKeyColor
    End Get
    Set(ByVal myval As Color)
      _myKeyColor = myval
    End Set
  End Property

  Private _columns As String = "2"
  <PropGridX.PropertyOrder(7), PropGridX.DisplayName("Columns"), System.ComponentModel.TypeConverter(GetType(ColumnsConverter)), _
  System.ComponentModel.Description("Determines the number of columns.")> _
  Public Property Columns() As String
    Get
      Return _columns
    End Get
    Set(ByVal Value As String)
      ' Changing the column count triggers regeneration rather than refresh, the same as the
      ' word-related settings.
      _columns = Value
      FireDocumentGenerate()
    End Set
  End Property

  Private _spacing As String = "30"
  <PropGridX.PropertyOrder(8), PropGridX.DisplayName("Vertical Spacing"), _
      System.ComponentModel.Description("Specifies the spacing between the questions."), _
   System.ComponentModel.TypeConverter(GetType(LineSpacingConverter))> _
  Public Property LineSpacing() As String
    Get
      Return _spacing
    End Get
    Set(ByVal Value As String)
      ' Spacing is stored as text with no check here, and a change triggers only a refresh.
      _spacing = Value
      FireDocumentRefresh()
    End Set
  End Property

End Class
