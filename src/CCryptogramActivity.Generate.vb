' Drives the activity's life cycle: starting a new, opened or wizard-created activity, and
' rebuilding its pages. The Initiate variants load settings from XML through LoadActivitySettings
' and prepare the display. Generate creates a fresh random decoder, while GenerateFromFile reuses
' the saved one; both then run decoder, EncodeText, ActivityLayout, DrawPage and BadWordCheck in
' that order, because each step reads what the one before produced. Refresh only lays out and
' draws again. Each long routine drives the workspace progress bar and resets it and the cursor in
' Finally, even after an error.
Partial Public Class CCryptogramActivity
    Inherits CTextActivity


    Public Overrides Sub Initiate()
        Try
            ' The defaults file sits in the application data folder and is named from the
            ' lowercased activity name, such as "cryptogram.xml".
            Dim strFilePath As String = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"

            ' ActivityCount is shared and raised by every constructor, so the second cryptogram
            ' created in a session is titled "Cryptogram 2".
            ActivityTitle = ActivityName & " " & ActivityCount

            If System.IO.File.Exists(strFilePath) Then
                ' True reads settings only; the saved text is skipped, and GetNewQuotation runs
                ' next to supply the text.
                LoadActivitySettings(strFilePath, True)
            End If

            GetNewQuotation()

            GetPrintSettings()
            ShowTextFileDisplay()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub Initiate(ByVal strFilePath As String)
        Try
            ActivityFilePath = strFilePath
            ActivityTitle = System.IO.Path.GetFileName(strFilePath)
            ' False also loads the saved text block. The title here is the file name rather than a
            ' counter.
            LoadActivitySettings(strFilePath, False)
            GetPrintSettings()
            ShowTextFileDisplay()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
        Try
            Dim strFilePath As String = String.Empty

            strFilePath = MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"

            If System.IO.File.Exists(strFilePath) Then
                ' Unlike Initiate, this passes False, so a text stored in the defaults file is
                ' read too; GetNewQuotation still runs afterwards.
                LoadActivitySettings(strFilePath, False)
            End If
            ActivityTitle = ActivityName & " " & ActivityCount

            ' LoadingProperties brackets the header title write, just as LoadActivitySettings
            ' brackets its property writes.
            LoadingProperties = True
            Headers.FirstPageHeader.Title.TitleText = struct.WorksheetTitle
            LoadingProperties = False

            GetNewQuotation()

            GetPrintSettings()
            ShowTextFileDisplay()

        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub SelectDataFile(ByVal name As String)
        Display.SelectDataFile(name)
    End Sub

    Public Overrides Sub GenerateNew()
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' Adds a page and draws it without building a decoder or encoding any text.
            AddNewPage()

            PropertyGridLayout(Display.PropertyGrid)

            Zoom = MStart.Workspace.AppSettings.Zoom

            DrawPage()

            MStart.Workspace.MenuUpdate()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Public Overrides Sub GenerateFromFile()
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 9
            MStart.Workspace.MyProgressBar.Value = 1
            Zoom = MStart.Workspace.AppSettings.Zoom

            IncrementProgressBar(1)

            PropertyGridLayout(Display.PropertyGrid)


            AddNewPage()
            IncrementProgressBar(1)
            ' With blank text, no decoder, encoding or layout is done; the bar reaches only 6
            ' before being set to 9 at the end.
            If Not TextBlock.Text.Trim = String.Empty Then

                ' LoadDecoder rebuilds MyDecoder from the saved DecoderKey and DecoderScript, so
                ' an opened activity keeps the same cipher.
                LoadDecoder()
                IncrementProgressBar(1)
                EncodeText()

                IncrementProgressBar(1)
                ActivityLayout()

                IncrementProgressBar(1)
            End If


            DrawPage()
            IncrementProgressBar(1)


            MStart.Workspace.MenuUpdate()

            IncrementProgressBar(1)

            ' Runs after drawing and the menu update, so any warning appears over the finished
            ' page.
            BadWordCheck()
            IncrementProgressBar(1)

            ' Eight increments take the bar from 1 to 9 when text is present. Setting 9 here
            ' covers skipped steps, and the short pause lets the full bar show before it clears.
            MStart.Workspace.MyProgressBar.Value = 9
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Public Overrides Sub Generate()
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 9
            MStart.Workspace.MyProgressBar.Value = 1


            ' Clearing the pages first means AddNewPage and ActivityLayout start again from page
            ' one.
            Pages.Clear()


            IncrementProgressBar(1)


            AddNewPage()
            IncrementProgressBar(1)
            If Not TextBlock.Text.Trim = String.Empty Then
                ' A new random mapping replaces the previous decoder on every Generate.
                CreateDecoder()
                IncrementProgressBar(1)
                EncodeText()

                IncrementProgressBar(1)
                ActivityLayout()

                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)


            MStart.Workspace.MenuUpdate()

            IncrementProgressBar(1)

            BadWordCheck()
            IncrementProgressBar(1)

            ' Generate and Refresh set the dirty flag; GenerateFromFile leaves it unchanged.
            ActivityIsDirty = True

            MStart.Workspace.MyProgressBar.Value = 9
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Public Overrides Sub Refresh()
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            MStart.Workspace.MyProgressBar.Minimum = 1
            MStart.Workspace.MyProgressBar.Maximum = 5
            MStart.Workspace.MyProgressBar.Value = 1


            ' Refresh leaves MyDecoder and the encoded text alone; it only lays out and draws
            ' again after SetupDocument.
            SetupDocument()
            IncrementProgressBar(1)

            If Not TextBlock.Text.Trim = String.Empty Then
                ActivityLayout()
                IncrementProgressBar(1)
            End If

            DrawPage()
            IncrementProgressBar(1)


            MStart.Workspace.MenuUpdate()
            IncrementProgressBar(1)

            ActivityIsDirty = True

            ' Four increments move the bar from 1 to 5, which is its maximum here.
            MStart.Workspace.MyProgressBar.Value = 5
            MStart.Workspace.Update()
            MUtilities.Pause(200)
            MStart.Workspace.MyProgressBar.Value = 0
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            MStart.Workspace.MyProgressBar.Value = 0
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub IncrementProgressBar(ByVal intIncrement As Integer)
        Try
            ' A WinForms ProgressBar throws when Value goes past Maximum. That exception lands in
            ' the handler here, so callers must keep their increments within the maximum they set.
            MStart.Workspace.MyProgressBar.Value += intIncrement
            MStart.Workspace.Update()
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub
End Class
