Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class LoadActivitySentencesEventArgs
    Inherits EventArgs
    Public Sub New()
    End Sub
    Public Sub New(ByVal strFilePath As String)
        FilePath = strFilePath
    End Sub
    Public Property FilePath As String
End Class
