''' <summary>
''' Defines CDecoderItem, which holds a pair of strings, and CDecoder, a collection of these items
''' addressable by position or by key. Each Add writes the item's list position into its inherited
''' Index and may also set its Key. After a removal, ReIndex rewrites Index for the items that
''' shifted, so that Index keeps matching the list position. Key lookups scan in order and use the
''' first match. Exceptions go to HandleException and are not rethrown.
''' </summary>
Public Class CDecoderItem
    Inherits CObjectBase
    Private m_strModuleName As String = "CDecoderItem"
    Private _dScript As String
    Private _dKey As String
    Public Property DScript() As String
        Get
            Return _dScript
        End Get
        Set(ByVal Value As String)
            _dScript = Value
        End Set
    End Property
    Public Property DKey() As String
        Get
            Return _dKey
        End Get
        Set(ByVal Value As String)
            _dKey = Value
        End Set
    End Property
End Class
Public Class CDecoder
    Inherits System.Collections.CollectionBase
    Private m_strModuleName As String = "CDecoder"
    Public Overloads Sub Add(ByVal DecoderItem As CDecoderItem)
        Try
            List.Add(DecoderItem)
            ' Index is set after the add, so Count - 1 is the new position: adding a third item
            ' gives it Index 2.
            DecoderItem.Index = Count - 1
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overloads Sub Add(ByVal DecoderItem As CDecoderItem, ByVal strKey As String)
        Try
            List.Add(DecoderItem)
            ' Keys are not checked for duplicates, and lookups by key only ever reach the first
            ' one.
            DecoderItem.Key = strKey
            DecoderItem.Index = Count - 1
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overloads Sub Remove(ByVal index As Integer)
        Try
            ' Valid positions run from 0 to Count - 1. With three items, only 0, 1 and 2 are
            ' accepted, and anything else only shows a message.
            If index > Count - 1 Or index < 0 Then
                System.Windows.Forms.MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
                ' Removing position 1 from four items shifts the old items 2 and 3 down, and
                ' ReIndex(1) sets their Index values to 1 and 2.
                ReIndex(index)
            End If
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub
    Public Overloads Sub Remove(ByVal strKey As String)
        Dim DecoderItem As CDecoderItem
        Dim i As Integer
        Try
            ' A Nothing key removes nothing.
            If strKey <> Nothing Then
                Dim objEnumerator As System.Collections.IEnumerator = GetEnumerator()
                While objEnumerator.MoveNext
                    DecoderItem = CType(objEnumerator.Current, CDecoderItem)
                    If DecoderItem.Key = strKey Then
                        ' The removal position comes from the stored Index, which relies on
                        ' ReIndex having kept it equal to the list position.
                        i = DecoderItem.Index
                        If i > Count - 1 Or i < 0 Then
                            System.Windows.Forms.MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(i)
                            ReIndex(i)
                        End If
                        ' Only the first item with a matching key is removed.
                        Exit While
                    End If
                End While
            End If
        Catch ex As System.Exception
            HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Private Sub ReIndex(ByVal start As Integer)
        Dim j As Integer
        ' After the last item is removed, start equals Count, so the loop does not run.
        For j = start To Count - 1
            CType(List.Item(j), CDecoderItem).Index = j
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CDecoderItem
        Get
            Try
                ' An out-of-range index is passed to HandleException, and the property then
                ' returns Nothing.
                Item = CType(List.Item(index), CDecoderItem)
            Catch ex As System.Exception
                HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CDecoderItem
        Get
            Try
                If strKey <> Nothing Then
                    Dim objEnumerator As System.Collections.IEnumerator = GetEnumerator()
                    While objEnumerator.MoveNext
                        Dim DecoderItem As CDecoderItem = CType(objEnumerator.Current, CDecoderItem)
                        If DecoderItem.Key = strKey Then
                            ' If no item has the key, the property returns Nothing.
                            Item = CType(List.Item(DecoderItem.Index), CDecoderItem)
                            Exit While
                        End If
                    End While
                End If
            Catch ex As System.Exception
                HandleException(m_strModuleName, ex)
            End Try
        End Get
    End Property
End Class
