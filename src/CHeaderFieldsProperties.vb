Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The four text fields at the top of the first-page header (for example the pupil's name and the
''' date), all in one font and colour. AutoDateField names a field that receives today's date.
''' </summary>
<Description("Expand to view the field options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderFieldsProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderFieldsProperties"

#Region "declarations"
    Dim _field1 As String = "Name: ____________________"
    Dim _field2 As String = "Date: ____________"
    Dim _field3 As String = String.Empty
    Dim _field4 As String = String.Empty
    ''' <summary>
    ''' Both font defaults use size 12 and must describe the same font.
    ''' </summary>
    Dim _font As String = GetDefaultWorksheetFontString(12)
    Dim _myFont As Font = GetDefaultWorksheetFont(12)
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black
    Dim _autoDateField As String = "None"
#End Region

    <PropGridX.DisplayNameAttribute("Field 1"), PropertyOrder(0), Description("Determines the text of the first field, at the top left of the header.")> Public Property Field1() As String
        Get
            Return _field1
        End Get
        Set(ByVal Value As String)
            _field1 = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Field 2"), PropertyOrder(1), Description("Determines the text of the second field, at the top right of the header.")> Public Property Field2() As String
        Get
            Return _field2
        End Get
        Set(ByVal Value As String)
            _field2 = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Field 3"), PropertyOrder(2), Description("Determines the text of the third field, under the first.")> Public Property Field3() As String
        Get
            Return _field3
        End Get
        Set(ByVal Value As String)
            _field3 = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Field 4"), PropertyOrder(3), Description("Determines the text of the fourth field, under the second.")> Public Property Field4() As String
        Get
            Return _field4
        End Get
        Set(ByVal Value As String)
            _field4 = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font"), PropertyOrder(4), Description("The font used to display the fields. Press the ellipsis button to display the font selection dialog."), EditorAttribute(GetType(EditorFont), GetType(UITypeEditor))> Public Property FieldsFont() As String
        Get
            Return _font
        End Get
        Set(ByVal Value As String)
            ' An invalid font string is ignored, with no change and no redraw.
            If IsValidFont(Value) Then
                MyFieldsFont = GetFontFromShortString(Value)
                _font = GetShortStringFromFont(MyFieldsFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. Setting it directly leaves FieldsFont stale and does not redraw.
    ''' </summary>
    <Browsable(False)> Public Property MyFieldsFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Font Color"), PropertyOrder(5), Description("The color used to display the fields. Press the ellipsis button to display the color selection dialog."), EditorAttribute(GetType(EditorColor), GetType(UITypeEditor))> Public Property FieldsColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _color = Value
                MyFieldsColor = GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> Public Property MyFieldsColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    ''' <summary>
    ''' "None" or the display name of a field ("Field 1" to "Field 4"). Choosing a field writes
    ''' "Date: " and today's date into it and selects that field in the grid; a worksheet loaded
    ''' later gets the date of the day it is loaded.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Auto Date Field"), PropertyOrder(6), Description("Selects a field that is filled with today's date."), TypeConverterAttribute(GetType(AutoDateFieldConverter))> Public Property AutoDateField() As String
        Get
            Return _autoDateField
        End Get
        Set(ByVal Value As String)
            _autoDateField = Value
            Dim strDate As String = "Date: " & Date.Today.ToShortDateString
            Select Case Value
                Case "Field 1"
                    Field1 = strDate
                Case "Field 2"
                    Field2 = strDate
                Case "Field 3"
                    Field3 = strDate
                Case "Field 4"
                    Field4 = strDate
                Case Else
                    Exit Property
            End Select
            FireSelectGridItem(Value)
        End Set
    End Property

End Class

''' <summary>
''' The choices of CHeaderFieldsProperties.AutoDateField: "None" or a field's display name.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class AutoDateFieldConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim strArray() As String = New String() {"None", "Field 1", "Field 2", "Field 3", "Field 4"}
        Return New TypeConverter.StandardValuesCollection(strArray)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class
