' Main window of a worksheet-making application. At load it prepares the user folders and saved
' settings, then builds the menu, toolbar and status bar, and it shows each open worksheet
' activity as a tab. An activity is created by name from the tree view, a saved file or the
' wizard, and is stored in Activities under its title. The selected tab's title decides which
' activity becomes ActiveActivity. Every toolbar and menu click arrives in one ItemClick handler
' and is routed by item name to page, zoom, save, print and editor actions on ActiveActivity.
' AllowTabProcessing and m_blnBlockToolbarEvents mute tab and zoom events while code changes those
' controls itself, and settings go back to an XML file when the window closes.
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports PrintAdjust

Friend Class FWorkspace

    ''' <summary>
    ''' Runs the designer setup first, so the panels exist before they are tinted below. Any failure
    ''' while setting the colour is ignored, so the form still opens with whatever colour the
    ''' designer gave the panel.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Xceed.Grid.Licenser.LicenseKey = "<XCEED_GRID_LICENSE_KEY>"
        'Add any initialization after the InitializeComponent() call
        Try
            ' The colour is applied after InitializeComponent, so it replaces the value the
            ' designer assigned to the tab host panel.
            Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(186, 206, 214) ' Control
            pnlTabBase.BackColor = c
        Catch e As Exception
            'Do Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The zoom combo on the standard toolbar. SetupBars finds it by searching the bars, so reads
    ''' and writes reach the displayed combo. Its text holds a percentage such as "70%", which Zoom
    ''' and SaveAppSettings turn back into a fraction like 0.7.
    ''' </summary>
    Dim m_cboZoom As DevComponents.DotNetBar.ComboBoxItem
    ''' <summary>
    ''' These item fields stay Nothing until SetupBars creates them or looks them up by name in the
    ''' bar manager. Nothing may use them before that call in LoadRoutines; DisableToolbars and the
    ''' status label assignments depend on it.
    ''' </summary>
    Public m_btnClose As DevComponents.DotNetBar.ButtonItem
    Public m_lblStatusPage As DevComponents.DotNetBar.LabelItem
    Dim m_lblStatusDate As DevComponents.DotNetBar.LabelItem
    Public m_btnAnswers As DevComponents.DotNetBar.ButtonItem
    Public m_btnToolbarButtonsLarge As DevComponents.DotNetBar.ButtonItem
    Public m_btnToolbarButtonsSmall As DevComponents.DotNetBar.ButtonItem
    Public m_btnStandardToolbar As DevComponents.DotNetBar.ButtonItem
    Public m_tbStandard As DevComponents.DotNetBar.Bar
    Dim m_btnZoomIn As DevComponents.DotNetBar.ButtonItem
    Dim m_btnZoomOut As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' True only while code writes the zoom combo text itself. Zoom checks it first and returns at
    ''' once, so a value that was only being displayed is not applied again or used to redraw the
    ''' page.
    ''' </summary>
    Dim m_blnBlockToolbarEvents As Boolean = False

    Private _objAppSettings As CAppSettings
    Private _objActiveActivity As CActivity
    ''' <summary>
    ''' Open activities keyed by title. The tab that shows each activity carries the same title, and
    ''' ActivateActivity, SaveActivity and SaveActivityAs find the activity by reading the selected
    ''' tab's title.
    ''' </summary>
    Private _objActivities As New CActivityCollection
    ''' <summary>
    ''' Gate for tab selection events. While False, tabWorkspace_SelectionChanged does nothing, so
    ''' tabs can be added, removed or selected from code without an activity being activated halfway
    ''' through that work.
    ''' </summary>
    Private _blnAllowTabProcessing As Boolean = False
    ''' <summary>
    ''' Per-user application data folder set by GetFolderPaths. GetAppSettings, SaveAppSettings and
    ''' SetupBars build the appsettings.xml path from it.
    ''' </summary>
    Private _strApplicationDataFolder As String
    Private _strMyDocumentsFolder As String
    Private _blnLoadingSavedActivity As Boolean = False
    ''' <summary>
    ''' Used as the caption of message boxes and in prompts. LoadRoutines replaces it when the
    ''' global evaluation flag is set.
    ''' </summary>
    Private _strApplicationName As String = "Vocabulary Worksheet Factory 3"
    ''' <summary>
    ''' Starts with a backslash because the help calls append it directly to
    ''' Application.StartupPath.
    ''' </summary>
    Private _strHelpFile As String = "\VocabularyWF3.chm"

#Region "Properties"
    ''' <summary>
    ''' These are plain accessors over the fields above. None of them validates or raises events, so
    ''' setting ActiveActivity or Activities does not touch the tabs or toolbars; callers update
    ''' those themselves.
    ''' </summary>
    Public Property AppSettings() As CAppSettings
        Get
            Return _objAppSettings
        End Get
        Set(ByVal Value As CAppSettings)
            _objAppSettings = Value
        End Set
    End Property
    Public Property ActiveActivity() As CActivity
        Get
            Return _objActiveActivity
        End Get
        Set(ByVal Value As CActivity)
            _objActiveActivity = Value
        End Set
    End Property
    Public Property Activities() As CActivityCollection
        Get
            Return _objActivities
        End Get
        Set(ByVal Value As CActivityCollection)
            _objActivities = Value
        End Set
    End Property
    Public Property AllowTabProcessing() As Boolean
        Get
            Return _blnAllowTabProcessing
        End Get
        Set(ByVal Value As Boolean)
            _blnAllowTabProcessing = Value
        End Set
    End Property
    Public Property ApplicationDataFolder() As String
        Get
            Return _strApplicationDataFolder
        End Get
        Set(ByVal Value As String)
            _strApplicationDataFolder = Value
        End Set
    End Property
    Public Property MyDocumentsFolder() As String
        Get
            Return _strMyDocumentsFolder
        End Get
        Set(ByVal Value As String)
            _strMyDocumentsFolder = Value
        End Set
    End Property
    Public Property LoadingSavedActivity() As Boolean
        Get
            Return _blnLoadingSavedActivity
        End Get
        Set(ByVal Value As Boolean)
            _blnLoadingSavedActivity = Value
        End Set
    End Property
    Public Property ApplicationName() As String
        Get
            Return _strApplicationName
        End Get
        Set(ByVal Value As String)
            _strApplicationName = Value
        End Set
    End Property
    Public Property HelpFile() As String
        Get
            Return _strHelpFile
        End Get
        Set(ByVal Value As String)
            _strHelpFile = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Drawing surface of the form, created near the end of LoadRoutines. It is Nothing before that
    ''' point.
    ''' </summary>
    Public Graphics As Drawing.Graphics
    ''' <summary>
    ''' The status bar progress item, found by SetupBars with a search of the bars so that it is the
    ''' displayed instance. It is public so it can be reached from outside this form.
    ''' </summary>
    Public MyProgressBar As DevComponents.DotNetBar.ProgressBarItem

#Region "Mouse Cursor Events"
    ''' <summary>
    ''' Paints the collapsed worksheet panel's caption vertically. The font error check runs first,
    ''' and any drawing failure is passed to the shared handler instead of breaking the paint cycle.
    ''' </summary>
    Private Sub pnlHideLeftTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHideLeftTitle.Paint
        MUtilities.CatchFontError()
        Try
            ' After a 90 degree rotation, a drawing point (x, y) lands on the panel at (-y, x).
            ' The string drawn at (42, -17) therefore starts 17 pixels from the left edge and 42
            ' pixels down, and it reads from top to bottom along the narrow panel.
            e.Graphics.RotateTransform(90)
            ' A regular-style copy of the panel font is used, so a bold or italic panel font does
            ' not carry over into the vertical caption.
            Dim FontPnlLeftTitle As New Font(pnlHideLeftTitle.Font, FontStyle.Regular)
            e.Graphics.DrawString("Worksheets", FontPnlLeftTitle, New System.Drawing.Pen(pnlHideLeftTitle.ForeColor).Brush, 42, -17)
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Collapses the worksheet list: the narrow panel with the vertical caption takes its place,
    ''' and the splitter is hidden with it. picShowActivities_Click reverses all three flags. The
    ''' flags are changed together so that exactly one of the two panels shows.
    ''' </summary>
    Private Sub picHideActivities_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHideActivities.Click
        Try
            pnlHideLeft.Visible = True
            pnlLeft.Visible = False
            splLeft.Visible = False
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    Private Sub picShowActivities_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picShowActivities.Click
        Try
            pnlHideLeft.Visible = False
            pnlLeft.Visible = True
            splLeft.Visible = True
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' All startup work sits in LoadRoutines, so it runs once the form's handle exists but before
    ''' the form is first shown.
    ''' </summary>
    Private Sub frmWorkspace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadRoutines()
    End Sub
    Private Sub FWorkspace_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        'Trapped
    End Sub
    ''' <summary>
    ''' Startup sequence, and the order matters. GetFolderPaths fills the folder properties that
    ''' SetupMyDocFolders and GetAppSettings read. AppSettings must exist before the font check,
    ''' tree view, bars and window placement use it. SetupBars must run before the date label and
    ''' DisableToolbars, which reach items it creates. Tab processing stays off during setup, and
    ''' the Finally turns it on even when a step throws.
    ''' </summary>
    Private Sub LoadRoutines()
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Layout is suspended while the tree and bars are built, and ResumeLayout further down
            ' resumes it on the path that completes.
            Me.SuspendLayout()
            MUtilities.CatchFontError()
            AllowTabProcessing = False
            'Look up list of installed printers.
            Dim objPrinter As New System.Drawing.Printing.PrinterSettings

            'Fix printer settings for any 3rd party closed-source printer problems.
            Try
                ' Any failure from the printer adjustment is ignored, so startup continues with
                ' settings that could not be adjusted.
                PrintAdjust.FixPrinterSettings(objPrinter)
            Catch ex As Exception
                'Do nothing
            End Try

            MUtilities.CatchFontError()
            GetFolderPaths()
            SetupMyDocFolders()
            GetAppSettings()
            CheckDefaultFonts()
            SetupActivitiesTreeView()
            SetupBars()
            ApplyMainWindowSettings()

            ' The status date label shows today's date in the long format of the current culture.
            ' It is set once at load and not refreshed later.
            m_lblStatusDate.Text = System.DateTime.Today.ToLongDateString

            ' No worksheet is open yet, so every worksheet command starts disabled. LoadActivity
            ' and ActivateActivity enable them through EnableToolbars.
            DisableToolbars()
            AllowTabProcessing = True
            ' Runs after GetAppSettings because it may rewrite the stored printer name in
            ' AppSettings.
            CheckPrinterSettings()
            MUtilities.FixFPUa()
            ' The start page is optional. An ArithmeticException while building it is swallowed
            ' without a report, and any other exception goes to the shared handler; either way
            ' startup continues.
            If AppSettings.StartPage = True Then
                Try
                    ShowStartPage()
                Catch eA As ArithmeticException
                    'Trapped
                Catch ex As Exception
                    MExceptionHandler.HandleException(Name, ex)
                End Try
            End If
            ' The page counter stays blank until MenuUpdate fills it with the count from an
            ' activity.
            m_lblStatusPage.Text = String.Empty
            MUtilities.FixFPUa()
            ' In evaluation mode, both the window caption and the name used in message boxes are
            ' changed.
            If MGlobalVariables.[Global].Eval = True Then
                ApplicationName = "Vocabulary Worksheet Factory 3 Evaluation"
                Text = "Vocabulary Worksheet Factory 3 Evaluation"
            End If
            Graphics = CreateGraphics()
            ' A splash form, if one was shown, is closed only now that the main window is ready.
            If Not MStart.Splash Is Nothing Then
                MStart.Splash.Close()
            End If
            ResumeLayout()
            MUtilities.PauseForEvents(200)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' In evaluation mode, a modal purchase dialog is shown over the workspace. Only if the
            ' user chose to buy is the dialog disposed and the purchase page opened. A failure to
            ' start the browser shows a message instead of reaching the shared handler.
            If MGlobalVariables.[Global].Eval = True Then
                Dim BuyNow As New FBuyNow
                BuyNow.ShowDialog(MStart.Workspace)
                If BuyNow.BuyNow Then
                    Try
                        BuyNow.Dispose()
                        MUtilities.PauseForEvents(100)
                        Dim TextE As New Process
                        Dim strPath As String
                        strPath = "http://www.zallalor.com/purchase/vocabulary/"
                        ' Starting rundll32 with the URL protocol handler entry opens the address
                        ' with the shell's default handler for web links.
                        TextE.StartInfo.FileName = "rundll32.exe"
                        TextE.StartInfo.Arguments = "url.dll,FileProtocolHandler " + strPath
                        TextE.StartInfo.UseShellExecute = True
                        TextE.Start()
                    Catch ex As Exception
                        MessageBox.Show("Internet browser could not be opened.", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Finally
                        'Do nothing
                    End Try
                End If
            End If
            ' A path given to the program at launch is opened only after all setup is done. If the
            ' file no longer exists, it is skipped without a message.
            If MGlobalVariables.[Global].OpenWithFilePath <> "" Then
                If File.Exists(MGlobalVariables.[Global].OpenWithFilePath) Then
                    OpenActivity(MGlobalVariables.[Global].OpenWithFilePath)
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            AllowTabProcessing = True
        End Try
    End Sub
    ''' <summary>
    ''' Loads AppSettings from appsettings.xml in the application data folder by XML
    ''' deserialization. A file that cannot be read or deserialized is deleted and replaced by
    ''' defaults, so a damaged file loses the saved preferences once but never stops startup. When
    ''' no file exists, the defaults come from the CAppSettings constructor, and the file is first
    ''' written by SaveAppSettings on close.
    ''' </summary>
    Public Sub GetAppSettings()
        Try

            'First determine whether settings file exists and if so load it.
            Dim strSettingsFile As String = ""
            strSettingsFile = ApplicationDataFolder & "\appsettings.xml"

            If File.Exists(strSettingsFile) Then

                'A settings file exists, so load it.
                Try
                    Dim r As New XmlTextReader(strSettingsFile)
                    ' External resources referenced by the settings file are not resolved while it
                    ' is read.
                    r.XmlResolver = Nothing
                    Dim mySerializer As New XmlSerializer(GetType(CAppSettings))
                    Try
                        ' The reader is closed on both the success and the failure path. On
                        ' failure it is closed before the delete, because the open reader still
                        ' holds the file.
                        AppSettings = CType(mySerializer.Deserialize(r), CAppSettings)
                        r.Close()
                    Catch eg As Exception
                        r.Close()
                        File.Delete(strSettingsFile)
                        AppSettings = New CAppSettings
                    End Try
                Catch ex As Exception
                    ' Reached when the reader or serializer cannot be created. The file is treated
                    ' the same way as one that failed to deserialize, and no report is made.
                    File.Delete(strSettingsFile)
                    AppSettings = New CAppSettings
                    'This is not a critical failure, so proceed without assigning this to the exceptions table.
                End Try
            Else

                'Settings file does not exist, so create it.
                AppSettings = New CAppSettings
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Makes the stored printer name point to an installed printer. An empty name, or one no longer
    ''' listed among the installed printers, is replaced by the printer a new PrintDocument selects,
    ''' which is the system default. When no printer is installed, nothing changes.
    ''' </summary>
    Public Sub CheckPrinterSettings()
        Try

            Dim blnHasCorrectSizes As Boolean
            If MUtilities.PrinterInstalled Then
                MUtilities.FixFPUa()
                Dim objPrintDocument As New Printing.PrintDocument

                'Fix printer settings for any 3rd party closed-source printer problems.
                Try
                    ' The same printer adjustment as at startup, applied to this document's
                    ' settings before its printer name is read. Failures are ignored.
                    PrintAdjust.FixPrinterSettings(objPrintDocument.PrinterSettings)
                Catch ex As Exception
                    'Do nothing
                End Try
                Dim objSize As Printing.PaperSize
                If MStart.Workspace.AppSettings.PrinterSettings.PrinterName = String.Empty Then
                    MStart.Workspace.AppSettings.PrinterSettings.PrinterName = objPrintDocument.PrinterSettings.PrinterName
                Else
                    Dim blnInstalled As Boolean = False
                    Dim strName As String
                    ' Installed printer names are compared with the stored name exactly, using the
                    ' default binary string comparison, so a difference only in case counts as not
                    ' installed and leads to the default printer.
                    For Each strName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        If strName = MStart.Workspace.AppSettings.PrinterSettings.PrinterName Then
                            blnInstalled = True
                            Exit For
                        End If
                    Next
                    If blnInstalled = False Then
                        MStart.Workspace.AppSettings.PrinterSettings.PrinterName = objPrintDocument.PrinterSettings.PrinterName
                    End If
                End If
                blnHasCorrectSizes = False
                For Each objSize In objPrintDocument.PrinterSettings.PaperSizes
                    If objSize.PaperName = MStart.Workspace.AppSettings.PrinterSettings.PaperName Then
                        blnHasCorrectSizes = True
                        Exit For
                    End If
                Next
                MUtilities.FixFPUa()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' A window saved as minimized comes back maximized, so the program never starts hidden on the
    ''' taskbar. Only the normal state restores the saved size and position. If a conversion fails,
    ''' the remaining assignments are skipped and the shared handler reports it.
    ''' </summary>
    Private Sub ApplyMainWindowSettings()
        Try
            If AppSettings.MainWindow.WindowState = FormWindowState.Maximized Then
                WindowState = FormWindowState.Maximized
            ElseIf AppSettings.MainWindow.WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Maximized
            Else
                WindowState = FormWindowState.Normal
                Height = CInt(AppSettings.MainWindow.Height)
                Width = CInt(AppSettings.MainWindow.Width)
                Left = CInt(AppSettings.MainWindow.Left)
                Top = CInt(AppSettings.MainWindow.Top)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Works out the two base folders used everywhere else: the per-user application data folder,
    ''' where a nested pair of folders is created if absent, and the user's documents folder. On
    ''' failure, the properties keep their earlier values.
    ''' </summary>
    Private Sub GetFolderPaths()
        Try

            ' This is the per-user roaming application data folder of the platform. A parent
            ' folder is created first and then the program's own folder inside it.
            Dim strSpecialPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            'Verify whether the Application's main folder exists within the ApplicationData folder and create it if it's not there
            Dim strAppFolder As String

            strAppFolder = strSpecialPath & "\Brightleaf Learning"
            If Directory.Exists(strAppFolder) = False Then
                Directory.CreateDirectory(strAppFolder)
            End If
            'Verify whether the Application's necessary folders exist within the Application's main folder.
            strAppFolder = strSpecialPath & "\Brightleaf Learning\Vocabulary Worksheet Factory 3"
            If Directory.Exists(strAppFolder) = False Then
                Directory.CreateDirectory(strAppFolder)
            End If

            ' ApplicationDataFolder is assigned only after both folders exist, so code that reads
            ' it later can assume the folder is there.
            ApplicationDataFolder = strAppFolder

            ' Only the documents path is read here. SetupMyDocFolders creates the folders beneath
            ' it.
            MyDocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub SetupMyDocFolders()
        'Verify whether the company folder in My Documents exists, create it if it's not there and copy the default
        'word lists and collections from the application folder to this folder.
        Try
            Dim strFolder As String
            Dim strMyDocumentsTarget As String = String.Empty
            Dim strSourceFolder As String = String.Empty
            strFolder = String.Empty

            ' The shared parent folder under the user's documents is created first, because the
            ' content folders below are built as paths inside it.
            strMyDocumentsTarget = MyDocumentsFolder & "\Brightleaf Learning"
            If Directory.Exists(strMyDocumentsTarget) = False Then
                Try
                    Directory.CreateDirectory(strMyDocumentsTarget)
                Catch ex As Exception
                    'Do nothing
                End Try
            End If

            ' Each content folder follows the same pattern. Only when the folder is missing is it
            ' created and filled from the folder of the same name beside the executable. A folder
            ' that exists is left alone, so files the user changed are never overwritten, and
            ' deleting a folder makes the next start copy the shipped files again. Creation and
            ' copy failures are ignored one folder at a time.
            strFolder = MyDocumentsFolder & "\Brightleaf Learning\Quotations and Riddles"
            If Directory.Exists(strFolder) = False Then
                Try
                    Directory.CreateDirectory(strFolder)
                Catch ex As Exception
                    'Do nothing
                End Try

                strSourceFolder = Application.StartupPath & "\Quotations and Riddles"
                If Directory.Exists(strSourceFolder) = True Then
                    Try
                        CopyFiles(strSourceFolder, strFolder)
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            End If

            strFolder = MyDocumentsFolder & "\Brightleaf Learning\Text Files"
            If Directory.Exists(strFolder) = False Then
                Try
                    Directory.CreateDirectory(strFolder)
                Catch ex As Exception
                    'Do nothing
                End Try

                strSourceFolder = Application.StartupPath & "\Text Files"
                If Directory.Exists(strSourceFolder) = True Then
                    Try
                        CopyFiles(strSourceFolder, strFolder)
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            End If

            strFolder = MyDocumentsFolder & "\Brightleaf Learning\Sentence Collections"
            If Directory.Exists(strFolder) = False Then
                Try
                    Directory.CreateDirectory(strFolder)
                Catch ex As Exception
                    'Do nothing
                End Try

                strSourceFolder = Application.StartupPath & "\Sentence Collections"
                If Directory.Exists(strSourceFolder) = True Then
                    Try
                        CopyFiles(strSourceFolder, strFolder)
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            End If

            strFolder = MyDocumentsFolder & "\Brightleaf Learning\Word Lists"
            If Directory.Exists(strFolder) = False Then
                Try
                    Directory.CreateDirectory(strFolder)
                Catch ex As Exception
                    'Do nothing
                End Try

                strSourceFolder = Application.StartupPath & "\Word Lists"
                If Directory.Exists(strSourceFolder) = True Then
                    Try
                        CopyFiles(strSourceFolder, strFolder)
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            End If

            ' The worksheets folder is created empty. No shipped files are copied into it.
            strFolder = MyDocumentsFolder & "\Brightleaf Learning\Worksheets"
            If Directory.Exists(strFolder) = False Then
                Try
                    Directory.CreateDirectory(strFolder)
                Catch ex As Exception
                    'Do nothing
                End Try
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the top-level files of sourceDir into destDir. Subfolders are not copied. Both paths
    ''' get a trailing backslash so the file name can be appended directly, for example "C:\Data"
    ''' becomes "C:\Data\". File.Copy is called without overwrite, so a file already present at the
    ''' target throws. The first failure ends the loop and is reported, and the later files are not
    ''' copied.
    ''' </summary>
    Private Sub CopyFiles(ByVal sourceDir As String, ByVal destDir As String)
        Try
            If Not sourceDir.EndsWith("\") Then
                sourceDir = sourceDir & "\"
            End If
            If Not destDir.EndsWith("\") Then
                destDir = destDir & "\"
            End If

            ' Copy all the files
            Dim strFiles(), strFilename As String
            Dim I As Integer
            strFiles = Directory.GetFiles(sourceDir)
            For I = 0 To strFiles.GetUpperBound(0)
                strFilename = Path.GetFileName(strFiles(I))
                File.Copy(strFiles(I), destDir + strFilename)
            Next I

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' A default font that is installed but lacks the full set of styles is replaced by a
    ''' full-style sans serif font from MUtilities. A font name that is not installed at all is left
    ''' unchanged. Both tests are evaluated because And does not short-circuit.
    ''' </summary>
    Private Sub CheckDefaultFonts()
        Try
            If MUtilities.FontNameExists(AppSettings.DefaultInterfaceFont) And Not MUtilities.IsFontFullStyle(AppSettings.DefaultInterfaceFont) Then
                AppSettings.DefaultInterfaceFont = MUtilities.GetFullStyleSansSerifFont
            End If
            If MUtilities.FontNameExists(AppSettings.DefaultWorksheetFont) And Not MUtilities.IsFontFullStyle(AppSettings.DefaultWorksheetFont) Then
                AppSettings.DefaultWorksheetFont = MUtilities.GetFullStyleSansSerifFont
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' On close, each open tab is closed in turn, and closing is cancelled as soon as the user
    ''' cancels a save prompt. The For bound is evaluated once, so the loop runs once for each tab
    ''' open when closing began, and each CloseActivity call removes the selected tab. When
    ''' BlockWorksheetSettingsSave is set, open worksheets are dropped without prompts. When
    ''' BlockAppSettingsSave is set, settings are not written.
    ''' </summary>
    Private Sub FWorkspace_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Cancel is cleared first, so the form closes unless a cancelled save prompt sets it
            ' back to True.
            e.Cancel = False
            If Not MGlobalVariables.[Global].BlockWorksheetSettingsSave Then
                'Loop through activities and close each.
                Dim Counter As Integer = 0
                For Counter = 0 To tabWorkspace.TabPages.Count - 1
                    If CloseActivity() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    MUtilities.PauseForEvents(100)
                Next
            End If
            If Not MGlobalVariables.[Global].BlockAppSettingsSave Then
                SaveAppSettings()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Collects the window placement, zoom, version, tree folder expansion, left pane width and
    ''' toolbar icon size into AppSettings, then serializes it to appsettings.xml in the application
    ''' data folder. The next GetAppSettings call reads that file back.
    ''' </summary>
    Private Sub SaveAppSettings()
        Try
            ' The window state is stored as its integer value, and ApplyMainWindowSettings
            ' compares it with the FormWindowState values on the next start.
            AppSettings.MainWindow.WindowState = CInt(WindowState)
            AppSettings.MainWindow.Height = Height
            AppSettings.MainWindow.Width = Width
            AppSettings.MainWindow.Left = Left
            AppSettings.MainWindow.Top = Top
            Dim strZoomValue As String
            ' The combo text is parsed back into a fraction: "70%" becomes 70, then 0.70 as a
            ' Decimal, then 0.7 as a Single. The Decimal multiply avoids a binary rounding step
            ' before the single conversion. Text that is not a number makes CInt throw, and then
            ' nothing below it is saved or written.
            strZoomValue = m_cboZoom.ComboBoxEx.Text
            Dim intZoom As Integer
            intZoom = CInt(strZoomValue.TrimEnd(CChar("%")))
            Dim sngZoom As Single
            sngZoom = Convert.ToSingle(intZoom * 0.01D)
            AppSettings.Zoom = sngZoom

            Dim objVersion As Version
            objVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            AppSettings.CurrentVersion = "Version " & CStr(objVersion.Major) & "." & CStr(objVersion.Minor) & "." & CStr(objVersion.Build)
            objVersion = Nothing

            'Determine which folders are expanded
            Dim objNode As TreeNode
            ' Folder numbers map to node texts as follows: Word List is 1, Text is 2, Sentence is
            ' 3 and Miscellaneous is 4. SetupActivitiesTreeView uses the same mapping to restore
            ' them, and a renamed node would no longer be saved.
            For Each objNode In trviewActivities.Nodes
                If objNode.Text = "Word List" Then
                    If objNode.IsExpanded Then
                        AppSettings.Treeview.Folder1IsExpanded = True
                    Else
                        AppSettings.Treeview.Folder1IsExpanded = False
                    End If
                End If
                If objNode.Text = "Text" Then
                    If objNode.IsExpanded Then
                        AppSettings.Treeview.Folder2IsExpanded = True
                    Else
                        AppSettings.Treeview.Folder2IsExpanded = False
                    End If
                End If
                If objNode.Text = "Sentence" Then
                    If objNode.IsExpanded Then
                        AppSettings.Treeview.Folder3IsExpanded = True
                    Else
                        AppSettings.Treeview.Folder3IsExpanded = False
                    End If
                End If
                If objNode.Text = "Miscellaneous" Then
                    If objNode.IsExpanded Then
                        AppSettings.Treeview.Folder4IsExpanded = True
                    Else
                        AppSettings.Treeview.Folder4IsExpanded = False
                    End If
                End If
            Next
            AppSettings.LeftPaneWidth = pnlLeft.Width
            If m_btnToolbarButtonsLarge.Checked = True Then
                AppSettings.LargeToolbarIcons = True
            Else
                AppSettings.LargeToolbarIcons = False
            End If
            Dim strFilename As String
            strFilename = ApplicationDataFolder & "\appsettings.xml"
            ' The writer creates the file or truncates an existing one. A serialization error is
            ' swallowed, and the writer is still closed afterwards.
            Dim r As New StreamWriter(strFilename)
            Try
                Dim mySerializer As New XmlSerializer(GetType(CAppSettings))
                mySerializer.Serialize(r, AppSettings)
            Catch ex As Exception
                'Do nothing
            End Try
            r.Close()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The tab's own close button goes through the same save prompt as the menu item. The cancel
    ''' result is not needed here.
    ''' </summary>
    Private Sub tabWorkspace_ClosePressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabWorkspace.ClosePressed
        CloseActivity()
    End Sub
    ''' <summary>
    ''' Reacts only when AllowTabProcessing is True. Code that changes tabs itself turns the flag
    ''' off, and this handler then does nothing.
    ''' </summary>
    Private Sub tabWorkspace_SelectionChanged(ByVal sender As Crownwood.DotNetMagic.Controls.TabControl, ByVal oldPage As Crownwood.DotNetMagic.Controls.TabPage, ByVal newPage As Crownwood.DotNetMagic.Controls.TabPage) Handles tabWorkspace.SelectionChanged
        Try
            If AllowTabProcessing Then 'This really should occur within the tabActivity_Enter procedure, but tabActivity_Enter occures too often
                SelectionChanged()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the selected tab and returns True only when the user cancelled. The Start Page is
    ''' removed without a prompt. Other tabs go through CheckIsDirty and then UnloadActivity, unless
    ''' CheckIsDirty reports a cancel. Paths that end without a Return, including no tabs, the Start
    ''' Page and a caught exception, return the Boolean default False, which the closing loop reads
    ''' as "go on".
    ''' </summary>
    Private Function CloseActivity() As Boolean 'Returns True if the user cancelled closing
        Try
            If tabWorkspace.TabPages.Count > 0 Then
                If tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title = "Start Page" Then
                    tabWorkspace.TabPages.Remove(tabWorkspace.TabPages(tabWorkspace.SelectedIndex))
                    ' Removing the last tab leaves nothing to close, so the Close command is
                    ' disabled and the page counter is cleared.
                    If tabWorkspace.TabPages.Count = 0 Then
                        m_btnClose.Enabled = False
                        m_lblStatusPage.Text = String.Empty
                    End If
                Else
                    If CheckIsDirty() = False Then
                        UnloadActivity()
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Function
    ''' <summary>
    ''' Updates the toolbars for the newly selected tab. The Start Page disables the worksheet
    ''' commands but keeps Close enabled, so the page can still be closed. Any other tab is
    ''' activated by its title. With no tabs left, the tab control is hidden.
    ''' </summary>
    Private Sub SelectionChanged()
        Try
            If tabWorkspace.TabPages.Count > 0 Then
                If tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title = "Start Page" Then
                    DisableToolbars()
                    m_btnClose.Enabled = True
                    m_lblStatusPage.Text = String.Empty
                Else
                    ActivateActivity(tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title)
                End If
            Else
                tabWorkspace.Visible = False
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates an activity by name, adds it as a new tab and makes it active. With a file path, it
    ''' is generated from that file; otherwise it is generated new. The Finally always turns tab
    ''' processing back on, so an error here cannot leave tab selection muted.
    ''' </summary>
    Public Sub LoadActivity(ByVal strActivityName As String, Optional ByVal strFilePath As String = "")
        Try
            Dim ActivityToLoad As CActivity
            If Not strActivityName Is Nothing Then
                AllowTabProcessing = False
                'Cycle through possible activities/rubrics
                Select Case strActivityName
                    Case "Alphabetical Order"
                        ActivityToLoad = New CAlphabeticalActivity
                    Case "Alphabet Soup"
                        ActivityToLoad = New CAlphabetSoupActivity
                    Case "Cloze"
                        ActivityToLoad = New CClozeActivity
                    Case "Crossword"
                        ActivityToLoad = New CCrosswordActivity
                    Case "Cryptogram"
                        ActivityToLoad = New CCryptogramActivity
                    Case "Decoding"
                        ActivityToLoad = New CDecodingActivity
                    Case "Framework"
                        ActivityToLoad = New CFrameworkActivity
                    Case "Hidden Letters"
                        ActivityToLoad = New CHiddenLetterActivity
                    Case "Letter Patterns"
                        ActivityToLoad = New CLetterPatternsActivity
                    Case "Lined"
                        ActivityToLoad = New CLinedActivity
                    Case "Magic Square"
                        ActivityToLoad = New CMagicSquareActivity
                    Case "Matching"
                        ActivityToLoad = New CMatchingActivity
                    Case "Missing Letters"
                        ActivityToLoad = New CMissingLettersActivity
                    Case "Missing Words"
                        ActivityToLoad = New CMissingWordsActivity
                    Case "Multiple Choice"
                        ActivityToLoad = New CMultipleChoiceActivity
                    Case "Punctuation"
                        ActivityToLoad = New CPunctuationActivity
                    Case "Scrambled Sentences"
                        ActivityToLoad = New CScrambledSentencesActivity
                    Case "Spiral"
                        ActivityToLoad = New CSpiralActivity
                    Case "Word Jumbles"
                        ActivityToLoad = New CJumblesActivity
                    Case "Word Links"
                        ActivityToLoad = New CWordLinksActivity
                    Case "Word Search"
                        ActivityToLoad = New CWordSearchActivity
                    Case "Word Shapes"
                        ActivityToLoad = New CWordShapesActivity
                    Case Else
                        'Do nothing.
                End Select

                If strFilePath.Trim <> String.Empty Then
                    ActivityToLoad.Initiate(strFilePath)
                Else
                    ActivityToLoad.Initiate()
                End If

                MUtilities.CatchFontError()
                ' The tab takes the activity title as both its name and its title. That title is
                ' also the collection key below, and later lookups by tab title depend on the two
                ' staying equal.
                Dim tab As New Crownwood.DotNetMagic.Controls.TabPage
                tab.Name = ActivityToLoad.ActivityTitle
                tab.Title = ActivityToLoad.ActivityTitle
                tab.Controls.Add(ActivityToLoad.GetDisplay)
                tab.TabStop = False

                tabWorkspace.TabPages.Add(tab)

                ' OpenActivity refuses a file whose name already matches an open tab title before
                ' it gets here.
                Activities.Add(ActivityToLoad, ActivityToLoad.ActivityTitle)
                ActiveActivity = ActivityToLoad
                If tabWorkspace.Visible = False Then
                    tabWorkspace.Visible = True
                End If
                ' Any selection event raised by selecting the tab is ignored because
                ' AllowTabProcessing is False, so toolbar enabling is done directly further down
                ' instead of through ActivateActivity.
                tabWorkspace.SelectedTab = tab
                ' Generation runs after the tab holds the display and is selected, so the
                ' generated page is drawn into a control that is already on screen.
                If strFilePath <> "" Then
                    ActiveActivity.GenerateFromFile()
                Else
                    ActiveActivity.GenerateNew()
                End If
                'Did the activity have to do something special to the Zoom to display the generated page?
                'If so, put the display zoom back to the normal zoom after activity is finished loading.
                m_cboZoom.ComboBoxEx.Text = CStr(CInt(ActiveActivity.Zoom * 100)) & "%"
                EnableToolbars()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            AllowTabProcessing = True
        End Try
    End Sub
    ''' <summary>
    ''' Same creation and tab steps as LoadActivity, except that the activity is set up from the
    ''' wizard's options. It is then generated new and pointed at the data file chosen in the
    ''' wizard. The cursor and tab processing are restored in the Finally even when a step throws.
    ''' </summary>
    Public Sub LoadActivityFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim ActivityToLoad As CActivity
            If Not struct.ActivityName Is Nothing Then
                AllowTabProcessing = False
                'Cycle through possible activities/rubrics
                Select Case struct.ActivityName
                    Case "Alphabetical Order"
                        ActivityToLoad = New CAlphabeticalActivity
                    Case "Alphabet Soup"
                        ActivityToLoad = New CAlphabetSoupActivity
                    Case "Cloze"
                        ActivityToLoad = New CClozeActivity
                    Case "Crossword"
                        ActivityToLoad = New CCrosswordActivity
                    Case "Cryptogram"
                        ActivityToLoad = New CCryptogramActivity
                    Case "Decoding"
                        ActivityToLoad = New CDecodingActivity
                    Case "Framework"
                        ActivityToLoad = New CFrameworkActivity
                    Case "Hidden Letters"
                        ActivityToLoad = New CHiddenLetterActivity
                    Case "Letter Patterns"
                        ActivityToLoad = New CLetterPatternsActivity
                    Case "Lined"
                        ActivityToLoad = New CLinedActivity
                    Case "Magic Square"
                        ActivityToLoad = New CMagicSquareActivity
                    Case "Matching"
                        ActivityToLoad = New CMatchingActivity
                    Case "Missing Letters"
                        ActivityToLoad = New CMissingLettersActivity
                    Case "Missing Words"
                        ActivityToLoad = New CMissingWordsActivity
                    Case "Multiple Choice"
                        ActivityToLoad = New CMultipleChoiceActivity
                    Case "Punctuation"
                        ActivityToLoad = New CPunctuationActivity
                    Case "Scrambled Sentences"
                        ActivityToLoad = New CScrambledSentencesActivity
                    Case "Spiral"
                        ActivityToLoad = New CSpiralActivity
                    Case "Word Jumbles"
                        ActivityToLoad = New CJumblesActivity
                    Case "Word Links"
                        ActivityToLoad = New CWordLinksActivity
                    Case "Word Search"
                        ActivityToLoad = New CWordSearchActivity
                    Case "Word Shapes"
                        ActivityToLoad = New CWordShapesActivity
                    Case Else
                        'Do nothing.
                End Select

                ' Wizard options replace Initiate here. An unknown ActivityName leaves
                ' ActivityToLoad as Nothing, and this call throws into the handler.
                ActivityToLoad.InitiateFromWizard(struct)

                MUtilities.CatchFontError()
                Dim tab As New Crownwood.DotNetMagic.Controls.TabPage
                tab.Name = ActivityToLoad.ActivityTitle
                tab.Title = ActivityToLoad.ActivityTitle
                tab.Controls.Add(ActivityToLoad.GetDisplay)
                tab.TabStop = False

                tabWorkspace.TabPages.Add(tab)

                Activities.Add(ActivityToLoad, ActivityToLoad.ActivityTitle)
                ActiveActivity = ActivityToLoad
                If tabWorkspace.Visible = False Then
                    tabWorkspace.Visible = True
                End If
                tabWorkspace.SelectedTab = tab
                ' The new page is generated before the data file is selected, so the wizard's file
                ' is applied to an activity that already has its pages.
                ActiveActivity.GenerateNew()
                ActiveActivity.SelectDataFile(struct.DataFilePath)
                'Did the activity have to do something special to the Zoom to display the generated page?
                'If so, put the display zoom back to the normal zoom after activity is finished loading.
                m_cboZoom.ComboBoxEx.Text = CStr(CInt(ActiveActivity.Zoom * 100)) & "%"
                EnableToolbars()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            AllowTabProcessing = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Makes the activity whose key is strKey active and brings the toolbars and zoom combo into
    ''' line with it. The key is the selected tab's title. The combo write is wrapped in
    ''' m_blnBlockToolbarEvents, so showing the activity's zoom does not run Zoom again. The page
    ''' buttons and counter are then updated before the page is redrawn.
    ''' </summary>
    Private Sub ActivateActivity(ByVal strKey As String)
        Try
            If MStart.Workspace.tabWorkspace.TabPages.Count <> 0 Then
                ActiveActivity = Activities(strKey)
                EnableToolbars()
                m_blnBlockToolbarEvents = True
                m_cboZoom.ComboBoxEx.Text = CStr(CInt(ActiveActivity.Zoom * 100)) & "%"
                AppSettings.Zoom = ActiveActivity.Zoom  'Do this because activity may have zoomed and we want to restore it to the normal zoom setting when activated
                m_blnBlockToolbarEvents = False
            End If
            MenuUpdate()
            ActiveActivity.ReDrawPage()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the active activity and removes its tab and collection entry, then activates whatever
    ''' tab ends up selected. The activity's settings are saved and the activity itself is closed
    ''' before its tab is removed, so its display is still in place while it closes.
    ''' </summary>
    Private Sub UnloadActivity()
        Try
            Dim intTabSelected As Integer
            intTabSelected = 0
            Dim ActivityToClose As CActivity
            Dim strKey As String
            ' Key, not ActivityTitle: a save on closing (CheckIsDirty) renames the title only.
            strKey = ActiveActivity.Key
            ActiveActivity.SaveActivitySettings()
            ActiveActivity.CloseActivity()

            Dim CurrentTab As Crownwood.DotNetMagic.Controls.TabPage
            Dim intCurrentTab As Integer
            ' Tab selection events raised while the tab is removed and the selection moves are
            ' ignored. The activation at the end of this method is done explicitly instead.
            AllowTabProcessing = False
            Try
                CurrentTab = tabWorkspace.SelectedTab
                intCurrentTab = tabWorkspace.SelectedIndex
                tabWorkspace.TabPages.Remove(CurrentTab)
                CurrentTab.Dispose()
                If tabWorkspace.TabPages.Count > 0 Then
                    ' When the closed tab was not the first and a tab exists to the right of the
                    ' current selection, the selection moves one tab to the right.
                    If intCurrentTab > 0 Then
                        If tabWorkspace.TabPages.Count > tabWorkspace.SelectedIndex + 1 Then
                            tabWorkspace.SelectedIndex += 1
                        End If
                    End If
                End If
            Catch ex As Exception
                MExceptionHandler.HandleException(Name, ex)
            End Try
            AllowTabProcessing = True

            ' ActiveActivity is cleared before the collection entry is removed, so no reference to
            ' the closed activity remains on the form.
            ActiveActivity = Nothing
            Activities.Remove(strKey)

            ' A forced collection releases the closed activity's display and drawing objects now
            ' instead of at some later point.
            System.GC.Collect()

            ' After the removal, the toolbars follow the same three cases as SelectionChanged: no
            ' tabs, the Start Page, or another activity, which is activated by its tab title.
            If tabWorkspace.TabPages.Count = 0 Then
                DisableToolbars()
                tabWorkspace.Visible = False
                m_lblStatusPage.Text = String.Empty
            Else
                If tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title = "Start Page" Then
                    DisableToolbars()
                    m_btnClose.Enabled = True
                    m_lblStatusPage.Text = String.Empty
                Else
                    ActivateActivity(tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title)
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Asks whether to save a changed activity and returns True when closing must stop. Yes saves,
    ''' and returns True only if the save fails. No returns False. Cancel returns True. An unchanged
    ''' activity, no active activity, a successful save or a caught exception all reach the end and
    ''' return the default False.
    ''' </summary>
    Private Function CheckIsDirty() As Boolean
        Try
            If Not ActiveActivity Is Nothing Then
                Dim ActivityTitle As String
                ActivityTitle = ActiveActivity.ActivityTitle
                Dim objreply As System.Windows.Forms.DialogResult
                If ActiveActivity.ActivityIsDirty = True Then
                    objreply = MessageBox.Show("Do you want to save the changes you made to " & ActivityTitle & "?", ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                    Select Case objreply
                        Case System.Windows.Forms.DialogResult.Yes
                            ' A failed or abandoned save counts as a cancel, so the tab stays open
                            ' with its changes.
                            If ActiveActivity.Save = False Then : Return True : End If
                        Case System.Windows.Forms.DialogResult.No
                            Return False
                        Case System.Windows.Forms.DialogResult.Cancel
                            Return True
                    End Select

                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Function
    ''' <summary>
    ''' Saves the selected tab's activity. After a successful save, the activity's title may have
    ''' changed to the saved file's name, so both the activity's Key and the tab title are set to
    ''' the new title. This keeps later lookups by tab title in step.
    ''' </summary>
    Private Sub SaveActivity()
        Try
            Dim strKey As String
            strKey = tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title
            If Activities(strKey).Save = True Then
                Dim strTitle As String
                strTitle = Activities(strKey).ActivityTitle
                Activities(strKey).Key = strTitle
                tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title = strTitle
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as SaveActivity, but through SaveAs, which can give the activity a new file and
    ''' therefore a new title for both the Key and the tab.
    ''' </summary>
    Private Sub SaveActivityAs()
        Try
            Dim strKey As String
            strKey = tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title
            If Activities(strKey).SaveAs = True Then
                Dim strTitle As String
                strTitle = Activities(strKey).ActivityTitle
                Activities(strKey).Key = strTitle
                tabWorkspace.TabPages(tabWorkspace.SelectedIndex).Title = strTitle
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick a worksheet file from the worksheets folder and opens it with
    ''' OpenActivity. Cancelling the dialog does nothing.
    ''' </summary>
    Private Sub OpenActivityDialog()
        Try

            Dim strActivityName As String = ""
            Dim strFilename As String = ""
            Dim strFilePath As String
            Dim objDialog As New OpenFileDialog
            objDialog.InitialDirectory = AppSettings.WorksheetsFolder
            objDialog.Multiselect = False
            objDialog.Filter = "Vocabulary Worksheet (*.vws;*.cww;*.wsw)|*.vws;*.cww;*.wsw"
            If objDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strFilePath = objDialog.FileName
                If strFilePath Is Nothing Then
                    Exit Sub
                Else
                    Dim blnExtensionMatch As Boolean = False
                    Dim strExtension1 As String = String.Empty
                    Dim strExtension2 As String = String.Empty
                    Dim strExtension3 As String = String.Empty
                    Dim strExtension As String = String.Empty
                    strExtension1 = ".vws"
                    strExtension2 = ".cww"
                    strExtension3 = ".wsw"
                    strExtension = System.IO.Path.GetExtension(strFilePath)
                    ' The extension test ignores case, so "Sheet.VWS" is accepted. A file name
                    ' typed with another extension is turned away with a message, even though the
                    ' filter shows only the three worksheet types.
                    If String.Compare(strExtension, strExtension1, True) = 0 Or String.Compare(strExtension, strExtension2, True) = 0 Or String.Compare(strExtension, strExtension3, True) = 0 Then
                        blnExtensionMatch = True
                    End If
                    If blnExtensionMatch = False Then
                        MessageBox.Show("File must be a vocabulary worksheet file with the extension " & strExtension1 & ", " & strExtension2 & ", or " & strExtension3 & ".", "Open File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If
            Else
                Exit Sub
            End If
            If Not objDialog Is Nothing Then
                objDialog.Dispose()
            End If
            MUtilities.PauseForEvents(100)
            OpenActivity(strFilePath)
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a saved worksheet file. It refuses a file whose name is already a tab title, parses
    ''' the XML, and reads the activity name from the file's ApplicationInfo block before passing
    ''' the name and path to LoadActivity. Each failure shows a message and stops without adding a
    ''' tab.
    ''' </summary>
    Private Sub OpenActivity(ByVal strFilePath As String)
        Try
            Dim strActivityName As String = ""
            Dim strFilename As String = ""

            strFilename = System.IO.Path.GetFileName(strFilePath)
            Dim tabItem As Crownwood.DotNetMagic.Controls.TabPage
            ' The test compares file names only, so two files with the same name in different
            ' folders count as the same worksheet.
            For Each tabItem In tabWorkspace.TabPages
                If tabItem.Title = strFilename Then
                    MessageBox.Show("A worksheet with that file name is already open.", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next
            Dim xp As System.Xml.XPath.XPathDocument
            Try
                Dim objReaderSettings As New XmlReaderSettings
                ' DTDs are processed, but with no resolver no external DTD or entity is fetched
                ' while the file is parsed.
                objReaderSettings.DtdProcessing = DtdProcessing.Parse
                objReaderSettings.XmlResolver = Nothing
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                    xp = New System.Xml.XPath.XPathDocument(objReader)
                End Using
            Catch ex As Exception
                ' Any read or parse failure shows the same "damaged" message, and no error is
                ' reported to the handler.
                MessageBox.Show("Unable to open worksheet file. The file may be damaged.", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Dim xn As System.Xml.XPath.XPathNavigator
            xn = xp.CreateNavigator

            Dim strApplicationTitle As String
            Dim strApplicationVersion As String
            Dim strActivity As String
            strApplicationTitle = String.Empty
            strApplicationVersion = String.Empty
            strActivity = String.Empty

            Dim xin_appinfo As System.Xml.XPath.XPathNodeIterator
            ' Finds the ApplicationInfo element in the namespace named here. The True argument
            ' lets the starting node itself match, and the first match is used.
            xin_appinfo = xn.SelectDescendants("ApplicationInfo", "Schoolhouse Technologies", True)
            xin_appinfo.MoveNext()
            Dim xin2_appinfo As System.Xml.XPath.XPathNodeIterator
            xin2_appinfo = xin_appinfo.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            While xin2_appinfo.MoveNext
                ' Only three child element names are read. Others are ignored, and if a name
                ' appears twice, the later value wins.
                Select Case xin2_appinfo.Current.Name
                    Case "Application"
                        strApplicationTitle = xin2_appinfo.Current.Value
                    Case "Version"
                        strApplicationVersion = xin2_appinfo.Current.Value
                    Case "Activity"
                        strActivity = xin2_appinfo.Current.Value
                End Select
            End While
            ' A missing or blank Activity value means the file cannot be mapped to an activity
            ' type, so it is rejected before LoadActivity is called.
            If strActivity.Trim = String.Empty Then
                MessageBox.Show("Cannot open file. The file is either not an actual worksheet file or it has been damaged.", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            LoadActivity(strActivity, strFilePath)
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the activity tree. There are four folder nodes using image 1, each holding activity
    ''' nodes using image 0, and each activity node's text is exactly a name that LoadActivity
    ''' accepts. Saved expansion states and the left pane width are then restored from AppSettings.
    ''' </summary>
    Private Sub SetupActivitiesTreeView()
        'Setup Activities treeview
        Try
            Me.trviewActivities.Font = MUtilities.GetSafeFont("Verdana", 8, FontStyle.Regular)
            Dim nodeMisc As New TreeNode("Miscellaneous", 1, 1)
            Dim nodeFolder As New TreeNode("Letter Patterns", 0, 0)
            nodeMisc.Nodes.Add(nodeFolder)
            trviewActivities.Nodes.Add(nodeMisc)

            Dim nodeSentence As New TreeNode("Sentence", 1, 1)
            nodeFolder = New TreeNode("Missing Words", 0, 0)
            nodeSentence.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Scrambled Sentences", 0, 0)
            nodeSentence.Nodes.Add(nodeFolder)
            trviewActivities.Nodes.Add(nodeSentence)

            Dim nodeText As New TreeNode("Text", 1, 1)
            nodeFolder = New TreeNode("Cloze", 0, 0)
            nodeText.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Cryptogram", 0, 0)
            nodeText.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Punctuation", 0, 0)
            nodeText.Nodes.Add(nodeFolder)
            trviewActivities.Nodes.Add(nodeText)

            Dim nodeList As New TreeNode("Word List", 1, 1)
            nodeFolder = New TreeNode("Alphabet Soup", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Alphabetical Order", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Crossword", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Decoding", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Framework", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Hidden Letters", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Lined", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Magic Square", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Matching", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Missing Letters", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Multiple Choice", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Spiral", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Word Jumbles", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Word Links", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Word Search", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            nodeFolder = New TreeNode("Word Shapes", 0, 0)
            nodeList.Nodes.Add(nodeFolder)
            trviewActivities.Nodes.Add(nodeList)

            ' Folder expansion is restored with the same number-to-folder mapping that
            ' SaveAppSettings writes: 1 Word List, 2 Text, 3 Sentence, 4 Miscellaneous. Expand and
            ' Collapse also raise the events that change the folder icons.
            For Each objNode As TreeNode In trviewActivities.Nodes
                If objNode.Text = "Word List" Then
                    If AppSettings.Treeview.Folder1IsExpanded = True Then
                        objNode.Expand()
                    Else
                        objNode.Collapse()
                    End If
                End If
                If objNode.Text = "Text" Then
                    If AppSettings.Treeview.Folder2IsExpanded = True Then
                        objNode.Expand()
                    Else
                        objNode.Collapse()
                    End If
                End If
                If objNode.Text = "Sentence" Then
                    If AppSettings.Treeview.Folder3IsExpanded = True Then
                        objNode.Expand()
                    Else
                        objNode.Collapse()
                    End If
                End If
                If objNode.Text = "Miscellaneous" Then
                    If AppSettings.Treeview.Folder4IsExpanded = True Then
                        objNode.Expand()
                    Else
                        objNode.Collapse()
                    End If
                End If
            Next
            ' The saved pane width is applied as stored. The splitter clamp of 100 to 250 pixels
            ' applies only while the user drags.
            pnlLeft.Width = CInt(AppSettings.LeftPaneWidth)

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the activity whose node is selected in the tree. Both folder and activity levels are
    ''' scanned for the selected node, and a folder node is ignored, so only activity nodes open
    ''' anything. The cursor shows busy while the activity is built.
    ''' </summary>
    Private Sub SelectActivities()
        Try
            Dim strSection As String
            Dim objFolderNode As TreeNode
            Dim objActivityNode As TreeNode
            For Each objFolderNode In trviewActivities.Nodes
                If objFolderNode.IsSelected = True Then
                    strSection = objFolderNode.Text
                End If
                For Each objActivityNode In objFolderNode.Nodes
                    If objActivityNode.IsSelected = True Then
                        strSection = objActivityNode.Text
                    End If
                Next
            Next
            Select Case strSection
                Case "Word List", "Text", "Sentence", "Miscellaneous"
                Case Else
                    Dim strActivity As String
                    strActivity = trviewActivities.SelectedNode.Text
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    MStart.Workspace.LoadActivity(strActivity, "")
                    MStart.Workspace.MenuUpdate()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub trviewActivities_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trviewActivities.DoubleClick
        Try
            SelectActivities()
        Catch eee As Exception
            MExceptionHandler.HandleException(Name, eee)
        End Try
    End Sub
    ''' <summary>
    ''' Keys.Return has the value 13, which converts to the carriage return character that KeyPress
    ''' delivers for Enter. Enter therefore opens the selected activity just like a double click,
    ''' and the key is marked handled so the tree does not process it as well. Other keys pass
    ''' through.
    ''' </summary>
    Private Sub trviewActivities_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles trviewActivities.KeyPress
        Try
            Select Case e.KeyChar
                Case System.Convert.ToChar(System.Windows.Forms.Keys.Return)
                    e.Handled = True
                    SelectActivities()
                Case Else
                    e.Handled = False
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Expanded folders switch to image 2, and AfterCollapse switches them back to image 1.
    ''' Activity nodes have no children, so these events fire only for folders.
    ''' </summary>
    Private Sub trviewActivities_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trviewActivities.AfterExpand
        Try
            e.Node.ImageIndex = 2
            e.Node.SelectedImageIndex = 2
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    Private Sub trviewActivities_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trviewActivities.AfterCollapse
        Try
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' The first toolbar button collapses every folder and the second expands every folder. Other
    ''' buttons do nothing.
    ''' </summary>
    Private Sub tbrActivities_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrActivities.ButtonClick
        Try
            Select Case tbrActivities.Buttons.IndexOf(e.Button)
                Case 0
                    trviewActivities.CollapseAll()
                Case 1
                    trviewActivities.ExpandAll()
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds three bars in the bar manager: the menu bar, the Standard toolbar and the status bar.
    ''' Because they are added in that order, they sit at indexes 0, 1 and 2, and ItemClick and
    ''' FWorkspace_Resize reach the Standard bar and status bar by those indexes. Items are looked
    ''' up later by name, so the names given here must match the ones used in ItemClick,
    ''' DisableToolbars and EnableToolbars.
    ''' </summary>
    Private Sub SetupBars()
        Try
            Dim buttonItem As DevComponents.DotNetBar.ButtonItem
            Dim labelItem As DevComponents.DotNetBar.LabelItem
            Dim ProgressItem As DevComponents.DotNetBar.ProgressBarItem
            Dim comboItem As DevComponents.DotNetBar.ComboBoxItem
            Dim subitem As DevComponents.DotNetBar.ButtonItem
            Dim objToolbarsItem As DevComponents.DotNetBar.ButtonItem
            Dim objEditorsItem As DevComponents.DotNetBar.ButtonItem
            Dim bar As DevComponents.DotNetBar.Bar
            ' ImageIndex values refer to the small image list, and the large list supplies the
            ' same indexes when a bar uses large images.
            DotNetBarManager.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
            DotNetBarManager.Images = imglstToolBar
            DotNetBarManager.ImagesLarge = imgToolbarLarge
            DotNetBarManager.ShowResetButton = False
            DotNetBarManager.AllowUserBarCustomize = False
            DotNetBarManager.AlwaysShowFullMenus = True
            DotNetBarManager.ShowShortcutKeysInToolTips = True
            ' ****Menu Bar Section****
            'Create new (main) menu bar
            Dim objMenuBar As New DevComponents.DotNetBar.Bar("Menu Bar")
            objMenuBar.MenuBar = True
            objMenuBar.Stretch = True
            objMenuBar.CanCustomize = False
            objMenuBar.WrapItemsDock = True
            objMenuBar.DisplayMoreItemsOnMenu = True
            DotNetBarManager.Bars.Add(objMenuBar)
            objMenuBar.DockSide = DevComponents.DotNetBar.eDockSide.Top
            'Add all Items
            'Add File item
            subitem = New DevComponents.DotNetBar.ButtonItem("btnFile", "&File")
            objMenuBar.Items.Add(subitem)
            'Add Open Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnOpen", "&Open Worksheet")
            buttonItem.Category = "File"
            buttonItem.ImageIndex = 1
            subitem.SubItems.Add(buttonItem)
            ' Each menu item is also copied into the manager's item collection under the same
            ' name. DisableToolbars, EnableToolbars and MenuUpdate find commands by name in that
            ' collection.
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Add Close Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnClose", "&Close")
            buttonItem.Category = "File"
            subitem.SubItems.Add(buttonItem)
            ' Ctrl+F4 is attached to Close, so the key closes the selected tab through the same
            ' ItemClick path as the menu.
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F4), DevComponents.DotNetBar.eShortcut))
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Add Save Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnSave", "&Save")
            buttonItem.Category = "File"
            buttonItem.ImageIndex = 2
            buttonItem.DisabledImageIndex = 29
            ' BeginGroup draws a separator before this item in its menu or bar.
            buttonItem.BeginGroup = True
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnSaveAs", "Save &As...")
            buttonItem.Category = "File"
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Add Page Setup Settings
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnPageSetup", "Page and Printer Set&up...")
            buttonItem.Category = "File"
            buttonItem.ImageIndex = 3
            buttonItem.DisabledImageIndex = 30
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Print Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnPrint", "&Print...")
            buttonItem.Category = "File"
            buttonItem.ImageIndex = 4
            buttonItem.DisabledImageIndex = 31
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Export Page As...
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnExport", "&Export Page As...")
            buttonItem.Category = "File"
            buttonItem.ImageIndex = 51
            buttonItem.DisabledImageIndex = 52
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Exit Program
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnExit", "E&xit")
            buttonItem.BeginGroup = True
            buttonItem.Category = "File"
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Add View item
            subitem = New DevComponents.DotNetBar.ButtonItem("btnView", "&View")
            objMenuBar.Items.Add(subitem)
            'Show answers
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnShowAnswers", "Show &Answers")
            buttonItem.Category = "View"
            buttonItem.ImageIndex = 48
            buttonItem.DisabledImageIndex = 49
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)

            'Zoom
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnZoomIn", "Zoom &In")
            buttonItem.Category = "View"
            buttonItem.BeginGroup = True
            buttonItem.ImageIndex = 9
            buttonItem.DisabledImageIndex = 33
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnZoomOut", "Zoom &Out")
            buttonItem.Category = "View"
            buttonItem.ImageIndex = 10
            buttonItem.DisabledImageIndex = 34
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Page Navigation
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnFirstPage", "&First Page")
            buttonItem.Category = "View"
            buttonItem.BeginGroup = True
            buttonItem.ImageIndex = 11
            buttonItem.DisabledImageIndex = 38
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnPreviousPage", "&Previous Page")
            buttonItem.Category = "View"
            buttonItem.ImageIndex = 12
            buttonItem.DisabledImageIndex = 39
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnNextPage", "&Next Page")
            buttonItem.Category = "View"
            buttonItem.ImageIndex = 13
            buttonItem.DisabledImageIndex = 40
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnLastPage", "&Last Page")
            buttonItem.Category = "View"
            buttonItem.ImageIndex = 14
            buttonItem.DisabledImageIndex = 41
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Select toolbar button sizes
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnToolbarButtonsSize", "&Toolbar Buttons")
            buttonItem.Category = "View"
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            ' The Small and Large entries act as a pair: ItemClick checks one and unchecks the
            ' other. They are kept in fields and are not registered in the manager's collection.
            m_btnToolbarButtonsSmall = New DevComponents.DotNetBar.ButtonItem("btnToolbarButtonsSmall", "&Small")
            buttonItem.SubItems.Add(m_btnToolbarButtonsSmall)
            m_btnToolbarButtonsLarge = New DevComponents.DotNetBar.ButtonItem("btnToolbarButtonsLarge", "&Large")
            buttonItem.SubItems.Add(m_btnToolbarButtonsLarge)
            'Select toolbars to show/hide.
            objToolbarsItem = New DevComponents.DotNetBar.ButtonItem("btnToolbars", "&Toolbars")
            ' The Toolbars submenu and its Standard entry are built and registered but kept
            ' hidden. m_btnStandardToolbar is still looked up from this entry below.
            objToolbarsItem.Visible = False
            subitem.SubItems.Add(objToolbarsItem)
            DotNetBarManager.Items.Add(objToolbarsItem.Copy)
            'show/hide standard toolbar
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnStandardToolbar", "&Standard")
            buttonItem.Category = "View"
            buttonItem.Checked = True
            buttonItem.Visible = False
            objToolbarsItem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)

            'Add Tools item
            subitem = New DevComponents.DotNetBar.ButtonItem("btnTools", "&Tools")
            objMenuBar.Items.Add(subitem)

            'Generate
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnGenerate", "&Generate")
            buttonItem.Category = "Tools"
            buttonItem.ImageIndex = 5
            buttonItem.DisabledImageIndex = 32
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Wizard
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnWizard", "Vocabulary Wi&zard")
            buttonItem.Category = "Tools"
            buttonItem.ImageIndex = 61
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)

            'Editors menu subitems
            objEditorsItem = New DevComponents.DotNetBar.ButtonItem("btnEditors", "&Editors")
            objEditorsItem.Category = "Tools"
            objEditorsItem.ImageIndex = 63
            objEditorsItem.BeginGroup = True
            subitem.SubItems.Add(objEditorsItem)
            DotNetBarManager.Items.Add(objEditorsItem.Copy)
            '   Word List Editor            
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnWordListEditor", "&Word List Editor")
            buttonItem.Category = "Tools"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), DevComponents.DotNetBar.eShortcut))
            objEditorsItem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            '   Sentence Editor
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnSentenceEditor", "&Sentence Collection Editor")
            buttonItem.Category = "Tools"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), DevComponents.DotNetBar.eShortcut))
            objEditorsItem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            '   Text Editor
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnTextEditor", "&Text Editor")
            buttonItem.Category = "Tools"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), DevComponents.DotNetBar.eShortcut))
            objEditorsItem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            '   RiddleEditor
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnRiddleEditor", "&Quotation and Riddle Editor")
            buttonItem.Category = "Tools"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), DevComponents.DotNetBar.eShortcut))
            objEditorsItem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Save Global formatting
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnSaveGlobal", "&Save Global Header/Footer Formatting")
            buttonItem.Category = "Tools"
            buttonItem.ImageIndex = 57
            buttonItem.DisabledImageIndex = 58
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Apply Global formatting
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnApplyGlobal", "&Apply Global Header/Footer Formatting")
            buttonItem.Category = "Tools"
            buttonItem.ImageIndex = 55
            buttonItem.DisabledImageIndex = 56
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Select Picture
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnEditPicture", "Select &Picture")
            buttonItem.ImageIndex = 64
            buttonItem.BeginGroup = True
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Select Quotation or Riddle
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnEditQuotationRiddle", "Select &Quotation or Riddle")
            buttonItem.ImageIndex = 65
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Calendar
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnCalendar", "&Calendar")
            buttonItem.BeginGroup = True
            buttonItem.ImageIndex = 26
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Options
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnOptions", "Pre&ferences...")
            buttonItem.Category = "Tools"
            buttonItem.BeginGroup = True
            buttonItem.Category = "Tools"
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)

            'Add Help item
            subitem = New DevComponents.DotNetBar.ButtonItem("btnHelp", "&Help")
            objMenuBar.Items.Add(subitem)
            'Contents
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnHelpContents", "&Contents...")
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Index
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnHelpIndex", "&Index...")
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Search
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnHelpSearch", "&Search...")
            buttonItem.Shortcuts.Add(CType(System.Windows.Forms.Keys.F1, DevComponents.DotNetBar.eShortcut))
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)

            'Start Page
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnStartPage", "Show Start &Page")
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Online
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnOnline", "Brightleaf Learning &Online")
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'Forums
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnForums", "Brightleaf Learning Community &Forums")
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)
            'About
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnAbout", "&About " & ApplicationName & "...")
            buttonItem.BeginGroup = True
            subitem.SubItems.Add(buttonItem)
            DotNetBarManager.Items.Add(buttonItem.Copy)

            ' ****Standard Toolbar Section****
            'Create new top toolbar
            bar = New DevComponents.DotNetBar.Bar("Standard")
            ' The Standard bar is fixed on the top dock and cannot be hidden, undocked, moved to
            ' another side or customized.
            bar.DockLine = 1
            bar.CanHide = False
            bar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.None
            bar.Stretch = True
            bar.WrapItemsDock = True
            bar.WrapItemsFloat = False
            bar.CanDockBottom = False
            bar.CanDockLeft = False
            bar.CanDockRight = False
            bar.CanUndock = False
            bar.CanCustomize = False
            bar.DisplayMoreItemsOnMenu = True
            bar.TabStop = False
            DotNetBarManager.Bars.Add(bar)
            bar.DockSide = DevComponents.DotNetBar.eDockSide.Top

            ' On a working area 800 pixels wide or less, large icons are turned off only when
            ' there is no settings file yet, that is on a first run. A choice that was already
            ' saved is kept.
            If Screen.PrimaryScreen.WorkingArea.Width <= 800 Then
                If IO.File.Exists(ApplicationDataFolder & "\appsettings.xml") = False Then
                    AppSettings.LargeToolbarIcons = False
                End If
            End If

            If AppSettings.LargeToolbarIcons = True Then
                bar.ImageSize = DevComponents.DotNetBar.eBarImageSize.Large
            End If

            'Open Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnOpen")
            buttonItem.ImageIndex = 1
            buttonItem.Tooltip = "Open Worksheet"
            buttonItem.Text = "&Open Worksheet"
            bar.Items.Add(buttonItem)

            'Save Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnSave")
            buttonItem.ImageIndex = 2
            buttonItem.Tooltip = "Save"
            buttonItem.Text = "&Save"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), DevComponents.DotNetBar.eShortcut))
            bar.Items.Add(buttonItem)

            'Vocabulary Wizard
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnWizard")
            buttonItem.ImageIndex = 61
            buttonItem.Tooltip = "Vocabulary Wizard"
            buttonItem.Text = "Vocabulary Wi&zard"
            bar.Items.Add(buttonItem)

            'Page Setup Settings
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnPageSetup")
            buttonItem.ImageIndex = 3
            buttonItem.BeginGroup = True
            buttonItem.Tooltip = "Page and Printer Setup"
            buttonItem.Text = "Page Set&up"
            bar.Items.Add(buttonItem)

            'Print Worksheet
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnPrint")
            buttonItem.ImageIndex = 4
            buttonItem.Tooltip = "Print"
            buttonItem.Text = "&Print"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), DevComponents.DotNetBar.eShortcut))
            bar.Items.Add(buttonItem)

            'Generate
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnGenerate")
            buttonItem.ImageIndex = 5
            buttonItem.BeginGroup = True
            buttonItem.Tooltip = "Generate"
            buttonItem.Text = "&Generate"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), DevComponents.DotNetBar.eShortcut))
            bar.Items.Add(buttonItem)

            'Show answers
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnShowAnswers")
            buttonItem.ImageIndex = 48
            buttonItem.Tooltip = "Show Answers"
            buttonItem.Text = "Show &Answers"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), DevComponents.DotNetBar.eShortcut))
            bar.Items.Add(buttonItem)

            'Page Navigation
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnFirstPage")
            buttonItem.ImageIndex = 11
            buttonItem.BeginGroup = True
            buttonItem.Tooltip = "First Page"
            buttonItem.Text = "&First Page"
            bar.Items.Add(buttonItem)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnPreviousPage")
            buttonItem.ImageIndex = 12
            buttonItem.Tooltip = "Previous Page"
            buttonItem.Text = "&Previous Page"
            bar.Items.Add(buttonItem)
            ' The page label shows MenuUpdate's "n/m" text, for example "2/5", centered in 30
            ' pixels. It is registered in the manager so m_lblStatusPage can be found by name.
            labelItem = New DevComponents.DotNetBar.LabelItem("lblPage")
            labelItem.Text = ""
            labelItem.Width = 30
            labelItem.TextAlignment = StringAlignment.Center
            labelItem.BackColor = System.Drawing.SystemColors.Window
            labelItem.Tooltip = "Current Page"
            DotNetBarManager.Items.Add(labelItem.Copy)
            bar.Items.Add(labelItem)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnNextPage")
            buttonItem.ImageIndex = 13
            buttonItem.Tooltip = "Next Page"
            buttonItem.Text = "&Next Page"
            bar.Items.Add(buttonItem)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnLastPage")
            buttonItem.ImageIndex = 14
            buttonItem.Tooltip = "Last Page"
            buttonItem.Text = "&Last Page"
            bar.Items.Add(buttonItem)

            'Zoom
            comboItem = New DevComponents.DotNetBar.ComboBoxItem("cboZoom")
            comboItem.Tooltip = "Zoom"
            comboItem.ComboWidth = 60
            comboItem.ComboBoxEx.Items.Add("30%")
            comboItem.ComboBoxEx.Items.Add("40%")
            comboItem.ComboBoxEx.Items.Add("50%")
            comboItem.ComboBoxEx.Items.Add("60%")
            comboItem.ComboBoxEx.Items.Add("70%")
            comboItem.ComboBoxEx.Items.Add("80%")
            comboItem.ComboBoxEx.Items.Add("90%")
            comboItem.ComboBoxEx.Items.Add("100%")
            comboItem.Text = "Zoom"
            comboItem.ComboBoxEx.Text = CStr(CInt(AppSettings.Zoom * 100)) & "%"
            comboItem.BeginGroup = True
            bar.Items.Add(comboItem)
            DotNetBarManager.Items.Add(comboItem.Copy)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnZoomIn")
            buttonItem.ImageIndex = 9
            buttonItem.Tooltip = "Zoom In"
            buttonItem.Text = "Zoom &In"
            bar.Items.Add(buttonItem)
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnZoomOut")
            buttonItem.ImageIndex = 10
            buttonItem.Tooltip = "Zoom Out"
            buttonItem.Text = "Zoom &Out"
            bar.Items.Add(buttonItem)

            'Save Global formatting
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnSaveGlobal")
            buttonItem.ImageIndex = 57
            buttonItem.BeginGroup = True
            buttonItem.Tooltip = "Save Global Header/Footer Formatting"
            buttonItem.Text = "&Save Global Formatting"
            bar.Items.Add(buttonItem)
            'Apply Global formatting
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnApplyGlobal")
            buttonItem.ImageIndex = 55
            buttonItem.Tooltip = "Apply Global Header/Footer Formatting"
            buttonItem.Text = "&Apply Global Formatting"
            bar.Items.Add(buttonItem)

            'Select Picture
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnEditPicture")
            buttonItem.ImageIndex = 64
            buttonItem.Tooltip = "Select Picture"
            buttonItem.Text = "Select &Picture"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), DevComponents.DotNetBar.eShortcut))
            buttonItem.BeginGroup = True
            bar.Items.Add(buttonItem)

            'Select Quotation or Riddle
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnEditQuotationRiddle")
            buttonItem.ImageIndex = 65
            buttonItem.Tooltip = "Select Quotation or Riddle"
            buttonItem.Text = "Select &Quotation or Riddle"
            buttonItem.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), DevComponents.DotNetBar.eShortcut))
            bar.Items.Add(buttonItem)

            'Create Editors toolbar/menu subitems
            '   Word List Editor
            Dim objButtonWordList As New DevComponents.DotNetBar.ButtonItem("btnWordListEditor")
            objButtonWordList.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), DevComponents.DotNetBar.eShortcut))
            objButtonWordList.Category = "Tools"
            objButtonWordList.Text = "&Word List Editor"
            '   Sentence Editor
            Dim objButtonSentence As New DevComponents.DotNetBar.ButtonItem("btnSentenceEditor")
            objButtonSentence.Category = "Tools"
            objButtonSentence.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), DevComponents.DotNetBar.eShortcut))
            objButtonSentence.Text = "&Sentence Collection Editor"
            '   Text Editor
            Dim objButtonText As New DevComponents.DotNetBar.ButtonItem("btnTextEditor")
            objButtonText.Category = "Tools"
            objButtonText.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), DevComponents.DotNetBar.eShortcut))
            objButtonText.Text = "&Text Editor"
            '   Riddle Editor
            Dim objButtonRiddle As New DevComponents.DotNetBar.ButtonItem("btnRiddleEditor")
            objButtonRiddle.Category = "Tools"
            objButtonRiddle.Shortcuts.Add(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), DevComponents.DotNetBar.eShortcut))
            objButtonRiddle.Text = "&Quotation and Riddle Editor"
            'Create Editors toolbar/menu
            buttonItem = New DevComponents.DotNetBar.ButtonItem("btnEditorsToolbar")
            buttonItem.BeginGroup = True
            buttonItem.Category = "Tools"
            buttonItem.ImageIndex = 63
            buttonItem.Tooltip = "Editors"
            buttonItem.Text = "&Editors"
            buttonItem.SubItems.Add(objButtonWordList)
            buttonItem.SubItems.Add(objButtonSentence)
            buttonItem.SubItems.Add(objButtonText)
            buttonItem.SubItems.Add(objButtonRiddle)
            bar.Items.Add(buttonItem)

            ' ****Status Bar Section****
            'Create new status bar
            Dim objStatusBar As New DevComponents.DotNetBar.Bar("StatusBar")
            objStatusBar.ItemSpacing = 2
            objStatusBar.Stretch = True
            objStatusBar.DockLine = 1
            objStatusBar.LockDockPosition = True
            objStatusBar.CanCustomize = False
            objStatusBar.WrapItemsDock = True
            objStatusBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
            DotNetBarManager.Bars.Add(objStatusBar)
            objStatusBar.DockSide = DevComponents.DotNetBar.eDockSide.Bottom

            ' Add all Items
            ' Add labels/progress bar
            labelItem = New DevComponents.DotNetBar.LabelItem("lblSpacer2")
            labelItem.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
            labelItem.SingleLineColor = System.Drawing.SystemColors.ControlDark
            labelItem.Stretch = True
            labelItem.Text = ""
            objStatusBar.Items.Add(labelItem)
            DotNetBarManager.Items.Add(labelItem.Copy)

            'Add Date Stamp
            labelItem = New DevComponents.DotNetBar.LabelItem("lblDate")
            labelItem.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
            labelItem.SingleLineColor = System.Drawing.SystemColors.ControlDark
            labelItem.Width = 200
            labelItem.TextAlignment = StringAlignment.Center
            labelItem.Text = "Date"
            objStatusBar.Items.Add(labelItem)
            DotNetBarManager.Items.Add(labelItem.Copy)

            'progress bar
            ProgressItem = New DevComponents.DotNetBar.ProgressBarItem("progressBar")
            ProgressItem.Width = 300
            ProgressItem.Height = 18
            objStatusBar.Items.Add(ProgressItem)
            DotNetBarManager.Items.Add(ProgressItem.Copy)

            ' The fields are filled from the manager by the names used above. The zoom combo and
            ' progress bar come from GetItem with a full search, so the fields refer to the
            ' instances shown on the bars.
            m_btnAnswers = CType(DotNetBarManager.Items("btnShowAnswers"), DevComponents.DotNetBar.ButtonItem)
            m_btnClose = CType(DotNetBarManager.Items("btnClose"), DevComponents.DotNetBar.ButtonItem)
            m_lblStatusDate = CType(DotNetBarManager.Items("lblDate"), DevComponents.DotNetBar.LabelItem)
            m_lblStatusPage = CType(DotNetBarManager.Items("lblPage"), DevComponents.DotNetBar.LabelItem)
            m_cboZoom = CType(DotNetBarManager.GetItem("cboZoom", True), DevComponents.DotNetBar.ComboBoxItem)
            m_btnStandardToolbar = CType(DotNetBarManager.Items("btnStandardToolbar"), DevComponents.DotNetBar.ButtonItem)
            m_tbStandard = DotNetBarManager.Bars("Standard")
            m_btnZoomIn = CType(DotNetBarManager.Items("btnZoomIn"), DevComponents.DotNetBar.ButtonItem)
            m_btnZoomOut = CType(DotNetBarManager.Items("btnZoomOut"), DevComponents.DotNetBar.ButtonItem)
            MyProgressBar = CType(DotNetBarManager.GetItem("progressBar", True), DevComponents.DotNetBar.ProgressBarItem)
            ' The global answer flag follows the checked state of the Show Answers item at setup.
            If m_btnAnswers.Checked = True Then
                MGlobalVariables.[Global].ShowAnswers = True
            End If
            ' The check marks reflect the icon size chosen above, so the toolbar size menu matches
            ' the Standard bar.
            If AppSettings.LargeToolbarIcons = True Then
                m_btnToolbarButtonsLarge.Checked = True
            Else
                m_btnToolbarButtonsSmall.Checked = True
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Every menu, toolbar and combo click arrives here and is routed by the item's name. Because
    ''' of that, a menu item and a toolbar button with the same name behave alike. Names with no
    ''' case are ignored.
    ''' </summary>
    Private Sub DotNetBarManager_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager.ItemClick
        Try
            Dim objSender As DevComponents.DotNetBar.BaseItem = CType(sender, DevComponents.DotNetBar.BaseItem)
            Select Case objSender.Name
                Case "btnOpen"
                    OpenActivityDialog()
                Case "btnClose"
                    CloseActivity()
                Case "btnSave"
                    SaveActivity()
                Case "btnSaveAs"
                    SaveActivityAs()
                Case "btnPageSetup"
                    PageSetup()
                Case "btnPrint"
                    Print()
                Case "btnExport"
                    ExportImage()
                Case "btnExit"
                    Me.Close()
                Case "btnShowAnswers"
                    ' Toggles both the check mark and the global answer flag, then redraws so the
                    ' page shows or hides its answers at once.
                    If m_btnAnswers.Checked = True Then
                        m_btnAnswers.Checked = False
                        MGlobalVariables.[Global].ShowAnswers = False
                    Else
                        m_btnAnswers.Checked = True
                        MGlobalVariables.[Global].ShowAnswers = True
                    End If
                    ActiveActivity.ReDrawPage()
                Case "btnZoomIn"
                    ZoomIn()
                Case "btnZoomOut"
                    ZoomOut()
                Case "cboZoom"
                    Zoom()
                Case "btnFirstPage"
                    FirstPage()
                Case "btnPreviousPage"
                    PreviousPage()
                Case "btnNextPage"
                    NextPage()
                Case "btnLastPage"
                    LastPage()
                Case "btnToolbarButtonsSmall"
                    ' Bars item 1 is the Standard toolbar, the second bar SetupBars adds. Only its
                    ' image size changes; the menu bar keeps its size.
                    DotNetBarManager.Bars.Item(1).ImageSize = DevComponents.DotNetBar.eBarImageSize.Default
                    m_btnToolbarButtonsLarge.Checked = False
                    m_btnToolbarButtonsSmall.Checked = True
                Case "btnToolbarButtonsLarge"
                    DotNetBarManager.Bars.Item(1).ImageSize = DevComponents.DotNetBar.eBarImageSize.Large
                    m_btnToolbarButtonsLarge.Checked = True
                    m_btnToolbarButtonsSmall.Checked = False
                Case "btnGenerate"
                    Generate()
                Case "btnWizard"
                    ShowWizard()
                Case "btnEditorsToolbar"
                    ' Clicking the Editors button itself opens its dropdown of editors.
                    DotNetBarManager.Bars.Item(1).Items("btnEditorsToolbar").Expanded = True
                Case "btnWordListEditor"
                    ShowWordListEditor()
                Case "btnRiddleEditor"
                    RiddleEditor()
                Case "btnTextEditor"
                    TextEditor()
                Case "btnSentenceEditor"
                    SentenceEditor()
                Case "btnSaveGlobal"
                    ActiveActivity.SaveGlobalFormatting()
                Case "btnApplyGlobal"
                    ActiveActivity.ApplyGlobalFormatting()
                    ' Applying the global header and footer formatting regenerates the worksheet,
                    ' so the change appears on the page.
                    ActiveActivity.Generate()
                Case "btnCalendar"
                    Calendar()
                Case "btnOptions"
                    OptionsDialog()
                Case "btnHelpContents"
                    ' The help file path is the executable folder plus HelpFile, which already
                    ' starts with a backslash. The three help items open it at the contents, the
                    ' index or the search view.
                    System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & HelpFile, System.Windows.Forms.HelpNavigator.TableOfContents)
                Case "btnHelpIndex"
                    System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & HelpFile, System.Windows.Forms.HelpNavigator.Index)
                Case "btnHelpSearch"
                    System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & HelpFile, System.Windows.Forms.HelpNavigator.Find, "")
                Case "btnStartPage"
                    ShowStartPage()
                Case "btnOnline"
                    OpenBrowser("http://www.zallalor.com")
                Case "btnForums"
                    OpenBrowser("http://www.zallalor.com/forums")
                Case "btnAbout"
                    ShowAbout()
                Case "btnEditPicture"
                    EditPicture()
                Case "btnEditQuotationRiddle"
                    EditQuotationRiddle()
                Case Else
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Enables the page buttons from the active activity's position. For example, with three pages
    ''' and CurrentPage 0, First and Previous are off, Next and Last are on, and the label reads
    ''' "1/3". With one page all four are off and the label reads "1/1".
    ''' </summary>
    Public Sub MenuUpdate()
        Try
            If ActiveActivity.CurrentPage = 0 Then
                DotNetBarManager.Items("btnFirstPage").Enabled = False
                DotNetBarManager.Items("btnPreviousPage").Enabled = False
            Else
                DotNetBarManager.Items("btnFirstPage").Enabled = True
                DotNetBarManager.Items("btnPreviousPage").Enabled = True
            End If
            If ActiveActivity.CurrentPage = ActiveActivity.Pages.Count - 1 Then
                DotNetBarManager.Items("btnNextPage").Enabled = False
                DotNetBarManager.Items("btnLastPage").Enabled = False
            Else
                DotNetBarManager.Items("btnNextPage").Enabled = True
                DotNetBarManager.Items("btnLastPage").Enabled = True
            End If
            m_lblStatusPage.Text = CStr(ActiveActivity.CurrentPage + 1) & "/" & CStr(ActiveActivity.Pages.Count)
            m_lblStatusPage.TextAlignment = StringAlignment.Center

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Disables every command that needs an open worksheet, including Close. Callers that show the
    ''' Start Page turn Close back on themselves. Open, the wizard, the editors, the preferences and
    ''' help are not touched.
    ''' </summary>
    Private Sub DisableToolbars()
        Try
            DotNetBarManager.Items("btnSave").Enabled = False
            DotNetBarManager.Items("btnSaveAs").Enabled = False
            DotNetBarManager.Items("btnExport").Enabled = False
            DotNetBarManager.Items("btnClose").Enabled = False
            DotNetBarManager.Items("btnPageSetup").Enabled = False
            DotNetBarManager.Items("btnPrint").Enabled = False
            DotNetBarManager.Items("cboZoom").Enabled = False
            DotNetBarManager.Items("btnZoomIn").Enabled = False
            DotNetBarManager.Items("btnZoomOut").Enabled = False
            DotNetBarManager.Items("btnFirstPage").Enabled = False
            DotNetBarManager.Items("btnPreviousPage").Enabled = False
            DotNetBarManager.Items("btnNextPage").Enabled = False
            DotNetBarManager.Items("btnLastPage").Enabled = False
            DotNetBarManager.Items("btnGenerate").Enabled = False
            DotNetBarManager.Items("btnShowAnswers").Enabled = False
            DotNetBarManager.Items("btnSaveGlobal").Enabled = False
            DotNetBarManager.Items("btnApplyGlobal").Enabled = False
            DotNetBarManager.Items("btnEditPicture").Enabled = False
            DotNetBarManager.Items("btnEditQuotationRiddle").Enabled = False
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing.
        End Try
    End Sub
    ''' <summary>
    ''' Enables the worksheet commands. Zoom In and Zoom Out are set by EnableDisableZoom from the
    ''' active activity's zoom rather than simply turned on. With no active activity, those two keep
    ''' their previous state.
    ''' </summary>
    Private Sub EnableToolbars()
        Try
            DotNetBarManager.Items("btnSave").Enabled = True
            DotNetBarManager.Items("btnSaveAs").Enabled = True
            DotNetBarManager.Items("btnExport").Enabled = True
            DotNetBarManager.Items("btnClose").Enabled = True
            DotNetBarManager.Items("btnPageSetup").Enabled = True
            DotNetBarManager.Items("btnPrint").Enabled = True
            DotNetBarManager.Items("cboZoom").Enabled = True
            DotNetBarManager.Items("btnFirstPage").Enabled = True
            DotNetBarManager.Items("btnPreviousPage").Enabled = True
            DotNetBarManager.Items("btnNextPage").Enabled = True
            DotNetBarManager.Items("btnLastPage").Enabled = True
            DotNetBarManager.Items("btnGenerate").Enabled = True
            DotNetBarManager.Items("btnShowAnswers").Enabled = True
            DotNetBarManager.Items("btnSaveGlobal").Enabled = True
            DotNetBarManager.Items("btnApplyGlobal").Enabled = True
            DotNetBarManager.Items("btnEditPicture").Enabled = True
            DotNetBarManager.Items("btnEditQuotationRiddle").Enabled = True
            If Not ActiveActivity Is Nothing Then
                EnableDisableZoom(ActiveActivity.Zoom)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing.
        End Try
    End Sub
    ''' <summary>
    ''' Saves the current page of the active activity as an image file in the format picked in the
    ''' dialog. A cancelled or empty choice returns before anything is drawn. The outer Finally puts
    ''' the default cursor back on every path, including cancel.
    ''' </summary>
    Private Sub ExportImage()
        Try
            Dim intSelect As Integer
            Try
                Dim objDialog As New SaveFileDialog
                objDialog.AddExtension = True
                objDialog.Filter = "Windows Bitmap (*.bmp)|*.bmp|Graphics Interchange format (*.gif)|*.gif|JPEG File Interchange Format (*.jpg)|*.jpg;*.jpeg|Portable Network Graphics (*.png)|*.png|Tagged Imaged File Format (*.tif)|*.tif;*.tiff"
                Dim objPage As CPage
                Dim strFile As String
                If objDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    strFile = objDialog.FileName
                    If strFile = Nothing Then : Exit Sub : End If
                    ' FilterIndex starts at 1, so subtracting one gives the index into the format
                    ' array built below in the same order as the filter. For example, choosing
                    ' PNG, the fourth entry, gives index 3 and ImageFormat.Png.
                    intSelect = objDialog.FilterIndex - 1
                Else
                    Exit Sub
                End If
                If Not objDialog Is Nothing Then
                    objDialog.Dispose()
                End If
                MUtilities.PauseForEvents(100)
                Me.Cursor = Windows.Forms.Cursors.WaitCursor
                Windows.Forms.Cursor.Show()
                Try
                    Dim objImageFormat() As System.Drawing.Imaging.ImageFormat = {Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Gif, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png, Imaging.ImageFormat.Tiff}
                    'Get height and width of page and construct new bitmap object.
                    Dim intBitmapWidth, intBitmapHeight As Integer
                    ' The bitmap takes its size from the document bounds of the active activity
                    ' and uses 24-bit RGB, so the exported image has no transparency.
                    intBitmapWidth = ActiveActivity.DocumentProperties.BoundsWidth
                    intBitmapHeight = ActiveActivity.DocumentProperties.BoundsHeight
                    Dim objImageBitmap As New Bitmap(intBitmapWidth, intBitmapHeight, Imaging.PixelFormat.Format24bppRgb)
                    Dim objImageGraphics As Drawing.Graphics = Drawing.Graphics.FromImage(objImageBitmap)
                    With ActiveActivity
                        ' A CurrentPage past the last page is reset to the first page before
                        ' drawing, so the page lookup stays in range.
                        If .CurrentPage > .Pages.Count - 1 Then : .CurrentPage = 0 : End If
                        'Draw page
                        .PageDraw(.Pages(.CurrentPage), objImageGraphics, 0, 0, 1.0F, False)
                        objPage = .Pages(.CurrentPage)
                    End With
                    ' Saved through a stream: GDI+ is handed no path, which on Mono it would take
                    ' without the runtime's path mapping.
                    Using objStream As New IO.FileStream(strFile, IO.FileMode.Create)
                        objImageBitmap.Save(objStream, objImageFormat(intSelect))
                    End Using
                    ' The graphics object and the bitmap are disposed once the file is written. An
                    ' exception before this point skips the disposal and goes to the handler.
                    objImageGraphics.Dispose()
                    objImageGraphics = Nothing
                    objImageBitmap.Dispose()
                    objImageBitmap = Nothing
                Catch ex As Exception
                    MExceptionHandler.HandleException(Name, ex)
                End Try
            Catch ex As Exception
                MExceptionHandler.HandleException(Name, ex)
            End Try
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the page setup of the active activity only when a printer is installed. When the
    ''' activity reports that the settings changed, the worksheet is regenerated and the page
    ''' buttons updated, since the number of pages may differ.
    ''' </summary>
    Private Sub PageSetup()
        Try
            If MUtilities.PrinterInstalled Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Dim blnGenerate As Boolean
                blnGenerate = ActiveActivity.PageSetup
                If blnGenerate = True Then
                    ActiveActivity.Generate()
                    MenuUpdate()
                End If
            Else
                MessageBox.Show("A printer driver must be installed to modify page settings.", "Page Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Printing is handed to the active activity when a printer is installed; otherwise an
    ''' information message is shown.
    ''' </summary>
    Private Sub Print()
        Try
            If MUtilities.PrinterInstalled Then
                ActiveActivity.Print()
            Else
                MessageBox.Show("Printer cannot be accessed.", "Print", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the percentage typed or chosen in the zoom combo. It returns at once while
    ''' m_blnBlockToolbarEvents is set or when no activity is active. For example, "60%" becomes
    ''' 0.6, which is stored on both the activity and the application default, updates the zoom
    ''' buttons and redraws the page.
    ''' </summary>
    Private Sub Zoom()
        Try
            If m_blnBlockToolbarEvents = True Then : Exit Sub : End If
            If Not ActiveActivity Is Nothing Then
                Dim strZoomValue As String
                strZoomValue = m_cboZoom.ComboBoxEx.Text
                Dim intZoom As Integer
                intZoom = CInt(strZoomValue.TrimEnd(CChar("%")))
                Dim sngZoom As Single
                sngZoom = Convert.ToSingle(intZoom * 0.01D)
                ActiveActivity.Zoom = sngZoom
                AppSettings.Zoom = sngZoom 'Set application default zoom to zoom to value changed in toolbar
                EnableDisableZoom(sngZoom)
                If m_blnBlockToolbarEvents = False Then
                    ActiveActivity.DrawPage()
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Raises the zoom by one tenth while it is below 1. The combo write is shielded by
    ''' m_blnBlockToolbarEvents. For example, 0.5 becomes 0.6 and the combo shows "60%". Reaching 1
    ''' makes EnableDisableZoom disable Zoom In.
    ''' </summary>
    Private Sub ZoomIn()
        Try
            If ActiveActivity.Zoom < CSng(1) Then
                Dim decZoom As Decimal
                decZoom = CDec(ActiveActivity.Zoom + 0.1)
                ActiveActivity.Zoom = Convert.ToSingle(decZoom)
                AppSettings.Zoom = Convert.ToSingle(decZoom) 'Set application default zoom to zoom to value changed in toolbar
                m_blnBlockToolbarEvents = True
                m_cboZoom.ComboBoxEx.Text = CStr(CInt(ActiveActivity.Zoom * 100)) & "%"
                m_blnBlockToolbarEvents = False
                EnableDisableZoom(ActiveActivity.Zoom)
                If m_blnBlockToolbarEvents = False Then
                    ActiveActivity.DrawPage()
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lowers the zoom by one tenth while it is above 0.3, with the subtraction done in Decimal.
    ''' For example, 0.4 becomes 0.4 minus 0.1, which is exactly 0.3. EnableDisableZoom then
    ''' disables Zoom Out, and the combo shows "30%".
    ''' </summary>
    Private Sub ZoomOut()
        Try
            If ActiveActivity.Zoom > 0.3F Then
                Dim decZoom As Decimal
                decZoom = CDec(ActiveActivity.Zoom) - CDec(0.1)
                ActiveActivity.Zoom = Convert.ToSingle(decZoom)
                AppSettings.Zoom = Convert.ToSingle(decZoom)  'Set application default zoom to zoom to value changed in toolbar
                m_blnBlockToolbarEvents = True
                m_cboZoom.ComboBoxEx.Text = CStr(CInt(ActiveActivity.Zoom * 100)) & "%"
                m_blnBlockToolbarEvents = False
                EnableDisableZoom(ActiveActivity.Zoom)
                If m_blnBlockToolbarEvents = False Then
                    ActiveActivity.DrawPage()
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Enables each zoom button unless the value is at or past its limit of 0.3 or 1.0. Converting
    ''' a Single to Decimal keeps seven significant digits, so 0.3F compares as exactly 0.3 and the
    ''' lower limit is detected even though the Single is slightly above 0.3.
    ''' </summary>
    Private Sub EnableDisableZoom(ByVal sngZoom As Single)
        Try
            '0.3 Mimimum and 1.0 maximum.
            If CDec(sngZoom) <= CDec(0.3) Then
                m_btnZoomOut.Enabled = False
            Else
                m_btnZoomOut.Enabled = True
            End If
            If CDec(sngZoom) >= CDec(1) Then
                m_btnZoomIn.Enabled = False
            Else
                m_btnZoomIn.Enabled = True
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Moves to the first page when not already there. The page buttons and the drawing are
    ''' refreshed either way.
    ''' </summary>
    Private Sub FirstPage()
        Try
            If ActiveActivity.CurrentPage > 0 Then
                ActiveActivity.CurrentPage = 0
            End If
            MenuUpdate()
            ActiveActivity.DrawPage()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Steps back one page unless already on page 0. MenuUpdate then disables First and Previous
    ''' once page 0 is reached.
    ''' </summary>
    Private Sub PreviousPage()
        Try
            If ActiveActivity.CurrentPage > 0 Then
                ActiveActivity.CurrentPage = ActiveActivity.CurrentPage - 1
            End If
            MenuUpdate()
            ActiveActivity.DrawPage()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Steps forward one page while before the last index, Pages.Count minus 1. For example, with
    ''' three pages, a CurrentPage of 2 stays at 2.
    ''' </summary>
    Private Sub NextPage()
        Try
            If ActiveActivity.CurrentPage < ActiveActivity.Pages.Count - 1 Then
                ActiveActivity.CurrentPage = ActiveActivity.CurrentPage + 1
            End If
            MenuUpdate()
            ActiveActivity.DrawPage()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Jumps to the last index, Pages.Count minus 1, when not already there, then refreshes the
    ''' page buttons and drawing.
    ''' </summary>
    Private Sub LastPage()
        Try
            If ActiveActivity.CurrentPage < ActiveActivity.Pages.Count - 1 Then
                ActiveActivity.CurrentPage = ActiveActivity.Pages.Count - 1
            End If
            MenuUpdate()
            ActiveActivity.DrawPage()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Regenerates the active worksheet with the busy cursor showing.
    ''' </summary>
    Private Sub Generate()
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ActiveActivity.Generate()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each tool dialog below is shown modally and disposed as soon as it closes, so the workspace
    ''' waits for it and no dialog instance outlives its use.
    ''' </summary>
    Private Sub Calendar()
        Try
            Dim frmCalendarEditor = New FCalendar
            frmCalendarEditor.ShowDialog()
            frmCalendarEditor.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The floating point helper from MUtilities runs before each editor dialog opens.
    ''' </summary>
    Private Sub ShowWordListEditor()
        Try
            MUtilities.FixFPUa()
            Dim frmEditor = New FWordListEditor
            frmEditor.ShowDialog()
            frmEditor.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    Private Sub RiddleEditor()
        Try
            MUtilities.FixFPUa()
            Dim frmEditor = New FRiddleEditor
            frmEditor.ShowDialog()
            frmEditor.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub SentenceEditor()
        Try
            MUtilities.FixFPUa()
            Dim frmEditor = New FSentenceEditor
            frmEditor.ShowDialog()
            frmEditor.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub TextEditor()
        Try
            MUtilities.FixFPUa()
            Dim frmEditor = New FTextEditor
            frmEditor.ShowDialog()
            frmEditor.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub OptionsDialog()
        Try
            Dim objFOptions = New FOptions
            objFOptions.ShowDialog()
            objFOptions.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick an image for the first page header of the active activity. Any exception
    ''' while assigning the chosen path is reported as a picture that cannot be opened, and the
    ''' header keeps its previous picture. Cancel does nothing.
    ''' </summary>
    Private Sub EditPicture()
        Try
            Dim objDialog As New OpenFileDialog
            objDialog.InitialDirectory = AppSettings.ClipartFolder
            objDialog.Filter = "Images Files (*.bmp;*.gif;*.jpg;*.png;*.tif;*.wmf;*.emf)|*.bmp;*.gif;*.jpg;*.png;*.tif;*.tiff;*.wmf;*.emf"
            Select Case objDialog.ShowDialog
                Case Windows.Forms.DialogResult.Cancel
                Case Windows.Forms.DialogResult.OK
                    Try
                        ActiveActivity.Headers.FirstPageHeader.HeaderPicture.ImagePath = objDialog.FileName
                    Catch ex As Exception
                        MessageBox.Show("Picture file cannot be opened. It may be corrupt or in the wrong format.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Copies the text of the quotation or riddle selected in the dialog into the first page header
    ''' of the active activity. Cancel leaves the header as it was.
    ''' </summary>
    Private Sub EditQuotationRiddle()
        Try
            Dim objDialog As New FQuotationSelector
            Select Case objDialog.ShowDialog
                Case Windows.Forms.DialogResult.Cancel
                Case Windows.Forms.DialogResult.OK
                    ActiveActivity.Headers.FirstPageHeader.Quotation.QuotationText = objDialog.LabelSelection.Text
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Shows the Start Page. If a tab titled "Start Page" exists, it is selected; otherwise a new
    ''' start page control is built, added as the last tab and selected. The title test is what
    ''' keeps the page from appearing twice.
    ''' </summary>
    Private Sub ShowStartPage()
        Try
            Dim blnStartPageFound As Boolean = False
            Dim objTab As Crownwood.DotNetMagic.Controls.TabPage
            For Each objTab In tabWorkspace.TabPages
                If objTab.Title = "Start Page" Then
                    blnStartPageFound = True
                    If tabWorkspace.SelectedTab.Title <> "Start Page" Then
                        tabWorkspace.SelectedTab = objTab
                    End If
                    Exit For
                End If
            Next
            If blnStartPageFound = False Then
                Dim tab As New Crownwood.DotNetMagic.Controls.TabPage
                Dim ctlStartPage As New UStartUp
                ' The start page's wizard event is routed to ShowWizard, so its wizard link
                ' behaves like the toolbar's wizard button.
                AddHandler ctlStartPage.WorksheetWizard, AddressOf FireShowWizard
                ctlStartPage.Dock = DockStyle.Fill
                With tab
                    .DockPadding.Top = 0
                    .Name = "StartPage"
                    .Title = "Start Page"
                    .Controls.Add(ctlStartPage)
                    .Visible = True
                    .TabStop = False
                End With
                tabWorkspace.TabPages.Add(tab)
                With MStart.Workspace.tabWorkspace
                    If .Visible = False Then
                        .Visible = True
                    End If
                    ' The new page is the last tab, so selecting the item at Count minus 1 brings
                    ' it to the front. If tab processing is on, the selection event then disables
                    ' the worksheet commands.
                    .TabPages(.TabPages.Count - 1).Selected = True
                    .Refresh()
                End With
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub FireShowWizard(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowWizard()
    End Sub
    ''' <summary>
    ''' Shows the wizard modally. Only on OK are its options used to build a new activity; any other
    ''' result does nothing.
    ''' </summary>
    Public Sub ShowWizard()
        Try
            Dim objDialog As New FWizard
            Select Case objDialog.ShowDialog
                Case Windows.Forms.DialogResult.OK
                    MUtilities.PauseForEvents(50) 'Allow rest of form to close.
                    LoadActivityFromWizard(objDialog.Options)
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    Private Sub ShowAbout()
        Try
            Dim objFAbout = New FAbout
            objFAbout.ShowDialog()
            objFAbout.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the left pane between 100 and 250 pixels while the splitter is dragged. For example, a
    ''' drag to 80 snaps to 100 and a drag to 300 snaps to 250.
    ''' </summary>
    Private Sub splLeft_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splLeft.SplitterMoving
        Try
            If e.X < 100 Then
                e.SplitX = 100
            ElseIf e.X > 250 Then
                e.SplitX = 250
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            'Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns until SetupBars has created the bars, since resizing can happen before the bars
    ''' exist. Below 540 pixels of width, the status bar's spacer and date label are hidden and the
    ''' progress bar stretches to fill the bar; at 540 or more, the layout is restored.
    ''' </summary>
    Private Sub FWorkspace_Resize(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If DotNetBarManager.Bars.Count = 0 Then : Exit Sub : End If
        If Me.Width < 540 Then
            DotNetBarManager.Bars(2).Items(0).Visible = False
            DotNetBarManager.Bars(2).Items(1).Visible = False
            DotNetBarManager.Bars(2).Items(2).Stretch = True
        Else
            DotNetBarManager.Bars(2).Items(0).Visible = True
            DotNetBarManager.Bars(2).Items(1).Visible = True
            DotNetBarManager.Bars(2).Items(2).Stretch = False
        End If
    End Sub
    ''' <summary>
    ''' Opens a web address with the system's default handler. A failure shows a message and does
    ''' not reach the shared handler.
    ''' </summary>
    Private Sub OpenBrowser(ByVal strURL As String)
        Try
            Process.Start(strURL)
        Catch ex As Exception
            MessageBox.Show("Internet browser could not be opened.", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            'Do nothing
        End Try

    End Sub
End Class
