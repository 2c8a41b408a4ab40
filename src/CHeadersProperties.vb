' Groups the first-page and subsequent-page header settings into one object with two nested
' property objects, ordered 0 and 1.
Imports System.ComponentModel
Imports PropGridX

<TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeadersProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeadersProperties"

#Region "declarations"
    ''' <summary>
    ''' Both nested objects are created with the instance, so the getters return an object unless a
    ''' setter has been given Nothing.
    ''' </summary>
    Dim _firstPageH As New CHeaderFirstPageProperties
    Dim _subPagesH As New CHeaderSubPageProperties
#End Region

    <PropGridX.DisplayNameAttribute("First Page Header"), PropertyOrder(0), Description("Expand to view the options for the header on the first page.")> Public Property FirstPageHeader() As CHeaderFirstPageProperties
        Get
            Return _firstPageH
        End Get
        Set(ByVal Value As CHeaderFirstPageProperties)
            ' Replacing the nested object does not call FireDocumentRefresh, unlike the leaf
            ' setters.
            _firstPageH = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Subsequent Page Header"), PropertyOrder(1), Description("Expand to view the options for the header on subsequent pages.")> Public Property SubPageHeader() As CHeaderSubPageProperties
        Get
            Return _subPagesH
        End Get
        Set(ByVal Value As CHeaderSubPageProperties)
            _subPagesH = Value
        End Set
    End Property

End Class
