' Startup form for the evaluation period: on load it sets fonts, shows the running assembly's
' version, and asks MUtilities.GetElapsedEvaluationDays for a day count. That count alone picks,
' through a range table, the status message and whether Continue is enabled. TrialDaysLeft exposes
' the days-left figure worked out during load, so it holds that value only after the Load event
' has run, unless a caller sets it first. Load and the Buy handler both catch any exception and
' show it in a message box instead of letting it escape.
Partial Public Class FEvaluation

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private _trialDaysLeft As Int32 'How many days until time is up

    Public Property TrialDaysLeft() As Integer
        Get
            Return _trialDaysLeft
        End Get
        Set(ByVal value As Integer)
            _trialDaysLeft = value
        End Set
    End Property

    Private Sub FEvaluation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            lblCopyright.Font = MUtilities.GetSafeFont("Tahoma", 7, System.Drawing.FontStyle.Regular)
            lblVersion.Font = MUtilities.GetSafeFont("Tahoma", 8, System.Drawing.FontStyle.Regular)
            'Display the evaulation version number 
            Dim _currentVersion As Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            lblVersion.Text = "Evaluation  Version  " & _currentVersion.Major & "." & _currentVersion.Minor & "." & _currentVersion.Build
            _currentVersion = Nothing
            'End display version number

            'Find out how many days have elapsed
            Dim _daysElapsed As Integer = MUtilities.GetElapsedEvaluationDays()
            ' Worked out from the raw count before the range check, so it is set in every branch:
            ' 10 elapsed gives 20.
            _trialDaysLeft = 30 - _daysElapsed 'Days left in trial

            ' Select Case takes the first matching case, so order matters: 29 hits the "29 To 30"
            ' case before "-1 To 29" and is already blocked. Values 31 to 70 and 90 to 999 fall
            ' through to Case Else.
            Select Case _daysElapsed
                Case 71 To 73
                    btnContinue.Enabled = False
                    lblDay.Text = "Your evaluation has been terminated due to a system clock change. (SC" & _daysElapsed & ")"
                Case 74 To 75
                    btnContinue.Enabled = False
                    lblDay.Text = "Your evaluation period has expired. (SD" & _daysElapsed & ")"
                Case 76 To 89
                    btnContinue.Enabled = False
                    lblDay.Text = "Your 30-day evaluation has expired. (RT" & _daysElapsed & ")"
                Case Is < -1
                    btnContinue.Enabled = False
                    lblDay.Text = "Your 30-day evaluation has expired. (SP67)"
                Case 29 To 30
                    btnContinue.Enabled = False
                    lblDay.Text = "Your 30-day evaluation has expired. (DS28)"
                Case -1 To 29
                    btnContinue.Enabled = True
                    ' The shown day is one-based: 0 elapsed shows day 1, and -1 shows day 0.
                    lblDay.Text = "You are on day " & (_daysElapsed + 1).ToString & " of your 30-day evaluation."
                Case Is > 999
                    ' Exactly 1000 gives 0 and is treated as expired. 1003 enables Continue and
                    ' shows "expire in 3 days".
                    If _daysElapsed - 1000 < 1 Then 'Trial expired, buy now msg
                        btnContinue.Enabled = False
                        lblDay.Text = "Your evaluation period has expired. (VG46)"
                    Else
                        btnContinue.Enabled = True
                        ' The singular "day" is used only when exactly one day remains.
                        If _daysElapsed - 1000 = 1 Then
                            lblDay.Text = "Your evaluation will expire in " & (_daysElapsed - 1000).ToString & " day."
                        Else
                            lblDay.Text = "Your evaluation will expire in " & (_daysElapsed - 1000).ToString & " days."
                        End If
                    End If
                Case Else
                    btnContinue.Enabled = False
                    lblDay.Text = "Your evaluation has expired. (TK46)"
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click

        'Send the user to the purchase screen
        Try
            ' Opens the purchase address with the system's default handler. Any failure to launch
            ' is shown in a message box.
            System.Diagnostics.Process.Start("http://www.brightpath.example/purchase/vocabulary")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

    End Sub

End Class
