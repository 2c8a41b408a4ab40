' Shows this form, steps its progress bar from 1 to 10 with a pause before each step, then closes
' the form, passing any exception to the shared handler.
Imports System.Windows.Forms
Imports System

Public Class FProgressBar

    Public Sub RunProgressBar()
        Try

            Me.Show()
            Me.Refresh()

            ProgressBar.Visible = True
            ' Value must stay between Minimum and Maximum or the ProgressBar throws, so it starts
            ' at 1, not 0.
            ProgressBar.Minimum = 1
            ProgressBar.Maximum = 10
            ProgressBar.Value = 1

            Dim i% = 1
            While i <= 10
                MUtilities.Pause(200)
                ProgressBar.Value = i
                ProgressBar.Refresh()
                i += 1
            End While

            Me.Close()

        Catch ex As Exception
            MExceptionHandler.HandleException(Name, ex)
        End Try
    End Sub

End Class
