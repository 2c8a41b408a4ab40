' Holds the property-grid settings for a magic-square worksheet, and lays out and paints a word
' bank as a bordered, multi-column table. CMagicSquareProperties exposes string properties for the
' grid. Each setter keeps a hidden typed twin in step and signals a refresh or a regeneration.
' CMagicSquareWordBank.Build must run before Draw. Build clears and refills its CTable with
' columns, rows and positioned labels in unzoomed units, and Draw scales those stored positions by
' zoom and offsets when the page number matches. CMagicSquareWordBankCollection stores word banks
' by position and by key.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Imaging
Imports PropGridX

''' <summary>
''' Grid-facing properties are strings so the editors can show and validate them. Each has a
''' Browsable(False) twin holding the parsed Font or Color for drawing code.
''' </summary>
<TypeConverter(GetType(OptionsConverter))> _
<Description("Expand to view the general options.")> _
Public Class CMagicSquareProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CMagicSquareProperties"

    ''' <summary>
    ''' The string and Font defaults come from the same 12-point worksheet font, so both forms agree
    ''' before any setter runs.
    ''' </summary>
    Private _font As String = GetDefaultWorksheetFontString(12.0F)
    Private _myFont As Font = GetDefaultWorksheetFont(12.0F)
    Private _color As String = "Black"
    Private _myColor As Color = Color.Black
    Private _keyColor As String = "Red"
    Private _myKeyColor As Color = Color.Red
    Private _size As String = "3x3"

    Public Sub New()
        MyBase.New()
    End Sub

    <EditorAttribute(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor))> _
<PropGridX.DisplayName("Activity Font")> _
<Description("The font used to display the activity text. " & _
 "Press the ellipsis button to display the font " & _
    "selection dialog.")> _
<PropertyOrder(0)> _
   Public Property ActivityFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' An invalid string is ignored, leaving both the string and the Font as they were. The
            ' string is rebuilt from the parsed Font, so the stored text is the normalized short
            ' form rather than the caller's exact input.
            If IsValidFont(Value) Then
                MyActivityFont = GetFontFromShortString(Value)
                _font = GetShortStringFromFont(MyActivityFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyActivityFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property

    <PropertyOrder(1)> _
    <PropGridX.DisplayName("Font Color")> _
    <EditorAttribute(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Description("The color used to display the activity text. " & _
            "Press the ellipsis button to display the color " & _
            "selection dialog.")> _
   Public Property ActivityTextColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' Unlike the font setter, the caller's string is stored as given and only the Color is
            ' derived from it; an invalid name changes nothing.
            If IsValidColor(Value) Then
                _color = Value
                MyActivityTextColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyActivityTextColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    <PropertyOrder(2)> _
    <PropGridX.DisplayName("Answer Key Color")> _
    <EditorAttribute(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Description("The color used to display the answers on the answer key. " & _
            "Press the ellipsis button to display the color " & _
            "selection dialog.")> _
   Public Property AnswerColor() As String
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As String)
            ' Same order as the text color: validate, keep the string, derive the Color, then
            ' request a redraw.
            If IsValidColor(Value) Then
                _keyColor = Value
                MyAnswerColor = GetColorFromString(_keyColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyAnswerColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property

    <PropertyOrder(3)> _
    <TypeConverter(GetType(MagicSquareSizeConverter))> _
    <PropGridX.DisplayName("Size")> _
    <Description("Indicates the size of the magic square. " & _
        "The rows, columns, and diagonals of a 3x3 square all add to 15 " & _
        "and a 4x4 square to 34.")> _
   Public Property MagicSquareSize() As String
        Get
            Return _size
        End Get
        Set(ByVal Value As String)
            ' No validation here; the value is stored as is, and a size change fires a
            ' regeneration instead of the refresh the display-only settings use.
            _size = Value
            FireDocumentGenerate()
        End Set
    End Property
End Class
''' <summary>
''' Owns one CTable describing the word bank's layout; PageNumber decides which page Draw paints it
''' on.
''' </summary>
Public Class CMagicSquareWordBank
    Inherits CObjectBase

    Private m_strModuleName As String = "CMagicSquareWordBank"

    Private _table As CTable = New CTable
    Private _pageNumber As Integer = 0
    Public Property PageNumber() As Integer
        Get
            Return _pageNumber
        End Get
        Set(ByVal Value As Integer)
            _pageNumber = Value
        End Set
    End Property

    Public Property Table() As CTable
        Get
            Return _table
        End Get
        Set(ByVal Value As CTable)
            _table = Value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the table from scratch: it case-converts the words, sizes columns and rows to fit,
    ''' then places one CLabel per word, filling each column top to bottom before moving right.
    ''' Positions are stored unzoomed for Draw to scale. Any exception goes to HandleException,
    ''' which can leave the table partly built.
    ''' </summary>
    Public Sub Build( _
    ByVal sngLeft As Single, _
    ByVal sngWidth As Single, _
    ByVal sngTop As Single, _
    ByVal astrWords() As String, _
    ByVal bordercolor As System.Drawing.Color, _
    ByVal borderwidth As Single, _
    ByVal bordervisible As String, _
    ByVal textcase As String, _
    ByVal objFont As Font, _
    ByVal intNumberOfColumns As Integer, ByVal objColor As Color)

        Try
            Dim CurrentColumn As CColumn
            Dim CurrentRow As CRow
            Dim objLabel As CLabel
            Dim i As Integer
            Dim j As Integer
            Dim intMaxRownumber As Integer
            Dim intMaxColumnnumber As Integer
            Dim intRowHeight As Single
            Dim intColumnWidth As Integer
            Dim lstbx As ListBox
            Dim lngColumnLeft As Single
            Dim lngColumnTop As Single
            Dim lngColumnWidth As Single
            Dim lngColumnHeight As Single
            Dim lngRowLeft As Single
            Dim lngRowWidth As Single
            Dim lngRowTop As Single
            Dim lngRowHeight As Single
            Dim current_text As String
            Dim current_case As String
            Dim strTextCase As String
            Dim intNumberOfRows As Integer

            i = 0
            ' Clearing first lets Build run repeatedly on the same word bank without leftover
            ' columns, rows or labels.
            Table.Columns.Clear()
            Table.Rows.Clear()
            Table.Cells.Clear()
            ' The ListBox serves only as an ordered list of the case-converted words; it is never
            ' shown.
            lstbx = New ListBox
            strTextCase = ""
            current_text = textcase.ToLower
            strTextCase = String.Empty
            ' The loop stops at UBound - 1, so UBound(astrWords) words are added, and the word
            ' count used below is that same value, keeping the two in step.
            For i = 0 To UBound(astrWords) - 1
                Select Case current_text
                    Case "lowercase"
                        strTextCase = astrWords(i).ToLower
                    Case "uppercase"
                        strTextCase = astrWords(i).ToUpper
                    Case "originalcase", "original case"
                        strTextCase = astrWords(i).ToString
                    Case Else
                End Select
                lstbx.Items.Add(strTextCase)

            Next

            ' Only the exact text Yes turns the border on; any other value, including lowercase
            ' yes, hides it.
            If bordervisible = "Yes" Then
                Table.Borders.All = True
                Table.Borders.Color = bordercolor
                Table.Borders.Width = borderwidth
            Else
                Table.Borders.All = False
            End If

            ' Row height is the height of one line of sample text in the chosen font; each row
            ' later adds 1 unit of spacing to it.
            intRowHeight = GetSingleLineStringHeight("SomeText", objFont)
            intMaxRownumber = UBound(astrWords)
            intNumberOfRows = EvenDistribution(intMaxRownumber, intNumberOfColumns)
            ' If one fewer column would still hold every word at the same row count, a column is
            ' dropped so no column is left empty. For example, if EvenDistribution gives 3 rows
            ' for 9 words over 4 columns, then 3 columns times 3 rows is 9, which holds all 9
            ' words, so the table drops to 3 columns and the rows are recomputed.
            If ((intNumberOfColumns - 1) * intNumberOfRows) >= intMaxRownumber Then
                intNumberOfColumns = intNumberOfColumns - 1
                intNumberOfRows = EvenDistribution(intMaxRownumber, intNumberOfColumns)
            End If

            Table.Left = sngLeft
            Table.Width = sngWidth
            Table.Top = sngTop

            ' Height covers every row plus the border at top and bottom. With a row height of 18,
            ' 3 rows and a border width of 1, it is 19 * 3 + 2 = 59.
            Table.Height = (intRowHeight + 1) * intNumberOfRows + (Table.Borders.Width * 2)

            i = 0
            j = 0
            lngColumnLeft = Table.Left + Table.Borders.Width
            ' Columns split the width inside the borders equally. A 500-wide table with border
            ' width 2 and 4 columns gives (500 - 4) / 4 = 124 per column, placed left to right
            ' from the inner edge.
            lngColumnWidth = (Table.Width - (Table.Borders.Width * 2)) / intNumberOfColumns
            lngColumnTop = Table.Top + Table.Borders.Width
            lngColumnHeight = Table.Height - (Table.Borders.Width * 2)
            For i = 0 To intNumberOfColumns - 1
                CurrentColumn = New CColumn
                CurrentColumn.Top = lngColumnTop
                CurrentColumn.Height = lngColumnHeight
                CurrentColumn.Width = lngColumnWidth
                CurrentColumn.Left = lngColumnLeft
                lngColumnLeft = lngColumnLeft + lngColumnWidth
                Table.Columns.Add(CurrentColumn)
            Next
            lngRowLeft = Table.Left + Table.Borders.Width
            lngRowWidth = Table.Width - (Table.Borders.Width * 2)
            lngRowTop = Table.Top + Table.Borders.Width
            ' Rows stack downward from the inner top edge, each one line high plus 1, matching the
            ' height used for the table above.
            For j = 0 To intNumberOfRows - 1
                CurrentRow = New CRow
                CurrentRow.Width = lngRowWidth
                CurrentRow.Left = lngRowLeft
                CurrentRow.Top = lngRowTop
                CurrentRow.Height = intRowHeight + 1
                lngRowTop = CurrentRow.Top + CurrentRow.Height
                Table.Rows.Add(CurrentRow)
            Next
            ' intListBoxCount is the next word to place. It carries on from one column to the
            ' next, so words run down the first column, then the second, and so on; once every
            ' word is placed, the remaining cells get no label.
            Dim intListBoxCount As Integer = 0
            For Each CurrentColumn In Table.Columns
                For i = 0 To Table.Rows.Count - 1
                    CurrentRow = Table.Rows(i)
                    If intListBoxCount < intMaxRownumber Then
                        current_text = lstbx.Items(intListBoxCount)
                        ' A blank word that would land at the top of a column is consumed without
                        ' a label. Decrementing i makes the loop retry the same row with the next
                        ' word, so no column starts with an empty cell, while blanks further down
                        ' still get a label.
                        If CurrentRow.Index = 0 And current_text.Trim = String.Empty Then
                            intListBoxCount = intListBoxCount + 1
                            i = i - 1
                        Else
                            ' Each label takes its left and width from its column and its top and
                            ' height from its row. It is stored in the row's Labels, which is
                            ' where Draw looks for it.
                            objLabel = New CLabel
                            objLabel.Top = CurrentRow.Top
                            objLabel.Height = CurrentRow.Height
                            objLabel.Width = CurrentColumn.Width
                            objLabel.Left = CurrentColumn.Left
                            objLabel.Font = objFont
                            objLabel.FontColor = objColor
                            objLabel.Text = current_text
                            intListBoxCount = intListBoxCount + 1
                            CurrentRow.Labels.Add(objLabel)
                        End If
                    End If
                Next
            Next
        Catch excError As Exception
            HandleException(m_strModuleName, excError)
        End Try
    End Sub
    ''' <summary>
    ''' Paints the word bank only when its PageNumber equals the page being drawn. Stored
    ''' coordinates are multiplied by sngZoom and then shifted by the offsets.
    ''' </summary>
    Public Sub Draw( _
    ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, _
    ByVal intTopOffSet As Integer, ByVal sngZoom As Single)
        Try
            Dim ptrPen As Pen
            Dim CurrentRow As CRow
            Dim objLabel As CLabel
            Dim newfont As Font
            Dim newBrush As Brush
            Dim rect As Rectangle
            Dim r As RectangleF
            Dim left As Single
            Dim Top As Single
            Dim width As Single
            Dim height As Single
            Dim linethickness As Single
            If PageNumber = intPageNumber Then
                CatchFontError()
                ' The outline is drawn only when Build enabled borders, and the pen width scales
                ' with zoom like the rest of the layout.
                If Table.Borders.All = True Then
                    linethickness = Table.Borders.Width * sngZoom
                    left = Table.Left * sngZoom - intLeftOffSet
                    Top = Table.Top * sngZoom - intTopOffSet
                    width = Table.Width * sngZoom
                    height = Table.Height * sngZoom
                    rect = New Rectangle(CInt(left), CInt(Top), CInt(width), CInt(height))
                    ptrPen = New Pen(Table.Borders.Color, linethickness)
                    objGraphics.DrawRectangle(ptrPen, rect)
                    ptrPen.Dispose()
                End If
                For Each CurrentRow In Table.Rows
                    For Each objLabel In CurrentRow.Labels
                        left = objLabel.Left * sngZoom - intLeftOffSet
                        Top = objLabel.Top * sngZoom - intTopOffSet
                        width = objLabel.Width * sngZoom
                        height = objLabel.Height * sngZoom
                        ' A Font at the zoomed size is made for every label and disposed straight
                        ' after, along with the brush, so nothing is held between calls. Text is
                        ' drawn from the label's top-left corner.
                        newfont = New Font(objLabel.Font.Name, objLabel.Font.Size * sngZoom, objLabel.Font.Style)
                        newBrush = New SolidBrush(objLabel.FontColor)
                        objGraphics.DrawString(objLabel.Text, newfont, newBrush, left, Top)
                        newBrush.Dispose()
                        newfont.Dispose()
                    Next
                Next
            End If
        Catch excError As Exception
            HandleException(m_strModuleName, excError)
        End Try
    End Sub
End Class
Public Class CMagicSquareWordBankCollection
    Inherits CollectionBase
    Private m_strModuleName As String = "CMagicSquareWordBankCollection"
    ''' <summary>
    ''' Index records the item's position at the time it is added, which is Count - 1 once it is in
    ''' the list.
    ''' </summary>
    Public Sub Add(ByVal MagicSquareWordBank As CMagicSquareWordBank)
        Try
            List.Add(MagicSquareWordBank)
            MagicSquareWordBank.Index = Count - 1
        Catch excError As Exception
            HandleException(m_strModuleName, excError)
        End Try
    End Sub
    Public Sub Add(ByVal MagicSquareWordBank As CMagicSquareWordBank, ByVal strKey As String)
        Try
            List.Add(MagicSquareWordBank)
            MagicSquareWordBank.Key = strKey
            MagicSquareWordBank.Index = Count - 1
        Catch excError As Exception
            HandleException(m_strModuleName, excError)
        End Try

    End Sub
    ''' <summary>
    ''' An out-of-range index shows a message box instead of raising an exception.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        Try
            If (index > Count - 1) Or (index < 0) Then

                MessageBox.Show("Index not valid!")

            Else

                List.RemoveAt(index)

            End If
        Catch excError As Exception
            HandleException(m_strModuleName, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the first item with a matching key. Leaving the loop right after RemoveAt is
    ''' required, because changing the list during For Each would make the next step of the
    ''' enumeration throw. In Visual Basic, strKey &lt;&gt; Nothing is false for an empty string
    ''' too, so an empty key removes nothing.
    ''' </summary>
    Public Sub Remove(ByVal strKey As String)
        Try
            Dim index As Integer
            If strKey <> Nothing Then

                For Each CurrentWordBank As CMagicSquareWordBank In Me

                    If CurrentWordBank.Key = strKey Then

                        index = List.IndexOf(CurrentWordBank)
                        If (index > Count - 1) Or (index < 0) Then

                            MessageBox.Show("Index not valid!")

                        Else

                            List.RemoveAt(index)

                        End If

                        Exit For

                    End If

                Next

            End If
        Catch excError As Exception
            HandleException(m_strModuleName, excError)
        End Try
    End Sub
    ''' <summary>
    ''' If the index is out of range, the exception goes to HandleException and the getter ends
    ''' without a return, so the caller gets Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As CMagicSquareWordBank

        Get
            Try
                Return CType(List(index), CMagicSquareWordBank)
            Catch excError As Exception
                HandleException(m_strModuleName, excError)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the first item whose Key matches, or Nothing when none matches or the key is Nothing
    ''' or empty.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal strKey As String) As CMagicSquareWordBank
        Get
            Try
                If strKey <> Nothing Then

                    For Each CurrentWordBank As CMagicSquareWordBank In Me

                        If CurrentWordBank.Key = strKey Then

                            Return CurrentWordBank

                        End If

                    Next

                End If
            Catch excError As Exception
                HandleException(m_strModuleName, excError)
            End Try
        End Get
    End Property
End Class
