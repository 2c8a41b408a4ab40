Imports System.ComponentModel
Imports System.Xml
Imports PropGridX

''' <summary>
''' Options of the header on every page after the first: three fields with the page number, and the
''' line under them. CHeader.UpdateAdditional lays the header out from these.
''' </summary>
<Description("Expand to view the options for the header on subsequent pages."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderSubPageProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderSubPageProperties"

#Region "declarations"
    Dim _visible As String = "Yes"
    Dim _fields As New CHeaderSubFieldsProperties
    Dim _line As New CHeaderLineProperties
#End Region

    <PropGridX.DisplayNameAttribute("Visible"), PropertyOrder(0), Description("Indicates whether the header is visible."), TypeConverterAttribute(GetType(YesNoConverter))> Public Property HeaderVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Fields"), PropertyOrder(1), Description("Expand to view the options for the text fields and page number of the header.")> Public Property Fields() As CHeaderSubFieldsProperties
        Get
            Return _fields
        End Get
        Set(ByVal Value As CHeaderSubFieldsProperties)
            _fields = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Line"), PropertyOrder(2), Description("Expand to view the options for the line under the header.")> Public Property Line() As CHeaderLineProperties
        Get
            Return _line
        End Get
        Set(ByVal Value As CHeaderLineProperties)
            _line = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the settings as nested Property records for the AdditionalHeader section, which
    ''' CActivity reads only two levels deep (so no group here may hold another group).
    ''' </summary>
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As XmlTextWriter)
        MUtilities.SaveProperties(objXMLTextWriter, Me)
    End Sub

End Class
