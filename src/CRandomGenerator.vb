Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CRandomGenerator
    Public Sub RandomNumbers(ByRef intNumbers() As Integer)
    End Sub
End Class
