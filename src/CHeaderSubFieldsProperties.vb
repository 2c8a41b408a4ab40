Imports System.ComponentModel
Imports PropGridX

''' <summary>
''' The fields of the header on later pages: the three footer-style fields plus the page number,
''' which CHeader.UpdateAdditional writes as "Page n" in place of the field PageNumbering names.
''' </summary>
<Description("Expand to view the field options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderSubFieldsProperties
    Inherits CFooterFieldsProperties
    Private m_strModuleName As String = "CHeaderSubFieldsProperties"

#Region "declarations"
    Dim _pageNumbering As String = "Right"
#End Region

    ''' <summary>
    ''' "None", "Left", "Center" or "Right" (PageNumberConverter).
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Page Numbering"), PropertyOrder(5), Description("Determines where the page number is shown. The page number replaces the text of the field in that place."), TypeConverterAttribute(GetType(PageNumberConverter))> Public Property PageNumbering() As String
        Get
            Return _pageNumbering
        End Get
        Set(ByVal Value As String)
            _pageNumbering = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class
