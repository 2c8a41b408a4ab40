' Keeps an ordered list of CTable objects on top of CollectionBase and stamps each table's Index
' with its position, so that key lookups can go from a matched table straight to its slot. Add
' appends and sets Index to Count - 1. Removing by position shifts later tables down and renumbers
' them, while removing or looking up by key scans for the first table whose Key matches and then
' uses that table's Index. Invalid positions show a message box instead of throwing, and other
' exceptions go to MExceptionHandler.
Imports System.ComponentModel

Public Class CTableCollection
    Inherits CollectionBase

    Private m_strModuleName As String = "CTableCollection"

    Public Sub Add(ByVal Table As CTable)
        Try
            MyBase.List.Add(Table)
            ' Count already includes the new table, so the first table gets 0 and the third gets
            ' 2.
            Table.Index = Me.Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Add(ByVal Table As CTable, ByVal strKey As String)
        Try
            MyBase.List.Add(Table)
            ' Keys are not checked for uniqueness; key lookups find the earliest table with a
            ' match.
            Table.Key = strKey
            Table.Index = Me.Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try
            ' An out-of-range index only shows the message and leaves the list unchanged.
            If index > Count - 1 Or index < 0 Then
                System.Windows.Forms.MessageBox.Show("Index not valid!")
            Else
                MyBase.List.RemoveAt(index)
                ' Removing position 1 from four tables moves the old 2 and 3 into slots 1 and 2
                ' and sets their Index to match; removing the last table runs no iterations.
                For i As Integer = index To Count - 1
                    CType(MyBase.List.Item(i), CTable).Index = i
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal strKey As String)
        Try
            Dim iIndex As Integer
            If Not strKey = Nothing Then
                For Each Table As CTable In Me
                    If Table.Key = strKey Then
                        iIndex = Table.Index
                        If iIndex > Count - 1 Or iIndex < 0 Then
                            System.Windows.Forms.MessageBox.Show("Index not valid!")
                        Else
                            ' Goes through the integer overload so that renumbering happens; Exit
                            ' For is required because enumerating a list after it has changed
                            ' raises InvalidOperationException.
                            Remove(iIndex)
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CTable
        Get
            Try
                ' An out-of-range index raises an exception that goes to the handler, and if the
                ' handler returns, the property yields Nothing.
                Item = CType(MyBase.List.Item(index), CTable)
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As CTable
        Get
            Try
                ' A Nothing key, or a key with no match, leaves the result as Nothing.
                If Not strKey = Nothing Then
                    For Each Table As CTable In Me
                        If Table.Key = strKey Then
                            Item = CType(MyBase.List.Item(Table.Index), CTable)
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
