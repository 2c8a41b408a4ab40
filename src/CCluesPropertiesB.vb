Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CCluesPropertiesB
    Inherits CPropertiesBase
    Public Property CluesColor As String
    Public Property CluesFont As String
    Public Property CluesVisible As String
    Public Property Headings As New CCluesHeadingsProperties
    Public Property MyCluesColor As Color
    Public Property MyCluesFont As Font
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
    End Sub
End Class
