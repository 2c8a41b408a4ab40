Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Font and color of the square numbers of Crossword and Spiral, read by GetFormattingProperties on
''' every refresh.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the numbers options.")> _
Public Class CNumberProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CNumberProperties"

    ''' <summary>
    ''' Both defaults come from helpers called with the argument 7. The string and the Font must
    ''' describe the same font until a setter brings them back in step.
    ''' </summary>
    Private _numbersFont As String = GetDefaultWorksheetFontString(7)
    Private _myNumbersFont As Font = GetDefaultWorksheetFont(7)
    Private _numbersColor As String = "Black"
    Private _myNumbersColor As Color = Color.Black

    <PropGridX.DisplayName("Font"), PropertyOrder(0), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the numbers. Press the ellipsis button to display the font selection dialog.")> _
    Public Property NumbersFont() As String
        Get
            Return _numbersFont
        End Get
        Set(ByVal Value As String)
            ' Invalid text is ignored: the previous font stays and nothing redraws.
            If IsValidFont(Value) Then
                MyNumbersFont = GetFontFromShortString(Value)
                ' Stored from the parsed Font rather than from Value, so the string is normalized.
                ' This depends on MyNumbersFont having been set on the line before.
                _numbersFont = GetShortStringFromFont(MyNumbersFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. Assigning it skips the string field and FireDocumentRefresh, so the
    ''' string can go stale.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyNumbersFont() As Font
        Get
            Return _myNumbersFont
        End Get
        Set(ByVal Value As Font)
            _myNumbersFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(1), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the numbers. Press the ellipsis button to display the color selection dialog.")> _
    Public Property NumbersColor() As String
        Get
            Return _numbersColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                ' Stored as entered, then converted. A string that fails IsValidColor leaves both
                ' fields and the page unchanged.
                _numbersColor = Value
                MyNumbersColor = GetColorFromString(_numbersColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden like MyNumbersFont. A direct assignment bypasses the string and the refresh.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyNumbersColor() As Color
        Get
            Return _myNumbersColor
        End Get
        Set(ByVal Value As Color)
            _myNumbersColor = Value
        End Set
    End Property

End Class
