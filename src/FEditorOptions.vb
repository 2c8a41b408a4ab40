''' <summary>
''' Options of the Word List Editor: the delimiter for importing delimited text and the shortest
''' word the Magic Text Distiller keeps. The settings change only on OK. (The auto spell checker
''' and auto dictionary switches are the editor's own toolbar buttons, which it saves on closing.)
''' </summary>
Public Class FEditorOptions

    ''' <summary>
    ''' The delimiter list shows a tab as this word, since a tab character cannot be seen.
    ''' </summary>
    Private Const TabName As String = "Tab"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FEditorOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            With MStart.Workspace.AppSettings
                cboDelimiter.Text = If(.Delimiter = vbTab, TabName, .Delimiter)
                updnMinChars.Value = Math.Max(updnMinChars.Minimum, Math.Min(updnMinChars.Maximum, .MagicDistillerMinChars))
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty delimiter would split nothing, so it leaves the stored one as it was.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            With MStart.Workspace.AppSettings
                If cboDelimiter.Text = TabName Then
                    .Delimiter = vbTab
                ElseIf cboDelimiter.Text <> String.Empty Then
                    .Delimiter = cboDelimiter.Text
                End If
                .MagicDistillerMinChars = CInt(updnMinChars.Value)
            End With
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

End Class
