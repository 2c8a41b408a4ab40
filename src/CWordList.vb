' Keeps an ordered, serializable list of CWordItem objects in which each item's Index equals its
' position, and key lookups rely on that to reach the matched item. Add appends and stamps Index
' as Count - 1. Both Remove overloads only call RemoveAt, and the renumbering of later items
' happens afterwards in the OnRemoveComplete override, which CollectionBase calls after each
' removal made through List. Out-of-range positions show a message box, and caught exceptions go
' to MExceptionHandler.
Imports System.ComponentModel

<Serializable()> Public Class CWordList
    Inherits CollectionBase

    Private m_strModuleName As String = "CWordList"

    Public Sub Add(ByVal WordItem As CWordItem)
        Try
            MyBase.List.Add(WordItem)
            ' Count already counts the new item, so three Adds give indexes 0, 1 and 2.
            WordItem.Index = Me.Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Add(ByVal WordItem As CWordItem, ByVal strKey As String)
        Try
            MyBase.List.Add(WordItem)
            ' Duplicate keys are accepted; key-based Remove and Item act only on the first match
            ' in list order.
            WordItem.Key = strKey
            WordItem.Index = Me.Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try
            If index > Count - 1 Or index < 0 Then
                System.Windows.Forms.MessageBox.Show("Index not valid!")
            Else
                ' RemoveAt through List triggers OnRemoveComplete, so removing index 0 of three
                ' items leaves the remaining two with Index 0 and 1 without any loop here.
                MyBase.List.RemoveAt(index)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal strKey As String)
        Try
            Dim iIndex As Integer
            If Not strKey = Nothing Then
                For Each WordItem As CWordItem In Me
                    If WordItem.Key = strKey Then
                        iIndex = WordItem.Index
                        If iIndex > Count - 1 Or iIndex < 0 Then
                            System.Windows.Forms.MessageBox.Show("Index not valid!")
                        Else
                            ' After this removal the enumeration must stop, because the next step
                            ' over a modified list would throw InvalidOperationException.
                            MyBase.List.RemoveAt(iIndex)
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after removals made through List, but not after Clear; Clear empties the whole list, so
    ''' there is nothing left to renumber.
    ''' </summary>
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        MyBase.OnRemoveComplete(index, value)
        ' Items after the removed slot move down by one, so their Index follows their position.
        For i As Integer = index To Count - 1
            CType(InnerList.Item(i), CWordItem).Index = i
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CWordItem
        Get
            Try
                ' A bad index goes to the handler, and the property then returns Nothing if the
                ' handler returns.
                Item = CType(MyBase.List.Item(index), CWordItem)
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As CWordItem
        Get
            Try
                If Not strKey = Nothing Then
                    For Each WordItem As CWordItem In Me
                        If WordItem.Key = strKey Then
                            ' Reads the slot named by the stored Index, which is correct only
                            ' while OnRemoveComplete keeps Index equal to the item's position.
                            Item = CType(MyBase.List.Item(WordItem.Index), CWordItem)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property

End Class
