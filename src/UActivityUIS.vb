' A user control that lists the ".vsc" sentence collection files in a folder and raises
' LoadActivitySentences with the full path of the one the user picks by double-click or Enter.
' ShowFiles records the listed folder in mstrDirectory, and SetSentenceCollectionPath later joins
' that folder to the selected name, so a folder must be listed before a pick can resolve. The
' right options pane's width is restored from the workspace settings on load and written back on
' every invalidation. The settings panel is kept at 65% of that pane's height. Toolbar buttons
' choose a folder, refresh the list or open a sentence editor dialog.
Imports System.IO

Public Class UActivityUIS
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Carries the full path of the chosen collection file and is raised only when that file exists
    ''' on disk.
    ''' </summary>
    Public Event LoadActivitySentences(ByVal sender As Object, ByVal e As LoadActivitySentencesEventArgs)

    Dim m_strModuleName As String = "USentenceCollections"

    Public BlockClickEvents As Boolean = False
    Public SentenceCollection As DataSet
    Public Sentence As New CSentence
    ''' <summary>
    ''' Holds the folder most recently listed by ShowFiles and stays empty until ShowFiles runs.
    ''' </summary>
    Dim mstrDirectory As String = String.Empty

#Region " Windows Form Designer generated code "

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Try
            ' Any failure while tinting the left panel is swallowed, so construction still
            ' completes.
            Dim c As Color = Color.FromArgb(186, 206, 214)
            pnlLeft.BackColor = c
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Public Events "

    Private Sub UActivityUIS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lstSentenceCollections.Font = GetSafeFont("Verdana", 8.25, FontStyle.Regular)
            PropertyGrid.Font = GetSafeFont("Verdana", 8.25, FontStyle.Regular)

            ' Runs after the fonts are set and restores the saved right pane width.
            SetPositioning()

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Private Sub UActivityUIS_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        ' Saving on each invalidation keeps the stored width in step with the pane as it is
        ' resized.
        SavePositioning()
    End Sub

    Private Sub pnlHideRightTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles pnlHideRightTitle.Paint

        CatchFontError()
        Try
            ' A 90 degree turn makes the text run downward; the point (45, -17) in turned space
            ' lands 17 pixels from the left and 45 pixels from the top of the strip.
            e.Graphics.RotateTransform(90)
            Dim objFont As New Font(pnlHideRightTitle.Font, FontStyle.Regular)
            Dim objPen As New Pen(pnlHideRightTitle.ForeColor)
            Dim myBrush As Brush = objPen.Brush
            e.Graphics.DrawString("Options", objFont, myBrush, 45, -17)
            myBrush.Dispose()
            objPen.Dispose()
            objFont.Dispose()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Private Sub picHideSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHideSettings.Click
        Try
            ' Hides the options pane and its splitter and shows the narrow strip with the vertical
            ' "Options" title; the show handler below reverses all three.
            pnlRight.Visible = False
            splRight.Visible = False
            pnlHideRight.Visible = True
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Private Sub picShowSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picShowSettings.Click
        Try
            pnlRight.Visible = True
            splRight.Visible = True
            pnlHideRight.Visible = False
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Public Sub RefreshFiles()
        Dim strDirectory As String
        Try

            ' A missing folder skips ShowFiles, so the list keeps whatever it showed before.
            strDirectory = MStart.Workspace.AppSettings.SentenceCollectionsFolder

            If Directory.Exists(strDirectory) Then
                ShowFiles(strDirectory)
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub

    Private Sub lstSentenceCollections_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles lstSentenceCollections.DoubleClick

        Try
            SetSentenceCollectionPath()
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub

    Private Sub lstSentenceCollections_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles lstSentenceCollections.KeyPress

        Try
            Select Case e.KeyChar
                ' Enter acts like a double-click; marking it handled stops the list box from
                ' processing the key further.
                Case Chr(13)
                    e.Handled = True
                    SetSentenceCollectionPath()
                Case Else
                    e.Handled = False
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub

    Private Sub SetSentenceCollectionPath()
        Try
            ' For example, the folder "C:\S" and the item "a.vsc" give "C:\S\a.vsc". With nothing
            ' selected, SelectedItems(0) throws and the handler reports it.
            Dim strDirectory As String = mstrDirectory & "\" & lstSentenceCollections.SelectedItems(0)
            ' A file deleted after the list was filled is passed over without raising the event.
            If File.Exists(strDirectory) Then
                RaiseEvent LoadActivitySentences(Me, New LoadActivitySentencesEventArgs(strDirectory))
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

#End Region

#Region " Private Procedures "

    Private Sub OpenFolder()
        Try
            Dim objBrowseDialog As New FolderBrowserDialog
            Dim strSelectedPath As String

            With objBrowseDialog
                .Description = "Select the folder in which your sentence collections are saved."
                ' The dialog opens at the folder currently stored in the settings.
                .SelectedPath = MStart.Workspace.AppSettings.SentenceCollectionsFolder

                ' Show dialog
                If .ShowDialog() = DialogResult.OK Then
                    strSelectedPath = .SelectedPath
                Else
                    ' On cancel the dialog is disposed and the method returns, leaving both the
                    ' setting and the list unchanged.
                    .Dispose()
                    Exit Sub
                End If
                .Dispose()
            End With
            objBrowseDialog = Nothing

            ' This next statement is quite important.
            ' If not done, a modal form is launched behind the MDI window while the user is typing. The keystrokes go to the app AND the
            ' modal window.
            PauseForEvents(100)

            ' The folder is stored before listing, so a later RefreshFiles reads the same folder
            ' again.
            MStart.Workspace.AppSettings.SentenceCollectionsFolder = strSelectedPath
            ShowFiles(strSelectedPath)
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub

#End Region

#Region " Public Procedures "

    Public Sub ShowFiles(ByVal strDirectory As String)
        Dim objDirectory As DirectoryInfo
        Dim objFileInfo As FileInfo
        Dim objFiles() As FileInfo
        Try
            ' The wait cursor is reset by Finally on every exit, including the early Exit Sub.
            MStart.Workspace.Cursor = Cursors.WaitCursor
            Cursor.Show()
            mstrDirectory = strDirectory
            ' Clearing happens before the folder is read, so a read failure leaves the list empty.
            lstSentenceCollections.Items.Clear()

            objDirectory = New DirectoryInfo(strDirectory)
            Try
                objFiles = objDirectory.GetFiles()
            Catch ex1 As Exception
                ' An unreadable folder is reported and leaves the list empty, and Finally still
                ' restores the cursor.
                MExceptionHandler.HandleException(Name, ex1)
                Exit Sub
            End Try

            For Each objFileInfo In objFiles

                ' Only the file name is added, without its folder, which SetSentenceCollectionPath
                ' later restores from mstrDirectory.
                If objFileInfo.Extension = ".vsc" Then
                    lstSentenceCollections.Items.Add(objFileInfo.Name)
                End If
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub SelectDataFile(ByVal name As String)
        Dim intEntry As Integer
        Try
            ' FindString matches the first item that begins with the given text, ignoring case, so
            ' "ab" finds "abc.vsc", and it returns -1 when no item matches.
            intEntry = lstSentenceCollections.FindString(name)

            If intEntry = -1 Then
                MessageBox.Show("Sentence collection is not available.")
            Else
                ' Selecting the item and then resolving it raises LoadActivitySentences exactly as
                ' a double-click would.
                lstSentenceCollections.SetSelected(intEntry, True)
                SetSentenceCollectionPath()
            End If

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub

    Private Sub splRight_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splRight.SplitterMoving
        ' Keeps the splitter at least 260 pixels from the workspace's right edge; with a
        ' 1000-pixel workspace, a drag past 740 is held at 740.
        If e.X > MStart.Workspace.Width - 260 Then
            e.SplitX = MStart.Workspace.Width - 260
        End If
    End Sub

#End Region

    Private Sub UActivityUIS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Keeps the settings panel at 65% of the right pane; a 400-pixel pane gives 260
            ' pixels.
            pnlSettings.Height = pnlRight.Height * 0.65
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Public Sub SavePositioning()
        Try
            ' Stores the current pane width so that SetPositioning can restore it the next time
            ' the control loads.
            MStart.Workspace.AppSettings.RightPaneWidth = pnlRight.Width
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Public Sub SetPositioning()
        Try
            ' The width is restored first, and then the settings panel height is recomputed from
            ' the pane's current height.
            pnlRight.Width = MStart.Workspace.AppSettings.RightPaneWidth
            pnlSettings.Height = pnlRight.Height * 0.65
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Private Sub tbrSettings_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrSettings.ButtonClick
        Try
            ' Buttons are identified by their position: the first collapses the property grid and
            ' the second expands it.
            Select Case tbrSettings.Buttons.IndexOf(e.Button)
                Case 0 : PropertyGrid.CollapseAllGridItems()
                Case 1 : PropertyGrid.ExpandAllGridItems()
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        Finally
        End Try
    End Sub

    Private Sub tbrWordLists_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrSentenceCollections.ButtonClick
        Dim frm As Form
        Try
            ' Position 0 chooses a folder, 1 relists the stored folder and 2 opens the sentence
            ' editor modally.
            Select Case tbrSentenceCollections.Buttons.IndexOf(e.Button)
                Case 0 : OpenFolder()
                Case 1 : RefreshFiles()
                Case 2
                    Try
                        FixFPUa()

                        frm = New FSentenceEditor
                        frm.ShowDialog()
                    Catch ex As Exception
                        MExceptionHandler.HandleException(Name, ex)
                    Finally
                        Cursor.Current = Cursors.Default
                        ' The editor form is disposed whether its dialog closed normally or threw;
                        ' it stays Nothing if creating it failed.
                        If Not frm Is Nothing Then frm.Dispose()
                    End Try
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub
End Class
