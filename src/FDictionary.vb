' Provides a lookup dialog over a word/definition table held in a string array, where column 0 is
' the lowercase key and column 1 its definition. The table comes either from a constructor
' argument or from OpenDictionary, which InitiateDictionary feeds from a pipe-delimited text file.
' A search from the button, the Enter key or an initial word on load runs FindItem, a bisection
' over the sorted keys, then gathers neighbouring entries with the same key into the grid. OK
' copies the selected cell into Definition for the caller to read after the form closes.
Option Strict On

Imports Xceed.Grid
Imports System.IO
Imports System.Text

Public Class FDictionary

	''' <summary>
	''' Assigning the array shares the caller's table rather than copying it, so anything later
	''' loaded into this form fills that same array.
	''' </summary>
	Public Sub New(ByVal dictionary As String(,))
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		m_astrDictionary = dictionary
	End Sub

	''' <summary>
	''' The word goes into the search box so that the Load handler runs the lookup straight away.
	''' </summary>
	Public Sub New(ByVal word As String, ByVal dictionary As String(,))
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		txtSearch.Text = word
		m_astrDictionary = dictionary
	End Sub

	''' <summary>
	''' Preallocated table used only when no constructor replaces it; only columns 0 and 1 are ever
	''' read or written.
	''' </summary>
	Public m_astrDictionary(65842, 2) As String
	Dim GridRow As DataRow
	Dim GridCell As Cell
	Dim GridTextBox As Xceed.Grid.Editors.GridTextBox
	Friend WithEvents GridControl As Xceed.Grid.GridControl = New Xceed.Grid.GridControl()
	Private _definition As String = String.Empty
	Public Property Definition() As String
		Get
			Return _definition
		End Get
		Set(ByVal Value As String)
			_definition = Value
		End Set
	End Property

	Private Sub FDictionary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			SetupGrid()

			If txtSearch.Text.Trim <> String.Empty Then
				GetDictionaryItem()
			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		Finally
		End Try
	End Sub

#Region " Get Dictionary Item "

	Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
		GetDictionaryItem()
	End Sub

	Public Sub GetCurrentTextBox(ByVal objGridTextBox As Xceed.Grid.Editors.GridTextBox)

		GridTextBox = objGridTextBox

	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Try
			' Only a nonempty cell replaces Definition, so OK on a blank row keeps the earlier
			' value but still closes the form.
			If CStr(GridControl.CurrentCell.Value) <> String.Empty Then
				_definition = CType(GridControl.CurrentCell.Value, String)
			End If
			Me.Close()
		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		End Try
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Results are shown in grid order: the found definition first, then same-key definitions above
	''' it nearest first, then those below it.
	''' </summary>
	Public Sub GetDictionaryItem()
		Try
			Dim nCount As Integer
			Dim nNextItem As Integer = 1
			Dim strItem As String = String.Empty
			Dim astrList(1) As String

			strItem = txtSearch.Text.Trim.ToLower

			Dim nItem As Integer = FindItem(strItem.ToLower)
			'reset grid
			GridControl.DataRows.Clear()
			' Results are written into these existing rows by index; at most 33 slots (indexes 0
			' to 32) can be filled, so 41 rows always suffice.
			For nCount = 0 To 40
				GridRow = GridControl.DataRows.AddNew
				GridRow.EndEdit()
			Next
			If nItem = -1 Then
			Else

				'**Any items that follow the search item in the database are considered to be related to the item.
				astrList(0) = m_astrDictionary(nItem, 1)
				'Collect words that preceed
				Try

					' Up to 15 entries above the match are taken while their key equals the search
					' word; the first different key ends the scan, and a negative index throws
					' into the empty Catch, which ends it too.
					For nCount = 1 To 15
						If strItem = m_astrDictionary(nItem - nCount, 0) Then
							' Growing to nNextItem + 1 leaves one trailing empty slot, which the
							' nonempty check below skips.
							ReDim Preserve astrList(nNextItem + 1)
							astrList(nNextItem) = m_astrDictionary(nItem - nCount, 1)
							nNextItem = nNextItem + 1
						Else
							Exit For
						End If
					Next
				Catch exCatch As Exception
				End Try

				'Collect words that follow
				Try

					For nCount = 1 To 15
						' Running past the end of the table throws and silently ends this scan the
						' same way.
						If strItem = m_astrDictionary(nItem + nCount, 0) Then
							ReDim Preserve astrList(nNextItem + 1)
							astrList(nNextItem) = m_astrDictionary(nItem + nCount, 1)
							nNextItem = nNextItem + 1
						Else
							Exit For
						End If
					Next
				Catch exCatch As Exception
				End Try

				'load search word and related words into grid
				For nCount = 0 To UBound(astrList)
					If astrList(nCount) <> String.Empty Then
						GridControl.DataRows(nCount).Cells(0).Value = astrList(nCount)
					End If
				Next
			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		End Try

	End Sub

	''' <summary>
	''' Returns the row whose key equals Item, or -1; the keys must ascend under ordinary string
	''' comparison for the halving to work. Each pass first tests nLow, then moves nLow up one and
	''' halves the range, e.g. nLow 0, nHigh 10: nLow becomes 1, nMiddle 1 + Int(9 / 2) = 5, and
	''' Item below key 5 makes nHigh 5, otherwise nLow 5.
	''' </summary>
	Private Function FindItem(ByVal Item As String) As Integer
		Try

			Dim nLow As Integer = 0
			Dim nHigh As Integer = 0
			Dim nMiddle As Integer = 0
			Dim bExitLoop As Boolean = False
			Dim nComparison As Long = 0
			Dim strSearchItem As String = String.Empty
			FindItem = -1

			nHigh = UBound(m_astrDictionary, 1)

			Do
				strSearchItem = m_astrDictionary(nLow, 0)
				If Item = m_astrDictionary(nLow, 0) Then
					bExitLoop = True
				End If

				If nLow = nHigh Then
					bExitLoop = True
				End If

				If Not (bExitLoop) Then
					nLow = nLow + 1
					nMiddle = CInt(nLow + Int((nHigh - nLow) / 2))
					strSearchItem = m_astrDictionary(nMiddle, 0)

					If Item < m_astrDictionary(nMiddle, 0) Then
						nHigh = nMiddle
					Else
						' With only two candidates left, jumping to the upper one lets the next
						' pass end on nLow = nHigh.
						If (nLow + 1) = nHigh Then
							nLow = nHigh
						Else
							nLow = nMiddle
						End If
					End If
				End If
			Loop Until bExitLoop

			If bExitLoop Then
				' Reaching nLow = nHigh is not itself a match, so the key is checked once more
				' before returning the index.
				If Item = m_astrDictionary(nLow, 0) Then
					FindItem = nLow
				End If
			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		End Try
	End Function

	''' <summary>
	''' Loads the text file from the application's Dictionaries folder when it exists, then builds
	''' the grid.
	''' </summary>
	Public Sub InitiateDictionary()
		Try
			Dim strFilePath As String = Application.StartupPath & "\Dictionaries\dictionary.txt"
			If File.Exists(strFilePath) Then
				OpenDictionary(strFilePath)
			End If

			SetupGrid()

		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		Finally
		End Try
	End Sub

	Private Sub SetupGrid()
		Try
			Panel3.Controls.Add(GridControl)
			GridControl.Dock = DockStyle.Fill
			GridControl.BringToFront()
			GridControl.BorderStyle = BorderStyle.None
			GridControl.BackColor = SystemColors.ControlLightLight
			GridControl.SelectionMode = SelectionMode.One
			GridControl.SelectionBackColor = SystemColors.Highlight
			GridControl.SelectionForeColor = SystemColors.HighlightText
			GridControl.Name = "GridControl"

			MUtilities.CatchFontError()
			Dim objFont As New Font(FontFamily.GenericSansSerif, CInt(9))

			Dim column0 As New Column("Definition") With {.Font = objFont}
			GridControl.Columns.Add(column0)
			' The 36 pixels of slack are kept by the Resize handler as the grid changes size.
			GridControl.Columns(0).Width = GridControl.Width - 36

			Dim template As New DataRow() With {.BackColor = Color.White, .AutoHeightMode = AutoHeightMode.Always}

			template.BackColor = Color.White
			template.WordWrap = True
			template.Font = objFont
			GridControl.DataRowTemplate = template

			Dim i As Integer
			' Blank rows give the grid a filled look before any search is run.
			For i = 0 To 50
				Dim row As DataRow = GridControl.DataRows.AddNew
				row.EndEdit()
			Next
			GridControl.TabIndex = 2
			GridControl.Focus()

		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		End Try
	End Sub

	Private Sub OpenDictionary(ByVal strFilePath As String)
		Try
			If File.Exists(strFilePath) Then
				Dim nLineCount As Integer = 0
				Dim strValue As String = "|"
				Dim srDictionary As StreamReader
				Dim aValues() As String
				Dim strLn As String = String.Empty

				Try
					' Encoding.Default is the fallback; a byte order mark in the file overrides
					' it.
					srDictionary = New StreamReader(strFilePath, System.Text.Encoding.Default, True)
				Catch ex As Exception
					MessageBox.Show("Dictionary cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					Exit Sub
				End Try


				Do
					Try
						' ReadLine returns Nothing at end of file, which ends the loop after this
						' pass.
						strLn = CStr(srDictionary.ReadLine)
						aValues = Split(strLn, strValue)
						m_astrDictionary(nLineCount, 0) = CStr(aValues(0))
						m_astrDictionary(nLineCount, 1) = CStr(aValues(1))
					Catch ex As Exception
					Finally
						' Incrementing in Finally means a failing line still uses up a row: a line
						' without "|" sets column 0 and leaves column 1 as it was, and lines
						' beyond the array's last row throw and are skipped while reading goes on.
						nLineCount += 1
					End Try
				Loop Until strLn Is Nothing
				srDictionary.Close()
			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		Finally

		End Try
	End Sub

	Private Sub GridControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridControl.Resize
		Try
			GridControl.Columns(0).Width = GridControl.Width - 36
		Catch
		End Try
	End Sub

	Private Sub txtSearch_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
		Try
			' Chr(13) is the Enter key; marking it handled stops the text box from processing it
			' further.
			If e.KeyChar = Microsoft.VisualBasic.Chr(13) Then
				GetDictionaryItem()
				e.Handled = True
			End If
		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		End Try
	End Sub

#End Region

	Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
		Try
			Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.TableOfContents, "/Using_the_Clues_Dictionary.htm")

		Catch ex As Exception
			MExceptionHandler.HandleException(Me.Name, ex)
		End Try
	End Sub

	Private Sub FDictionary_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		txtSearch.Focus()
	End Sub
End Class
