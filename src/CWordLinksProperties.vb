' Holds a word activity's options as strings that a property grid edits, with attributes setting
' each entry's order, label, converter and editor. Each setter stores its value and then calls
' FireDocumentGenerate or FireDocumentRefresh from CPropertiesBase. Word count, randomizing,
' spacing and all eight direction flags call FireDocumentGenerate, while font, colors and case
' call FireDocumentRefresh. Font and color options keep a string for the grid and a hidden Font or
' Color, and the string setter keeps the pair in step. The arrow classes are grid editors that
' paint one embedded bitmap beside each direction flag.
Imports System.ComponentModel

<TypeConverter(GetType(OptionsConverter)), _
Description("Expand to view the general options.")> _
Public Class CWordLinksProperties
    Inherits CPropertiesBase

    ''' <summary>
    ''' Name string of the same form that the other classes here pass to
    ''' MExceptionHandler.HandleException to identify where an exception was caught.
    ''' </summary>
    Dim m_strModuleName As String = "CWordLinksProperties"
    ''' <summary>
    ''' Kept as a string so grid edits pass through the ActivityMaximumWords setter. The default
    ''' "25" is also the value stored for non-numeric input.
    ''' </summary>
    Private _activityMaximumWords As String = "25"
    ''' <summary>
    ''' Built from the same size 12 default as _myActivityFont so the string and the Font describe
    ''' one font from the start.
    ''' </summary>
    Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
    ''' <summary>
    ''' Setting MyActivityFont directly changes only this Font, not _activityFont. Only the
    ''' ActivityFont setter updates both.
    ''' </summary>
    Private _myActivityFont As Font = MUtilities.GetDefaultWorksheetFont(12)
    Private _activityTextCase As String = "UPPERCASE"
    ''' <summary>
    ''' This name and _myColor must describe the same color. The ActivityTextColor setter rebuilds
    ''' _myColor from the string each time.
    ''' </summary>
    Private _color As String = "Black"
    Private _myColor As Color = Drawing.Color.Black
    ''' <summary>
    ''' This name and _myKeyColor form the answer key pair, kept in step by the AnswerColor setter.
    ''' </summary>
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Drawing.Color.Red
    ''' <summary>
    ''' Edited through YesNoConverter. The setter copies whatever string it is given.
    ''' </summary>
    Private _randomized As String = "Yes"
    ''' <summary>
    ''' Edited through LineSpacingConverter. A change triggers FireDocumentGenerate, not a refresh.
    ''' </summary>
    Private _spacing As String = "16"

    'Sets and returns the maximum number of words used in the puzzle.
    '-----------------------------------
    <Description("Determines the maximum number of words to use in the activity."), _
    PropGridX.PropertyOrder(0), _
    PropGridX.DisplayName("Maximum Words")> _
    Public Property ActivityMaximumWords() As String
        Get
            Return _activityMaximumWords
        End Get
        Set(ByVal Value As String)
            ' Values outside 5..100 are clamped and anything IsNumeric rejects falls back to the
            ' default, e.g. "250" is stored as "100", "3" as "5" and "abc" as "25". Values inside
            ' the range are stored as whole numbers.
            If IsNumeric(Value) Then
                ' A number inside 5..100 keeps its value until CInt rounds it, e.g. "7.6" becomes
                ' 8 and is stored as "8".
                Dim nValue As Double = CDbl(Value)
                ' Both range tests read nValue, the parsed original, so replacing Value here does
                ' not affect the lower test, and at most one replacement happens.
                If nValue > 100 Then
                    Value = "100"
                End If
                If nValue < 5 Then
                    Value = "5"
                End If
                ' CInt rounds halves to the even neighbor, so "12.5" is stored as "12" and "13.5"
                ' as "14". It also rewrites the stored text in plain integer form.
                Value = CInt(Value).ToString()
            Else
                Value = "25"
            End If
            _activityMaximumWords = Value
            ' The new count is stored before the base class is told to rebuild, so the rebuild
            ' sees it.
            FireDocumentGenerate()
        End Set
    End Property

    'Sets and returns whether the words are randomized.
    '-----------------------------------
    <Description("Indicates whether the words in the activity are randomized or in the original word list order."), _
    PropGridX.PropertyOrder(1), _
    PropGridX.DisplayName("Randomized"), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property Randomized() As String
        Get
            Return _randomized
        End Get
        Set(ByVal Value As String)
            ' No check is made here. The grid limits choices through YesNoConverter, but code
            ' assigning this property can store any string.
            _randomized = Value
            FireDocumentGenerate()
        End Set
    End Property

    'Sets and returns the font.
    '-----------------------------------
    <Description("The font used to display the activity text. Press the ellipsis button to display the font selection dialog."), _
    PropGridX.PropertyOrder(2), _
    PropGridX.DisplayName("Activity Font"), _
    Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityFont() As String
        Get
            Return _activityFont
        End Get
        Set(ByVal Value As String)
            ' An unreadable font string is dropped silently. Both the string and MyActivityFont
            ' keep their old values, and no refresh fires.
            If MUtilities.IsValidFont(Value) = False Then
                Return
            End If
            ' The value is parsed into a Font and then written back to a string, so _activityFont
            ' holds the normalized short form of exactly the Font now in MyActivityFont.
            MyActivityFont = MUtilities.GetFontFromShortString(Value)
            _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)
            ' A font change only redraws the document through a refresh; the word layout is not
            ' rebuilt.
            FireDocumentRefresh()
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid. It gives drawing code a ready Font so it need not parse _activityFont.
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

    'Sets and returns the color of the activity text.
    '-----------------------------------
    <Description("The color used to display the activity text. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.PropertyOrder(3), _
    PropGridX.DisplayName("Font Color"), _
    Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' An invalid color leaves both _color and MyActivityTextColor unchanged and fires
            ' nothing. A valid one is stored exactly as typed, unlike the font, which is
            ' normalized.
            If MUtilities.IsValidColor(Value) = True Then
                _color = Value
                ' Assigned through the property so the hidden Color always matches the name just
                ' stored.
                MyActivityTextColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property MyActivityTextColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    ''' <summary>
    ''' The case choices come from TextCaseConverter, starting at "UPPERCASE". The setter stores any
    ''' string and only refreshes.
    ''' </summary>
    <Description("Specifies the case the activity text is displayed in."), _
     TypeConverter(GetType(TextCaseConverter)), _
    PropGridX.PropertyOrder(4), _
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


    'Sets and returns the color of the answers.
    '-----------------------------------
    <Description("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog."), _
    PropGridX.PropertyOrder(5), _
    PropGridX.DisplayName("Answer Key Color"), _
    Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' Same rule as ActivityTextColor: an invalid color leaves the answer key color
            ' untouched, and a valid one updates the string, the Color and the display.
            If MUtilities.IsValidColor(Value) = True Then
                _keyColor = Value
                MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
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

    'Sets and returns the line spacing.
    '-----------------------------------
    <Description("Specifies the spacing between the questions."), _
    PropGridX.PropertyOrder(6), _
    PropGridX.DisplayName("Vertical Spacing"), _
    TypeConverter(GetType(LineSpacingConverter))> _
    Public Property LineSpacing() As String
        Get
            Return _spacing
        End Get
        Set(ByVal Value As String)
            ' Stored without a check, then the document is rebuilt rather than refreshed.
            _spacing = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class

<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the clues options.")> _
Public Class CSearchDirectionProperties
    Inherits CPropertiesBase

    ''' <summary>
    ''' Passed to MExceptionHandler.HandleException by this class's constructor.
    ''' </summary>
    Dim m_strModuleName As String = "CSearchDirectionProperties"

    ''' <summary>
    ''' By default only N to S and W to E are "Yes", so new activities place words down and across
    ''' only.
    ''' </summary>
    Private _searchNtoS As String = "Yes"
    Private _searchNEtoSW As String = "No"
    Private _searchEtoW As String = "No"
    Private _searchSEtoNW As String = "No"
    Private _searchStoN As String = "No"
    Private _searchSWtoNE As String = "No"
    Private _searchWtoE As String = "Yes"
    Private _searchNWtoSE As String = "No"


    Public Sub New()
        Try
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub

    ''' <summary>
    ''' The PropertyOrder values 0 to 7 list the directions in a different order from the fields.
    ''' Starting from W to E, each next entry's arrow turns 45 degrees clockwise.
    ''' </summary>
    <PropGridX.PropertyOrder(0), _
    PropGridX.DisplayName("W to E"), _
    Description("Indicates whether words are placed in a West to East direction."), _
    Editor(GetType(ArrowWtoE), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchWtoE() As String
        Get
            Return _searchWtoE
        End Get
        Set(ByVal Value As String)
            ' Every direction setter follows this pattern: store the string unchecked, then call
            ' FireDocumentGenerate so the grid is rebuilt with the new set of directions.
            _searchWtoE = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(1), _
    PropGridX.DisplayName("NW to SE"), _
    Description("Indicates whether words are placed in a Northwest to Southeast direction."), _
    Editor(GetType(ArrowNWtoSE), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchNWtoSE() As String
        Get
            Return _searchNWtoSE
        End Get
        Set(ByVal Value As String)
            _searchNWtoSE = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(2), _
    PropGridX.DisplayName("N to S"), _
    Description("Indicates whether words are placed in a North to South direction."), _
    Editor(GetType(ArrowNtoS), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchNtoS() As String
        Get
            Return _searchNtoS
        End Get
        Set(ByVal Value As String)
            _searchNtoS = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(3), _
    PropGridX.DisplayName("NE to SW"), _
    Description("Indicates whether words are placed in a Northwest to Southeast direction."), _
    Editor(GetType(ArrowNEtoSW), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchNEtoSW() As String
        Get
            Return _searchNEtoSW
        End Get
        Set(ByVal Value As String)
            _searchNEtoSW = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(4), _
    PropGridX.DisplayName("E to W"), _
    Description("Indicates whether words are placed in an East to West direction."), _
    Editor(GetType(ArrowEtoW), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchEtoW() As String
        Get
            Return _searchEtoW
        End Get
        Set(ByVal Value As String)
            _searchEtoW = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(5), _
    PropGridX.DisplayName("SE to NW"), _
    Description("Indicates whether words are placed in a Southeast to Northwest direction."), _
    Editor(GetType(ArrowSEtoNW), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchSEtoNW() As String
        Get
            Return _searchSEtoNW
        End Get
        Set(ByVal Value As String)
            _searchSEtoNW = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(6), _
    PropGridX.DisplayName("S to N"), _
    Description("Indicates whether words are placed in a South to North direction."), _
    Editor(GetType(ArrowStoN), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchStoN() As String
        Get
            Return _searchStoN
        End Get
        Set(ByVal Value As String)
            _searchStoN = Value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.PropertyOrder(7), _
    PropGridX.DisplayName("SW to NE"), _
    Description("Indicates whether words are placed in a Southwest to Northeast direction."), _
    Editor(GetType(ArrowSWtoNE), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(YesNoConverter))> _
    Public Property SearchSWtoNE() As String
        Get
            Return _searchSWtoNE
        End Get
        Set(ByVal Value As String)
            _searchSWtoNE = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class


''' <summary>
''' Shows the N to S arrow beside SearchNtoS. This editor has no Try/Catch, so an exception from
''' loading or drawing the bitmap goes to the caller.
''' </summary>
Public Class ArrowNtoS
    Inherits System.Drawing.Design.UITypeEditor
    ''' <summary>
    ''' Returning True makes the property grid call PaintValue to draw a small image beside the
    ''' value.
    ''' </summary>
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Dim StrImagePath As String = "ArrowNtoS.bmp"
        ' The Bitmap(Type, String) constructor loads a manifest resource from this class's
        ' assembly, named from the class's namespace and this file name. Renaming either makes the
        ' load throw.
        Dim tmp As New System.Drawing.Bitmap(GetType(ArrowNtoS), StrImagePath)
        ' The image is scaled to fill e.Bounds, the small box the grid supplies.
        e.Graphics.DrawImage(tmp, e.Bounds)
        ' Each paint loads a fresh bitmap and disposes it at once, so no image is held between
        ' paints.
        tmp.Dispose()
    End Sub
End Class


''' <summary>
''' Shows the NE to SW arrow beside SearchNEtoSW, following the same load, draw and dispose steps as
''' ArrowNtoS.
''' </summary>
Public Class ArrowNEtoSW
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowNEtoSW"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        ' Any failure while loading or drawing is passed to MExceptionHandler with this class's
        ' module name, and the grid box stays unpainted.
        Try
            Dim StrImagePath As String = "ArrowNEtoSW.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowNEtoSW), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub
End Class

''' <summary>
''' Shows the embedded ArrowEtoW.bmp beside SearchEtoW. Failures go to MExceptionHandler under the
''' name "ArrowEtoW".
''' </summary>
Public Class ArrowEtoW
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowEtoW"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim StrImagePath As String = "ArrowEtoW.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowEtoW), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub
End Class

''' <summary>
''' Shows the embedded ArrowSEtoNW.bmp beside SearchSEtoNW. Errors are caught and reported the same
''' way as in ArrowNEtoSW.
''' </summary>
Public Class ArrowSEtoNW
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowSEtoNW"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim StrImagePath As String = "ArrowSEtoNW.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowSEtoNW), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub
End Class

''' <summary>
''' Shows the embedded ArrowStoN.bmp beside SearchStoN. Its resource name must match the file name
''' in PaintValue, or the catch reports the load failure.
''' </summary>
Public Class ArrowStoN
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowStoN"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim StrImagePath As String = "ArrowStoN.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowStoN), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub
End Class

''' <summary>
''' Shows the embedded ArrowSWtoNE.bmp beside SearchSWtoNE, using the same steps as the other arrow
''' editors.
''' </summary>
Public Class ArrowSWtoNE
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowSWtoNE"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim StrImagePath As String = "ArrowSWtoNE.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowSWtoNE), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub
End Class

''' <summary>
''' Shows the embedded ArrowWtoE.bmp beside SearchWtoE, the first entry in the direction grid.
''' </summary>
Public Class ArrowWtoE
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowWtoE"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim StrImagePath As String = "ArrowWtoE.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowWtoE), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub
End Class

''' <summary>
''' Shows the embedded ArrowNWtoSE.bmp beside SearchNWtoSE. Any exception is handed to
''' MExceptionHandler with "ArrowNWtoSE".
''' </summary>
Public Class ArrowNWtoSE
    Inherits System.Drawing.Design.UITypeEditor
    Dim m_strModuleName As String = "ArrowNWtoSE"
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Try
            Dim StrImagePath As String = "ArrowNWtoSE.bmp"
            Dim tmp As New System.Drawing.Bitmap(GetType(ArrowNWtoSE), StrImagePath)
            e.Graphics.DrawImage(tmp, e.Bounds)
            tmp.Dispose()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub
End Class
