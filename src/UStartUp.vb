''' <summary>
''' A start-up page control whose links and thumbnails lead to three kinds of action: raising
''' WorksheetWizard for the host application, opening web pages through Process.Start, and showing
''' FDiagram as a modal dialog. On load it sets the text panel's font and places the watermark
''' image, and it repeats that placement each time pnlBorder resizes. Every handler that raises the
''' event or starts a process passes exceptions to MExceptionHandler.HandleException along with this
''' control's name.
''' </summary>
Public Class UStartUp

    'Allow calling application to fire event subscribers' code
    Public Sub FireWorksheetWizard()
        ' Sends Me as the sender and an empty EventArgs. When no handler is attached, RaiseEvent
        ' does nothing. The wizard link, the wizard picture and any outside caller all go through
        ' this one method.
        RaiseEvent WorksheetWizard(Me, New EventArgs())
    End Sub


#Region " Form Events "
    Private Sub UStartUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.pnlText.Font = MUtilities.GetSafeFont("Verdana", 8, FontStyle.Regular)

            ' Runs at load so the watermark already fits the starting size, rather than only after
            ' the first resize.
            ResizePage()
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
        End Try
    End Sub

    Private Sub ResizePage()
        Try
            ' On a screen with a working area 800 pixels wide or less, the watermark is hidden.
            ' This code never sets Visible back to True, so it stays hidden.
            If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width <= 800 Then
                Me.picWatermark.Visible = False
            Else
                ' The watermark is right-aligned, but its left edge never goes below 460. For
                ' example, a 900-wide panel with a 300-wide image gives 600, so Left is 600. A
                ' 700-wide panel gives 400, so Left is clamped to 460 and the image runs past the
                ' panel's right edge.
                If Me.pnlBorder.Width - Me.picWatermark.Width < 460 Then
                    Me.picWatermark.Left = 460
                Else
                    Me.picWatermark.Left = Me.pnlBorder.Width - Me.picWatermark.Width
                End If
            End If
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Re-runs the placement on every size change of the border panel.
    ''' </summary>
    Private Sub pnlBorder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBorder.Resize
        ResizePage()
    End Sub

    Private Sub lnkWizard_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWizard.LinkClicked
        Try
            FireWorksheetWizard()
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    Private Sub picWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWizard.Click
        Try
            FireWorksheetWizard()
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' The Handles clause ties this method to lnkWebsite despite its name. Passing a URL string to
    ''' Process.Start opens it with the system's default handler, and a failure there is reported
    ''' through the exception handler.
    ''' </summary>
    Private Sub lnkZallaLor_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWebsite.LinkClicked
        Try
            'open website
            Dim url As String = "http://www.maplegrove.example"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    Private Sub lnkForums_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkForums.LinkClicked
        Try
            'open forums preview
            Dim url As String = "http://www.maplegrove.example/forums"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same page as the website link.
    ''' </summary>
    Private Sub picThumbnailWebsite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picThumbnailWebsite.Click
        Try
            'open website
            Dim url As String = "http://www.maplegrove.example"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same page as the forums link.
    ''' </summary>
    Private Sub picThumbnailForums_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picThumbnailForums.Click
        Try
            'open forums preview
            Dim url As String = "http://www.maplegrove.example/forums"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    Private Sub lnkLeastYouNeedToKnow_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLeastYouNeedToKnow.LinkClicked
        ' Using disposes the dialog once ShowDialog returns. Exceptions from creating or showing
        ' it are not caught in this method.
        Using form As FDiagram = New FDiagram
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Same action as the diagram link.
    ''' </summary>
    Private Sub picThumbnailDiagram_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picThumbnailDiagram.Click
        Using form As FDiagram = New FDiagram
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Each tutorial has a thumbnail and a link that open the same page, so the two hard-coded URLs
    ''' must be edited together.
    ''' </summary>
    Private Sub picThumbnailTutorial1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picThumbnailTutorial1.Click
        Try
            'open tutorial page link
            Dim url As String = "http://www.maplegrove.example/products/tutorials/vocabulary/Creating_Your_First_Worksheet.htm"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    Private Sub picThumbnailTutorial2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picThumbnailTutorial2.Click
        Try
            'open tutorial page link
            Dim url As String = "http://www.maplegrove.example/products/tutorials/vocabulary/Word_List_Tutorial.htm"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Same page as the first tutorial thumbnail.
    ''' </summary>
    Private Sub lnkTutorial1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTutorial1.LinkClicked
        Try
            'open tutorial page link
            Dim url As String = "http://www.maplegrove.example/products/tutorials/vocabulary/Creating_Your_First_Worksheet.htm"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub

    ''' <summary>
    ''' Same page as the second tutorial thumbnail.
    ''' </summary>
    Private Sub lnkTutorial2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTutorial2.LinkClicked
        Try
            'open tutorial page link
            Dim url As String = "http://www.maplegrove.example/products/tutorials/vocabulary/Word_List_Tutorial.htm"
            Process.Start(url)
        Catch exp As System.Exception
            MExceptionHandler.HandleException(Me.Name, exp)
        End Try
    End Sub
#End Region

End Class
