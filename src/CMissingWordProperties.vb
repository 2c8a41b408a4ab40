Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The missing words of each sentence and the lettered word list under it. The count and both cases
''' are applied by GenerateActivityData, the font and color by GetFormattingProperties.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the missing words options.")> _
Public Class CMissingWordProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CMissingWordProperties"

    ''' <summary>
    ''' The count is kept as a string, e.g. "1". MissingWordsConverter supplies the grid's choices,
    ''' and the setter stores any string without parsing it.
    ''' </summary>
    Private _missingWords As String = "1"
    ''' <summary>
    ''' Each font and color option is held twice: the string the grid shows and the parsed object
    ''' the drawing reads. The two defaults here must describe the same font, since nothing syncs
    ''' them until a setter runs.
    ''' </summary>
    Private _missingWordsFont As String = GetDefaultWorksheetFontString(10)
    Private _myMissingWordsFont As Font = GetDefaultWorksheetFont(10)
    Private _missingWordsTextColor As String = "Black"
    Private _myMissingWordsTextColor As Color = Color.Black
    ''' <summary>
    ''' Both case strings are stored unchecked. TextCaseConverter and TextCaseShortConverter only
    ''' offer the grid's choices.
    ''' </summary>
    Private _missingWordsTextCase As String = "Original Case"
    Private _missingWordsLetteringCase As String = "UPPERCASE"

    <PropGridX.DisplayName("Missing Words"), PropertyOrder(0), TypeConverter(GetType(MissingWordsConverter)), _
    Description("Specifies how many words are removed from each sentence.")> _
    Public Property MissingWords() As String
        Get
            Return _missingWords
        End Get
        Set(ByVal Value As String)
            _missingWords = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Font"), PropertyOrder(1), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the missing words. Press the ellipsis button to display the font selection dialog.")> _
    Public Property MissingWordsFont() As String
        Get
            Return _missingWordsFont
        End Get
        Set(ByVal Value As String)
            ' An invalid font string is dropped silently: the old font stays and no event fires.
            If IsValidFont(Value) Then
                MyMissingWordsFont = GetFontFromShortString(Value)
                ' The string is rebuilt from the parsed Font rather than copied from Value, so the
                ' grid shows the normalized form of what was typed. MyMissingWordsFont must be set
                ' first, because this line reads it.
                _missingWordsFont = GetShortStringFromFont(MyMissingWordsFont)
                ' Refresh only: the font is applied when formatting, so the sentences are not
                ' rebuilt.
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. Setting it directly neither updates the string nor fires an event, so
    ''' the two can drift apart.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyMissingWordsFont() As Font
        Get
            Return _myMissingWordsFont
        End Get
        Set(ByVal Value As Font)
            _myMissingWordsFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(2), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the missing words. Press the ellipsis button to display the color selection dialog.")> _
    Public Property MissingWordsTextColor() As String
        Get
            Return _missingWordsTextColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                ' Unlike the font, the color string is kept exactly as entered, and the Color is
                ' derived from it afterwards.
                _missingWordsTextColor = Value
                MyMissingWordsTextColor = GetColorFromString(_missingWordsTextColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. As with MyMissingWordsFont, setting it directly bypasses both the
    ''' string and the refresh.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyMissingWordsTextColor() As Color
        Get
            Return _myMissingWordsTextColor
        End Get
        Set(ByVal Value As Color)
            _myMissingWordsTextColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Case"), PropertyOrder(3), TypeConverter(GetType(TextCaseConverter)), _
    Description("Specifies the case the missing words are displayed in.")> _
    Public Property MissingWordsTextCase() As String
        Get
            Return _missingWordsTextCase
        End Get
        Set(ByVal Value As String)
            _missingWordsTextCase = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Lettering Case"), PropertyOrder(4), TypeConverter(GetType(TextCaseShortConverter)), _
    Description("Specifies the case the lettering is displayed in.")> _
    Public Property MissingWordsLetteringCase() As String
        Get
            Return _missingWordsLetteringCase
        End Get
        Set(ByVal Value As String)
            _missingWordsLetteringCase = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class
