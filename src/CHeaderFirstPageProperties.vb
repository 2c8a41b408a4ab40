Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CHeaderFirstPageProperties
    Inherits CPropertiesBase
    Public Property AnswerKeyImage As String
    Public Property Fields As New CHeaderFieldsProperties
    Public Property HeaderPicture As New CHeaderPictureProperties
    Public Property HeaderVisible As String
    Public Property Instructions As New CHeaderInstructionsProperties
    Public Property Lines As New CHeaderLineProperties
    Public Property Quotation As New CHeaderQuotationProperties
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
    End Sub
    Public Property Title As New CHeaderTitleProperties
End Class
