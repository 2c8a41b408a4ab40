' Carries a URL string to event handlers, set in the constructor and still writable through the
' URL property afterwards.
Namespace MyEventArgs
Public Class OpenBrowswerEventArgs
    Inherits EventArgs

    Private _url As String = String.Empty

    Public Property URL() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property

    Public Sub New(ByVal strURL As String)
        _url = strURL
    End Sub

End Class
End Namespace
