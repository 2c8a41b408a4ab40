Option Strict Off
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Shared helpers called from every part of the program, qualified and unqualified: font and
''' colour strings, text measuring in page units, small conversions, pauses, printer checks, the
''' reflection writer for property groups, and the evaluation-period bookkeeping.
''' </summary>
''' <remarks>
''' Font strings have the short form "Name, 12pt" or "Name, 10.5pt, style=Bold, Italic" (sizes are
''' written with a dot in every culture). Colour strings are a known colour name such as "Black",
''' or "R, G, B" ("A, R, G, B" when not opaque) for any other colour.
''' </remarks>
Public Module MUtilities

    Private m_strModuleName As String = "MUtilities"

#Region "Evaluation constants"

    ''' <summary>
    ''' Elapsed days that FEvaluation still lets run: 0 (day 1) to 28. It treats 29 and 30 as
    ''' expired (DS28).
    ''' </summary>
    Private Const EVALUATION_LAST_DAY As Integer = 28
    ''' <summary>
    ''' Any elapsed count past 30 is reported as 31, which FEvaluation shows as expired (TK46).
    ''' Counting on would reach the 71-89 codes and, after 999 days, the "days left" codes.
    ''' </summary>
    Private Const EVALUATION_EXPIRED As Integer = 31
    ''' <summary>FEvaluation's "system clock change" code (SC71).</summary>
    Private Const EVALUATION_CLOCK_CHANGED As Integer = 71
    ''' <summary>FEvaluation's expired code (RT76), used when the record is damaged or cannot be kept.</summary>
    Private Const EVALUATION_RECORD_FAILED As Integer = 76
    Private Const EVALUATION_DATE_FORMAT As String = "yyyy-MM-dd"

#End Region

#Region "Fonts"

    ''' <summary>
    ''' Installed font families by name (case-insensitive), read once. A FontFamily built from an
    ''' unknown name silently becomes a fallback family on some platforms, so only this list tells
    ''' whether a family is installed.
    ''' </summary>
    Private m_objFontFamilies As Dictionary(Of String, FontFamily)
    Private m_strFullStyleSansSerif As String

    Private Function FindFontFamily(ByVal strFontName As String) As FontFamily
        If strFontName Is Nothing Then Return Nothing
        If m_objFontFamilies Is Nothing Then
            Dim objFamilies As New Dictionary(Of String, FontFamily)(StringComparer.OrdinalIgnoreCase)
            For Each objFamily As FontFamily In FontFamily.Families
                objFamilies(objFamily.Name) = objFamily
            Next
            m_objFontFamilies = objFamilies
        End If
        Dim objFound As FontFamily = Nothing
        m_objFontFamilies.TryGetValue(strFontName.Trim, objFound)
        Return objFound
    End Function

    ''' <summary>
    ''' True when the family has the Bold/Italic part of eStyle. Underline and Strikeout are drawn
    ''' by GDI+ for any family.
    ''' </summary>
    Private Function HasStyle(ByVal objFamily As FontFamily, ByVal eStyle As FontStyle) As Boolean
        Return objFamily.IsStyleAvailable(eStyle And (FontStyle.Bold Or FontStyle.Italic))
    End Function

    Public Function FontNameExists(ByVal strFontName As String) As Boolean
        Try
            Return FindFontFamily(strFontName) IsNot Nothing
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the family is installed with Regular, Bold, Italic and Bold Italic faces.
    ''' </summary>
    Public Function IsFontFullStyle(ByVal strFontName As String) As Boolean
        Try
            Dim objFamily As FontFamily = FindFontFamily(strFontName)
            If objFamily Is Nothing Then Return False
            Return HasStyle(objFamily, FontStyle.Regular) AndAlso HasStyle(objFamily, FontStyle.Bold) _
                AndAlso HasStyle(objFamily, FontStyle.Italic) AndAlso HasStyle(objFamily, FontStyle.Bold Or FontStyle.Italic)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The name of an installed sans-serif family with all four styles: the first of the usual
    ''' Windows and Linux sans-serif families that is installed, otherwise the generic sans-serif
    ''' family. The answer is worked out once.
    ''' </summary>
    Public Function GetFullStyleSansSerifFont() As String
        Try
            If m_strFullStyleSansSerif Is Nothing Then
                Dim strFound As String = FontFamily.GenericSansSerif.Name
                For Each strName As String In New String() {"Arial", "Verdana", "Tahoma", "Microsoft Sans Serif", _
                                                            "Liberation Sans", "DejaVu Sans", "Nimbus Sans"}
                    If IsFontFullStyle(strName) Then
                        strFound = FindFontFamily(strName).Name
                        Exit For
                    End If
                Next
                m_strFullStyleSansSerif = strFound
            End If
            Return m_strFullStyleSansSerif
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return FontFamily.GenericSansSerif.Name
        End Try
    End Function

    ''' <summary>
    ''' A font of the named family, size and style. A family that is missing, or that lacks the
    ''' style, gives the generic sans-serif family; a style that family lacks too becomes Regular.
    ''' </summary>
    Public Function GetSafeFont(ByVal strFontName As String, ByVal sngSize As Single, ByVal eStyle As FontStyle) As Font
        Try
            If sngSize <= 0 Then sngSize = 8.25F
            Dim objFamily As FontFamily = FindFontFamily(strFontName)
            If objFamily Is Nothing OrElse Not HasStyle(objFamily, eStyle) Then
                objFamily = FontFamily.GenericSansSerif
            End If
            If Not HasStyle(objFamily, eStyle) Then
                eStyle = eStyle And Not (FontStyle.Bold Or FontStyle.Italic)
            End If
            Return New Font(objFamily, sngSize, eStyle, GraphicsUnit.Point)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return New Font(FontFamily.GenericSansSerif, 8.25F)
        End Try
    End Function

    ''' <summary>
    ''' A font that always exists: the generic sans-serif family at the given size.
    ''' </summary>
    Public Function GetGenericFont(ByVal sngSize As Single) As Font
        Return GetSafeFont(FontFamily.GenericSansSerif.Name, sngSize, FontStyle.Regular)
    End Function

    ''' <summary>
    ''' The worksheet font chosen in the settings at the given size. Before the settings are loaded,
    ''' or when that family is not installed, the full-style sans-serif family that CAppSettings
    ''' also starts with is used, so property defaults describe the same font either way.
    ''' </summary>
    Public Function GetDefaultWorksheetFont(ByVal sngSize As Single) As Font
        Dim strName As String = Nothing
        Try
            If MStart.Workspace IsNot Nothing AndAlso MStart.Workspace.AppSettings IsNot Nothing Then
                strName = MStart.Workspace.AppSettings.DefaultWorksheetFont
            End If
        Catch ex As Exception
            strName = Nothing
        End Try
        If Not FontNameExists(strName) Then
            strName = GetFullStyleSansSerifFont()
        End If
        Return GetSafeFont(strName, sngSize, FontStyle.Regular)
    End Function

    Public Function GetDefaultWorksheetFontString(ByVal sngSize As Single) As String
        Return GetShortStringFromFont(GetDefaultWorksheetFont(sngSize))
    End Function

    ''' <summary>
    ''' Reads a font string into its parts. Accepted forms: the short form "Name, 12pt, style=Bold,
    ''' Italic" (also with ";" between the parts or without "pt"), and Font.ToString's long form
    ''' "[Font: Name=Arial, Size=12, ...]". Anything else is not a font string.
    ''' </summary>
    Private Function TryParseFontString(ByVal strFont As String, ByRef strName As String, _
                                        ByRef sngSize As Single, ByRef eStyle As FontStyle) As Boolean
        If strFont Is Nothing Then Return False
        Dim strText As String = strFont.Trim
        Dim strParts() As String
        eStyle = FontStyle.Regular

        If strText.StartsWith("[Font:", StringComparison.OrdinalIgnoreCase) AndAlso strText.EndsWith("]") Then
            strName = Nothing
            Dim strSize As String = Nothing
            For Each strPart As String In strText.Substring(6, strText.Length - 7).Split(","c)
                Dim intEquals As Integer = strPart.IndexOf("="c)
                If intEquals > 0 Then
                    Select Case strPart.Substring(0, intEquals).Trim.ToLowerInvariant
                        Case "name"
                            strName = strPart.Substring(intEquals + 1).Trim
                        Case "size"
                            strSize = strPart.Substring(intEquals + 1).Trim
                    End Select
                End If
            Next
            strParts = New String() {strName, strSize}
        ElseIf strText.Contains(";") Then
            strParts = strText.Split(";"c)
        Else
            strParts = strText.Split(","c)
        End If

        If strParts.Length < 2 OrElse strParts(0) Is Nothing OrElse strParts(1) Is Nothing Then Return False
        strName = strParts(0).Trim
        If strName = String.Empty Then Return False
        Dim strSizeText As String = strParts(1).Trim
        If strSizeText.EndsWith("pt", StringComparison.OrdinalIgnoreCase) Then
            strSizeText = strSizeText.Substring(0, strSizeText.Length - 2).Trim
        End If
        If Not Single.TryParse(strSizeText, NumberStyles.Float, CultureInfo.InvariantCulture, sngSize) OrElse sngSize <= 0 Then
            Return False
        End If

        For intPart As Integer = 2 To strParts.Length - 1
            Dim strStyle As String = strParts(intPart).Trim
            If strStyle.StartsWith("style=", StringComparison.OrdinalIgnoreCase) Then
                strStyle = strStyle.Substring(6).Trim
            End If
            If strStyle <> String.Empty Then
                Dim eOne As FontStyle
                If Char.IsDigit(strStyle(0)) OrElse Not [Enum].TryParse(strStyle, True, eOne) Then Return False
                eStyle = eStyle Or eOne
            End If
        Next
        Return True
    End Function

    Private Function FormatFontString(ByVal strName As String, ByVal sngSize As Single, ByVal eStyle As FontStyle) As String
        Dim strFont As String = strName & ", " & sngSize.ToString(CultureInfo.InvariantCulture) & "pt"
        If eStyle <> FontStyle.Regular Then
            strFont &= ", style=" & eStyle.ToString
        End If
        Return strFont
    End Function

    ''' <summary>
    ''' True when the string is a font string whose family is installed.
    ''' </summary>
    Public Function IsValidFont(ByVal strFont As String) As Boolean
        Dim strName As String = Nothing, sngSize As Single, eStyle As FontStyle
        Return TryParseFontString(strFont, strName, sngSize, eStyle) AndAlso FontNameExists(strName)
    End Function

    ''' <summary>
    ''' The font a font string describes (through GetSafeFont, so a missing family still gives a
    ''' font). A string that is not a font string gives the default worksheet font at 12 points.
    ''' </summary>
    Public Function GetFontFromShortString(ByVal strFont As String) As Font
        Dim strName As String = Nothing, sngSize As Single, eStyle As FontStyle
        If TryParseFontString(strFont, strName, sngSize, eStyle) Then
            Return GetSafeFont(strName, sngSize, eStyle)
        End If
        Return GetDefaultWorksheetFont(12)
    End Function

    ''' <summary>
    ''' The short string of a font: family name, size in points, and style when not Regular.
    ''' </summary>
    Public Function GetShortStringFromFont(ByVal objFont As Font) As String
        Try
            If objFont Is Nothing Then Return String.Empty
            Return FormatFontString(objFont.Name, objFont.SizeInPoints, objFont.Style)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Brings a font string read from a file, in any accepted form, to the short form. Text that is
    ''' not a font string comes back unchanged (the Framework loader reads a text option through this).
    ''' </summary>
    Public Function GetShortFontString(ByVal strFont As String) As String
        Dim strName As String = Nothing, sngSize As Single, eStyle As FontStyle
        If TryParseFontString(strFont, strName, sngSize, eStyle) Then
            Return FormatFontString(strName, sngSize, eStyle)
        End If
        Return strFont
    End Function

    ''' <summary>
    ''' Called before text is drawn or measured. Printer drivers can leave the FPU in a state that
    ''' makes GDI+ font work fail with arithmetic errors, so the FPU is reset here; nothing is thrown.
    ''' </summary>
    Public Sub CatchFontError()
        Try
            FixFPUa()
        Catch
            'Nothing to report; drawing goes on.
        End Try
    End Sub

#End Region

#Region "Colours"

    ''' <summary>
    ''' Reads a colour string: a known colour name in any case, "R, G, B", "A, R, G, B", "#RRGGBB",
    ''' "#AARRGGBB", or Color.ToString's "Color [Red]" / "Color [A=255, R=1, G=2, B=3]".
    ''' </summary>
    Private Function TryParseColor(ByVal strColor As String, ByRef objColor As Color) As Boolean
        If strColor Is Nothing Then Return False
        Dim strText As String = strColor.Trim
        If strText.StartsWith("Color [", StringComparison.OrdinalIgnoreCase) AndAlso strText.EndsWith("]") Then
            strText = strText.Substring(7, strText.Length - 8).Trim
        End If
        If strText = String.Empty Then Return False

        Try
            If strText.StartsWith("#") Then
                Dim strHex As String = strText.Substring(1)
                Dim intArgb As Integer
                If (strHex.Length <> 6 AndAlso strHex.Length <> 8) OrElse _
                   Not Integer.TryParse(strHex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, intArgb) Then Return False
                If strHex.Length = 6 Then intArgb = intArgb Or &HFF000000
                objColor = Color.FromArgb(intArgb)
                Return True
            End If

            If strText.Contains(",") Then
                Dim strParts() As String = strText.Split(","c)
                If strParts.Length <> 3 AndAlso strParts.Length <> 4 Then Return False
                Dim intValues(strParts.Length - 1) As Integer
                For intPart As Integer = 0 To strParts.Length - 1
                    Dim strPart As String = strParts(intPart)
                    ' "A=255" style parts keep only the number.
                    If strPart.Contains("=") Then strPart = strPart.Substring(strPart.IndexOf("="c) + 1)
                    If Not Integer.TryParse(strPart.Trim, NumberStyles.Integer, CultureInfo.InvariantCulture, intValues(intPart)) _
                       OrElse intValues(intPart) < 0 OrElse intValues(intPart) > 255 Then Return False
                Next
                If intValues.Length = 3 Then
                    objColor = Color.FromArgb(intValues(0), intValues(1), intValues(2))
                Else
                    objColor = Color.FromArgb(intValues(0), intValues(1), intValues(2), intValues(3))
                End If
                Return True
            End If

            Dim eKnown As KnownColor
            If Char.IsLetter(strText(0)) AndAlso [Enum].TryParse(strText, True, eKnown) Then
                objColor = Color.FromKnownColor(eKnown)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    Public Function IsValidColor(ByVal strColor As String) As Boolean
        Dim objColor As Color
        Return TryParseColor(strColor, objColor)
    End Function

    ''' <summary>
    ''' The colour a colour string describes; Black when the string is not a colour.
    ''' </summary>
    Public Function GetColorFromString(ByVal strColor As String) As Color
        Dim objColor As Color
        If TryParseColor(strColor, objColor) Then Return objColor
        Return Color.Black
    End Function

    ''' <summary>
    ''' A known colour gives its name ("Red"); any other gives "R, G, B", or "A, R, G, B" when it is
    ''' not opaque.
    ''' </summary>
    Public Function GetStringFromColor(ByVal objColor As Color) As String
        If objColor.IsKnownColor Then Return objColor.Name
        If objColor.A = 255 Then
            Return objColor.R & ", " & objColor.G & ", " & objColor.B
        End If
        Return objColor.A & ", " & objColor.R & ", " & objColor.G & ", " & objColor.B
    End Function

    ''' <summary>
    ''' Brings a colour string read from a file, in any accepted form, to the form the colour
    ''' setters store. A string that is not a colour comes back unchanged.
    ''' </summary>
    Public Function GetShortColorString(ByVal strColor As String) As String
        Dim objColor As Color
        If TryParseColor(strColor, objColor) Then Return GetStringFromColor(objColor)
        Return strColor
    End Function

#End Region

#Region "Measuring"

    ''' <summary>
    ''' Kept for measuring while the workspace has no Graphics yet (before the end of its
    ''' LoadRoutines, or without a workspace at all). A bitmap's Graphics uses the same pixel units
    ''' as the screen.
    ''' </summary>
    Private m_objFallbackGraphics As Graphics

    ''' <summary>
    ''' Text is measured the way CLabel.TextChanged measures it: MeasureString on the workspace's
    ''' screen Graphics, where one page unit is drawn as one pixel at zoom 1.
    ''' </summary>
    Private Function GetMeasuringGraphics() As Graphics
        If MStart.Workspace IsNot Nothing AndAlso MStart.Workspace.Graphics IsNot Nothing Then
            Return MStart.Workspace.Graphics
        End If
        If m_objFallbackGraphics Is Nothing Then
            m_objFallbackGraphics = Graphics.FromImage(New Bitmap(1, 1))
        End If
        Return m_objFallbackGraphics
    End Function

    ''' <summary>
    ''' The height of one line of the font in page units. Empty text is measured as "X".
    ''' </summary>
    Public Function GetSingleLineStringHeight(ByVal strText As String, ByVal objFont As Font) As Single
        Try
            If objFont Is Nothing Then Return 0
            If String.IsNullOrEmpty(strText) Then strText = "X"
            CatchFontError()
            Return GetMeasuringGraphics.MeasureString(strText, objFont).Height
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The width of the text on one line in page units; 0 for empty text.
    ''' </summary>
    Public Function GetStringWidth(ByVal strText As String, ByVal objFont As Font) As Single
        Try
            If objFont Is Nothing OrElse String.IsNullOrEmpty(strText) Then Return 0
            CatchFontError()
            Return GetMeasuringGraphics.MeasureString(strText, objFont).Width
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The height of the label's text wrapped at the label's width, in its font. A label without
    ''' a width is measured on one line.
    ''' </summary>
    Public Function GetLabelHeight(ByVal objLabel As CLabel) As Single
        Try
            If objLabel Is Nothing OrElse objLabel.Font Is Nothing Then Return 0
            Dim strText As String = objLabel.Text
            If String.IsNullOrEmpty(strText) Then strText = "X"
            CatchFontError()
            If objLabel.Width > 0 Then
                Return GetMeasuringGraphics.MeasureString(strText, objLabel.Font, CInt(Math.Max(1, Math.Floor(objLabel.Width)))).Height
            End If
            Return GetMeasuringGraphics.MeasureString(strText, objLabel.Font).Height
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return 0
        End Try
    End Function

#End Region

#Region "Text and numbers"

    ''' <summary>
    ''' Applies a text-case option: "lowercase" and "UPPERCASE" (in any case, spaces ignored) change
    ''' the text; "Original Case" and anything else leave it as it is.
    ''' </summary>
    Public Function GetTextCase(ByVal strText As String, ByVal strTextCase As String) As String
        If strText Is Nothing OrElse strTextCase Is Nothing Then Return strText
        Select Case strTextCase.Replace(" ", String.Empty).ToLowerInvariant
            Case "lowercase"
                Return strText.ToLower
            Case "uppercase"
                Return strText.ToUpper
            Case Else
                Return strText
        End Select
    End Function

    ''' <summary>
    ''' Items per column that spread intItemCount items evenly over intColumns columns (rounded
    ''' up). With no columns everything goes in one.
    ''' </summary>
    Public Function EvenDistribution(ByVal intItemCount As Integer, ByVal intColumns As Integer) As Integer
        If intItemCount <= 0 Then Return 0
        If intColumns <= 0 Then Return intItemCount
        Return (intItemCount + intColumns - 1) \ intColumns
    End Function

    ''' <summary>
    ''' Coordinate label for a row number: 1 gives "A", 26 "Z", 27 "AA". Numbers below 1 give "".
    ''' </summary>
    Public Function GetLetterForNumber(ByVal intNumber As Integer, ByVal blnUpperCase As Boolean) As String
        Dim strLetters As String = String.Empty
        Do While intNumber > 0
            intNumber -= 1
            strLetters = ChrW(AscW("A"c) + intNumber Mod 26) & strLetters
            intNumber \= 26
        Loop
        If blnUpperCase Then Return strLetters
        Return strLetters.ToLower
    End Function

    ''' <summary>
    ''' Reads a number saved with Single.ToString in whatever culture wrote it, so both "12.5" and
    ''' "12,5" give 12.5. Anything that is not a number gives 0.
    ''' </summary>
    Public Function GetLocalSingle(ByVal strValue As String) As Single
        Dim sngValue As Single
        If strValue Is Nothing Then Return 0
        If Single.TryParse(strValue.Trim.Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, sngValue) Then
            Return sngValue
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Maps a line-style name ("Solid", "Dash", "Dot", "DashDot", "DashDotDot"; case and spaces
    ''' ignored) to its DashStyle. Anything else is Solid.
    ''' </summary>
    Public Function GetLineStyle(ByVal strStyle As String) As System.Drawing.Drawing2D.DashStyle
        Dim eStyle As System.Drawing.Drawing2D.DashStyle
        If strStyle IsNot Nothing AndAlso strStyle.Trim <> String.Empty AndAlso Char.IsLetter(strStyle.Trim()(0)) _
           AndAlso [Enum].TryParse(strStyle.Replace(" ", String.Empty), True, eStyle) _
           AndAlso eStyle <> Drawing2D.DashStyle.Custom Then
            Return eStyle
        End If
        Return Drawing2D.DashStyle.Solid
    End Function

    ''' <summary>
    ''' The list box's numbers sorted ascending, in an array with one spare slot at the end
    ''' (UBound = Items.Count): the callers loop from 0 to UBound - 1.
    ''' </summary>
    Public Function GetNumericOrder(ByVal objList As ListBox) As Integer()
        Dim intCount As Integer = 0
        If objList IsNot Nothing Then intCount = objList.Items.Count
        Dim intNumbers(intCount) As Integer
        For intItem As Integer = 0 To intCount - 1
            intNumbers(intItem) = CInt(objList.Items(intItem))
        Next
        Array.Sort(intNumbers, 0, intCount)
        Return intNumbers
    End Function

    ''' <summary>
    ''' Sorts the array ascending in place.
    ''' </summary>
    Public Sub IntegerSort(ByRef intValues() As Integer)
        If intValues IsNot Nothing Then Array.Sort(intValues)
    End Sub

    Public Function ReverseString(ByVal strText As String) As String
        If strText Is Nothing Then Return String.Empty
        Return StrReverse(strText)
    End Function

    ''' <summary>
    ''' "True" (any case) gives True; anything else, as written by Boolean.ToString or not, False.
    ''' </summary>
    Public Function GetBooleanFromString(ByVal strValue As String) As Boolean
        Dim blnValue As Boolean
        Return strValue IsNot Nothing AndAlso Boolean.TryParse(strValue.Trim, blnValue) AndAlso blnValue
    End Function

    ''' <summary>
    ''' "Yes" (any case) gives True; everything else False.
    ''' </summary>
    Public Function GetBooleanFromYesNo(ByVal strYesNo As String) As Boolean
        Return strYesNo IsNot Nothing AndAlso String.Equals(strYesNo.Trim, "Yes", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function GetBooleanFromCheckState(ByVal eState As CheckState) As Boolean
        Return eState = CheckState.Checked
    End Function

    Public Function GetCheckStateFromBoolean(ByVal blnValue As Boolean) As CheckState
        If blnValue Then Return CheckState.Checked
        Return CheckState.Unchecked
    End Function

#End Region

#Region "Pauses, FPU and printers"

    ''' <summary>
    ''' Waits the given time while the form keeps painting, e.g. so a full progress bar stays
    ''' visible before it is reset.
    ''' </summary>
    Public Sub Pause(ByVal intMilliseconds As Integer)
        PauseForEvents(intMilliseconds)
    End Sub

    ''' <summary>
    ''' Processes pending window messages (painting, closing, keystrokes already typed) for the
    ''' given time, sleeping briefly between rounds.
    ''' </summary>
    Public Sub PauseForEvents(ByVal intMilliseconds As Integer)
        Try
            Dim objWatch As Stopwatch = Stopwatch.StartNew
            Do
                Application.DoEvents()
                If objWatch.ElapsedMilliseconds >= intMilliseconds Then Exit Do
                Threading.Thread.Sleep(CInt(Math.Min(10, intMilliseconds - objWatch.ElapsedMilliseconds)))
            Loop
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    <DllImport("msvcrt.dll", CallingConvention:=CallingConvention.Cdecl)> _
    Private Sub _fpreset()
    End Sub

    ''' <summary>
    ''' Set once the C runtime's _fpreset turns out to be missing (Mono on Linux), so later calls
    ''' do nothing instead of failing again.
    ''' </summary>
    Private m_blnNoFpuReset As Boolean = False

    ''' <summary>
    ''' Restores the default FPU control word, which some printer drivers change and which GDI+
    ''' then trips over. Where the C runtime call does not exist this does nothing.
    ''' </summary>
    Public Sub FixFPUa()
        If m_blnNoFpuReset Then Exit Sub
        Try
            _fpreset()
        Catch ex As Exception
            ' DllNotFoundException or EntryPointNotFoundException: nothing to reset here.
            m_blnNoFpuReset = True
        End Try
    End Sub

    Public Function PrinterInstalled() As Boolean
        Try
            Return System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function PrinterExists(ByVal strPrinterName As String) As Boolean
        Try
            For Each strName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                If strName = strPrinterName Then Return True
            Next
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

#End Region

#Region "Saving and images"

    ''' <summary>
    ''' Writes every public readable property of a property group, inside the caller's open
    ''' Property element, as &lt;Property&gt;&lt;Name/&gt;&lt;Type/&gt;&lt;Value/&gt;&lt;/Property&gt;
    ''' (Name first: the loaders start an item at Name and keep it at Value). A nested group gets
    ''' its own properties written inside its Property element instead of a Value. Font and Color
    ''' properties get Name and Type only, as in the activities' own writers (so does a property
    ''' whose getter fails); an Image is written with ImageToXML.
    ''' </summary>
    Public Sub SaveProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, ByVal objProperties As Object)
        Try
            If objProperties Is Nothing Then Exit Sub
            For Each objProperty As PropertyInfo In objProperties.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not objProperty.CanRead OrElse objProperty.GetIndexParameters.Length > 0 Then Continue For
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)
                Dim blnHasValue As Boolean = objProperty.PropertyType IsNot GetType(Font) AndAlso objProperty.PropertyType IsNot GetType(Color)
                Dim objValue As Object = Nothing
                If blnHasValue Then
                    Try
                        objValue = objProperty.GetValue(objProperties, Nothing)
                    Catch ex As Exception
                        ' Written without a Value, so loading keeps the current setting, and the
                        ' elements around it stay whole.
                        MExceptionHandler.HandleException(m_strModuleName, ex)
                        blnHasValue = False
                    End Try
                End If
                If blnHasValue Then
                    If TypeOf objValue Is CPropertiesBase Then
                        SaveProperties(objXMLTextWriter, objValue)
                    ElseIf TypeOf objValue Is Image Then
                        objXMLTextWriter.WriteElementString("Value", ImageToXML(CType(objValue, Image)))
                    ElseIf objValue Is Nothing Then
                        objXMLTextWriter.WriteElementString("Value", String.Empty)
                    Else
                        objXMLTextWriter.WriteElementString("Value", objValue.ToString)
                    End If
                End If
                objXMLTextWriter.WriteEndElement()
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The picture as text for a worksheet file: base64 of its PNG bytes. Nothing gives "".
    ''' </summary>
    Public Function ImageToXML(ByVal objImage As Image) As String
        Try
            If objImage Is Nothing Then Return String.Empty
            Using objStream As New MemoryStream
                objImage.Save(objStream, System.Drawing.Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(objStream.ToArray)
            End Using
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The picture written by ImageToXML (base64 image bytes). The bitmap is copied out of the
    ''' stream so it stays usable after the stream is gone. Text that is not a picture gives Nothing.
    ''' </summary>
    Public Function ImageFromXML(ByVal strData As String) As Image
        Try
            If String.IsNullOrEmpty(strData) Then Return Nothing
            Using objStream As New MemoryStream(Convert.FromBase64String(strData.Trim))
                Using objImage As Image = Image.FromStream(objStream)
                    Return New Bitmap(objImage)
                End Using
            End Using
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Encoding and evaluation"

    ''' <summary>
    ''' Self-inverse obfuscation for the bad-word list: letters A-Z/a-z are turned 13 places and
    ''' digits 5 places; every other character stays. SimpleCrypt(SimpleCrypt(s)) = s, and the
    ''' result has no character the input did not have a kind of, so it stays valid XML text.
    ''' </summary>
    Public Function SimpleCrypt(ByVal strText As String) As String
        If strText Is Nothing Then Return String.Empty
        Dim chrText() As Char = strText.ToCharArray
        For intChar As Integer = 0 To chrText.Length - 1
            Dim chrOne As Char = chrText(intChar)
            Select Case chrOne
                Case "a"c To "z"c
                    chrText(intChar) = ChrW(AscW("a"c) + (AscW(chrOne) - AscW("a"c) + 13) Mod 26)
                Case "A"c To "Z"c
                    chrText(intChar) = ChrW(AscW("A"c) + (AscW(chrOne) - AscW("A"c) + 13) Mod 26)
                Case "0"c To "9"c
                    chrText(intChar) = ChrW(AscW("0"c) + (AscW(chrOne) - AscW("0"c) + 5) Mod 10)
            End Select
        Next
        Return New String(chrText)
    End Function

    ''' <summary>
    ''' Obfuscates a short text (the save date in a worksheet's DataKey, the evaluation record):
    ''' reversed, SimpleCrypt, then base64 of the UTF-8 bytes. DecryptString undoes it.
    ''' </summary>
    Public Function EncryptString(ByVal strText As String) As String
        If strText Is Nothing Then strText = String.Empty
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(SimpleCrypt(StrReverse(strText))))
    End Function

    ''' <summary>
    ''' The inverse of EncryptString; Nothing when the text was not made by it.
    ''' </summary>
    Private Function DecryptString(ByVal strData As String) As String
        Try
            If String.IsNullOrEmpty(strData) Then Return Nothing
            Return StrReverse(SimpleCrypt(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(strData.Trim))))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tells whether the save date in a worksheet's DataKey lies outside the evaluation period
    ''' (from the start of the evaluation to its last running day). A key that cannot be read, or
    ''' a damaged evaluation record, counts as outside.
    ''' </summary>
    Public Function IsExpiredDate(ByVal strDataKey As String) As Boolean
        Try
            Dim strDate As String = DecryptString(strDataKey)
            Dim dtSaved As Date
            If strDate Is Nothing OrElse Not (Date.TryParse(strDate, CultureInfo.CurrentCulture, DateTimeStyles.None, dtSaved) _
               OrElse Date.TryParse(strDate, CultureInfo.InvariantCulture, DateTimeStyles.None, dtSaved)) Then
                Return True
            End If
            Dim dtStart As Date = Date.Today
            Dim dtLastRun As Date
            Dim strFile As String = GetEvaluationFilePath()
            If File.Exists(strFile) AndAlso Not ReadEvaluationRecord(strFile, dtStart, dtLastRun) Then
                Return True
            End If
            Dim intDay As Integer = (dtSaved.Date - dtStart).Days
            Return intDay < -1 OrElse intDay > EVALUATION_LAST_DAY
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Where the evaluation record is kept: a file named after this program's assembly in the
    ''' company folder of the user's application data (the folder FWorkspace.GetFolderPaths
    ''' creates around the program's own data folder). It is not an .xml file, so the settings
    ''' resets in FOptions never delete it.
    ''' </summary>
    Friend Function GetEvaluationFilePath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Brightleaf Learning", _
                            GetType(MUtilities).Assembly.GetName.Name & ".dat")
    End Function

    ''' <summary>
    ''' Reads the record's two lines, the first day of the evaluation and the latest day the
    ''' program was started, each written by EncryptString. False when either line is unreadable.
    ''' </summary>
    Private Function ReadEvaluationRecord(ByVal strFile As String, ByRef dtStart As Date, ByRef dtLastRun As Date) As Boolean
        Dim strLines() As String = File.ReadAllLines(strFile)
        If strLines.Length < 2 Then Return False
        Return Date.TryParseExact(DecryptString(strLines(0)), EVALUATION_DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, dtStart) _
           AndAlso Date.TryParseExact(DecryptString(strLines(1)), EVALUATION_DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, dtLastRun)
    End Function

    ''' <summary>
    ''' Days since the evaluation started, 0 on the first day, as FEvaluation and FBuyNow read it.
    ''' The first call on a new install writes the record with today as the first day; the start
    ''' day is never written again, and the latest-run day only moves forward. Coded results:
    ''' 31 for every day after day 30, 71 when the clock is more than a day behind the latest run,
    ''' 76 when the record is damaged or cannot be written.
    ''' </summary>
    Public Function GetElapsedEvaluationDays() As Integer
        Try
            Dim strFile As String = GetEvaluationFilePath()
            Dim dtToday As Date = Date.Today
            Dim dtStart As Date = dtToday
            Dim dtLastRun As Date = dtToday
            If File.Exists(strFile) Then
                If Not ReadEvaluationRecord(strFile, dtStart, dtLastRun) Then Return EVALUATION_RECORD_FAILED
            End If
            If dtToday < dtLastRun.AddDays(-1) Then Return EVALUATION_CLOCK_CHANGED
            If dtToday > dtLastRun Then dtLastRun = dtToday

            Directory.CreateDirectory(Path.GetDirectoryName(strFile))
            File.WriteAllLines(strFile, New String() {EncryptString(dtStart.ToString(EVALUATION_DATE_FORMAT, CultureInfo.InvariantCulture)), _
                                                      EncryptString(dtLastRun.ToString(EVALUATION_DATE_FORMAT, CultureInfo.InvariantCulture))})

            Dim intDays As Integer = (dtToday - dtStart).Days
            If intDays >= EVALUATION_EXPIRED Then Return EVALUATION_EXPIRED
            Return intDays
        Catch ex As Exception
            ' Without a readable and writable record the evaluation cannot be counted, so it ends.
            Return EVALUATION_RECORD_FAILED
        End Try
    End Function

#End Region

End Module
