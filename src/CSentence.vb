''' <summary>
''' Holds a sentence as its text, a separately stored modified text and a number, and keeps
''' sentences in a serializable list reachable by position or key. Text and ModifiedText both start
''' empty and Number starts at 0. Nothing here derives one value from another, so callers must set
''' each one. Adding records the position and an optional key, and removals do not renumber the
''' rest.
''' </summary>
<Serializable()> _
Public Class CSentence : Inherits CObjectBase
    Private _strText As String = String.Empty
    Private _strModifiedText As String = String.Empty
    Private _intNumber As Integer = 0
    Public Sub New()

    End Sub
    Public Property Text() As String
        Get
            Return _strText
        End Get
        Set(ByVal value As String)
            _strText = value
        End Set
    End Property
    Public Property ModifiedText() As String
        Get
            Return _strModifiedText
        End Get
        Set(ByVal value As String)
            _strModifiedText = value
        End Set
    End Property
    Public Property Number() As Integer
        Get
            Return _intNumber
        End Get
        Set(ByVal value As Integer)
            _intNumber = value
        End Set
    End Property
End Class
<Serializable()> _
Public Class CSentenceCollection : Inherits CollectionBase
    Private m_strModuleName As String = "CSentenceCollection"
    Public Sub Add(ByVal Sentence As CSentence)
        Try
            List.Add(Sentence)
            ' Index is taken from Count after the add, so the first sentence gets 0 and the second
            ' gets 1.
            Sentence.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Add(ByVal Sentence As CSentence, ByVal strKey As String)
        Try
            List.Add(Sentence)
            ' Key is assigned only after a successful add, and an earlier sentence with the same
            ' key keeps priority in keyed lookups.
            Sentence.Key = strKey
            Sentence.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' A position outside 0 to Count - 1 brings up a message and removes nothing.
            If (index > (Count - 1) Or index < 0) Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal strKey As String)
        Try
            Dim intIndex As Integer
            If strKey <> vbNullString Then
                ' An empty or Nothing key skips the loop and leaves the list as it was.
                For Each objObject As Object In Me
                    Dim Sentence As CSentence = objObject
                    If Sentence.Key = strKey Then
                        ' This uses the sentence's current place in the list, not the stored
                        ' Index, which removals do not update.
                        intIndex = List.IndexOf(Sentence)
                        If (intIndex > (Count - 1) Or intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        ' Stopping right after the removal keeps the For Each from stepping an
                        ' enumerator over a changed list, which would throw.
                        Exit For
                    End If
                Next
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    ' Indexer for CSentenceCollection collection.
    Default Public ReadOnly Property Item(ByVal index As Integer) As CSentence
        Get
            Try
                ' Errors from a bad position are reported, and Nothing is returned.
                Return CType(List.Item(index), CSentence)
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CSentence
        Get
            Try
                ' Yields the first sentence whose key matches, or Nothing.
                If strKey <> vbNullString Then
                    For Each objObject As Object In Me
                        Dim Sentence As CSentence = objObject
                        If Sentence.Key = strKey Then
                            Return Sentence
                        End If
                    Next
                End If
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
End Class
