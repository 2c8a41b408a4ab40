''' <summary>
''' Holds only a month calendar; no code here reads the chosen date.
''' </summary>
Public Class FCalendar

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
