Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CNumberProperties
    Inherits CPropertiesBase
    Public Property MyNumbersColor As Color
    Public Property MyNumbersFont As Font
    Public Property NumbersColor As String
    Public Property NumbersFont As String
End Class
