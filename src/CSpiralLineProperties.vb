Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CSpiralLineProperties
    Inherits CPropertiesBase
    Public Property MySpiralLineColor As Color
    Public Property SpiralLineColor As String
    Public Property SpiralLineWidth As String
End Class
