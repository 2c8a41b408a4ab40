Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Headings above the across and down clue lists of the crossword. CCrosswordClues.LoadClues reads
''' them on every layout.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the headings options.")> _
Public Class CCluesHeadingsProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CCluesHeadingsProperties"

    Private _cluesHeadingAcross As String = "Across"
    Private _cluesHeadingDown As String = "Down"
    ''' <summary>
    ''' The font is held twice: the short string the grid shows and edits, and the Font object built
    ''' from it for drawing. Both start at size 12, so the two agree on a new worksheet.
    ''' </summary>
    Private _cluesHeadingFont As String = GetDefaultWorksheetFontString(12)
    Private _myCluesHeadingFont As Font = GetDefaultWorksheetFont(12)
    Private _cluesHeadingColor As String = "Black"
    Private _myCluesHeadingColor As Color = Color.Black

    <PropGridX.DisplayName("Across Heading"), PropertyOrder(0), _
    Description("Determines the heading of the across clues.")> _
    Public Property CluesHeadingAcross() As String
        Get
            Return _cluesHeadingAcross
        End Get
        Set(ByVal Value As String)
            ' Any text is accepted here, including an empty string, and the page redraws straight
            ' away.
            _cluesHeadingAcross = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Down Heading"), PropertyOrder(1), _
    Description("Determines the heading of the down clues.")> _
    Public Property CluesHeadingDown() As String
        Get
            Return _cluesHeadingDown
        End Get
        Set(ByVal Value As String)
            _cluesHeadingDown = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Font"), PropertyOrder(2), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the headings. Press the ellipsis button to display the font selection dialog.")> _
    Public Property CluesHeadingFont() As String
        Get
            Return _cluesHeadingFont
        End Get
        Set(ByVal Value As String)
            ' A string that IsValidFont rejects is dropped: the old font stays and no redraw
            ' fires.
            If IsValidFont(Value) Then
                ' The Font is built first and the string is then regenerated from it, so the
                ' stored text is the normalized short form rather than what was typed. Swapping
                ' these two lines would read the old Font.
                MyCluesHeadingFont = GetFontFromShortString(Value)
                _cluesHeadingFont = GetShortStringFromFont(MyCluesHeadingFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyCluesHeadingFont() As Font
        Get
            Return _myCluesHeadingFont
        End Get
        Set(ByVal Value As Font)
            ' Setting this directly updates neither CluesHeadingFont nor the page; only the string
            ' setter keeps the pair in step and redraws.
            _myCluesHeadingFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(3), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the headings. Press the ellipsis button to display the color selection dialog.")> _
    Public Property CluesHeadingColor() As String
        Get
            Return _cluesHeadingColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                ' Unlike the font, the color text is kept as typed, and only the Color object is
                ' derived from it.
                _cluesHeadingColor = Value
                MyCluesHeadingColor = GetColorFromString(_cluesHeadingColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyCluesHeadingColor() As Color
        Get
            Return _myCluesHeadingColor
        End Get
        Set(ByVal Value As Color)
            ' A direct set leaves CluesHeadingColor unchanged and fires no redraw, the same as
            ' with the font object.
            _myCluesHeadingColor = Value
        End Set
    End Property

End Class
