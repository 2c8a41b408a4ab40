' Holds the settings of a spiral word activity as they are shown and edited in a property grid.
' Each visible setting keeps its value as a string. The font and color settings also keep a parsed
' Font or Color in a hidden companion property for drawing. Each setter that accepts a change
' notifies the document. Word count and direction call FireDocumentGenerate, font, case and color
' call FireDocumentRefresh, and square size calls FireChangeSquareSize with the new size as a
' number.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports PropGridX

<System.ComponentModel.Description("Expand to view the general options."), _
    TypeConverter(GetType(OptionsConverter))> Public Class CSpiralProperties
    Inherits CPropertiesBase
    Dim m_strModuleName As String = "CSpiralProperties"

    ''' <summary>
    ''' The default of "25" matches the fallback the setter uses for non-numeric input.
    ''' </summary>
    Private _activityMaximumWords As String = "25"
    <Description("Determines the maximum number of words to use in the activity."), _
    PropGridX.DisplayName("Maximum Words"), _
    PropertyOrder(0)> Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal value As String)
            ' Out-of-range numbers are clamped and non-numeric text falls back to the default. For
            ' example, "250" becomes "100", "3" becomes "5", "abc" becomes "25", and "40" is kept
            ' as a whole number.
            If IsNumeric(value) Then
                Dim n As Double = CDbl(value)
                If n > 100 Then
                    value = "100"
                End If
                If n < 5 Then
                    value = "5"
                End If
                ' Both bounds are tested against the original number, so at most one of them
                ' replaces the value. CInt rounds fractions half to even, so "12.5" becomes "12"
                ' and "12.7" becomes "13".
                value = CInt(value).ToString()
            Else
                value = "25"
            End If
            _activityMaximumWords = value
            FireDocumentGenerate()
        End Set
    End Property

    Private _activityFont As String = GetDefaultWorksheetFontString(12)
    ''' <summary>
    ''' The string and the Font start from the same size 12 default, so the pair agrees before any
    ''' edit.
    ''' </summary>
    Private _myActivityFont As Font = GetDefaultWorksheetFont(12)
    <PropGridX.DisplayName("Activity Font"), _
    Description("The font used to display the activity text. Press the ellipsis button to display " & _
        "the font selection dialog."), _
    Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor)), PropertyOrder(1)> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal value As String)
            ' Text that is not a valid font is ignored silently, with no refresh.
            If IsValidFont(value) Then
                Me.MyActivityFont = GetFontFromShortString(value)
                ' The stored text is rebuilt from the parsed Font, so the grid shows the
                ' normalized short form rather than what was typed.
                _activityFont = GetShortStringFromFont(Me.MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid. Only the ActivityFont setter keeps it in step with the string.
    ''' </summary>
    <Browsable(False)> Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal Value As Font)
            _myActivityFont = Value
        End Set
    End Property


    Private _activityTextCase As String = "UPPERCASE"
    <PropertyOrder(2), _
    Description("Specifies the case the activity text is displayed in."), _
    TypeConverter(GetType(TextCaseConverter)), _
    PropGridX.DisplayName("Case")> Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal Value As String)
            ' Stored as given without checking, and it triggers only a refresh, not a
            ' regeneration.
            _activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property

#Region "Key"
    ''' <summary>
    ''' Represents the color used for the answers on the answer key.
    ''' </summary>
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Color.Red
    <PropertyOrder(3), PropGridX.DisplayName("Answer Key Color"), _
    Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
    Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog.")> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' An invalid color name is ignored and nothing is refreshed.
            If IsValidColor(Value) Then
                ' Unlike the font, the color text is kept exactly as entered, and the Color is
                ' parsed from it.
                _keyColor = Value
                Me.MyAnswerColor = GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid and kept in step by the AnswerColor setter.
    ''' </summary>
    <Browsable(False)> Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal value As Color)
            _myKeyColor = value
        End Set
    End Property
#End Region

    Private _spiral As String = "In"
    <Description("Specifies the direction of the spiral."), PropGridX.DisplayName("Direction"), _
    PropertyOrder(4), TypeConverter(GetType(SpiralDirectionConverter))> _
    Public Property SpiralDirection() As String
        Get
            Return _spiral
        End Get
        Set(ByVal Value As String)
            _spiral = Value
            FireDocumentGenerate()
        End Set
    End Property

    Private _squareSize As String = "14"
    <PropertyOrder(5), TypeConverter(GetType(SquareSizeConverter)), _
    PropGridX.DisplayName("Square Size"), Description("Specifies the size of the spiral squares.")> Public Property SquareSize() As String
        Get
            Return _squareSize
        End Get
        Set(ByVal Value As String)
            _squareSize = Value
            ' The field is assigned before the conversion. Text that CSng cannot convert raises an
            ' exception after the stored value has already changed.
            FireChangeSquareSize(CSng(_squareSize))
        End Set
    End Property

End Class
