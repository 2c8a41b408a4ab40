Imports System.IO

''' <summary>
''' Preferences dialog. Values are read from Workspace.AppSettings on load and written back only by
''' OK, except for the pop tip reset.
''' </summary>
Public Class FOptions

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ' blocks click events for startup settings.
    Private mblnBlockClickEvents As Boolean

    Private WithEvents helpLabel As New System.Windows.Forms.Label()

    Private Sub FOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Set before the combos are filled so that assigning their Text below does not run the
            ' SelectedIndexChanged handlers and replace the stored alphabet or script with a
            ' preset string.
            mblnBlockClickEvents = True
            '----
            'Load combo with names of alphabets.
            cboAlphabet.Items.Add("English")
            cboAlphabet.Items.Add("French")
            cboAlphabet.Items.Add("Spanish")
            cboAlphabet.Items.Add("German")
            cboAlphabet.Items.Add("Italian")
            cboAlphabet.Items.Add("Danish")
            cboAlphabet.Items.Add("Swedish")
            cboAlphabet.Items.Add("Portuguese")
            cboAlphabet.Items.Add("Dutch")
            cboAlphabet.Items.Add("Finnish")
            cboAlphabet.Items.Add("Custom")
            'Default to current setting.
            cboAlphabet.Text = Workspace.AppSettings.AlphabetName
            txtAlphabet.Text = Workspace.AppSettings.Alphabet
            'Load combo with names of scripts.
            cboScript.Items.Add("English")
            cboScript.Items.Add("French")
            cboScript.Items.Add("Spanish")
            cboScript.Items.Add("German")
            cboScript.Items.Add("Italian")
            cboScript.Items.Add("Danish")
            cboScript.Items.Add("Swedish")
            cboScript.Items.Add("Portuguese")
            cboScript.Items.Add("Dutch")
            cboScript.Items.Add("Finnish")
            cboScript.Items.Add("Custom")
            'Default to current setting.
            cboScript.Text = Workspace.AppSettings.LangScriptName
            txtScript.Text = Workspace.AppSettings.LangScript
            '-----
            chkStartPage.Checked = Workspace.AppSettings.StartPage
            mblnBlockClickEvents = False
        Catch
            Dim myException As Exception = Err.GetException
            MExceptionHandler.HandleException(Me.Name, myException)
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'catch any errors that may have occured.
        Try
            Workspace.Cursor = Cursors.WaitCursor
            '-----
            'Alphabet
            If txtAlphabet.Text.Trim <> String.Empty Then
                ' Trim is used only for the empty test. The stored text keeps any surrounding
                ' spaces, e.g. " abc " is saved as " abc ".
                Workspace.AppSettings.Alphabet = txtAlphabet.Text.ToLower
                Workspace.AppSettings.AlphabetName = cboAlphabet.Text
            Else
                MessageBox.Show("Alphabet cannot be empty.", Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Exit Sub keeps the dialog open. The Finally block still restores the cursor.
                Exit Sub
            End If
            'Language Script
            If txtScript.Text.Trim <> String.Empty Then
                Workspace.AppSettings.LangScript = txtScript.Text.ToLower
                Workspace.AppSettings.LangScriptName = cboScript.Text
            Else
                MessageBox.Show("Script cannot be empty.", Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            'Only save custom alphabets if alphabet combo is set to custom.
            If cboAlphabet.Text = "Custom" Then
                'Save the custom alphabet
                Workspace.AppSettings.CustomAlphabet = txtAlphabet.Text.ToLower
            End If
            ' CustomScript changes only while Custom is selected, so picking a preset keeps the
            ' last custom script for a later switch back.
            If cboScript.Text = "Custom" Then
                'Save the custom script
                Workspace.AppSettings.CustomScript = txtScript.Text.ToLower
            End If
            '-----

            'Page Start
            Workspace.AppSettings.StartPage = chkStartPage.Checked

            'If user has selected Reset All then delete all xml settings files.
            'All reset paths
            Dim resetPath As String = String.Empty
            Dim bolResetList As Boolean = False

            'Application Settings
            If chkApplicationSettings.Checked Then
                ' The same resetPath is reused for globalformatting.xml further down.
                resetPath = (Workspace.ApplicationDataFolder & "\appsettings.xml")
                'Does file exist?
                If File.Exists(resetPath) Then
                    'Delete it.
                    File.Delete(resetPath)
                End If
                ' Set whether or not the file existed.
                MGlobalVariables.Global.BlockAppSettingsSave = True
            End If

            ' Window settings
            If chkWorksheetSettings.Checked Then

                Dim infoReader As System.IO.DirectoryInfo
                Dim resetFiles() As System.IO.FileInfo

                ' Directory Info name
                infoReader = New System.IO.DirectoryInfo(Workspace.ApplicationDataFolder)
                Try

                    ' Get the file array.
                    resetFiles = infoReader.GetFiles
                Catch ex As Exception

                    ' If the folder cannot be listed, the error is reported and the global formatting
                    ' reset and Close are skipped. The earlier settings are already stored.
                    MExceptionHandler.HandleException(Me.Name, ex)
                    Exit Sub
                End Try
                Dim resetFile As System.IO.FileInfo
                ' One failed delete ends the loop and leaves the remaining files in place, but
                ' BlockWorksheetSettingsSave is still set.
                Try

                    For Each resetFile In resetFiles
                        'If extension is xml and not appsettings then delete it.
                        If (resetFile.Extension = ".xml") And _
                        (resetFile.Name <> "appsettings.xml") And _
                        (resetFile.Name <> "globalformatting.xml") Then
                            resetFile.Delete()
                        End If
                    Next resetFile
                Catch ex As Exception
                    MExceptionHandler.HandleException(Me.Name, ex)
                End Try
                MGlobalVariables.Global.BlockWorksheetSettingsSave = True
            End If


            'Global settings
            If chkGlobalSettings.Checked Then
                'Delete the global appliaction settings.
                resetPath = (Workspace.ApplicationDataFolder & "\globalformatting.xml")
                'Does file exist?
                If File.Exists(resetPath) Then
                    'Delete it.
                    File.Delete(resetPath)
                End If
            End If
            ' Reached only when both text boxes are non-empty and no exception was thrown.
            Me.Close()
        Catch
            Dim myException As Exception = Err.GetException
            MExceptionHandler.HandleException(Me.Name, myException)
        Finally
            ' Also runs when a validation check leaves through Exit Sub.
            Workspace.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without writing the alphabet, script, start page or reset choices.
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'catch any errors that may have occured.
        Try
            ' The help path is joined to StartupPath with no separator, so HelpFile has to begin
            ' with a backslash.
            Help.ShowHelp(Me, (Application.StartupPath & Workspace.HelpFile), HelpNavigator.Topic, "/Options.htm")
        Catch
            Dim myException As Exception = Err.GetException
            MExceptionHandler.HandleException(Me.Name, myException)
        End Try

    End Sub

    ''' <summary>
    ''' Fills txtAlphabet with the plain letter set for the chosen language. A name with no Case
    ''' leaves the text box unchanged.
    ''' </summary>
    Private Sub cboAlphabet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAlphabet.SelectedIndexChanged
        'catch any errors that may have occured.
        Try

            'Exit if we are blocking clicks.
            If mblnBlockClickEvents = True Then Exit Sub

            ' Load alphabet txt box depending on alphabet selected.
            '------
            Select Case cboAlphabet.Text
                'English alphabet.
                Case "English"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyz"
                    'French alphabet.
                Case "French"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyz"
                    'Spanish alphabet.
                Case "Spanish"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnñopqrstuvwxyz"
                    'German alphabet.
                Case "German"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyz"
                    'Italian alphabet.
                Case "Italian"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghilmnopqrstuvz"
                    'Danish alphabet.
                Case "Danish"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyzæøå"
                    'Swedish alphabet.
                Case "Swedish"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyzåäö"
                    'Portuguese alphabet.
                Case "Portuguese"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijlmnopqrstuvxz"
                    'Dutch alphabet.
                Case "Dutch"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyz"
                    'Finnish alphabet.
                Case "Finnish"
                    'Set current alphabet.
                    txtAlphabet.Text = "abcdefghijklmnopqrstuvwxyzåäö"
                ' Restores the last custom alphabet saved with OK, not the text currently in the
                ' box.
                Case "Custom"
                    'Set text box to previous custom setting.
                    txtAlphabet.Text = Workspace.AppSettings.CustomAlphabet
            End Select
            '------

        Catch
            Dim myException As Exception = Err.GetException
            MExceptionHandler.HandleException(Me.Name, myException)
        End Try

    End Sub

    ''' <summary>
    ''' Same language names as the alphabet combo, but these strings also include accented letters.
    ''' For Danish, Swedish and Finnish they equal the alphabet strings.
    ''' </summary>
    Private Sub cboScript_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScript.SelectedIndexChanged
        'catch any errors that may have occured.
        Try

            'Exit if we are blocking clicks.
            If mblnBlockClickEvents = True Then Exit Sub
            '------
            Select Case cboScript.Text
                'English alphabet.
                Case "English"
                    'Set current alphabet.
                    txtScript.Text = "abcdefghijklmnopqrstuvwxyz"
                    'French alphabet.
                Case "French"
                    'Set current alphabet.
                    txtScript.Text = "aàâbcçdeéêëèfghïiîjklmnoôœpqrstuùûvwxyz"
                    'Spanish alphabet.
                Case "Spanish"
                    'Set current alphabet.
                    txtScript.Text = "aábcdeéfghiíjklmnñoópqrstuúüvwxyz"
                    'German alphabet.
                Case "German"
                    'Set current alphabet.
                    txtScript.Text = "abcdefghijklmnopqrstuvwxyzäöüß"
                    'Italian alphabet.
                Case "Italian"
                    'Set current alphabet.
                    txtScript.Text = "aàbcdeèéfghiìîíjklmnoòópqrstuùúvwxyz"
                    'Danish alphabet.
                Case "Danish"
                    'Set current alphabet.
                    txtScript.Text = "abcdefghijklmnopqrstuvwxyzæøå"
                    'Swedish alphabet.
                Case "Swedish"
                    'Set current alphabet.
                    txtScript.Text = "abcdefghijklmnopqrstuvwxyzåäö"
                    'Portuguese alphabet.
                Case "Portuguese"
                    'Set current alphabet.
                    txtScript.Text = "aàáâãbcçdeéêfghiíjklmnoòóôõpqrstuúûüvwxyz"
                    'Dutch alphabet.
                Case "Dutch"
                    'Set current alphabet.
                    txtScript.Text = "aàáäâbcdeéêëèfghiìîíïjklmnoòóôöpqrstuùúüûvwxyz"
                    'Finnish alphabet.
                Case "Finnish"
                    'Set current alphabet.
                    txtScript.Text = "abcdefghijklmnopqrstuvwxyzåäö"
                Case "Custom"
                    'Set text box to previous custom setting.
                    txtScript.Text = Workspace.AppSettings.CustomScript
            End Select
            '------

        Catch
            Dim myException As Exception = Err.GetException
            MExceptionHandler.HandleException(Me.Name, myException)
        End Try

    End Sub

    Private Sub btnTipsReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTipsReset.Click

        Try
            ' These flags are written to AppSettings as soon as the button is clicked. Pressing
            ' Cancel afterwards does not undo them.
            Workspace.AppSettings.PopTips.PopTip1 = True
            Workspace.AppSettings.PopTips.PopTip2 = True
            Workspace.AppSettings.PopTips.PopTip3 = True
            Workspace.AppSettings.PopTips.PopTip4 = True
        Catch ex As Exception
            Dim myException As Exception = Err.GetException
            MExceptionHandler.HandleException(Me.Name, myException)
        End Try
    End Sub
End Class
