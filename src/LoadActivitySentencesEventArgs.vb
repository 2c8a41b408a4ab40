Option Strict Off

''' <summary>
''' Event data carrying the full path of the sentence collection chosen in the side panel.
''' </summary>
Public Class LoadActivitySentencesEventArgs
    Inherits EventArgs

    Private _filePath As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal strFilePath As String)
        _filePath = strFilePath
    End Sub

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            _filePath = Value
        End Set
    End Property

End Class
