' A purchase prompt for the evaluation period. On load it fills one label with the trial days
' remaining and three others with product text. Each of the two picture buttons closes the form.
' Only the buy-now picture first sets the BuyNow flag to True, so the caller can read BuyNow after
' the form has closed.
Partial Public Class FBuyNow

    Public Event OpenBrowser(ByVal sender As Object, ByVal e As ZallaLor.VocabularyWF3.MyEventArgs.OpenBrowswerEventArgs)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Member Variables "

    ''' <summary>
    ''' Starts as False and changes only through the BuyNow setter or the buy-now click.
    ''' </summary>
    Private _buyNow As Boolean

#End Region

#Region " Properties "

    Public Property BuyNow() As Boolean
        Get
            Return _buyNow
        End Get
        Set(ByVal Value As Boolean)
            _buyNow = Value
        End Set
    End Property

#End Region

#Region " Event Handlers "

    Private Sub FBuyNow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lblTrialDaysLeft.Font = MUtilities.GetSafeFont("Verdana", 12, FontStyle.Bold)

            ' A value of exactly 1 gets the last-day wording. Otherwise the elapsed-days result
            ' decides which count is shown.
            If MGlobalVariables.Global.TrialDaysLeft = 1 Then
                lblTrialDaysLeft.Text = "You are on the last day of your evaluation period."
            ElseIf MUtilities.GetElapsedEvaluationDays() > 999 Then
                ' Any result above 999 is shown less 1000, so 1003 displays "3 days".
                ' GetElapsedEvaluationDays is called once for the test and again for the text.
                lblTrialDaysLeft.Text = "You have " & (MUtilities.GetElapsedEvaluationDays() - 1000).ToString & " days left in your evalutation period."
            Else
                lblTrialDaysLeft.Text = "You have " & MGlobalVariables.Global.TrialDaysLeft.ToString & " days left in your evaluation period."
            End If


            lblTitle.BorderStyle = BorderStyle.None
            lblTitle.ForeColor = Color.DimGray
            lblTitle.Text = "Need Worksheets?"
            lblTitle.Font = MUtilities.GetSafeFont("Verdana", 16, FontStyle.Bold)

            lblDescription1.BorderStyle = BorderStyle.None
            lblDescription1.ForeColor = Color.DimGray
            lblDescription1.Text = "Vocabulary Worksheet Factory makes it easy to create vocabulary worksheets for the improvement of basic language skills while at the same time making spelling and word lessons fun for students."
            lblDescription1.Font = MUtilities.GetSafeFont("Verdana", 9, FontStyle.Regular)

            lblDescription2.BorderStyle = BorderStyle.None
            lblDescription2.ForeColor = Color.DimGray
            lblDescription2.Text = "Create unlimited original worksheet activities with 22 different worksheet formats including word shapes, crosswords, word searches, decoding and matching activities, word jumbles, cloze and punctuation exercises, alphabetical order, cryptograms, and more." & vbCrLf & vbCrLf & "It's like getting 22 programs in one."
            lblDescription2.Font = MUtilities.GetSafeFont("Verdana", 9, FontStyle.Regular)
        Catch ex As Exception
            ' A failure here skips the remaining label setup, and the form still opens with
            ' whatever was already set.
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub picBuyLater_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBuyLater.Click
        ' Leaves _buyNow unchanged, so BuyNow keeps its prior value, which is False unless the
        ' caller set it.
        Me.Close()
    End Sub

    Private Sub picBuyNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBuyNow.Click
        ' The flag is set before Close so that it already holds True when the caller regains
        ' control.
        _buyNow = True
        Me.Close()
    End Sub

#End Region

End Class
