' Stores pairs of a word to replace and its replacement, and a typed list of such pairs that can
' be added to, removed from and looked up by position or by key. Adding stamps each item's Index
' with its position, and the keyed overload also sets Key; removal leaves the stored Index of the
' remaining items unchanged. Errors in each member go to MExceptionHandler.HandleException with
' the module name rather than being thrown.
Option Explicit On 

Public Class CChangeAll
	Inherits CObjectBase
	Private _strBadWord As String = String.Empty
	Private _strNewWord As String = String.Empty

	Public Property BadWord() As String
		Get
			Return _strBadWord
		End Get
		Set(ByVal Value As String)
			_strBadWord = Value
		End Set
	End Property

	Public Property NewWord() As String
		Get
			Return _strNewWord
		End Get
		Set(ByVal Value As String)
			_strNewWord = Value
		End Set
	End Property
End Class

Public Class CChangeAllCollection
	Inherits System.Collections.CollectionBase

	Private m_strModuleName As String = "CChangeAllCollection"

	Public Sub Add(ByVal ChangeAll As CChangeAll)
		' Purpose: Add new ChangeAll to collection

		Try
			List.Add(ChangeAll)
			' Count already includes the new item, so Index is its zero-based position: the third
			' item added gets 2.
			ChangeAll.Index = Me.Count - 1

		Catch exc As Exception
			MExceptionHandler.HandleException(m_strModuleName, exc)
		End Try
	End Sub

	Public Sub Add(ByVal ChangeAll As CChangeAll, ByVal strKey As String)
		' Purpose: Add new ChangeAll to collection

		Try
			List.Add(ChangeAll)
			ChangeAll.Key = strKey
			ChangeAll.Index = Me.Count - 1

		Catch exc As Exception
			MExceptionHandler.HandleException(m_strModuleName, exc)
		End Try
	End Sub

#Region "Removes"

	Public Sub Remove(ByVal index As Integer)
		' Purpose: Remove ChangeAll from collection

		Try
			' An out-of-range index shows a message and removes nothing; with three items, 3 or -1
			' is refused.
			If index > Count - 1 Or index < 0 Then
				System.Windows.Forms.MessageBox.Show("Index not valid!")
			Else
				List.RemoveAt(index)
			End If


		Catch exc As Exception
			MExceptionHandler.HandleException(m_strModuleName, exc)
		End Try
	End Sub

	Public Sub Remove(ByVal strKey As String)
		' Purpose: Remove ChangeAll from collection

		Try
			' An empty or Nothing key removes nothing, and only the first item with that key is
			' removed.
			If Not (strKey = vbNullString) Then
				For Each child As CChangeAll In Me
					If child.Key = strKey Then
						Dim intIndex As Integer = List.IndexOf(child)
						If intIndex > Count - 1 Or intIndex < 0 Then
							System.Windows.Forms.MessageBox.Show("Index not valid!")
						Else
							List.RemoveAt(intIndex)
						End If

						' Leaving the loop right after RemoveAt stops enumeration over the list
						' that was just changed.
						Exit For
					End If
				Next
			End If

		Catch exc As Exception
			MExceptionHandler.HandleException(m_strModuleName, exc)
		End Try
	End Sub

#End Region

	Default Public ReadOnly Property Item(ByVal index As Integer) As CChangeAll
		Get
			Try
				Item = CType(List.Item(index), CChangeAll)

			Catch exc As Exception
				MExceptionHandler.HandleException(m_strModuleName, exc)
				' After a failed lookup the property returns Nothing.
				Exit Property
			End Try
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal strKey As String) As CChangeAll
		Get
			Try
				' Returns the first item whose Key matches, or Nothing when none matches or the
				' key is empty.
				If Not (strKey = vbNullString) Then
					For Each child As CChangeAll In Me
						If child.Key = strKey Then
							Item = child
							Exit For
						End If
					Next
				End If

			Catch exc As Exception
				MExceptionHandler.HandleException(m_strModuleName, exc)
			End Try
		End Get
	End Property

End Class
