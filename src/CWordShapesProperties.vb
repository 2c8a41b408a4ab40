Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CWordShapesProperties
    Inherits CPropertiesBase
    Public Property ActivityFont As String
    Public Property ActivityMaximumWords As String
    Public Property ActivityTextColor As String
    Public Property AnswerColor As String
    Public Property Columns As String
    Public Property LanguageScript As String
    Public Property LineSpacing As String
    Public Property MyActivityFont As Font
    Public Property MyActivityTextColor As Color
    Public Property MyAnswerColor As Color
    Public Property Randomized As String
End Class
