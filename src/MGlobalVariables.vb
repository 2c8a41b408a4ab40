Option Strict Off

''' <summary>
''' Holds the program-wide state, reached as [Global].X (also written MGlobalVariables.Global.X).
''' </summary>
Public Module MGlobalVariables

    Public [Global] As New CGlobalVariables

End Module

''' <summary>
''' Program-wide flags and values shared by the main window, the activities and the dialogs.
''' </summary>
Public Class CGlobalVariables

    ''' <summary>
    ''' Draw the answer key (answer labels, capsules, answer colours). Printing sets it per job.
    ''' </summary>
    Public Property ShowAnswers As Boolean = False
    ''' <summary>
    ''' After "reset application settings", appsettings.xml is not written on exit.
    ''' </summary>
    Public Property BlockAppSettingsSave As Boolean = False
    ''' <summary>
    ''' After "reset worksheet settings", the open worksheets are not closed and saved as the new
    ''' defaults on exit.
    ''' </summary>
    Public Property BlockWorksheetSettingsSave As Boolean = False
    ''' <summary>
    ''' This is an evaluation build: the title says so, the purchase dialog shows at start and
    ''' worksheet files are checked on load.
    ''' </summary>
    Public Property Eval As Boolean = False
    ''' <summary>
    ''' A worksheet file to open once the main window has loaded ("" = none).
    ''' </summary>
    Public Property OpenWithFilePath As String = String.Empty
    ''' <summary>
    ''' Days left in the evaluation, as FEvaluation worked them out at start.
    ''' </summary>
    Public Property TrialDaysLeft As Integer = 0

End Class
