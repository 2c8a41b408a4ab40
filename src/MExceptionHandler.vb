Option Strict Off

''' <summary>
''' The program's one "report, don't rethrow" handler, called from Catch blocks everywhere,
''' including paint handlers.
''' </summary>
Public Module MExceptionHandler

    ''' <summary>
    ''' Set while a report is on screen. A paint handler that fails again while the message box
    ''' repaints the window behind it would otherwise open box after box.
    ''' </summary>
    Private m_blnReporting As Boolean = False

    ''' <summary>
    ''' Tells the user which module failed and why. The report always goes to the trace output;
    ''' it is shown in a message box while the program has a window or message loop, and written to
    ''' the error output otherwise (e.g. when no user interface runs at all). Reports raised while
    ''' one is on screen go to the trace only. Nothing is ever thrown from here.
    ''' </summary>
    Public Sub HandleException(ByVal strModuleName As String, ByVal ex As Exception)
        Try
            Dim strMessage As String = "An error occurred in " & strModuleName & "." & vbCrLf & vbCrLf
            If ex Is Nothing Then
                strMessage &= "No details are available."
            Else
                strMessage &= ex.Message
            End If
            Trace.WriteLine(strModuleName & ": " & If(ex Is Nothing, "(no exception)", ex.ToString))

            If m_blnReporting Then Exit Sub
            If Not (Application.MessageLoop OrElse Application.OpenForms.Count > 0) Then
                Console.Error.WriteLine(strMessage)
                Exit Sub
            End If

            Dim strCaption As String = "Error"
            If MStart.Workspace IsNot Nothing AndAlso Not String.IsNullOrEmpty(MStart.Workspace.ApplicationName) Then
                strCaption = MStart.Workspace.ApplicationName
            End If
            m_blnReporting = True
            Try
                MessageBox.Show(strMessage, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                m_blnReporting = False
            End Try
        Catch
            ' Reporting must never fail the caller.
        End Try
    End Sub

End Module
