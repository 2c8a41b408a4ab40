''' <summary>
''' Holds a serializable width and height pair: setters store any integer as given, but getters
''' report a negative stored value as 0, so setting Width to -5 and reading it back gives 0.
''' </summary>
<Serializable()> Public Class CSize

    Private _intWidth As Integer = 0
    Public Property Width() As Integer
        Get
            If Me._intWidth < 0 Then
                Width = 0
            Else
                Width = Me._intWidth
            End If
        End Get
        Set(ByVal Value As Integer)
            Me._intWidth = Value
        End Set
    End Property

    Private _intHeight As Integer = 0
    Public Property Height() As Integer
        Get
            If Me._intHeight < 0 Then
                Height = 0
            Else
                Height = Me._intHeight
            End If
        End Get
        Set(ByVal Value As Integer)
            Me._intHeight = Value
        End Set
    End Property

End Class
