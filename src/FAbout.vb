''' <summary>
''' Fills the About box's version label when the form loads, adding an evaluation prefix when the
''' global Eval flag is set.
''' </summary>
Public Class FAbout

    Private Sub FAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            lblCopyright.Font = MUtilities.GetSafeFont("Tahoma", 7, FontStyle.Regular)
            lblVersion.Font = MUtilities.GetSafeFont("Tahoma", 8, FontStyle.Regular)

            'Extract version information from the AssemblyInfo
            Dim objVer As System.Version
            objVer = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version()

            If MGlobalVariables.[Global].Eval Then
                lblVersion.Text = "Evaluation Version " & " " & objVer.Major & "." & objVer.Minor & "." & objVer.Build
            Else
                lblVersion.Text = "Version " & " " & objVer.Major & "." & objVer.Minor & "." & objVer.Build
            End If

            objVer = Nothing

        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try

    End Sub

End Class
