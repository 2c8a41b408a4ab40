Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class FInstructionsEditor
    Inherits System.Windows.Forms.Form
    Public Property Instructions As String
End Class
