Imports System.Linq
Imports System.Text

''' <summary>
''' The worksheet-file jobs of the File menu, run through the running program (see ProgramFixture):
''' Save, Save As and Open through Mono's file dialogs, Close with its save prompt and the kind's
''' defaults, Export Page As, a file named on the command line, and the evaluation check on opening.
''' The last two start the program itself in a home folder of their own and answer its windows with
''' xdotool, as a user does.
''' </summary>
<Collection("Program")>
Public Class WorksheetFileTests

    Private ReadOnly m_program As ProgramFixture

    Private Shared ReadOnly s_astrKinds As String() = {"Alphabet Soup", "Alphabetical Order", "Crossword", "Decoding",
        "Framework", "Hidden Letters", "Lined", "Magic Square", "Matching", "Missing Letters", "Multiple Choice", "Spiral",
        "Word Jumbles", "Word Links", "Word Search", "Word Shapes", "Cloze", "Cryptogram", "Punctuation", "Missing Words",
        "Scrambled Sentences", "Letter Patterns"}

    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
        ' The samples shipped beside the program are copied to Documents only when the program
        ' starts from its own folder, which the test host is not.
        Dim objSettings As CAppSettings = MStart.Workspace.AppSettings
        For Each astrPair As String() In {({"Word Lists", objSettings.WordListsFolder}), ({"Text Files", objSettings.TextFilesFolder}),
                                          ({"Sentence Collections", objSettings.SentenceCollectionsFolder})}
            For Each strFile As String In Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, astrPair(0)))
                Dim strTarget As String = Path.Combine(astrPair(1), Path.GetFileName(strFile))
                If Not File.Exists(strTarget) Then File.Copy(strFile, strTarget)
            Next
        Next
        m_program.Answer = "OK"
        m_program.TakeErrors()
    End Sub

    Private ReadOnly Property Workspace As FWorkspace
        Get
            Return MStart.Workspace
        End Get
    End Property

    ''' <summary>A new worksheet of that kind, with a shipped sample as its data, as the wizard makes it.</summary>
    Private Function NewWorksheet(ByVal strKind As String) As CActivity
        Return m_program.Ui(Function()
                                Workspace.LoadActivity(strKind)
                                Dim objActivity As CActivity = Workspace.ActiveActivity
                                If TypeOf objActivity Is CWordListActivity Then objActivity.SelectDataFile("Ocean Life")
                                If TypeOf objActivity Is CTextActivity Then objActivity.SelectDataFile("How Bees Make Honey")
                                If TypeOf objActivity Is CSentenceActivity Then objActivity.SelectDataFile("Everyday Sentences")
                                Return objActivity
                            End Function)
    End Function

    ''' <summary>
    ''' Answers the next file dialog (Mono's own form) as a user does: picks the file type, types the
    ''' name and presses Save or Open.
    ''' </summary>
    Private Sub AnswerFileDialog(ByVal strName As String, Optional ByVal intFileType As Integer = 0)
        m_program.Drive("DialogForm",
                        Sub(frm)
                            Dim lstCombos = ProgramFixture.AllControls(frm).Where(Function(c) c.GetType Is GetType(ComboBox)).Cast(Of ComboBox).ToList
                            lstCombos.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = intFileType
                            lstCombos.First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = strName
                            ProgramFixture.AllControls(frm).OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                        End Sub)
    End Sub

    Private Function TabTitles() As String()
        Return m_program.Ui(Function() Workspace.tabWorkspace.TabPages.Cast(Of Crownwood.DotNetMagic.Controls.TabPage).Select(Function(t) t.Title).ToArray)
    End Function

    ''' <summary>Each page as the printer gets it, as PNG bytes in Base64.</summary>
    Private Shared Function Pages(ByVal objActivity As CActivity) As String()
        Return objActivity.Pages.Cast(Of CPage).Select(
            Function(objPage)
                Using objBitmap As New Bitmap(objActivity.DocumentProperties.BoundsWidth, objActivity.DocumentProperties.BoundsHeight)
                    Using objGraphics As Graphics = Graphics.FromImage(objBitmap)
                        objActivity.PageDraw(objPage, objGraphics, 0, 0, 1.0F, False)
                    End Using
                    Using objStream As New MemoryStream
                        objBitmap.Save(objStream, Imaging.ImageFormat.Png)
                        Return Convert.ToBase64String(objStream.ToArray)
                    End Using
                End Using
            End Function).ToArray
    End Function

    ''' <summary>
    ''' The options of every option group as "Group.Option=value", header and footer included. With
    ''' blnTurnOver each Yes/No option is first turned the other way, as in the options grid.
    ''' </summary>
    Private Shared Function Options(ByVal objGroup As Object, ByVal blnTurnOver As Boolean, Optional ByVal strPath As String = "") As List(Of String)
        Dim lstOptions As New List(Of String)
        For Each objProperty In objGroup.GetType.GetProperties.Where(Function(p) p.CanRead AndAlso p.GetIndexParameters.Length = 0)
            Dim objValue As Object = objProperty.GetValue(objGroup, Nothing)
            If TypeOf objValue Is CPropertiesBase Then
                lstOptions.AddRange(Options(objValue, blnTurnOver, strPath & objProperty.Name & "."))
            ElseIf strPath <> "" AndAlso TypeOf objValue Is String Then
                If blnTurnOver AndAlso objProperty.CanWrite AndAlso {"Yes", "No"}.Contains(CStr(objValue)) Then
                    objProperty.SetValue(objGroup, If(CStr(objValue) = "Yes", "No", "Yes"), Nothing)
                End If
                lstOptions.Add(strPath & objProperty.Name & "=" & CStr(objProperty.GetValue(objGroup, Nothing)))
            End If
        Next
        Return lstOptions
    End Function

    ''' <summary>
    ''' Every kind: a new worksheet with its options turned over and a title of its own is saved with
    ''' File > Save (which asks for a name the first time), closed, and opened again with File > Open.
    ''' The reopened tab is named after the file and shows the same pages, options and title. A later
    ''' File > Save writes to the same file without asking.
    ''' </summary>
    <Fact>
    Public Sub SavedWorksheetOfEveryKindOpensAsSaved()
        Dim strFolder As String = Workspace.AppSettings.WorksheetsFolder
        Dim objDefaults As Dictionary(Of String, Byte()) = Directory.GetFiles(Workspace.ApplicationDataFolder).ToDictionary(Function(f) f, Function(f) File.ReadAllBytes(f))
        Try
            For Each strKind As String In s_astrKinds
                Dim objSaved As CActivity = NewWorksheet(strKind)
                Dim strName As String = "Saved " & strKind
                m_program.Ui(Sub()
                                 objSaved.LoadingProperties = True
                                 Options(objSaved, True)
                                 objSaved.Headers.FirstPageHeader.Title.TitleText = strName
                                 ' The letters a cryptogram gives away are drawn anew at each layout,
                                 ' so the sheet shows all of them or none.
                                 If strKind = "Cryptogram" Then CType(objSaved, CCryptogramActivity).Decoder.DecoderSolution = "All"
                                 objSaved.LoadingProperties = False
                             End Sub)
                m_program.Click("btnGenerate")
                Dim astrSavedPages As String() = m_program.Ui(Function() Pages(objSaved))
                Dim lstSavedOptions As List(Of String) = m_program.Ui(Function() Options(objSaved, False))
                AnswerFileDialog(strName)
                m_program.Click("btnSave")
                Assert.True(File.Exists(Path.Combine(strFolder, strName & ".vws")), strKind)
                Assert.Equal(strName & ".vws", TabTitles.Last)
                m_program.Click("btnClose")

                AnswerFileDialog(strName & ".vws")
                m_program.Click("btnOpen")
                Assert.Equal(strName & ".vws", TabTitles.Last)
                Dim objOpened As CActivity = m_program.Ui(Function() Workspace.ActiveActivity)
                Assert.NotSame(objSaved, objOpened)
                Assert.Equal(astrSavedPages, m_program.Ui(Function() Pages(objOpened)))
                Assert.Equal(lstSavedOptions, m_program.Ui(Function() Options(objOpened, False)))
                Assert.Equal(strName, m_program.Ui(Function() objOpened.Headers.FirstPageHeader.Title.TitleText))
                Assert.Empty(m_program.TakeErrors())

                If strKind = s_astrKinds.Last Then
                    m_program.Ui(Sub() objOpened.Headers.FirstPageHeader.Title.TitleText = "Saved again")
                    Dim blnAsked As Boolean = False
                    m_program.Handlers("DialogForm") = Sub(frm)
                                                           blnAsked = True
                                                           frm.Close()
                                                       End Sub
                    m_program.Click("btnSave")
                    m_program.Handlers.Remove("DialogForm")
                    Assert.False(blnAsked)
                    Assert.Contains("<Value>Saved again</Value>", File.ReadAllText(Path.Combine(strFolder, strName & ".vws")))
                End If
                m_program.Click("btnClose")
            Next
            Assert.DoesNotContain(m_program.Messages, Function(m) m.Contains("save the changes"))
        Finally
            ' Closing kept the turned-over options as each kind's defaults; the later tests start clean.
            For Each strFile As String In Directory.GetFiles(Workspace.ApplicationDataFolder)
                If objDefaults.ContainsKey(strFile) Then File.WriteAllBytes(strFile, objDefaults(strFile)) Else File.Delete(strFile)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' File > Open leaves the tabs as they are and tells the user why, for a file whose name is
    ''' already open, one that is not XML, XML that is not a worksheet, and a name without a
    ''' worksheet extension.
    ''' </summary>
    <Fact>
    Public Sub OpenRefusesAFileAlreadyOpenOrNotAWorksheet()
        Dim strFolder As String = Workspace.AppSettings.WorksheetsFolder
        NewWorksheet("Word Jumbles")
        AnswerFileDialog("Open twice")
        m_program.Click("btnSaveAs")
        File.Copy(Path.Combine(strFolder, "Open twice.vws"), Path.Combine(strFolder, "Open twice.txt"), True)
        File.WriteAllText(Path.Combine(strFolder, "Plain text.vws"), "Not a worksheet")
        File.Copy(Path.Combine(Workspace.AppSettings.WordListsFolder, "Ocean Life.vwl"), Path.Combine(strFolder, "Word list.vws"), True)
        Dim astrTabs As String() = TabTitles()
        For Each astrCase As String() In {({"Open twice.vws", "already open"}), ({"Plain text.vws", "may be damaged"}),
                                          ({"Word list.vws", "not an actual worksheet file"}), ({"Open twice.txt", "extension .vws"})}
            m_program.Messages.Clear()
            AnswerFileDialog(astrCase(0))
            m_program.Click("btnOpen")
            Assert.Equal(astrTabs, TabTitles)
            Assert.Contains(astrCase(1), String.Join(" ", m_program.Messages))
        Next
        Assert.Empty(m_program.TakeErrors())
        m_program.Click("btnClose")
    End Sub

    ''' <summary>Save As refuses the file name of a worksheet open in another tab, from another folder too, as Open does.</summary>
    <Fact>
    Public Sub SaveAsRefusesTheFileNameOfAnotherTab()
        Dim strOther As String = Path.Combine(Path.GetTempPath, "saveas-" & Guid.NewGuid.ToString("N").Substring(0, 6))
        Directory.CreateDirectory(strOther)
        NewWorksheet("Word Jumbles")
        AnswerFileDialog("Same name")
        m_program.Click("btnSaveAs")
        NewWorksheet("Word Jumbles")
        Dim astrTabs As String() = TabTitles()
        m_program.Messages.Clear()
        AnswerFileDialog(Path.Combine(strOther, "Same name"))
        m_program.Click("btnSaveAs")
        Assert.Equal(astrTabs, TabTitles)
        Assert.Contains("already open", String.Join(" ", m_program.Messages))
        Assert.False(File.Exists(Path.Combine(strOther, "Same name.vws")))
        Assert.Empty(m_program.TakeErrors())
        m_program.CloseWorksheet()
        m_program.CloseWorksheet()
    End Sub

    ''' <summary>File > Save of a worksheet whose file was moved away since it was saved asks for a name, as Save As does.</summary>
    <Fact>
    Public Sub SaveOfAWorksheetWhoseFileIsGoneAsksForAName()
        Dim strFolder As String = Workspace.AppSettings.WorksheetsFolder
        NewWorksheet("Word Jumbles")
        AnswerFileDialog("Moved away")
        m_program.Click("btnSaveAs")
        File.Move(Path.Combine(strFolder, "Moved away.vws"), Path.Combine(strFolder, "Moved away.old"))
        AnswerFileDialog("Saved again")
        m_program.Click("btnSave")
        Assert.True(File.Exists(Path.Combine(strFolder, "Saved again.vws")))
        Assert.Contains("Saved again.vws", TabTitles)
        Assert.Empty(m_program.TakeErrors())
        m_program.CloseWorksheet()
    End Sub

    ''' <summary>The selected tab's close cross, clicked with the mouse.</summary>
    Private Sub PressTabClose()
        Dim ptClose As Point = m_program.Ui(Function()
                                                Dim rctTab As Rectangle = Workspace.tabWorkspace.GetTabRect(Workspace.tabWorkspace.SelectedIndex)
                                                Return Workspace.tabWorkspace.PointToScreen(New Point(rctTab.Right - 10, rctTab.Top + rctTab.Height \ 2))
                                            End Function)
        Dim intTabs As Integer = TabTitles.Length
        ProgramFixture.Shell("xdotool mousemove " & ptClose.X & " " & ptClose.Y & " click 1")
        Dim dtmEnd As Date = Now.AddSeconds(20)
        Do While TabTitles.Length = intTabs AndAlso Now < dtmEnd
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    ''' <summary>
    ''' Closing a changed worksheet asks whether to save it (Cancel keeps it open), and the options it
    ''' had become the defaults the next worksheet of its kind starts from; File > Close and the
    ''' tab's close button alike.
    ''' </summary>
    <Fact>
    Public Sub CloseAsksToSaveAndKeepsTheOptionsForTheNextWorksheet()
        Dim strDefaults As String = Workspace.ApplicationDataFolder & "\lined.xml"
        Try
            Dim objFirst = CType(NewWorksheet("Lined"), CLinedActivity)
            m_program.Ui(Sub() objFirst.General.ShowNumbers = "No")
            m_program.Messages.Clear()
            m_program.Answer = "Cancel"
            m_program.Click("btnClose")
            Assert.Contains(objFirst.ActivityTitle, TabTitles)
            Assert.EndsWith("Do you want to save the changes you made to " & objFirst.ActivityTitle & "?", m_program.Messages.Single)
            m_program.Answer = "No"
            m_program.Click("btnClose")
            Assert.DoesNotContain(objFirst.ActivityTitle, TabTitles)

            Dim objSecond = CType(NewWorksheet("Lined"), CLinedActivity)
            Assert.Equal("No", objSecond.General.ShowNumbers)
            m_program.Ui(Sub() objSecond.General.ShowNumbers = "Yes")
            PressTabClose()
            Assert.DoesNotContain(objSecond.ActivityTitle, TabTitles)
            Assert.EndsWith("Do you want to save the changes you made to " & objSecond.ActivityTitle & "?", m_program.Messages.Last)

            Dim objThird = CType(NewWorksheet("Lined"), CLinedActivity)
            Assert.Equal("Yes", objThird.General.ShowNumbers)
            ' Yes saves it first, asking for a name as Save As does.
            m_program.Answer = "Yes"
            AnswerFileDialog("Saved on closing")
            PressTabClose()
            Assert.DoesNotContain(objThird.ActivityTitle, TabTitles)
            Assert.DoesNotContain(objThird, m_program.Ui(Function() Workspace.Activities.Cast(Of CActivity).ToList))
            Assert.True(File.Exists(Path.Combine(Workspace.AppSettings.WorksheetsFolder, "Saved on closing.vws")))
            Assert.Empty(m_program.TakeErrors())
        Finally
            m_program.Answer = "OK"
            File.Delete(strDefaults)
        End Try
    End Sub

    ''' <summary>The pixels of an image, as PNG bytes in Base64, whatever format it came in.</summary>
    Private Shared Function Pixels(ByVal objImage As Image) As String
        Using objBitmap As New Bitmap(objImage), objStream As New MemoryStream
            objBitmap.Save(objStream, Imaging.ImageFormat.Png)
            Return Convert.ToBase64String(objStream.ToArray)
        End Using
    End Function

    ''' <summary>
    ''' File > Export Page As writes the current page, at the page's size, in the format picked in
    ''' the dialog; the lossless ones hold exactly the page the program draws.
    ''' </summary>
    <Fact>
    Public Sub ExportPageWritesTheCurrentPageInEachImageFormat()
        Dim objActivity As CActivity = NewWorksheet("Word Search")
        Dim strPage As String
        Using objPage As Image = Image.FromStream(New MemoryStream(Convert.FromBase64String(m_program.Ui(Function() Pages(objActivity))(0))))
            strPage = Pixels(objPage)
        End Using
        Dim strFolder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strFolder)
        Try
            Dim aobjFormats As Imaging.ImageFormat() = {Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Gif, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png, Imaging.ImageFormat.Tiff}
            Dim astrExtensions As String() = {"bmp", "gif", "jpg", "png", "tif"}
            For intFormat As Integer = 0 To 4
                Dim strFile As String = Path.Combine(strFolder, "page." & astrExtensions(intFormat))
                AnswerFileDialog(strFile, intFormat)
                m_program.Click("btnExport")
                Using objImage As Image = Image.FromFile(strFile)
                    Assert.Equal(aobjFormats(intFormat).Guid, objImage.RawFormat.Guid)
                    Assert.Equal(New Size(objActivity.DocumentProperties.BoundsWidth, objActivity.DocumentProperties.BoundsHeight), objImage.Size)
                    If {"bmp", "png", "tif"}.Contains(astrExtensions(intFormat)) Then Assert.Equal(strPage, Pixels(objImage))
                End Using
            Next
            Assert.Empty(m_program.TakeErrors())
        Finally
            Directory.Delete(strFolder, True)
            m_program.Answer = "No"
            m_program.Click("btnClose")
            m_program.Answer = "OK"
        End Try
    End Sub

    ''' <summary>
    ''' After Save As into the Worksheets folder, Export Page As with a name typed alone writes the
    ''' picture into that folder, where the dialog was.
    ''' </summary>
    <Fact>
    Public Sub ExportPageAfterSaveAsWritesANameTypedAlone()
        NewWorksheet("Word Search")
        Dim strFolder As String = Workspace.AppSettings.WorksheetsFolder
        Try
            AnswerFileDialog("Exported Sheet")
            m_program.Click("btnSaveAs")
            AnswerFileDialog("page", 3)
            m_program.Click("btnExport")
            Assert.Empty(m_program.TakeErrors())
            Using objImage As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(Path.Combine(strFolder, "page.png"))))
                Assert.Equal(Imaging.ImageFormat.Png.Guid, objImage.RawFormat.Guid)
            End Using
        Finally
            File.Delete(Path.Combine(strFolder, "page.png"))
            File.Delete(Path.Combine(strFolder, "Exported Sheet.vws"))
            m_program.Answer = "No"
            m_program.Click("btnClose")
            m_program.Answer = "OK"
        End Try
    End Sub

    ''' <summary>
    ''' The program started with a worksheet on its command line opens it: closing it with
    ''' File > Close keeps that worksheet's own title among the Lined defaults.
    ''' </summary>
    <Fact>
    Public Sub WorksheetOnTheCommandLineOpensAtStart()
        Dim strHome As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Dim strFile As String = Path.Combine(strHome, "From the command line.vws")
        Directory.CreateDirectory(strHome)
        Dim objProgram As Process = Nothing
        Try
            Dim objActivity As CActivity = NewWorksheet("Lined")
            m_program.Ui(Sub()
                             objActivity.Headers.FirstPageHeader.Title.TitleText = "Title from the command line"
                             objActivity.SaveDataToXML(strFile, False)
                         End Sub)
            m_program.Answer = "No"
            m_program.Click("btnClose")
            Dim strShown As String = ProgramFixture.Shell("xdotool search --onlyvisible --name ' Evaluation$'")
            objProgram = ProgramFixture.StartProgram(strFile, strHome)
            Dim strDefaults As Func(Of String) = Function() Directory.GetFiles(strHome, "lined.xml", SearchOption.AllDirectories).FirstOrDefault
            ' File > Close clicked in the new program's main window (the one not shown before it started),
            ' raised over the test's own. (Keys typed into the second program are sometimes lost under Xvfb.)
            Assert.True(ProgramFixture.RepeatUntil("for w in $(xdotool search --onlyvisible --name ' Evaluation$'); do grep -qx $w <<< '" & strShown &
                                    "' || { xdotool windowraise $w mousemove --window $w 28 12 click 1 sleep 0.8 mousemove --window $w 67 58 click 1; }; done", Function() strDefaults() IsNot Nothing))
            Threading.Thread.Sleep(1000)
            Assert.Contains("<Value>Title from the command line</Value>", File.ReadAllText(strDefaults()))
        Finally
            m_program.Answer = "OK"
            If objProgram IsNot Nothing AndAlso Not objProgram.HasExited Then objProgram.Kill()
            Directory.Delete(strHome, True)
        End Try
    End Sub

    ''' <summary>
    ''' A worksheet saved in the evaluation carries the version and the date key the evaluation
    ''' checks on opening; one without a version ends the evaluation program once the user has read
    ''' why.
    ''' </summary>
    <Fact>
    Public Sub EvaluationChecksTheWorksheetOnOpening()
        Dim strHome As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Dim strFile As String = Path.Combine(strHome, "No version.vws")
        Directory.CreateDirectory(strHome)
        Dim objProgram As Process = Nothing
        Try
            Dim objActivity As CActivity = NewWorksheet("Lined")
            m_program.Ui(Sub() objActivity.SaveDataToXML(strFile, False))
            m_program.Answer = "No"
            m_program.Click("btnClose")
            Dim strWorksheet As String = File.ReadAllText(strFile)
            Assert.Matches("<Version>\d+\.\d+\.\d+</Version>", strWorksheet)
            Assert.Matches("<DataKey>.+</DataKey>", strWorksheet)
            File.WriteAllText(strFile, RegularExpressions.Regex.Replace(strWorksheet, "<Version>.*</Version>", ""), Encoding.Unicode)

            objProgram = ProgramFixture.StartProgram(strFile, strHome)
            ' The message box's OK button, clicked.
            Assert.True(ProgramFixture.RepeatUntil("w=$(xdotool search --onlyvisible --name '^OK$' | tail -1); [ -n ""$w"" ] && xdotool mousemove --window $w 10 10 click 1",
                                    Function() objProgram.HasExited))
            Assert.Empty(Directory.GetFiles(strHome, "lined.xml", SearchOption.AllDirectories))
        Finally
            m_program.Answer = "OK"
            If objProgram IsNot Nothing AndAlso Not objProgram.HasExited Then objProgram.Kill()
            Directory.Delete(strHome, True)
        End Try
    End Sub

End Class
