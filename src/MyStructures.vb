Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Module MyStructures
    Public Structure WizardOptions
        Public ActivityName As String
        Public DataFilePath As String
        Public WorksheetTitle As String
    End Structure
End Module
