''' <summary>
''' Keeps CCell objects in a CollectionBase list, much like the capsule collection, but with
''' different rules. Any exception is caught and silently dropped, so failed calls just do nothing
''' or return Nothing. Add stamps Index with the position, but Remove does not renumber afterwards.
''' Removal and lookup by key therefore use the list position or the matching cell itself, not the
''' stored Index.
''' </summary>
Public Class CCellCollection
    Inherits CollectionBase

    Private m_strModuleName As String = "CCellCollection"

    ' Sub to add CCells to the collection
    Public Sub Add(ByVal Cell As CCell)
        Try
            List.Add(Cell)
            ' Count already includes the new cell, so Index equals its position at the time it was
            ' added.
            Cell.Index = Count - 1
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Add(ByVal Cell As CCell, ByVal strKey As String)
        Try
            List.Add(Cell)
            Cell.Key = strKey
            Cell.Index = Count - 1
        Catch ex As Exception
        End Try
    End Sub
    ' Sub to remove CCells from the collection (by integer-CListBoxes style)
    Public Sub Remove(ByVal index As Integer)
        Try
            If (index > Count - 1) Or (index < 0) Then
                MessageBox.Show("Index not valid!")
            Else
                ' Later cells move down one place but keep their earlier Index; after removing
                ' position 0 of three, the remaining cells still carry Index 1 and 2.
                List.RemoveAt(index)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' Sub to remove CCells from the collection (by keyname)
    Public Sub Remove(ByVal strKey As String)
        Dim intIndex As Integer
        Try
            If Not (strKey = Nothing) Then
                For Each Cell As CCell In Me
                    If Cell.Key = strKey Then
                        ' The position is taken from the list itself, so removal by key works even
                        ' when Index values are stale.
                        intIndex = List.IndexOf(Cell)
                        ' Now, make sure it is in range
                        If (intIndex > Count - 1) Or (intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        ' Leaving at once avoids continuing an enumeration over a list that has
                        ' just changed.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Access by integer index: CCells(intIndex)
    Default Public ReadOnly Property Item(ByVal index As Integer) As CCell
        Get
            Try
                ' An out-of-range index is swallowed, and the getter returns Nothing.
                Return CType(List.Item(index), CCell)
            Catch ex As Exception
            End Try
        End Get
    End Property

    ' Access by keyname: CCells("keyname")
    Default Public ReadOnly Property Item(ByVal strKey As String) As CCell
        Get
            Try
                If Not (strKey = Nothing) Then
                    For Each Cell As CCell In Me
                        If Cell.Key() = strKey Then
                            ' The first cell with a matching key is returned; with no match, or a
                            ' Nothing key, the getter returns Nothing.
                            Return Cell
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End Get
    End Property

End Class
