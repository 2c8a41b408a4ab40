Option Strict Off

''' <summary>
''' One expandable row of an activity's property grid: its label and whether it is expanded.
''' </summary>
Public Class CPropGridItem

    Private _title As String = String.Empty
    Private _expanded As Boolean = False

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            _title = Value
        End Set
    End Property

    Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal Value As Boolean)
            _expanded = Value
        End Set
    End Property

End Class

''' <summary>
''' The grid rows in depth-first order, the order PropertyGridLayout applies them in.
''' </summary>
Public Class CPropGridItemCollection
    Inherits CollectionBase

    Public Sub Add(ByVal objItem As CPropGridItem)
        List.Add(objItem)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CPropGridItem
        Get
            Return CType(List.Item(index), CPropGridItem)
        End Get
    End Property

End Class
