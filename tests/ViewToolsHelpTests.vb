Imports System.ComponentModel
Imports System.Data
Imports System.Reflection
Imports System.Xml

''' <summary>
''' The View, Tools and Help commands, the property grid's editors and the exit, each run through
''' the running program as a user runs them: menu and toolbar items are clicked by name, the
''' dialogs they open are driven through their controls, and grid values are edited with the
''' grid's own ellipsis button.
''' </summary>
<Collection("Program")>
Public Class ViewToolsHelpTests
    Implements IDisposable

    ''' <summary>
    ''' One running program is shared by every test class in the "Program" collection, so a
    ''' worksheet, setting, dialog handler or message left by one test is still there for the next;
    ''' the constructor and Dispose reset what these tests touch.
    ''' </summary>
    Private ReadOnly m_program As ProgramFixture
    ''' <summary>The dialog types this test has handlers for; a handler left unused is removed at the end.</summary>
    Private ReadOnly m_lstDriven As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test: errors gathered
    ''' earlier are taken and dropped, and the message list is emptied, so the closing Assert.Empty
    ''' and Messages checks see only this test's output.
    ''' </summary>
    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
        m_program.TakeErrors()
        m_program.Messages.Clear()
    End Sub

    ''' <summary>Closes every worksheet tab without saving, so each test starts from none.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The handler table is also read by the thread that answers dialogs, so it is changed only
        ' under its lock; removing every type this test registered drops any handler its dialog
        ' never took, which would otherwise answer a later test's dialog.
        SyncLock m_program.Handlers
            For Each strType As String In m_lstDriven
                m_program.Handlers.Remove(strType)
            Next
        End SyncLock
        ' Each close below may ask whether to save a changed worksheet; the answer "No" closes it
        ' unsaved, and "OK" is put back afterwards as the standing answer for the next test.
        m_program.Answer = "No"
        m_program.Ui(Sub()
                         ' Selecting a worksheet tab other than the start page first makes
                         ' btnClose act on that worksheet, and the loop repeats until Activities
                         ' is empty, one close per pass.
                         Do While Workspace.Activities.Count > 0
                             Workspace.tabWorkspace.SelectedTab = Workspace.tabWorkspace.TabPages.Cast(Of Crownwood.DotNetMagic.Controls.TabPage).First(Function(t) t.Title <> "Start Page")
                             ProgramFixture.FindItem(Workspace, "btnClose").PerformClick()
                         Loop
                     End Sub)
        m_program.Answer = "OK"
    End Sub

    Private Shared ReadOnly Property Workspace As FWorkspace
        Get
            Return MStart.Workspace
        End Get
    End Property

    ''' <summary>
    ''' The worksheet in front, which after OpenWorksheet is the one just opened.
    ''' </summary>
    Private Shared ReadOnly Property Activity As CActivity
        Get
            Return MStart.Workspace.ActiveActivity
        End Get
    End Property

    ''' <summary>
    ''' Opens a new worksheet of the kind on the UI thread and, for a word-list kind, loads a list
    ''' of intWords words (the ocean words first, then made-up ones).
    ''' </summary>
    Private Sub OpenWorksheet(ByVal strKind As String, Optional ByVal intWords As Integer = 12, Optional ByVal setup As Action(Of CActivity) = Nothing)
        ' A fresh temporary path for each call, so calls never share a list file; the Finally
        ' below deletes it.
        Dim strList As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".vwl")
        Dim astrOcean() As String = {"octopus", "whale", "coral", "shark", "seal", "crab", "squid", "tide", "reef", "shell", "turtle", "walrus"}
        ' With a table named "Item" inside a data set named "WordList", WriteXml writes a WordList
        ' root holding one Item element per row, with Word, Level, Classification and Clue
        ' elements.
        Dim objWords As New DataTable("Item")
        For Each strColumn In {"Word", "Level", "Classification", "Clue"}
            objWords.Columns.Add(strColumn)
        Next
        For intWord As Integer = 0 To intWords - 1
            ' Past the twelve ocean words, names are "sea" plus two letters from (intWord \ 26)
            ' Mod 26 and intWord Mod 26, since \ binds tighter than Mod: word 12 gives "seaam" and
            ' word 30 gives "seabe", all distinct below 676 words.
            Dim strWord As String = If(intWord < astrOcean.Length, astrOcean(intWord), "sea" & ChrW(AscW("a"c) + intWord \ 26 Mod 26) & ChrW(AscW("a"c) + intWord Mod 26))
            objWords.Rows.Add(strWord, "", "", "clue for " & strWord)
        Next
        Dim objSet As New DataSet("WordList")
        objSet.Tables.Add(objWords)
        objSet.WriteXml(strList)
        Try
            ' Setup runs after the worksheet is created but before its word list loads, so
            ' settings such as the maximum word count are in place when the words arrive; kinds
            ' that are not CWordListActivity get no list.
            m_program.Ui(Sub()
                             Workspace.LoadActivity(strKind)
                             If setup IsNot Nothing Then setup(Activity)
                             If TypeOf Activity Is CWordListActivity Then CType(Activity, CWordListActivity).Display.LoadWordList(strList)
                         End Sub)
        Finally
            ' The list file is read only inside the Ui call above, so it can be deleted as soon as
            ' that returns, and it is deleted even when loading throws.
            File.Delete(strList)
        End Try
    End Sub

    Private Function PageImage() As Bitmap
        ' The page picture is copied into a new Bitmap on the UI thread, so the caller owns pixels
        ' that a later redraw of picPage cannot change; Find throws if no picPage control exists.
        Return m_program.Ui(Function() New Bitmap(CType(Activity.GetDisplay.Controls.Find("picPage", True)(0), PictureBox).Image))
    End Function

    ''' <summary>The pixels of the page in the answer-key colour (red).</summary>
    Private Function RedPixels() As Integer
        ' GetPixel walks every pixel once, so the cost grows with page size and zoom.
        Dim objImage As Bitmap = PageImage()
        Dim intCount As Integer = 0
        For intX As Integer = 0 To objImage.Width - 1
            For intY As Integer = 0 To objImage.Height - 1
                Dim objPixel As Color = objImage.GetPixel(intX, intY)
                ' Only strongly red pixels count: pure red (255, 0, 0) passes, while black, white
                ' and greys fail because their green and blue are not below 90.
                If objPixel.R > 200 AndAlso objPixel.G < 90 AndAlso objPixel.B < 90 Then intCount += 1
            Next
        Next
        Return intCount
    End Function

    Private Function Item(ByVal strName As String) As ToolStripItem
        Return m_program.Ui(Function() ProgramFixture.FindItem(Workspace, strName))
    End Function

    ''' <summary>Hands the next dialog of that type to the action, once.</summary>
    Private Sub Drive(ByVal strType As String, ByVal action As Action(Of Form))
        ' The type is recorded so that Dispose removes the handler if no dialog of that type
        ' opened during the test.
        m_lstDriven.Add(strType)
        m_program.Drive(strType, action)
    End Sub

    Private Shared Function Controls(Of T As Control)(ByVal frm As Control) As List(Of T)
        Return ProgramFixture.AllControls(frm).OfType(Of T)().ToList
    End Function

    ''' <summary>Answers Mono's file dialog with a file, as a user types its name and presses Open.</summary>
    Private Sub DriveFileDialog(ByVal strFile As String)
        ' "DialogForm" is the type name of the form Mono shows for a file dialog, and up to five
        ' presses of Open are tried.
        Drive("DialogForm", Sub(frm) PressOpenSoon(frm, strFile, 5))
    End Sub

    ''' <summary>
    ''' Mono's dialog fills its file list and thumbnails on another thread once it shows; Open
    ''' pressed meanwhile may be ignored or deadlock in Mono, so Open is pressed after a pause, and
    ''' again while the dialog stays up.
    ''' </summary>
    Private Shared Sub PressOpenSoon(ByVal frm As Form, ByVal strFile As String, ByVal intTries As Integer)
        ' A Timer with Interval and Tick raises Tick on the UI thread; each tick disposes its own
        ' timer, so it fires once, and the recursive call schedules the next try 500 ms later,
        ' giving five tries over about 2.5 seconds.
        Dim objTimer As New Timer With {.Interval = 500}
        AddHandler objTimer.Tick, Sub()
                                      objTimer.Dispose()
                                      ' Tries stop once the count reaches zero or the dialog has
                                      ' closed or hidden, so a dialog that accepted an earlier
                                      ' press is not touched again.
                                      If intTries = 0 OrElse frm.IsDisposed OrElse Not frm.Visible Then Exit Sub
                                      ' The file name box is taken to be the plain ComboBox,
                                      ' matched by exact type and not a subclass, whose style lets
                                      ' text be typed; First throws if the dialog has no such box.
                                      Controls(Of ComboBox)(frm).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                                      ProgramFixture.Press(frm, "Open")
                                      PressOpenSoon(frm, strFile, intTries - 1)
                                  End Sub
        objTimer.Start()
    End Sub

    ''' <summary>
    ''' Selects the grid row at the path of labels and presses its ellipsis button, as a user does.
    ''' </summary>
    Private Sub EditInGrid(ByVal ParamArray astrPath() As String)
        m_program.Ui(Sub()
                         Dim objGrid As PropertyGrid = Activity.GetPropertyGrid
                         Dim objItem As GridItem = objGrid.SelectedGridItem
                         ' From whichever row is selected, the walk climbs to the root, so the
                         ' label path always starts at the top of the grid.
                         Do While objItem.Parent IsNot Nothing
                             objItem = objItem.Parent
                         Loop
                         For Each strLabel As String In astrPath
                             ' Each label must match a child row's label exactly, or First throws;
                             ' for example "Headers", "First Page Header", "Title", "Font" reaches
                             ' the title's font row.
                             objItem = objItem.GridItems.Cast(Of GridItem).First(Function(g) g.Label = strLabel)
                         Next
                         objItem.Select()
                         ' After Select, the first visible Button in the grid is taken to be that
                         ' row's editor button, and clicking it opens the editor, which the
                         ' handler registered through Drive answers.
                         Controls(Of Button)(objGrid).First(Function(b) b.Visible).PerformClick()
                     End Sub)
    End Sub

    ''' <summary>A new picture of that width in the clipart folder, where the picture dialogs open.</summary>
    Private Shared Function NewPicture(ByVal intWidth As Integer) As String
        ' CreateDirectory does nothing when the folder already exists; only the width is set by
        ' the caller, and the height is always 60.
        Directory.CreateDirectory(Workspace.AppSettings.ClipartFolder)
        Dim strPicture As String = Path.Combine(Workspace.AppSettings.ClipartFolder, Guid.NewGuid().ToString("N") & ".png")
        Using objImage As New Bitmap(intWidth, 60)
            objImage.Save(strPicture, Imaging.ImageFormat.Png)
        End Using
        Return strPicture
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal strMethod As String, ByVal ParamArray arrArguments() As Object) As Object
        ' The method must be a non-public instance method findable on the object's runtime type;
        ' GetMethod returns Nothing otherwise and Invoke then fails.
        Return obj.GetType.GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(obj, arrArguments)
    End Function

    ''' <summary>
    ''' The file names asserted on are the lower-case names the program writes in its application
    ''' data folder.
    ''' </summary>
    Private Shared Function SettingsFile(ByVal strName As String) As String
        Return Workspace.ApplicationDataFolder & "\" & strName
    End Function

    ' ---- View ----------------------------------------------------------------------------------

    <Fact>
    Public Sub ShowAnswersDrawsTheAnswerKeyAndHidesItAgain()
        OpenWorksheet("Word Search")
        ' The pixel count taken first is the baseline the answer key must add to and later return
        ' to.
        Dim intBefore As Integer = RedPixels()
        m_program.Click("btnShowAnswers")
        Assert.True(MGlobalVariables.Global.ShowAnswers)
        Assert.True(CObj(Item("btnShowAnswers")).Checked)
        Dim intShown As Integer = RedPixels()
        m_program.Click("btnShowAnswers")
        Assert.False(MGlobalVariables.Global.ShowAnswers)
        ' Hiding the answers must bring the count back exactly to the baseline, so the key leaves
        ' no red behind on the page.
        Assert.Equal(intBefore, RedPixels())
        ' At least 101 more red pixels must appear when answers are shown, which rules out a
        ' redraw that changes nothing.
        Assert.True(intShown > intBefore + 100, "answer key drawn")
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub ZoomComboAndButtonsScaleThePageWithinThirtyToOneHundred()
        OpenWorksheet("Word Search")
        ' A new worksheet opens at 70%, and one press of zoom in moves the shared AppSettings zoom
        ' to 80%.
        Assert.Equal(0.7F, m_program.Ui(Function() Activity.Zoom))
        m_program.Click("btnZoomIn")
        Assert.Equal("80%", m_program.Ui(Function() Workspace.AppSettings.Zoom.ToString("0%")))
        ' The test requires the page image width to be CInt(850 * zoom): 680 pixels at 80% and 255
        ' at 30%.
        Assert.Equal(CInt(850 * 0.8), PageImage.Width)
        m_program.Ui(Sub() CType(Item("cboZoom"), ToolStripComboBox).SelectedItem = "30%")
        Assert.Equal(CInt(850 * 0.3), PageImage.Width)
        ' At 30% zoom out is disabled, and clicking it anyway must leave the zoom at 0.3.
        Assert.False(Item("btnZoomOut").Enabled)
        m_program.Click("btnZoomOut")
        Assert.Equal(0.3F, m_program.Ui(Function() Activity.Zoom))
        ' From 0.3, seven steps of 0.1 reach 1.0 and the eighth must be absorbed at the top; the
        ' float sum is checked with a small tolerance because repeated additions of 0.1 are not
        ' exact.
        For intStep As Integer = 1 To 8
            m_program.Click("btnZoomIn")
        Next
        Assert.InRange(m_program.Ui(Function() Activity.Zoom), 0.99999F, 1.00001F)
        Assert.Equal("100%", Item("cboZoom").Text)
        Assert.False(Item("btnZoomIn").Enabled)
        ' Zoom is stored in the shared settings, so it is put back to the 70% that later tests
        ' expect.
        m_program.Ui(Sub() CType(Item("cboZoom"), ToolStripComboBox).SelectedItem = "70%")
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub PageCommandsWalkAWorksheetOfSeveralPages()
        ' With 100 words, a maximum of 100 and a single column, the list cannot fit on one page,
        ' so several pages are laid out.
        OpenWorksheet("Alphabetical Order", 100, Sub(objActivity)
                                                     Dim objSheet As CAlphabeticalActivity = CType(objActivity, CAlphabeticalActivity)
                                                     objSheet.General.ActivityMaximumWords = "100"
                                                     objSheet.General.Columns = "1"
                                                 End Sub)
        Dim intPages As Integer = m_program.Ui(Function() Activity.Pages.Count)
        Assert.True(intPages > 1, "several pages")
        Assert.Equal("1/" & intPages, Item("lblPage").Text)
        Assert.False(Item("btnPreviousPage").Enabled)
        Dim objFirst As Bitmap = PageImage()
        m_program.Click("btnLastPage")
        Assert.Equal(intPages & "/" & intPages, Item("lblPage").Text)
        Assert.False(Item("btnNextPage").Enabled)
        Assert.NotEqual(Hash(objFirst), Hash(PageImage()))
        m_program.Click("btnPreviousPage")
        ' CurrentPage is zero-based: with three pages, the last page has index 2 and one step back
        ' gives index 1, which is intPages - 2.
        Assert.Equal(intPages - 2, m_program.Ui(Function() Activity.CurrentPage))
        m_program.Click("btnFirstPage")
        ' Returning to the first page must redraw it with the same hash as at the start.
        Assert.Equal(Hash(objFirst), Hash(PageImage()))
        m_program.Click("btnNextPage")
        Assert.Equal("2/" & intPages, Item("lblPage").Text)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    Private Shared Function Hash(ByVal objImage As Bitmap) As String
        Using objStream As New MemoryStream
            objImage.Save(objStream, Imaging.ImageFormat.Png)
            ' Images are compared through a SHA-1 digest of their PNG encoding, so equal hashes
            ' need byte-equal encodings.
            Return Convert.ToBase64String(Security.Cryptography.SHA1.Create.ComputeHash(objStream.ToArray))
        End Using
    End Function

    <Fact>
    Public Sub ToolbarButtonsSwitchBetweenSmallAndLarge()
        m_program.Click("btnToolbarButtonsSmall")
        ' The toolbar at index 1 of the bar manager is checked: the small setting maps to the
        ' Default image size and the large setting to Large, and the two checked states must
        ' always be opposite.
        Assert.Equal(DevComponents.DotNetBar.eBarImageSize.Default, m_program.Ui(Function() Workspace.DotNetBarManager.Bars(1).ImageSize))
        Assert.True(CObj(Item("btnToolbarButtonsSmall")).Checked)
        m_program.Click("btnToolbarButtonsLarge")
        Assert.Equal(DevComponents.DotNetBar.eBarImageSize.Large, m_program.Ui(Function() Workspace.DotNetBarManager.Bars(1).ImageSize))
        Assert.False(CObj(Item("btnToolbarButtonsSmall")).Checked)
        Assert.True(CObj(Item("btnToolbarButtonsLarge")).Checked)
    End Sub

    ' ---- Tools ---------------------------------------------------------------------------------

    <Fact>
    Public Sub GenerateMakesANewPuzzleFromTheSameWords()
        OpenWorksheet("Word Search")
        Dim strBefore As String = Hash(PageImage())
        ' Generate keeps the same words, so the page image only changes if the new layout differs
        ' from the old one.
        m_program.Click("btnGenerate")
        Assert.NotEqual(strBefore, Hash(PageImage()))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' The saved formatting (fonts, colours, fields) reaches another kind of worksheet; its own
    ''' title wording stays.
    ''' </summary>
    <Fact>
    Public Sub GlobalHeaderAndFooterFormattingCarriesToAnotherWorksheet()
        ' The font string is built on the UI thread in the program's own short font format, so it
        ' compares equal with what TitleFont stores.
        Dim strFont As String = m_program.Ui(Function() MUtilities.GetShortStringFromFont(New Font(FontFamily.GenericSansSerif, 21)))
        OpenWorksheet("Word Search")
        m_program.Ui(Sub()
                         Activity.Headers.FirstPageHeader.Title.TitleFont = strFont
                         Activity.Headers.FirstPageHeader.Title.TitleText = "Ocean Week"
                         Activity.Footers.FirstPageFooter.Fields.Field1 = "Room 12"
                     End Sub)
        m_program.Click("btnSaveGlobal")
        ' Saving global formatting writes globalformatting.xml in the application data folder.
        Assert.True(File.Exists(SettingsFile("globalformatting.xml")))
        OpenWorksheet("Matching")
        ' A new worksheet of another kind must not already carry the font, or the checks after
        ' applying would pass without any work from Apply.
        Assert.NotEqual(strFont, m_program.Ui(Function() Activity.Headers.FirstPageHeader.Title.TitleFont))
        m_program.Click("btnApplyGlobal")
        Assert.Equal(strFont, m_program.Ui(Function() Activity.Headers.FirstPageHeader.Title.TitleFont))
        Assert.Equal("Room 12", m_program.Ui(Function() Activity.Footers.FirstPageFooter.Fields.Field1))
        ' Apply carries fonts and fields but not the wording, so the Matching worksheet keeps its
        ' own title text.
        Assert.NotEqual("Ocean Week", m_program.Ui(Function() Activity.Headers.FirstPageHeader.Title.TitleText))
        ' Checking the footer labels of the first page confirms the page was laid out again with
        ' the applied field, not only that the property changed.
        Assert.Contains("Room 12", m_program.Ui(Function() Activity.Pages(0).Footer.Labels.Cast(Of CLabel).Select(Function(l) l.Text).ToList))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub SelectPictureShowsThePictureInTheHeader()
        Dim strPicture As String = NewPicture(120)
        Try
            OpenWorksheet("Word Search")
            ' The file dialog handler is registered before the click, because the dialog opens and
            ' must be answered while the click is running.
            DriveFileDialog(strPicture)
            m_program.Click("btnEditPicture")
            Assert.Equal(strPicture, m_program.Ui(Function() Activity.Headers.FirstPageHeader.HeaderPicture.ImagePath))
            Dim objPicture As CPicture = m_program.Ui(Function() Activity.Pages(0).Header.Picture)
            Assert.True(objPicture.Visible)
            Assert.Equal(120, objPicture.Image.Width)
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strPicture)
        End Try
    End Sub

    <Fact>
    Public Sub SelectQuotationPutsTheChosenRiddleInTheHeader()
        OpenWorksheet("Word Search")
        Dim strChosen As String = Nothing
        Drive("FQuotationSelector", Sub(frm)
                                        Dim objSelector As FQuotationSelector = CType(frm, FQuotationSelector)
                                        ' Choosing the last entry makes sure the end of the list
                                        ' can be selected, and the text in LabelSelection is
                                        ' recorded to compare with the header afterwards.
                                        objSelector.lstItems.SelectedIndex = objSelector.lstItems.Items.Count - 1
                                        strChosen = objSelector.LabelSelection.Text
                                        objSelector.btnOk.PerformClick()
                                    End Sub)
        m_program.Click("btnEditQuotationRiddle")
        Assert.False(String.IsNullOrEmpty(strChosen))
        Assert.Equal(strChosen, m_program.Ui(Function() Activity.Headers.FirstPageHeader.Quotation.QuotationText))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A new worksheet's quotation is drawn from every riddle of the riddles file, the last one too.</summary>
    <Fact>
    Public Sub NewWorksheetQuotationsComeFromEveryRiddle()
        Dim strRiddles As String = Path.GetTempFileName()
        Dim strKept As String = Workspace.AppSettings.RiddlesFile
        ' A riddles file with exactly two items; the worksheet's quotation must draw from both of
        ' them.
        File.WriteAllText(strRiddles, "<QuotationsAndRiddles xmlns=""Contoso Ltd""><Item>First riddle.</Item><Item>Last riddle.</Item></QuotationsAndRiddles>")
        Try
            OpenWorksheet("Word Search")
            m_program.Ui(Sub() Workspace.AppSettings.RiddlesFile = strRiddles)
            Dim lstSeen As New HashSet(Of String)
            ' Forty draws with a short pause between them; the set of texts seen must be exactly
            ' the two riddles, so a draw that never reaches the last item fails.
            For intTry As Integer = 1 To 40
                lstSeen.Add(m_program.Ui(Function()
                                             Activity.GetNewQuotation()
                                             Return Activity.Headers.FirstPageHeader.Quotation.QuotationText
                                         End Function))
                Threading.Thread.Sleep(20)
            Next
            Assert.Equal({"First riddle.", "Last riddle."}, lstSeen.OrderBy(Function(s) s).ToArray)
        Finally
            ' The riddles file is a shared setting, so its old path is put back before the
            ' temporary file is deleted.
            m_program.Ui(Sub() Workspace.AppSettings.RiddlesFile = strKept)
            File.Delete(strRiddles)
        End Try
    End Sub

    <Fact>
    Public Sub CalendarShowsTodayAndCloses()
        Dim dtmShown As Date
        Drive("FCalendar", Sub(frm)
                               ' The selected date is read before the calendar closes, and it must
                               ' equal today's date.
                               dtmShown = CType(frm, FCalendar).MonthCalendar1.SelectionStart
                               frm.Close()
                           End Sub)
        m_program.Click("btnCalendar")
        Assert.Equal(Date.Today, dtmShown)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' A preset script and a custom alphabet chosen in Preferences are kept, and the next puzzle
    ''' fills its grid from the script; the multiple-choice letters come from the alphabet.
    ''' </summary>
    <Fact>
    Public Sub PreferencesAlphabetAndScriptReachTheWorksheets()
        Dim objSettings As CAppSettings = Workspace.AppSettings
        ' These four settings are saved here and written back in the Finally, because the
        ' Preferences run changes them in the shared settings.
        Dim astrKept() As String = {objSettings.Alphabet, objSettings.AlphabetName, objSettings.LangScript, objSettings.LangScriptName}
        Try
            Drive("FOptions", Sub(frm)
                                  Dim objOptions As FOptions = CType(frm, FOptions)
                                  objOptions.cboScript.SelectedItem = "German"
                                  objOptions.cboAlphabet.SelectedItem = "Custom"
                                  objOptions.txtAlphabet.Text = "ZYXWVUTSRQPONMLK"
                                  objOptions.btnOK.PerformClick()
                              End Sub)
            m_program.Click("btnOptions")
            ' Picking the German script stores its letter string, and the custom alphabet is kept
            ' lower-cased in Alphabet and CustomAlphabet.
            Assert.Equal("abcdefghijklmnopqrstuvwxyzäöüß", objSettings.LangScript)
            Assert.Equal({"zyxwvutsrqponmlk", "Custom", "zyxwvutsrqponmlk"}, {objSettings.Alphabet, objSettings.AlphabetName, objSettings.CustomAlphabet})
            OpenWorksheet("Word Search")
            ' The letters of the first grid column are joined together; more than 100 of them,
            ' each found in the script after lower-casing, shows the grid was filled from the
            ' German letters.
            Dim strLetters As String = m_program.Ui(Function() String.Concat(CType(Activity, CWordSearchActivity).GridOverlay.Columns(0).Rows.Cast(Of CRow).SelectMany(Function(r) r.Labels.Cast(Of CLabel)).Select(Function(l) l.Text)))
            Assert.True(strLetters.Length > 100)
            Assert.All(strLetters.ToCharArray, Sub(c) Assert.Contains(Char.ToLower(c).ToString, objSettings.LangScript))
            OpenWorksheet("Multiple Choice")
            ' The first choice label starting with "z. " shows that multiple-choice letters follow
            ' the custom alphabet, whose first letter is z.
            Assert.StartsWith("z. ", m_program.Ui(Function() CType(Activity, CMultipleChoiceActivity).ActivityDataTable.Cells(0).Labels("choices").Text).ToLower)
            Assert.Empty(m_program.TakeErrors())
        Finally
            objSettings.Alphabet = astrKept(0) : objSettings.AlphabetName = astrKept(1) : objSettings.LangScript = astrKept(2) : objSettings.LangScriptName = astrKept(3)
        End Try
    End Sub

    ''' <summary>
    ''' The start-page switch and the four resets: the reset files are deleted at once, the pop tips
    ''' are all back on, and on exit neither the application settings nor any worksheet defaults
    ''' are written back.
    ''' </summary>
    <Fact>
    Public Sub PreferencesResetsAreNotWrittenBackOnExit()
        OpenWorksheet("Word Search")
        m_program.Click("btnSaveGlobal")
        m_program.Answer = "No"
        m_program.Click("btnClose")
        ' SaveAppSettings is run directly so that appsettings.xml exists before the reset,
        ' together with the worksheet defaults file written when the worksheet closed.
        m_program.Ui(Sub() CallPrivate(Workspace, "SaveAppSettings"))
        Assert.True(File.Exists(SettingsFile("word search.xml")) AndAlso File.Exists(SettingsFile("appsettings.xml")))
        ' PopTip2 is turned off so that the tips reset has something to turn back on.
        Workspace.AppSettings.PopTips.PopTip2 = False
        Try
            Drive("FOptions", Sub(frm)
                                  Dim objOptions As FOptions = CType(frm, FOptions)
                                  objOptions.chkStartPage.Checked = False
                                  objOptions.chkApplicationSettings.Checked = True
                                  objOptions.chkWorksheetSettings.Checked = True
                                  objOptions.chkGlobalSettings.Checked = True
                                  objOptions.TabControl1.SelectedTab = objOptions.tabTipsReset
                                  objOptions.btnTipsReset.PerformClick()
                                  objOptions.btnOK.PerformClick()
                              End Sub)
            m_program.Click("btnOptions")
            Assert.False(Workspace.AppSettings.StartPage)
            Assert.True(Workspace.AppSettings.PopTips.PopTip2, "pop tips reset")
            ' The three reset files must be gone as soon as OK is pressed, before any exit.
            Assert.False(File.Exists(SettingsFile("appsettings.xml")))
            Assert.False(File.Exists(SettingsFile("word search.xml")))
            Assert.False(File.Exists(SettingsFile("globalformatting.xml")))
            OpenWorksheet("Word Search")
            ' The closing handler is called directly, as on exit, and must write neither file back
            ' after the reset.
            m_program.Ui(Sub() CallPrivate(Workspace, "FWorkspace_Closing", Workspace, New CancelEventArgs))
            Assert.False(File.Exists(SettingsFile("appsettings.xml")))
            Assert.False(File.Exists(SettingsFile("word search.xml")))
            Assert.Empty(m_program.TakeErrors())
        Finally
            ' The program and its settings are shared with later tests, so the global flags and
            ' the start-page setting that this run may have changed are put back.
            MGlobalVariables.Global.BlockAppSettingsSave = False
            MGlobalVariables.Global.BlockWorksheetSettingsSave = False
            Workspace.AppSettings.StartPage = True
        End Try
    End Sub

    ' ---- Property grid editors -----------------------------------------------------------------

    <Fact>
    Public Sub FontAndColourEditorsChangeTheTitle()
        OpenWorksheet("Word Search")
        Drive("DialogForm", Sub(frm)
                                ' Mono's font dialog is also a "DialogForm"; its size list is
                                ' found as the ListBox that contains "20".
                                Dim lstSizes As ListBox = Controls(Of ListBox)(frm).First(Function(l) l.Items.Contains("20"))
                                lstSizes.SelectedItem = "20"
                                ProgramFixture.Press(frm, "OK")
                            End Sub)
        EditInGrid("Headers", "First Page Header", "Title", "Font")
        Assert.Equal(20.0F, m_program.Ui(Function() Activity.Headers.FirstPageHeader.Title.MyTitleFont.Size))
        Dim strBefore As String = Hash(PageImage())
        Drive("DialogForm", Sub(frm)
                                ' The fourth colour swatch of the dialog gets a fake left mouse
                                ' press at (2, 2) and a click, as a user would pick it, then OK.
                                Dim objSwatch As Control = ProgramFixture.AllControls(frm).Where(Function(c) c.GetType.Name = "SmallColorControl").ElementAt(3)
                                CallPrivate(objSwatch, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                                CallPrivate(objSwatch, "OnClick", EventArgs.Empty)
                                ProgramFixture.Press(frm, "OK")
                            End Sub)
        EditInGrid("Headers", "First Page Header", "Title", "Font Color")
        ' Any colour other than Black is accepted, and the redrawn page must hash differently from
        ' before.
        Assert.NotEqual("Black", m_program.Ui(Function() Activity.Headers.FirstPageHeader.Title.TitleColor))
        Assert.NotEqual(strBefore, Hash(PageImage()))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub PictureInstructionsAndQuotationEditorsChangeTheHeader()
        Dim strPicture As String = NewPicture(90)
        Try
            OpenWorksheet("Word Search")
            DriveFileDialog(strPicture)
            EditInGrid("Headers", "First Page Header", "Picture", "Picture File")
            ' The 90-pixel width is read from the picture drawn in the first page's header,
            ' proving the chosen file reached the layout.
            Assert.Equal(90, m_program.Ui(Function() Activity.Pages(0).Header.Picture.Image.Width))
            Drive("FInstructionsEditor", Sub(frm)
                                             CType(frm, FInstructionsEditor).txtInstructions.Text = "Find every ocean word."
                                             CType(frm, FInstructionsEditor).btnOk.PerformClick()
                                         End Sub)
            EditInGrid("Headers", "First Page Header", "Instructions", "Instructions Text")
            Drive("FQuotationSelector", Sub(frm)
                                            Dim objSelector As FQuotationSelector = CType(frm, FQuotationSelector)
                                            objSelector.lstItems.SelectedIndex = 0
                                            objSelector.btnOk.PerformClick()
                                        End Sub)
            EditInGrid("Headers", "First Page Header", "Quotation", "Quotation Text")
            Dim lstTexts As List(Of String) = m_program.Ui(Function() Activity.Pages(0).Header.Labels.Cast(Of CLabel).Select(Function(l) l.Text).ToList)
            Assert.Contains("Find every ocean word.", lstTexts)
            ' The quotation currently set is looked up, rather than the first list entry's text,
            ' and must appear among the first page's header labels.
            Assert.Contains(m_program.Ui(Function() Activity.Headers.FirstPageHeader.Quotation.QuotationText), lstTexts)
            Assert.Empty(m_program.TakeErrors())
        Finally
            File.Delete(strPicture)
        End Try
    End Sub

    ''' <summary>Cancel in the instructions editor gives back the text it was opened with.</summary>
    <Fact>
    Public Sub InstructionsEditorCancelKeepsTheText()
        OpenWorksheet("Word Search")
        Dim strBefore As String = m_program.Ui(Function() Activity.Headers.FirstPageHeader.Instructions.InstructionsText)
        Drive("FInstructionsEditor", Sub(frm)
                                         CType(frm, FInstructionsEditor).txtInstructions.Text = "changed"
                                         ' Cancel is pressed after the text was changed, so the
                                         ' instructions must still be the text read before opening
                                         ' the editor.
                                         CType(frm, FInstructionsEditor).btnCancel.PerformClick()
                                     End Sub)
        EditInGrid("Headers", "First Page Header", "Instructions", "Instructions Text")
        Assert.Equal(strBefore, m_program.Ui(Function() Activity.Headers.FirstPageHeader.Instructions.InstructionsText))
    End Sub

    ''' <summary>
    ''' A word added in the bad word editor is stored encoded, and the check it starts finds it in
    ''' the puzzle and warns.
    ''' </summary>
    <Fact>
    Public Sub BadWordEditorStoresTheWordAndTheCheckFindsIt()
        OpenWorksheet("Word Search", 12, Sub(objActivity)
                                             ' Maximum words and the bad word check are set before
                                             ' the word list loads, so the check runs on a puzzle
                                             ' that contains "octopus", the first ocean word.
                                             CType(objActivity, CWordSearchActivity).General.ActivityMaximumWords = "25"
                                             CType(objActivity, CWordSearchActivity).BadWordChecker.BadWordCheck = "Yes"
                                         End Sub)
        m_program.Answer = "OK"
        Try
            Drive("FBadWordOptions", Sub(frm)
                                         Dim objOptions As FBadWordOptions = CType(frm, FBadWordOptions)
                                         objOptions.cboBadWords.Text = "octopus"
                                         ' Enter is delivered through the combo box's private
                                         ' key-up handler, which adds the typed word to the list
                                         ' before OK is pressed.
                                         CallPrivate(objOptions, "cboBadWords_KeyUp", objOptions.cboBadWords, New KeyEventArgs(Keys.Enter))
                                         objOptions.btnOk.PerformClick()
                                     End Sub)
            EditInGrid("Bad Word Checker", "Bad Word List")
            ' The list must hold only the word in its SimpleCrypt form, and the warning message
            ' must mention "bad word".
            Assert.Equal({MUtilities.SimpleCrypt("octopus")}, Workspace.AppSettings.BadWordList.Cast(Of CWordItem).Select(Function(w) w.Word).ToArray)
            Assert.Contains(m_program.Messages, Function(m) m.Contains("bad word"))
            Assert.Empty(m_program.TakeErrors())
        Finally
            ' The bad word list lives in the shared settings, so it is emptied even when an
            ' assertion fails.
            Workspace.AppSettings.BadWordList.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub ClozeEditorCutsEveryFifthWordFromThePassage()
        m_program.Ui(Sub()
                         Workspace.LoadActivity("Cloze")
                         CType(Activity, CTextActivity).Display.SelectDataFile("How Bees")
                     End Sub)
        Drive("FClozeEditor", Sub(frm)
                                  CType(frm, FClozeEditor).cboIncrement.SelectedItem = "5"
                                  CType(frm, FClozeEditor).btnOK.PerformClick()
                              End Sub)
        EditInGrid("General", "Cloze Editor")
        Dim objCloze As CClozeActivity = CType(m_program.Ui(Function() Activity), CClozeActivity)
        Assert.Contains("_____", objCloze.General.ClozeText)
        ' One word in five is cut: a passage of 52 words gives 52 \ 5 = 10 cut words in the list
        ' separated by "|".
        Assert.Equal(FClozeEditor.GetWords(objCloze.TextBlock.Text).Count \ 5, objCloze.General.ClozeCutWords.Split("|"c).Length)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ' ---- Help ----------------------------------------------------------------------------------

    ''' <summary>
    ''' A mouse click on Help>About (Mono opens a menu item's drop-down on mouse down and clicks it
    ''' on mouse up) shows the About box once, with the evaluation in its version.
    ''' </summary>
    <Fact>
    Public Sub AboutOpensOnceAndShowsTheEvaluationVersion()
        Dim lstVersions As New List(Of String)
        ' The handler is placed in the table directly instead of through Drive, so it stays for
        ' every FAbout that opens during the test; registering the type still lets Dispose remove
        ' it.
        m_lstDriven.Add("FAbout")
        SyncLock m_program.Handlers
            m_program.Handlers("FAbout") = Sub(frm)
                                               lstVersions.Add(CType(frm, FAbout).lblVersion.Text)
                                               CType(frm, FAbout).btnOK.PerformClick()
                                           End Sub
        End SyncLock
        m_program.Ui(Sub()
                         Dim objItem As ToolStripMenuItem = CType(ProgramFixture.FindItem(Workspace, "btnAbout"), ToolStripMenuItem)
                         ' The drop-down opens first and the click follows, as with a mouse press
                         ' and release; a count of exactly one shows the About box opened once.
                         objItem.ShowDropDown()
                         objItem.PerformClick()
                     End Sub)
        Assert.Equal(1, lstVersions.Count)
        Assert.StartsWith("Evaluation Version", lstVersions(0))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' The start page comes back once from the Help menu; its wizard link opens the wizard and its
    ''' Big Picture link the diagram, each once.
    ''' </summary>
    <Fact>
    Public Sub StartPageLinksOpenTheWizardAndTheDiagram()
        m_program.Click("btnStartPage")
        ' Clicking twice must still leave exactly one start page tab, and it must be the selected
        ' one.
        m_program.Click("btnStartPage")
        Dim objStart As UStartUp = m_program.Ui(Function()
                                                    Assert.Equal(1, Workspace.tabWorkspace.TabPages.Cast(Of Crownwood.DotNetMagic.Controls.TabPage).Count(Function(t) t.Title = "Start Page"))
                                                    Assert.Equal("Start Page", Workspace.tabWorkspace.SelectedTab.Title)
                                                    Return Workspace.tabWorkspace.SelectedTab.Controls.OfType(Of UStartUp).Single
                                                End Function)
        Dim lstOpened As New List(Of String)
        Drive("FWizard", Sub(frm)
                             ' The name is recorded with the number of open forms of that type, so
                             ' "FWizard1" means only one wizard was open while it was answered.
                             lstOpened.Add(frm.GetType.Name & ProgramFixture.OpenFormsOf("FWizard").Count)
                             frm.DialogResult = DialogResult.Cancel
                         End Sub)
        ' OnLinkClicked is raised on the link label through reflection with its first link, as a
        ' user click would raise it.
        m_program.Ui(Sub() CallPrivate(objStart.lnkWizard, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(objStart.lnkWizard.Links(0))))
        Drive("FDiagram", Sub(frm)
                              lstOpened.Add(frm.GetType.Name & ProgramFixture.OpenFormsOf("FDiagram").Count)
                              CType(frm, FDiagram).btnClose.PerformClick()
                          End Sub)
        m_program.Ui(Sub() CallPrivate(objStart.lnkLeastYouNeedToKnow, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(objStart.lnkLeastYouNeedToKnow.Links(0))))
        Assert.Equal({"FWizard1", "FDiagram1"}, lstOpened)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' The help file and the website are not on this machine: the commands run and fail without
    ''' reporting an error (the browser failure is a plain message).
    ''' </summary>
    <Fact>
    Public Sub HelpAndWebsiteCommandsFailGently()
        For Each strName In {"btnHelpContents", "btnHelpIndex", "btnHelpSearch", "btnOnline", "btnForums"}
            m_program.Click(strName)
        Next
        Assert.Empty(m_program.TakeErrors())
        ' Assert.All also passes when there are no messages; any message that does appear must
        ' mention the browser.
        Assert.All(m_program.Messages, Sub(m) Assert.Contains("browser", m))
    End Sub

    ' ---- Exit ----------------------------------------------------------------------------------

    ''' <summary>
    ''' Exit with the start page in front still asks about every changed worksheet; No closes them,
    ''' keeping each kind's defaults, and the window, zoom, panes and tree state are written to
    ''' appsettings.xml, from which the next start reads them.
    ''' </summary>
    <Fact>
    Public Sub ExitAsksForEachChangedWorksheetAndSavesTheSettings()
        ' The first worksheet is given a changed title before its words load; its kind keeps that
        ' title as a default after closing.
        OpenWorksheet("Word Search", 12, Sub(objActivity) objActivity.Headers.FirstPageHeader.Title.TitleText = "Kept Title")
        OpenWorksheet("Matching")
        m_program.Ui(Sub() CType(Item("cboZoom"), ToolStripComboBox).SelectedItem = "70%")
        ' From 70%, one zoom out leaves 0.6, the value the saved file must hold.
        m_program.Click("btnZoomOut")
        m_program.Ui(Sub() Workspace.trviewActivities.Nodes(0).Collapse())
        m_program.Answer = "Cancel"
        Dim objCancel As New CancelEventArgs
        ' With "Cancel" as the answer, the closing handler must set Cancel and leave both
        ' worksheets open.
        m_program.Ui(Sub() CallPrivate(Workspace, "FWorkspace_Closing", Workspace, objCancel))
        Assert.True(objCancel.Cancel)
        Assert.Equal(2, m_program.Ui(Function() Workspace.Activities.Count))
        m_program.Click("btnStartPage")
        m_program.Answer = "No"
        m_program.Messages.Clear()
        m_program.Ui(Sub() CallPrivate(Workspace, "FWorkspace_Closing", Workspace, New CancelEventArgs))
        ' With the start page in front and "No" as the answer, there must be one question for each
        ' of the two changed worksheets, and both must then close.
        Assert.Equal(2, m_program.Messages.Count)
        Assert.Equal(0, m_program.Ui(Function() Workspace.Activities.Count))
        Dim objSaved As New XmlDocument
        objSaved.Load(SettingsFile("appsettings.xml"))
        ' The saved file must hold the zoom, the collapsed state of the first tree node as
        ' Folder4IsExpanded, and the window width.
        Assert.Equal("0.6", objSaved.SelectSingleNode("/CAppSettings/Zoom").InnerText)
        Assert.Equal("false", objSaved.SelectSingleNode("/CAppSettings/Treeview/Folder4IsExpanded").InnerText)
        Assert.Equal(CStr(m_program.Ui(Function() Workspace.Width)), objSaved.SelectSingleNode("/CAppSettings/MainWindow/Width").InnerText)
        m_program.Ui(Sub()
                         Workspace.AppSettings.Zoom = 0.9F
                         ' The zoom is changed in memory and then GetAppSettings reads the file
                         ' again, which must restore 0.6.
                         Workspace.GetAppSettings()
                     End Sub)
        Assert.Equal(0.6F, Workspace.AppSettings.Zoom)
        OpenWorksheet("Word Search")
        Assert.Equal("Kept Title", m_program.Ui(Function() Activity.Headers.FirstPageHeader.Title.TitleText))
        m_program.Ui(Sub()
                         ' The tree node and the zoom are put back to their earlier state for the
                         ' tests that follow.
                         Workspace.trviewActivities.Nodes(0).Expand()
                         Workspace.AppSettings.Zoom = 0.7F
                     End Sub)
        Assert.Empty(m_program.TakeErrors())
    End Sub

End Class
