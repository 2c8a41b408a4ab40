' Defines a serializable record of three strings and a keyed, ordered collection of those records.
' Unlike the column, label and line collections, CDataCollection keeps each item's Index equal to
' its list position: Add stamps Count - 1, and Remove renumbers every item after the removed one.
' Removal and lookup by key rely on that, going straight to the stored Index of the first item
' whose Key matches.
Option Explicit On

''' <summary>
''' Inherits Index and Key from CObjectBase; the three text fields start as empty strings rather
''' than Nothing.
''' </summary>
<Serializable()> Public Class CDataItem

  Inherits CObjectBase

  Private _strItemA As String = String.Empty
  Public Property ItemA() As String
    Get
      Return _strItemA
    End Get
    Set(ByVal Value As String)
      _strItemA = Value
    End Set
  End Property

  Private _strItemB As String = String.Empty
  Public Property ItemB() As String
    Get
      Return _strItemB
    End Get
    Set(ByVal Value As String)
      _strItemB = Value
    End Set
  End Property

  Private _strItemC As String = String.Empty
  Public Property ItemC() As String
    Get
      Return _strItemC
    End Get
    Set(ByVal Value As String)
      _strItemC = Value
    End Set
  End Property

  Public Sub New()

  End Sub

End Class

Public Class CDataCollection
  Inherits CollectionBase

  Private m_strModuleName As String = "CDataCollection"

  Public Sub Add(ByVal DataItem As CDataItem)
    Try
      Me.List.Add(DataItem)
      DataItem.Index = Me.Count - 1
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Public Sub Add(ByVal DataItem As CDataItem, ByVal strKey As String)
    Try
      Me.List.Add(DataItem)
      DataItem.Key = strKey
      DataItem.Index = Me.Count - 1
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
        ' After RemoveAt, the items from the removed position onward have each slid down one
        ' place, so their Index is rewritten. For example, removing index 1 from four items turns
        ' the old indexes 2 and 3 into 1 and 2. Removing the last item leaves this loop empty.
        For i As Integer = index To Count - 1
          CType(Me.List(i), CDataItem).Index = i
        Next
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  ''' <summary>
  ''' Finds the first item with a matching key and removes it through Remove(index), which also
  ''' renumbers the items after it. The loop exits right after that removal, so the enumeration
  ''' never advances over the changed list.
  ''' </summary>
  Public Sub Remove(ByVal strKey As String)
    Try
      If strKey <> Nothing Then
        For Each objDataItem As CDataItem In Me
          If objDataItem.Key = strKey Then
            Dim index As Integer = objDataItem.Index
            If index > (Count - 1) Or index < 0 Then
              MessageBox.Show("Index not valid!")
            Else
              Remove(index)
            End If
            Exit For
          End If
        Next
      End If
    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

  Default Public ReadOnly Property Item(ByVal index As Integer) As CDataItem
    Get
      Try
        Return CType(Me.List(index), CDataItem)
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal strKey As String) As CDataItem
    Get
      Try
        If strKey <> Nothing Then
          For Each objDataItem As CDataItem In Me
            If objDataItem.Key = strKey Then
              ' Reads the item back by its stored Index, which returns the same item only while
              ' Index matches its position, as Add and Remove keep it.
              Return CType(Me.List(objDataItem.Index), CDataItem)
            End If
          Next
        End If
      Catch exc As Exception
        MExceptionHandler.HandleException(Me.m_strModuleName, exc)
      End Try
    End Get
  End Property

End Class
