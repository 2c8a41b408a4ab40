' Carries a Single square size to event handlers, set in the constructor and still writable
' through Size afterwards.
Namespace MyEventArgs
Public Class ChangeSquareSizeEventArgs
    Inherits EventArgs

    Private _size As Single = 0S

    Public Property Size() As Single
        Get
            Return _size
        End Get
        Set(ByVal Value As Single)
            _size = Value
        End Set
    End Property

    Public Sub New(ByVal sngSize As Single)
        _size = sngSize
    End Sub

End Class
End Namespace
