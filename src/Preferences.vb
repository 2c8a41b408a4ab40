' Defines groups of worksheet settings that a property grid shows as nested, expandable entries,
' each class inheriting CPropertiesBase and tagged with OptionsConverter. Every user-facing
' property is a String; color and font properties check input through MUtilities and then keep a
' hidden typed Color or Font in step with the string, so callers get both forms. Setters report
' changes by calling FireDocumentRefresh, FireDocumentGenerate or FireCheckBadWords, and the
' bad-word calls are skipped while LoadingProperties is true. PropertyOrderAttribute fixes the
' order in the grid, while converter and editor attributes supply the drop-down choices and
' selection dialogs.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Groups the color and width of answer lines; the class-level TypeConverter makes the grid use
''' OptionsConverter whenever it converts an instance of this class.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
    DescriptionAttribute("Expand to view the answer line options.")> _
Public Class CAnswerLineProperties

    Inherits CPropertiesBase

    Private m_strModuleName As String = "CAnswerLineProperties"

    ''' <summary>
    ''' Width is held as text with a default of "1"; the setter below stores whatever string it
    ''' receives, so the allowed choices come only from LineWidthConverter in the grid.
    ''' </summary>
    Private _width As String = "1"
    Private _color As String = "Black"
    ''' <summary>
    ''' Mirrors _color as a System.Drawing.Color, and both default to black. The AnswerLineColor
    ''' setter updates the two together, but assigning MyAnswerlineColor directly changes only this
    ''' field and leaves the string as it was.
    ''' </summary>
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black

    <DescriptionAttribute("The color used to display the answer lines. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(0)> _
    Public Property AnswerLineColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' A string that IsValidColor rejects is dropped silently: _color keeps its previous
            ' value, for example "Black", and no refresh is fired.
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                ' Converts from the stored string through the property setter, so the string and
                ' the Color come from the same input.
                MyAnswerlineColor = MUtilities.GetColorFromString(_color)
                ' Fires only after both the string and the Color have been updated, so anything
                ' that reacts to the refresh reads a matching pair.
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid, so users edit only the string form; code sets this value only through
    ''' AnswerLineColor or by assigning it directly.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyAnswerlineColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    <DescriptionAttribute("Determines the width of the answer lines."), _
    PropGridX.DisplayNameAttribute("Width"), _
    TypeConverterAttribute(GetType(LineWidthConverter)), _
    PropertyOrderAttribute(1)> _
    Public Property AnswerLineWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            ' Stores without checking and then fires a refresh on every assignment, even when the
            ' new value equals the old one.
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class

''' <summary>
''' Holds the same color and width settings as CAnswerLineProperties, plus a line count and a line
''' style, at grid positions 2 and 3.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
    DescriptionAttribute("Expand to view the answer line options.")> _
Public Class CAnswerLinePropertiesB

    Inherits CPropertiesBase

    Private m_strModuleName As String = "CAnswerLinePropertiesB"

    Private _width As String = "1"
    Private _color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
    ''' <summary>
    ''' The line count is kept as a string and is never parsed here; NumberOfLinesConverter supplies
    ''' its choices in the grid.
    ''' </summary>
    Private _strNumberOfLines As String = "1"
    Private _answerLineStyle As String = "Solid"

    <DescriptionAttribute("The color used to display the answer lines. Press the ellipsis button to display the color selection dialog."), _
PropGridX.DisplayNameAttribute("Color"), _
EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
PropertyOrderAttribute(0)> _
    Public Property AnswerLineColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                MyAnswerlineColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerlineColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    <DescriptionAttribute("Determines the width of the answer lines."), _
    PropGridX.DisplayNameAttribute("Width"), _
    TypeConverterAttribute(GetType(LineWidthConverter)), _
    PropertyOrderAttribute(1)> _
    Public Property AnswerLineWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property

    <DescriptionAttribute("Specifies the number of lines per question."), _
  PropGridX.DisplayNameAttribute("Number of Lines"), _
  TypeConverterAttribute(GetType(NumberOfLinesConverter)), _
  PropertyOrderAttribute(2)> _
    Public Property NumberOfLines() As String
        Get
            Return _strNumberOfLines
        End Get
        Set(ByVal Value As String)
            _strNumberOfLines = Value
            ' Calls FireDocumentGenerate instead of FireDocumentRefresh, which sets it apart from
            ' every other setter in this class.
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' PropertyOrderAttribute(3) places Style last in the grid whatever order the properties are
    ''' declared in.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Style"), _
    DescriptionAttribute("Determines the style of the answer line."), _
    TypeConverterAttribute(GetType(LineStyleConverter)), _
    PropertyOrderAttribute(3)> _
    Public Property AnswerLineStyle() As String
        Get
            Return _answerLineStyle
        End Get
        Set(ByVal Value As String)
            _answerLineStyle = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class

''' <summary>
''' Holds the alphabet settings: a Yes/No visibility flag, a font and a font color, each with its
''' own refresh.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
DescriptionAttribute("Expand to view the alphabet options.")> _
Public Class CAlphabetProperties

    Inherits CPropertiesBase

    Private m_strModuleName As String = "CAlphabetProperties"

    ''' <summary>
    ''' Visibility is stored as the text "No" or "Yes" chosen through YesNoConverter; no Boolean is
    ''' kept alongside it.
    ''' </summary>
    Private _visible As String = "No"
    ''' <summary>
    ''' The string and the Font defaults are both built by MUtilities from the same 12-point size,
    ''' so the pair starts out describing one font.
    ''' </summary>
    Private _font As String = MUtilities.GetDefaultWorksheetFontString(12.0F)
    Private _myFont As System.Drawing.Font = MUtilities.GetDefaultWorksheetFont(12.0F)
    Private _Color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black

    <DescriptionAttribute("Indicates whether the alphabet is displayed at the top of the worksheet."), _
    PropGridX.DisplayNameAttribute("Visible"), _
    TypeConverterAttribute(GetType(YesNoConverter)), _
    PropertyOrderAttribute(0)> _
    Public Property AlphabetVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <DescriptionAttribute("The font used to display the alphabet. Press the ellipsis button to display the font selection dialog."), _
     PropGridX.DisplayNameAttribute("Font"), _
    EditorAttribute(GetType(EditorFont), GetType(UITypeEditor)), _
    PropertyOrderAttribute(1)> _
    Public Property AlphabetFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' A font string that IsValidFont rejects is ignored, leaving both _font and _myFont
            ' unchanged and firing no refresh.
            If MUtilities.IsValidFont(Value) Then
                ' The order matters: the input is parsed into a Font first, and the string is then
                ' rebuilt from that Font. As a result _font holds the form that
                ' GetShortStringFromFont produces, not the raw text that was assigned, and reading
                ' AlphabetFont back may return a different spelling.
                MyAlphabetFont = MUtilities.GetFontFromShortString(Value)
                _font = MUtilities.GetShortStringFromFont(MyAlphabetFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAlphabetFont() As System.Drawing.Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _myFont = Value
        End Set
    End Property


    ''' <summary>
    ''' Follows the same rule as the other color properties: it checks the value, stores the string,
    ''' derives the hidden Color and then refreshes.
    ''' </summary>
    <DescriptionAttribute("The color used to display the alphabet. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Font Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(2)> _
    Public Property AlphabetColor() As String
        Get
            Return _Color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) Then
                _Color = Value
                MyAlphabetColor = MUtilities.GetColorFromString(_Color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyAlphabetColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

End Class

''' <summary>
''' Holds the color and width settings again, plus a line length that the grid shows as "Length".
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
DescriptionAttribute("Expand to view the answer line options.")> _
Public Class CAnswerLinePropertiesC

    Inherits CPropertiesBase

    Private m_strModuleName As String = "CAnswerLinePropertiesC"

    Private _width As String = "1"
    ''' <summary>
    ''' The length defaults to "Regular" and is exposed through the property named WordSpace, not
    ''' through one named Length.
    ''' </summary>
    Private _length As String = "Regular"
    Private _color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black

    <DescriptionAttribute("The color used to display the answer lines. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(0)> _
    Public Property AnswerLineColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                MyAnswerlineColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerlineColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    <DescriptionAttribute("Determines the width of the answer lines."), _
    PropGridX.DisplayNameAttribute("Width"), _
    TypeConverterAttribute(GetType(LineWidthConverter)), _
    PropertyOrderAttribute(1)> _
    Public Property AnswerLineWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property

    ''' <summary>
    ''' The grid label is "Length", but code must use the name WordSpace; the values come from
    ''' WordSpaceConverter, and the setter stores any string without checking it.
    ''' </summary>
    <DescriptionAttribute("Specifies the length of the answer lines."), _
    PropGridX.DisplayNameAttribute("Length"), _
    TypeConverterAttribute(GetType(WordSpaceConverter)), _
    PropertyOrderAttribute(2)> _
    Public Property WordSpace() As String
        Get
            Return _length
        End Get
        Set(ByVal Value As String)
            _length = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class

''' <summary>
''' Holds the word-bank border settings for visibility, color and width; the WordBank prefix on each
''' property name tells them apart from the grid border settings.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
DescriptionAttribute("Expand to view the border options.")> _
Public Class CBorderProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CBorderProperties"

    ''' <summary>
    ''' The border is visible by default ("Yes"), unlike the alphabet and the clues, which start
    ''' hidden ("No").
    ''' </summary>
    Private _visible As String = "Yes"
    Private _color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
    Private _width As String = "1"

    <DescriptionAttribute("Indicates whether the border is visible."), _
    PropGridX.DisplayNameAttribute("Visible"), _
    TypeConverterAttribute(GetType(YesNoConverter)), _
    PropertyOrderAttribute(0)> _
    Public Property WordBankBorderVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <DescriptionAttribute("The color used to display the border. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(1)> _
    Public Property WordBankBorderColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                ' Goes through the hidden MyWordBankBorderColor property so that the Color stays
                ' paired with the string that was just accepted.
                MyWordBankBorderColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyWordBankBorderColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    <DescriptionAttribute("Determines the width of the border line."), _
    PropGridX.DisplayNameAttribute("Width"), _
    TypeConverterAttribute(GetType(LineWidthConverter)), _
    PropertyOrderAttribute(2)> _
    Public Property WordBankBorderWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property
End Class

''' <summary>
''' Has the same shape and defaults as CBorderProperties, but its properties carry a Grid prefix, so
''' code that reads both border groups can tell them apart by name.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
DescriptionAttribute("Expand to view the border options.")> _
Public Class CBorderPropertiesB
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CBorderPropertiesB"

    Private _visible As String = "Yes"
    Private _color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
    Private _width As String = "1"

    <DescriptionAttribute("Indicates whether the border is visible."), _
    PropGridX.DisplayNameAttribute("Visible"), _
    TypeConverterAttribute(GetType(YesNoConverter)), _
    PropertyOrderAttribute(0)> _
    Public Property GridBorderVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <DescriptionAttribute("The color used to display the border. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(1)> _
    Public Property GridBorderColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' Invalid color strings are ignored here as well, so GridBorderColor and
            ' MyGridBorderColor change only as a pair.
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                MyGridBorderColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyGridBorderColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    <DescriptionAttribute("Determines the width of the border line."), _
    PropGridX.DisplayNameAttribute("Width"), _
    TypeConverterAttribute(GetType(LineWidthConverter)), _
    PropertyOrderAttribute(2)> _
    Public Property GridBorderWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property
End Class

''' <summary>
''' Holds the settings for how choices are shown: a font, a text color, a text case and a lettering
''' case.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter)), _
DescriptionAttribute("Expand to view the choices options.")> _
Public Class CChoicesProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CChoicesProperties"

    ''' <summary>
    ''' The choices font starts at 10 point, smaller than the 12-point alphabet and 11-point clue
    ''' defaults.
    ''' </summary>
    Private _font As String = MUtilities.GetDefaultWorksheetFontString(10.0F)
    Private _myFont As System.Drawing.Font = MUtilities.GetDefaultWorksheetFont(10.0F)
    Private _color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
    ''' <summary>
    ''' The two case settings use different vocabularies: _case takes values from TextCaseConverter
    ''' and starts as "Original Case", while _letteringCase takes values from TextCaseShortConverter
    ''' and starts as "UPPERCASE".
    ''' </summary>
    Private _case As String = "Original Case"
    Private _letteringCase As String = "UPPERCASE"

    <DescriptionAttribute("The font used to display the choices. Press the ellipsis button to display the font selection dialog."), _
        PropGridX.DisplayNameAttribute("Font"), _
    EditorAttribute(GetType(EditorFont), GetType(UITypeEditor)), _
    PropertyOrderAttribute(0)> _
    Public Property ChoicesFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' Uses the same parse-then-rebuild sequence as AlphabetFont, so the stored string is
            ' the normalized form and not the exact text that was entered.
            If MUtilities.IsValidFont(Value) Then
                MyChoicesFont = MUtilities.GetFontFromShortString(Value)
                _font = MUtilities.GetShortStringFromFont(MyChoicesFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyChoicesFont() As System.Drawing.Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _myFont = Value
        End Set
    End Property

    <DescriptionAttribute("The color used to display the choices text. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Font Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(1)> _
    Public Property ChoicesTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                MyChoicesTextColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyChoicesTextColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    <DescriptionAttribute("Specifies the case the choices text is displayed in."), _
  TypeConverterAttribute(GetType(TextCaseConverter)), _
  PropGridX.DisplayNameAttribute("Case"), _
  PropertyOrderAttribute(2)> _
    Public Property ChoicesTextCase() As String
        Get
            Return _case
        End Get
        Set(ByVal value As String)
            _case = value
            ' Both case setters call FireDocumentGenerate instead of FireDocumentRefresh, unlike
            ' the font and color setters in this class.
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.DisplayNameAttribute("Lettering Case"), _
  TypeConverterAttribute(GetType(TextCaseShortConverter)), _
  DescriptionAttribute("Specifies the case the lettering is displayed in."), _
  PropertyOrderAttribute(3)> _
    Public Property ChoicesLetteringCase() As String
        Get
            Return _letteringCase
        End Get
        Set(ByVal value As String)
            _letteringCase = value
            FireDocumentGenerate()
        End Set
    End Property
End Class

''' <summary>
''' Holds the on/off switch for the inappropriate-word check and the editable word list; changes can
''' start a check through FireCheckBadWords.
''' </summary>
<DescriptionAttribute("Expand to view the bad word checker options."), _
TypeConverterAttribute(GetType(OptionsConverter))> _
Public Class CBadWordCheckProperties

    Inherits CPropertiesBase

    Private m_strModuleName As String = "CBadWordCheckProperties"
    Private _badWordCheck As String = "Yes"
    ''' <summary>
    ''' The word list starts empty and is edited as a single string through the BadWordOptions
    ''' editor; this class never splits or parses it.
    ''' </summary>
    Private _badWords As String = String.Empty

    <DescriptionAttribute("Indicates whether the activity is checked for inappropriate words."), _
    PropGridX.DisplayNameAttribute("Active"), _
    TypeConverterAttribute(GetType(YesNoConverter)), _
    PropertyOrderAttribute(0)> _
    Public Property BadWordCheck() As String
        Get
            Return _badWordCheck
        End Get
        Set(ByVal Value As String)
            _badWordCheck = Value
            ' LoadingProperties comes from CPropertiesBase. While it is true, the value is stored
            ' but no check is started, so restoring saved settings does not start a check.
            If Not LoadingProperties Then
                ' The test is an exact, case-sensitive match against "Yes", so a value such as
                ' "yes" is stored but starts no check.
                If _badWordCheck = "Yes" Then 'only launch if setting to yes - not if setting to no
                    FireCheckBadWords()
                End If
            End If
        End Set
    End Property

    <DescriptionAttribute("Specifies the list of words to be checked. Press the ellipsis button to open the Bad Word List Editor."), _
    PropGridX.DisplayNameAttribute("Bad Word List"), _
    EditorAttribute(GetType(BadWordOptions), GetType(UITypeEditor)), _
    PropertyOrderAttribute(1)> _
    Public Property BadWordCheckOptions() As String
        Get
            Return _badWords
        End Get
        Set(ByVal Value As String)
            _badWords = Value
            If Not LoadingProperties Then
                ' Reads the flag through the property, which returns the same field. Editing the
                ' list while the check is "No" only stores it, and a later switch to "Yes" fires
                ' FireCheckBadWords from the BadWordCheck setter.
                If BadWordCheck = "Yes" Then  'only launch if BAD WORD CHECK = YES 
                    FireCheckBadWords()
                End If
            End If
        End Set
    End Property

End Class

''' <summary>
''' Holds the clue settings for visibility, font and font color; it works like CAlphabetProperties,
''' but with an 11-point default font.
''' </summary>
<DescriptionAttribute("Expand to view the clues options."), _
TypeConverterAttribute(GetType(OptionsConverter))> _
Public Class CCluesPropertiesA

    Inherits CPropertiesBase

    Private m_strModuleName As String = "CCluesPropertiesA"

    ''' <summary>
    ''' The clues start hidden; like the other Yes/No flags, this is plain text set through
    ''' YesNoConverter.
    ''' </summary>
    Private _visible As String = "No"
    Private _font As String = MUtilities.GetDefaultWorksheetFontString(11.0F)
    Private _myFont As System.Drawing.Font = MUtilities.GetDefaultWorksheetFont(11.0F)
    Private _color As String = "Black"
    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black

    <DescriptionAttribute("Indicates whether the clues are visible."), _
    PropGridX.DisplayNameAttribute("Visible"), _
    TypeConverterAttribute(GetType(YesNoConverter)), _
    PropertyOrderAttribute(0)> _
    Public Property CluesVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <DescriptionAttribute("The font used to display the clues. Press the ellipsis button to display the font selection dialog."), _
    PropGridX.DisplayNameAttribute("Font"), _
    EditorAttribute(GetType(EditorFont), GetType(UITypeEditor)), _
    PropertyOrderAttribute(1)> _
    Public Property CluesFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' An invalid font leaves the clue font unchanged. A valid one is parsed and then
            ' written back in normalized form before the refresh fires.
            If MUtilities.IsValidFont(Value) Then
                MyCluesFont = MUtilities.GetFontFromShortString(Value)
                _font = MUtilities.GetShortStringFromFont(MyCluesFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyCluesFont() As System.Drawing.Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _myFont = Value
        End Set
    End Property

    <DescriptionAttribute("The color used to display the clues text. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayNameAttribute("Font Color"), _
    EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), _
    PropertyOrderAttribute(2)> _
    Public Property CluesColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' A rejected color string leaves CluesColor and MyCluesColor as they were, for example
            ' black, and fires no refresh.
            If MUtilities.IsValidColor(Value) Then
                _color = Value
                MyCluesColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyCluesColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

End Class
