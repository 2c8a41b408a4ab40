Imports System.ComponentModel
Imports System.Linq
Imports System.Reflection
Imports System.Xml

Public Class PropertyGroupTests

    ''' <summary>
    ''' The events a group raises while setter runs: G generate, R refresh, S+size square size.
    ''' </summary>
    Private Shared Function Fired(ByVal objGroup As CPropertiesBase, ByVal setter As Action) As String
        Dim strEvents As String = String.Empty
        AddHandler objGroup.DocumentGenerate, Sub(s, e) strEvents &= "G"
        AddHandler objGroup.DocumentRefresh, Sub(s, e) strEvents &= "R"
        AddHandler objGroup.ChangeSquareSize, Sub(s, e) strEvents &= "S" & e.Size
        setter()
        Return strEvents
    End Function

    Private Shared Function CallPrivate(ByVal objActivity As CActivity, ByVal strMethod As String, ByVal ParamArray arrArguments() As Object) As Object
        Return objActivity.GetType.GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(objActivity, arrArguments)
    End Function

    ''' <summary>
    ''' Punctuation marks are read only by GenerateActivityData, hints by ProcessHints inside the
    ''' layout that Refresh repeats, and the grid square size by the activity's ChangeSquareSize.
    ''' </summary>
    <Fact>
    Public Sub SettersFireWhatTheirReadersNeed()
        Dim objPunctuation As New CPunctuationItemProperties
        Assert.Equal("G", Fired(objPunctuation, Sub() objPunctuation.Periods = "No"))
        Dim objHints As New CHintsProperties
        Assert.Equal("R", Fired(objHints, Sub() objHints.Hints = "First Letter"))
        Dim objGrid As New CGridProperties
        Assert.Equal("S16", Fired(objGrid, Sub() objGrid.GridSquareSize = "16"))
    End Sub

    <Fact>
    Public Sub InvalidFontOrColorIsIgnored()
        Dim objBank As New CWordBankPropertiesA
        Dim strFont As String = objBank.WordBankFont
        Assert.Equal("", Fired(objBank, Sub() objBank.WordBankFont = "no such font, 12pt"))
        Assert.Equal(strFont, objBank.WordBankFont)
        Assert.Equal("", Fired(objBank, Sub() objBank.WordBankColor = "no such color"))
        Assert.Equal(Color.Black.ToArgb, objBank.MyWordBankColor.ToArgb)
        Assert.Equal("R", Fired(objBank, Sub() objBank.WordBankColor = "Red"))
        Assert.Equal(Color.Red.ToArgb, objBank.MyWordBankColor.ToArgb)
    End Sub

    <Theory>
    <InlineData("150", "100")>
    <InlineData("2", "5")>
    <InlineData("many", "25")>
    Public Sub MaximumWordsIsClampedOrDefaulted(ByVal strValue As String, ByVal strStored As String)
        Dim objGeneral As New CWordShapesProperties
        objGeneral.ActivityMaximumWords = strValue
        Assert.Equal(strStored, objGeneral.ActivityMaximumWords)
    End Sub

    ''' <summary>
    ''' A number with a fraction, or too large for a whole number, is stored by every kind as a
    ''' whole number in 5..100, which GetMaximumWords reads back with Integer.Parse.
    ''' </summary>
    <Theory>
    <InlineData("12.5")>
    <InlineData("99999999999")>
    Public Sub MaximumWordsOfEveryKindIsStoredAsAWholeNumber(ByVal strValue As String)
        For Each objType As Type In GetType(CPropertiesBase).Assembly.GetTypes()
            Dim objProperty As PropertyInfo = objType.GetProperty("ActivityMaximumWords")
            If objProperty Is Nothing Then Continue For
            Dim objGroup As Object = Activator.CreateInstance(objType)
            objProperty.SetValue(objGroup, strValue)
            Assert.InRange(Integer.Parse(CStr(objProperty.GetValue(objGroup))), 5, 100)
        Next
    End Sub

    ''' <summary>
    ''' A pick list that left out a property's default would show a value the drop-down cannot
    ''' offer again.
    ''' </summary>
    <Fact>
    Public Sub EveryPickListHoldsItsPropertysDefault()
        For Each objType As Type In GetType(CPropertiesBase).Assembly.GetTypes()
            If Not objType.IsSubclassOf(GetType(CPropertiesBase)) OrElse objType.IsAbstract OrElse objType.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Dim objGroup As Object = Activator.CreateInstance(objType)
            For Each objProperty As PropertyDescriptor In TypeDescriptor.GetProperties(objGroup)
                If objProperty.PropertyType Is GetType(String) AndAlso objProperty.Converter.GetStandardValuesSupported(Nothing) Then
                    Dim strDefault As String = CStr(objProperty.GetValue(objGroup))
                    Assert.True(objProperty.Converter.GetStandardValues(Nothing).Cast(Of Object).Contains(strDefault), _
                                objType.Name & "." & objProperty.Name & " = """ & strDefault & """ is not in " & objProperty.Converter.GetType.Name)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The crossword writes its clue and word bank groups through SavePropertiesEx; its own loader
    ''' must find the nested headings and border settings, three levels down.
    ''' </summary>
    <Fact>
    Public Sub GroupsSavedByTheCrosswordLoadBack()
        Dim objSaved As New CCrosswordActivity
        objSaved.LoadingProperties = True
        objSaved.Clues.Headings.CluesHeadingAcross = "Horizontal"
        objSaved.WordBank.WordBankColumns = "2"
        objSaved.WordBank.WBBorder.WordBankBorderWidth = "3"
        objSaved.Hints.Hints = "First Letter"
        Dim strPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Try
            Using objWriter As New XmlTextWriter(strPath, System.Text.Encoding.Unicode)
                objWriter.WriteStartElement("Settings", "Schoolhouse Technologies")
                objWriter.WriteStartElement("ApplicationInfo")
                objWriter.WriteElementString("Version", "3.0.0")
                objWriter.WriteEndElement()
                objSaved.SaveSpecificProperties(objWriter, True)
                objWriter.WriteEndElement()
            End Using
            Dim objOpened As New CCrosswordActivity
            CallPrivate(objOpened, "LoadActivitySettings", strPath, True)
            Assert.Equal("Horizontal", objOpened.Clues.Headings.CluesHeadingAcross)
            Assert.Equal("2", objOpened.WordBank.WordBankColumns)
            Assert.Equal("3", objOpened.WordBank.WBBorder.WordBankBorderWidth)
            Assert.Equal("First Letter", objOpened.Hints.Hints)
        Finally
            File.Delete(strPath)
        End Try
    End Sub

    ''' <summary>
    ''' Cutting every third word in the editor gives the blanks, answers and word bank the cloze
    ''' activity lays out.
    ''' </summary>
    <Fact>
    Public Sub ClozeEditorCutsAreLaidOutByTheActivity()
        Dim objActivity As New CClozeActivity
        objActivity.TextBlock.Text = "The cat sat on the mat."
        Using objEditor As New FClozeEditor
            objEditor.LoadCloze(objActivity.TextBlock.Text, objActivity.General)
            objEditor.cboIncrement.SelectedItem = "3"
            Assert.Equal("2 words cut: sat, mat", objEditor.SaveCloze(objActivity.General))
        End Using
        objActivity.AddNewPage()
        CallPrivate(objActivity, "ActivityLayout")

        Assert.Equal({"sat", "mat"}, objActivity.CutWordList.Cast(Of CWordItem).Select(Function(w) w.Word))
        Dim strSpace As String = ChrW(&HA0)
        Assert.Equal("The cat (1)" & strSpace & "____ on the (2)" & strSpace & "____.", objActivity.ModifiedTextPages(0).TextLines(0).Text)
        Assert.Equal("The cat (1)" & strSpace & "sat on the (2)" & strSpace & "mat.", objActivity.TextPages(0).TextLines(0).Text)
    End Sub

    ''' <summary>
    ''' Reopening the editor marks the words the cloze text has cut; a cloze text made from
    ''' another passage marks none.
    ''' </summary>
    <Fact>
    Public Sub ClozeEditorRecoversTheCutWords()
        Dim strText As String = "Don't cut well-known words," & vbCrLf & "cut (these) ones."
        Dim strCloze As String = String.Empty, strAnswer As String = String.Empty, strCut As String = String.Empty
        Dim arrCut() As Boolean = {True, False, True, False, False, True, False}
        FClozeEditor.BuildCloze(strText, arrCut, "Longer", False, strCloze, strAnswer, strCut)
        Assert.Equal("_________ cut _________ words," & vbCrLf & "cut (_________) ones.", strCloze)
        Assert.Equal("Don't|well-known|these", strCut)
        Assert.Equal(arrCut, FClozeEditor.GetCutWords(strText, strCloze))
        Assert.DoesNotContain(True, FClozeEditor.GetCutWords("Another text entirely here.", strCloze))
    End Sub

End Class
