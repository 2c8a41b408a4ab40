' Carries a name string to event handlers, set in the constructor and still writable through Name;
' the value is stored without checks.
Namespace MyEventArgs
Public Class SelectGridItemEventArgs
    Inherits EventArgs

    Private _name As String = String.Empty

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Sub New(ByVal strName As String)
        _name = strName
    End Sub

End Class
End Namespace
