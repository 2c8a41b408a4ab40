''' <summary>
''' Holds CPage objects in list order and stamps each page with its position in Index, which the
''' key-based members rely on: they find the first page whose Key matches and use its stored Index
''' to reach it in the list. Both Add overloads append and set Index to Count - 1, so pages added
''' one after another get 0, 1, 2. Removing by position rejects out-of-range values with a message
''' box, then renumbers every later page, so removing position 1 of four pages leaves Index 0, 1, 2.
''' Failures go to MExceptionHandler.HandleException with this class's module name, and a failing
''' getter then returns Nothing.
''' </summary>
Public Class CPageCollection
    Inherits CollectionBase
    Private m_strModuleName As String = "CPageCollection"
    Public Sub Add(ByVal Page As CPage)
        Try
            List.Add(Page)
            Page.Index = Me.Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Add(ByVal Page As CPage, ByVal strKey As String)
        Try
            List.Add(Page)
            Page.Key = strKey
            Page.Index = Me.Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            If index > Count - 1 Or index < 0 Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
                For i As Integer = index To Count - 1
                    CType(List.Item(i), CPage).Index = i
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Remove(ByVal strKey As String)
        Try
            If strKey <> Nothing Then
                For Each Strip As CPage In Me
                    If Strip.Key = strKey Then
                        Dim intToRemove As Integer = Strip.Index
                        If intToRemove > Count - 1 Or intToRemove < 0 Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intToRemove)
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As CPage
        Get
            Try
                Return CType(List.Item(index), CPage)
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CPage
        Get
            Try
                If strKey = Nothing Then Exit Property
                For Each Strip As CPage In Me
                    If Strip.Key = strKey Then
                        Return CType(List.Item(Strip.Index), CPage)
                    End If
                Next
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
End Class
