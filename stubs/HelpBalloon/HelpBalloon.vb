Option Strict On
Option Explicit On
Imports System
Imports System.Drawing
Imports System.Windows.Forms

' Stand-in for HelpBalloon, a balloon-style help window shown next to a control while the
' mouse is over it.

Namespace Global
''' <summary>
''' Borderless, top-most window that shows wrapped help text without taking the focus. Callers
''' set Width, Height and Label.Text, then call Show(control, True), and Close it on MouseLeave.
''' </summary>
Public Class HelpBalloon : Inherits System.Windows.Forms.Form
    Private ReadOnly m_lblText As New System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.Manual
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.BackColor = SystemColors.InfoText
        ' The one-pixel padding shows the dark back colour as a border round the label.
        Me.Padding = New Padding(1)
        m_lblText.Dock = DockStyle.Fill
        m_lblText.AutoSize = False
        m_lblText.Padding = New Padding(6)
        m_lblText.BackColor = SystemColors.Info
        m_lblText.ForeColor = SystemColors.InfoText
        Me.Controls.Add(m_lblText)
    End Sub

    Public ReadOnly Property Label As System.Windows.Forms.Label
        Get
            Return m_lblText
        End Get
    End Property

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Shows the balloon just below the control, or above it when there is no room below,
    ''' kept inside the screen's working area. It never covers the control, so the control's
    ''' MouseLeave (which closes the balloon) is not triggered by the balloon itself. The second
    ''' argument is True at every call site and changes nothing.
    ''' </summary>
    Public Overloads Sub Show(ByVal target As System.Windows.Forms.Control, ByVal arg As Boolean)
        Dim rctTarget As Rectangle = target.RectangleToScreen(target.ClientRectangle)
        Dim rctArea As Rectangle = Screen.FromRectangle(rctTarget).WorkingArea
        Dim intLeft As Integer = Math.Max(rctArea.Left, Math.Min(rctTarget.Left, rctArea.Right - Me.Width))
        Dim intTop As Integer = rctTarget.Bottom + 2
        If intTop + Me.Height > rctArea.Bottom Then intTop = Math.Max(rctArea.Top, rctTarget.Top - Me.Height - 2)
        Me.Location = New Point(intLeft, intTop)
        Me.Show()
    End Sub
End Class
End Namespace
