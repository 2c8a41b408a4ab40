Imports System.Threading

' Mono's Windows Forms must not be driven from several test threads at once, and the classes that
' use the program's types without its window run before the "Program" collection starts it, so that
' none of them measures or draws beside its UI thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("ZallaLor.VocabularyWF3.Tests.ProgramLast", "VocabularyWF3.Tests")>

Public Class ProgramLast
    Implements ITestCollectionOrderer
    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of Abstractions.ITestCollection)) As IEnumerable(Of Abstractions.ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName = "Program")
    End Function
End Class

''' <summary>
''' Starts the program through MStart.Main on a UI thread of its own, as a user starts it, and
''' answers its dialogs as a user would: Continue on the evaluation screen, close on the purchase
''' reminder, and the button a test names on a message box. Errors the program reports through
''' MExceptionHandler (which traces them) are collected in Errors.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Private ReadOnly m_thread As Thread
    Private ReadOnly m_timer As Timers.Timer
    Private ReadOnly m_errors As New ErrorListener

    ''' <summary>The button text (without the accelerator) pressed on the next message boxes.</summary>
    Public Property Answer As String = "OK"
    ''' <summary>The captions and texts of the message boxes answered so far.</summary>
    Public ReadOnly Property Messages As New List(Of String)
    ''' <summary>
    ''' What to do with a dialog of the given type name (e.g. a file dialog) when it shows. Each dialog
    ''' is handed over once, on the UI thread; the handler removes itself when it is done with it.
    ''' </summary>
    Public ReadOnly Property Handlers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly m_handled As New HashSet(Of Form)
    Private ReadOnly m_installed As New List(Of String)

    Public Sub New()
        InstallDataFolders()
        Trace.Listeners.Add(m_errors)
        m_timer = New Timers.Timer(150)
        AddHandler m_timer.Elapsed, Sub() AnswerDialogs()
        m_timer.Start()
        m_thread = New Thread(AddressOf MStart.Main)
        m_thread.SetApartmentState(ApartmentState.STA)
        m_thread.IsBackground = True
        m_thread.Start()
        Dim dtmEnd As Date = Now.AddSeconds(90)
        Do Until Now > dtmEnd
            Dim frmWorkspace As Form = MStart.Workspace
            If frmWorkspace IsNot Nothing AndAlso frmWorkspace.IsHandleCreated AndAlso frmWorkspace.Visible _
               AndAlso MStart.Splash IsNot Nothing AndAlso MStart.Splash.IsDisposed AndAlso Not OpenFormsOf("FBuyNow").Any Then Exit Do
            Thread.Sleep(100)
        Loop
        Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' The program reads its data folders beside its exe (Application.StartupPath): the samples it
    ''' copies to the Documents folders on the first start, and the dictionaries. Under the test host
    ''' that path is the host's own folder, so the folders built beside the tests are put there for
    ''' the run, as the install puts them beside the exe, and taken away again at the end.
    ''' </summary>
    Private Sub InstallDataFolders()
        For Each strName As String In {"Quotations and Riddles", "Text Files", "Sentence Collections", "Word Lists", "Dictionaries"}
            Dim strSource As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strName)
            Dim strTarget As String = Path.Combine(Application.StartupPath, strName)
            If Directory.Exists(strTarget) OrElse Not Directory.Exists(strSource) Then Continue For
            Directory.CreateDirectory(strTarget)
            m_installed.Add(strTarget)
            For Each strFile As String In Directory.GetFiles(strSource)
                File.Copy(strFile, Path.Combine(strTarget, Path.GetFileName(strFile)))
            Next
        Next
    End Sub

    ''' <summary>Hands the next dialog of that type (see Handlers) to the action, once.</summary>
    Public Sub Drive(ByVal strType As String, ByVal action As Action(Of Form))
        SyncLock Handlers
            Handlers(strType) = Sub(frm)
                                    SyncLock Handlers
                                        Handlers.Remove(strType)
                                    End SyncLock
                                    action(frm)
                                End Sub
        End SyncLock
    End Sub

    ''' <summary>
    ''' Tools > Worksheet Wizard as a user runs it: Next, the kind, Next, then the data pages, which
    ''' fillData fills and leaves on the title page, then the title, Next and Finish.
    ''' </summary>
    Public Sub RunWizard(ByVal strKind As String, ByVal strTitle As String, ByVal fillData As Action(Of FWizard))
        Drive("FWizard", Sub(frm)
                             Dim objWizard As FWizard = CType(frm, FWizard)
                             Press(frm, "Next >")
                             objWizard.treWorksheets.SelectedNode = objWizard.treWorksheets.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = strKind)
                             Press(frm, "Next >")
                             fillData(objWizard)
                             objWizard.txtWorksheetTitle.Text = strTitle
                             Press(frm, "Next >")
                             Press(frm, "Finish")
                         End Sub)
        Click("btnWizard")
    End Sub

    ''' <summary>Clicks the dialog's visible, enabled button with that text (without the accelerator).</summary>
    Public Shared Sub Press(ByVal frm As Control, ByVal strText As String)
        AllControls(frm).OfType(Of Button).First(Function(b) b.Visible AndAlso b.Enabled AndAlso b.Text.Replace("&", "") = strText).PerformClick()
    End Sub

    ''' <summary>Runs a shell command line and returns what it printed.</summary>
    Public Shared Function Shell(ByVal strCommand As String) As String
        Dim objStart As New ProcessStartInfo("bash") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        Using objShell As Process = Process.Start(objStart)
            objShell.StandardInput.Write(strCommand)
            objShell.StandardInput.Close()
            Dim strOutput As String = objShell.StandardOutput.ReadToEnd
            objShell.WaitForExit()
            Return strOutput
        End Using
    End Function

    ''' <summary>
    ''' Starts the program itself (with strFile on its command line, if any) in a new home folder,
    ''' and gets past its start as a user does: Continue on the evaluation window, then the purchase
    ''' reminder's "later" picture (the right-hand one of its two 112 x 31 pictures).
    ''' </summary>
    Public Shared Function StartProgram(ByVal strFile As String, ByVal strHome As String) As Process
        Dim objStart As New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "ZallaLorVocabularyWF3.exe") & """" & If(strFile Is Nothing, "", " """ & strFile & """")) With {.UseShellExecute = False}
        objStart.EnvironmentVariables("HOME") = strHome
        objStart.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(strHome, ".config")
        Dim objProgram As Process = Process.Start(objStart)
        Dim blnReminderShown As Func(Of Boolean) = Function() Shell("xdotool search --onlyvisible --name '^FBuyNow$'") <> ""
        RepeatUntil("w=$(xdotool search --onlyvisible --name '^FEvaluation$' | head -1); [ -n ""$w"" ] && { xdotool windowfocus $w; xdotool key alt+c; }", blnReminderShown)
        RepeatUntil("w=$(xdotool search --onlyvisible --name '^FBuyNow$' | head -1); " &
                    "set -- $(xwininfo -tree -id $w | grep ' 112x31+' | sed -E 's/.* \+([0-9]+)\+([0-9]+) *$/\1 \2/' | sort -n | tail -1); " &
                    "xdotool mousemove $(($1 + 56)) $(($2 + 15)) click 1", Function() Not blnReminderShown())
        Return objProgram
    End Function

    ''' <summary>Waits up to a minute for the check, doing the user's action every two seconds.</summary>
    Public Shared Function RepeatUntil(ByVal strAction As String, ByVal check As Func(Of Boolean)) As Boolean
        Dim dtmEnd As Date = Now.AddSeconds(60)
        Do Until check() OrElse Now > dtmEnd
            Shell(strAction)
            Threading.Thread.Sleep(2000)
        Loop
        Return check()
    End Function

    ''' <summary>The errors the program has reported since the last call, which clears them.</summary>
    Public Function TakeErrors() As List(Of String)
        SyncLock m_errors.Lines
            Dim lstErrors As New List(Of String)(m_errors.Lines)
            m_errors.Lines.Clear()
            Return lstErrors
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs the action on the program's UI thread and waits for it, two minutes at most: a window
    ''' that nobody answers fails the test instead of stopping the run.
    ''' </summary>
    Public Sub Ui(ByVal action As Action)
        If Not MStart.Workspace.InvokeRequired Then
            action()
            Exit Sub
        End If
        Dim exError As Exception = Nothing
        Dim objResult As IAsyncResult = MStart.Workspace.BeginInvoke(New MethodInvoker(Sub()
                                                                                           Try
                                                                                               action()
                                                                                           Catch ex As Exception
                                                                                               exError = ex
                                                                                           End Try
                                                                                       End Sub))
        If Not objResult.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(2)) Then
            Throw New TimeoutException("The program's UI thread did not answer; open windows: " & String.Join(", ", OpenFormsOf(Nothing).Select(Function(f) f.GetType.Name)))
        End If
        If exError IsNot Nothing Then Throw New Exception("On the UI thread: " & exError.Message, exError)
    End Sub

    Public Function Ui(Of T)(ByVal func As Func(Of T)) As T
        Dim result As T = Nothing
        Ui(Sub() result = func())
        Return result
    End Function

    ''' <summary>Clicks the main window's menu or toolbar item of that name, as a user clicks it.</summary>
    Public Sub Click(ByVal strName As String)
        Ui(Sub() FindItem(MStart.Workspace, strName).PerformClick())
    End Sub

    ''' <summary>File > Close on the active worksheet without saving it, so tabs do not pile up.</summary>
    Public Sub CloseWorksheet()
        Answer = "No"
        Click("btnClose")
        Answer = "OK"
    End Sub

    Public Shared Function FindItem(ByVal frm As Form, ByVal strName As String) As ToolStripItem
        For Each objStrip As ToolStrip In AllControls(frm).OfType(Of ToolStrip)()
            Dim objItem As ToolStripItem = FindItem(objStrip.Items, strName)
            If objItem IsNot Nothing Then Return objItem
        Next
        Throw New ArgumentException("No menu or toolbar item named " & strName)
    End Function

    Private Shared Function FindItem(ByVal items As ToolStripItemCollection, ByVal strName As String) As ToolStripItem
        For Each objItem As ToolStripItem In items
            If objItem.Name = strName Then Return objItem
            If TypeOf objItem Is ToolStripDropDownItem Then
                Dim objFound As ToolStripItem = FindItem(CType(objItem, ToolStripDropDownItem).DropDownItems, strName)
                If objFound IsNot Nothing Then Return objFound
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function AllControls(ByVal ctlParent As Control) As IEnumerable(Of Control)
        Dim lstControls As New List(Of Control)
        For Each ctl As Control In ctlParent.Controls
            lstControls.Add(ctl)
            lstControls.AddRange(AllControls(ctl))
        Next
        Return lstControls
    End Function

    Public Shared Function OpenFormsOf(ByVal strTypeName As String) As IEnumerable(Of Form)
        Try
            Return Application.OpenForms.Cast(Of Form).Where(Function(f) strTypeName Is Nothing OrElse f.GetType.Name = strTypeName).ToList
        Catch
            Return New List(Of Form)
        End Try
    End Function

    Private Sub AnswerDialogs()
        Dim frms As List(Of Form)
        Try
            frms = Application.OpenForms.Cast(Of Form).ToList
        Catch
            Exit Sub
        End Try
        For Each frm As Form In frms
            If Not frm.IsHandleCreated OrElse Not frm.Visible Then Continue For
            Dim actHandler As Action(Of Form) = Nothing
            SyncLock Handlers
                If Handlers.TryGetValue(frm.GetType.Name, actHandler) AndAlso m_handled.Add(frm) Then
                    frm.BeginInvoke(New MethodInvoker(Sub() actHandler(frm)))
                    Continue For
                End If
            End SyncLock
            If actHandler IsNot Nothing Then Continue For
            Select Case frm.GetType.Name
                Case "FEvaluation"
                    frm.BeginInvoke(New MethodInvoker(Sub() CType(frm, FEvaluation).btnContinue.PerformClick()))
                Case "FBuyNow"
                    frm.BeginInvoke(New MethodInvoker(Sub() frm.Close()))
                Case "MessageBoxForm"
                    frm.BeginInvoke(New MethodInvoker(Sub() PressButton(frm)))
            End Select
        Next
    End Sub

    Private Sub PressButton(ByVal frm As Form)
        If frm.IsDisposed Then Exit Sub
        Dim buttons As List(Of Button) = AllControls(frm).OfType(Of Button).ToList
        Dim objButton As Button = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answer)
        If objButton Is Nothing Then objButton = buttons.FirstOrDefault
        SyncLock Messages
            Messages.Add(frm.Text & ": " & MessageText(frm))
        End SyncLock
        If objButton IsNot Nothing Then objButton.PerformClick() Else frm.Close()
    End Sub

    ''' <summary>Mono's message box keeps its text in a private field.</summary>
    Private Shared Function MessageText(ByVal frm As Form) As String
        Dim objField As Reflection.FieldInfo = frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If objField Is Nothing Then Return ""
        Return CStr(objField.GetValue(frm))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        Trace.Listeners.Remove(m_errors)
        For Each strFolder As String In m_installed
            Directory.Delete(strFolder, True)
        Next
    End Sub

    Private Class ErrorListener
        Inherits TraceListener
        Public ReadOnly Lines As New List(Of String)
        Public Overrides Sub Write(ByVal message As String)
            WriteLine(message)
        End Sub
        Public Overrides Sub WriteLine(ByVal message As String)
            SyncLock Lines
                Lines.Add(message)
            End SyncLock
        End Sub
    End Class
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
