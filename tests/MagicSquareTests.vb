Imports System.Linq

Public Class MagicSquareTests

    ''' <summary>
    ''' A magic square worksheet of the given size over intWords numbered words and clues.
    ''' </summary>
    Private Shared Function NewActivity(ByVal strSize As String, ByVal intWords As Integer) As CMagicSquareActivity
        Dim objActivity As New CMagicSquareActivity
        ' A size change regenerates the worksheet; here the words are set up first.
        objActivity.LoadingProperties = True
        objActivity.General.MagicSquareSize = strSize
        objActivity.LoadingProperties = False
        For intWord As Integer = 1 To intWords
            Dim objWordItem As New CWordItem
            objWordItem.Word = "word" & intWord
            objWordItem.Clue = "clue " & intWord
            objActivity.WorkingWordList.Add(objWordItem)
        Next
        Return objActivity
    End Function

    ''' <summary>
    ''' Each box as "letter=number" in reading order, with the letter as generated (before any case).
    ''' </summary>
    Private Shared Function Boxes(ByVal objActivity As CMagicSquareActivity) As String()
        Return objActivity.ActivityDataTable.Cells.Cast(Of CCell)() _
            .Select(Function(c) c.Labels("letter").OriginalTextCase & "=" & c.Labels("number").Text).ToArray()
    End Function

    <Theory>
    <InlineData("3x3", 3, 15)>
    <InlineData("4x4", 4, 34)>
    Public Sub GeneratedSquareIsMagicAndUsesEachAnswerOnce(ByVal strSize As String, ByVal n As Integer, ByVal intSum As Integer)
        Dim objActivity = NewActivity(strSize, 20)
        objActivity.GenerateActivityData()

        Dim objCells = objActivity.ActivityDataTable.Cells.Cast(Of CCell)().ToArray()
        Assert.Equal(n * n, objCells.Length)
        Dim intValue(n - 1, n - 1) As Integer
        For i As Integer = 0 To n * n - 1
            Assert.Equal(ChrW(65 + i).ToString, objCells(i).Labels("letter").Text)
            intValue(i \ n, i Mod n) = CInt(objCells(i).Labels("number").Text)
        Next
        Assert.Equal(Enumerable.Range(1, n * n), intValue.Cast(Of Integer)().OrderBy(Function(v) v))

        Dim lines As New List(Of Integer)
        For k As Integer = 0 To n - 1
            Dim r = k
            lines.Add(Enumerable.Range(0, n).Sum(Function(c) intValue(r, c)))
            lines.Add(Enumerable.Range(0, n).Sum(Function(c) intValue(c, r)))
        Next
        lines.Add(Enumerable.Range(0, n).Sum(Function(d) intValue(d, d)))
        lines.Add(Enumerable.Range(0, n).Sum(Function(d) intValue(d, n - 1 - d)))
        Assert.All(lines, Sub(s) Assert.Equal(intSum, s))

        ' Clue k is answered by the word whose box holds k: each word answers exactly one clue.
        Dim objClues = objActivity.GetClueList()
        Assert.Equal(n * n, objClues.Count)
        For i As Integer = 0 To n * n - 1
            Assert.Equal(objActivity.WorkingWordList(i).Word, objClues(intValue(i \ n, i Mod n) - 1).Word)
        Next
    End Sub

    <Fact>
    Public Sub TooFewWordsMakeNoSquare()
        Dim objActivity = NewActivity("3x3", 8)
        objActivity.GenerateActivityData()
        Assert.Equal(0, objActivity.ActivityDataTable.Cells.Count)
    End Sub

    ''' <summary>
    ''' Needs the main window the program runs in (settings, progress bar, drawing surface).
    ''' </summary>
    <Fact>
    Public Sub SavedSquareReopensAsSaved()
        MStart.Workspace = New FWorkspace
        MStart.Workspace.Show()
        Dim objSaved = NewActivity("4x4", 16)
        objSaved.GenerateActivityData()
        Dim strPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vws")
        Try
            Assert.True(objSaved.SaveDataToXML(strPath, False))
            MStart.Workspace.LoadActivity("Magic Square", strPath)

            Dim objOpened = Assert.IsType(Of CMagicSquareActivity)(MStart.Workspace.ActiveActivity)
            Assert.Equal("4x4", objOpened.General.MagicSquareSize)
            Assert.Equal(Boxes(objSaved), Boxes(objOpened))
            Assert.Equal(objSaved.GetClueList().Cast(Of CWordItem)().Select(Function(w) w.Clue), _
                         objOpened.GetClueList().Cast(Of CWordItem)().Select(Function(w) w.Clue))
        Finally
            File.Delete(strPath)
        End Try
    End Sub

End Class
