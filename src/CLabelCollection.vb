''' <summary>
''' An ordered, keyed store of CLabel objects built on CollectionBase. Each Add appends the label
''' and sets its Index to the position it landed at, and the keyed overload also sets Key. Removals
''' leave the Index of later labels unchanged, so afterwards Index need not match position. Removing
''' by position checks bounds and shows a message box instead of throwing. Lookup and removal by key
''' take the first label in list order whose Key matches, and skip a Nothing or empty key. Item
''' returns Nothing when nothing matches, and also after an exception goes to MExceptionHandler.
''' </summary>
Public Class CLabelCollection
  Inherits CollectionBase

  Private m_strModuleName As String = "CLabelCollection"

  Public Sub Add(ByVal Label As CLabel)
    Try
      Me.List.Add(Label)
      Label.Index = Me.Count - 1
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Add(ByVal Label As CLabel, ByVal strKey As String)
    Try
      Me.List.Add(Label)
      Label.Key = strKey
      Label.Index = Me.Count - 1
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
        For Each objLabel As CLabel In Me
          If objLabel.Key = strKey Then
            Dim index As Integer = Me.List.IndexOf(objLabel)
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

  Default Public ReadOnly Property Item(ByVal index As Integer) As CLabel
    Get
      Try
        Return CType(Me.List(index), CLabel)
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal strKey As String) As CLabel
    Get
      Try
        If strKey <> Nothing Then
          For Each objLabel As CLabel In Me
            If objLabel.Key = strKey Then
              Return objLabel
            End If
          Next
        End If
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

End Class
