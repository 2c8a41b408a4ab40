''' <summary>
''' Models a row that owns a label collection, a cell collection and a picture, all created with the
''' row, and keeps rows in a list reachable by position or by key. The picture starts hidden because
''' its constructor clears Visible. Adding records each row's position and optional key, and
''' removals do not renumber the rows that remain.
''' </summary>
Public Class CRow : Inherits CShapeBase
    Private m_strModuleName As String = "CRow"
    Private _objLabels As New CLabelCollection
    Private _objCells As New CCellCollection
    Public Picture As New CPicture
    Public Property Labels() As CLabelCollection
        Get
            Return _objLabels
        End Get
        Set(ByVal value As CLabelCollection)
            _objLabels = value
        End Set
    End Property
    Public Property Cells() As CCellCollection
        Get
            Return _objCells
        End Get
        Set(ByVal value As CCellCollection)
            _objCells = value
        End Set
    End Property

End Class
Public Class CRowCollection : Inherits CollectionBase
    Private m_strModuleName As String = "CRowCollection"
    Public Sub Add(ByVal Row As CRow)
        Try
            List.Add(Row)
            ' Index equals the row's position at the time of adding, so the first row in an empty
            ' list gets 0.
            Row.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Add(ByVal Row As CRow, ByVal strKey As String)
        Try
            List.Add(Row)
            ' The key is stored only after the row is in the list. A second row with the same key
            ' is accepted, but keyed lookups find the first one.
            Row.Key = strKey
            Row.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' Out-of-range positions show a message and leave the list unchanged instead of
            ' throwing.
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
                ' A Nothing or empty key skips the loop, so nothing is removed.
                For Each objObject As Object In Me
                    Dim Row As CRow = objObject
                    If Row.Key = strKey Then
                        intIndex = List.IndexOf(Row)
                        ' The position is looked up in the list rather than read from the
                        ' stored Index.
                        If (intIndex > (Count - 1) Or intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        ' Stopping here matters because the list was just changed, and another
                        ' step of the For Each would throw.
                        Exit For
                    End If
                Next
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    ' Indexer for CRowCollection collection.
    Default Public ReadOnly Property Item(ByVal index As Integer) As CRow
        Get
            Try
                ' If the position is invalid, the error is reported and Nothing comes back.
                Return CType(List.Item(index), CRow)
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CRow
        Get
            Try
                ' An empty key, or a key that no row has, returns Nothing.
                If strKey <> vbNullString Then
                    For Each objObject As Object In Me
                        Dim Row As CRow = objObject
                        If Row.Key = strKey Then
                            ' The matching row is returned directly, whatever its stored Index.
                            Return Row
                        End If
                    Next
                End If
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
End Class
