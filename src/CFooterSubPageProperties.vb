Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CFooterSubPageProperties
    Inherits CPropertiesBase
    Public Property Fields As New CFooterFieldsProperties
    Public Property FooterVisible As String
    Public Property Line As New CHeaderLineProperties
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
    End Sub
End Class
