' Keeps an ordered list of CActivity objects that can be reached by position or by a string key.
' Adding stamps each activity with its list position and, if given, its key. Key lookups and
' removals scan from the start and act on the first match. Every member passes errors to
' HandleException with this module's name instead of throwing them.
Option Explicit On
Option Strict On

Public Class CActivityCollection
    Inherits CollectionBase
    Private m_strModuleName As String = "CActivityCollection"

    Public Sub Add(ByVal Activity As CActivity)
        Try
            List.Add(Activity)
            ' Count already includes the new item, so Count - 1 is its zero-based position; the
            ' third activity added gets Index 2.
            Activity.Index = Count - 1
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Add(ByVal Activity As CActivity, ByVal strKey As String)
        Try
            List.Add(Activity)
            Activity.Key = strKey
            Activity.Index = Count - 1
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try
            ' An out-of-range index shows a message and leaves the list unchanged instead of
            ' raising an error.
            If index > Count - 1 Or index < 0 Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal strKey As String)
        Try
            ' A key of Nothing compares equal to an empty string here, so neither one removes
            ' anything.
            If strKey <> Nothing Then
                For i As Integer = 0 To Count - 1
                    If Me(i).Key = strKey Then
                        ' Only the first activity with this key is removed, and leaving straight
                        ' away keeps the loop from indexing past the shrunken list.
                        Remove(i)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CActivity
        Get
            Try
                Item = CType(List.Item(index), CActivity)
            Catch ex As Exception
                HandleException(m_strModuleName, ex)
                Exit Property
            End Try
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As CActivity
        Get
            Try
                If strKey <> Nothing Then
                    For Each Activity As CActivity In Me
                        If Activity.Key = strKey Then
                            ' The first match wins; if no key matches, the property falls through
                            ' and yields Nothing.
                            Item = Activity
                            Exit Property
                        End If
                    Next
                End If
            Catch ex As Exception
                HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
End Class
