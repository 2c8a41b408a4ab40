' Holds the settings of a cloze worksheet for a property grid: four browsable entries, ordered 0
' to 3, are shown to the user, while the hidden properties carry the cloze text, answers, cut
' words and other choices that other code reads and writes. Font and color are each stored twice,
' as a string the grid edits and as a Font or Color object for drawing, and their setters keep the
' pair in step. Editor, font and color changes call FireDocumentRefresh, spacing calls
' FireDocumentGenerate, and the hidden setters raise nothing, so callers must trigger any redraw
' themselves.
Option Strict On
Imports PropGridX
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design

<TypeConverter(GetType(OptionsConverter)), DescriptionAttribute("Expand to view the general options.")> _
Public Class CClozeProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CClozeProperties"

    'module specific property variable declarations keep them private and provide a public property

    Private _clozeEditor As String = String.Empty
    ''' <summary>
    ''' Both font defaults come from the same size-12 helper, so the string and the Font object
    ''' start out describing the same font.
    ''' </summary>
    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
    Private _myActivityFont As System.Drawing.Font = MUtilities.GetDefaultWorksheetFont(12)
    ''' <summary>
    ''' The color name and Color value start as the same pair, as ActivityTextColor's setter would
    ''' produce.
    ''' </summary>
    Private _activityTextColor As String = "Black"
    Private _myActivityTextColor As Color = Color.Black
    ''' <summary>
    ''' Spacing is kept as text; LineSpacingConverter handles its conversion in the grid.
    ''' </summary>
    Private _spacing As String = "16"
    Private _clozeWordIncrement As String = "None"
    Private _clozeLine As String = "Auto"
    Private _clozeText As String = String.Empty
    Private _clozeAnswerText As String = String.Empty
    Private _clozeCutWords As String = String.Empty
    Private _clozeNumbering As String = "On"


    ''' <summary>
    ''' The ellipsis opens ClozeTextEditor; whatever string it returns is stored as is and triggers
    ''' a refresh.
    ''' </summary>
    <PropertyOrderAttribute(0), PropGridX.DisplayNameAttribute("Cloze Editor"), DescriptionAttribute("Customize the cloze worksheet. Press the ellipsis button to open the cloze editor."), EditorAttribute(GetType(ClozeTextEditor), GetType(UITypeEditor))> _
    Public Property ClozeEditor() As String
        Get
            Return _clozeEditor
        End Get
        Set(ByVal Value As String)
            _clozeEditor = Value
            FireDocumentRefresh()
        End Set
    End Property


    <PropertyOrderAttribute(1), PropGridX.DisplayNameAttribute("Activity Font"), DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), EditorAttribute(GetType(EditorFont), GetType(UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' Invalid font strings are silently dropped: the old value stays and no refresh fires.
            If MUtilities.IsValidFont(Value) Then
                ' The object is set first because the stored string is rebuilt from it, so
                ' _activityFont holds the normalized short form, not the raw input.
                MyActivityFont = MUtilities.GetFontFromShortString(Value)
                _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyActivityFont() As System.Drawing.Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            ' Setting this directly leaves _activityFont unchanged, so the pair can disagree until
            ' ActivityFont is set again.
            _myActivityFont = Value
        End Set
    End Property

    <PropertyOrderAttribute(2), PropGridX.DisplayNameAttribute("Font Color"), DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal Value As String)
            ' Unlike the font, a valid color string is stored exactly as entered, and the Color
            ' object is derived from it.
            If MUtilities.IsValidColor(Value) Then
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
            ' Direct assignment here does not update _activityTextColor.
            _myActivityTextColor = Value
        End Set
    End Property

    <PropertyOrderAttribute(3), PropGridX.DisplayNameAttribute("Vertical Spacing"), DescriptionAttribute("Specifies the spacing between the lines."), TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' No validation is done here; the value is stored and the document is regenerated
            ' rather than just refreshed.
            _spacing = Value
            FireDocumentGenerate()
        End Set
    End Property

    <Browsable(False)> _
    Public Property ClozeWordIncrement() As String
        Get
            Return _clozeWordIncrement
        End Get
        Set(ByVal Value As String)
            ' This and the following hidden setters only store the value and raise no document
            ' event.
            _clozeWordIncrement = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ClozeLine() As String
        Get
            Return _clozeLine
        End Get
        Set(ByVal Value As String)
            _clozeLine = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ClozeText() As String
        Get
            Return _clozeText
        End Get
        Set(ByVal Value As String)
            _clozeText = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ClozeAnswerText() As String
        Get
            Return _clozeAnswerText
        End Get
        Set(ByVal Value As String)
            _clozeAnswerText = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ClozeCutWords() As String
        Get
            Return _clozeCutWords
        End Get
        Set(ByVal Value As String)
            _clozeCutWords = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ClozeNumbering() As String
        Get
            Return _clozeNumbering
        End Get
        Set(ByVal Value As String)
            _clozeNumbering = Value
        End Set
    End Property
End Class
