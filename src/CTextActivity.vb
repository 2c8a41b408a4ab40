' Runs a plain-text worksheet activity on top of CActivity. When a file is chosen, the
' UActivityUIT control raises LoadActivityText, and LoadTextFile reads the whole file into
' TextBlock and calls the inherited Generate. DrawPage makes a bitmap sized from the page bounds
' and zoom and draws the current page into it. ReDrawPage repaints through the same PageGraphics,
' so it must follow DrawPage. Routine errors go to MExceptionHandler under this module name.
Imports System.Drawing.Imaging

Public Class CTextActivity
    Inherits CActivity

#Region "Class Data"
    Private m_strModuleName As String = "CTextActivity"


    Public Display As New UActivityUIT
    ''' <summary>
    ''' Holds the loaded file's whole text as one block; LoadTextFile empties it before each load.
    ''' </summary>
    Public TextBlock As New CLabel

    Public TextCollectionFilePath As String = String.Empty

#End Region

#Region "Class Properties"
#End Region

#Region "Class Constructors"

    Public Sub New()
        MyBase.New()
        Display.Dock = DockStyle.Fill
        ' Choosing a file in the display is what triggers loading and generation.
        AddHandler Display.LoadActivityText, AddressOf LoadTextFile
    End Sub

#End Region

#Region "Class Events"
#End Region

#Region "Class Methods And Functions"

    Public Overrides Sub GenerateNew()


    End Sub 'GenerateNew

    Public Overrides Function GetDisplay() As System.Windows.Forms.UserControl

        Return Display

    End Function

    Public Overrides Function GetPropertyGrid() As System.Windows.Forms.PropertyGrid

        Return Display.PropertyGrid

    End Function

    Public Overrides Sub RefreshPropertyGrid()
        Try
            Display.PropertyGrid.Refresh()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


    Public Overrides Sub RefreshDataFiles()
        Try
            Call Display.RefreshFiles()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 unless overridden; IsRandomized below returns False the same way.
    ''' </summary>
    Public Overridable Function GetMaximumWords() As Integer

    End Function

    Public Overridable Function IsRandomized() As Boolean

    End Function

    ''' <summary>
    ''' Nothing is shown if the text folder setting points at a missing directory.
    ''' </summary>
    Public Sub ShowTextFileDisplay()
        Try
            If System.IO.Directory.Exists(MStart.Workspace.AppSettings.TextFilesFolder) Then
                Call Display.ShowFiles(MStart.Workspace.AppSettings.TextFilesFolder)
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub LoadTextFile(ByVal sender As Object, ByVal e As LoadActivityTextEventArgs)
        Try
            ' Cleared first, so a file that fails to open leaves the block empty rather than
            ' holding the previous text.
            TextBlock.Text = String.Empty
            Dim srmReader As System.IO.StreamReader
            Try
                ' Uses Encoding.Default unless a byte order mark at the start of the file selects
                ' a Unicode encoding instead.
                srmReader = New System.IO.StreamReader(e.FilePath, System.Text.Encoding.Default, True)
            Catch ex As Exception
                ' On an open failure the user sees a warning, Generate is not called and
                ' MExceptionHandler is not involved.
                MessageBox.Show("File cannot be opened. It may be open in another application.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Dim strVocabularyWords As String = srmReader.ReadToEnd()
            ' Line ends become CR LF, where the text worksheets break their lines, so a text with LF
            ' alone (as Mono's text boxes save it) lays out the same.
            TextBlock.Text = System.Text.RegularExpressions.Regex.Replace(strVocabularyWords, "\r?\n", vbCrLf)
            srmReader.Close()
            ' Generate works from the normalized text, after the reader is closed.
            Call Generate()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shadows hides the base routine: only calls through a CTextActivity reference clear TextBlock
    ''' and dispose Display before the base cleanup.
    ''' </summary>
    Public Shadows Sub CloseActivity()
        Try
            TextBlock = Nothing
            Display.Dispose()
            Display = Nothing
            MyBase.CloseActivity()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Overrides Sub DrawPage()
        Try

            Call MUtilities.CatchFontError()
            ' Widths or heights under 200 count as unset, giving an 850 by 1100 page.
            If DocumentProperties.BoundsWidth < 200 Then
                DocumentProperties.BoundsWidth = 850
            End If
            If DocumentProperties.BoundsHeight < 200 Then
                DocumentProperties.BoundsHeight = 1100
            End If
            ' A zoom under 0.3 becomes 0.5, so default bounds give a 425 by 550 picture.
            If Zoom < 0.3 Then Zoom = 0.5
            Display.picPage.Width = DocumentProperties.BoundsWidth * Zoom
            Display.picPage.Height = DocumentProperties.BoundsHeight * Zoom
            ' The new bitmap is assigned before the old Graphics and image are disposed, so the
            ' picture box always holds a live image.
            Dim imgOld As Image = Display.picPage.Image
            Display.picPage.Image = New Bitmap(Display.picPage.Width, Display.picPage.Height, PixelFormat.Format24bppRgb)
            If PageGraphics IsNot Nothing Then PageGraphics.Dispose()
            If imgOld IsNot Nothing Then imgOld.Dispose()
            PageGraphics = Graphics.FromImage(Display.picPage.Image)
            ' Keeps CurrentPage within the page list, e.g. 4 with 2 pages becomes 1.
            If CurrentPage > Pages.Count - 1 Then CurrentPage = Pages.Count - 1
            Call PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Zoom, True)
            Display.picPage.Visible = True
            Display.picPage.Refresh()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reuses the bitmap and PageGraphics from the last DrawPage without resizing, so bounds or
    ''' zoom changes need DrawPage instead.
    ''' </summary>
    Public Overrides Sub ReDrawPage()

        Try
            If CurrentPage > Pages.Count - 1 Then CurrentPage = Pages.Count - 1
            Call PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Zoom, True)
            Display.picPage.Refresh()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub


#End Region

End Class
