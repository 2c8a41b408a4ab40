Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CMissingLetterProperties
    Inherits CPropertiesBase
    Public Property MissingLetterReplacement As String
    Public Property MissingLetters As String
    Public Property MissingLettersCustom As String
End Class
