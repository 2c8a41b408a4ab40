Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CPropGridItem
    Public Property Expanded As Boolean
    Public Property Title As String
End Class
Public Class CPropGridItemCollection
    Inherits CollectionBase
    Public Sub Add(ByVal objItem As CPropGridItem)
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As CPropGridItem
        Get
            Return Nothing
        End Get
    End Property
End Class
