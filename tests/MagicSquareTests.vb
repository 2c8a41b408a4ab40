Imports System.Linq
Imports System.Data

''' <summary>
''' The square's rule, and save and reopen through the running program (see ProgramFixture). The
''' worksheets are built on the program's UI thread: Mono's forms must not be made on two threads
''' at once.
''' </summary>
<Collection("Program")>
Public Class MagicSquareTests

    ''' <summary>
    ''' The shared fixture of the "Program" collection. Ui runs a function on the program's UI
    ''' thread and hands back its result, and TakeErrors returns errors the program reported.
    ''' </summary>
    Private ReadOnly m_program As ProgramFixture

    ''' <summary>
    ''' xUnit passes in the one ProgramFixture instance the collection shares.
    ''' </summary>
    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
    End Sub

    ''' <summary>
    ''' A magic square worksheet of the given size over intWords numbered words and clues.
    ''' </summary>
    Private Function NewActivity(ByVal strSize As String, ByVal intWords As Integer) As CMagicSquareActivity
        ' Only the constructor runs on the UI thread; the size and word setup below run on the
        ' test thread.
        Dim objActivity = m_program.Ui(Function() New CMagicSquareActivity)
        ' A size change regenerates the worksheet; here the words are set up first.
        objActivity.LoadingProperties = True
        objActivity.General.MagicSquareSize = strSize
        objActivity.LoadingProperties = False
        ' Words are numbered from 1, so word k sits at WorkingWordList(k - 1).
        For intWord As Integer = 1 To intWords
            Dim objWordItem As New CWordItem
            objWordItem.Word = "word" & intWord
            objWordItem.Clue = "clue " & intWord
            objActivity.WorkingWordList.Add(objWordItem)
        Next
        Return objActivity
    End Function

    <Theory>
    <InlineData("3x3", 3, 15)>
    <InlineData("4x4", 4, 34)>
    Public Sub GeneratedSquareIsMagicAndUsesEachAnswerOnce(ByVal strSize As String, ByVal n As Integer, ByVal intSum As Integer)
        Dim objActivity = NewActivity(strSize, 20)
        objActivity.GenerateActivityData()

        ' Cells come in row-major order: index i is row i \ n, column i Mod n. For n = 3 and i = 5
        ' that is row 1, column 2, lettered "F" (65 + 5).
        Dim objCells = objActivity.ActivityDataTable.Cells.Cast(Of CCell)().ToArray()
        Assert.Equal(n * n, objCells.Length)
        Dim intValue(n - 1, n - 1) As Integer
        For i As Integer = 0 To n * n - 1
            Assert.Equal(ChrW(65 + i).ToString, objCells(i).Labels("letter").Text)
            intValue(i \ n, i Mod n) = CInt(objCells(i).Labels("number").Text)
        Next
        ' The sorted numbers must be exactly 1 to n², so every number appears once.
        Assert.Equal(Enumerable.Range(1, n * n), intValue.Cast(Of Integer)().OrderBy(Function(v) v))

        Dim lines As New List(Of Integer)
        ' Each pass adds one row sum and one column sum; r copies k so the lambdas capture a local
        ' instead of the loop variable.
        For k As Integer = 0 To n - 1
            Dim r = k
            lines.Add(Enumerable.Range(0, n).Sum(Function(c) intValue(r, c)))
            lines.Add(Enumerable.Range(0, n).Sum(Function(c) intValue(c, r)))
        Next
        ' The two diagonals come last. Every line must reach n(n² + 1) / 2, which gives 15 for n =
        ' 3 and 34 for n = 4.
        lines.Add(Enumerable.Range(0, n).Sum(Function(d) intValue(d, d)))
        lines.Add(Enumerable.Range(0, n).Sum(Function(d) intValue(d, n - 1 - d)))
        Assert.All(lines, Sub(s) Assert.Equal(intSum, s))

        ' Clue k is answered by the word whose box holds k: each word answers exactly one clue.
        Dim objClues = objActivity.GetClueList()
        Assert.Equal(n * n, objClues.Count)
        For i As Integer = 0 To n * n - 1
            ' Word i sits in box i. The number v in that box picks clue v - 1, so a box 0 holding
            ' 8 means clue index 7 must carry word1.
            Assert.Equal(objActivity.WorkingWordList(i).Word, objClues(intValue(i \ n, i Mod n) - 1).Word)
        Next
    End Sub

    <Fact>
    Public Sub TooFewWordsMakeNoSquare()
        ' Eight words are one short of the nine boxes a 3x3 square needs.
        Dim objActivity = NewActivity("3x3", 8)
        objActivity.GenerateActivityData()
        Assert.Equal(0, objActivity.ActivityDataTable.Cells.Count)
    End Sub

    ''' <summary>
    ''' The size, each box as "letter=number" (the letter as generated, before any case) and the
    ''' clues in clue order.
    ''' </summary>
    Private Shared Function Describe(ByVal objActivity As CMagicSquareActivity) As String()
        ' Saved and reopened worksheets are compared through this array. OriginalTextCase keeps a
        ' case setting from making equal letters look different.
        Return {objActivity.General.MagicSquareSize} _
            .Concat(objActivity.ActivityDataTable.Cells.Cast(Of CCell)() _
                    .Select(Function(c) c.Labels("letter").OriginalTextCase & "=" & c.Labels("number").Text)) _
            .Concat(objActivity.GetClueList().Cast(Of CWordItem)().Select(Function(w) w.Clue)).ToArray()
    End Function

    <Fact>
    Public Sub SavedSquareReopensAsSaved()
        ' GUID names keep runs from clashing in the shared temp folder.
        Dim strList = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vwl")
        Dim strPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vws")
        ' A DataSet named "WordList" holding an "Item" table with these four columns is the
        ' word-list XML that LoadWordList is given.
        Dim objWords As New DataTable("Item")
        For Each strColumn In {"Word", "Level", "Classification", "Clue"}
            objWords.Columns.Add(strColumn)
        Next
        ' Sixteen words exactly fill a 4x4 square.
        For intWord As Integer = 1 To 16
            objWords.Rows.Add("word" & intWord, "", "", "clue " & intWord)
        Next
        Dim objSet As New DataSet("WordList")
        objSet.Tables.Add(objWords)
        objSet.WriteXml(strList)
        ' This result is dropped; the last assertion expects the later call to return nothing.
        m_program.TakeErrors()
        Try
            ' Loading, saving and describing all happen inside one call on the UI thread.
            Dim astrSaved = m_program.Ui(Function()
                                             MStart.Workspace.LoadActivity("Magic Square")
                                             Dim objSaved = CType(MStart.Workspace.ActiveActivity, CMagicSquareActivity)
                                             objSaved.General.MagicSquareSize = "4x4"
                                             objSaved.Display.LoadWordList(strList)
                                             objSaved.SaveDataToXML(strPath, False)
                                             Return Describe(objSaved)
                                         End Function)
            Dim astrOpened = m_program.Ui(Function()
                                              ' Passing strPath opens the saved worksheet instead
                                              ' of a new one.
                                              MStart.Workspace.LoadActivity("Magic Square", strPath)
                                              Return Describe(CType(MStart.Workspace.ActiveActivity, CMagicSquareActivity))
                                          End Function)
            ' One size entry, sixteen boxes and sixteen clues.
            Assert.Equal(1 + 16 + 16, astrSaved.Length)
            Assert.Equal(astrSaved, astrOpened)
            Assert.Empty(m_program.TakeErrors())
        Finally
            ' Both temp files are deleted even when an assertion fails.
            File.Delete(strList)
            File.Delete(strPath)
        End Try
    End Sub

End Class
