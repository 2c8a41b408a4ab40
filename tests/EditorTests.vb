Imports System.Reflection
Imports System.Threading
Imports System.Data

''' <summary>
''' The worksheets' side panels and the data editors, run as a user runs them through the program's
''' own forms: items are clicked, cells typed in and file dialogs answered with the tests' own files.
''' </summary>
<Collection("Program")>
Public Class EditorTests
    Implements IDisposable
    ''' <summary>
    ''' Shared fixture through which every test here reaches the running program. Ui runs a delegate
    ''' on the UI thread and returns its result. Handlers maps a form's type name to an action that
    ''' receives that form. Messages collects message texts. Answer is set to "Yes", "No" or "OK"
    ''' around steps that ask a question. TakeErrors hands back the errors recorded so far.
    ''' </summary>
    Private ReadOnly m_program As ProgramFixture
    ''' <summary>
    ''' Takes in public and non-public instance members, so reflection reaches the framework
    ''' dialogs' private fields, the forms' non-public properties and the controls' protected On...
    ''' methods.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    ''' <summary>
    ''' The collection fixture is shared, so each test instance installs its pop-tip handler here
    ''' and removes it again in Dispose.
    ''' </summary>
    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
        ' The editors' pop tips are closed with OK, as a user closes them.
        SyncLock m_program.Handlers
            ' The handler table is also read from the fixture's side, so every change to it is
            ' made under its lock, as the other writers here do.
            m_program.Handlers("FPopTips") = Sub(frm) CType(frm, FPopTips).btnOK.PerformClick()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs after each test, so a handler one test installed does not stay in the table for the
    ''' next test in the collection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SyncLock m_program.Handlers
            m_program.Handlers.Remove("FPopTips")
        End SyncLock
    End Sub

    ''' <summary>
    ''' Calls a control's protected On&lt;Event&gt; method by name, so the control's event handlers
    ''' run as they would for real input. Callers wrap it in m_program.Ui because the control
    ''' belongs to the UI thread.
    ''' </summary>
    Private Shared Sub Raise(ByVal ctl As Object, ByVal strMethod As String, ByVal e As EventArgs)
        ctl.GetType.GetMethod(strMethod, Flags).Invoke(ctl, New Object() {e})
    End Sub

    ''' <summary>
    ''' Raises ButtonClick for the button at intIndex, so the toolbar's handler sees that exact
    ''' button. For example, index 0 of tbrWordLists opens the folder chooser that AnswerDialog has
    ''' been primed for.
    ''' </summary>
    Private Shared Sub ClickButton(ByVal tbr As ToolBar, ByVal intIndex As Integer)
        Raise(tbr, "OnButtonClick", New ToolBarButtonClickEventArgs(tbr.Buttons(intIndex)))
    End Sub

    ''' <summary>Answers the next file or folder dialog with the path (Nothing = Cancel).</summary>
    Private Sub AnswerDialog(ByVal strPath As String)
        ' Installs a one-shot "DialogForm" handler. It must be in place before the action that
        ' opens the dialog, which is why every caller runs AnswerDialog first.
        SyncLock m_program.Handlers
            m_program.Handlers("DialogForm") = Sub(frm)
                                                   SyncLock m_program.Handlers
                                                       ' The handler removes itself first, so a second
                                                       ' dialog opened later is not answered with this
                                                       ' path.
                                                       m_program.Handlers.Remove("DialogForm")
                                                   End SyncLock
                                                   ' Answered once the dialog has filled itself in.
                                                   Dim objTimer As New Windows.Forms.Timer With {.Interval = 300}
                                                   AddHandler objTimer.Tick, Sub()
                                                                                 ' Disposing the timer on its first tick makes the
                                                                                 ' answer fire only once.
                                                                                 objTimer.Dispose()
                                                                                 AnswerDialogForm(frm, strPath)
                                                                             End Sub
                                                   objTimer.Start()
                                               End Sub
        End SyncLock
    End Sub

    ''' <summary>
    ''' Hands the path to the dialog as its choice and closes it with OK (Cancel without a path).
    ''' Mono's file dialog would take a close for Cancel, hence the flag.
    ''' </summary>
    Private Shared Sub AnswerDialogForm(ByVal frm As Form, ByVal strPath As String)
        ' The form shown for a file or folder dialog keeps the dialog object in its private
        ' "owner" field. Reading it gives the object whose FileName or SelectedPath the program
        ' reads back.
        Dim dlg As Object = frm.GetType.GetField("owner", Flags).GetValue(frm)
        If strPath Is Nothing Then
            ' With no path, the dialog's private cancelButton is clicked, so the program sees
            ' Cancel through the dialog's own code.
            CType(dlg.GetType.GetField("cancelButton", Flags).GetValue(dlg), Button).PerformClick()
        ElseIf TypeOf dlg Is FolderBrowserDialog Then
            ' Setting DialogResult on a modal form closes it, so the folder browser returns OK
            ' with this path.
            CType(dlg, FolderBrowserDialog).SelectedPath = strPath
            frm.DialogResult = DialogResult.OK
        Else
            ' The file name is set directly on the dialog object, not typed into its text box.
            CType(dlg, FileDialog).FileName = strPath
            GetType(FileDialog).GetField("disable_form_closed_event", Flags).SetValue(dlg, True)
            frm.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Polls every 100 ms for up to 20 s for a visible open form of type T, read on the UI thread.
    ''' LastOrDefault takes the newest when several are open. The second FSpellCheck in the spell
    ''' test relies on this, since the first may still be listed.
    ''' </summary>
    Private Function WaitFor(Of T As Form)() As T
        Dim dtmEnd As Date = Now.AddSeconds(20)
        Do
            Dim frm As T = m_program.Ui(Function() Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Visible))
            If frm IsNot Nothing Then
                ' Shown, then loaded: the form's Load runs on until the window is first idle.
                Thread.Sleep(1000)
                ' Pumps the UI thread's pending messages, so work the form queued while showing
                ' has run before the caller touches its controls.
                m_program.Ui(Sub() Application.DoEvents())
                Return frm
            End If
            Thread.Sleep(100)
        Loop Until Now > dtmEnd
        ' Naming the form type in the timeout tells which window never appeared.
        Throw New TimeoutException(GetType(T).Name & " did not show")
    End Function

    ''' <summary>
    ''' Waits up to 20 s, polling every 100 ms, until the form is disposed or hidden. OrElse skips
    ''' the Visible check once the form is disposed.
    ''' </summary>
    Private Sub WaitGone(ByVal frm As Form)
        Dim dtmEnd As Date = Now.AddSeconds(20)
        Do Until m_program.Ui(Function() frm.IsDisposed OrElse Not frm.Visible)
            If Now > dtmEnd Then Throw New TimeoutException(frm.Name & " did not close")
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Runs the action later on the UI thread (for one that opens a modal window).</summary>
    Private Sub Later(ByVal act As Action)
        ' BeginInvoke only queues act and returns at once. The Ui call therefore does not wait
        ' inside the modal window's loop, and the test thread is free to find and answer that
        ' window.
        m_program.Ui(Sub() MStart.Workspace.BeginInvoke(act))
    End Sub

    Private Function Folder(ByVal strName As String) As String
        ' A fresh folder per call. For example, Folder("panel") gives something like
        ' editors-panel-3f2a9c under the temp path, the suffix being the first six of the 32 hex
        ' digits of a new Guid. The files of one test therefore never meet another's.
        Dim strFolder As String = Path.Combine(Path.GetTempPath, "editors-" & strName & "-" & Guid.NewGuid.ToString("N").Substring(0, 6))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    Private Shared Sub WriteList(ByVal strPath As String, ByVal strNamespace As String, ParamArray astrWords As String())
        ' Each word becomes one Item with Level 1, Classification noun and the clue "clue of "
        ' plus the word. So "sing" shows in the grid as sing|1|noun|clue of sing. The words are
        ' concatenated as they are, so callers pass plain words without XML special characters.
        Dim strItems As String = String.Concat(astrWords.Select(Function(w) "<Item><Word>" & w & "</Word><Level>1</Level><Classification>noun</Classification><Clue>clue of " & w & "</Clue></Item>"))
        File.WriteAllText(strPath, "<?xml version=""1.0"" encoding=""utf-8""?><WordList xmlns=""" & strNamespace & """>" & strItems & "</WordList>")
    End Sub

    Private Function OpenWorksheet(ByVal strName As String) As CActivity
        ' LoadActivity runs on the UI thread, then the active activity is read back. The callers
        ' cast it to the worksheet's class, so the one just loaded is expected to be active.
        m_program.Ui(Sub() MStart.Workspace.LoadActivity(strName))
        Return m_program.Ui(Function() MStart.Workspace.ActiveActivity)
    End Function

    ''' <summary>Shows the editor a side panel's editor button opens, or a main-window item.</summary>
    Private Function OpenEditor(Of T As Form)(ByVal act As Action) As T
        ' The action is posted rather than run, so an editor shown modally does not hold up the Ui
        ' call. WaitFor then hands back the shown editor.
        Later(act)
        Return WaitFor(Of T)()
    End Function

    ''' <summary>
    ''' Checks every 100 ms, for up to 10 s, whether any collected message contains strPart. Callers
    ''' clear Messages first, so an older message does not count. It returns False on timeout, and
    ''' the callers assert True on the result.
    ''' </summary>
    Private Function WaitMessage(ByVal strPart As String) As Boolean
        Dim dtmEnd As Date = Now.AddSeconds(10)
        Do
            SyncLock m_program.Messages
                If m_program.Messages.Any(Function(m) m.Contains(strPart)) Then Return True
            End SyncLock
            Thread.Sleep(100)
        Loop Until Now > dtmEnd
        Return False
    End Function

    Private Sub CloseEditor(ByVal frm As Form)
        ' "No" is the reply to any question the editor asks on closing, such as whether to save.
        ' After the form is gone, the reply goes back to "OK", the value the other tests expect.
        m_program.Answer = "No"
        m_program.Ui(Sub() frm.Close())
        WaitGone(frm)
        m_program.Answer = "OK"
    End Sub

    Private Shared Function View(ByVal grid As Xceed.Grid.GridControl) As DataGridView
        ' The Xceed grid here holds a DataGridView child, and the tests edit cells through it.
        ' First throws when there is none.
        Return grid.Controls.OfType(Of DataGridView).First
    End Function

    ''' <summary>Types the values into the insertion row's cells, as a user does, and presses Add Item.</summary>
    Private Sub TypeRow(ByVal frm As Form, ByVal grid As Xceed.Grid.GridControl, ParamArray astrValues As String())
        ' On the UI thread, reads the form's non-public insertionRow and types values into its
        ' cells in column order. For the word list editor that order is Word, Level,
        ' Classification, Clue: "tiger", "2", "noun", "a big striped cat" later reads back as
        ' tiger|2|noun|a big striped cat.
        Later(Sub()
                  Dim objIns As Xceed.Grid.InsertionRow = CType(frm.GetType.GetProperty("insertionRow", Flags).GetValue(frm), Xceed.Grid.InsertionRow)
                  For i As Integer = 0 To astrValues.Length - 1
                      grid.CurrentCell = objIns.Cells(i)
                      View(grid).BeginEdit(True)
                      View(grid).EditingControl.Text = astrValues(i)
                  Next
              End Sub)
        ' Gives the posted typing time to run before Add Item is posted behind it.
        Thread.Sleep(500)
        Press(frm, "btnAddItem")
    End Sub

    ''' <summary>Clicks the form's menu or toolbar item later, so a modal window it opens does not block.</summary>
    Private Sub Press(ByVal frm As Form, ByVal strName As String)
        ' FindItem looks up the menu or toolbar item by name, and the click is posted to the form.
        ' The 300 ms pause and a DoEvents pass let a non-modal action finish before the caller's
        ' next assertion.
        m_program.Ui(Sub() frm.BeginInvoke(New MethodInvoker(Sub() ProgramFixture.FindItem(frm, strName).PerformClick())))
        Thread.Sleep(300)
        m_program.Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' Runs act, which opens Print Preview, and gives the first page the preview holds once it has
    ''' drawn (Nothing when it holds none), read from Mono's preview control.
    ''' </summary>
    Private Function PreviewPage(ByVal act As Action) As Bitmap
        ' Registers, through Drive, a handler for the PrintPreviewDialog before act opens it. A
        ' one-second timer gives the preview time to draw. The private page_infos array of the
        ' preview control is then read, the first page is copied, blnShown is set, and the dialog
        ' is closed.
        Dim objPage As Bitmap = Nothing
        Dim blnShown As Boolean = False
        m_program.Drive("PrintPreviewDialog", Sub(f)
                                                  Dim objTimer As New Windows.Forms.Timer With {.Interval = 1000}
                                                  AddHandler objTimer.Tick, Sub()
                                                                                objTimer.Dispose()
                                                                                Dim objControl As PrintPreviewControl = CType(f, PrintPreviewDialog).PrintPreviewControl
                                                                                Dim aobjPages() As Drawing.Printing.PreviewPageInfo = CType(GetType(PrintPreviewControl).GetField("page_infos", Flags).GetValue(objControl), Drawing.Printing.PreviewPageInfo())
                                                                                ' The image is copied into a new Bitmap, so the
                                                                                ' result does not depend on the preview's own image
                                                                                ' once the dialog closes. With no pages, objPage
                                                                                ' stays Nothing.
                                                                                If aobjPages IsNot Nothing AndAlso aobjPages.Length > 0 Then objPage = New Bitmap(aobjPages(0).Image)
                                                                                ' blnShown is set before Close, so the wait loop
                                                                                ' below ends even if closing the dialog takes time.
                                                                                blnShown = True
                                                                                f.Close()
                                                                            End Sub
                                                  objTimer.Start()
                                              End Sub)
        ' act runs only after the handler is registered, so the preview cannot appear unhandled.
        act()
        Dim dtmEnd As Date = Now.AddSeconds(20)
        ' Waits up to 20 s, then fails with a message if the preview never showed.
        Do Until blnShown OrElse Now > dtmEnd
            Thread.Sleep(100)
        Loop
        Assert.True(blnShown, "Print Preview did not show")
        Return objPage
    End Function

    ''' <summary>Runs act, which prints, and gives the one PDF it writes.</summary>
    Private Shared Function PrintedPdf(ByVal act As Action) As String
        ' Takes the list of PDFs that exist beforehand, so only a file that appears after act
        ' counts. Assert.Single fails when none appears or when more than one does.
        Dim lstBefore As List(Of String) = PrintTests.PdfFiles()
        act()
        Return Assert.Single(PrintTests.WaitForPdfs(lstBefore, 1))
    End Function

    ''' <summary>
    ''' The PDF holds the text of the preview's page in the place the preview shows it, give or take
    ''' three hundredths of an inch.
    ''' </summary>
    Private Shared Sub AssertPrintedAsPreviewed(ByVal strPdf As String, ByVal objPreview As Bitmap)
        Assert.NotNull(objPreview)
        ' Compares the bounding rectangles BlackArea gives for the preview page and the printed
        ' page, edge by edge. For example, a preview left edge at 120 and a printed one at 122
        ' gives a distance of 2 and passes, while 124 would give 4 and fail.
        Dim rctPreview As Rectangle = PrintTests.BlackArea(objPreview)
        Dim rctPrinted As Rectangle = PrintTests.BlackArea(PrintTests.PdfPageImage(strPdf))
        ' An empty preview rectangle would mean nothing was drawn, and the edge distances would
        ' then prove nothing.
        Assert.False(rctPreview.IsEmpty)
        For Each intDistance As Integer In {rctPrinted.Left - rctPreview.Left, rctPrinted.Top - rctPreview.Top, rctPrinted.Right - rctPreview.Right, rctPrinted.Bottom - rctPreview.Bottom}
            Assert.InRange(intDistance, -3, 3)
        Next
    End Sub

    Private Function Cells(ByVal grid As Xceed.Grid.GridControl) As String
        ' Renders the grid as rows joined by "; " and cells joined by "|". Convert.ToString turns
        ' an empty cell into "", so a row with only a word and a clue reads dog|||a pet that
        ' barks. An empty grid gives "".
        Return m_program.Ui(Function() String.Join("; ", grid.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", Enumerable.Range(0, r.Cells.Count).Select(Function(c) Convert.ToString(r.Cells(c).Value))))))
    End Function

    <Fact>
    Public Sub WordListPanelListsAFolderLoadsAListAndGeneratesWithTheCheckedWords()
        ' The folder holds one list at first. The second is written after the panel has listed the
        ' folder, to show that refresh picks it up.
        Dim strFolder As String = Folder("panel")
        WriteList(Path.Combine(strFolder, "Fruit.vwl"), "Northwind Learning", "apple", "banana", "cherry", "grape")
        Dim objActivity As CWordListActivity = CType(OpenWorksheet("Alphabetical Order"), CWordListActivity)
        Dim objPanel As UActivityUI = objActivity.Display
        ' Primes the folder browser that toolbar button 0 opens. The answer is the new folder,
        ' which the panel then stores as WordListsFolder.
        AnswerDialog(strFolder)
        Later(Sub() ClickButton(objPanel.tbrWordLists, 0))
        ' Covers the dialog's 300 ms answer timer and the listing that follows it.
        Thread.Sleep(1500)
        Assert.Equal(strFolder, MStart.Workspace.AppSettings.WordListsFolder)
        Assert.Equal({"Fruit.vwl"}, m_program.Ui(Function() objPanel.lstWordLists.Items.Cast(Of String).ToArray))
        WriteList(Path.Combine(strFolder, "Trees.vwl"), "Northwind Learning", "oak", "elm")
        ' Button 1 rereads the folder, so Trees.vwl, written after the first listing, is counted.
        m_program.Ui(Sub() ClickButton(objPanel.tbrWordLists, 1))
        Assert.Equal(2, m_program.Ui(Function() objPanel.lstWordLists.Items.Count))

        m_program.Ui(Sub()
                         objPanel.lstWordLists.SelectedIndex = 0
                         ' Double-clicking index 0 (Fruit.vwl) loads it. The checked list then
                         ' numbers the words in file order, "1. apple" to "4. grape".
                         Raise(objPanel.lstWordLists, "OnDoubleClick", EventArgs.Empty)
                     End Sub)
        Assert.Equal({"1. apple", "2. banana", "3. cherry", "4. grape"}, m_program.Ui(Function() objPanel.CheckedListBox.Items.Cast(Of String).ToArray))
        m_program.Ui(Sub()
                         ' Button 1 clears every check, so only items 0 and 2 (apple and cherry)
                         ' are checked when Generate runs. The words are sorted before comparing,
                         ' so the order WorkingWordList holds them in does not matter.
                         ClickButton(objPanel.tbrWords, 1)
                         objPanel.CheckedListBox.SetItemChecked(0, True)
                         objPanel.CheckedListBox.SetItemChecked(2, True)
                     End Sub)
        m_program.Click("btnGenerate")
        Assert.Equal({"apple", "cherry"}, m_program.Ui(Function() objActivity.WorkingWordList.Cast(Of CWordItem).Select(Function(w) w.Word).OrderBy(Function(w) w).ToArray))
        ' With no word checked, Generate leaves no word active and reports no error.
        m_program.Ui(Sub() ClickButton(objPanel.tbrWords, 1))
        m_program.Click("btnGenerate")
        Assert.Empty(m_program.Ui(Function() objActivity.WordList.Cast(Of CWordItem).Where(Function(w) w.Active).ToArray))
        Assert.Empty(m_program.TakeErrors())
        ' Button 0 checks every word, so Generate then gives all four.
        m_program.Ui(Sub() ClickButton(objPanel.tbrWords, 0))
        m_program.Click("btnGenerate")
        Assert.Equal(4, m_program.Ui(Function() objActivity.WorkingWordList.Count))

        ' Enter on the other list loads it too.
        m_program.Ui(Sub()
                         objPanel.lstWordLists.SelectedIndex = 1
                         ' An Enter key press on index 1 loads Trees.vwl, replacing WordList with
                         ' oak and elm in file order.
                         Raise(objPanel.lstWordLists, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                     End Sub)
        Assert.Equal({"oak", "elm"}, m_program.Ui(Function() objActivity.WordList.Cast(Of CWordItem).Select(Function(w) w.Word).ToArray))

        ' The hide and show pictures toggle pnlRight. Each click is raised and the panel's
        ' visibility checked at once.
        m_program.Ui(Sub() Raise(objPanel.picHideSettings, "OnClick", EventArgs.Empty))
        Assert.False(m_program.Ui(Function() objPanel.pnlRight.Visible))
        m_program.Ui(Sub() Raise(objPanel.picShowSettings, "OnClick", EventArgs.Empty))
        Assert.True(m_program.Ui(Function() objPanel.pnlRight.Visible))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WordListPanelTurnsAwayAFileOfAnotherKindAndKeepsTheWords()
        Dim strFolder As String = Folder("wrong")
        WriteList(Path.Combine(strFolder, "Good.vwl"), "Northwind Learning", "red", "blue")
        ' Has the list extension but is plain text, so loading it must fail.
        File.WriteAllText(Path.Combine(strFolder, "Notes.vwl"), "just some notes, not a list")
        ' The folder is set straight in the settings, so no folder dialog is involved.
        m_program.Ui(Sub() MStart.Workspace.AppSettings.WordListsFolder = strFolder)
        Dim objActivity As CWordListActivity = CType(OpenWorksheet("Lined"), CWordListActivity)
        Dim objPanel As UActivityUI = objActivity.Display
        ' Names are given without the extension. Loading Good first puts red and blue in WordList,
        ' and these must survive the failed load.
        m_program.Ui(Sub() objPanel.SelectDataFile("Good"))
        ' Cleared so the assertion sees only the message from the bad file.
        m_program.Messages.Clear()
        m_program.Ui(Sub() objPanel.SelectDataFile("Notes"))
        Assert.Contains(m_program.Messages, Function(m) m.Contains("cannot be opened"))
        Assert.Equal({"red", "blue"}, m_program.Ui(Function() objActivity.WordList.Cast(Of CWordItem).Select(Function(w) w.Word).ToArray))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub TextAndSentencePanelsLoadTheirFilesAndOpenTheirEditors()
        Dim strFolder As String = Folder("texts")
        File.WriteAllText(Path.Combine(strFolder, "Story.txt"), "The quick brown fox jumps over the lazy dog. The dog sleeps in the warm sun all day long.")
        ' The upper-case extension is still listed as a text file. Daily.vsc, in the same folder,
        ' is left to the sentence panel.
        File.WriteAllText(Path.Combine(strFolder, "Verse.TXT"), "Roses are red.")
        File.WriteAllText(Path.Combine(strFolder, "Daily.vsc"), "<?xml version=""1.0""?><Sentences xmlns=""Brightpath Learning""><Item>The cat sat on the mat today.</Item><Item>We walked to the big park.</Item></Sentences>")
        Dim objCloze As CTextActivity = CType(OpenWorksheet("Cloze"), CTextActivity)
        Dim objText As UActivityUIT = objCloze.Display
        AnswerDialog(strFolder)
        ' Button 0 of the text panel opens the folder chooser answered just above.
        Later(Sub() ClickButton(objText.tbrTextFiles, 0))
        Thread.Sleep(1500)
        m_program.Ui(Sub()
                         objText.lstTextFiles.SelectedIndex = 0
                         Raise(objText.lstTextFiles, "OnDoubleClick", EventArgs.Empty)
                     End Sub)
        Assert.Contains("quick brown fox", m_program.Ui(Function() objCloze.TextBlock.Text))
        Assert.Equal({"Story.txt", "Verse.TXT"}, m_program.Ui(Function() objText.lstTextFiles.Items.Cast(Of String).ToArray))
        ' A name not in the list is reported and loads nothing.
        m_program.Messages.Clear()
        m_program.Ui(Sub()
                         ' The list is refreshed, then a name that is not in it is asked for. The
                         ' text loaded before must stay.
                         objText.RefreshFiles()
                         objText.SelectDataFile("No Such Text")
                     End Sub)
        Assert.True(WaitMessage("Text file is not available"))
        Assert.Contains("quick brown fox", m_program.Ui(Function() objCloze.TextBlock.Text))
        ' Button 2 of the text panel opens the text editor, which is closed again with the "No"
        ' reply.
        Dim frmText As FTextEditor = OpenEditor(Of FTextEditor)(Sub() ClickButton(objText.tbrTextFiles, 2))
        CloseEditor(frmText)

        Dim objMissing As CSentenceActivity = CType(OpenWorksheet("Missing Words"), CSentenceActivity)
        Dim objSentences As UActivityUIS = objMissing.Display
        AnswerDialog(strFolder)
        ' Same folder. The sentence panel lists Daily.vsc, whose two Items make the count of 2
        ' asserted below.
        Later(Sub() ClickButton(objSentences.tbrSentenceCollections, 0))
        Thread.Sleep(1500)
        m_program.Ui(Sub()
                         objSentences.lstSentenceCollections.SelectedIndex = 0
                         Raise(objSentences.lstSentenceCollections, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                     End Sub)
        Assert.Equal(2, m_program.Ui(Function() objMissing.SentenceCollection.Count))
        m_program.Messages.Clear()
        m_program.Ui(Sub()
                         objSentences.RefreshFiles()
                         objSentences.SelectDataFile("No Such Collection")
                     End Sub)
        Assert.True(WaitMessage("Sentence collection is not available"))
        Assert.Equal(2, m_program.Ui(Function() objMissing.SentenceCollection.Count))
        Dim frmSentences As FSentenceEditor = OpenEditor(Of FSentenceEditor)(Sub() ClickButton(objSentences.tbrSentenceCollections, 2))
        CloseEditor(frmSentences)

        ' A worksheet of the misc kind, checked only for its show and hide pictures.
        Dim objMisc As UActivityUIM = CType(OpenWorksheet("Letter Patterns"), CMiscActivity).Display
        m_program.Ui(Sub() Raise(objMisc.picHideSettings, "OnClick", EventArgs.Empty))
        Assert.False(m_program.Ui(Function() objMisc.pnlRight.Visible))
        m_program.Ui(Sub() Raise(objMisc.picShowSettings, "OnClick", EventArgs.Empty))
        Assert.True(m_program.Ui(Function() objMisc.pnlRight.Visible))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    Private Function OpenWordListEditor(ByVal strFolder As String) As FWordListEditor
        ' The folder is set before the editor opens, so its dialogs and the panels look at the
        ' test's files.
        m_program.Ui(Sub() MStart.Workspace.AppSettings.WordListsFolder = strFolder)
        Return OpenEditor(Of FWordListEditor)(Sub() ProgramFixture.FindItem(MStart.Workspace, "btnWordListEditor").PerformClick())
    End Function

    <Fact>
    Public Sub WordListEditorSavesTypedRowsOpensAndDeletesAndTheWorksheetsSeeTheList()
        Dim strFolder As String = Folder("wle")
        ' The Matching worksheet is opened first, so its panel can show the list the editor saves.
        Dim objPanel As UActivityUI = CType(OpenWorksheet("Matching"), CWordListActivity).Display
        Dim frm As FWordListEditor = OpenWordListEditor(strFolder)
        TypeRow(frm, frm.grdWordList, "tiger", "2", "noun", "a big striped cat")
        ' A row with no word. The saved file below holds only tiger and lion, so such a row is not
        ' written.
        TypeRow(frm, frm.grdWordList, "", "3", "", "a row without a word")
        TypeRow(frm, frm.grdWordList, "lion", "1", "noun", "king of beasts")
        Dim strFile As String = Path.Combine(strFolder, "Cats.vwl")
        AnswerDialog(strFile)
        ' Save As answers its file dialog with Cats.vwl. The open panel then lists the new file
        ' without a refresh.
        Press(frm, "btnSaveAs")
        Thread.Sleep(1000)
        Assert.Equal({"Cats.vwl"}, m_program.Ui(Function() objPanel.lstWordLists.Items.Cast(Of String).ToArray))
        Dim objSaved As New DataSet
        objSaved.ReadXml(strFile)
        ' Reading the file back through DataSet gives one row per Item, in grid order, under the
        ' column Word.
        Assert.Equal({"tiger", "lion"}, objSaved.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Word"))).ToArray)

        ' New Word List empties the grid, so Cells gives "".
        Press(frm, "btnNewWordList")
        Assert.Equal("", Cells(frm.grdWordList))
        AnswerDialog(strFile)
        ' Edit Word List opens the saved file. The grid then holds the two saved rows in saved
        ' order.
        Press(frm, "btnEditWordList")
        Thread.Sleep(1000)
        Assert.Equal("tiger|2|noun|a big striped cat; lion|1|noun|king of beasts", Cells(frm.grdWordList))
        TypeRow(frm, frm.grdWordList, "puma", "3", "noun", "a mountain cat")
        ' "Yes" confirms the deletions below. Row 0 is tiger, so deleting the selected rows leaves
        ' lion and puma.
        m_program.Answer = "Yes"
        m_program.Ui(Sub() View(frm.grdWordList).Rows(0).Selected = True)
        Press(frm, "btnDeleteSelectedRows")
        Assert.Equal("lion|1|noun|king of beasts; puma|3|noun|a mountain cat", Cells(frm.grdWordList))
        m_program.Ui(Sub()
                         View(frm.grdWordList).ClearSelection()
                         ' With row 1 (puma) alone selected, Delete Non-Selected Rows leaves only
                         ' puma.
                         View(frm.grdWordList).Rows(1).Selected = True
                     End Sub)
        Press(frm, "btnDeleteNonSelectedRows")
        Assert.Equal("puma|3|noun|a mountain cat", Cells(frm.grdWordList))
        m_program.Answer = "OK"
        ' Save writes to the file Edit Word List opened, with no dialog. The file then holds the
        ' single puma row.
        Press(frm, "btnSave")
        Thread.Sleep(500)
        Dim objResaved As New DataSet
        objResaved.ReadXml(strFile)
        Assert.Equal("puma", objResaved.Tables(0).Rows(0)("Word"))
        Assert.Equal(1, objResaved.Tables(0).Rows.Count)
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WordListEditorCutsCopiesAndPastesInACellAndPrintsTheList()
        Dim frm As FWordListEditor = OpenWordListEditor(Folder("edit"))
        TypeRow(frm, frm.grdWordList, "sunflower", "1", "noun", "a tall yellow flower")
        m_program.Ui(Sub()
                         ' Edits the Clue cell "a tall yellow flower". Select(0, 7) takes "a tall
                         ' ", and Cut leaves "yellow flower" with the caret at 0. The first Paste
                         ' gives "a tall yellow flower" with the caret at 7, and the second gives
                         ' "a tall a tall yellow flower".
                         frm.grdWordList.CurrentCell = frm.grdWordList.DataRows(0).Cells(3)
                         View(frm.grdWordList).BeginEdit(False)
                         Dim objBox As TextBox = CType(View(frm.grdWordList).EditingControl, TextBox)
                         objBox.Select(0, 7)
                     End Sub)
        Press(frm, "btnCut")
        Press(frm, "btnPaste")
        Press(frm, "btnPaste")
        ' Copies "a ", then pastes it at position 0, giving "a a tall a tall yellow flower".
        m_program.Ui(Sub() CType(View(frm.grdWordList).EditingControl, TextBox).Select(0, 2))
        Press(frm, "btnCopy")
        m_program.Ui(Sub() CType(View(frm.grdWordList).EditingControl, TextBox).Select(0, 0))
        Press(frm, "btnPaste")
        ' Ending the edit commits the editing box's text to the cell's Value.
        m_program.Ui(Sub() View(frm.grdWordList).EndEdit())
        Assert.Equal("a a tall a tall yellow flower", m_program.Ui(Function() frm.grdWordList.DataRows(0).Cells(3).Value))

        ' The preview is taken first and the print second. Each is then checked against the
        ' other's page.
        Dim objPreview As Bitmap = PreviewPage(Sub() Press(frm, "btnPrintPreview"))
        AssertPrintedAsPreviewed(PrintedPdf(Sub() Press(frm, "btnPrint")), objPreview)
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WordListEditorImportsDelimitedTextAndDistilsATextWithItsOptions()
        Dim strFolder As String = Folder("import")
        ' A blank line, a line of two fields and one of a single word. With ";" as delimiter,
        ' three fields fill Word, Classification and Clue. Two fields fill Word and Clue, and a
        ' lone word fills only Word. The blank line gives no row, and Level stays empty
        ' throughout.
        File.WriteAllText(Path.Combine(strFolder, "pets.txt"), "cat;noun;a pet that purrs" & vbLf & vbLf & "dog;a pet that barks" & vbLf & "parrot" & vbLf)
        File.WriteAllText(Path.Combine(strFolder, "story.txt"), "The cat sat. Elephants walk slowly," & vbLf & "and elephants don't run!")
        Dim frm As FWordListEditor = OpenWordListEditor(strFolder)
        ' The two settings are restored in Finally, so later tests see the values they had before.
        Dim strDelimiter As String = MStart.Workspace.AppSettings.Delimiter
        Dim intMinChars As Integer = MStart.Workspace.AppSettings.MagicDistillerMinChars
        Try
            ' Answers the options dialog with delimiter ";" and a minimum word length of 4, then
            ' OK.
            m_program.Handlers("FEditorOptions") = Sub(f)
                                                       m_program.Handlers.Remove("FEditorOptions")
                                                       Dim objOptions As FEditorOptions = CType(f, FEditorOptions)
                                                       objOptions.cboDelimiter.Text = ";"
                                                       objOptions.updnMinChars.Value = 4
                                                       objOptions.btnOk.PerformClick()
                                                   End Sub
            Press(frm, "btnOptions")
            Thread.Sleep(1000)
            Assert.Equal(";", MStart.Workspace.AppSettings.Delimiter)
            AnswerDialog(Path.Combine(strFolder, "pets.txt"))
            Press(frm, "btnImportDelimitedText")
            Thread.Sleep(1000)
            Assert.Equal("cat||noun|a pet that purrs; dog|||a pet that barks; parrot|||", Cells(frm.grdWordList))
            ' "No" is the reply to the question the distiller asks. The grid afterwards holds only
            ' the distilled words, with the imported pets rows gone.
            m_program.Answer = "No"
            AnswerDialog(Path.Combine(strFolder, "story.txt"))
            Press(frm, "btnMagicDistiller")
            Thread.Sleep(1000)
            ' With the minimum of 4, "The", "cat", "sat", "and" and "run" are dropped. "Elephants"
            ' and "elephants" give one lower-case row. The words keep the order in which they
            ' first appear, and "don't" keeps its apostrophe.
            Assert.Equal("elephants|||; walk|||; slowly|||; don't|||", Cells(frm.grdWordList))
            CloseEditor(frm)
        Finally
            MStart.Workspace.AppSettings.Delimiter = strDelimiter
            MStart.Workspace.AppSettings.MagicDistillerMinChars = intMinChars
        End Try
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' The selected lists are searched together (one table), and the found words replace the
    ''' list in the editor, sorted by word.
    ''' </summary>
    <Fact>
    Public Sub SearchAndRetrieveFindsWordsInAllTheSelectedLists()
        Dim strFolder As String = Folder("search")
        WriteList(Path.Combine(strFolder, "Editor.vwl"), "Northwind Learning", "sing", "sang", "ring")
        WriteList(Path.Combine(strFolder, "Wizard.vwl"), "Northwind Learning", "bring", "song")
        Dim frm As FWordListEditor = OpenWordListEditor(strFolder)
        Press(frm, "btnSearch")
        Dim frmSearch As FWordListSearch = WaitFor(Of FWordListSearch)()
        m_program.Ui(Sub()
                         frmSearch.lstFiles.SetSelected(0, True)
                         frmSearch.lstFiles.SetSelected(1, True)
                         ' "%" is a wildcard, so "%ing" matches words ending in ing. That gives
                         ' sing and ring from Editor.vwl and bring from Wizard.vwl, but not sang
                         ' or song. Sorted by word, they read bring, ring, sing.
                         frmSearch.txtWord.Text = "%ing"
                         frmSearch.btnFind.PerformClick()
                     End Sub)
        Assert.Equal("bring|1|noun|clue of bring; ring|1|noun|clue of ring; sing|1|noun|clue of sing", Cells(frm.grdWordList))
        m_program.Ui(Sub() frmSearch.Close())
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub CombineListsAppendsAListAndTurnsAwayAFileOfAnotherKind()
        Dim strFolder As String = Folder("combine")
        WriteList(Path.Combine(strFolder, "One.vwl"), "Northwind Learning", "alpha", "beta")
        WriteList(Path.Combine(strFolder, "Two.vwl"), "Northwind Learning", "gamma")
        File.WriteAllText(Path.Combine(strFolder, "Bad.vwl"), "<notes><line>not a list</line></notes>")
        Dim frm As FWordListEditor = OpenWordListEditor(strFolder)
        AnswerDialog(Path.Combine(strFolder, "One.vwl"))
        ' The first combine brings in alpha and beta, and the second appends gamma. Only the Word
        ' field of each row is compared.
        Press(frm, "btnCombineWordLists")
        Thread.Sleep(800)
        AnswerDialog(Path.Combine(strFolder, "Two.vwl"))
        Press(frm, "btnCombineWordLists")
        Thread.Sleep(800)
        Assert.Equal("alpha; beta; gamma", String.Join("; ", Cells(frm.grdWordList).Split(";"c).Select(Function(r) r.Trim.Split("|"c)(0))))
        m_program.Messages.Clear()
        ' Bad.vwl is XML but not a word list. It is reported, and the grid keeps its three rows.
        AnswerDialog(Path.Combine(strFolder, "Bad.vwl"))
        Press(frm, "btnCombineWordLists")
        Assert.True(WaitMessage("Unable to open"))
        Assert.Equal(3, m_program.Ui(Function() frm.grdWordList.DataRows.Count))
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' The Jet provider is a Windows component: here the conversion stops with a report and leaves
    ''' the editor working.
    ''' </summary>
    <Fact>
    Public Sub ConvertLegacyDatabaseReportsThatTheDatabaseCannotBeRead()
        Dim strFolder As String = Folder("convert")
        ' A file with the database extension that holds no database, only zero bytes.
        File.WriteAllBytes(Path.Combine(strFolder, "Old.mdb"), New Byte(511) {})
        Dim frm As FWordListEditor = OpenWordListEditor(strFolder)
        m_program.Messages.Clear()
        AnswerDialog(Path.Combine(strFolder, "Old.mdb"))
        ' Convert asks first for the database, then for a folder. The second answer is primed only
        ' after the first dialog has had time to close.
        Press(frm, "btnConvertDB")
        Thread.Sleep(800)
        AnswerDialog(strFolder)
        Thread.Sleep(2000)
        Assert.True(WaitMessage("OleDb"))
        ' The failure is recorded as an error from FWordListEditor, and no list file is written to
        ' the folder.
        Assert.Contains(m_program.TakeErrors(), Function(e) e.StartsWith("FWordListEditor"))
        Assert.Empty(Directory.GetFiles(strFolder, "*.vwl"))
        ' The editor still takes a typed row afterwards, so it has been left working.
        TypeRow(frm, frm.grdWordList, "still", "1", "", "")
        Assert.Equal("still|1||", Cells(frm.grdWordList))
        CloseEditor(frm)
    End Sub

    ''' <summary>
    ''' The program itself, started as a user starts it, keeps running after Convert Legacy Database
    ''' has reported that it cannot read the database: the editor is closed and worksheets are made.
    ''' (An exception on the finalizer thread ends the program; this test host goes on after one.)
    ''' The menus are clicked at their places in the editor's window, the tree in the main window's.
    ''' </summary>
    <Fact>
    Public Sub ConvertLegacyDatabaseLeavesTheProgramRunning()
        Dim strHome As String = Folder("program")
        Dim strDatabase As String = Path.Combine(strHome, "Old.mdb")
        File.WriteAllBytes(strDatabase, New Byte(511) {})
        ' Lists the windows with titles ending in " Evaluation" that are visible before the
        ' program starts. strMain then picks the first such window not in this list, which is the
        ' new program's main window.
        Dim strShown As String = ProgramFixture.Shell("xdotool search --onlyvisible --name ' Evaluation$'")
        Dim objProgram As Process = ProgramFixture.StartProgram(Nothing, strHome)
        Try
            ' A shell substitution, run anew each time a command uses it, so it finds the window
            ' as it is at that moment.
            Dim strMain As String = "$(for w in $(xdotool search --onlyvisible --name ' Evaluation$'); do grep -qx $w <<< '" & strShown & "' || echo $w; done | head -1)"
            Dim strEditor As String = "$(xdotool search --onlyvisible --name '^Word List Editor' | head -1)"
            ' True when xdotool finds any visible window whose title matches the pattern.
            Dim visible As Func(Of String, Boolean) = Function(strName) ProgramFixture.Shell("xdotool search --onlyvisible --name '" & strName & "'") <> ""
            ' RepeatUntil reruns the command until the check holds. Here it focuses the main
            ' window and types the key path alt+t, e, w until a Word List Editor window is
            ' visible.
            Assert.True(ProgramFixture.RepeatUntil("w=" & strMain & "; xdotool windowfocus $w sleep 0.5 key alt+t sleep 0.7 key e sleep 0.7 key w", Function() visible("^Word List Editor")))
            ' Clicks two points of the editor window, its menu and then an item, until the Open
            ' dialog shows.
            Assert.True(ProgramFixture.RepeatUntil("w=" & strEditor & "; xdotool mousemove --window $w 129 12 click 1 sleep 1 mousemove --window $w 243 140 click 1", Function() visible("^Open$")))
            ' Types the database path into the Open dialog and presses Return, until the folder
            ' chooser shows.
            Assert.True(ProgramFixture.RepeatUntil("w=$(xdotool search --onlyvisible --name '^Open$' | head -1); xdotool windowfocus $w sleep 0.3 type '" & strDatabase & "'; xdotool key Return",
                                                   Function() visible("^Browse For Folder$")))
            ' Return accepts the chooser's folder. The step ends when the chooser is gone and a
            ' window titled OK, the report, is visible.
            Assert.True(ProgramFixture.RepeatUntil("w=$(xdotool search --onlyvisible --name '^Browse For Folder$' | head -1); xdotool windowfocus $w sleep 0.3 key Return",
                                                   Function() Not visible("^Browse For Folder$") AndAlso visible("^OK$")))
            ' tail -1 takes the last OK window listed. The click at its 10,10 point repeats until
            ' no OK window is left.
            Assert.True(ProgramFixture.RepeatUntil("w=$(xdotool search --onlyvisible --name '^OK$' | tail -1); xdotool mousemove --window $w 10 10 click 1", Function() Not visible("^OK$")))
            ' File > Exit in the editor, then three Word Search worksheets from the Worksheets tree.
            Assert.True(ProgramFixture.RepeatUntil("w=" & strEditor & "; xdotool mousemove --window $w 29 12 click 1 sleep 1 mousemove --window $w 61 190 click 1", Function() Not visible("^Word List Editor")))
            For intSheet As Integer = 1 To 3
                ' Double-clicks the same point of the main window's tree three times, three
                ' seconds apart. A window titled Word Search 3 then shows that the third worksheet
                ' was made.
                ProgramFixture.Shell("xdotool mousemove --window " & strMain & " 97 492 click --repeat 2 --delay 120 1")
                Thread.Sleep(3000)
            Next
            Assert.False(objProgram.HasExited)
            Assert.True(visible("^Word Search 3$"))
        Finally
            ' The program is killed whatever the outcome, so it does not outlive the test.
            If Not objProgram.HasExited Then objProgram.Kill()
        End Try
    End Sub

    ''' <summary>The shipped dictionaries, which the editors read beside the program.</summary>
    Private Shared Sub AssertShippedDictionaries()
        ' Both shipped files must sit in Dictionaries under StartupPath. The message names that
        ' path when they do not.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Dictionaries", "us-english.dict")) AndAlso File.Exists(Path.Combine(Application.StartupPath, "Dictionaries", "dictionary.txt")),
                    "The shipped Dictionaries folder is not beside the program (" & Application.StartupPath & ").")
    End Sub

    <Fact>
    Public Sub SpellCheckerChangesAMisspeltWordWithASuggestionAndAutoSpellChecksANewRow()
        AssertShippedDictionaries()
        Dim frm As FWordListEditor = OpenWordListEditor(Folder("spell"))
        ' "elefant" in the Word cell is what the spell check window stops on.
        TypeRow(frm, frm.grdWordList, "elefant", "1", "noun", "a very big animal")
        Press(frm, "btnSpellCheck")
        Dim frmSpell As FSpellCheck = WaitFor(Of FSpellCheck)()
        m_program.Ui(Sub()
                         ' Picking "elephant" and Change replaces the word in the row. The program
                         ' then reports that the check is complete.
                         frmSpell.lstSuggestions.SelectedItem = "elephant"
                         frmSpell.btnChange.PerformClick()
                     End Sub)
        Assert.True(WaitMessage("spelling check is complete"))
        Assert.Equal("elephant|1|noun|a very big animal", Cells(frm.grdWordList))

        ' PopTip1 is switched off before the auto spell check is switched on.
        m_program.Ui(Sub() MStart.Workspace.AppSettings.PopTips.PopTip1 = False)
        Press(frm, "btnAutoSpellCheck")
        ' Adding a row with "animel" in the clue brings up the spell check window again, so
        ' WaitFor finds a second FSpellCheck.
        TypeRow(frm, frm.grdWordList, "giraffe", "2", "noun", "a tall animel")
        frmSpell = WaitFor(Of FSpellCheck)()
        m_program.Ui(Sub()
                         frmSpell.lstSuggestions.SelectedItem = "animal"
                         frmSpell.btnChange.PerformClick()
                     End Sub)
        Thread.Sleep(500)
        Assert.Equal("elephant|1|noun|a very big animal; giraffe|2|noun|a tall animal", Cells(frm.grdWordList))
        ' Pressed a second time, as at the start, to switch the automatic check back.
        Press(frm, "btnAutoSpellCheck")
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub DictionaryFillsTheClueOfTheChosenRowAndAutoDictionaryThatOfANewWord()
        AssertShippedDictionaries()
        Dim frm As FWordListEditor = OpenWordListEditor(Folder("dict"))
        m_program.Ui(Sub() MStart.Workspace.AppSettings.PopTips.PopTip1 = False)
        TypeRow(frm, frm.grdWordList, "anemone", "1", "noun", "")
        m_program.Ui(Sub() frm.grdWordList.CurrentCell = frm.grdWordList.DataRows(0).Cells(0))
        ' Answers the dictionary window: search for "anemone", choose the first row and OK. The
        ' first definition found becomes the row's clue.
        m_program.Handlers("FDictionary") = Sub(f)
                                                m_program.Handlers.Remove("FDictionary")
                                                Dim objDictionary As FDictionary = CType(f, FDictionary)
                                                objDictionary.txtSearch.Text = "anemone"
                                                objDictionary.ButtonSearch.PerformClick()
                                                objDictionary.GridControl.CurrentCell = objDictionary.GridControl.DataRows(0).Cells(0)
                                                objDictionary.btnOK.PerformClick()
                                            End Sub
        Press(frm, "btnDictionary")
        Thread.Sleep(1000)
        Assert.Equal("anemone|1|noun|a soft sea animal with waving arms that sting", Cells(frm.grdWordList))

        Press(frm, "btnAutoDictionary")
        ' Once the automatic dictionary is on, the window comes up already searched, so the
        ' handler only chooses the first row.
        m_program.Handlers("FDictionary") = Sub(f)
                                                m_program.Handlers.Remove("FDictionary")
                                                Dim objDictionary As FDictionary = CType(f, FDictionary)
                                                objDictionary.GridControl.CurrentCell = objDictionary.GridControl.DataRows(0).Cells(0)
                                                objDictionary.btnOK.PerformClick()
                                            End Sub
        Later(Sub()
                  ' Types "balance" into the Word cell, then moves to the Clue cell. The step
                  ' after which the dictionary is answered and its first definition fills the
                  ' clue.
                  Dim objIns As Xceed.Grid.InsertionRow = CType(GetType(FWordListEditor).GetProperty("insertionRow", Flags).GetValue(frm), Xceed.Grid.InsertionRow)
                  frm.grdWordList.CurrentCell = objIns.Cells(0)
                  View(frm.grdWordList).BeginEdit(True)
                  View(frm.grdWordList).EditingControl.Text = "balance"
                  frm.grdWordList.CurrentCell = objIns.Cells(3)
              End Sub)
        Thread.Sleep(1500)
        Press(frm, "btnAddItem")
        ' The new row is the second one. Its Level and Classification were not typed, so they stay
        ' empty.
        Assert.Equal("balance|||to keep steady without falling", Cells(frm.grdWordList).Split(";"c)(1).Trim)
        ' Pressed a second time, as at the start, to switch the automatic dictionary back.
        Press(frm, "btnAutoDictionary")
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>
    ''' One-column editors: typed rows are saved (a row left empty is not), the file opens again,
    ''' a text file is imported one line a row, collections are combined, a file of another kind
    ''' is reported, and the list prints.
    ''' </summary>
    Private Sub CheckLineEditor(Of T As Form)(ByVal strItem As String, ByVal strExtension As String, ByVal setFolder As Action(Of String))
        ' Shared by the one-column editors. strItem is the main-window item that opens the editor,
        ' strExtension the editor's file kind, and setFolder points that kind's folder setting at
        ' the test folder.
        Dim strFolder As String = Folder(strExtension)
        m_program.Ui(Sub() setFolder(strFolder))
        ' A blank line between two lines. The import gives two rows, so blank lines are skipped.
        File.WriteAllText(Path.Combine(strFolder, "lines.txt"), "First imported line." & vbLf & vbLf & "Second imported line." & vbLf)
        ' Has the editor's own extension but is not XML, so combining it must be reported.
        File.WriteAllText(Path.Combine(strFolder, "notes" & strExtension), "not xml at all")
        Dim frm As T = OpenEditor(Of T)(Sub() ProgramFixture.FindItem(MStart.Workspace, strItem).PerformClick())
        ' The one-column editors expose their grid as the non-public property GridControl1.
        Dim grid As Xceed.Grid.GridControl = CType(frm.GetType.GetProperty("GridControl1", Flags).GetValue(frm), Xceed.Grid.GridControl)
        m_program.Ui(Sub() MStart.Workspace.AppSettings.PopTips.PopTip1 = False)
        TypeRow(frm, grid, "The sun rises in the east.")
        TypeRow(frm, grid, "")
        TypeRow(frm, grid, "Rain falls from the clouds.")
        Dim strFile As String = Path.Combine(strFolder, "Mine" & strExtension)
        AnswerDialog(strFile)
        Press(frm, "btnSaveAs")
        Thread.Sleep(800)
        Dim objSaved As New DataSet
        objSaved.ReadXml(strFile)
        ' The empty row typed between the two is not in the file, and column 0 holds each line.
        Assert.Equal({"The sun rises in the east.", "Rain falls from the clouds."}, objSaved.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray)

        AnswerDialog(Path.Combine(strFolder, "lines.txt"))
        ' The import replaces the typed rows with the two lines of lines.txt.
        Press(frm, "btnImportList")
        Thread.Sleep(800)
        Assert.Equal("First imported line.; Second imported line.", Cells(grid))
        ' The first combine starts from the chosen file (the imported rows are not kept), the next appends.
        m_program.Answer = "No"
        ' With the reply "No", the first combine gives the file's two rows and the second appends
        ' them again, four rows in all.
        For intTimes As Integer = 1 To 2
            AnswerDialog(strFile)
            Press(frm, "btnCombineLists")
            Thread.Sleep(800)
        Next
        Assert.Equal("The sun rises in the east.; Rain falls from the clouds.; The sun rises in the east.; Rain falls from the clouds.", Cells(grid))
        Dim objPreview As Bitmap = PreviewPage(Sub() Press(frm, "btnPrintPreview"))
        AssertPrintedAsPreviewed(PrintedPdf(Sub() Press(frm, "btnPrint")), objPreview)
        m_program.Answer = "OK"
        m_program.Messages.Clear()
        ' The reply is back to "OK" so the report can be dismissed.
        AnswerDialog(Path.Combine(strFolder, "notes" & strExtension))
        Press(frm, "btnCombineLists")
        Assert.True(WaitMessage("List cannot be opened"))

        ' The unreadable file leaves the rows combined so far, and they are saved under a new name
        ' rather than over the file they were combined from.
        Assert.Equal("The sun rises in the east.; Rain falls from the clouds.; The sun rises in the east.; Rain falls from the clouds.", Cells(grid))
        ' Save now asks for a name, answered with Combined. The file the rows were combined from
        ' keeps its two rows, and Combined gets all four.
        Dim strCombined As String = Path.Combine(strFolder, "Combined" & strExtension)
        AnswerDialog(strCombined)
        Press(frm, "btnSave")
        Thread.Sleep(800)
        objSaved = New DataSet
        objSaved.ReadXml(strFile)
        Assert.Equal(2, objSaved.Tables(0).Rows.Count)
        objSaved = New DataSet
        objSaved.ReadXml(strCombined)
        Assert.Equal(4, objSaved.Tables(0).Rows.Count)

        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub SentenceEditorSavesOpensImportsCombinesAndPrints()
        ' The sentence editor, run through the shared checks with its extension and folder
        ' setting.
        CheckLineEditor(Of FSentenceEditor)("btnSentenceEditor", ".vsc", Sub(f) MStart.Workspace.AppSettings.SentenceCollectionsFolder = f)
    End Sub

    <Fact>
    Public Sub RiddleEditorSavesOpensImportsCombinesAndPrints()
        ' The riddle editor, run through the same checks.
        CheckLineEditor(Of FRiddleEditor)("btnRiddleEditor", ".vqr", Sub(f) MStart.Workspace.AppSettings.RiddlesFolder = f)
    End Sub

    <Fact>
    Public Sub TextEditorSavesOpensEditsPrintsAndPreviewsAText()
        Dim strFolder As String = Folder("text")
        m_program.Ui(Sub() MStart.Workspace.AppSettings.TextFilesFolder = strFolder)
        ' The Punctuation worksheet is opened first, so its panel can list the text the editor
        ' saves.
        Dim objPanel As UActivityUIT = CType(OpenWorksheet("Punctuation"), CTextActivity).Display
        Dim frm As FTextEditor = OpenEditor(Of FTextEditor)(Sub() ProgramFixture.FindItem(MStart.Workspace, "btnTextEditor").PerformClick())
        m_program.Ui(Sub() frm.txtText.Text = "Bees make honey. They live in hives.")
        Dim strFile As String = Path.Combine(strFolder, "Bees.txt")
        AnswerDialog(strFile)
        Later(Sub() frm.mnuFileSaveAs.PerformClick())
        Dim dtmEnd As Date = Now.AddSeconds(10)
        ' Polls up to 10 s for the file. The extra 300 ms lets the write finish before the file is
        ' read.
        Do Until File.Exists(strFile) OrElse Now > dtmEnd
            Thread.Sleep(100)
        Loop
        Thread.Sleep(300)
        Assert.Equal("Bees make honey. They live in hives.", File.ReadAllText(strFile))
        Assert.Equal({"Bees.txt"}, m_program.Ui(Function() objPanel.lstTextFiles.Items.Cast(Of String).ToArray))

        m_program.Ui(Sub()
                         ' New clears the text at once. It runs within the same Ui call, so the
                         ' assertion sees the result.
                         frm.mnuFileNew.PerformClick()
                         Assert.Equal("", frm.txtText.Text)
                     End Sub)
        AnswerDialog(strFile)
        Later(Sub() frm.mnuFileOpen.PerformClick())
        Thread.Sleep(1000)
        m_program.Ui(Sub()
                         ' Select(0, 5) takes "Bees ", and Cut leaves "make honey. They live in
                         ' hives.". Pasting at the end gives "make honey. They live in hives.Bees
                         ' ". Save writes it to the file opened, with no dialog.
                         frm.txtText.Select(0, 5)
                         frm.mnuEditCut.PerformClick()
                         frm.txtText.Select(frm.txtText.TextLength, 0)
                         frm.mnuEditPaste.PerformClick()
                         frm.mnuFileSave.PerformClick()
                     End Sub)
        Assert.Equal("make honey. They live in hives.Bees ", File.ReadAllText(strFile))

        ' File > Print with OK in the print dialog, then Print Preview.
        m_program.Drive("DialogForm", Sub(f) ProgramFixture.Press(f, "OK"))
        Dim strPdf As String = PrintedPdf(Sub() Later(Sub() frm.mnuFilePrint.PerformClick()))
        AssertPrintedAsPreviewed(strPdf, PreviewPage(Sub() Later(Sub() frm.mnuFilePrintPreview.PerformClick())))
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A list that fails to open is not where the next Save writes the rows already typed.</summary>
    <Fact>
    Public Sub WordListEditorSaveAfterAFailedOpenDoesNotOverwriteTheFailedFile()
        Dim strFolder As String = Folder("failedopen")
        Dim strBad As String = Path.Combine(strFolder, "Notes.vwl")
        ' Has the list extension but holds plain text.
        File.WriteAllText(strBad, "just some notes, not a list")
        Dim frm As FWordListEditor = OpenWordListEditor(strFolder)
        TypeRow(frm, frm.grdWordList, "tiger", "2", "noun", "a big striped cat")
        ' "No" is the reply to the question Edit Word List asks while the tiger row is in the
        ' grid. The failed open is then reported.
        m_program.Answer = "No"
        m_program.Messages.Clear()
        AnswerDialog(strBad)
        Press(frm, "btnEditWordList")
        Assert.True(WaitMessage("Unable to open"))
        m_program.Answer = "OK"
        Dim strKept As String = Path.Combine(strFolder, "Kept.vwl")
        ' Save asks for a name, answered with Kept.vwl. The bad file keeps its text, and Kept.vwl
        ' is written.
        AnswerDialog(strKept)
        Press(frm, "btnSave")
        Thread.Sleep(1000)
        Assert.Equal("just some notes, not a list", File.ReadAllText(strBad))
        Assert.True(File.Exists(strKept))
        CloseEditor(frm)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A text whose save fails on closing keeps the editor open with the text.</summary>
    <Fact>
    Public Sub TextEditorStaysOpenWhenTheSaveOnClosingFails()
        Dim strFolder As String = Folder("textfail")
        m_program.Ui(Sub() MStart.Workspace.AppSettings.TextFilesFolder = strFolder)
        Dim frm As FTextEditor = OpenEditor(Of FTextEditor)(Sub() ProgramFixture.FindItem(MStart.Workspace, "btnTextEditor").PerformClick())
        m_program.Ui(Sub()
                         ' The text is marked modified, so closing asks about saving. "Yes" is the
                         ' reply.
                         frm.txtText.Text = "Owls hunt at night."
                         frm.txtText.Modified = True
                     End Sub)
        m_program.Answer = "Yes"
        ' The "missing" subfolder is never created, so saving to this path fails.
        AnswerDialog(Path.Combine(strFolder, "missing", "Owls.txt"))
        Later(Sub() frm.Close())
        Thread.Sleep(3000)
        m_program.Answer = "OK"
        ' The editor is still open and shown, with its text unchanged.
        Assert.True(m_program.Ui(Function() Not frm.IsDisposed AndAlso frm.Visible))
        Assert.Equal("Owls hunt at night.", m_program.Ui(Function() frm.txtText.Text))
        ' The errors from the failed save are taken and dropped before closing with "No".
        m_program.TakeErrors()
        CloseEditor(frm)
    End Sub

End Class
