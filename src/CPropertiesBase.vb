' Gives property objects one place to raise the events a host listens for: grid item selection,
' square size change, document refresh, document generation and the bad-word check. Each Fire
' method builds fresh event arguments and raises the matching event to whatever handlers are
' attached.
Imports ZallaLor.VocabularyWF3.MyEventArgs
Public Class CPropertiesBase
    Public LoadingProperties As Boolean = False
    Public LoadingLocalProperty As Boolean = False
    Event SelectGridItem(ByVal sender As Object, ByVal e As SelectGridItemEventArgs)
    Event ChangeSquareSize(ByVal sender As Object, ByVal e As ChangeSquareSizeEventArgs)
    Event DocumentRefresh(ByVal sender As Object, ByVal e As DocumentRefreshEventArgs)
    Event CheckBadWords(ByVal sender As Object, ByVal e As CheckBadWordsEventArgs)
    Event DocumentGenerate(ByVal sender As Object, ByVal e As DocumentGenerateEventArgs)
    ''' <summary>
    ''' Visual Basic lets only the declaring class raise its events, so these public wrappers are
    ''' how other code triggers them; with no handler attached, RaiseEvent does nothing.
    ''' </summary>
    Public Sub FireDocumentGenerate()
        RaiseEvent DocumentGenerate(Me, New DocumentGenerateEventArgs())
    End Sub
    Public Sub FireDocumentRefresh()
        RaiseEvent DocumentRefresh(Me, New DocumentRefreshEventArgs())
    End Sub
    Public Sub FireSelectGridItem(ByVal strName As String)
        RaiseEvent SelectGridItem(Me, New SelectGridItemEventArgs(strName))
    End Sub
    Public Sub FireCheckBadWords()
        RaiseEvent CheckBadWords(Me, New CheckBadWordsEventArgs)
    End Sub
    Public Sub FireChangeSquareSize(ByVal sngSize As Single)
        RaiseEvent ChangeSquareSize(Me, New ChangeSquareSizeEventArgs(sngSize))
    End Sub
End Class
''' <summary>
''' These argument types carry no data; only their distinct types tell the events apart.
''' </summary>
Public Class DocumentGenerateEventArgs
    Inherits EventArgs
End Class
Public Class DocumentRefreshEventArgs
    Inherits EventArgs
End Class
Public Class CheckBadWordsEventArgs
    Inherits EventArgs
End Class
