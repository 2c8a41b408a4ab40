Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CAnswerBankProperties
    Inherits CPropertiesBase
    Public Property AnswerBankColor As String
    Public Property AnswerBankColumns As String
    Public Property AnswerBankFont As String
    Public Property AnswerBankNumbered As String
    Public Property AnswerBankVisible As String
    Public Property MyAnswerBankColor As Color
    Public Property MyAnswerBankFont As Font
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
    End Sub
    Public Property WBBorder As New CBorderProperties
End Class
