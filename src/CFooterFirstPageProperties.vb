Imports System.ComponentModel
Imports System.Xml
Imports PropGridX

''' <summary>
''' Options of one footer: whether it shows, its three fields and the line above them. CFooter.Update
''' lays the footer out from these. The first-page and subsequent-page footers are both this shape.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter))> Public MustInherit Class CFooterPageProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CFooterPageProperties"

#Region "declarations"
    Dim _visible As String = "Yes"
    Dim _fields As New CFooterFieldsProperties
    Dim _line As New CHeaderLineProperties
#End Region

    ''' <summary>
    ''' "No" hides the footer and gives its space to the work area.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Visible"), PropertyOrder(0), Description("Indicates whether the footer is visible."), TypeConverterAttribute(GetType(YesNoConverter))> Public Property FooterVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Fields"), PropertyOrder(1), Description("Expand to view the options for the text fields of the footer.")> Public Property Fields() As CFooterFieldsProperties
        Get
            Return _fields
        End Get
        Set(ByVal Value As CFooterFieldsProperties)
            _fields = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Line"), PropertyOrder(2), Description("Expand to view the options for the line above the footer text.")> Public Property Line() As CHeaderLineProperties
        Get
            Return _line
        End Get
        Set(ByVal Value As CHeaderLineProperties)
            _line = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the footer settings as nested Property records (Name, Type, Value) for the Footer and
    ''' AdditionalFooter sections, which CActivity reads two levels deep.
    ''' </summary>
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As XmlTextWriter)
        MUtilities.SaveProperties(objXMLTextWriter, Me)
    End Sub

End Class

''' <summary>
''' The footer of the first page (Footers.FirstPageFooter, saved in the Footer section).
''' </summary>
<Description("Expand to view the options for the footer on the first page."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CFooterFirstPageProperties
    Inherits CFooterPageProperties
End Class
