' Holds the framework activity's options as shown in a property grid, with attributes giving each
' one a display name, order, description and editor or converter. Most visible options are
' strings. Color and font options also keep a parsed Color or Font in a hidden companion property,
' which their setter updates after checking the text, so the pair stays in step when set through
' the string. Each visible setter then calls FireDocumentGenerate, FireDocumentRefresh or
' FireChangeSquareSize, depending on the option, while the hidden grid line and grid size settings
' call none of them.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Runtime.Serialization.Formatters.Soap
Imports PropGridX
Imports Xceed.Grid

<DescriptionAttribute("Expand to view the general options."), _
TypeConverter(GetType(OptionsConverter))> _
Public Class CFrameworkProperties
    Inherits CPropertiesBase

    Private m_strModuleName As String = "CFrameworkProperties"

    Dim _activityPages As String = "1"
    Dim _activityMaximumWords As String = "25"
    ''' <summary>
    ''' Both defaults come from helpers called with 12, so the font string and the Font start from
    ''' the same size.
    ''' </summary>
    Dim _activityFont As String = GetDefaultWorksheetFontString(12)
    Dim _myActivityFont As Font = GetDefaultWorksheetFont(12)

    Dim _activityTextCase As String = "UPPERCASE"

    ''' <summary>
    ''' Each color option is a pair of a name string and the Color it stands for, and the defaults
    ''' match, such as "Red" with Color.Red.
    ''' </summary>
    Dim _keyColor As String = "Red"
    Dim _myKeyColor As Color = Color.Red

    Dim _squareSize As String = "14"

    Dim _frameworkColor As String = "White"
    Dim _myFrameworkColor As Color = Color.White

    Dim _backgroundColor As String = "White"
    Dim _myBackgroundColor As Color = Color.White

    Dim _frameworkBorder As String = "No"

    Dim _orphanedColor As String = "Black"
    Dim _myOrphanedColor As Color = Color.Black

    Dim _allowUnconnected As String = "No"

    Dim _gridLineColor As Color = Color.Black
    Dim _gridLineWidth As Single = 1.0
    Dim _gridRows As Integer = 16
    Dim _gridCols As Integer = 16

    <Description("Determines the maximum number of words to use in the activity."), PropGridX.DisplayName("Maximum Words"), PropertyOrder(0)> _
Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' The result always lies between 5 and 100. For example, "250" is cut to 101 by
            ' Math.Min and then set to "100", and "3" is raised to 4 by Math.Max and then set to
            ' "5". Clamping before CInt also keeps very large numbers from overflowing the
            ' Integer. Text that IsNumeric rejects becomes the default "25".
            If IsNumeric(Value) Then
                ' Text that IsNumeric accepts but that is not a whole number, such as "12.5",
                ' is rounded to a whole number of words.
                Dim intValue As Integer = CInt(Math.Max(4.0, Math.Min(101.0, CDbl(Value))))
                Value = intValue.ToString()
                If intValue > 100 Then Value = "100"
                If intValue < 5 Then Value = "5"
            Else
                Value = "25"
            End If
            _activityMaximumWords = Value
            ' The word limit calls FireDocumentGenerate rather than FireDocumentRefresh, as does
            ' AllowUnconnected.
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.DisplayName("Activity Font"), Editor(GetType(EditorFont), GetType(UITypeEditor)), PropertyOrder(1), Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog.")> _
   Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' Invalid font text is ignored without error, keeping the previous font. The stored
            ' string is rebuilt from the parsed Font, so it takes the form GetShortStringFromFont
            ' produces rather than the text as typed.
            If IsValidFont(Value) Then
                MyActivityFont = GetFontFromShortString(Value)
                _activityFont = GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this directly changes the Font without updating ActivityFont or firing a refresh.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal Value As Font)
            _myActivityFont = Value
        End Set
    End Property

    <Description("Specifies the case the activity text is displayed in."), _
    PropGridX.DisplayName("Case"), PropertyOrder(2), TypeConverter(GetType(TextCaseConverter))> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal Value As String)
            ' Stored as given; the setter does no checking.
            _activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property


    <PropertyOrder(3), Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.DisplayName("Answer Key Color"), Editor(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' An invalid color name is ignored, leaving both the string and the Color unchanged.
            ' The framework and orphaned square colors follow the same pattern.
            If IsValidColor(Value) Then
                _keyColor = Value
                MyAnswerColor = GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Square Size"), TypeConverter(GetType(SquareSizeConverter)), PropertyOrder(4), Description("Specifies the size of the framework squares.")> _
    Public Property SquareSize() As String
        Get
            Return _squareSize
        End Get
        Set(ByVal Value As String)
            ' The text is stored before CSng converts it, so text that CSng cannot convert raises
            ' after the field already holds it.
            _squareSize = Value
            FireChangeSquareSize(CSng(_squareSize))
        End Set
    End Property

    <Description("Allows words that cannot be connected to other words to be placed in framework with no connection."), _
    TypeConverter(GetType(YesNoConverter)), PropGridX.DisplayName("Allow Unconnected"), PropertyOrder(5)> _
      Public Property AllowUnconnected() As String
        Get
            Return _allowUnconnected
        End Get
        Set(ByVal Value As String)
            ' Stored without checking that it is "Yes" or "No".
            _allowUnconnected = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropertyOrder(6), PropGridX.DisplayName("Framework Color"), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used for the framework squares. Press the ellipsis button to display the color selection dialog.")> _
    Public Property FrameworkColor() As String
        Get
            Return _frameworkColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _frameworkColor = Value
                MyFrameworkColor = GetColorFromString(_frameworkColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyFrameworkColor() As Color
        Get
            Return _myFrameworkColor
        End Get
        Set(ByVal Value As Color)
            _myFrameworkColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Background Color"), Description("The color used for the framework background. Press the ellipsis button to display the color selection dialog."), PropertyOrder(7), Editor(GetType(EditorColor), GetType(UITypeEditor))> _
           Public Property BackgroundColor() As String
        Get
            Return _backgroundColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _backgroundColor = Value
                MyBackgroundColor = GetColorFromString(_backgroundColor)

                ' The flag makes the FrameworkBorder setter skip its own refresh, so only the
                ' single FireDocumentRefresh at the end runs. A white background turns the border
                ' off, and any other valid color turns it on, replacing a border chosen earlier.
                LoadingLocalProperty = True
                If _backgroundColor = "White" Then
                    FrameworkBorder = "No"
                Else
                    FrameworkBorder = "Yes"
                End If
                LoadingLocalProperty = False
            End If
            ' Outside the If, so the refresh fires even when the color name is rejected.
            FireDocumentRefresh()
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(ByVal Value As Color)
            _myBackgroundColor = Value
        End Set
    End Property

    <Description("Indicates whether a border is drawn around the framework."), TypeConverter(GetType(YesNoConverter)), PropGridX.DisplayName("Border"), PropertyOrder(8)> _
       Public Property FrameworkBorder() As String
        Get
            Return _frameworkBorder
        End Get
        Set(ByVal Value As String)
            _frameworkBorder = Value
            ' Skipped while LoadingLocalProperty is True, which BackgroundColor sets around its
            ' change to this property.
            If LoadingLocalProperty = False Then
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <PropertyOrder(9), PropGridX.DisplayName("Orphaned Square Color"), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used for single enclosed blank squares when the background color is white. Press the ellipsis button to display the color selection dialog.")> _
    Public Property OrphanedSquares() As String
        Get
            Return _orphanedColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _orphanedColor = Value
                MyOrphanedSquaresColor = GetColorFromString(_orphanedColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyOrphanedSquaresColor() As Color
        Get
            Return _myOrphanedColor
        End Get
        Set(ByVal Value As Color)
            _myOrphanedColor = Value
        End Set
    End Property

    <Browsable(False), Category("Grid"), DefaultValue(GetType(Color), "Black"), Description("The color used to display the grid lines.")> _
            Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(ByVal Value As Color)
            ' None of the grid settings call a Fire method, so changing them does not by itself
            ' refresh the document.
            _gridLineColor = Value
        End Set
    End Property

    <Browsable(False), Category("Grid"), DefaultValue(1), Description("Determines the width of the grid lines.")> _
    Public Property GridLineWidth() As Single
        Get
            Return _gridLineWidth
        End Get
        Set(ByVal Value As Single)
            ' Clamped to the range 1 to 10, so 0.5 becomes 1.0 and 12 becomes 10.
            If Value > 10 Then
                Value = 10
            End If
            If Value < 1.0 Then
                Value = 1.0
            End If
            _gridLineWidth = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property GridColumns() As Integer
        Get
            Return _gridCols
        End Get
        Set(ByVal Value As Integer)
            ' GridColumns and GridRows accept any value and default to 16 each.
            _gridCols = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property GridRows() As Integer
        Get
            Return _gridRows
        End Get
        Set(ByVal Value As Integer)
            _gridRows = Value
        End Set
    End Property

End Class
