' Keeps framework characters in list order and lets callers find or remove them by position or by
' key. Each item's Index is kept equal to its position: Add sets it from the new count, and both
' Remove overloads renumber the items after the removed position. The key lookups depend on this,
' because they read an item back through that Index. Errors are passed to HandleException with the
' module name rather than thrown.
Option Strict On
Option Explicit On 



Public Class CFrameworkCharacterCollection
    Inherits CollectionBase

    Private m_strModuleName As String = "CFrameworkCharacterCollection"

    Public Sub Add(ByVal FrameworkCharacter As CFrameworkCharacter)
        Try
            List.Add(FrameworkCharacter)
            ' After List.Add the new item sits at Count - 1, so the third item added gets Index 2.
            FrameworkCharacter.Index = Count - 1
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Add(ByVal FrameworkCharacter As CFrameworkCharacter, ByVal strKey As String)
        Try
            List.Add(FrameworkCharacter)
            FrameworkCharacter.Key = strKey
            FrameworkCharacter.Index = Count - 1
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' An out-of-range index shows a message box and leaves the list unchanged instead of
            ' raising.
            If index > Count - 1 Or index < 0 Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
                ' RemoveAt shifts later items down one place. Removing position 1 from four items
                ' moves the old items 2 and 3 to positions 1 and 2, and Reindex(1) rewrites their
                ' Index to match.
                Reindex(index)
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As CFrameworkCharacter
        Get
            Try
                Return CType(List.Item(index), CFrameworkCharacter)
            Catch ex As Exception
                HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
    Public Sub Remove(ByVal strKey As String)
        Try
            If strKey <> Nothing Then
                Dim localItem As CFrameworkCharacter
                Dim intIndex As Integer
                ' A linear search that stops at the first item whose Key matches, so with
                ' duplicate keys only the earliest one is removed.
                For Each localItem In Me
                    If localItem.Key = strKey Then
                        ' actually remove the item from the collection!
                        intIndex = localItem.Index
                        If intIndex > Count - 1 Or intIndex < 0 Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex) ' List is an ArrayList
                            Reindex(intIndex)
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Default Public ReadOnly Property Item(ByVal strKey As String) As CFrameworkCharacter
        Get
            Try
                If strKey <> Nothing Then
                    Dim localItem As CFrameworkCharacter
                    For Each localItem In Me
                        ' Reads the item back by its stored Index, which gives the matched object
                        ' only while that Index equals its position in the list.
                        If localItem.Key = strKey Then
                            Return CType(List.Item(localItem.Index), CFrameworkCharacter)
                        End If
                    Next
                End If
            Catch ex As Exception
                HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Renumbers from intStart to the end; items before intStart did not move and keep their
    ''' values.
    ''' </summary>
    Private Sub Reindex(ByVal intStart As Integer)
        Dim i As Integer
        For i = intStart To Count - 1
            CType(List.Item(i), CFrameworkCharacter).Index = i
        Next
    End Sub
End Class
