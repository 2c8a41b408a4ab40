' Holds the user-editable settings of a decoding activity as strings shown in a property grid,
' ordered by PropertyOrder 0 to 7. Hidden Font and Color properties carry the parsed forms of the
' font and color strings. Each setter stores its value and then makes one of two base-class calls:
' word count, order, columns and spacing call FireDocumentGenerate, while font, color and case
' call FireDocumentRefresh. Font and color setters validate first and silently keep the old value
' on bad input, so each string and its object change together only through the string setters.
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design

<TypeConverter(GetType(OptionsConverter)), DescriptionAttribute("Expand to view the general options.")> _
Public Class CDecodingProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CDecodingProperties"
#Region " Variables "
    Private _activityMaximumWords As String = "25"
    ''' <summary>
    ''' Defaults come in string and object pairs (font at size 12, Black, Red). A change to one
    ''' default must be matched in its partner field, because the getters return each field
    ''' independently.
    ''' </summary>
    Private _activityFont As String = GetDefaultWorksheetFontString(12)
    Private _myActivityFont As Font = GetDefaultWorksheetFont(12)
    Private _activityTextCase As String = "UPPERCASE"
    Private _color As String = "Black"
    Private _myColor As Color = System.Drawing.Color.Black
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = System.Drawing.Color.Red
    Private _columns As String = "2"
    Private _spacing As String = "16"
    Private _randomized As String = "Yes"
#End Region
#Region " Properties "
    <PropGridX.DisplayName("Maximum Words"), DescriptionAttribute("Determines the maximum number of words to use in the activity."), _
         PropGridX.PropertyOrder(0)> _
    Public Property ActivityMaximumWords() As String
        Get
            Return Me._activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Clamps to 5..100 and rounds fractions: "150" becomes "100", "3" becomes "5", "12.6"
            ' fails Integer.TryParse and becomes "13", and any non-numeric text resets to "25".
            ' The range tests run before rounding, so "4.6" becomes "5" and "100.4" becomes "100".
            If IsNumeric(Value) Then
                Dim dblActivityMaximumWords As Double = CDbl(Value)
                Dim intActivityMaximumWords As Integer
                If dblActivityMaximumWords > 100 Then 'bug fix 3.1.03
                    Value = "100"
                ElseIf dblActivityMaximumWords < 5 Then 'bug fix 3.1.03
                    Value = "5"
                ElseIf Not Integer.TryParse(Value, intActivityMaximumWords) Then
                    ' Math.Round rounds halves to even, so "12.5" becomes "12" and "13.5" becomes
                    ' "14".
                    Value = CInt(Math.Round(dblActivityMaximumWords)).ToString()
                End If
            Else
                Value = "25"
            End If

            ' The adjusted text is what is stored, so the getter returns "100" after "150" was
            ' entered.
            Me._activityMaximumWords = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(1), DescriptionAttribute("Indicates whether the words in the activity are randomized or in the original word list order."), TypeConverterAttribute(GetType(YesNoConverter)), _
    PropGridX.DisplayName("Randomized")> _
    Public Property Randomized() As String
        Get
            Return Me._randomized
        End Get
        Set(ByVal Value As String)
            ' Stored as given, with no check on the value.
            Me._randomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Activity Font"), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
           PropGridX.PropertyOrder(2), DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog.")> _
    Public Property ActivityFont() As String
        Get
            Return Me._activityFont
        End Get
        Set(ByVal value As String)
            Dim objTempFont As Font
            ' An invalid string leaves both the text and MyActivityFont unchanged and fires
            ' nothing.
            If IsValidFont(value) Then
                objTempFont = GetFontFromShortString(value)
                Me.MyActivityFont = objTempFont
                ' The stored text is rebuilt from the parsed font rather than kept as typed, so it
                ' takes the form GetShortStringFromFont produces and agrees with MyActivityFont.
                Me._activityFont = GetShortStringFromFont(Me.MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid. Setting it directly neither updates ActivityFont's text nor fires an
    ''' event, so the two can drift apart.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return Me._myActivityFont
        End Get
        Set(ByVal value As Font)
            Me._myActivityFont = value
        End Set
    End Property


    <PropGridX.PropertyOrder(3), DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), PropGridX.DisplayName("Font Color"), Editor(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return Me._color
        End Get
        Set(ByVal Value As String)
            ' Unlike the font, the color text is stored as typed and the Color object is derived
            ' from it. Invalid text is ignored.
            If IsValidColor(Value) Then
                Me._color = Value
                Me.MyActivityTextColor = GetColorFromString(Me._color)
                FireDocumentRefresh()
            End If

        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid. Setting it directly leaves ActivityTextColor's text unchanged.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return Me._myColor
        End Get
        Set(ByVal Value As Color)
            Me._myColor = Value
        End Set
    End Property
    <DescriptionAttribute("Specifies the case the activity text is displayed in."), PropGridX.DisplayNameAttribute("Case"), _
        PropGridX.PropertyOrder(4), TypeConverterAttribute(GetType(TextCaseConverter))> _
    Public Property ActivityTextCase() As String
        Get
            Return Me._activityTextCase
        End Get
        Set(ByVal Value As String)
            ' Stored as given. The default "UPPERCASE" is among the case names
            ' CFrameWordBank.Build accepts, which it compares after lowercasing.
            Me._activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property
    <PropGridX.PropertyOrder(5), DescriptionAttribute("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), PropGridX.DisplayName("Answer Key Color"), Editor(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property AnswerColor() As String
        Get
            Return Me._keyColor
        End Get
        Set(ByVal Value As String)
            ' Same validate-then-derive steps as ActivityTextColor, with the derived color kept in
            ' MyAnswerColor.
            If IsValidColor(Value) Then
                Me._keyColor = Value
                Me.MyAnswerColor = GetColorFromString(Me._keyColor)
                FireDocumentRefresh()
            End If

        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerColor() As Color
        Get
            Return Me._myKeyColor
        End Get
        Set(ByVal Value As Color)
            Me._myKeyColor = Value
        End Set
    End Property
    <DescriptionAttribute("Determines the number of columns."), PropGridX.PropertyOrder(6), PropGridX.DisplayName("Columns"), _
        TypeConverterAttribute(GetType(ColumnsConverter))> _
    Public Property Columns() As String
        Get
            Return Me._columns
        End Get
        Set(ByVal Value As String)
            ' Stored as text with no check. Converting it to a number is left to whatever reads
            ' it.
            Me._columns = Value
            FireDocumentGenerate()
        End Set
    End Property
    <TypeConverterAttribute(GetType(LineSpacingConverter)), PropGridX.PropertyOrder(7), PropGridX.DisplayName("Vertical Spacing"), _
    DescriptionAttribute("Specifies the spacing between the questions.")> _
Public Property LineSpacing() As String
        Get
            Return Me._spacing
        End Get
        Set(ByVal Value As String)
            ' Stored as text with no check, like Columns.
            Me._spacing = Value
            FireDocumentGenerate()
        End Set
    End Property
#End Region
End Class
