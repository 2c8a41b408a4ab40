''' <summary>
''' Keeps CColumn objects in list order on top of CollectionBase. Add appends a column and stamps
''' its Index with its position at that moment (Count - 1), and the keyed overload also sets Key.
''' Removal does not renumber later columns, so after a removal a column's Index can run ahead of
''' its real position. An out-of-range index shows a message box instead of throwing. Key lookup and
''' key removal scan in order, act on the first match only, and do nothing for a Nothing or empty
''' key. The Item getters return Nothing when no column matches, and also after an exception has
''' been passed to MExceptionHandler with the module name.
''' </summary>
Public Class CColumnCollection
  Inherits CollectionBase

  Private m_strModuleName As String = "CColumnCollection"

  Public Sub Add(ByVal Column As CColumn)
    Try
      Me.List.Add(Column)
      Column.Index = Me.Count - 1
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Add(ByVal Column As CColumn, ByVal strKey As String)
    Try
      Me.List.Add(Column)
      Column.Key = strKey
      Column.Index = Me.Count - 1
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Remove(ByVal index As Integer)
    Try
      If index > (Count - 1) Or index < 0 Then
        MessageBox.Show("Index not valid!")
      Else
        Me.List.RemoveAt(index)
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Remove(ByVal strKey As String)
    Try
      If strKey <> Nothing Then
        For Each objColumn As CColumn In Me
          If objColumn.Key = strKey Then
            Dim index As Integer = Me.List.IndexOf(objColumn)
            If index > (Count - 1) Or index < 0 Then
              MessageBox.Show("Index not valid!")
            Else
              Me.List.RemoveAt(index)
            End If
            Exit For
          End If
        Next
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Default Public ReadOnly Property Item(ByVal index As Integer) As CColumn
    Get
      Try
        Return CType(Me.List(index), CColumn)
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal strKey As String) As CColumn
    Get
      Try
        If strKey <> Nothing Then
          For Each objColumn As CColumn In Me
            If objColumn.Key = strKey Then
              Return objColumn
            End If
          Next
        End If
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

End Class
