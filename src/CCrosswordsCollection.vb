''' <summary>
''' Keeps an ordered list of CCrossword objects, each carrying an Index that should always equal its
''' list position. Add sets that Index, and every successful removal rewrites all of them through
''' ReIndex. Key lookups scan the list and then fetch by the stored Index, so they depend on that
''' sync. Exceptions go to MExceptionHandler with this module name.
''' </summary>
Public Class CCrosswordsCollection
    Inherits CollectionBase
    Private m_strModuleName As String = "CCrosswordsCollection"

    Public Sub Add(ByVal Crossword As CCrossword)
        Try
            List.Add(Crossword)
            ' Count already includes the new item, so adding to a list of two gives Index 2.
            Crossword.Index = Count - 1
        Catch e As Exception
            MExceptionHandler.HandleException(m_strModuleName, e)
        End Try
    End Sub

    Public Sub Add(ByVal Crossword As CCrossword, ByVal strKey As String)
        Try
            List.Add(Crossword)
            ' Keys are not checked for uniqueness; lookup and removal by key act on the first
            ' match only.
            Crossword.Key = strKey
            Crossword.Index = Count - 1
        Catch e As Exception
            MExceptionHandler.HandleException(m_strModuleName, e)
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try
            ' An out-of-range index only shows a message; nothing is removed and no exception is
            ' raised.
            If (index > Count - 1 Or index < 0) Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
                ' Removing index 1 of three shifts the last item from 2 to 1, and ReIndex sets its
                ' Index to 1.
                ReIndex()
            End If
        Catch e As Exception
            MExceptionHandler.HandleException(m_strModuleName, e)
        End Try
    End Sub

    Public Sub Remove(ByVal strKey As String)
        Try
            If strKey <> Nothing Then
                For Each Crossword As CCrossword In Me
                    If Crossword.Key = strKey Then
                        Dim iIndex As Integer
                        iIndex = Crossword.Index
                        If (iIndex > Count - 1 Or iIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(iIndex)
                            ReIndex()
                        End If
                        ' Leaving at once also stops the enumeration right after the list has
                        ' changed.
                        Exit For
                    End If
                Next
            End If
        Catch e As Exception
            MExceptionHandler.HandleException(m_strModuleName, e)
        End Try
    End Sub

    Private Sub ReIndex()
        For i As Integer = 0 To Count - 1
            CType(List.Item(i), CCrossword).Index = i
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CCrossword
        Get
            Try
                ' If an exception is caught, the property returns Nothing.
                Return CType(List.Item(index), CCrossword)
            Catch e As Exception
                MExceptionHandler.HandleException(m_strModuleName, e)
            End Try
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As CCrossword
        Get
            Try
                If strKey <> Nothing Then
                    For Each Crossword As CCrossword In Me
                        If Crossword.Key = strKey Then
                            ' If no key matches, the loop ends and the property returns Nothing.
                            Item = CType(List.Item(Crossword.Index), CCrossword)
                            Exit Property
                        End If
                    Next
                End If
            Catch e As Exception
                MExceptionHandler.HandleException(m_strModuleName, e)
            End Try
        End Get
    End Property

End Class
