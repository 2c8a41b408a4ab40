Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CWordBankPropertiesA
    Inherits CPropertiesBase
    Public Property MyWordBankColor As Color
    Public Property MyWordBankFont As Font
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
    End Sub
    Public Property WBBorder As New CBorderProperties
    Public Property WordBankColor As String
    Public Property WordBankColumns As String
    Public Property WordBankFont As String
    Public Property WordBankNumbered As String
    Public Property WordBankTextCase As String
    Public Property WordBankVisible As String
    Public Property WordBankWordOrder As String
End Class
