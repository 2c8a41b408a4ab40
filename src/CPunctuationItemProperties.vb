Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CPunctuationItemProperties
    Inherits CPropertiesBase
    Public Property Apostrophes As String
    Public Property Colons As String
    Public Property Commas As String
    Public Property CustomRemove As String
    Public Property Exclamations As String
    Public Property Hyphens As String
    Public Property Periods As String
    Public Property Questions As String
    Public Property Quotations As String
    Public Property Semicolons As String
    Public Property Uppercase As String
End Class
