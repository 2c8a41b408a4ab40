''' <summary>
''' The program's start as the ProgramFixture drives it through MStart.Main: the evaluation window
''' is answered with Continue and the purchase reminder is closed, after which the main window must
''' be up, in evaluation mode, with the splash gone.
''' </summary>
<Collection("Program")>
Public Class StartTests

    Private ReadOnly m_program As ProgramFixture

    Public Sub New(ByVal program As ProgramFixture)
        m_program = program
    End Sub

    <Fact>
    Public Sub StartPassesTheEvaluationAndOpensTheMainWindow()
        Assert.NotNull(MStart.Workspace)
        Assert.True(m_program.Ui(Function() MStart.Workspace.Visible))
        Assert.True(MStart.Splash.IsDisposed)
        Assert.True(MGlobalVariables.Global.Eval)
        Assert.InRange(MGlobalVariables.Global.TrialDaysLeft, 2, 30)
        Assert.EndsWith("Evaluation", m_program.Ui(Function() MStart.Workspace.Text))
        Assert.NotNull(MStart.Workspace.AppSettings)
    End Sub

End Class
