' Runs a sentence-based worksheet activity on top of CActivity. The UActivityUIS control raises
' LoadActivitySentences when a file is picked. LoadSentenceCollection then reads that XML into
' SentenceCollection and calls the inherited Generate. DrawPage builds a fresh bitmap sized from
' the page bounds and zoom and draws the current page into it. ReDrawPage repaints into that same
' bitmap through the shared PageGraphics, so DrawPage has to run before it. Errors in the public
' routines go to MExceptionHandler under this module name rather than propagating.
Imports System.Drawing.Imaging

Public Class CSentenceActivity
    Inherits CActivity

#Region "Class Data"
    Private m_strModuleName As String = "CSentenceActivity"
    ''' <summary>
    ''' Docked to fill in the constructor and handed out by GetDisplay; CloseActivity disposes it
    ''' and sets it to Nothing, after which the display members here fail.
    ''' </summary>
    Public Display As New UActivityUIS
    Public SentenceCollection As New CSentenceCollection()
    Public SentenceCollectionFilePath As String = String.Empty
    ''' <summary>
    ''' Source for LoadActiveSentences, whose texts are copied into SentenceCollection.
    ''' </summary>
    Public ActiveSentences As New CSentenceCollection
#End Region

#Region "Class Properties"
#End Region

#Region "Class Constructors"

    Public Sub New()
        MyBase.New()
        Display.Dock = DockStyle.Fill
        ' Because of this wiring, choosing a file in the display is what starts loading and
        ' generation.
        AddHandler Display.LoadActivitySentences, AddressOf LoadSentenceCollection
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
    ''' With no body it returns 0 unless a derived class overrides it; IsRandomized below returns
    ''' False the same way.
    ''' </summary>
    Public Overridable Function GetMaximumWords() As Integer

    End Function

    Public Overridable Function IsRandomized() As Boolean

    End Function


    ''' <summary>
    ''' When the configured sentence folder is missing, nothing is shown and no error is raised.
    ''' </summary>
    Public Sub ShowSentenceCollectionDisplay()
        Try
            If System.IO.Directory.Exists(MStart.Workspace.AppSettings.SentenceCollectionsFolder) Then
                Call Display.ShowFiles(MStart.Workspace.AppSettings.SentenceCollectionsFolder)
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub LoadSentenceCollection(ByVal sender As Object, ByVal e As LoadActivitySentencesEventArgs)
        Try
            Dim intSentenceNumber As New Integer
            intSentenceNumber = 0
            MStart.Workspace.Cursor() = Cursors.WaitCursor
            Cursor.Show()
            Dim oDs As New DataSet
            Try
                ' If the file cannot be read as XML, the cursor is reset and the routine leaves
                ' before SentenceCollection is cleared, so the previous sentences stay.
                oDs.ReadXml(e.FilePath)
            Catch ex As Exception
                MStart.Workspace.Cursor() = Cursors.Default
                Call MExceptionHandler.HandleException(m_strModuleName, ex)
                Exit Sub
            End Try
            ' Only the first table is used, and from each row only its first column becomes
            ' sentence text.
            Dim oDt As DataTable = oDs.Tables(0)
            Call SentenceCollection.Clear()
            Dim oDr As DataRow
            For Each oDr In oDt.Rows
                Dim oSentence As New CSentence()
                oSentence.Text = oDr(0).ToString
                ' Numbers are zero-based in row order: the third row gets 2.
                oSentence.Number = intSentenceNumber
                Call SentenceCollection.Add(oSentence)
                intSentenceNumber = intSentenceNumber + 1
            Next
            ' Generate runs only after the whole collection has been rebuilt.
            Call Generate()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        Finally
            ' Runs on every exit, including the early Exit Sub above, so the wait cursor does not
            ' stay.
            MStart.Workspace.Cursor() = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Appends copies of each active sentence's text without clearing SentenceCollection or setting
    ''' Number, so calling it twice adds the entries twice.
    ''' </summary>
    Public Sub LoadActiveSentences()
        Try
            Dim intSentenceNumber As Integer
            intSentenceNumber = 1
            If ActiveSentences.Count > 0 Then
                For intSentenceNumber = 0 To ActiveSentences.Count - 1
                    Dim objSentence As New CSentence()
                    objSentence.Text = ActiveSentences(intSentenceNumber).Text
                    Call SentenceCollection.Add(objSentence)
                Next
            End If
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Declared Shadows, so it runs only when called through a CSentenceActivity-typed reference;
    ''' through a CActivity reference the base routine runs and this cleanup is skipped.
    ''' </summary>
    Public Shadows Sub CloseActivity()
        Try
            SentenceCollection = Nothing
            SentenceCollectionFilePath = Nothing
            ActiveSentences = Nothing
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
            ' Bounds under 200 are treated as unset and replaced by an 850 by 1100 page.
            If DocumentProperties.BoundsWidth < 200 Then
                DocumentProperties.BoundsWidth = 850
            End If
            If DocumentProperties.BoundsHeight < 200 Then
                DocumentProperties.BoundsHeight = 1100
            End If
            ' A zoom below 0.3 falls back to 0.5, so default bounds give a 425 by 550 picture.
            If Zoom < 0.3 Then Zoom = 0.5
            Display.picPage.Width = DocumentProperties.BoundsWidth * Zoom
            Display.picPage.Height = DocumentProperties.BoundsHeight * Zoom
            ' The old image is kept until the new bitmap is assigned, so the picture box never
            ' points at a disposed image; the old Graphics is disposed first since it draws on
            ' that image.
            Dim oOldImage As Image = Display.picPage.Image
            If PageGraphics IsNot Nothing Then PageGraphics.Dispose()
            Display.picPage.Image = New Bitmap(Display.picPage.Width, Display.picPage.Height, PixelFormat.Format24bppRgb)
            If oOldImage IsNot Nothing Then oOldImage.Dispose()
            PageGraphics = Graphics.FromImage(Display.picPage.Image)
            ' Pulls CurrentPage back into range after the page count shrinks, e.g. 5 with 3 pages
            ' becomes 2.
            If CurrentPage > Pages.Count - 1 Then CurrentPage = Pages.Count - 1
            Call PageDraw(Pages(CurrentPage), PageGraphics, 0, 0, Zoom, True)
            Display.picPage.Visible = True
            Display.picPage.Refresh()
        Catch ex As Exception
            Call MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Draws into the existing bitmap through PageGraphics without resizing, so it relies on
    ''' DrawPage having run and needs DrawPage again after a zoom or bounds change.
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
