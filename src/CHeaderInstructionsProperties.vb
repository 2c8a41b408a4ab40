' Holds the instructions settings for a worksheet header (visibility, text, font and color) as
' string properties shown in a property grid, each backed by a private field. Font and color are
' each kept twice: as the string the grid edits and as a Font or Color object hidden from the
' grid. Every browsable setter ends by calling FireDocumentRefresh from CPropertiesBase, and the
' hidden object setters do not.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports PropGridX

<Description("Expand to view the instructions options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderInstructionsProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderInstructionsProperties"

#Region "declarations"
    Dim _text As String = "Complete the activity."
    ''' <summary>
    ''' The string and Font defaults are built from the same argument, 12, so the two forms start
    ''' out describing one font.
    ''' </summary>
    Dim _font As String = GetDefaultWorksheetFontString(12)
    Dim _myFont As Font = GetDefaultWorksheetFont(12)
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
    ''' <summary>
    ''' Visible is a string, with YesNoConverter attached to its property, and the setter stores
    ''' whatever value it receives without checking it.
    ''' </summary>
    Dim _visible As String = "Yes"
#End Region

    <PropGridX.DisplayNameAttribute("Visible"), PropertyOrder(0), Description("Indicates whether the instructions are visible."), TypeConverterAttribute(GetType(YesNoConverter))> Public Property InstructionsVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropertyOrder(1), Description("Determines the text for the instructions. For long instructions, click the ellipsis button to display a text editor."), EditorAttribute(GetType(TextEditor), GetType(System.Drawing.Design.UITypeEditor)), PropGridX.DisplayNameAttribute("Instructions Text")> Public Property InstructionsText() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font"), PropertyOrder(2), Description("The font used to display the instructions. Press the ellipsis button to display the font selection dialog."), EditorAttribute(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> Public Property InstructionsFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' A font string that IsValidFont rejects is dropped silently: the old font stays and
            ' no refresh is raised.
            If IsValidFont(Value) Then
                MyInstructionsFont = GetFontFromShortString(Value)
                ' The stored string is rebuilt from the parsed Font rather than copied from Value,
                ' so _font is whatever GetShortStringFromFont produces for the Font just stored.
                _font = GetShortStringFromFont(MyInstructionsFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; assigning it directly changes neither _font nor calls
    ''' FireDocumentRefresh, so only InstructionsFont keeps the string and the Font in step.
    ''' </summary>
    <Browsable(False)> Public Property MyInstructionsFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property

    <PropertyOrder(3), Description("The color used to display the instructions. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor)), PropGridX.DisplayNameAttribute("Font Color")> Public Property InstructionsColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' Unlike the font, the color string is kept as given and then converted: if
            ' IsValidColor accepts "Red", _color becomes "Red" and _myColor becomes
            ' GetColorFromString("Red"), while a rejected value leaves "Black" and Color.Black
            ' with no refresh.
            If IsValidColor(Value) Then
                _color = Value
                MyInstructionsColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden counterpart of InstructionsColor; assigning it leaves _color unchanged.
    ''' </summary>
    <Browsable(False)> Public Property MyInstructionsColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

End Class
