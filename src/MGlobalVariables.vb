Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Module MGlobalVariables
    Public [Global] As New CGlobalVariables
End Module
Public Class CGlobalVariables
    Public Property ShowAnswers As Boolean
    Public Property BlockAppSettingsSave As Boolean
    Public Property BlockWorksheetSettingsSave As Boolean
    Public Property Eval As Boolean
    Public Property OpenWithFilePath As String
    Public Property TrialDaysLeft As Integer
End Class
