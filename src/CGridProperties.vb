Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CGridProperties
    Inherits CPropertiesBase
    Public Property GridColumns As String
    Public Property GridLines As New CGridLinePropertiesB
    Public Property GridRows As String
    Public Property GridShapes As String
    Public Property GridSquareSize As String
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
    End Sub
End Class
