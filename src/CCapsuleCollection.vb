''' <summary>
''' Keeps CCapsule objects in a CollectionBase list. Each capsule's Index is kept equal to its
''' position, and key lookup relies on that. Add appends and stamps the new position, and both
''' Remove overloads renumber the items that shift down. Exceptions are passed to
''' MExceptionHandler.HandleException with this module name instead of being rethrown, and an
''' out-of-range index shows a message box.
''' </summary>
Public Class CCapsuleCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Passed to the exception handler to tag errors raised here.
    ''' </summary>
    Private m_strModuleName As String = "CCapsuleCollection"

    ' Sub to add CCapsules to the collection
    Public Sub Add(ByVal Capsule As CCapsule)
        Try
            List.Add(Capsule)
            ' Count already includes the new item, so adding to a list of two gives Count 3 and
            ' Index 2.
            Capsule.Index = Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Sub Add(ByVal Capsule As CCapsule, ByVal strKey As String)
        Try
            List.Add(Capsule)
            ' Duplicate keys are not rejected; lookups and removals by key act on the first match
            ' in list order.
            Capsule.Key = strKey
            Capsule.Index = Count - 1
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ' Sub to remove CCapsules from the collection (by integer-CListBoxes style)
    Public Sub Remove(ByVal index As Integer)
        Try
            If (index > Count - 1) Or (index < 0) Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
                ' RemoveAt shifts later items down one place, so they are renumbered from the
                ' removed slot. Removing index 1 from four items leaves Count 3, and the items now
                ' at 1 and 2 get Index 1 and 2; removing the last item runs no iterations.
                For intPos As Integer = index To Count - 1
                    CType(List.Item(intPos), CCapsule).Index = intPos
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
    ' Sub to remove CCapsules from the collection (by keyname)
    Public Sub Remove(ByVal strKey As String)
        Dim intIndex As Integer
        Try
            If Not (strKey = Nothing) Then
                For Each Capsule As CCapsule In Me
                    If Capsule.Key = strKey Then
                        ' The position comes from the stored Index, so this removal depends on the
                        ' renumbering done by Add and Remove.
                        intIndex = Capsule.Index
                        ' Now, make sure it is in range
                        If (intIndex > Count - 1) Or (intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                            For intPos As Integer = intIndex To Count - 1
                                CType(List.Item(intPos), CCapsule).Index = intPos
                            Next
                        End If
                        ' Leaving the loop at once is required: the list was just changed, and
                        ' continuing the For Each would make the enumerator throw.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ' Access by integer index: CCapsules(intIndex)
    Default Public ReadOnly Property Item(ByVal index As Integer) As CCapsule
        Get
            Try
                ' An out-of-range index raises an exception that is handled, and the getter then
                ' returns Nothing.
                Return CType(List.Item(index), CCapsule)
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property

    ' Access by keyname: CCapsules("keyname")
    Default Public ReadOnly Property Item(ByVal strKey As String) As CCapsule
        Get
            Try
                If Not (strKey = Nothing) Then
                    For Each Capsule As CCapsule In Me
                        If Capsule.Key() = strKey Then
                            ' Reads back through the stored Index rather than returning the loop
                            ' variable. If no key matches, or the key is Nothing, the getter
                            ' returns Nothing.
                            Return CType(List.Item(Capsule.Index), CCapsule)
                        End If
                    Next
                End If
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property

End Class
