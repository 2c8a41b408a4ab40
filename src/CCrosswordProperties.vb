' Holds the crossword activity's settings for a property grid, where the PropertyOrder and
' DisplayName attributes set each entry's position and label. Most visible settings are strings.
' Those naming a font or color are checked and parsed into a hidden companion property of the real
' type, one of the My... properties. Most visible setters then raise one notification:
' FireDocumentGenerate for the word limit and unconnected words, FireChangeSquareSize for square
' size, and FireDocumentRefresh for appearance settings. The grid line and grid size properties
' are hidden from the grid and raise nothing.
Option Explicit On 

Imports System.Drawing.Design

<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), _
     System.ComponentModel.Description("Expand to view the general options.")> _
Public Class CCrosswordProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CCrosswordProperties"

    Private _activityPages As String = "1"
    Private _activityMaximumWords As String = "25"

    ''' <summary>
    ''' Font setting in its short string form, with _myActivityFont holding the parsed Font. Both
    ''' start at the default worksheet font at size 12.
    ''' </summary>
    Private _activityFont As String = GetDefaultWorksheetFontString(12.0)
    Private _myActivityFont As Font = GetDefaultWorksheetFont(12.0)
    Private _activityTextCase As String = "UPPERCASE"
    ''' <summary>
    ''' Each color is stored twice, as the name the grid edits and as the parsed Color. The pair
    ''' stays in step only when it is set through the string property.
    ''' </summary>
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Color.Red
    Private _squareSize As String = "14"
    Private _crosswordColor As String = "White"
    Private _myCrosswordColor As Color = Color.White
    Private _backgroundColor As String = "White"
    Private _myBackgroundColor As Color = Color.White
    ''' <summary>
    ''' A Yes/No string that the BackgroundColor setter rewrites.
    ''' </summary>
    Private _crosswordBorder As String = "No"
    Private _orphanedColor As String = "Gray"
    Private _myOrphanedColor As Color = Color.Gray
    Private _allowUnconnected As String = "No"
    Private _gridLineColor As Color = Color.Black
    Private _gridLineWidth As Single = 1.0F
    ''' <summary>
    ''' Row and column counts default to 16 and are changed only through the hidden GridRows and
    ''' GridColumns properties.
    ''' </summary>
    Private _gridRows As Integer = 16
    Private _gridCols As Integer = 16

    <System.ComponentModel.Description("Determines the maximum number of words to use in the activity."), _
              PropGridX.PropertyOrder(0), _
                 PropGridX.DisplayName("Maximum Words")> _
        Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Non-numeric input resets to 25. Numeric input is clamped to the range 5 to 100 and
            ' rounded to a whole number by CInt. Examples: "150" becomes "100", "3" becomes "5",
            ' "7.6" becomes "8", and "abc" becomes "25".
            If IsNumeric(Value) Then
                Dim dblActivityMaximumWords As Double = CDbl(Value)
                If dblActivityMaximumWords > 100 Then
                    Value = "100"
                End If
                If dblActivityMaximumWords < 5 Then
                    Value = "5"
                End If
                Value = CInt(Value).ToString()
            Else
                Value = "25"
            End If
            _activityMaximumWords = Value
            ' A new word limit calls FireDocumentGenerate, not the refresh that appearance
            ' settings use.
            FireDocumentGenerate()
        End Set
    End Property

    <System.ComponentModel.Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
     System.ComponentModel.Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor)), _
      PropGridX.PropertyOrder(1), _
       PropGridX.DisplayName("Activity Font")> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' An invalid font string is ignored and raises no notification. A valid one is parsed
            ' and then written back from the parsed font, so the stored string is always in the
            ' short form that GetShortStringFromFont produces.
            If IsValidFont(Value) Then
                MyActivityFont = GetFontFromShortString(Value)
                _activityFont = GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
        Public Property MyActivityFont() As Font
        Get
            Return _myActivityFont
        End Get
        Set(ByVal Value As Font)
            _myActivityFont = Value
        End Set
    End Property

    <System.ComponentModel.Description("Specifies the case the activity text is displayed in."), _
     System.ComponentModel.TypeConverter(GetType(TextCaseConverter)), _
      PropGridX.PropertyOrder(2), _
       PropGridX.DisplayName("Case")> _
    Public Property ActivityTextCase() As String
        Get
            Return _activityTextCase
        End Get
        Set(ByVal Value As String)
            _activityTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property

    <System.ComponentModel.Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
     System.ComponentModel.Editor(GetType(EditorColor), GetType(UITypeEditor)), _
     PropGridX.DisplayName("Answer Key Color"), _
      PropGridX.PropertyOrder(3)> _
    Public Property AnswerColor() As String

        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' An invalid color name leaves both the name and the Color unchanged and raises
            ' nothing. The other color properties follow the same pattern.
            If IsValidColor(Value) Then
                _keyColor = Value
                MyAnswerColor = GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property

    <System.ComponentModel.Description("Specifies the size of the crossword squares."), _
     System.ComponentModel.TypeConverter(GetType(SquareSizeConverter)), _
    PropGridX.DisplayName("Square Size"), _
     PropGridX.PropertyOrder(4)> _
         Public Property SquareSize() As String
        Get
            Return _squareSize
        End Get
        Set(ByVal Value As String)
            ' The string is stored as given and then passed on as a Single by CSng.
            _squareSize = Value
            FireChangeSquareSize(CSng(_squareSize))
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(YesNoConverter)), _
    PropGridX.PropertyOrder(5), _
    System.ComponentModel.Description("Allows words that cannot be connected to other words to be placed in crossword with no connection."), _
    PropGridX.DisplayName("Allow Unconnected")> _
    Public Property AllowUnconnected() As String
        Get
            Return _allowUnconnected
        End Get
        Set(ByVal Value As String)
            ' Stored as given and answered with FireDocumentGenerate, like the word limit.
            _allowUnconnected = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Crossword Color"), _
         System.ComponentModel.Description("The color used for the crossword squares. Press the ellipsis button to display the color selection dialog."), _
                   PropGridX.PropertyOrder(6), _
         System.ComponentModel.Editor(GetType(EditorColor), GetType(UITypeEditor))> _
          Public Property CrosswordColor() As String
        Get
            Return _crosswordColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _crosswordColor = Value
                MyCrosswordColor = GetColorFromString(_crosswordColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
        Public Property MyCrosswordColor() As Color
        Get
            Return _myCrosswordColor
        End Get
        Set(ByVal Value As Color)
            _myCrosswordColor = Value
        End Set
    End Property

    <System.ComponentModel.Description("The color used for the crossword background. Press the ellipsis button to display the color selection dialog."), _
          System.ComponentModel.Editor(GetType(EditorColor), GetType(UITypeEditor)), _
          PropGridX.PropertyOrder(7), _
    PropGridX.DisplayName("Background Color")> _
    Public Property BackgroundColor() As String
        Get
            Return _backgroundColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _backgroundColor = Value
                MyBackgroundColor = GetColorFromString(_backgroundColor)

                ' LoadingLocalProperty stops CrosswordBorder's setter from raising its own refresh
                ' while the border is derived from the color: "No" for White and "Yes" for any
                ' other valid color. FireDocumentRefresh below then runs once, and it runs even
                ' when the color was invalid.
                LoadingLocalProperty = True
                If _backgroundColor = "White" Then
                    CrosswordBorder = "No"
                Else
                    CrosswordBorder = "Yes"
                End If
                LoadingLocalProperty = False

            End If
            FireDocumentRefresh()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
        Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(ByVal Value As Color)
            _myBackgroundColor = Value
        End Set
    End Property

    <PropGridX.PropertyOrder(8), _
     System.ComponentModel.TypeConverter(GetType(YesNoConverter)), _
    PropGridX.DisplayName("Border"), _
    System.ComponentModel.Description("Indicates whether a border is drawn around the crossword.")> _
    Public Property CrosswordBorder() As String
        Get
            Return _crosswordBorder
        End Get
        Set(ByVal Value As String)
            _crosswordBorder = Value
            ' When set from the grid it refreshes at once. When BackgroundColor sets it,
            ' LoadingLocalProperty is True and that setter raises the refresh instead.
            If Not LoadingLocalProperty Then
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <PropGridX.PropertyOrder(9), _
     System.ComponentModel.Editor(GetType(EditorColor), GetType(UITypeEditor)), _
     PropGridX.DisplayName("Orphaned Square Color"), _
     System.ComponentModel.Description("The color used for single enclosed blank squares when the background color is white. Press the ellipsis button to display the color selection dialog.")> _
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

    <System.ComponentModel.Browsable(False)> _
        Public Property MyOrphanedSquaresColor() As Color
        Get
            Return _myOrphanedColor
        End Get
        Set(ByVal Value As Color)
            _myOrphanedColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid like the other grid properties, and its setter raises no notification.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.Category("Grid"), _
         System.ComponentModel.DefaultValue(GetType(Color), "Black"), _
         System.ComponentModel.Description("The color used to display the grid lines.")> _
        Public Property GridLineColor() As System.Drawing.Color
        Get
            Return _gridLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _gridLineColor = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
         System.ComponentModel.DefaultValue(1), _
         System.ComponentModel.Category("Grid"), _
         System.ComponentModel.Description("Determines the width of the grid lines.")> _
        Public Property GridLineWidth() As Single
        Get
            Return _gridLineWidth
        End Get
        Set(ByVal Value As Single)
            ' Clamps the width to the range 1 to 10: 0.5 becomes 1 and 12 becomes 10.
            If Value > 10 Then
                Value = 10
            End If
            If Value < 1 Then
                Value = 1
            End If
            _gridLineWidth = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property GridColumns() As Integer
        Get
            Return _gridCols
        End Get
        Set(ByVal Value As Integer)
            _gridCols = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property GridRows() As Integer
        Get
            Return _gridRows
        End Get
        Set(ByVal Value As Integer)
            _gridRows = Value
        End Set
    End Property


End Class
