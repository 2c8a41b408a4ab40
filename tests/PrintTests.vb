Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

''' <summary>
''' File › Page and Printer Setup and File › Print as a user runs them, on the PDF printer that
''' tests/setup-printer.sh makes the default. cups-pdf writes each job as a PDF into the PDF folder
''' of the user's home in the password file (not the HOME of the test run).
''' </summary>
<Collection("Program")>
Public Class PrintTests

    Private ReadOnly m_program As ProgramFixture

    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
    End Sub

    <Fact>
    Public Sub PageSetupInLandscapeLaysTheWorksheetOutAgainAcrossTheSheet()
        Dim objActivity As CActivity = OpenWorksheet("Word Search")
        Dim intMessages As Integer = m_program.Messages.Count
        m_program.Handlers("DialogForm") = Sub(frm)
                                                m_program.Handlers.Remove("DialogForm")
                                                Controls(Of RadioButton)(frm).First(Function(r) r.Text.Replace("&", "") = "Landscape").Checked = True
                                                Controls(Of Button)(frm).First(Function(b) b.Text = "OK").PerformClick()
                                            End Sub
        m_program.Click("btnPageSetup")

        Assert.Empty(m_program.Messages.Skip(intMessages))
        Dim objSettings As Drawing.Printing.PageSettings = objActivity.PrintDoc.DefaultPageSettings
        Assert.True(objActivity.DocumentProperties.Landscape)
        ' The margins come back as the dialog showed them (Mono's in whole millimetres: 25 mm is
        ' 98), and the page spans the long side of the sheet between them.
        Dim intLeft As Integer = objActivity.DocumentProperties.MarginsLeft
        Assert.InRange(intLeft, 98, 100)
        Assert.Equal(objSettings.PaperSize.Height, objActivity.DocumentProperties.BoundsWidth)
        Assert.Equal(objSettings.PaperSize.Height - 2 * intLeft, CInt(objActivity.Pages(0).Width))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    ''' <summary>A paper of the Custom kind (11x14 on this printer) is refused, and the worksheet keeps the paper it had.</summary>
    <Fact>
    Public Sub PageSetupRefusesACustomPaperAndKeepsThePaperItHad()
        Dim objActivity As CActivity = OpenWorksheet("Word Search")
        Dim strPaper As String = objActivity.PrintDoc.DefaultPageSettings.PaperSize.PaperName
        m_program.Handlers("DialogForm") = Sub(frm)
                                                m_program.Handlers.Remove("DialogForm")
                                                Dim objSizes As ComboBox = Controls(Of ComboBox)(frm).First(Function(c) c.Items.Count > 0)
                                                objSizes.SelectedIndex = objSizes.Items.IndexOf("11x14")
                                                Controls(Of Button)(frm).First(Function(b) b.Text = "OK").PerformClick()
                                            End Sub
        m_program.Messages.Clear()
        m_program.Click("btnPageSetup")
        Assert.Contains("not supported", String.Join(" ", m_program.Messages))
        Assert.NotEqual("11x14", strPaper)
        Assert.Equal(strPaper, objActivity.PrintDoc.DefaultPageSettings.PaperSize.PaperName)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub PrintsTheWorksheetWithoutAndTheAnswerKeyWithTheAnswers()
        Dim objActivity As CActivity = OpenWorksheet("Word Search")
        Dim blnOnScreen As Boolean = MGlobalVariables.Global.ShowAnswers
        Dim lstShowAnswers As New List(Of Boolean)
        AddHandler objActivity.PrintDoc.PrintPage, Sub(s, e) lstShowAnswers.Add(MGlobalVariables.Global.ShowAnswers)
        Dim lstBefore As List(Of String) = PdfFiles()

        PrintWith(Sub(frm)
                      frm.updnWorksheets.Value = 1
                      frm.updnAnswerKeys.Value = 1
                  End Sub)

        Dim lstJobs As List(Of String) = WaitForPdfs(lstBefore, 2)
        Assert.Equal(2, lstJobs.Count)
        Assert.All(lstJobs, Sub(f) Assert.Equal(objActivity.Pages.Count, PdfPageCount(f)))
        Assert.Equal({False, True}, lstShowAnswers)
        Assert.Equal(blnOnScreen, MGlobalVariables.Global.ShowAnswers)
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub RegenerateGivesEveryCopyANewVersionAndEvenPagesPrintsTheSecondPage()
        Dim objActivity As CActivity = OpenWorksheet("Matching")
        Assert.Equal(2, objActivity.Pages.Count)
        Dim lstPrinted As New List(Of CPage)
        AddHandler objActivity.PrintDoc.PrintPage, Sub(s, e) lstPrinted.Add(objActivity.Pages(1))
        Dim lstBefore As List(Of String) = PdfFiles()

        PrintWith(Sub(frm)
                      frm.updnWorksheets.Value = 2
                      frm.updnAnswerKeys.Value = 1
                      frm.cboPrintPages.Text = "Even pages"
                      frm.chkRegenerate.Checked = True
                  End Sub)

        ' Pass one prints a worksheet and its key from the same version; pass two a new worksheet.
        Dim lstJobs As List(Of String) = WaitForPdfs(lstBefore, 3)
        Assert.Equal(3, lstJobs.Count)
        Assert.All(lstJobs, Sub(f) Assert.Equal(1, PdfPageCount(f)))
        Assert.Same(lstPrinted(0), lstPrinted(1))
        Assert.NotSame(lstPrinted(1), lstPrinted(2))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub CopyCountsAreRememberedOnlyWhenAsked()
        OpenWorksheet("Word Search")
        Dim decShown() As Decimal = Nothing
        ' No copies are asked for, so nothing prints, but the choices are written back.
        For Each blnSave As Boolean In {True, False}
            PrintWith(Sub(frm)
                          frm.chkSaveSettings.Checked = blnSave
                          frm.updnWorksheets.Value = 0
                          frm.updnAnswerKeys.Value = 0
                      End Sub)
            PrintWith(Sub(frm) decShown = {frm.updnWorksheets.Value, frm.updnAnswerKeys.Value}, False)
            Assert.Equal(If(blnSave, {0D, 0D}, {1D, 1D}), decShown)
        Next
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <Fact>
    Public Sub WithoutAPrinterPagesTakeTheNoPrinterSizeAndPrintingIsRefused()
        Dim objActivity As CActivity = OpenWorksheet("Word Search")
        Dim intMessages As Integer = m_program.Messages.Count
        ' The UI thread is pointed at a print server that does not exist, so it sees no printer.
        m_program.Ui(Sub() cupsSetServer("/nonexistent/cups.sock"))
        Try
            m_program.Click("btnGenerate")
            m_program.Click("btnPageSetup")
            m_program.Click("btnPrint")
        Finally
            m_program.Ui(Sub() cupsSetServer(Nothing))
        End Try
        Assert.Equal(1, objActivity.Pages.Count)
        Assert.Equal(750, CInt(objActivity.Pages(0).Width))
        Assert.Equal(950, CInt(objActivity.Pages(0).Height))
        Assert.Equal({"Page Setup: A printer driver must be installed to modify page settings.",
                      "Print: Printer cannot be accessed."}, m_program.Messages.Skip(intMessages))
        Assert.Empty(m_program.TakeErrors())
    End Sub

    <DllImport("libcups.so.2")>
    Private Shared Sub cupsSetServer(ByVal strServer As String)
    End Sub

    ''' <summary>Opens a new worksheet with the Weather list from the shipped Word Lists folder.</summary>
    Private Function OpenWorksheet(ByVal strActivity As String) As CActivity
        Return m_program.Ui(Function()
                                MStart.Workspace.LoadActivity(strActivity)
                                Dim ctlPanel As UActivityUI = ProgramFixture.AllControls(MStart.Workspace).OfType(Of UActivityUI).Last
                                ctlPanel.ShowFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Word Lists"))
                                ctlPanel.SelectDataFile("Weather")
                                Return MStart.Workspace.ActiveActivity
                            End Function)
    End Function

    ''' <summary>Clicks File › Print, fills the print dialog in with setChoices and presses Print (or Cancel).</summary>
    Private Sub PrintWith(ByVal setChoices As Action(Of FPrint), Optional ByVal blnPrint As Boolean = True)
        m_program.Handlers("FPrint") = Sub(frm)
                                           m_program.Handlers.Remove("FPrint")
                                           Dim frmPrint As FPrint = CType(frm, FPrint)
                                           setChoices(frmPrint)
                                           If blnPrint Then frmPrint.btnPrint.PerformClick() Else frmPrint.btnCancel.PerformClick()
                                       End Sub
        m_program.Click("btnPrint")
    End Sub

    Private Shared Function Controls(Of T As Control)(ByVal frm As Form) As IEnumerable(Of T)
        Return ProgramFixture.AllControls(frm).OfType(Of T)()
    End Function

    Friend Shared Function PdfFiles() As List(Of String)
        Dim strUser As String = File.ReadAllLines("/etc/passwd").First(Function(l) l.StartsWith(Environment.UserName & ":"))
        Dim strFolder As String = Path.Combine(strUser.Split(":"c)(5), "PDF")
        If Not Directory.Exists(strFolder) Then Return New List(Of String)
        Return Directory.GetFiles(strFolder, "*.pdf").ToList
    End Function

    ''' <summary>The PDFs written since lstBefore, once intCount of them are complete (60 s at most).</summary>
    Friend Shared Function WaitForPdfs(ByVal lstBefore As List(Of String), ByVal intCount As Integer) As List(Of String)
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Dim lstNew As List(Of String)
        Do
            Threading.Thread.Sleep(500)
            lstNew = PdfFiles().Except(lstBefore).Where(Function(f) File.ReadAllText(f).TrimEnd.EndsWith("%%EOF")).ToList
        Loop Until lstNew.Count >= intCount OrElse Now > dtmEnd
        Return lstNew
    End Function

    ''' <summary>The first page of the PDF as ghostscript draws it at 100 dots an inch, a dot for each printing unit.</summary>
    Friend Shared Function PdfPageImage(ByVal strFile As String) As Bitmap
        Dim strImage As String = Path.GetTempFileName
        Using objGhostscript As Process = Process.Start(New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -dLastPage=1 -sDEVICE=pnggray -r100 -o """ & strImage & """ """ & strFile & """") With {.UseShellExecute = False})
            objGhostscript.WaitForExit()
        End Using
        Dim objImage As New Bitmap(New MemoryStream(File.ReadAllBytes(strImage)))
        File.Delete(strImage)
        Return objImage
    End Function

    ''' <summary>The smallest rectangle that holds the page's black (its text; lines are grey), empty when there is none.</summary>
    Friend Shared Function BlackArea(ByVal objPage As Bitmap) As Rectangle
        Dim intLeft As Integer = Integer.MaxValue, intTop As Integer = Integer.MaxValue, intRight As Integer = -1, intBottom As Integer = -1
        For y As Integer = 0 To objPage.Height - 1
            For x As Integer = 0 To objPage.Width - 1
                Dim objPixel As Color = objPage.GetPixel(x, y)
                If objPixel.A < 128 OrElse objPixel.R > 90 Then Continue For
                intLeft = Math.Min(intLeft, x) : intRight = Math.Max(intRight, x)
                intTop = Math.Min(intTop, y) : intBottom = Math.Max(intBottom, y)
            Next
        Next
        Return If(intRight < 0, Rectangle.Empty, Rectangle.FromLTRB(intLeft, intTop, intRight + 1, intBottom + 1))
    End Function

    Private Shared Function PdfPageCount(ByVal strFile As String) As Integer
        Return Regex.Matches(File.ReadAllText(strFile), "/Type\s*/Page[^s]").Count
    End Function

End Class
