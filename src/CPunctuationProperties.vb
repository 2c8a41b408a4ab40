' Holds the display settings for punctuation activities that the property grid edits: the activity
' font, the text color and the line spacing. The grid works on string properties, and their
' setters check each string, parse it into a Font or Color and store that object in a hidden
' companion property for drawing. Font and color changes fire a document refresh, while a spacing
' change fires a document regenerate.
Imports System.ComponentModel
Imports System.Drawing.Design
<TypeConverterAttribute(GetType(OptionsConverter)), DescriptionAttribute("Expand to view the general options.")> _
Public Class CPunctuationProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CPunctuationProperties"
    '=========================================================================================
    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
    <PropGridX.PropertyOrder(0), PropGridX.DisplayName("Activity Font"), Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), Editor(GetType(EditorFont), GetType(UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal value As String)
            ' An invalid string is ignored without an error, which keeps the previous font and
            ' fires no refresh.
            If MUtilities.IsValidFont(value) = True Then
                MyActivityFont = MUtilities.GetFontFromShortString(value)
                ' The stored string is rebuilt from the parsed font, so the grid shows the
                ' normalized form rather than the typed text.
                _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this directly updates neither the grid string nor the document, so the two values
    ''' can drift apart.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal value As Font)
            _myActivityFont = value
        End Set
    End Property

    '=========================================================================================
    Private _activityTextColor As String = "Black"
    Private _myActivityTextColor As Color = Color.Black
    <PropGridX.PropertyOrder(1), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), PropGridX.DisplayName("Font Color")> _
    Public Property ActivityTextColor() As String
        Get
            Return _activityTextColor
        End Get
        Set(ByVal value As String)
            If MUtilities.IsValidColor(value) = True Then
                ' Unlike the font, the color string is kept exactly as typed.
                _activityTextColor = value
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
        Set(ByVal value As Color)
            _myActivityTextColor = value
        End Set
    End Property

    Private _spacing As String = "16"
    <PropGridX.PropertyOrder(2), Description("Specifies the spacing between the lines."), PropGridX.DisplayName("Vertical Spacing"), TypeConverterAttribute(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' Any value is stored without a check, and this setter regenerates the document where
            ' the other setters only refresh it.
            _spacing = Value
            Me.FireDocumentGenerate()
        End Set
    End Property

End Class
