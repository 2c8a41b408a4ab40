Option Strict Off

''' <summary>
''' Program start, and the references to the main window and the splash window that the rest of
''' the program reaches as Workspace / MStart.Workspace and MStart.Splash.
''' </summary>
Public Module MStart

    Private m_strModuleName As String = "MStart"

    ''' <summary>
    ''' Shown from the start until FWorkspace.LoadRoutines has finished.
    ''' </summary>
    Public Splash As System.Windows.Forms.Form
    ''' <summary>
    ''' The single main window.
    ''' </summary>
    Friend Workspace As FWorkspace

    ''' <summary>
    ''' This is an evaluation build: FEvaluation shows the day of the evaluation first. Continue
    ''' (OK) goes on with the days left it worked out; Exit, closing the window, or an expired
    ''' evaluation (Continue disabled) ends the program. The first command-line argument is a
    ''' worksheet to open once the main window has loaded.
    ''' </summary>
    <STAThread()> Public Sub Main()
        Try
            Application.EnableVisualStyles()

            [Global].Eval = True
            Using frmEvaluation As New FEvaluation
                If frmEvaluation.ShowDialog() <> DialogResult.OK OrElse Not frmEvaluation.btnContinue.Enabled Then
                    Exit Sub
                End If
                [Global].TrialDaysLeft = frmEvaluation.TrialDaysLeft
            End Using

            Dim strArguments() As String = Environment.GetCommandLineArgs
            If strArguments.Length > 1 Then
                [Global].OpenWithFilePath = strArguments(1)
            End If

            Splash = New FSplash
            Splash.Show()
            Splash.Refresh()

            Workspace = New FWorkspace
            Application.Run(Workspace)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Module
