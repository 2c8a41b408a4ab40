Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Dialog behind ClozeTextEditor. The user clicks the words of the cloze passage that become
''' blanks; SaveCloze then writes ClozeText, ClozeAnswerText and ClozeCutWords in the form
''' CClozeActivity.ActivityLayout reads them. The string work is in the shared functions, so the
''' form only keeps the choices in step with the text box.
''' </summary>
Public Class FClozeEditor
    Private m_strModuleName As String = "FClozeEditor"

    ''' <summary>
    ''' A word is a run of letters or digits, joined across an apostrophe or hyphen ("don't",
    ''' "well-known"). Everything between words stays in the cloze text as it is.
    ''' </summary>
    Private Const WordPattern As String = "[\p{L}\p{N}]+(?:['’-][\p{L}\p{N}]+)*"
    ''' <summary>
    ''' The number and its blank are joined by a no-break space, which the activity's line
    ''' wrapping does not break at, so a number never ends a line without its blank.
    ''' </summary>
    Private Shared ReadOnly NumberSpace As String = ChrW(&HA0)

    ''' <summary>
    ''' The passage as the activity holds it, and which of its words are cut. The text box may store
    ''' line breaks differently, so the words of its own text (same count and order) give the
    ''' positions to colour.
    ''' </summary>
    Private m_strText As String = String.Empty
    Private m_colShownWords As MatchCollection
    Private m_arrCut() As Boolean
    Private m_blnLoading As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Cloze text functions"

    Friend Shared Function GetWords(ByVal strText As String) As MatchCollection
        Return Regex.Matches(strText, WordPattern)
    End Function

    ''' <summary>
    ''' Number of underscores in the blank for a word: "Auto" gives one more than the word has
    ''' letters (as the missing-words sheet does), the others a fixed 6, 9 or 12.
    ''' </summary>
    Friend Shared Function GetBlankLength(ByVal strWord As String, ByVal strLine As String) As Integer
        Select Case strLine
            Case "Standard"
                Return 6
            Case "Longer"
                Return 9
            Case "Longest"
                Return 12
            Case Else
                Return strWord.Length + 1
        End Select
    End Function

    ''' <summary>
    ''' Builds the three strings the activity reads. Each cut word becomes "(n) ____" in the cloze
    ''' text (without "(n) " when numbering is off) and "(n) word" in the answer text, so the answer
    ''' key is never wider than the sheet. ClozeCutWords lists the cut words in text order,
    ''' separated by "|". With no word cut, both texts are the passage itself.
    ''' </summary>
    Friend Shared Sub BuildCloze(ByVal strText As String, ByVal arrCut() As Boolean, ByVal strLine As String, ByVal blnNumbering As Boolean, _
                                 ByRef strClozeText As String, ByRef strAnswerText As String, ByRef strCutWords As String)
        Dim sbCloze As New StringBuilder
        Dim sbAnswer As New StringBuilder
        Dim colCutWords As New List(Of String)
        Dim intPosition As Integer = 0
        Dim intIndex As Integer = 0
        Dim strNumber As String
        For Each objWord As Match In GetWords(strText)
            If arrCut(intIndex) Then
                sbCloze.Append(strText, intPosition, objWord.Index - intPosition)
                sbAnswer.Append(strText, intPosition, objWord.Index - intPosition)
                colCutWords.Add(objWord.Value)
                strNumber = String.Empty
                If blnNumbering Then strNumber = "(" & colCutWords.Count & ")" & NumberSpace
                sbCloze.Append(strNumber).Append("_"c, GetBlankLength(objWord.Value, strLine))
                sbAnswer.Append(strNumber).Append(objWord.Value)
                intPosition = objWord.Index + objWord.Length
            End If
            intIndex += 1
        Next
        sbCloze.Append(strText, intPosition, strText.Length - intPosition)
        sbAnswer.Append(strText, intPosition, strText.Length - intPosition)
        strClozeText = sbCloze.ToString
        strAnswerText = sbAnswer.ToString
        strCutWords = String.Join("|", colCutWords.ToArray)
    End Sub

    ''' <summary>
    ''' Recovers which words a cloze text made by BuildCloze has cut, by walking the passage and
    ''' the cloze text side by side. A cloze text of another passage gives no cut words.
    ''' </summary>
    Friend Shared Function GetCutWords(ByVal strText As String, ByVal strClozeText As String) As Boolean()
        Dim colWords As MatchCollection = GetWords(strText)
        Dim arrCut(colWords.Count - 1) As Boolean
        Dim objBlank As New Regex("\G(?:\(\d+\)" & NumberSpace & ")?_+")
        Dim intText As Integer = 0
        Dim intCloze As Integer = 0
        Dim intGap As Integer
        Dim objMatch As Match
        For intIndex As Integer = 0 To colWords.Count - 1
            intGap = colWords(intIndex).Index - intText
            If String.CompareOrdinal(strText, intText, strClozeText, intCloze, intGap) <> 0 Then Return New Boolean(colWords.Count - 1) {}
            intCloze += intGap
            intText = colWords(intIndex).Index + colWords(intIndex).Length
            If String.CompareOrdinal(strClozeText, intCloze, colWords(intIndex).Value, 0, colWords(intIndex).Length) = 0 Then
                intCloze += colWords(intIndex).Length
            Else
                objMatch = objBlank.Match(strClozeText, intCloze)
                If Not objMatch.Success Then Return New Boolean(colWords.Count - 1) {}
                arrCut(intIndex) = True
                intCloze += objMatch.Length
            End If
        Next
        Return arrCut
    End Function

#End Region

#Region "Dialog"

    ''' <summary>
    ''' Shows the passage with the words of the current cloze text marked, and the options stored
    ''' in objProperties.
    ''' </summary>
    Public Sub LoadCloze(ByVal strText As String, ByVal objProperties As CClozeProperties)
        Try
            m_blnLoading = True
            m_strText = strText
            m_arrCut = GetCutWords(m_strText, objProperties.ClozeText)
            rtbText.Text = m_strText
            m_colShownWords = GetWords(rtbText.Text)
            cboIncrement.SelectedItem = objProperties.ClozeWordIncrement
            If cboIncrement.SelectedIndex < 0 Then cboIncrement.SelectedIndex = 0
            cboLine.SelectedItem = objProperties.ClozeLine
            If cboLine.SelectedIndex < 0 Then cboLine.SelectedIndex = 0
            chkNumbering.Checked = (objProperties.ClozeNumbering <> "Off")
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            m_blnLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' The cut words are coloured once the text box exists; colours set before that are lost.
    ''' </summary>
    Private Sub FClozeEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            For intIndex As Integer = 0 To m_arrCut.Length - 1
                If m_arrCut(intIndex) Then ShowWord(intIndex)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the choices into the hidden cloze properties (which fire nothing) and returns the
    ''' text the grid shows for the Cloze Editor row. The returned string is always a new one, so
    ''' the grid assigns it and that setter redraws the worksheet.
    ''' </summary>
    Public Function SaveCloze(ByVal objProperties As CClozeProperties) As String
        Dim strClozeText As String = String.Empty
        Dim strAnswerText As String = String.Empty
        Dim strCutWords As String = String.Empty
        Try
            BuildCloze(m_strText, m_arrCut, CStr(cboLine.SelectedItem), chkNumbering.Checked, strClozeText, strAnswerText, strCutWords)
            objProperties.ClozeText = strClozeText
            objProperties.ClozeAnswerText = strAnswerText
            objProperties.ClozeCutWords = strCutWords
            objProperties.ClozeWordIncrement = CStr(cboIncrement.SelectedItem)
            objProperties.ClozeLine = CStr(cboLine.SelectedItem)
            objProperties.ClozeNumbering = If(chkNumbering.Checked, "On", "Off")
            Return String.Format("{0} words cut: {1}", Array.FindAll(m_arrCut, Function(b) b).Length, strCutWords.Replace("|", ", "))
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Marks word intIndex in the text box as cut (red) or not cut (the box's own colour).
    ''' </summary>
    Private Sub ShowWord(ByVal intIndex As Integer)
        Dim intCaret As Integer = rtbText.SelectionStart
        rtbText.Select(m_colShownWords(intIndex).Index, m_colShownWords(intIndex).Length)
        ' Only the colour changes: a bold run would widen the word and reflow the text box on
        ' every click.
        If m_arrCut(intIndex) Then
            rtbText.SelectionColor = Color.Red
        Else
            rtbText.SelectionColor = rtbText.ForeColor
        End If
        ' Putting the caret back where it was keeps the text box from scrolling.
        rtbText.Select(intCaret, 0)
    End Sub

    Private Sub SetCut(ByVal intIndex As Integer, ByVal blnCut As Boolean)
        If m_arrCut(intIndex) <> blnCut Then
            m_arrCut(intIndex) = blnCut
            ShowWord(intIndex)
        End If
    End Sub

    ''' <summary>
    ''' A click toggles the word under the caret; a click between words does nothing.
    ''' </summary>
    Private Sub rtbText_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles rtbText.MouseUp
        Try
            Dim intChar As Integer = rtbText.SelectionStart
            For intIndex As Integer = 0 To m_colShownWords.Count - 1
                If intChar >= m_colShownWords(intIndex).Index AndAlso intChar <= m_colShownWords(intIndex).Index + m_colShownWords(intIndex).Length Then
                    SetCut(intIndex, Not m_arrCut(intIndex))
                    Exit For
                End If
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a number cuts every nth word (the nth, the 2nth, ...) and keeps the others; "None"
    ''' leaves the current choice as it is.
    ''' </summary>
    Private Sub cboIncrement_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboIncrement.SelectedIndexChanged
        Try
            If m_blnLoading OrElse Not IsNumeric(cboIncrement.SelectedItem) Then Exit Sub
            Dim intIncrement As Integer = CInt(cboIncrement.SelectedItem)
            For intIndex As Integer = 0 To m_arrCut.Length - 1
                SetCut(intIndex, (intIndex + 1) Mod intIncrement = 0)
            Next
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        Try
            For intIndex As Integer = 0 To m_arrCut.Length - 1
                SetCut(intIndex, False)
            Next
            m_blnLoading = True
            cboIncrement.SelectedIndex = 0
            m_blnLoading = False
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

#End Region

End Class
