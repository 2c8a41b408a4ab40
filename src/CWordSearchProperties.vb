' Holds the word search settings that a property grid edits, keeping each as a string with hidden
' Font or Color companions where drawing needs an object. Each string setter that has a companion
' parses the text into its object property before calling a notification, so the string and the
' object stay in step when changed through the grid. Setting a companion directly changes only
' that object, and no notification is called. Changes to the word count and to concatenation call
' FireDocumentGenerate, while font, color, case and answer marker changes call
' FireDocumentRefresh.
Imports System.ComponentModel 'description attribute
Imports PropGridX

<Description("Expand to view the general options."), _
TypeConverterAttribute(GetType(OptionsConverter))> _
Public Class CWordSearchProperties : Inherits CPropertiesBase

    Private m_strModuleName As String = "CWordSearchProperties"

#Region " Activity Properties "
    ''' <summary>
    ''' The default lies inside the 5 to 100 range that the setter enforces, and it matches the
    ''' fallback used for non-numeric input.
    ''' </summary>
    Private _MaximumWords As String = "25"
    <PropertyOrder(0), PropGridX.DisplayName("Maximum Words"), Description("Determines the maximum number of words to use in the activity.")> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _MaximumWords
        End Get
        Set(ByVal Value As String)
            ' Any input ends up stored as a whole-number string from 5 to 100: "150" becomes
            ' "100", "3" becomes "5", "12.6" becomes "13" and "abc" becomes "25". CInt rounds
            ' halves to even, so "12.5" gives "12". FireDocumentGenerate is called even when the
            ' value was replaced.
            If IsNumeric(Value) Then
                Dim dValue As Double = CDbl(Value)
                If dValue > 100 Then
                    Value = "100"
                ElseIf dValue < 5 Then
                    Value = "5"
                Else
                    Value = CInt(dValue).ToString()
                End If
            Else 'don't allow non-numeric values
                Value = "25"
            End If
            _MaximumWords = Value
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' Starts at size 12, the same size as the default of _myFont, so the string and the Font
    ''' object agree before any edit.
    ''' </summary>
    Private _font As String = GetDefaultWorksheetFontString(12)
    <PropertyOrder(1), PropGridX.DisplayName("Activity Font"), Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' Invalid text is dropped without a change or a notification. Valid text is turned
            ' into a Font and then back into a string, so _font keeps that normalized form rather
            ' than the exact text that was typed.
            If IsValidFont(Value) Then
                MyActivityFont = GetFontFromShortString(Value)
                _font = GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property 'ActivityFont

    Private _myFont As Font = GetDefaultWorksheetFont(12)
    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property 'MyActivityFont

    ''' <summary>
    ''' Matches the default of _myColor, so both start in step.
    ''' </summary>
    Private _color As String = "Black"
    <PropertyOrder(2), PropGridX.DisplayName("Font Color"), Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' Unlike the font, the color text is stored exactly as given once it passes
            ' IsValidColor. Rejected values leave both fields as they were and call nothing.
            If IsValidColor(Value) Then
                _color = Value
                MyActivityTextColor = GetColorFromString(_color) 'get Color object from string
                FireDocumentRefresh()
            End If
        End Set
    End Property 'ActivityTextColor

    Private _myColor As System.Drawing.Color = Color.Black
    <Browsable(False)> _
    Public Property MyActivityTextColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property 'MyActivityTextColor

    Private _case As String = "UPPERCASE"
    <PropertyOrder(3), PropGridX.DisplayName("Case"), Description("Specifies the case the activity text is displayed in."), TypeConverterAttribute(GetType(TextCaseConverter))> _
    Public Property ActivityTextCase() As String
        Get
            Return _case
        End Get
        Set(ByVal Value As String)
            ' Any string is stored here without checks, so only the grid's converter limits the
            ' choices a user is offered.
            _case = Value
            FireDocumentRefresh()
        End Set
    End Property 'ActivityTextCase

#End Region 'Activity Properties

#Region " Answer Key Properties "
    ''' <summary>
    ''' Pairs with _myKeyColor, whose default is Color.Red.
    ''' </summary>
    Private _keyColor As String = "Red"
    <PropertyOrder(4), PropGridX.DisplayName("Answer Key Color"), Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' Rejected values are ignored in the same way as in ActivityTextColor.
            If IsValidColor(Value) Then
                _keyColor = Value
                MyAnswerColor = GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property 'AnswerColor

    Private _myKeyColor As System.Drawing.Color = Color.Red
    <Browsable(False)> _
    Public Property MyAnswerColor() As System.Drawing.Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myKeyColor = Value
        End Set
    End Property 'MyAnswerColor

    Private _answerStyle As String = "Capsules"
    <PropertyOrder(5), PropGridX.DisplayName("Answer Key Style"), Description("Specifies the style of the markers used to identify the answers."), TypeConverterAttribute(GetType(AnswerStyleConverter))> _
    Public Property AnswerStyle() As String
        Get
            Return _answerStyle
        End Get
        Set(ByVal Value As String)
            ' Stored without validation, as with ActivityTextCase.
            _answerStyle = Value
            FireDocumentRefresh()
        End Set
    End Property 'AnswerStyle

    Private _lineWidth As String = "1"
    <PropertyOrder(6), PropGridX.DisplayName("Answer Key Line Width"), Description("Determines the width of the marker lines used to identify the answers."), TypeConverterAttribute(GetType(LineWidthConverter))> _
    Public Property AnswerLineWidth() As String
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As String)
            ' Kept as text, and nothing in this setter checks that it is numeric.
            _lineWidth = Value
            FireDocumentRefresh()
        End Set
    End Property 'AnswerLineWidth

    Private _concatenated As String = "Yes"
    <PropertyOrder(7), PropGridX.DisplayName("Concatenate"), Description("Indicates whether compound, hyphenated, and punctuated words or phrases are concatenated."), TypeConverterAttribute(GetType(YesNoConverter))> _
    Public Property Concatenate() As String
        Get
            Return _concatenated
        End Get
        Set(ByVal Value As String)
            _concatenated = Value
            ' Even though it sits among the answer key settings, a change here calls
            ' FireDocumentGenerate rather than FireDocumentRefresh, as a change to the word count
            ' does.
            FireDocumentGenerate()
        End Set
    End Property 'Concatenate

#End Region 'Answer Key Properties

End Class 'CWordSearchProperties
