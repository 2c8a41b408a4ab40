' Keeps CCharacter objects in insertion order and finds or removes them by position or by string
' key. Add stamps each item with its position when added, and the keyed overload also sets Key;
' removals never renumber the items that remain. Errors go to MExceptionHandler.HandleException
' instead of propagating.
Imports System.Collections
Imports System.Windows.Forms

Public Class CCharacterCollection
	Inherits CollectionBase

       Private m_strModuleName As String = "CCharacterCollection"

       Public Sub Add(ByVal Character As CCharacter)
		Try
			List.Add(Character)
			' Count already includes the new item, so the first item added gets Index 0 and the
			' third gets 2.
			Character.Index = Me.Count - 1
		Catch ex As Exception
			MExceptionHandler.HandleException(m_strModuleName, ex)
		End Try
	End Sub

	Public Sub Add(ByVal Character As CCharacter, ByVal strKey As String)
		Try
			List.Add(Character)
			Character.Key = strKey
			Character.Index = Me.Count - 1
		Catch ex As Exception
			MExceptionHandler.HandleException(m_strModuleName, ex)
		End Try
	End Sub

	Public Sub Remove(ByVal index As Integer)
		Try

			' With 3 items, both 3 and -1 land here and show a message box instead of throwing.
			If index > Count - 1 Or index < 0 Then
				MessageBox.Show("Index not valid!")
			Else
				List.RemoveAt(index)
			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(m_strModuleName, ex)
		End Try

	End Sub 'Remove

	Public Sub Remove(ByVal strKey As String)

		Dim intIndex As Integer
           Dim Character As CCharacter

		Try
			If strKey <> Nothing Then

				' Scans in list order and stops at the first match, so with duplicate keys only
				' the earliest item is removed.
				For Each Character In Me
					If Character.Key = strKey Then
						' Removes by the item's current position in the list, not by the
						' stored Index, which may be out of date after earlier removals.
						intIndex = List.IndexOf(Character)
						If intIndex > Me.Count - 1 Or intIndex < 0 Then
							System.Windows.Forms.MessageBox.Show("Index not valid!")
						Else
							List.RemoveAt(intIndex)
						End If
						Exit For
					End If

				Next

			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(m_strModuleName, ex)
		End Try

	End Sub 'Remove 

	Default Public ReadOnly Property Item(ByVal index As Integer) As CCharacter
		Get
               Try
    			Return CType(List(index), CCharacter)
	    	Catch ex As Exception
		    	' After a handled failure the getter ends without a Return and yields Nothing.
		    	MExceptionHandler.HandleException(m_strModuleName, ex)
			End Try
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal strKey As String) As CCharacter
		Get
			Dim Character As CCharacter
			Try
				' Yields Nothing when the key is Nothing or no item matches.
				If strKey <> Nothing Then

					For Each Character In Me
						If Character.Key = strKey Then
							Return Character
						End If
					Next
				End If
			Catch ex As Exception
				MExceptionHandler.HandleException(m_strModuleName, ex)
			End Try
		End Get
	End Property

End Class 'CCharacterCollection
