Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CPage
    Inherits CShapeBase
    Public Sub New()
    End Sub
    Public Sub New(ByVal intPageNumber As Integer)
        PageNumber = intPageNumber
    End Sub
    Public Property Footer As New CFooter
    Public Property Header As New CHeader
    Public Property PageNumber As Integer
    Public Property WorkArea As New CTable
End Class
