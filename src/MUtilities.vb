Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Module MUtilities
    Public Sub CatchFontError()
    End Sub
    Public Function EncryptString(ByVal strText As String) As String
        Return Nothing
    End Function
    Public Function EvenDistribution(ByVal intItemCount As Integer, ByVal intColumns As Integer) As Integer
        Return Nothing
    End Function
    Public Sub FixFPUa()
    End Sub
    Public Function FontNameExists(ByVal strFontName As String) As Boolean
        Return Nothing
    End Function
    Public Function GetBooleanFromCheckState(ByVal eState As CheckState) As Boolean
        Return Nothing
    End Function
    Public Function GetBooleanFromString(ByVal strValue As String) As Boolean
        Return Nothing
    End Function
    Public Function GetBooleanFromYesNo(ByVal strYesNo As String) As Boolean
        Return Nothing
    End Function
    Public Function GetCheckStateFromBoolean(ByVal blnValue As Boolean) As CheckState
        Return Nothing
    End Function
    Public Function GetColorFromString(ByVal strColor As String) As Color
        Return Nothing
    End Function
    Public Function GetDefaultWorksheetFont(ByVal sngSize As Single) As Font
        Return Nothing
    End Function
    Public Function GetDefaultWorksheetFontString(ByVal sngSize As Single) As String
        Return Nothing
    End Function
    Public Function GetElapsedEvaluationDays() As Integer
        Return Nothing
    End Function
    Public Function GetFontFromShortString(ByVal strFont As String) As Font
        Return Nothing
    End Function
    Public Function GetFullStyleSansSerifFont() As String
        Return Nothing
    End Function
    Public Function GetGenericFont(ByVal sngSize As Single) As Font
        Return Nothing
    End Function
    Public Function GetLabelHeight(ByVal objLabel As CLabel) As Single
        Return Nothing
    End Function
    Public Function GetLetterForNumber(ByVal intNumber As Integer, ByVal blnUpperCase As Boolean) As String
        Return Nothing
    End Function
    Public Function GetLineStyle(ByVal strStyle As String) As System.Drawing.Drawing2D.DashStyle
        Return Nothing
    End Function
    Public Function GetLocalSingle(ByVal strValue As String) As Single
        Return Nothing
    End Function
    Public Function GetNumericOrder(ByVal objList As ListBox) As Integer()
        Return Nothing
    End Function
    Public Function GetSafeFont(ByVal strFontName As String, ByVal sngSize As Single, ByVal eStyle As FontStyle) As Font
        Return Nothing
    End Function
    Public Function GetShortColorString(ByVal strColor As String) As String
        Return Nothing
    End Function
    Public Function GetShortFontString(ByVal strFont As String) As String
        Return Nothing
    End Function
    Public Function GetShortStringFromFont(ByVal objFont As Font) As String
        Return Nothing
    End Function
    Public Function GetSingleLineStringHeight(ByVal strText As String, ByVal objFont As Font) As Single
        Return Nothing
    End Function
    Public Function GetStringFromColor(ByVal objColor As Color) As String
        Return Nothing
    End Function
    Public Function GetStringWidth(ByVal strText As String, ByVal objFont As Font) As Single
        Return Nothing
    End Function
    Public Function GetTextCase(ByVal strText As String, ByVal strTextCase As String) As String
        Return Nothing
    End Function
    Public Function ImageFromXML(ByVal strData As String) As Image
        Return Nothing
    End Function
    Public Sub IntegerSort(ByRef intValues() As Integer)
    End Sub
    Public Function IsExpiredDate(ByVal strDataKey As String) As Boolean
        Return Nothing
    End Function
    Public Function IsFontFullStyle(ByVal strFontName As String) As Boolean
        Return Nothing
    End Function
    Public Function IsValidColor(ByVal strColor As String) As Boolean
        Return Nothing
    End Function
    Public Function IsValidFont(ByVal strFont As String) As Boolean
        Return Nothing
    End Function
    Public Sub Pause(ByVal intMilliseconds As Integer)
    End Sub
    Public Sub PauseForEvents(ByVal intMilliseconds As Integer)
    End Sub
    Public Function PrinterExists(ByVal strPrinterName As String) As Boolean
        Return Nothing
    End Function
    Public Function PrinterInstalled() As Boolean
        Return Nothing
    End Function
    Public Function ReverseString(ByVal strText As String) As String
        Return Nothing
    End Function
    Public Sub SaveProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, ByVal objProperties As Object)
    End Sub
    Public Function SimpleCrypt(ByVal strText As String) As String
        Return Nothing
    End Function
End Module
