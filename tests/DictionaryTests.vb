Imports System.Reflection

''' <summary>
''' The shipped clue dictionary (Dictionaries\dictionary.txt beside the program), loaded and
''' searched by the dictionary dialog's own code.
''' </summary>
Public Class DictionaryTests

    <Fact>
    Public Sub ShippedDictionaryFindsAWordOfAShippedWordList()
        ' Application.StartupPath is the test host's folder here, so the file the build copies beside
        ' the program (and the tests) is handed to the dialog's own loader directly.
        Dim strPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dictionaries", "dictionary.txt")
        Using frmDictionary As New FDictionary("Tide", New String(65842, 2) {})
            GetType(FDictionary).GetMethod("OpenDictionary", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmDictionary, New Object() {strPath})
            frmDictionary.InitiateDictionary()
            frmDictionary.GetDictionaryItem()

            Assert.Equal("the rise and fall of the sea twice a day", frmDictionary.GridControl.DataRows(0).Cells(0).Value)
        End Using
    End Sub

    ''' <summary>A word typed with a capital finds every definition the dictionary holds for it.</summary>
    <Fact>
    Public Sub ACapitalisedWordListsEveryDefinitionOfTheWord()
        Dim strPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dictionaries", "dictionary.txt")
        Using frmDictionary As New FDictionary("Balance", New String(65842, 2) {})
            GetType(FDictionary).GetMethod("OpenDictionary", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmDictionary, New Object() {strPath})
            frmDictionary.InitiateDictionary()
            frmDictionary.GetDictionaryItem()

            Assert.Equal("to keep steady without falling", frmDictionary.GridControl.DataRows(0).Cells(0).Value)
            Assert.Equal("the amount of money left in an account (noun)", frmDictionary.GridControl.DataRows(1).Cells(0).Value)
        End Using
    End Sub

End Class
