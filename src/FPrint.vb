''' <summary>
''' Print-options dialog: Print and Cancel close it by setting DialogResult to OK or Cancel. The
''' collate check box swaps the preview picture by copying the image from picCollateImage or
''' picNotCollateImage. Checking regenerate disables collate. Every handler except the two buttons
''' passes exceptions to MExceptionHandler with the form name.
''' </summary>
Public Class FPrint

#Region " Variables etc. "

#End Region

#Region " Properties "

#End Region

#Region " Event Handlers "
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub chkCollate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCollate.CheckedChanged
        Try
            ' Only the fully Checked state shows the collated image; Unchecked and Indeterminate
            ' both show the uncollated one.
            If chkCollate.CheckState = CheckState.Checked Then
                picCollate.Image = picCollateImage.Image
            Else
                picCollate.Image = picNotCollateImage.Image
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub chkRegenerate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRegenerate.CheckedChanged
        Try
            ' Any state other than Checked enables collate again.
            If chkRegenerate.CheckState = CheckState.Checked Then
                chkCollate.Enabled = False 'disable collate because collation is not necessary when regenerating each copy
            Else
                chkCollate.Enabled = True
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The startup folder and HelpFile are joined with no separator added, and the help
            ' opens at the print topic.
            Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Print_Worksheet_and_Answer_Key.htm")
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' On a modal form, setting DialogResult closes the dialog.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub FPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            updnAnswerKeys.Font = MUtilities.GetSafeFont("Microsoft Sans Serif", 9.75, FontStyle.Regular)
            updnWorksheets.Font = MUtilities.GetSafeFont("Microsoft Sans Serif", 9.75, FontStyle.Regular)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

#End Region
End Class
