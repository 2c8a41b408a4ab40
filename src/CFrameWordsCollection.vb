' Keeps CFrameWord objects in a list, with optional string keys, and finds or removes them by
' position or by key. Add stamps each item's Index with its position at that moment, and removals
' do not renumber the others, so stored Index values can go stale. Key searches are linear and
' stop at the first match, and duplicate keys are not rejected.
Option Explicit On
Public Class CFrameWordsCollection
    Inherits System.Collections.CollectionBase

    Private m_strModuleName As String = "CFrameWordsCollection"

#Region " Methods "
    Public Sub Add(ByVal Frameword As CFrameWord)
        Try
            MyBase.List.Add(Frameword)
            Frameword.Index = Me.Count - 1
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Add(ByVal Frameword As CFrameWord, ByVal strKey As String)
        Try
            MyBase.List.Add(Frameword)
            Frameword.Key = strKey
            Frameword.Index = Me.Count - 1
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try
            ' An out-of-range index shows a message box instead of throwing, and the list is left
            ' unchanged.
            If index > Count - 1 Or index < 0 Then
                System.Windows.Forms.MessageBox.Show("Index not valid!")
            Else
                MyBase.List.RemoveAt(index)
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal strKey As String)
        Try
            ' VB compares a string with Nothing as the empty string, so both Nothing and "" skip
            ' the search.
            If strKey <> Nothing Then
                For Each thisframeword As CFrameWord In Me
                    If thisframeword.Key = strKey Then
                        ' Removal uses the item's current position in the list, not the stored
                        ' Index.
                        Dim index As Integer = MyBase.List.IndexOf(thisframeword)
                        If index > Count - 1 Or index < 0 Then
                            System.Windows.Forms.MessageBox.Show("Index not valid!")
                        Else
                            MyBase.List.RemoveAt(index)
                        End If
                        ' Leaving the loop right after RemoveAt limits removal to the first match
                        ' and stops the enumerator from running on a changed list.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As CFrameWord
        Get
            Try
                ' An out-of-range index throws inside List.Item. The handler then runs and the
                ' property returns Nothing.
                Return CType(MyBase.List.Item(index), CFrameWord)
            Catch ex As Exception
                HandleException(m_strModuleName, ex)
                Exit Property
            End Try
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As CFrameWord
        Get
            Try
                ' A key with no match returns Nothing. The item is fetched again by its current
                ' position in the list.
                If strKey <> Nothing Then
                    For Each thisframeword As CFrameWord In Me
                        If thisframeword.Key = strKey Then
                            Dim index As Integer = MyBase.List.IndexOf(thisframeword)
                            Return CType(MyBase.List.Item(index), CFrameWord)
                        End If
                    Next
                End If
            Catch ex As Exception
                HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
#End Region

End Class
