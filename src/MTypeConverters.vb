' Tells the property grid how to show string properties. OptionsConverter controls the text shown
' for a property, while every other class here derives from StringConverter and offers a fixed
' list of strings as a drop-down. Each list class answers True to both GetStandardValuesSupported
' and GetStandardValuesExclusive, so the grid shows a closed list and accepts only the listed
' entries. Because the stored value is the chosen string itself, code reading these properties
' sees exactly these spellings and cases.
Imports System.ComponentModel

''' <summary>
''' ComVisible(False) keeps these converters out of COM type libraries; the attribute is repeated on
''' each class below.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class OptionsConverter
    Inherits PropGridX.PropertiesDeluxeTypeConverter
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Dim strValue As String
        ' For a String destination the displayed text is always empty, so the grid row shows no
        ' value text; for any other destination type the function reaches its end without a Return
        ' and yields Nothing, with no call to the base class.
        If destinationType Is GetType(String) Then
            strValue = ""
            Return strValue
        End If
    End Function
End Class

''' <summary>
''' Offers column counts "1" to "5" as strings.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class WordBankColumnsConverter
    Inherits StringConverter
    ''' <summary>
    ''' True tells the grid this converter has a list, so it draws a drop-down.
    ''' </summary>
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"1", "2", "3", "4", "5"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    ''' <summary>
    ''' True makes the list closed: typed values outside it are not offered as choices, and the grid
    ''' shows a drop-down rather than a free text box.
    ''' </summary>
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Case choices; the third entry is the literal "Original Case".
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TextCaseConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"lowercase", "UPPERCASE", "Original Case"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Same as TextCaseConverter without the "Original Case" option.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TextCaseShortConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"lowercase", "UPPERCASE"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Two-way choice stored as the strings "Yes" and "No".
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class YesNoConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"Yes", "No"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Adds a third "Border Only" choice to the Yes and No pair.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class YesNoExConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"Yes", "No", "Border Only"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Side choice stored as "Left" or "Right".
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class LeftRightConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"Left", "Right"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers "Capsules" or "Lines" as the answer style strings.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class AnswerStyleConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"Capsules", "Lines"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers "Original", "Alphabetical" or "Random" as ordering strings.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class OrderConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"Original", "Alphabetical", "Random"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Position choice where "None" is a listed value alongside the three alignments.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class PageNumberConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"None", "Left", "Center", "Right"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers the four shape names exactly as spelled, including "LShape" as one word.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class GridShapeConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"Rectangle", "Frame", "LShape", "Holes"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers the same "1" to "5" list as WordBankColumnsConverter.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class PageConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"1", "2", "3", "4", "5"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Offers widths "1" to "10" as strings, so code reading the property must parse them to use them
''' as numbers.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class LineWidthConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
