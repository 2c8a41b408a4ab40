Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CCluesHeadingsProperties
    Inherits CPropertiesBase
    Public Property CluesHeadingAcross As String
    Public Property CluesHeadingColor As String
    Public Property CluesHeadingDown As String
    Public Property CluesHeadingFont As String
    Public Property MyCluesHeadingColor As Color
    Public Property MyCluesHeadingFont As Font
End Class
