Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CHintsProperties
    Inherits CPropertiesBase
    Public Property HintColor As String
    Public Property Hints As String
    Public Property MyHintColor As Color
End Class
