Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' The text, sentence and miscellaneous worksheets (Cloze, Cryptogram, Punctuation, Missing Words,
''' Scrambled Sentences, Letter Patterns) made as a user makes them in the running program (see
''' ProgramFixture): from the wizard or the Worksheets tree, a data file picked in the side panel,
''' options changed in the grid. The checks read the page model the worksheet draws.
''' </summary>
<Collection("Program")>
Public Class WorksheetKindsCTests

    ''' <summary>
    ''' The running program, handed in by the test framework through the constructor. All the tests
    ''' here drive this one instance, so its open worksheets, messages and settings carry over from
    ''' one test to the next unless a test puts them back.
    ''' </summary>
    Private ReadOnly m_program As ProgramFixture

    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
        ' The framework makes a new instance of this class for each test, so this runs before
        ' every test. Taking the errors here drops any left by earlier tests, so each test's
        ' closing Assert.Empty(m_program.TakeErrors()) sees only its own.
        m_program.TakeErrors()
    End Sub

    Private Shared ReadOnly Property Workspace As FWorkspace
        Get
            ' Some tests read this on the test thread and others inside m_program.Ui; it always
            ' returns the same workspace form that the program's tree, tabs and settings hang
            ' from.
            Return MStart.Workspace
        End Get
    End Property

    Private Function Activity(Of T As CActivity)() As T
        ' The active worksheet is read on the UI thread. CType then throws if it is of another
        ' kind than T, which also checks that the last step opened the expected kind.
        Return m_program.Ui(Function() CType(Workspace.ActiveActivity, T))
    End Function

    ''' <summary>Double-clicks the kind in the Worksheets tree.</summary>
    Private Sub OpenFromTree(ByVal strKind As String)
        m_program.Ui(Sub()
                         Dim objTree As TreeView = Workspace.trviewActivities
                         ' Only the second level of the tree is searched, for a node whose text
                         ' equals strKind exactly; First throws if no kind has that name.
                         objTree.SelectedNode = objTree.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = strKind)
                         ' The handler is called with EventArgs.Empty, which carries no mouse
                         ' position, so it can only go by the SelectedNode set just above. The
                         ' handler is private, hence the call through reflection.
                         CallPrivate(Workspace, "trviewActivities_DoubleClick", objTree, EventArgs.Empty)
                     End Sub)
    End Sub

    ''' <summary>Picks the data file whose name starts with strName in the worksheet's side panel.</summary>
    Private Sub PickDataFile(ByVal strName As String)
        m_program.Ui(Sub()
                         ' GetDisplay is held as Object, so RefreshFiles and SelectDataFile are
                         ' bound late and are looked up by name at run time.
                         Dim objDisplay As Object = Workspace.ActiveActivity.GetDisplay
                         ' The list is read again from disk first, so files a test has just
                         ' written into the data folders are there to be picked.
                         objDisplay.RefreshFiles()
                         objDisplay.SelectDataFile(strName)
                     End Sub)
    End Sub

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strMethod As String, ByVal ParamArray arrArguments() As Object) As Object
        ' The name must match a non-public instance method found on the object's runtime type; if
        ' none matches, GetMethod returns Nothing and the Invoke line fails. The handler's own
        ' return value is passed back, or Nothing for a Sub.
        Return obj.GetType.GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(obj, arrArguments)
    End Function

    ''' <summary>
    ''' Tools > Worksheet Wizard: the kind, then the file (strFile) or the sentences typed into the
    ''' grid (astrSentences), then the title and Finish.
    ''' </summary>
    Private Sub RunWizard(ByVal strKind As String, ByVal strTitle As String, ByVal strFile As String, Optional ByVal astrSentences() As String = Nothing)
        ' The callback fills the steps between picking the kind and giving the title. Sentences
        ' take the lead when both strFile and astrSentences are given; with neither, it presses
        ' nothing.
        m_program.RunWizard(strKind, strTitle, Sub(objWizard)
                                                   If astrSentences IsNot Nothing Then
                                                       objWizard.optCreateSentence.Checked = True
                                                       ProgramFixture.Press(objWizard, "Next >")
                                                       ' The collection is named after the worksheet title,
                                                       ' and the wizard saves it under that name, which is
                                                       ' how the Missing Words test finds its .vsc file.
                                                       objWizard.txtSentenceCollectionName.Text = strTitle
                                                       For Each strSentence As String In astrSentences
                                                           ' Each sentence goes into a new row's first cell, in
                                                           ' the order given.
                                                           objWizard.grdSentenceCreate.DataRows.AddNew().Cells(0).Value = strSentence
                                                       Next
                                                       ProgramFixture.Press(objWizard, "Next >")
                                                   ElseIf strFile IsNot Nothing Then
                                                       objWizard.optSelectText.Checked = True
                                                       ProgramFixture.Press(objWizard, "Next >")
                                                       ' FindString matches the first entry that begins
                                                       ' with strFile, ignoring case. If none does it
                                                       ' returns -1, which clears the selection.
                                                       objWizard.lstTextSelections.SelectedIndex = objWizard.lstTextSelections.FindString(strFile)
                                                       ProgramFixture.Press(objWizard, "Next >")
                                                   End If
                                               End Sub)
    End Sub

    ''' <summary>Selects the option row of the group in the grid and presses its ellipsis button.</summary>
    Private Sub PressEllipsis(ByVal strGroup As String, ByVal strOption As String)
        m_program.Ui(Sub()
                         Dim objGrid As PropertyGrid = Workspace.ActiveActivity.GetPropertyGrid
                         Dim objItem As GridItem = objGrid.SelectedGridItem
                         ' The walk climbs from whatever row happens to be selected up to the
                         ' root, so the group lookup below works from any starting row.
                         Do While objItem.Parent IsNot Nothing
                             objItem = objItem.Parent
                         Loop
                         ' The row must be the selected one for the grid to show its ellipsis
                         ' button; the next line then clicks the first visible Button among the
                         ' grid's controls.
                         objItem.GridItems(strGroup).GridItems(strOption).Select()
                         ' Callers set up m_program.Drive for the editor form before calling this,
                         ' because this click is what opens the editor.
                         ProgramFixture.AllControls(objGrid).OfType(Of Button).First(Function(b) b.Visible).PerformClick()
                     End Sub)
    End Sub

    Private Function PageHash() As String
        Return m_program.Ui(Function()
                                ' The page image is that of the PictureBox named picPage inside
                                ' the worksheet's display; First throws if there is none.
                                Dim objPicture As PictureBox = ProgramFixture.AllControls(Workspace.ActiveActivity.GetDisplay).OfType(Of PictureBox).First(Function(p) p.Name = "picPage")
                                Using objStream As New MemoryStream
                                    ' BMP is written without loss, so any changed pixel changes
                                    ' the bytes, and with them the MD5 below.
                                    objPicture.Image.Save(objStream, Imaging.ImageFormat.Bmp)
                                    ' The Base64 of the MD5 gives a short string that stands for
                                    ' the whole rendered page, and two pages are compared through
                                    ' it.
                                    Return Convert.ToBase64String(Security.Cryptography.MD5.Create.ComputeHash(objStream.ToArray))
                                End Using
                            End Function)
    End Function

    ''' <summary>View > Show Answers changes the page, and pressing it again gives the sheet back.</summary>
    Private Sub AssertAnswersShowAndHide()
        Dim strSheet As String = PageHash()
        m_program.Click("btnShowAnswers")
        Dim strKey As String = PageHash()
        ' The second click comes before any assertion, so the page is back to the sheet even when
        ' the NotEqual check fails.
        m_program.Click("btnShowAnswers")
        Assert.NotEqual(strSheet, strKey)
        Assert.Equal(strSheet, PageHash())
    End Sub

    Private Shared Function Words(ByVal strText As String) As String
        ' Only spaces, CR and LF split words, and runs of them collapse to one space. For example
        ' "a  b\r\nc" gives "a b c", so file text and laid-out lines compare word for word however
        ' they wrap. A no-break space or a tab stays inside its word.
        Return String.Join(" ", strText.Split({" "c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    Private Shared Function PageText(ByVal colPages As CTextPageCollection) As String
        ' The lines of every page are taken in order and joined, then normalised by Words.
        Return Words(String.Join(" ", colPages.Cast(Of CTextPage).SelectMany(Function(p) p.TextLines.Cast(Of CTextLine)).Select(Function(l) l.Text)))
    End Function

    Private Shared Function DataFile(ByVal strFolder As String, ByVal strStart As String) As String
        ' The first file whose name starts with strStart is used (case-sensitive). The order of
        ' GetFiles is not fixed, so prefixes should match one file only.
        Return Directory.GetFiles(strFolder).First(Function(f) Path.GetFileName(f).StartsWith(strStart))
    End Function

    <Fact>
    Public Sub ClozePassageFromTheSidePanelGetsTheBlanksChosenInTheClozeEditor()
        OpenFromTree("Cloze")
        ' A cloze just made from the tree has no text until a data file is picked.
        Assert.Empty(Activity(Of CClozeActivity).ModifiedTextPages)
        PickDataFile("How Bees")
        Dim objCloze As CClozeActivity = Activity(Of CClozeActivity)()
        Dim strText As String = File.ReadAllText(DataFile(Workspace.AppSettings.TextFilesFolder, "How Bees"))
        ' Before the Cloze Editor runs, the sheet holds the whole passage with no blanks.
        Assert.Equal(Words(strText), PageText(objCloze.ModifiedTextPages))

        ' The editor form is set up before PressEllipsis opens it: the increment is set to 10,
        ' then OK.
        m_program.Drive("FClozeEditor", Sub(frm)
                                            CType(frm, FClozeEditor).cboIncrement.SelectedItem = "10"
                                            CType(frm, FClozeEditor).btnOK.PerformClick()
                                        End Sub)
        PressEllipsis("General", "Cloze Editor")
        ' Every tenth word is a numbered blank on the sheet and the numbered word in the key, and
        ' the cut words make up the word bank.
        Dim astrCut() As String = objCloze.General.ClozeCutWords.Split("|"c)
        ' The editor's own word split is used for the count. For example a 95-word passage gives
        ' 95 \ 10 = 9 cut words, stored joined by "|".
        Assert.Equal(FClozeEditor.GetWords(strText).Count \ 10, astrCut.Length)
        ' Blank 1 on the sheet is "(1)", one non-word character, then at least two underscores.
        Assert.Matches("\(1\)\W_{2,}", PageText(objCloze.ModifiedTextPages))
        ' In the answer key, number and word are joined by a no-break space (U+00A0). Words does
        ' not split on it, so "(1)" and the cut word stay one token.
        Assert.Contains("(1)" & ChrW(&HA0) & astrCut(0), PageText(objCloze.TextPages))
        Assert.True(objCloze.MyWordBank.Visible)
        ' The bank's labels are compared sorted, because the order in which the bank lays the
        ' words out is not checked here.
        Assert.Equal(astrCut.OrderBy(Function(w) w), objCloze.MyWordBank.Table.Rows.Cast(Of CRow).SelectMany(Function(r) r.Labels.Cast(Of CLabel)).Select(Function(l) l.Text).OrderBy(Function(w) w))
        AssertAnswersShowAndHide()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>The encoded sheet read back through its decoder is the passage; Generate makes a new cipher.</summary>
    <Fact>
    Public Sub CryptogramFromTheWizardEncodesThePassageWithItsDecoder()
        Dim intTabs As Integer = m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Count)
        RunWizard("Cryptogram", "Lighthouse Code", "The Lighthouse")
        Dim objCryptogram As CCryptogramActivity = Activity(Of CCryptogramActivity)()
        ' Finishing the wizard adds exactly one tab.
        Assert.Equal(intTabs + 1, m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Count))
        Assert.Contains("Lighthouse Code", objCryptogram.Pages(0).Header.Labels.Cast(Of CLabel).Select(Function(l) l.Text))

        Dim strPlain As String = Words(File.ReadAllText(DataFile(Workspace.AppSettings.TextFilesFolder, "The Lighthouse")))
        Dim astrKey() As String = objCryptogram.Decoder.DecoderKey.Split(","c)
        Dim astrScript() As String = objCryptogram.Decoder.DecoderScript.Split(","c)
        ' The key, with its commas dropped, is the preference script in order, so the key lists
        ' the script's letters in turn.
        Assert.Equal(Workspace.AppSettings.LangScript, String.Concat(astrKey))
        ' The script is a reordering of the same letters: the two sorted ordinal lists are equal.
        Assert.Equal(astrKey.OrderBy(Function(s) s, StringComparer.Ordinal), astrScript.OrderBy(Function(s) s, StringComparer.Ordinal))
        ' Each upper-case letter on the encoded sheet is lowered, found in the key, and replaced
        ' by the script letter at the same index; other characters stay. With a key of a,b,c and a
        ' script of c,a,b, "A" reads back as "c". IndexOf gives -1 for a letter not in the key,
        ' which fails the lookup.
        Dim strDecoded As String = String.Concat(PageText(objCryptogram.ModifiedTextPages).Select(Function(c) If(Char.IsUpper(c), astrScript(Array.IndexOf(astrKey, Char.ToLower(c).ToString)), c.ToString)))
        ' The read-back text is the passage in lower case, so the decoder turns every letter of
        ' the sheet back into its plain letter.
        Assert.Equal(strPlain.ToLower, strDecoded)
        ' The answer pages hold the passage as written, with its case.
        Assert.Equal(strPlain, PageText(objCryptogram.TextPages))
        AssertAnswersShowAndHide()

        Dim strScript As String = objCryptogram.Decoder.DecoderScript
        ' The script is read before Generate, so the check compares the old cipher with the new
        ' one.
        m_program.Click("btnGenerate")
        Assert.NotEqual(strScript, objCryptogram.Decoder.DecoderScript)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A word of the encoded text added in the Bad Word Checker's editor is reported by the check.</summary>
    <Fact>
    Public Sub CryptogramCheckFindsABadWordAddedInTheEditor()
        OpenFromTree("Cryptogram")
        PickDataFile("How Bees")
        ' The first space-separated token of the encoded text, lowered, is a word the puzzle
        ' surely holds.
        Dim strWord As String = Activity(Of CCryptogramActivity).ModifiedTextBlock.Text.Split(" "c)(0).ToLower
        m_program.Messages.Clear()
        Try
            m_program.Drive("FBadWordOptions", Sub(frm)
                                                   Dim objOptions As FBadWordOptions = CType(frm, FBadWordOptions)
                                                   objOptions.cboBadWords.Text = strWord
                                                   ' Enter is simulated through the combo's private
                                                   ' KeyUp handler, the way a typed word is added to
                                                   ' the editor's list before OK.
                                                   CallPrivate(objOptions, "cboBadWords_KeyUp", objOptions.cboBadWords, New KeyEventArgs(Keys.Enter))
                                                   objOptions.btnOk.PerformClick()
                                               End Sub)
            ' When the editor closes, the list has changed and the check runs, which puts its
            ' message into m_program.Messages.
            PressEllipsis("Bad Word Checker", "Bad Word List")
            Assert.Contains(m_program.Messages, Function(m) m.Contains("bad word found in activity"))
            Assert.Empty(m_program.TakeErrors())
        Finally
            ' The bad word list lives in the app settings shared by every test, so it is emptied
            ' even when an assertion fails.
            Workspace.AppSettings.BadWordList.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub PunctuationSheetLacksTheChosenMarksAndTheAnswerBankCountsThem()
        OpenFromTree("Punctuation")
        PickDataFile("The Lighthouse")
        Dim objPunctuation As CPunctuationActivity = Activity(Of CPunctuationActivity)()
        Dim strText As String = File.ReadAllText(DataFile(Workspace.AppSettings.TextFilesFolder, "The Lighthouse"))
        Dim strSheet As String = PageText(objPunctuation.ModifiedTextPages)
        ' The sheet is the passage with every period, comma, question mark and exclamation mark
        ' taken out.
        Assert.Equal(Words(Regex.Replace(strText, "[.,?!]", "")), strSheet)
        Assert.Equal(Words(strText), PageText(objPunctuation.TextPages))
        ' The bank counts each mark in the fixed order . , ? ! as "count (mark)". For example 12
        ' periods give "12 (.)"; the zeros show this passage has no ? or !.
        Assert.Equal({strText.Count(Function(c) c = "."c) & " (.)", strText.Count(Function(c) c = ","c) & " (,)", "0 (?)", "0 (!)"},
                     objPunctuation.PunctuationList.Cast(Of CWordItem).Select(Function(w) w.Word))
        AssertAnswersShowAndHide()

        ' Commas set to stay in the grid: the sheet is made again with its commas and the bank no
        ' longer counts them.
        m_program.Ui(Sub() System.ComponentModel.TypeDescriptor.GetProperties(objPunctuation.Punctuation)("Commas").SetValue(objPunctuation.Punctuation, "No"))
        ' The sheet is made again: commas now stay while the other three marks are still removed.
        Assert.Equal(Words(Regex.Replace(strText, "[.?!]", "")), PageText(objPunctuation.ModifiedTextPages))
        Assert.DoesNotContain(objPunctuation.PunctuationList.Cast(Of CWordItem), Function(w) w.Word.EndsWith("(,)"))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' Sentences typed in the wizard are saved as a collection, and each one shows with a blank and,
    ''' below it, the word that fills it.
    ''' </summary>
    <Fact>
    Public Sub MissingWordsFromSentencesTypedInTheWizardBlankAWordOfEach()
        Dim astrSentences() As String = {"The cat sat on the warm mat.", "A red bird sang in the tall tree.", "We ate lunch under the big umbrella."}
        RunWizard("Missing Words", "Kinds C Sentences", Nothing, astrSentences)
        ' The wizard saves the collection under its name with a .vsc extension; it is deleted in
        ' Finally so a later run starts without it.
        Dim strSaved As String = Path.Combine(Workspace.AppSettings.SentenceCollectionsFolder, "Kinds C Sentences.vsc")
        Try
            Assert.True(File.Exists(strSaved))
            Dim objMissing As CMissingWordsActivity = Activity(Of CMissingWordsActivity)()
            Assert.Equal("Kinds C Sentences", objMissing.Headers.FirstPageHeader.Title.TitleText)
            Dim objCells As List(Of CCell) = objMissing.ActivityDataTable.Cells.Cast(Of CCell).ToList
            ' Sentences are compared sorted, so the order of the cells is not part of the check.
            Assert.Equal(astrSentences.OrderBy(Function(s) s), objCells.Select(Function(c) c.Labels("sentence").Text).OrderBy(Function(s) s))
            For Each objCell As CCell In objCells
                ' The word that fills the blank follows a three-character lead in the missingwords
                ' label, which Substring(3) drops.
                Dim strWord As String = objCell.Labels("missingwords").Text.Substring(3)
                ' Every run of underscores is replaced by that word; getting the original sentence
                ' back shows one word was blanked and nothing else changed.
                Assert.Equal(objCell.Labels("sentence").Text, Regex.Replace(objCell.Labels("modifiedsentence").Text, "_+", strWord))
            Next
            AssertAnswersShowAndHide()
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strSaved)
        End Try
    End Sub

    <Fact>
    Public Sub ScrambledSentencesMixTheWordsOfEachSentenceAgainOnGenerate()
        OpenFromTree("Scrambled Sentences")
        PickDataFile("Everyday")
        Dim objScrambled As CScrambledSentencesActivity = Activity(Of CScrambledSentencesActivity)()
        ' The sentence texts are copied on the UI thread, so the later checks do not depend on the
        ' live collection.
        Dim objSentences = m_program.Ui(Function() objScrambled.SentenceCollection.Cast(Of CSentence).Select(Function(s) s.Text).ToList)
        Assert.True(objSentences.Count > 5)
        ' The bag of words of a sentence: the last character (its end mark) is dropped, the rest
        ' is lowered, split on spaces and sorted. "The cat sat." gives "cat sat the". An empty
        ' text would make Substring throw.
        Dim Sorted As Func(Of String, String) = Function(s) String.Join(" ", s.Substring(0, s.Length - 1).ToLower.Split(" "c).OrderBy(Function(w) w))
        Dim strFirst As String = String.Empty
        For intRun As Integer = 1 To 2
            ' The cells are read again on each pass, so the second pass sees the table rebuilt by
            ' Generate.
            Dim objCells As List(Of CCell) = objScrambled.ActivityDataTable.Cells.Cast(Of CCell).ToList
            Assert.Equal(objSentences.OrderBy(Function(s) s), objCells.Select(Function(c) c.Labels("sentence").Text).OrderBy(Function(s) s))
            For Each objCell As CCell In objCells
                Assert.Equal(Sorted(objCell.Labels("sentence").Text), Sorted(objCell.Labels("modifiedsentence").Text))
                ' After mixing, the scrambled sentence still begins with a capital.
                Assert.True(Char.IsUpper(objCell.Labels("modifiedsentence").Text(0)))
            Next
            If intRun = 1 Then
                strFirst = String.Join("|", objCells.Select(Function(c) c.Labels("modifiedsentence").Text))
                AssertAnswersShowAndHide()
                ' Generate runs only after the first layout is recorded and the answer toggle is
                ' checked.
                m_program.Click("btnGenerate")
            Else
                Assert.NotEqual(strFirst, String.Join("|", objCells.Select(Function(c) c.Labels("modifiedsentence").Text)))
            End If
        Next
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' Letter Patterns needs no file and is made at once; its letters, like the cryptogram's cipher,
    ''' come from the alphabet and script chosen in Tools > Preferences.
    ''' </summary>
    <Fact>
    Public Sub LetterPatternsAndCryptogramFollowThePreferencesAlphabetAndScript()
        Dim objSettings As CAppSettings = Workspace.AppSettings
        ' The four preference values are kept, because AppSettings is shared and Finally has to
        ' restore them for later tests.
        Dim astrKept() As String = {objSettings.Alphabet, objSettings.AlphabetName, objSettings.LangScript, objSettings.LangScriptName}
        Try
            m_program.Drive("FOptions", Sub(frm)
                                            Dim objOptions As FOptions = CType(frm, FOptions)
                                            objOptions.cboAlphabet.SelectedItem = "Danish"
                                            objOptions.cboScript.SelectedItem = "Danish"
                                            objOptions.btnOK.PerformClick()
                                        End Sub)
            ' The Options dialog was set up above to pick the alphabet and script and press OK;
            ' this click opens it.
            m_program.Click("btnOptions")
            Dim strAlphabet As String = objSettings.Alphabet.ToUpper
            ' The alphabet is upper-cased once here, and all the letter positions below are found
            ' in it.
            Assert.EndsWith("ÆØÅ", strAlphabet)

            OpenFromTree("Letter Patterns")
            Dim objPatterns As CLetterPatternsActivity = Activity(Of CLetterPatternsActivity)()
            Dim objCells As List(Of CCell) = objPatterns.ActivityDataTable.Cells.Cast(Of CCell).ToList
            Assert.Equal(20, objCells.Count)
            For Each objCell As CCell In objCells
                ' "ABCDE_ _" with the answer "FG (+ 1)": seven letters, each step taken in turn
                ' from the rule.
                Dim objAnswer As Match = Regex.Match(objCell.Labels("answer").Text, "^(..) \(([-+]) (\d+)(?: ([-+]) (\d+))?\)$")
                Assert.True(objAnswer.Success, objCell.Labels("answer").Text)
                ' The five shown letters plus the two answer letters make the seven-letter run.
                Dim strLetters As String = objCell.Labels("question").Text.Substring(0, 5) & objAnswer.Groups(1).Value
                Dim aintSteps() As Integer = {CInt(objAnswer.Groups(2).Value & objAnswer.Groups(3).Value),
                                              CInt(If(objAnswer.Groups(4).Success, objAnswer.Groups(4).Value & objAnswer.Groups(5).Value, objAnswer.Groups(2).Value & objAnswer.Groups(3).Value))}
                For intLetter As Integer = 1 To 6
                    ' Steps alternate, first then second. For "ACBDCED" with "(+ 2 - 1)" the
                    ' indexes run 0,2,1,3,2,4,3: +2, -1, +2, -1, +2, -1. This needs the question
                    ' letters in upper case, matching strAlphabet.
                    Assert.Equal(strAlphabet.IndexOf(strLetters(intLetter - 1)) + aintSteps((intLetter - 1) Mod 2), strAlphabet.IndexOf(strLetters(intLetter)))
                Next
            Next
            AssertAnswersShowAndHide()

            OpenFromTree("Cryptogram")
            PickDataFile("How Bees")
            ' A cryptogram made after the change uses the new script as its key.
            Assert.Equal(objSettings.LangScript, Activity(Of CCryptogramActivity).Decoder.DecoderKey.Replace(",", ""))
            Assert.Empty(m_program.TakeErrors())
        Finally
            ' The values are written straight back into the settings object rather than through
            ' the dialog.
            objSettings.Alphabet = astrKept(0) : objSettings.AlphabetName = astrKept(1) : objSettings.LangScript = astrKept(2) : objSettings.LangScriptName = astrKept(3)
        End Try
    End Sub

    ''' <summary>
    ''' A text with LF line ends alone, as the wizard and the Text Editor save it here, gives each
    ''' text worksheet the lines that the same text with CR LF line ends gives.
    ''' </summary>
    <Fact>
    Public Sub ATextWithLfLineEndsLaysOutAsWithCrLf()
        ' Two long sentences, each ending in a bare LF; together they must lay out over more than
        ' two lines.
        Dim strText As String = "Tomatoes grow slowly in the garden behind the old house, and they grow tall and red in the summer sun." & vbLf &
            "Bees visit the flowers every morning, and they carry the pollen home to the hive before it rains." & vbLf
        Dim strFolder As String = Workspace.AppSettings.TextFilesFolder
        File.WriteAllText(Path.Combine(strFolder, "Kinds C Garden LF.txt"), strText)
        ' The second file differs from the first only in its CR LF line ends.
        File.WriteAllText(Path.Combine(strFolder, "Kinds C Garden CRLF.txt"), strText.Replace(vbLf, vbCrLf))
        Try
            For Each strKind As String In {"Cloze", "Cryptogram", "Punctuation"}
                OpenFromTree(strKind)
                Dim lstLines As New List(Of String())
                For Each strFile As String In {"Kinds C Garden CRLF", "Kinds C Garden LF"}
                    PickDataFile(strFile)
                    ' TextPages is read late-bound through Object, so one line serves all three
                    ' kinds.
                    lstLines.Add(m_program.Ui(Function() CType(CType(Workspace.ActiveActivity, Object).TextPages, CTextPageCollection).Cast(Of CTextPage) _
                                              .SelectMany(Function(p) p.TextLines.Cast(Of CTextLine)).Select(Function(l) l.Text).ToArray))
                Next
                Assert.True(lstLines(0).Length > 2, strKind)
                ' Whole line arrays are compared, so the line breaks must match, not only the
                ' words.
                Assert.Equal(lstLines(0), lstLines(1))
            Next
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(Path.Combine(strFolder, "Kinds C Garden LF.txt"))
            File.Delete(Path.Combine(strFolder, "Kinds C Garden CRLF.txt"))
        End Try
    End Sub

    ''' <summary>An empty text file is a harmless mistake: the text worksheets stay blank, with no error.</summary>
    <Fact>
    Public Sub AnEmptyTextLeavesEachTextWorksheetBlank()
        Dim strEmpty As String = Path.Combine(Workspace.AppSettings.TextFilesFolder, "Kinds C Empty.txt")
        File.WriteAllText(strEmpty, "")
        Try
            For Each strKind As String In {"Cloze", "Cryptogram", "Punctuation"}
                OpenFromTree(strKind)
                PickDataFile("Kinds C Empty")
                ' Generate is pressed on the empty text as well, and it still must leave the sheet
                ' blank.
                m_program.Click("btnGenerate")
                ' All three kinds are read as CTextActivity; the cast fails for any kind that is
                ' not one.
                Dim objActivity As CTextActivity = Activity(Of CTextActivity)()
                Assert.Equal(String.Empty, objActivity.TextBlock.Text)
                Assert.Equal(1, objActivity.Pages.Count)
                ' The page model keeps one page, but no text pages are laid out on it.
                Assert.Empty(CType(objActivity, Object).TextPages)
            Next
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strEmpty)
        End Try
    End Sub

    ''' <summary>
    ''' A collection of one single-word sentence: the first word is never blanked, and one word has
    ''' no other order, so both sentence worksheets show it whole.
    ''' </summary>
    <Fact>
    Public Sub ASingleWordSentenceStaysWholeOnBothSentenceWorksheets()
        Dim strOne As String = Path.Combine(Workspace.AppSettings.SentenceCollectionsFolder, "Kinds C One.vsc")
        File.WriteAllText(strOne, "<?xml version=""1.0""?><Sentences xmlns=""Brightpath Learning""><Item>Go.</Item></Sentences>")
        Try
            For Each strKind As String In {"Missing Words", "Scrambled Sentences"}
                OpenFromTree(strKind)
                PickDataFile("Kinds C One")
                ' ActivityDataTable is read late-bound through Object, so the same line serves
                ' both sentence kinds.
                Dim objCells As CCellCollection = CType(CType(Activity(Of CSentenceActivity)(), Object).ActivityDataTable, CTable).Cells
                Assert.Equal(1, objCells.Count)
                ' The modified sentence equals the original: nothing was blanked or moved.
                Assert.Equal("Go.", objCells(0).Labels("modifiedsentence").Text)
            Next
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strOne)
        End Try
    End Sub

    <Fact>
    Public Sub CancellingTheWizardAsksFirst()
        Dim intTabs As Integer = m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Count)
        m_program.Messages.Clear()
        Dim blnStillOpen As Boolean
        m_program.Drive("FWizard", Sub(frm)
                                       ' m_program.Answer is the reply given to the program's next
                                       ' question; "No" should keep the wizard open.
                                       m_program.Answer = "No"
                                       ProgramFixture.Press(frm, "Cancel")
                                       ' Visibility is read between the two Cancel presses, after
                                       ' the refused one.
                                       blnStillOpen = frm.Visible
                                       m_program.Answer = "Yes"
                                       ' The second Cancel, answered "Yes", closes the wizard
                                       ' without making a worksheet.
                                       ProgramFixture.Press(frm, "Cancel")
                                   End Sub)
        Try
            m_program.Click("btnWizard")
        Finally
            ' The default reply is put back even if the click throws, so later tests' message
            ' boxes are answered "OK".
            m_program.Answer = "OK"
        End Try
        Assert.True(blnStillOpen)
        ' The confirm question is asked once for each Cancel, twice in all.
        Assert.Equal(2, m_program.Messages.Where(Function(m) m.Contains("Are you sure you want to cancel the wizard?")).Count)
        Assert.Equal(intTabs, m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Count))
    End Sub

    ''' <summary>
    ''' A one-letter line keeps its letter, and a word wider than a line is broken over lines with
    ''' none of its letters lost, on each text worksheet.
    ''' </summary>
    <Fact>
    Public Sub AOneLetterLineAndAWordWiderThanALineAreLaidOutWhole()
        ' A line of one letter, an ordinary line, then a 300-letter word followed by " ends.".
        Dim strText As String = "I" & vbCrLf & "am here, at last." & vbCrLf & New String("w"c, 300) & " ends." & vbCrLf
        Dim strFile As String = Path.Combine(Workspace.AppSettings.TextFilesFolder, "Kinds C Narrow.txt")
        File.WriteAllText(strFile, strText)
        Try
            For Each strKind As String In {"Cloze", "Cryptogram", "Punctuation"}
                OpenFromTree(strKind)
                PickDataFile("Kinds C Narrow")
                Dim astrLines() As String = m_program.Ui(Function() CType(CType(Workspace.ActiveActivity, Object).TextPages, CTextPageCollection).Cast(Of CTextPage) _
                                                         .SelectMany(Function(p) p.TextLines.Cast(Of CTextLine)).Select(Function(l) l.Text).ToArray)
                Assert.Equal("I", astrLines(0).Trim)
                ' Spaces and line ends are dropped on both sides before comparing. A word split
                ' into, say, 200 and 100 letters joins back to 300, so any lost letter shows here.
                Assert.Equal(strText.Replace(vbCrLf, "").Replace(" ", ""), String.Concat(astrLines).Replace(" ", ""))
                ' Each worksheet is closed before the next kind opens.
                m_program.CloseWorksheet()
            Next
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strFile)
        End Try
    End Sub

    ''' <summary>A reopened cloze keeps the blanks chosen in the Cloze Editor when it is generated again.</summary>
    <Fact>
    Public Sub ReopenedClozeKeepsItsBlanksOnGenerate()
        Dim strPath As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".vws")
        Try
            OpenFromTree("Cloze")
            PickDataFile("How Bees")
            m_program.Drive("FClozeEditor", Sub(frm)
                                                CType(frm, FClozeEditor).cboIncrement.SelectedItem = "10"
                                                CType(frm, FClozeEditor).btnOK.PerformClick()
                                            End Sub)
            PressEllipsis("General", "Cloze Editor")
            Dim objSaved As CClozeActivity = Activity(Of CClozeActivity)()
            ' Saving runs inside a Function lambda because m_program.Ui here takes a function and
            ' passes back what SaveDataToXML returns.
            m_program.Ui(Function() objSaved.SaveDataToXML(strPath, False))
            ' Loading from the saved path opens a second worksheet, which becomes the active one.
            m_program.Ui(Sub() Workspace.LoadActivity("Cloze", strPath))
            Dim objOpened As CClozeActivity = Activity(Of CClozeActivity)()
            Assert.NotSame(objSaved, objOpened)
            ' Generate acts on the active worksheet, the reopened one, and must keep the blanks
            ' from the file.
            m_program.Click("btnGenerate")
            Assert.Equal(objSaved.General.ClozeCutWords, objOpened.General.ClozeCutWords)
            Assert.Equal(PageText(objSaved.ModifiedTextPages), PageText(objOpened.ModifiedTextPages))
            m_program.CloseWorksheet()
            ' Two closes, one for each worksheet opened in this test.
            m_program.CloseWorksheet()
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strPath)
        End Try
    End Sub

    ''' <summary>A saved cryptogram reopens with the same cipher rather than a new one.</summary>
    <Fact>
    Public Sub ReopenedCryptogramKeepsItsCipher()
        Dim strPath As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".vws")
        Try
            OpenFromTree("Cryptogram")
            PickDataFile("How Bees")
            Dim objSaved As CCryptogramActivity = Activity(Of CCryptogramActivity)()
            m_program.Ui(Function() objSaved.SaveDataToXML(strPath, False))
            m_program.Ui(Sub() Workspace.LoadActivity("Cryptogram", strPath))
            Dim objOpened As CCryptogramActivity = Activity(Of CCryptogramActivity)()
            Assert.NotSame(objSaved, objOpened)
            ' No Generate here: reopening alone must bring back the saved cipher.
            Assert.Equal(objSaved.Decoder.DecoderScript, objOpened.Decoder.DecoderScript)
            ' The encoded sheet matches too, so the reopened text is laid out and encoded as
            ' before.
            Assert.Equal(PageText(objSaved.ModifiedTextPages), PageText(objOpened.ModifiedTextPages))
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strPath)
        End Try
    End Sub

End Class
