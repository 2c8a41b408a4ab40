' Lists the .txt files of a folder held in the workspace settings and raises LoadActivityText with
' a file's full path when the user picks one by double-click or Enter, or when SelectDataFile is
' called. ShowFiles fills the list and records the folder in mstrDirectory. SetTextFilePath later
' joins that folder with the selected name, so a list must be shown before any pick can resolve.
' OpenFolder and RefreshFiles both lead into ShowFiles, and OpenFolder also stores the chosen
' folder back into the settings. The right options pane's width is saved to and restored from the
' same settings, and most handlers pass errors to MExceptionHandler.HandleException.
Imports System.ComponentModel
Imports System.IO

Imports ZallaLor.VocabularyWF3.MUtilities

Partial Public Class UActivityUIT
    Inherits System.Windows.Forms.UserControl

#Region "   Variables"
    Private m_strModuleName As String = "UTextFiles"
    Public BlockClickEvents As Boolean = False
    Public TextLineCollection As DataSet
    Public TextLine As New CTextLine
    ''' <summary>
    ''' Set only by ShowFiles, before the listing is read, so it always names the folder the list
    ''' was last filled from.
    ''' </summary>
    Private mstrDirectory As String = String.Empty
#End Region

#Region "   Constructor"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' A failure to apply the panel colour is swallowed and the control still loads.
            Dim myColor As Color = Color.FromArgb(186, 206, 214)
            pnlLeft.BackColor = myColor
        Catch ex As Exception
        End Try


        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region "   Event Handlers"

    Private Sub UActivityUIT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lstTextFiles.Font = GetSafeFont("Verdana", 8.25, FontStyle.Regular)
            PropertyGrid.Font = GetSafeFont("Verdana", 8.25, FontStyle.Regular)
            ' Restores the right pane width saved by SavePositioning and sizes the settings panel
            ' to match.
            SetPositioning()
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Private Sub UActivityUIT_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated
        ' Saves the width on every invalidation, so the stored value follows the pane as it is
        ' resized.
        SavePositioning()
    End Sub

    Private Sub pnlHideRightTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHideRightTitle.Paint
        CatchFontError()
        Try
            ' After a 90-degree rotation a point (x, y) is drawn at (-y, x), so the string origin
            ' (45, -17) lands 17 pixels from the left and 45 down, and the text runs vertically.
            e.Graphics.RotateTransform(90)
            Using fntFont As New Font(pnlHideRightTitle.Font, FontStyle.Regular), brTitle As New SolidBrush(pnlHideRightTitle.ForeColor)
                e.Graphics.DrawString("Options", fntFont, brTitle, 45, -17)
            End Using
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Private Sub picHideSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHideSettings.Click
        Try
            ' This handler and the next mirror each other: the collapsed strip pnlHideRight is
            ' shown exactly when the pane and its splitter are hidden.
            pnlRight.Visible = False
            splRight.Visible = False
            pnlHideRight.Visible = True
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Private Sub picShowSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picShowSettings.Click
        Try
            pnlRight.Visible = True
            splRight.Visible = True
            pnlHideRight.Visible = False
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Public Sub RefreshFiles()
        '   For textfiles folder.
        Try
            Dim sPath As String = MStart.Workspace.AppSettings.TextFilesFolder
            ' A missing folder does nothing, and the current list is left as it is.
            If Directory.Exists(sPath) Then
                ShowFiles(sPath)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub lstTextFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTextFiles.DoubleClick
        Try
            SetTextFilePath()
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub ListView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstTextFiles.KeyPress
        Try
            Dim sKey As Char = e.KeyChar

            Select Case sKey
                Case ChrW(Keys.Enter)
                    ' Marking Enter as handled stops further processing of the key, and it opens
                    ' the file just as a double-click does; other keys keep their default
                    ' handling.
                    e.Handled = True
                    SetTextFilePath()

                Case Else
                    e.Handled = False
            End Select
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub SetTextFilePath()
        Try
            ' For example, folder "D:\Docs" and item "a.txt" give "D:\Docs\a.txt". With nothing
            ' selected, indexing SelectedItems fails and the error is reported by the Catch below.
            Dim path As String = mstrDirectory & "\" & lstTextFiles.SelectedItems(0)
            ' A file removed since the list was filled raises no event.
            If File.Exists(path) Then
                RaiseEvent LoadActivityText(Me, New LoadActivityTextEventArgs(path))
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Private Sub OpenFolder()
        Try
            Dim dlgFolder As New FolderBrowserDialog()
            dlgFolder.Description = "Select the folder in which your text files are saved."
            dlgFolder.SelectedPath = MStart.Workspace.AppSettings.TextFilesFolder
            Dim sPath As String
            If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
                sPath = dlgFolder.SelectedPath

                ' Code to prevent a strange graphics bug that occurs in Windows XP.
                dlgFolder.Dispose()
                PauseForEvents(100)

                ' The setting changes only on OK. Cancel leaves both the folder and the list
                ' unchanged.
                MStart.Workspace.AppSettings.TextFilesFolder = sPath
                ShowFiles(sPath)

            Else
                dlgFolder.Dispose()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Public Sub ShowFiles(ByVal strDirectory As String)
        Try
            ' The Finally block restores the default cursor on every exit, including the early
            ' Exit Sub.
            MStart.Workspace.Cursor = Cursors.WaitCursor
            Cursor.Show()
            Dim fi As FileInfo
            Dim filinf() As FileInfo
            Dim dir As DirectoryInfo
            Dim Ex As Exception
            ' The list is cleared before reading, so a folder that cannot be read leaves it empty
            ' while mstrDirectory already points at the new folder.
            mstrDirectory = strDirectory
            lstTextFiles.Items.Clear()

            dir = New DirectoryInfo(strDirectory)
            Try
                filinf = dir.GetFiles()
            Catch Ex
                ' Reports the error and returns; the Finally block still restores the cursor.
                MExceptionHandler.HandleException(Me.Name, Ex)
                Exit Sub
            End Try

            For Each fi In filinf
                ' The comparison ignores case, so files ending in .TXT are listed too.
                If String.Equals(fi.Extension, ".txt", StringComparison.OrdinalIgnoreCase) Then
                    lstTextFiles.Items.Add(fi.Name)
                End If
            Next

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            MStart.Workspace.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub SelectDataFile(ByVal name As String)
        '   Called internally and from UTextFilesEditor.
        Try
            ' FindString returns the first item that begins with the given text, ignoring case, so
            ' "ab" can select "abc.txt". It returns -1 when nothing matches.
            Dim iIndex As Integer = lstTextFiles.FindString(name)

            If iIndex = -1 Then
                MessageBox.Show("Text file is not available.")
            Else
                lstTextFiles.SetSelected(iIndex, True)
                ' Runs only when a match was selected.
                SetTextFilePath()
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Private Sub splRight_SplitterMoving(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splRight.SplitterMoving
        ' Keeps the splitter at least 260 pixels from the workspace's right edge: with a workspace
        ' width of 1000, any X above 740 is set to 740.
        If e.X > MStart.Workspace.Width - 260 Then
            e.SplitX = MStart.Workspace.Width - 260
        End If
    End Sub

    Private Sub UActivityUIT_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

            ' The settings panel takes 65% of the right pane. A height of 401 gives 260.65, which
            ' is rounded to 261 when stored as an integer.
            pnlSettings.Height = (pnlRight.Height * 0.65)

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Public Sub SavePositioning()
        '   Called from frame on closing event.
        Try

            ' SetPositioning reads this value back when the control loads.
            MStart.Workspace.AppSettings.RightPaneWidth = pnlRight.Width
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Public Sub SetPositioning()
        Try
            pnlRight.Width = MStart.Workspace.AppSettings.RightPaneWidth
            pnlSettings.Height = (pnlRight.Height * 0.65)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            '   Always
        End Try
    End Sub

    Private Sub tbrSettings_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrSettings.ButtonClick
        Try
            ' Actions are tied to button positions, so reordering the toolbar buttons changes what
            ' each one does.
            Select Case tbrSettings.Buttons.IndexOf(e.Button)
                Case 0
                    PropertyGrid.CollapseAllGridItems()
                Case 1
                    PropertyGrid.ExpandAllGridItems()
            End Select

            Exit Try
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            ' Always
        End Try
    End Sub

    Private Sub tbrTextFiles_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrTextFiles.ButtonClick
        Dim newTextEditor As FTextEditor
        Try
            ' Buttons 0, 1 and 2 choose a folder, reload the current settings folder and open the
            ' text editor as a modal dialog.
            Select Case tbrTextFiles.Buttons.IndexOf(e.Button)
                Case 0
                    OpenFolder()
                Case 1
                    RefreshFiles()
                Case 2
                    '   Text Editor.
                    Try
                        FixFPUa()
                        newTextEditor = New FTextEditor
                        newTextEditor.ShowDialog()
                    Catch ex As Exception
                        MExceptionHandler.HandleException(Me.Name, ex)
                        Exit Try
                    Finally
                        Cursor.Current = Cursors.Default
                        ' The editor is disposed whether it was shown or its construction failed;
                        ' the Nothing check covers the case where it was never created.
                        If newTextEditor IsNot Nothing Then newTextEditor.Dispose()
                    End Try
            End Select
            Exit Try
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            ' Always
        End Try
    End Sub

#End Region

#Region "   Events"
    ''' <summary>
    ''' The event argument carries the full path built by SetTextFilePath, which is the only place
    ''' in this class that raises it.
    ''' </summary>
    Public Event LoadActivityText(ByVal sender As Object, ByVal e As LoadActivityTextEventArgs)
#End Region
End Class
