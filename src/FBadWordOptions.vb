''' <summary>
''' Keeps a bad-word list in a combo box and saves it to MStart.Workspace.AppSettings.BadWordList
''' only when OK is pressed. Load copies the stored words into the combo. Pressing Enter adds the
''' typed word after passing it through MUtilities.SimpleCrypt. Delete and Clear All change only the
''' combo's items, so Cancel leaves the stored list as it was. Errors in the handlers go to
''' MExceptionHandler under the form's name.
''' </summary>
Public Class FBadWordOptions

    Private lstBadWordsDecrypted As New System.Windows.Forms.ListBox
    ''' <summary>
    ''' Holds the one help balloon shown while the pointer is over lblHelpBalloon. A new balloon is
    ''' built only after the old one has been closed and disposed.
    ''' </summary>
    Private m_HelpBalloon As HelpBalloon

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cboBadWords_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboBadWords.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                ' Entries that are only whitespace are skipped, but the untrimmed text is what
                ' goes to SimpleCrypt. Duplicates are not checked, so the same word can be added
                ' twice.
                If cboBadWords.Text.Trim <> String.Empty Then
                    cboBadWords.Items.Add(MUtilities.SimpleCrypt(cboBadWords.Text))
                    cboBadWords.Text = String.Empty
                End If
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A simple combo shows its list all the time, so Windows gives it Enter, which KeyUp above
    ''' takes as "add the word". Mono passes Enter on to the OK button unless it is marked as input.
    ''' </summary>
    Private Sub cboBadWords_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles cboBadWords.PreviewKeyDown
        If e.KeyCode = Keys.Enter Then e.IsInputKey = True
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Dim i As Integer
            Dim NewWordItem As CWordItem
            ' The stored list is replaced in combo order, not merged, so words removed in the
            ' combo also leave the settings. Each item is copied as-is, already in the SimpleCrypt
            ' form it had when it was typed or loaded.
            MStart.Workspace.AppSettings.BadWordList.Clear()
            For i = 0 To cboBadWords.Items.Count - 1
                NewWordItem = New CWordItem
                NewWordItem.Word = CStr(cboBadWords.Items(i))
                MStart.Workspace.AppSettings.BadWordList.Add(NewWordItem)
            Next
            Me.Close()
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub FBadWordOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim NewWordItem As CWordItem
        Try
            For Each NewWordItem In MStart.Workspace.AppSettings.BadWordList
                ' Stored words are not passed through SimpleCrypt again, so they match the form of
                ' newly typed words. Blank entries are dropped here, so they also disappear from
                ' the settings on the next OK.
                If NewWordItem.Word.Trim <> String.Empty Then cboBadWords.Items.Add(NewWordItem.Word)
            Next
            If txtHidden.Text = " " Then txtHidden.Text = "  " Else txtHidden.Text = " "
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Try
            cboBadWords.Items.Clear()
            cboBadWords.Text = String.Empty
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            cboBadWords.Items.Remove(cboBadWords.SelectedItem)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub lblHelpBalloon_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelpBalloon.MouseEnter
        Try
            ' Repeated MouseEnter events reuse an open balloon instead of stacking new ones.
            ' Closing a modeless form disposes it, so after MouseLeave the next entry builds a
            ' fresh balloon.
            If m_HelpBalloon Is Nothing OrElse m_HelpBalloon.IsDisposed Then
                m_HelpBalloon = New HelpBalloon
                m_HelpBalloon.Width = 280
                m_HelpBalloon.Height = 130
                m_HelpBalloon.Label.Text = "As words are added to the list they will be automatically encoded to prevent viewing by children or other unauthorized users. Be aware that some words that may be considered inappropriate may be a part of other words (e.g., grass). It is recommended that you add only the most extremely inappropriate words to your list."
                m_HelpBalloon.Owner = Me
                m_HelpBalloon.Show(Me.lblHelpBalloon, True)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub lblHelpBalloon_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelpBalloon.MouseLeave
        m_HelpBalloon.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The path is the startup folder joined directly to Workspace.HelpFile, so HelpFile
            ' must start with its own separator.
            System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Bad_Word_Check.htm")
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

End Class
