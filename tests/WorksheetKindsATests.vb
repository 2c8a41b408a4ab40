Imports System.Reflection

''' <summary>
''' The word-list worksheets Alphabet Soup, Alphabetical Order, Crossword, Decoding, Framework,
''' Hidden Letters, Lined and Matching, made as a user makes them in the running program (see
''' ProgramFixture): from the wizard or the Worksheets tree, a word list picked in the side panel,
''' options changed in the grid, View > Show Answers and Tools > Generate. The checks read the page
''' model each worksheet draws.
''' </summary>
<Collection("Program")>
Public Class WorksheetKindsATests

    Private ReadOnly m_program As ProgramFixture

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. It drains errors
    ''' left by an earlier test through TakeErrors and empties Messages. After that, the closing
    ''' Assert.Empty(TakeErrors) and the checks on Messages see only what this test caused.
    ''' </summary>
    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
        m_program.TakeErrors()
        ' Messages is cleared while holding a lock on itself.
        ' BadWordAddedInTheGridEditorIsReported takes the same lock before its own clear, so a
        ' clear never interleaves with other code that locks the collection.
        SyncLock m_program.Messages
            m_program.Messages.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Every helper reaches the main window through this shared property, so the tests always act
    ''' on whichever worksheet tab is active at that moment.
    ''' </summary>
    Private Shared ReadOnly Property Workspace As FWorkspace
        Get
            Return MStart.Workspace
        End Get
    End Property

    Private Function Activity(Of T As CWordListActivity)() As T
        ' Casts the active worksheet to the kind the test expects. Asking for the wrong T throws
        ' InvalidCastException inside the Ui call rather than returning Nothing.
        Return m_program.Ui(Function() CType(Workspace.ActiveActivity, T))
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strMethod As String, ByVal ParamArray arrArguments() As Object) As Object
        ' Lets a test fire the same private event handler a click or key press would, with the
        ' sender and event args the handler takes. GetMethod returns Nothing for a misspelt or
        ' public name, and the Invoke then throws NullReferenceException.
        Return obj.GetType.GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(obj, arrArguments)
    End Function

    Private Shared Function Field(ByVal obj As Object, ByVal strName As String) As Object
        ' Reads an instance field of any visibility. A name that is not an instance field makes
        ' GetField return Nothing, and GetValue then throws.
        Return obj.GetType.GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(obj)
    End Function

    ''' <summary>Double-clicks the kind in the Worksheets tree.</summary>
    Private Sub OpenFromTree(ByVal strKind As String)
        m_program.Ui(Sub()
                         Dim objTree As TreeView = Workspace.trviewActivities
                         ' Worksheet kinds sit one level down, as children of the top nodes, so
                         ' only those children are searched. First throws when no child's text
                         ' equals strKind exactly, which stops the test before the double-click
                         ' handler runs.
                         objTree.SelectedNode = objTree.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = strKind)
                         CallPrivate(Workspace, "trviewActivities_DoubleClick", objTree, EventArgs.Empty)
                     End Sub)
    End Sub

    ''' <summary>Double-clicks the word list whose name starts with strName in the side panel.</summary>
    Private Sub PickWordList(ByVal strName As String)
        m_program.Ui(Sub()
                         Dim objDisplay As UActivityUI = CType(Workspace.ActiveActivity.GetDisplay, UActivityUI)
                         ' Reloads the side panel's file list first, so a list just written by
                         ' WriteWordList can be found.
                         objDisplay.RefreshFiles()
                         ' FindString matches the start of an item, ignoring case, and gives -1
                         ' when nothing matches. For example, "Weather" selects the first list
                         ' whose name begins that way; with no match the selection is cleared.
                         objDisplay.lstWordLists.SelectedIndex = objDisplay.lstWordLists.FindString(strName)
                         CallPrivate(objDisplay, "lstWordLists_DoubleClick", objDisplay.lstWordLists, EventArgs.Empty)
                     End Sub)
    End Sub

    ''' <summary>Writes a word list (word, clue pairs) into the word lists folder.</summary>
    Private Shared Function WriteWordList(ByVal strName As String, ByVal ParamArray astrWordsAndClues() As String) As String
        ' Each list is saved as its name plus ".vwl" in the configured folder. File.WriteAllText
        ' overwrites an existing file, so tests can rewrite lists such as "Leading Marks" every
        ' run.
        Dim strPath As String = Path.Combine(Workspace.AppSettings.WordListsFolder, strName & ".vwl")
        Dim objWriter As New Text.StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?><WordList xmlns=""Northwind Learning"">")
        ' Arguments come in word, clue pairs: the even index is the word and the next is its clue.
        ' For example, ("cat", "a pet that purrs", "dog", "a pet that barks") gives two Item
        ' elements. An odd count makes i + 1 run past the end and throw IndexOutOfRangeException.
        For i As Integer = 0 To astrWordsAndClues.Length - 1 Step 2
            ' Words and clues are pasted into the XML as they are, so they must not contain markup
            ' characters. Every item is written with Level 1 and an empty Classification.
            objWriter.Append("<Item><Word>" & astrWordsAndClues(i) & "</Word><Level>1</Level><Classification /><Clue>" & astrWordsAndClues(i + 1) & "</Clue></Item>")
        Next
        ' The closing tag is appended only after all items, and the whole document is written in
        ' one call. The path is returned, but the callers in this class ignore it.
        File.WriteAllText(strPath, objWriter.Append("</WordList>").ToString)
        Return strPath
    End Function

    ''' <summary>
    ''' Tools > Worksheet Wizard: the kind, then the word list strFile or the words and clues typed
    ''' into the grid (saved as strFile), then the title and Finish. Returns when the tab is there.
    ''' </summary>
    Private Sub RunWizard(ByVal strKind As String, ByVal strTitle As String, ByVal strFile As String, Optional ByVal astrWordsAndClues() As String = Nothing)
        ' Counts the tabs before starting, so the wait below can tell when the new worksheet's tab
        ' has been added.
        Dim intTabs As Integer = m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Count)
        m_program.RunWizard(strKind, strTitle, Sub(objWizard)
                                                   ' With no words given, an existing list is chosen by
                                                   ' name prefix. Otherwise a new list named strFile is
                                                   ' typed into the wizard's grid.
                                                   If astrWordsAndClues Is Nothing Then
                                                       objWizard.optSelectWordList.Checked = True
                                                       ProgramFixture.Press(objWizard, "Next >")
                                                       ' Same prefix match as PickWordList. No match leaves
                                                       ' SelectedIndex at -1.
                                                       objWizard.lstWordListFiles.SelectedIndex = objWizard.lstWordListFiles.FindString(strFile)
                                                   Else
                                                       objWizard.optCreateWordList.Checked = True
                                                       ProgramFixture.Press(objWizard, "Next >")
                                                       objWizard.txtWordListName.Text = strFile
                                                       For i As Integer = 0 To astrWordsAndClues.Length - 1 Step 2
                                                           ' Each pair becomes one grid row: the word goes in
                                                           ' cell 0 and the clue in cell 1, the same pairing
                                                           ' WriteWordList uses.
                                                           Dim objRow As Xceed.Grid.DataRow = objWizard.grdWordList.DataRows.AddNew()
                                                           objRow.Cells(0).Value = astrWordsAndClues(i)
                                                           objRow.Cells(1).Value = astrWordsAndClues(i + 1)
                                                       Next
                                                   End If
                                                   ' Both branches end with the same Next, which moves
                                                   ' past the word-list page.
                                                   ProgramFixture.Press(objWizard, "Next >")
                                               End Sub)
        ' The wait is capped at 30 seconds and polls the tab count every 100 ms. Running out of
        ' time does not fail here; it shows up when the test's next assertion reads the wrong
        ' active worksheet.
        Dim dtmEnd As Date = Now.AddSeconds(30)
        Do Until m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Count) > intTabs OrElse Now > dtmEnd
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Private Function PageHash() As String
        ' Fingerprints the drawn page so two states can be compared exactly. The image is saved as
        ' BMP to memory, hashed with MD5, and Base64-encoded to a 24-character string. Equal
        ' strings mean byte-identical bitmaps.
        Return m_program.Ui(Function()
                                Dim objDisplay As UActivityUI = CType(Workspace.ActiveActivity.GetDisplay, UActivityUI)
                                Using objStream As New MemoryStream
                                    objDisplay.picPage.Image.Save(objStream, Imaging.ImageFormat.Bmp)
                                    Return Convert.ToBase64String(Security.Cryptography.MD5.Create.ComputeHash(objStream.ToArray))
                                End Using
                            End Function)
    End Function

    ''' <summary>View > Show Answers changes the page, and pressing it again gives the sheet back.</summary>
    Private Sub AssertAnswersShowAndHide()
        ' Hashes the sheet, then the answer key after one click, then the page after a second
        ' click.
        Dim strSheet As String = PageHash()
        m_program.Click("btnShowAnswers")
        Dim strKey As String = PageHash()
        m_program.Click("btnShowAnswers")
        ' The assertions come only after the second click, so Show Answers is already switched off
        ' again if one fails. This keeps later tests from starting with the key showing.
        Assert.NotEqual(strSheet, strKey)
        Assert.Equal(strSheet, PageHash())
    End Sub

    Private Shared Function Upper(ByVal colWords As IEnumerable(Of String)) As List(Of String)
        ' Uses ToUpperInvariant so comparisons with label text, which Label also upper-cases,
        ' ignore case the same way under any culture.
        Return colWords.Select(Function(s) s.ToUpperInvariant).ToList
    End Function

    Private Shared Function WorkingWords(ByVal objActivity As CWordListActivity) As List(Of String)
        ' Gives the active list's words, upper-cased, in the order the activity holds them.
        Return Upper(objActivity.WorkingWordList.Cast(Of CWordItem).Select(Function(w) w.Word))
    End Function

    Private Shared Function Label(ByVal objCell As CCell, ByVal strName As String) As String
        ' Labels are looked up by name ("question", "answer", "number"). A missing name fails
        ' inside Labels rather than returning empty text.
        Return objCell.Labels(strName).Text.ToUpperInvariant
    End Function

    ''' <summary>The letters of a grid worksheet by (row, column); empty squares are left out.</summary>
    Private Shared Function Letters(ByVal objTable As CTable) As Dictionary(Of Point, String)
        ' Keys are Point(column, row), so X + 1 steps across and Y + 1 steps down. Label 1 holds a
        ' square's letter; the crossword test reads label 0 as its clue number. Empty squares are
        ' omitted, so ContainsKey tells letter squares from blanks.
        Dim colLetters As New Dictionary(Of Point, String)
        For Each objCell As CCell In objTable.Cells
            If objCell.Labels(1).Text <> String.Empty Then colLetters(New Point(objCell.ColNumber, objCell.RowNumber)) = objCell.Labels(1).Text.ToUpperInvariant
        Next
        Return colLetters
    End Function

    ''' <summary>The word read from ptStart across or down up to the first empty square.</summary>
    Private Shared Function ReadWord(ByVal colLetters As Dictionary(Of Point, String), ByVal ptStart As Point, ByVal blnAcross As Boolean) As String
        Dim strWord As String = String.Empty
        Dim pt As Point = ptStart
        ' Stops at the first missing key. For example, with letters at (2,3), (3,3) and (4,3),
        ' reading across from (2,3) gives three letters but starting at (3,3) gives only two.
        ' Callers must therefore start at a word's first square.
        Do While colLetters.ContainsKey(pt)
            strWord &= colLetters(pt)
            pt = If(blnAcross, New Point(pt.X + 1, pt.Y), New Point(pt.X, pt.Y + 1))
        Loop
        Return strWord
    End Function

    ''' <summary>Every run of two or more letters across and down.</summary>
    Private Shared Function Runs(ByVal colLetters As Dictionary(Of Point, String)) As List(Of String)
        Dim colRuns As New List(Of String)
        For Each pt As Point In colLetters.Keys
            ' A square starts an across run when nothing lies to its left, and a down run when
            ' nothing lies above it. For a lone word CAT across from (0,0), this collects "CAT"
            ' plus the one-letter down runs "C", "A" and "T".
            If Not colLetters.ContainsKey(New Point(pt.X - 1, pt.Y)) Then colRuns.Add(ReadWord(colLetters, pt, True))
            If Not colLetters.ContainsKey(New Point(pt.X, pt.Y - 1)) Then colRuns.Add(ReadWord(colLetters, pt, False))
        Next
        ' Drops the one-letter runs, leaving "CAT" in that example. Dictionary order is not fixed,
        ' so callers sort the result before comparing.
        Return colRuns.Where(Function(s) s.Length > 1).ToList
    End Function

    <Fact>
    Public Sub AlphabetSoupRowHidesItsWordAndGenerateMakesNewRows()
        OpenFromTree("Alphabet Soup")
        PickWordList("Weather")
        Dim objSoup As CAlphabetSoupActivity = Activity(Of CAlphabetSoupActivity)()
        Dim colWords As List(Of String) = WorkingWords(objSoup)
        ' Relies on the Weather list giving 20 working words.
        Assert.Equal(20, colWords.Count)
        ' Read by reflection; each cell is one row, with the lettered row in "question" and the
        ' hidden word in "answer".
        Dim objRows As CTable = CType(Field(objSoup, "ActivityDataTable"), CTable)
        ' The row texts are kept so the check after Generate can see they changed.
        Dim astrRows() As String = objRows.Cells.Cast(Of CCell).Select(Function(c) Label(c, "question")).ToArray
        ' Each word must appear as one unbroken stretch inside its own row.
        Assert.All(objRows.Cells.Cast(Of CCell), Sub(c) Assert.Contains(Label(c, "answer"), Label(c, "question")))
        ' Both sides are sorted, because rows need not follow the word list's order.
        Assert.Equal(colWords.OrderBy(Function(s) s), objRows.Cells.Cast(Of CCell).Select(Function(c) Label(c, "answer")).OrderBy(Function(s) s))
        ' The answer key rings each word, and the middle letter is left out of the sheet.
        Dim objPage As CTable = CType(Field(objSoup, "ActivityPageTables"), CTableCollection).Item(0)
        ' One capsule per row, which is the ring drawn on the answer key.
        Assert.Equal(objPage.Rows.Count, objPage.Capsules.Count)
        ' Exactly one label in each row is flagged as the answer.
        Assert.All(objPage.Rows.Cast(Of CRow), Sub(r) Assert.Equal(1, r.Labels.Cast(Of CLabel).Count(Function(l) l.Answer)))
        AssertAnswersShowAndHide()

        m_program.Click("btnGenerate")
        ' objRows was captured before Generate, so this passes only if Generate rewrites the cells
        ' of that same table object.
        Assert.NotEqual(astrRows, objRows.Cells.Cast(Of CCell).Select(Function(c) Label(c, "question")).ToArray)
        ' Every test ends by requiring TakeErrors to yield nothing, so errors the program caught
        ' while the test ran still fail it.
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub AlphabeticalOrderFromTheWizardPutsTheWordsInOrder()
        RunWizard("Alphabetical Order", "Sea Words in Order", "Ocean Life")
        Dim objOrder As CAlphabeticalActivity = Activity(Of CAlphabeticalActivity)()
        Assert.Equal("Sea Words in Order", objOrder.Headers.FirstPageHeader.Title.TitleText)
        ' The selected tab's title must equal the activity's title.
        Assert.Equal(objOrder.ActivityTitle, m_program.Ui(Function() Workspace.tabWorkspace.SelectedTab.Title))
        ' Ordinal order on upper-cased words is plain code-point order, so letters sort A to Z and
        ' marks or spaces sort before them.
        Dim colSorted As List(Of String) = WorkingWords(objOrder).OrderBy(Function(s) s, StringComparer.Ordinal).ToList
        Assert.Equal(20, colSorted.Count)
        Assert.Equal(colSorted, objOrder.ActivityDataTable.Cells.Cast(Of CCell).Select(Function(c) Label(c, "answer")))
        AssertAnswersShowAndHide()

        ' Setting the option through Ui must re-lay the sheet at once, because the very next line
        ' reads the new order.
        m_program.Ui(Sub() objOrder.General.AlphabeticalOrder = "Descending")
        ' Reverses the ascending list in place to give the descending order expected.
        colSorted.Reverse()
        Assert.Equal(colSorted, objOrder.ActivityDataTable.Cells.Cast(Of CCell).Select(Function(c) Label(c, "answer")))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A new Alphabetical Order sheet's word bank does not list the words in the order asked for.</summary>
    <Fact>
    Public Sub NewAlphabeticalOrderSheetKeepsItsWordBankOutOfOrder()
        OpenFromTree("Alphabetical Order")
        PickWordList("Weather")
        Dim objOrder As CAlphabeticalActivity = Activity(Of CAlphabeticalActivity)()
        ' The bank fills each column downwards, column by column.
        Dim lstBank As List(Of String) = m_program.Ui(Function() objOrder.MyWordBank.Table.Rows.Cast(Of CRow).SelectMany(Function(r) r.Labels.Cast(Of CLabel)) _
                                                      .OrderBy(Function(l) l.Left).ThenBy(Function(l) l.Top).Select(Function(l) l.Text.ToUpperInvariant).ToList)
        ' The bank holds the same words as the working list, only arranged differently.
        Assert.Equal(WorkingWords(objOrder).OrderBy(Function(s) s), lstBank.OrderBy(Function(s) s))
        ' Fails only when the bank's reading order is already ascending.
        Assert.NotEqual(lstBank.OrderBy(Function(s) s, StringComparer.Ordinal), lstBank)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>Each clue's number starts its word in the grid, across or down.</summary>
    <Fact>
    Public Sub CrosswordNumbersLeadToTheirWordsInTheGrid()
        OpenFromTree("Crossword")
        PickWordList("Ocean Life")
        Dim objCrossword As CCrosswordActivity = Activity(Of CCrosswordActivity)()
        Dim colLetters As Dictionary(Of Point, String) = Letters(objCrossword.CrosswordTable)
        ' Label 0 holds a square's clue number. ToDictionary throws on a repeated number, so a
        ' square where an across word and a down word both start must carry the number once.
        Dim colNumbered As Dictionary(Of String, Point) = objCrossword.CrosswordTable.Cells.Cast(Of CCell) _
            .Where(Function(c) c.Labels(0).Text <> String.Empty) _
            .ToDictionary(Function(c) c.Labels(0).Text, Function(c) New Point(c.ColNumber, c.RowNumber))
        ' Not every word has to fit, but between 5 and 20 of them must be placed.
        Assert.InRange(objCrossword.MyCrosswords.Count, 5, 20)
        For Each objWord As CCrossword In objCrossword.MyCrosswords
            ' The clue number finds the start square, and the orientation chooses across or down.
            ' The word read from there must spell the placed word.
            Assert.Equal(objWord.Word.ToUpperInvariant, ReadWord(colLetters, colNumbered(CStr(objWord.IndexNumber)), objWord.Orientation = "across"))
        Next
        ' The across and down clue lists together hold exactly two more entries than there are
        ' placed words.
        Assert.Equal(objCrossword.MyCrosswords.Count + 2, objCrossword.MyClues.CluesAcross.Count + objCrossword.MyClues.CluesDown.Count)
        AssertAnswersShowAndHide()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>Each code in a question, looked up in the decoder's key row, gives the answer's letter.</summary>
    <Theory>
    <InlineData("Alphabetic")>
    <InlineData("Numeric")>
    <InlineData("Numeric Ordered")>
    Public Sub DecodingQuestionsDecodeWithTheKeyToTheirAnswers(ByVal strType As String)
        OpenFromTree("Decoding")
        PickWordList("Action Words")
        Dim objDecoding As CDecodingActivity = Activity(Of CDecodingActivity)()
        ' Changing the decoder type rebuilds the questions, the key and the script before they are
        ' read below.
        m_program.Ui(Sub() objDecoding.Decoder.DecoderType = strType)
        ' DecoderKey and DecoderScript are parallel comma lists: the code at position n in the key
        ' stands for the letter at position n in the script.
        Dim astrKey() As String = Upper(objDecoding.Decoder.DecoderKey.Split(","c)).ToArray
        Dim astrScript() As String = Upper(objDecoding.Decoder.DecoderScript.Split(","c)).ToArray
        Dim colCells As List(Of CCell) = objDecoding.ActivityDataTable.Cells.Cast(Of CCell).ToList
        Assert.Equal(20, colCells.Count)
        For Each objCell As CCell In colCells
            Dim strQuestion As String = Label(objCell, "question")
            ' Alphabetic questions carry one code per character, while both numeric types join
            ' codes with "-". For example, a question written 12-5-7 splits into the codes 12, 5
            ' and 7.
            Dim colCodes As IEnumerable(Of String) = If(strType = "Alphabetic", strQuestion.Select(Function(ch) ch.ToString), strQuestion.Split("-"c))
            ' Array.IndexOf gives -1 for a code missing from the key, and astrScript(-1) then
            ' throws. Every code in a question must therefore appear in the key.
            Assert.Equal(Label(objCell, "answer"), String.Concat(colCodes.Select(Function(s) astrScript(Array.IndexOf(astrKey, s)))))
        Next
        AssertAnswersShowAndHide()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub FrameworkGridHoldsThePlacedWordsAndItsBankListsThem()
        OpenFromTree("Framework")
        PickWordList("Weather")
        Dim objFramework As CFrameworkActivity = Activity(Of CFrameworkActivity)()
        Dim colPlaced As List(Of String) = Upper(objFramework.MyCrosswords.Cast(Of CFrameWord).Select(Function(w) w.Word))
        ' Between 5 and 20 of the Weather words must be placed.
        Assert.InRange(colPlaced.Count, 5, 20)
        ' Every run of two or more letters in the grid must be a placed word, and every placed
        ' word must be such a run. Words that touch side by side would form extra runs and fail
        ' this.
        Assert.Equal(colPlaced.OrderBy(Function(s) s), Runs(Letters(objFramework.CrosswordTable)).OrderBy(Function(s) s))
        ' The bank groups the words by length under headings such as "5 LETTERS".
        Assert.Equal(colPlaced.OrderBy(Function(s) s), Upper(objFramework.FramewordsBank.Cast(Of CWordItem).Select(Function(w) w.Word) _
                                                             .Where(Function(s) s.Trim <> String.Empty AndAlso Not s.Contains(" "))).OrderBy(Function(s) s))
        AssertAnswersShowAndHide()
        ' The "First Letter" hint marks the squares that start a word across or down.
        m_program.Ui(Sub() objFramework.Hints.Hints = "First Letter")
        Dim colLetters As Dictionary(Of Point, String) = Letters(objFramework.CrosswordTable)
        ' A start square has no letter before it and a letter after it in the same direction. A
        ' square that starts an across word counts even if it also sits in the middle of a down
        ' word.
        Dim colFirst As IEnumerable(Of Point) = colLetters.Keys.Where(Function(pt) _
            (Not colLetters.ContainsKey(New Point(pt.X - 1, pt.Y)) AndAlso colLetters.ContainsKey(New Point(pt.X + 1, pt.Y))) OrElse _
            (Not colLetters.ContainsKey(New Point(pt.X, pt.Y - 1)) AndAlso colLetters.ContainsKey(New Point(pt.X, pt.Y + 1))))
        ' The sort key X * 100 + Y gives each square a distinct value while the grid has fewer
        ' than 100 rows. The hinted squares must match the computed start squares exactly.
        Assert.Equal(colFirst.OrderBy(Function(pt) pt.X * 100 + pt.Y), objFramework.CrosswordTable.Cells.Cast(Of CCell).Where(Function(c) c.Labels(1).Hint) _
                                                                         .Select(Function(c) New Point(c.ColNumber, c.RowNumber)).OrderBy(Function(pt) pt.X * 100 + pt.Y))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' A word is shown once per letter, each row with a different set of the chosen number of
    ''' letters hidden; a word never has all its letters hidden, so asking for more than it has
    ''' leaves one showing.
    ''' </summary>
    <Theory>
    <InlineData("2")>
    <InlineData("5")>
    Public Sub HiddenLettersRowsEachHideADifferentSet(ByVal strHidden As String)
        OpenFromTree("Hidden Letters")
        PickWordList("Weather")
        Dim objHidden As CHiddenLetterActivity = Activity(Of CHiddenLetterActivity)()
        ' Setting the option rebuilds every row before the loop below reads the questions.
        m_program.Ui(Sub() objHidden.General.HiddenLetters = strHidden)
        Assert.Equal(20, objHidden.ActivityDataTable.Cells.Count)
        For Each objCell As CCell In objHidden.ActivityDataTable.Cells
            ' The answer is compared in its stored case, because each row keeps the word's own
            ' letters.
            Dim strWord As String = objCell.Labels("answer").Text
            ' The rows of one word are stored in a single question label, separated by "|".
            Dim astrRows() As String = objCell.Labels("question").Text.Split("|"c)
            Assert.Equal(strWord.Length, astrRows.Length)
            ' Distinct must keep every row, so no two rows hide the same set of letters.
            Assert.Equal(strWord.Length, astrRows.Distinct.Count)
            For Each strRow As String In astrRows
                ' The number of blanks is capped at one less than the word's length. With "5", a
                ' four-letter word gets Min(5, 3) = 3 blanks per row; with "2", a two-letter word
                ' gets Min(2, 1) = 1.
                Assert.Equal(Math.Min(CInt(strHidden), strWord.Length - 1), strRow.Count(Function(ch) ch = "_"c))
                ' Every character that is not a blank must be the word's own letter at that
                ' position. The failure message shows the row and the word together.
                Assert.True(Enumerable.Range(0, strWord.Length).All(Function(i) strRow(i) = "_"c OrElse strRow(i) = strWord(i)), strRow & " / " & strWord)
            Next
        Next
        AssertAnswersShowAndHide()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A word that starts with a mark goes onto the sheet without its marks.</summary>
    <Theory>
    <InlineData("Alphabet Soup")>
    <InlineData("Crossword")>
    <InlineData("Framework")>
    <InlineData("Lined")>
    Public Sub AWordThatStartsWithAMarkLosesItsMarks(ByVal strKind As String)
        ' Five pairs, two of which begin with a mark: an apostrophe and a hyphen. The other three
        ' words are plain.
        WriteWordList("Leading Marks", "'twas", "it was", "-ing", "an ending", "rain", "water", "snow", "cold", "wind", "air")
        OpenFromTree(strKind)
        PickWordList("Leading Marks")
        Dim colText As IEnumerable(Of String)
        Select Case strKind
            Case "Crossword"
                Dim objCrossword As CCrosswordActivity = Activity(Of CCrosswordActivity)()
                ' Checks both the grid's letters and each placed word's ModifiedWord text.
                colText = Letters(objCrossword.CrosswordTable).Values.Concat(objCrossword.MyCrosswords.Cast(Of CCrossword).Select(Function(w) w.ModifiedWord))
            Case "Framework"
                Dim objFramework As CFrameworkActivity = Activity(Of CFrameworkActivity)()
                colText = Letters(objFramework.CrosswordTable).Values.Concat(objFramework.MyCrosswords.Cast(Of CFrameWord).Select(Function(w) w.ModifiedWord))
            Case "Lined"
                Dim objLined As CLinedActivity = Activity(Of CLinedActivity)()
                ' Lined keeps marks unless RemovePunctuation is set to "Yes", so it is set here
                ' first.
                m_program.Ui(Sub() objLined.General.RemovePunctuation = "Yes")
                colText = objLined.ActivityDataTable.Cells.Cast(Of CCell).Select(Function(c) Label(c, "question"))
                ' With the marks removed, "'twas" becomes TWAS.
                Assert.Contains("TWAS", colText)
            Case Else
                ' Alphabet Soup's rows are read by reflection, as in the first test.
                colText = CType(Field(Activity(Of CAlphabetSoupActivity)(), "ActivityDataTable"), CTable).Cells.Cast(Of CCell).Select(Function(c) Label(c, "question"))
        End Select
        ' No text checked may contain an apostrophe or a hyphen.
        Assert.DoesNotContain(colText, Function(s) s.IndexOfAny({"'"c, "-"c}) >= 0)
        ' Closes the worksheet this test opened before its closing error check.
        m_program.CloseWorksheet()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>Each Alphabet Soup ring goes round the letters that fill the middle column.</summary>
    <Fact>
    Public Sub AlphabetSoupRingsTheWordOnTheMiddleColumn()
        ' One ten-letter word plus twenty copies of "a", so the rows differ widely in width.
        Dim astrList As New List(Of String)({"abcdefghij", "ten letters"})
        For i As Integer = 1 To 20
            astrList.AddRange({"a", "one letter"})
        Next
        WriteWordList("One Letter", astrList.ToArray)
        OpenFromTree("Alphabet Soup")
        PickWordList("One Letter")
        Dim objSoup As CAlphabetSoupActivity = Activity(Of CAlphabetSoupActivity)()
        ' Every page table is checked, because the list may spread over more than one page.
        For Each objPage As CTable In CType(Field(objSoup, "ActivityPageTables"), CTableCollection)
            Assert.Equal(objPage.Rows.Count, objPage.Capsules.Count)
            For i As Integer = 0 To objPage.Rows.Count - 1
                ' Single throws unless exactly one label in the row is the answer.
                Dim objMiddle As CLabel = objPage.Rows(i).Labels.Cast(Of CLabel).Single(Function(l) l.Answer)
                ' The horizontal centre of the answer label must fall within the ring. For
                ' example, Left 40 and Width 10 give 45, which must lie between X1 and X2.
                Assert.InRange(objMiddle.Left + objMiddle.Width / 2, objPage.Capsules(i).X1, objPage.Capsules(i).X2)
            Next
        Next
        m_program.CloseWorksheet()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A word listed twice gets two rows, and the words after it keep theirs.</summary>
    <Fact>
    Public Sub AlphabeticalOrderGivesARepeatedWordOneRowPerEntry()
        ' "rain" appears twice with the same clue, alongside three other words.
        WriteWordList("Repeated Word", "rain", "water", "rain", "water", "snow", "cold", "wind", "air", "fog", "mist")
        OpenFromTree("Alphabetical Order")
        PickWordList("Repeated Word")
        Dim objOrder As CAlphabeticalActivity = Activity(Of CAlphabeticalActivity)()
        ' An exact sequence: both RAIN entries appear, sorted among the others, and no later word
        ' is dropped to make room.
        Assert.Equal({"FOG", "RAIN", "RAIN", "SNOW", "WIND"}, objOrder.ActivityDataTable.Cells.Cast(Of CCell).Select(Function(c) Label(c, "answer")))
        m_program.CloseWorksheet()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub LinedListsEachWordOverItsAnswerLines()
        OpenFromTree("Lined")
        PickWordList("Weather")
        Dim objLined As CLinedActivity = Activity(Of CLinedActivity)()
        ' Three answer lines per word, set before the cells are read.
        m_program.Ui(Sub() objLined.AnswerLines.NumberOfLines = "3")
        Dim colCells As List(Of CCell) = objLined.ActivityDataTable.Cells.Cast(Of CCell).ToList
        ' The question labels follow the working list's order exactly.
        Assert.Equal(WorkingWords(objLined), colCells.Select(Function(c) Label(c, "question")))
        ' Number labels run "1." through "20." in row order.
        Assert.Equal(Enumerable.Range(1, 20).Select(Function(i) i & "."), colCells.Select(Function(c) c.Labels("number").Text))
        Assert.All(colCells, Sub(c) Assert.Equal(3, c.Lines.Count))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' A word list typed into the wizard is saved to the word lists folder, and the matching sheet
    ''' made from it pairs each clue with its word on the answer key.
    ''' </summary>
    <Fact>
    Public Sub MatchingFromAWordListTypedInTheWizardPairsCluesWithWords()
        Dim astrFarm() As String = {"horse", "an animal you can ride", "cow", "an animal that gives milk", "sheep", "an animal that gives wool", _
                                    "goat", "an animal with horns", "hen", "a bird that lays eggs", "pig", "a pink animal that rolls in mud"}
        ' A random six-character suffix gives every run a new list name, so the File.Exists check
        ' cannot pass on a file left by an earlier run.
        Dim strList As String = "Farm " & Guid.NewGuid.ToString("N").Substring(0, 6)
        RunWizard("Matching", "On the Farm", strList, astrFarm)
        Assert.True(File.Exists(Path.Combine(Workspace.AppSettings.WordListsFolder, strList & ".vwl")))
        Dim objMatching As CMatchingActivity = Activity(Of CMatchingActivity)()
        Assert.Equal("On the Farm", objMatching.Headers.FirstPageHeader.Title.TitleText)
        ' Maps each upper-cased word to its clue, which keeps its original case.
        Dim colClues As Dictionary(Of String, String) = Enumerable.Range(0, 6).ToDictionary(Function(i) astrFarm(2 * i).ToUpperInvariant, Function(i) astrFarm(2 * i + 1))
        Dim colCells As List(Of CCell) = objMatching.ActivityDataTable.Cells.Cast(Of CCell).ToList
        Assert.Equal(colClues.Keys.OrderBy(Function(s) s), colCells.Select(Function(c) Label(c, "answer")).OrderBy(Function(s) s))
        ' The question label is compared without upper-casing, so each clue must keep its case.
        Assert.All(colCells, Sub(c) Assert.Equal(colClues(Label(c, "answer")), c.Labels("question").Text))
        ' The word bank lists every word exactly once, in any order.
        Assert.Equal(colClues.Keys.OrderBy(Function(s) s), Upper(objMatching.MyWordBank.Table.Rows.Cast(Of CRow).SelectMany(Function(r) r.Labels.Cast(Of CLabel)).Select(Function(l) l.Text)).OrderBy(Function(s) s))
        AssertAnswersShowAndHide()
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' A word added in the grid's Bad Word Checker editor is looked for at once: Alphabet Soup
    ''' reads its rows, Decoding its coded questions. Both warn and tell the user to generate again.
    ''' </summary>
    <Fact>
    Public Sub BadWordAddedInTheGridEditorIsReported()
        ' The Finally block clears BadWordList even when an assertion fails, because AppSettings
        ' outlives this test.
        Try
            OpenFromTree("Alphabet Soup")
            PickWordList("Weather")
            m_program.Drive("FBadWordOptions", Sub(frm)
                                                   Dim objOptions As FBadWordOptions = CType(frm, FBadWordOptions)
                                                   objOptions.cboBadWords.Text = "rainbow"
                                                   ' Fires the combo box's key-up handler with Enter,
                                                   ' the step that adds the typed word to the dialog.
                                                   CallPrivate(objOptions, "cboBadWords_KeyUp", objOptions.cboBadWords, New KeyEventArgs(Keys.Enter))
                                                   objOptions.btnOk.PerformClick()
                                               End Sub)
            m_program.Ui(Sub()
                             Dim objGrid As PropertyGrid = Workspace.ActiveActivity.GetPropertyGrid
                             Dim objItem As GridItem = objGrid.SelectedGridItem
                             ' Climbs to the root grid item, so the category can be found
                             ' whichever item is selected.
                             Do While objItem.Parent IsNot Nothing
                                 objItem = objItem.Parent
                             Loop
                             objItem.GridItems("Bad Word Checker").GridItems("Bad Word List").Select()
                             ' With the Bad Word List item selected, presses the first visible
                             ' button among the grid's child controls.
                             ProgramFixture.AllControls(objGrid).OfType(Of Button).First(Function(b) b.Visible).PerformClick()
                         End Sub)
            ' Passing the stored entry through MUtilities.SimpleCrypt must give back "rainbow".
            Assert.Equal({"rainbow"}, Workspace.AppSettings.BadWordList.Cast(Of CWordItem).Select(Function(w) MUtilities.SimpleCrypt(w.Word)))
            Assert.Contains(m_program.Messages, Function(m) m.Contains("1 bad word found"))

            OpenFromTree("Decoding")
            PickWordList("Weather")
            Dim objDecoding As CDecodingActivity = Activity(Of CDecodingActivity)()
            ' Takes the first three characters of the first coded question.
            Dim strCoded As String = objDecoding.ActivityDataTable.Cells(0).Labels("question").Text.Substring(0, 3)
            ' Stores those characters, lower-cased, in the same SimpleCrypt form, so the check
            ' must now find them inside the coded question.
            Workspace.AppSettings.BadWordList(0).Word = MUtilities.SimpleCrypt(strCoded.ToLower)
            ' Cleared so any message after this point comes from the steps below.
            SyncLock m_program.Messages
                m_program.Messages.Clear()
            End SyncLock
            ' With checking turned off, an explicit BadWordCheck call must produce no message.
            m_program.Ui(Sub() objDecoding.BadWordChecker.BadWordCheck = "No")
            m_program.Ui(Sub() objDecoding.BadWordCheck())
            Assert.Empty(m_program.Messages)
            ' Switching checking back on is enough to run the check; no explicit call follows
            ' before the message is expected.
            m_program.Ui(Sub() objDecoding.BadWordChecker.BadWordCheck = "Yes")
            Assert.Contains(m_program.Messages, Function(m) m.Contains("bad word"))
            Assert.Empty(m_program.TakeErrors())
        Finally
            Workspace.AppSettings.BadWordList.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Words that share no letter cannot cross: the grid keeps one and the user is told which word
    ''' was left out.
    ''' </summary>
    <Theory>
    <InlineData("Crossword")>
    <InlineData("Framework")>
    Public Sub WordThatCannotCrossIsReportedAsUnplaced(ByVal strKind As String)
        ' "cat" and "dog" share no letter, so at most one of them can be placed.
        WriteWordList("No Common Letters", "cat", "a pet that purrs", "dog", "a pet that barks")
        OpenFromTree(strKind)
        PickWordList("No Common Letters")
        Dim objActivity As CWordListActivity = Activity(Of CWordListActivity)()
        ' The grid is read by reflection because the activity is typed only as CWordListActivity.
        Dim colGrid As List(Of String) = Runs(Letters(CType(Field(objActivity, "CrosswordTable"), CTable)))
        Assert.Single(colGrid)
        ' Whichever word is in the grid, the message must name the other one.
        Dim strLeftOut As String = If(colGrid(0) = "CAT", "dog", "cat")
        Assert.Contains(m_program.Messages, Function(m) m.Contains("could not be placed in the " & strKind) AndAlso m.Contains(strLeftOut))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A word list file without words is refused, and the worksheet stays empty.</summary>
    <Fact>
    Public Sub EmptyWordListIsRefused()
        ' A WordList element with no items inside it.
        File.WriteAllText(Path.Combine(Workspace.AppSettings.WordListsFolder, "Nothing Yet.vwl"), "<?xml version=""1.0"" encoding=""utf-8""?><WordList xmlns=""Northwind Learning"" />")
        OpenFromTree("Lined")
        PickWordList("Nothing Yet")
        Assert.Contains(m_program.Messages, Function(m) m.Contains("The word list cannot be opened"))
        ' The worksheet keeps no words after refusing the list.
        Assert.Equal(0, Activity(Of CLinedActivity).WorkingWordList.Count)
        Assert.Empty(m_program.TakeErrors())
    End Sub

End Class
