Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Module MExceptionHandler
    Public Sub HandleException(ByVal strModuleName As String, ByVal ex As Exception)
    End Sub
End Module
