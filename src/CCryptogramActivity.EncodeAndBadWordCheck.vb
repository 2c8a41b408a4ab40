' Turns the plain text into the cryptogram's encoded text, then warns when encrypted forms of
' listed bad words appear in that result or in the decoder lists. EncodeText reads the MyDecoder
' entries that CreateDecoder or LoadDecoder must fill first, and writes ModifiedTextBlock.
' BadWordCheck then scans that text together with the comma-separated DecoderKey and DecoderScript
' strings, so it has to run after encoding, as both generate routines do.
Partial Public Class CCryptogramActivity
    Inherits CTextActivity

    Private Sub EncodeText()
        Try
            Dim intPointer As Integer = 0
            Dim strText As String = String.Empty
            Dim strBuffer As String = String.Empty
            Dim strLangScript As String = MStart.Workspace.AppSettings.LangScript
            Dim strKey As String = String.Empty
            Dim strScript As String = String.Empty
            Dim objDecoderItem As CDecoderItem
            Dim strWorkWith As String = String.Empty
            Dim intLoc As Integer = 0

            'Encoding Text
            strText = Me.TextBlock.Text
            ' Each character is lowercased and looked up in the language script. Example: with
            ' decoder items (a,c), (b,a) and (c,b) as (DKey, DScript), the text "Cab!" becomes
            ' "ABC!". The 'c' matches the first item's script side and emits that item's key in
            ' uppercase. The '!' is not in the script, so it is copied as is.
            For intPointer = 0 To strText.Length - 1
                strWorkWith = strText.Substring(intPointer, 1).ToLower
                intLoc = strLangScript.IndexOf(strWorkWith)
                If Not intLoc = -1 Then

                    For Each objDecoderItem In MyDecoder
                        strScript = objDecoderItem.DScript.ToLower
                        strKey = objDecoderItem.DKey.ToUpper
                        ' A script character that no decoder item carries adds nothing, so the
                        ' encoded text can be shorter than the original.
                        If strWorkWith = strScript Then
                            strBuffer += strKey
                            Exit For
                        End If
                    Next
                Else
                    ' Any character the script does not contain passes through lowercased. CR and
                    ' LF, when the script lacks them, therefore survive and still break lines when
                    ' GetTextLines lays out the encoded text.
                    strBuffer += strWorkWith
                End If
            Next

            Me.ModifiedTextBlock.Text = strBuffer


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub BadWordCheck()
        Try
            ' A "No" setting skips every check; any other value runs them all.
            If BadWordChecker.BadWordCheck = "No" Then
                Exit Sub
            End If

            Dim strBadWordCrypt As String = String.Empty
            Dim objBadWord As CWordItem
            Dim intCount As Integer = 0
            Dim strCheck As String
            Select Case True
                ' Case Is compares True with the test, so blank encoded text matches this empty
                ' branch and skips the scan.
                Case Is = ModifiedTextBlock.Text.Trim = String.Empty
                Case Else
                    strCheck = Me.ModifiedTextBlock.Text
                    For Each objBadWord In MStart.Workspace.AppSettings.BadWordList
                        If Not objBadWord.Word.Trim = String.Empty Then
                            ' Each non-blank list word is run through MUtilities.SimpleCrypt, and
                            ' the result is used as a regular expression pattern, matched without
                            ' regard to case.
                            strBadWordCrypt = MUtilities.SimpleCrypt(objBadWord.Word)
                            If System.Text.RegularExpressions.Regex.IsMatch(strCheck, strBadWordCrypt, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                intCount += 1
                            End If
                            ' strCheck is reversed after the forward test so the second test looks
                            ' for the word written backwards; one word can add up to two to the
                            ' count for each source.
                            strCheck = MUtilities.ReverseString(strCheck)

                            If System.Text.RegularExpressions.Regex.IsMatch(strCheck, strBadWordCrypt, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                intCount += 1
                            End If
                        End If
                    Next
            End Select


            'Checking Decoder For ordinary words
            Select Case True
                Case Is = Me.Decoder.DecoderKey.Trim = String.Empty
                Case Else
                    ' Commas separate the decoder entries, so they are removed to let a word match
                    ' across adjacent entries; for example, a key of "a,b,c" is scanned as "abc".
                    strCheck = Decoder.DecoderKey.Replace(",", "")
                    For Each objBadWord In MStart.Workspace.AppSettings.BadWordList
                        If Not objBadWord.Word.Trim = String.Empty Then
                            strBadWordCrypt = MUtilities.SimpleCrypt(objBadWord.Word)
                            If System.Text.RegularExpressions.Regex.IsMatch(strCheck, strBadWordCrypt, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                intCount += 1
                            End If
                            strCheck = MUtilities.ReverseString(strCheck)

                            If System.Text.RegularExpressions.Regex.IsMatch(strCheck, strBadWordCrypt, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                intCount += 1
                            End If
                        End If
                    Next
            End Select

            Select Case True
                Case Is = Me.Decoder.DecoderScript.Trim = String.Empty
                Case Else
                    ' The script list gets the same treatment as the key list: commas are removed,
                    ' then forward and reverse matches are counted.
                    strCheck = Decoder.DecoderScript.Replace(",", "")
                    For Each objBadWord In MStart.Workspace.AppSettings.BadWordList
                        If Not objBadWord.Word.Trim = String.Empty Then
                            strBadWordCrypt = MUtilities.SimpleCrypt(objBadWord.Word)
                            If System.Text.RegularExpressions.Regex.IsMatch(strCheck, strBadWordCrypt, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                intCount += 1
                            End If
                            strCheck = MUtilities.ReverseString(strCheck)

                            If System.Text.RegularExpressions.Regex.IsMatch(strCheck, strBadWordCrypt, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                intCount += 1
                            End If
                        End If
                    Next
            End Select


            Dim strMessage As String
            ' Up to six hits per word are possible, forward and reverse across three sources. The
            ' total is shown once, with singular or plural wording chosen by the count.
            If intCount > 0 Then
                If intCount = 1 Then
                    strMessage = " bad word found in activity. Generate" & vbCrLf & "again to remove the bad word. Also check that the bad" & vbCrLf & "word is not part of any of your list words either forward " & vbCrLf & "or reverse."
                Else
                    strMessage = " bad words found in activity. Generate" & vbCrLf & "again to remove the bad words. Also check that the bad" & vbCrLf & "words are not parts of any of your list words either forward " & vbCrLf & "or reverse."
                End If

                MessageBox.Show(CStr(intCount) & strMessage, MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
