Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CFooterFieldsProperties
    Inherits CPropertiesBase
    Public Property Field1 As String
    Public Property Field2 As String
    Public Property Field3 As String
    Public Property FieldsColor As String
    Public Property FieldsFont As String
    Public Property MyFieldsColor As Color
    Public Property MyFieldsFont As Font
End Class
