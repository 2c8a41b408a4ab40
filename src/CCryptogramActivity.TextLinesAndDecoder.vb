' Wraps text into measured lines and builds the substitution cipher. GetTextLines splits text at
' line breaks and at word boundaries so each line stays under a width in a given font;
' ActivityLayout uses it for both the plain and the encoded text. CreateDecoder pairs each script
' letter with a randomly chosen one, fills MyDecoder, and stores both sides as comma-joined
' strings in Decoder. LoadDecoder later rebuilds MyDecoder from those strings, so a saved puzzle
' keeps its cipher.
Partial Public Class CCryptogramActivity
    Inherits CTextActivity

    Private Function GetTextLines(ByVal strText As String, ByVal sngWidth As Single, ByVal objFont As System.Drawing.Font) As String()
        'Takes text and font, height, width and returns an array of lines of text
        Try
            Dim strReturnString() As String
            ' When a character is tested, intStartPoint is one more than the current line's
            ' length, so intStartPoint - 1 is the index that character takes in strCurrentLine.
            Dim intStartPoint As Integer = 1
            Dim intLineCounter As Integer = 0
            Dim strCharacter As String = String.Empty
            Dim strCurrentLine As String = String.Empty
            Dim intLineLocation As Integer = 0
            Dim sngLineWidth As Single = 0
            Dim intCounter As Integer = 0
            Dim intStringLength As Integer = 0
            Dim intCounter2 As Integer = 0
            ' intLastBreak stays 0, so every saved line is taken from the start of strCurrentLine.
            Dim intLastBreak As Integer = 0
            Dim intPointer As Integer = 0

            Dim objTempTextbox As New TextBox
            Dim strLine As String = String.Empty
            Dim objGraphics As System.Drawing.Graphics
            Dim objSizeF As System.Drawing.SizeF

            objGraphics = objTempTextbox.CreateGraphics

            'Getting words
            intStringLength = strText.Length - 1
            While intPointer <= intStringLength
                strCharacter = strText.Substring(intPointer, 1)

                ' CR ends a line, and the LF after it only resets state, so each CR LF pair yields
                ' one line. A blank line is kept as an empty string.
                If strCharacter = vbCr Then
                    'Saving line
                    intLineLocation = intStartPoint - 1

                    Try
                        If (intLineLocation - intLastBreak) > 0 Then
                            strLine = strCurrentLine.Substring(intLastBreak, intLineLocation)
                        Else
                            strLine = String.Empty
                        End If


                        intLineCounter += 1
                        ' ReDim Preserve to intLineCounter grows the array to one slot past the
                        ' newest line, leaving an unfilled last slot that callers treat as the
                        ' end.
                        ReDim Preserve strReturnString(intLineCounter)
                        strReturnString(intLineCounter - 1) = strLine
                    Catch ex As Exception

                    End Try

                    strCurrentLine = String.Empty
                    sngLineWidth = 0
                    ' Setting 0 here, plus the increment at the loop bottom, gives 1 for the next
                    ' line's first character.
                    intStartPoint = 0

                ElseIf strCharacter = vbLf Then
                    strCurrentLine = String.Empty
                    sngLineWidth = 0
                    intStartPoint = 0

                ElseIf strCharacter = vbTab Then
                    ' A tab becomes ten spaces; adding 9 plus the loop increment keeps
                    ' intStartPoint in step with the ten new characters.
                    strCurrentLine += "          "
                    intStartPoint += 9
                Else

                    'Adding character
                    strCurrentLine += strText.Substring(intPointer, 1)

                    ' The line is measured after each character, so wrapping happens at the first
                    ' character that makes it reach the width.
                    objSizeF = objGraphics.MeasureString(strCurrentLine, objFont)
                    sngLineWidth = objSizeF.Width

                    If sngLineWidth >= sngWidth Then
                        intCounter2 = 0
                        ' Scans back from the new character for a space. For example, with "the
                        ' cat" where the final t overflows, the scan looks at 4 characters and
                        ' stops at index 3, so intCounter is 3 and intCounter2 is 4.
                        For intCounter = intStartPoint - 1 To 0 Step -1
                            intCounter2 += 1
                            If strCurrentLine.Substring(intCounter, 1) = " " Then
                                Exit For
                            End If
                        Next
                        ' When no space is found, the line is cut just before the overflowing
                        ' character; "abcdefgh" overflowing at h saves "abcdefg". A lone character
                        ' too wide for the line is kept on its own line through the Max with 1.
                        If intCounter < 0 Then
                            intCounter = Math.Max(intStartPoint - 1, 1)
                            intCounter2 = intStartPoint - intCounter + 1
                        End If
                        intLineLocation = intCounter

                        'Adding the line to array strreturnstrings
                        intLineCounter += 1
                        ReDim Preserve strReturnString(intLineCounter)
                        ' Saves the text before the break point, "the" in the example. The pointer
                        ' is then rewound by intCounter2 - 1, so the loop bottom's increment
                        ' resumes at "cat", or at the overflowing character when no space was
                        ' found.
                        strReturnString(intLineCounter - 1) = strCurrentLine.Substring(intLastBreak, intLineLocation)

                        'resetting crap AFTER adding to array
                        intPointer = intPointer - (intCounter2 - 1)

                        strCurrentLine = String.Empty
                        sngLineWidth = 0
                        intStartPoint = 0
                    End If
                End If

                ' The last character flushes whatever remains of the current line into the array.
                If intPointer = intStringLength Then
                    intLineCounter += 1
                    ReDim Preserve strReturnString(intLineCounter)
                    strReturnString(intLineCounter - 1) = strCurrentLine.Substring(intLastBreak)
                End If

                intStartPoint += 1
                intPointer += 1
            End While

            'Returning strings
            GetTextLines = strReturnString
            objGraphics.Dispose()
            objTempTextbox.Dispose()


        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)

        End Try
    End Function

    Private Sub CreateDecoder()
        'sets substitution specifics
        Try
            Dim intPointer As Integer = 0
            Dim strLangScript As String = MStart.Workspace.AppSettings.LangScript
            Dim strScriptAsKey As String = String.Empty
            Dim objDecoderItem As CDecoderItem
            ' Cleared so that each call replaces the previous mapping.
            MyDecoder.Clear()


            ' ...but we need to generate a new set of random numbers each time
            ' so each time this code is executed we generate the line below to 
            ' create a new array of random number and then randomize it in the 
            ' line after that ...
            Dim objRandomGenerator As New CRandomGenerator
            Dim arrintRandomNumbers() As Integer

            'Randomizing letter locations

            ReDim arrintRandomNumbers(strLangScript.Length - 1)
            ' CRandomGenerator fills one random index per script character.
            objRandomGenerator.RandomNumbers(arrintRandomNumbers)

            'code to add key to list after scripting
            For intPointer = 0 To strLangScript.Length - 1
                objDecoderItem = New CDecoderItem
                objDecoderItem.DKey = strLangScript.Substring(intPointer, 1)
                ' Each script character becomes a key, and its script side is the character at the
                ' random index; script "abc" with indices 2, 0, 1 gives the pairs a-c, b-a and
                ' c-b.
                objDecoderItem.DScript = strLangScript.Substring(arrintRandomNumbers(intPointer), 1)

                MyDecoder.Add(objDecoderItem)
            Next

            'code to create key and script
            For intPointer = 0 To MyDecoder.Count - 1
                If intPointer = 0 Then
                    strScriptAsKey = MyDecoder.Item(intPointer).DKey
                    ' strLangScript is reused here to build the comma-joined script list; the
                    ' example gives DecoderKey "a,b,c" and DecoderScript "c,a,b".
                    strLangScript = MyDecoder.Item(intPointer).DScript
                Else
                    strScriptAsKey = strScriptAsKey & "," & MyDecoder.Item(intPointer).DKey
                    strLangScript = strLangScript & "," & MyDecoder.Item(intPointer).DScript
                End If
            Next

            ' AddDecoder splits these strings into cells, BadWordCheck scans them, and the
            ' settings file saves them.
            Decoder.DecoderKey = strScriptAsKey
            Decoder.DecoderScript = strLangScript
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Private Sub LoadDecoder()
        'sets substitution specifics
        Try
            Dim intPointer As Integer = 0
            Dim strLangScript As String = MStart.Workspace.AppSettings.LangScript
            Dim strScriptAsKey As String = String.Empty
            Dim objDecoderItem As CDecoderItem

            'Loading preservedecoder
            strScriptAsKey = Me.Decoder.DecoderKey
            strLangScript = Me.Decoder.DecoderScript

            ' Pairs the characters at the same index of the two saved strings, commas included.
            ' With both lists joined the same way, letters pair with letters and commas with
            ' commas.
            For intPointer = 0 To strLangScript.Length - 1
                objDecoderItem = New CDecoderItem
                objDecoderItem.DKey = strScriptAsKey.Substring(intPointer, 1)
                objDecoderItem.DScript = strLangScript.Substring(intPointer, 1)

                MyDecoder.Add(objDecoderItem)
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


End Class
