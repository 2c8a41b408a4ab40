Imports System.Linq
Imports System.Data

''' <summary>
''' Word-list worksheets made as a user makes them in the running program (see ProgramFixture): a
''' new worksheet from the Worksheets tree, then a shipped word list picked in its side panel, which
''' generates it. Each test checks what the page holds against the list, then the rules the kinds
''' rest on. Magic Square has its own tests (MagicSquareTests).
''' </summary>
<Collection("Program")>
Public Class WorksheetKindsBTests

    Private ReadOnly m_program As ProgramFixture

    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
    End Sub

    ''' <summary>
    ''' Opens a new worksheet of that kind and picks the list in its side panel as a double-click
    ''' does; strSetup (optional) then changes options as the property grid would.
    ''' </summary>
    Private Function Open(Of T As CWordListActivity)(ByVal strKind As String, Optional ByVal strList As String = "Weather", _
                                                  Optional ByVal actSetup As Action(Of T) = Nothing) As T
        m_program.TakeErrors()
        Return m_program.Ui(Function()
                                MStart.Workspace.LoadActivity(strKind, "")
                                MStart.Workspace.ActiveActivity.SelectDataFile(strList)
                                Dim objActivity = CType(MStart.Workspace.ActiveActivity, T)
                                If actSetup IsNot Nothing Then actSetup(objActivity)
                                Return objActivity
                            End Function)
    End Function

    Private Shared Function Words(ByVal objActivity As CWordListActivity) As List(Of String)
        Return objActivity.WorkingWordList.Cast(Of CWordItem)().Select(Function(w) w.Word.ToUpper).ToList
    End Function

    Private Shared Function Cells(ByVal objTable As CTable) As List(Of CCell)
        Return objTable.Cells.Cast(Of CCell)().ToList
    End Function

    Private Shared Function Sorted(ByVal strText As String) As String
        Return New String(strText.ToUpper.OrderBy(Function(c) c).ToArray)
    End Function

    <Fact>
    Public Sub WordSearchHidesEachWordInsideItsCapsule()
        Dim objSearch = Open(Of CWordSearchActivity)("Word Search")
        Dim objGrid = Cells(objSearch.WordSearchTable)
        Dim lstFound As New List(Of String)
        For Each objCapsule As CCapsule In objSearch.WordSearchTable.Capsules
            Dim objStart = objGrid(objCapsule.CellStart), objEnd = objGrid(objCapsule.CellEnd)
            ' The letters from the first cell to the last, one step at a time in the word's direction.
            Dim intLength = Math.Max(Math.Abs(objEnd.ColNumber - objStart.ColNumber), Math.Abs(objEnd.RowNumber - objStart.RowNumber)) + 1
            Dim intStep = If(intLength = 1, 0, (objCapsule.CellEnd - objCapsule.CellStart) \ (intLength - 1))
            lstFound.Add(String.Concat(Enumerable.Range(0, intLength).Select(Function(i) objGrid(objCapsule.CellStart + i * intStep).Labels(0).Text)))
            ' The answer key's sides run inside the letter cells, where the grid lines do not cover them.
            m_program.Ui(Sub() objCapsule.GetCapsuleDimensions(1, 0, 0))
            Dim sngCentreToSide = Math.Abs((objCapsule.LineL.X1 - objCapsule.X1) * (objCapsule.Y2 - objCapsule.Y1) - (objCapsule.LineL.Y1 - objCapsule.Y1) * (objCapsule.X2 - objCapsule.X1)) _
                                  / Math.Max(1.0F, CSng(Math.Sqrt((objCapsule.X2 - objCapsule.X1) ^ 2 + (objCapsule.Y2 - objCapsule.Y1) ^ 2)))
            If intLength > 1 Then Assert.InRange(sngCentreToSide, objStart.Width / 4, objStart.Width / 2 - 1)
        Next
        ' Words that found no room are named to the user (see ListsThatDoNotFitAreReported).
        Dim lstUnplaced = objSearch.UnplacedWordList.Cast(Of CWordItem)().Select(Function(w) w.Word.ToUpper)
        Assert.Equal(Words(objSearch).Except(lstUnplaced).OrderBy(Function(w) w), lstFound.OrderBy(Function(w) w))
        Assert.Empty(m_program.TakeErrors())

        ' Tools > Generate makes a new random layout of the same words.
        Dim strBefore = String.Concat(objGrid.Select(Function(c) c.Labels(0).Text))
        m_program.Click("btnGenerate")
        Assert.NotEqual(strBefore, String.Concat(Cells(objSearch.WordSearchTable).Select(Function(c) c.Labels(0).Text)))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WordJumblesScrambleEachAnswerAsTheOptionSays()
        Dim objJumbles = Open(Of CJumblesActivity)("Word Jumbles", "Ocean Life", Sub(a) a.General.JumbleType = "Reversed")
        Dim lstCells = Cells(objJumbles.ActivityDataTable)
        Assert.Equal(Words(objJumbles), lstCells.Select(Function(c) c.Labels("answer").Text.ToUpper))
        Assert.All(lstCells, Sub(c) Assert.Equal(StrReverse(c.Labels("answer").Text), c.Labels("question").Text))

        ' Changing the option in the grid regenerates the page: same letters, other order.
        m_program.Ui(Sub() objJumbles.General.JumbleType = "Scrambled")
        lstCells = Cells(objJumbles.ActivityDataTable)
        Assert.All(lstCells, Sub(c) Assert.Equal(Sorted(c.Labels("answer").Text), Sorted(c.Labels("question").Text)))
        Assert.Contains(lstCells, Function(c) c.Labels("answer").Text <> c.Labels("question").Text)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub SpiralHoldsEveryLetterOfTheListOnce()
        Dim objSpiral = Open(Of CSpiralActivity)("Spiral", "Action Words")
        Dim lstCells = Cells(objSpiral.SpiralTable)
        Assert.Equal(Sorted(String.Concat(Words(objSpiral))), Sorted(String.Concat(lstCells.Select(Function(c) c.Labels(1).Text))))
        Assert.Equal(Words(objSpiral).Count, lstCells.Where(Function(c) c.Labels(0).Text <> String.Empty).Count)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub MissingLettersBlankTheVowels()
        Dim objMissing = Open(Of CMissingLettersActivity)("Missing Letters", "Weather", Sub(a) a.MissingLetters.MissingLetters = "Vowels")
        Dim lstCells = Cells(objMissing.ActivityDataTable)
        Assert.Equal(Words(objMissing), lstCells.Select(Function(c) c.Labels("answer").Text.ToUpper))
        For Each objCell In lstCells
            Dim strAnswer = objCell.Labels("answer").Text.ToUpper
            Dim strExpected = String.Concat(strAnswer.Select(Function(ch) If("AEIOU".Contains(ch), "_", ch.ToString)))
            Assert.Equal(strExpected, objCell.Labels("question").Text.ToUpper.Replace(" _ ", "_").Replace("•", "_").Replace("-", "_"))
        Next
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub MultipleChoiceOffersTheClueWordUnderTheAnswerLetter()
        Dim objChoice = Open(Of CMultipleChoiceActivity)("Multiple Choice", "Ocean Life")
        Dim lstCells = Cells(objChoice.ActivityDataTable).Where(Function(c) c.Labels("clue").Text <> String.Empty).ToList
        Assert.Equal(Words(objChoice).Count, lstCells.Count)
        For Each objCell In lstCells
            Dim objWord = objChoice.WorkingWordList.Cast(Of CWordItem)().Single(Function(w) w.Clue = objCell.Labels("clue").Text)
            Dim strChoices = objCell.Labels("choices").Text
            Assert.Matches("^A\. .+   B\. .+   C\. .+   D\. .+$", strChoices.ToUpper)
            Assert.Contains(objCell.Labels("answer").Text.ToUpper & ". " & objWord.Word.ToUpper & "   ", strChoices.ToUpper & "   ")
        Next
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WordLinksJoinEachFirstPartToItsSecondPart()
        Dim objLinks = Open(Of CWordLinksActivity)("Word Links", "Action Words")
        Dim lstCells = Cells(objLinks.ActivityDataTable)
        Assert.Equal(Words(objLinks), lstCells.Select(Function(c) c.Labels("answer").Text.ToUpper))
        For intRow As Integer = 0 To lstCells.Count - 1
            ' The right-hand part linked to row intRow is the one whose connector points back to it.
            Dim strRow = CStr(intRow)
            Dim objSecond = lstCells.Single(Function(c) c.Labels("connector2").Tag1 = strRow)
            Assert.Equal(lstCells(intRow).Labels("answer").Text.ToUpper, (lstCells(intRow).Labels("wordlink1").Text & objSecond.Labels("wordlink2").Text).ToUpper)
        Next
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WordShapesDrawTallBoxesForTallLetters()
        Dim objShapes = Open(Of CWordShapesActivity)("Word Shapes", "Ocean Life")
        Dim lstCells = Cells(objShapes.ActivityDataTable)
        Assert.Equal(Words(objShapes), lstCells.Select(Function(c) String.Concat(c.Labels.Cast(Of CLabel)().Skip(1).Select(Function(l) l.Text)).ToUpper))
        Dim lstLetters = lstCells.SelectMany(Function(c) c.Labels.Cast(Of CLabel)().Skip(1)).ToList
        Dim sngShort = lstLetters.Min(Function(l) l.Height)
        ' b d f h k l t reach up and g j p q y reach down: their boxes are taller than the others.
        Assert.All(lstLetters, Sub(l) Assert.Equal("bdfhkltgjpqy".Contains(l.Text.ToLower), l.Height > sngShort))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' Frame keeps the outer two thirds of the grid and blanks its middle third, so the grid is a
    ''' frame of three by three equal blocks.
    ''' </summary>
    <Fact>
    Public Sub WordSearchFrameBlanksTheMiddleThird()
        Dim objSearch = Open(Of CWordSearchActivity)("Word Search", "Weather", Sub(a) a.Grid.GridShapes = "Frame")
        Dim intColumns = objSearch.MyGrid.Columns.Count, intRows = objSearch.MyGrid.Rows.Count
        Dim intFirstColumn = objSearch.MyGrid.Cells.Cast(Of CCell)().Min(Function(c) c.ColNumber)
        Dim lstBlank = Cells(objSearch.MyGrid).Where(Function(c) c.Blank).ToList
        Assert.Equal((intColumns - 2 * (intColumns \ 3)) * (intRows - 2 * (intRows \ 3)), lstBlank.Count)
        Assert.All(lstBlank, Sub(c)
                                 Assert.InRange(c.ColNumber - intFirstColumn, intColumns \ 3, intColumns - intColumns \ 3 - 1)
                                 Assert.InRange(c.RowNumber, intRows \ 3, intRows - intRows \ 3 - 1)
                                 Assert.Equal(String.Empty, c.Labels(0).Text)
                             End Sub)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' A bad word (kept encoded, as the Bad Word Checker's editor stores it) that the puzzle holds,
    ''' forward or backward, is reported when the list changes; one it does not hold, or any word
    ''' with the check off, is not.
    ''' </summary>
    <Theory>
    <InlineData("Word Jumbles")>
    <InlineData("Spiral")>
    <InlineData("Word Search")>
    Public Sub BadWordInThePuzzleIsReported(ByVal strKind As String)
        Dim objActivity = Open(Of CWordListActivity)(strKind, "Weather")
        ' Three letters the puzzle shows in a line: the start of its first jumble or grid row. The other
        ' word is too long to turn up among the random letters.
        Dim strPiece = m_program.Ui(Function()
                                        Select Case True
                                            Case TypeOf objActivity Is CJumblesActivity
                                                Return Cells(CType(objActivity, CJumblesActivity).ActivityDataTable)(0).Labels("question").Text
                                            Case TypeOf objActivity Is CSpiralActivity
                                                Return String.Concat(Cells(CType(objActivity, CSpiralActivity).SpiralTable).Select(Function(c) c.Labels(1).Text))
                                            Case Else
                                                Return String.Concat(Cells(CType(objActivity, CWordSearchActivity).MyGrid).Select(Function(c) c.Labels(0).Text))
                                        End Select
                                    End Function).Substring(0, 3)
        Dim objChecker = CType(CallByName(objActivity, "BadWordChecker", CallType.Get), CBadWordCheckProperties)
        Dim lstReported As New List(Of String)
        For Each strBadWord In {StrReverse(strPiece).ToLower, "qzxqzxqzx"}
            For Each strCheck In {"Yes", "No"}
                Dim strWord = strBadWord, strOn = strCheck
                SyncLock m_program.Messages
                    m_program.Messages.Clear()
                End SyncLock
                m_program.Ui(Sub()
                                 MStart.Workspace.AppSettings.BadWordList.Clear()
                                 MStart.Workspace.AppSettings.BadWordList.Add(New CWordItem With {.Word = MUtilities.SimpleCrypt(strWord)})
                                 objActivity.LoadingProperties = True
                                 objChecker.BadWordCheck = strOn
                                 objActivity.LoadingProperties = False
                                 objChecker.BadWordCheckOptions = objChecker.BadWordCheckOptions & " "
                             End Sub)
                SyncLock m_program.Messages
                    If m_program.Messages.Any(Function(m) m.Contains("bad word")) Then lstReported.Add(strWord & "/" & strOn)
                End SyncLock
            Next
        Next
        m_program.Ui(Sub() MStart.Workspace.AppSettings.BadWordList.Clear())
        Assert.Equal({StrReverse(strPiece).ToLower & "/Yes"}, lstReported)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' A word longer than the grid is left out and named to the user; an empty list file is
    ''' refused with a message and leaves the worksheet empty.
    ''' </summary>
    <Fact>
    Public Sub ListsThatDoNotFitAreReported()
        Dim strLong = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vwl")
        Dim strEmpty = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vwl")
        Dim objWords As New DataTable("Item")
        For Each strColumn In {"Word", "Level", "Classification", "Clue"}
            objWords.Columns.Add(strColumn)
        Next
        Dim objSet As New DataSet("WordList")
        objSet.Tables.Add(objWords)
        objSet.WriteXml(strEmpty)
        objWords.Rows.Add("cat", "", "", "a pet")
        objWords.Rows.Add("extraordinarily", "", "", "very much")
        objWords.Rows.Add("dog", "", "", "another pet")
        objSet.WriteXml(strLong)
        Try
            SyncLock m_program.Messages
                m_program.Messages.Clear()
            End SyncLock
            Dim objSearch = Open(Of CWordSearchActivity)("Word Search", "Weather", Sub(a)
                                                                                    a.Grid.GridColumns = "10"
                                                                                    a.Grid.GridRows = "10"
                                                                                End Sub)
            m_program.Ui(Sub() objSearch.Display.LoadWordList(strLong))
            Assert.Equal(2, objSearch.WordSearchTable.Capsules.Count)
            Assert.Contains(m_program.Messages, Function(m) m.Contains("could not be placed") AndAlso m.Contains("extraordinarily"))

            m_program.Ui(Sub()
                             MStart.Workspace.LoadActivity("Word Jumbles", "")
                             CType(MStart.Workspace.ActiveActivity, CJumblesActivity).Display.LoadWordList(strEmpty)
                         End Sub)
            Assert.Contains(m_program.Messages, Function(m) m.Contains("cannot be opened"))
            Assert.Equal(0, m_program.Ui(Function() CType(MStart.Workspace.ActiveActivity, CJumblesActivity).WorkingWordList.Count))
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strLong)
            File.Delete(strEmpty)
        End Try
    End Sub

End Class
