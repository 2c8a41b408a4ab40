        ''' <summary>
        ''' Holds the settings of a word-jumble activity as strings for a property grid, with
        ''' PropGridX attributes setting each row's label and order and converters or editors
        ''' supplying the allowed values. Setters for word count, randomizing, jumble type, columns
        ''' and spacing call FireDocumentGenerate so the activity is rebuilt, while the font, color
        ''' and case setters call FireDocumentRefresh so it is only redrawn. Font and the two colors
        ''' are each kept as a display string plus a parsed Font or Color, which are hidden from the
        ''' grid and kept in step by the string setters. Font or color text that fails validation is
        ''' ignored and the old value stays.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(OptionsConverter)),
         System.ComponentModel.Description("Expand to view the general options.")> Public Class CJumblesProperties
            Inherits CPropertiesBase

#Region " Properties "

            Private m_strModuleName As String = "CJumblesProperties"

            ''' <summary>
            ''' Kept as text because the grid edits strings; the setter below keeps it between "5"
            ''' and "100".
            ''' </summary>
            Private _activityMaximumWords As String = "25"
            <System.ComponentModel.Description("Determines the maximum number of words to use in the activity.")> _
            <PropGridX.PropertyOrder(0)> _
            <PropGridX.DisplayName("Maximum Words")> Public Property ActivityMaximumWords() As String
                Get
                    Return _activityMaximumWords
                End Get
                Set(ByVal value As String)
                    '--- Validate ---
                    If IsNumeric(value) = True Then
                        ' i is parsed once, before either check, so both checks compare the
                        ' original number and at most one applies. Examples: "150" becomes
                        ' "100", "3" becomes "5", "abc" becomes "25". In-range text such as
                        ' "40" is stored as a whole number.
                        Dim i As Double = CDbl(value)
                        If i > 100 Then value = "100"
                        If i < 5 Then value = "5"
                        ' CInt rounds to even at .5, so "40.5" is stored as "40" and "41.5" as
                        ' "42".
                        value = CInt(value).ToString()
                    Else
                        ' Empty or non-numeric text resets to the default rather than keeping the
                        ' previous value.
                        value = "25"
                    End If
                    '--- Set property ---
                    _activityMaximumWords = value

                    '--- Rebuild the document ---
                    FireDocumentGenerate()
                End Set
            End Property

            ''' <summary>
            ''' The setter stores whatever it is given, so the allowed values come only from
            ''' YesNoConverter in the grid.
            ''' </summary>
            Private _randomized As String = "Yes"
            <System.ComponentModel.Description("Indicates whether the words in the activity are randomized or in the original word list order.")> _
            <PropGridX.PropertyOrder(1)> _
            <System.ComponentModel.TypeConverter(GetType(YesNoConverter))> _
            <PropGridX.DisplayName("Randomized")> Public Property Randomized() As String
                Get
                    ' Returned as text, so callers compare against the converter's strings rather
                    ' than a Boolean.
                    Return _randomized
                End Get
                Set(ByVal value As String)
                    '--- Set property ---
                    _randomized = value

                    '--- Rebuild the document ---
                    FireDocumentGenerate()
                End Set
            End Property

            ''' <summary>
            ''' The choices come from JumbleTypeConverter and are not checked here. A change calls
            ''' FireDocumentGenerate, because the jumbled words themselves change.
            ''' </summary>
            Private _strJumbleType As String = "Reversed"
            <System.ComponentModel.Description("Specifies how the words are jumbled.")> _
            <PropGridX.PropertyOrder(2)> _
            <PropGridX.DisplayName("Jumble Type")> _
            <System.ComponentModel.TypeConverter(GetType(JumbleTypeConverter))> _
            Public Property JumbleType() As String
                Get
                    Return _strJumbleType
                End Get
                Set(ByVal Value As String)
                    _strJumbleType = Value
                    FireDocumentGenerate()
                End Set
            End Property

            ''' <summary>
            ''' These two defaults must describe the same 12-point worksheet font, because nothing
            ''' syncs them until ActivityFont is first set.
            ''' </summary>
            Private _activityFont As String = MUtilities.GetDefaultWorksheetFontString(12)
            Private _myActivityFont As System.Drawing.Font = MUtilities.GetDefaultWorksheetFont(12)
            ''' <summary>
            ''' The setter parses the text into a Font first, then rebuilds the string from that
            ''' Font, so the grid shows a consistent short form whatever spelling was typed. The
            ''' order matters because the stored string comes from the parsed font.
            ''' </summary>
            <System.ComponentModel.DescriptionAttribute("The font used to display the activity text. Press the ellipsis button to display the font selection dialog.")> _
            <PropGridX.DisplayName("Activity Font")> _
            <System.ComponentModel.Editor(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
            <PropGridX.PropertyOrder(3)> _
            Public Property ActivityFont() As String
                Get
                    Return _activityFont
                End Get
                Set(ByVal value As String)
                    '--- Validate ---
                    If MUtilities.IsValidFont(value) = False Then Exit Property

                    '--- Find the font ---
                    MyActivityFont = MUtilities.GetFontFromShortString(value)

                    '--- Make sure we set the short string back to the control ---
                    _activityFont = MUtilities.GetShortStringFromFont(MyActivityFont)

                    '--- Redraw the document ---
                    FireDocumentRefresh()
                End Set
            End Property
            ''' <summary>
            ''' Hidden from the grid. Setting it directly changes neither the ActivityFont string
            ''' nor the document, so the two can drift apart.
            ''' </summary>
            <System.ComponentModel.Browsable(False)> Public Property MyActivityFont() As System.Drawing.Font
                Get
                    Return _myActivityFont
                End Get
                Set(ByVal value As System.Drawing.Font)
                    _myActivityFont = value
                End Set
            End Property

            ''' <summary>
            ''' String and Color pair for the activity text, both starting as black.
            ''' </summary>
            Private _color As String = "Black"
            Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
            ''' <summary>
            ''' Unlike the font, the color text is stored exactly as typed, then converted into
            ''' MyActivityTextColor. Only a refresh fires, so the words and their layout are kept.
            ''' </summary>
            <PropGridX.DisplayName("Font Color")> _
            <PropGridX.PropertyOrder(4)> _
            <System.ComponentModel.Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
            <System.ComponentModel.DescriptionAttribute("The color used to display the activity text. Press the ellipsis button to display the color selection dialog.")> _
            Public Property ActivityTextColor() As String
                Get
                    Return _color
                End Get
                Set(ByVal value As String)
                    '--- Validate ---
                    If MUtilities.IsValidColor(value) = False Then Exit Property
                    '--- Create the color ---
                    _color = value
                    '--- Set actual color ---
                    MyActivityTextColor = MUtilities.GetColorFromString(_color)

                    '--- Redraw the document ---
                    FireDocumentRefresh()
                End Set
            End Property
            ''' <summary>
            ''' Hidden from the grid. Assigning it directly leaves ActivityTextColor unchanged and
            ''' causes no redraw.
            ''' </summary>
            <System.ComponentModel.Browsable(False)> Public Property MyActivityTextColor() As System.Drawing.Color
                Get
                    Return _myColor
                End Get
                Set(ByVal value As System.Drawing.Color)
                    _myColor = value
                End Set
            End Property

            ''' <summary>
            ''' Stored without checking, with TextCaseConverter offering the choices. Case is
            ''' applied at draw time, so a change only refreshes.
            ''' </summary>
            Private _activityTextCase As String = "UPPERCASE"
            <PropGridX.PropertyOrder(5)> _
            <PropGridX.DisplayName("Case")> _
            <System.ComponentModel.Description("Specifies the case the activity text is displayed in.")> _
            <System.ComponentModel.TypeConverter(GetType(TextCaseConverter))> _
            Public Property ActivityTextCase() As String
                Get
                    Return _activityTextCase
                End Get
                Set(ByVal Value As String)
                    _activityTextCase = Value

                    '--- Redraw the document ---
                    FireDocumentRefresh()
                End Set
            End Property
            ''' <summary>
            ''' Answer-key color pair, starting as red, kept in step the same way as the text color.
            ''' </summary>
            Private _keyColor As String = "Red"
            Private _myKeyColor As System.Drawing.Color = System.Drawing.Color.Red
            <PropGridX.DisplayName("Answer Key Color")> _
            <PropGridX.PropertyOrder(6)> _
            <System.ComponentModel.Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
            <System.ComponentModel.DescriptionAttribute("The color used to display the answers on the answer key. Press the ellipsis button to display the color selection dialog.")> _
            Public Property AnswerColor() As String
                Get
                    ' The setter rejects invalid color text and otherwise updates both the string
                    ' and MyAnswerColor before redrawing.
                    Return _keyColor
                End Get
                Set(ByVal value As String)
                    '--- Validate ---
                    If MUtilities.IsValidColor(value) = False Then Exit Property
                    '--- Create the color ---
                    _keyColor = value
                    '--- Set actual color ---
                    MyAnswerColor = MUtilities.GetColorFromString(_keyColor)
                    '--- Redraw the document ---
                    FireDocumentRefresh()
                End Set
            End Property
            ''' <summary>
            ''' Hidden from the grid. A direct assignment does not update AnswerColor or trigger a
            ''' redraw.
            ''' </summary>
            <System.ComponentModel.Browsable(False)> Public Property MyAnswerColor() As System.Drawing.Color
                Get
                    Return _myKeyColor
                End Get
                Set(ByVal value As System.Drawing.Color)
                    _myKeyColor = value
                End Set
            End Property

            Private _strLetterReplacement As String = "Dot"

            ''' <summary>
            ''' Stored as text from ColumnsConverter without checking. A change calls
            ''' FireDocumentGenerate because the layout depends on it.
            ''' </summary>
            Private _columns As String = "2"
            <System.ComponentModel.Description("Determines the number of columns.")> _
            <PropGridX.PropertyOrder(7)> _
            <PropGridX.DisplayName("Columns")> _
            <System.ComponentModel.TypeConverter(GetType(ColumnsConverter))> _
            Public Property Columns() As String
                Get
                    Return _columns
                End Get
                Set(ByVal Value As String)
                    _columns = Value
                    FireDocumentGenerate()
                End Set
            End Property

            ''' <summary>
            ''' Spacing text comes from LineSpacingConverter, and a change rebuilds the document
            ''' rather than just redrawing it.
            ''' </summary>
            Private _spacing As String = "16"
            <PropGridX.DisplayName("Vertical Spacing")> _
            <System.ComponentModel.TypeConverter(GetType(LineSpacingConverter))> _
            <System.ComponentModel.DescriptionAttribute("Specifies the spacing between the questions.")> _
            <PropGridX.PropertyOrder(8)> _
            Public Property LineSpacing() As String
                Get
                    Return _spacing
                End Get
                Set(ByVal Value As String)
                    ' Stored unchecked, so the consumer parsing this text depends on the
                    ' converter's list for valid values.
                    _spacing = Value
                    FireDocumentGenerate()
                End Set
            End Property

#End Region

        End Class
