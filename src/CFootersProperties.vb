Imports System.ComponentModel
Imports PropGridX

''' <summary>
''' Groups the footer settings for the first page and for later pages. Both groups are created with
''' this object, so neither starts as Nothing.
''' </summary>
<TypeConverterAttribute(GetType(OptionsConverter))> Public Class CFootersProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CFootersProperties"

#Region "declarations"
    Dim _firstPageF As New CFooterFirstPageProperties
    Dim _subPagesF As New CFooterSubPageProperties
#End Region

    <PropGridX.DisplayNameAttribute("First Page Footer"), PropertyOrder(0), Description("Expand to view the options for the footer on the first page.")> Public Property FirstPageFooter() As CFooterFirstPageProperties
        Get
            Return _firstPageF
        End Get
        Set(ByVal Value As CFooterFirstPageProperties)
            ' Replacing a group does not redraw the worksheet, as in CHeadersProperties.
            _firstPageF = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Subsequent Page Footer"), PropertyOrder(1), Description("Expand to view the options for the footer on subsequent pages.")> Public Property SubPageFooter() As CFooterSubPageProperties
        Get
            Return _subPagesF
        End Get
        Set(ByVal Value As CFooterSubPageProperties)
            _subPagesF = Value
        End Set
    End Property

End Class
