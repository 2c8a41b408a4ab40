Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CMissingWordProperties
    Inherits CPropertiesBase
    Public Property MissingWords As String
    Public Property MissingWordsFont As String
    Public Property MissingWordsLetteringCase As String
    Public Property MissingWordsTextCase As String
    Public Property MissingWordsTextColor As String
    Public Property MyMissingWordsFont As Font
    Public Property MyMissingWordsTextColor As Color
End Class
