' Shows one pop-up tip in a dialog and links it to one of four on/off flags in
' MStart.Workspace.AppSettings.PopTips. The caller builds the form with an index and the tip text,
' then can call ShowTip to read that index's flag. When the form closes with the no-show box
' ticked, the same flag is set to False. Each step shows any exception in a message box instead of
' passing it on.
Option Strict On
Imports System.ComponentModel

Public Class FPopTips

    ''' <summary>
    ''' Index picks the flag that ShowTip reads and the closing handler clears. Only values 1 to 4
    ''' map to a flag.
    ''' </summary>
    Public Sub New(ByVal index As Integer, ByVal tip As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        TipIndex = index
        lblTip.Text = tip
    End Sub

    Private _tipIndex As Integer

    Public Property TipIndex() As Integer
        Get
            Return _tipIndex
        End Get
        Set(ByVal Value As Integer)
            _tipIndex = Value
        End Set
    End Property

    Public Function ShowTip() As Boolean
        Try
            ' Any index outside 1 to 4, or an exception after its message box, falls through to
            ' End Function, so the result is the Boolean default False.
            Select Case TipIndex
                Case 1
                    Return MStart.Workspace.AppSettings.PopTips.PopTip1
                Case 2
                    Return MStart.Workspace.AppSettings.PopTips.PopTip2
                Case 3
                    Return MStart.Workspace.AppSettings.PopTips.PopTip3
                Case 4
                    Return MStart.Workspace.AppSettings.PopTips.PopTip4
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Function

    Private Sub FPopTips_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lblTip.Font = MUtilities.GetSafeFont("Verdana", 8, System.Drawing.FontStyle.Regular)

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub FPopTips_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try

            ' A flag is only ever cleared here, never set back to True. An unticked box or an
            ' index outside 1 to 4 leaves the settings unchanged.
            If chkNoShow.Checked Then
                Select Case TipIndex
                    Case 1
                        MStart.Workspace.AppSettings.PopTips.PopTip1 = False
                    Case 2
                        MStart.Workspace.AppSettings.PopTips.PopTip2 = False
                    Case 3
                        MStart.Workspace.AppSettings.PopTips.PopTip3 = False
                    Case 4
                        MStart.Workspace.AppSettings.PopTips.PopTip4 = False
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
