' Holds the settings of a scrambled-sentences activity as a property-grid object. Each visible
' setting is a string edited through a converter or editor, and the font and colors also keep a
' hidden typed value parsed from that string. The Randomized and LineSpacing setters call
' FireDocumentGenerate, while the font and color setters call FireDocumentRefresh. Font and color
' text that fails validation is ignored, with no state change and no event.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports PropGridX

<TypeConverter(GetType(OptionsConverter)), DescriptionAttribute("Expand to view the general options.")> _
Public Class CScrambledSentencesProperties
  Inherits CPropertiesBase

#Region "Variables"
  Dim m_strModuleName As String = "CScrambledSentencesProperties"
  Dim _strRandomized As String = "Yes"
  ''' <summary>
  ''' The string and the Font both start from the size-12 default, and the ActivityFont setter keeps
  ''' the two in step afterwards.
  ''' </summary>
  Dim _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
  Dim _myActivityFont As System.Drawing.Font = MUtilities.GetDefaultWorksheetFont(12)
  Dim _activityTextColor As String = "Black"
  Dim _myActivityTextColor As System.Drawing.Color = Color.Black
  Dim _keyColor As String = "Red"
  Dim _myKeyColor As System.Drawing.Color = Color.Red
  Dim _spacing As String = "16"

#End Region


#Region "Public Properties"

  <PropertyOrderAttribute(0), _
  PropGridX.DisplayNameAttribute("Randomized"), _
  DescriptionAttribute("Indicates whether the sentences in the activity are randomized or in the original order."), _
  TypeConverter(GetType(YesNoConverter))> _
  Public Overloads Property Randomized() As String
    Get
      ' Stored as text rather than Boolean, and the setter accepts any string without checking it.
      Return _strRandomized
    End Get
    Set(ByVal newValue As String)
      _strRandomized = newValue
      ' Runs FireDocumentGenerate rather than the FireDocumentRefresh used by the font and color
      ' setters.
      FireDocumentGenerate()
    End Set
  End Property

  <PropGridX.DisplayNameAttribute("Activity Font"), _
  PropertyOrderAttribute(1), _
  EditorAttribute(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor)), _
  DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog.")> _
  Public Overloads Property ActivityFont() As String
    Get
      Return _activityFont
    End Get
    Set(ByVal newValue As String)
      If MUtilities.IsValidFont(newValue) Then
        ' Assigns through MyActivityFont, so the typed Font is updated before the string is
        ' rebuilt from it.
        MyActivityFont = MUtilities.GetFontFromShortString(newValue)
        ' The stored text is re-derived from the parsed Font, so the grid shows the normalized
        ' short string rather than the raw input.
        _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Hidden from the grid, and setting it directly neither updates ActivityFont nor fires any
  ''' event.
  ''' </summary>
  <BrowsableAttribute(False)> _
 Public Property MyActivityFont() As System.Drawing.Font
    Get
      Return _myActivityFont
    End Get
    Set(ByVal Value As System.Drawing.Font)
      _myActivityFont = Value
    End Set
  End Property

  <PropGridX.DisplayNameAttribute("Font Color"), _
  PropertyOrderAttribute(2), _
  EditorAttribute(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
  DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog.")> _
  Public Overloads Property ActivityTextColor() As String
    Get
      Return _activityTextColor
    End Get
    Set(ByVal newValue As String)
      If MUtilities.IsValidColor(newValue) Then
        ' Unlike ActivityFont, keeps the string exactly as entered and only parses it into the
        ' typed Color.
        _activityTextColor = newValue
        MyActivityTextColor = MUtilities.GetColorFromString(_activityTextColor)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  <BrowsableAttribute(False)> _
 Public Property MyActivityTextColor() As System.Drawing.Color
    Get
      Return _myActivityTextColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      _myActivityTextColor = Value
    End Set
  End Property

  <PropGridX.DisplayNameAttribute("Answer Key Color"), _
      PropertyOrderAttribute(3), _
  EditorAttribute(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
  DescriptionAttribute("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog.")> _
  Public Overloads Property AnswerColor() As String
    Get
      Return _keyColor
    End Get
    Set(ByVal newValue As String)
      If MUtilities.IsValidColor(newValue) Then
        _keyColor = newValue
        MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
        FireDocumentRefresh()
      End If
    End Set
  End Property

  <BrowsableAttribute(False)> _
 Public Property MyAnswerColor() As System.Drawing.Color
    Get
      Return _myKeyColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      _myKeyColor = Value
    End Set
  End Property

  <PropGridX.DisplayNameAttribute("Vertical Spacing"),
    TypeConverter(GetType(LineSpacingConverter)),
    DescriptionAttribute("Specifies the spacing between the questions."),
PropertyOrderAttribute(4)>
  Public Overloads Property LineSpacing() As String
    Get
      Return _spacing
    End Get
    Set(ByVal newValue As String)
      ' Stored without validation, then the document is regenerated.
      _spacing = newValue
      FireDocumentGenerate()
    End Set
  End Property


#End Region

End Class
