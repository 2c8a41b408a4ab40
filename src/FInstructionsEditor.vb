''' <summary>
''' Multi-line editor for the worksheet instructions. The text goes in and comes back through
''' Instructions; closing any way but OK gives back the text it was opened with.
''' </summary>
Public Class FInstructionsEditor

    ''' <summary>
    ''' The text as it was set, restored when the dialog is not closed with OK.
    ''' </summary>
    Private m_strOriginal As String = String.Empty

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Property Instructions() As String
        Get
            Return txtInstructions.Text
        End Get
        Set(ByVal Value As String)
            m_strOriginal = Value
            txtInstructions.Text = Value
        End Set
    End Property

    Private Sub FInstructionsEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtInstructions.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            txtInstructions.SelectionStart = txtInstructions.TextLength
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    Private Sub FInstructionsEditor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then txtInstructions.Text = m_strOriginal
    End Sub

End Class
