''' <summary>
''' Keeps CLine objects in insertion order using CollectionBase, reaching the inner list through the
''' case-insensitive name list. Adding stamps the line's Index with Count - 1, and the keyed
''' overload also sets its Key. Removal never renumbers the lines after it, so a stored Index may
''' later point past the line's true position. Out-of-range removals show a message box and change
''' nothing. Keyed lookup and removal scan for the first matching line and ignore a Nothing or empty
''' key. The Item getters yield Nothing when no line matches, and also after an exception is handed
''' to MExceptionHandler with the module name.
''' </summary>
Public Class CLineCollection
  Inherits CollectionBase

  Private m_strModuleName As String = "CLineCollection"

  Public Sub Add(ByVal Line As CLine)
    Try
      Me.list.Add(Line)
      Line.Index = Me.Count - 1
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Add(ByVal Line As CLine, ByVal strKey As String)
    Try
      Me.list.Add(Line)
      Line.Key = strKey
      Line.Index = Me.Count - 1
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Remove(ByVal index As Integer)
    Try
      If index > (Count - 1) Or index < 0 Then
        MessageBox.Show("Index not valid!")
      Else
        Me.list.RemoveAt(index)
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Remove(ByVal strKey As String)
    Try
      If strKey <> Nothing Then
        For Each objLine As CLine In Me
          If objLine.Key = strKey Then
            Dim index As Integer = Me.list.IndexOf(objLine)
            If index > (Count - 1) Or index < 0 Then
              MessageBox.Show("Index not valid!")
            Else
              Me.list.RemoveAt(index)
            End If
            Exit For
          End If
        Next
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Default Public ReadOnly Property Item(ByVal index As Integer) As CLine
    Get
      Try
        Return CType(Me.list(index), CLine)
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal strKey As String) As CLine
    Get
      Try
        If strKey <> Nothing Then
          For Each objLine As CLine In Me
            If objLine.Key = strKey Then
              ' Returns the matching line itself, whatever its current list position.
              Return objLine
            End If
          Next
        End If
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

End Class
