Option Strict Off

''' <summary>
''' The plain window shown while the main window loads. MStart shows it before the workspace is
''' created, and FWorkspace.LoadRoutines closes it when loading is done.
''' </summary>
Public Class FSplash
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 90)
        BackColor = Color.White

        Dim objVersion As Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
        Dim lblLoading As New Label
        lblLoading.Dock = DockStyle.Fill
        lblLoading.TextAlign = ContentAlignment.MiddleCenter
        lblLoading.Font = MUtilities.GetSafeFont("Tahoma", 10, FontStyle.Regular)
        lblLoading.Text = "Loading, please wait..." & vbCrLf & vbCrLf & "Version " & objVersion.Major & "." & objVersion.Minor & "." & objVersion.Build
        Controls.Add(lblLoading)
    End Sub

End Class
