''' <summary>
''' A user control that lays out a left pane and a right options pane holding a property grid, with
''' a splitter between them. On load it sets the grid font and restores the right pane's width from
''' MStart.Workspace.AppSettings. Every Invalidated event writes the current width back, so the
''' stored setting follows the last layout. Two picture clicks switch between the full right pane
''' and a narrow strip whose title is drawn rotated. Handler errors go to HandleException under the
''' control's name.
''' </summary>
Public Class UActivityUIM
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "
    Private m_strModuleName As String = "UMiscellaneous"
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            ' A failure while coloring the left pane is swallowed so that construction still
            ' finishes.
            Dim objPaneBackColor As Color = Color.FromArgb(186, 206, 214)
            pnlLeft.BackColor = objPaneBackColor
        Catch ex As Exception
        End Try
        'Add any initialization after the InitializeComponent() call
    End Sub
#End Region

    Private Sub UActivityUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PropertyGrid.Font = GetSafeFont("Verdana", 8.25, FontStyle.Regular)
            ' The width is restored only after the font is set, and any failure is reported rather
            ' than stopping the load.
            SetPositioning()
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub
    Private Sub UActivityUI_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated
        SavePositioning()
    End Sub 'UActivityUI_Invalidated
    Private Sub pnlHideRightTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHideRightTitle.Paint
        CatchFontError()
        Try
            ' After a 90-degree rotation the x axis points down and the y axis points left. The
            ' point (45, -17) therefore sits 45 pixels down and 17 pixels right of the strip's
            ' left edge, so the word reads top to bottom.
            e.Graphics.RotateTransform(90)
            Using objFont As New Font(pnlHideRightTitle.Font, FontStyle.Regular), objBrush As New SolidBrush(pnlHideRightTitle.ForeColor)
                e.Graphics.DrawString("Options", objFont, objBrush, 45, -17)
            End Using
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub
    Private Sub picHideSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHideSettings.Click
        Try
            ' The hide and show handlers must toggle the same three controls in opposite states so
            ' that exactly one view is visible.
            pnlRight.Visible = False
            splRight.Visible = False
            pnlHideRight.Visible = True
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub
    Private Sub picShowSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picShowSettings.Click
        Try
            pnlRight.Visible = True
            splRight.Visible = True
            pnlHideRight.Visible = False
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub
    Private Sub splRight_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splRight.SplitterMoving
        Const PANEL_FOR_WORD_JUMBLER_WIDTH As Integer = 260
        ' The split position is capped at 260 pixels short of the workspace width. With a width of
        ' 1000, a drag to 800 is held at 740.
        If e.X > MStart.Workspace.Width - PANEL_FOR_WORD_JUMBLER_WIDTH Then e.SplitX = MStart.Workspace.Width - PANEL_FOR_WORD_JUMBLER_WIDTH
    End Sub
    Public Sub SavePositioning()
        Try
            MStart.Workspace.AppSettings.RightPaneWidth = pnlRight.Width
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub 'SavePositioning
    Public Sub SetPositioning()
        Try
            ' CInt rounds the stored value. If the read fails, the designer width stays in place.
            pnlRight.Width = CInt(MStart.Workspace.AppSettings.RightPaneWidth)
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub 'SetPositioning
    Private Sub tbrSettings_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrSettings.ButtonClick
        Try
            ' Only the first two buttons, by position, have actions; clicks on any other button do
            ' nothing.
            Select Case tbrSettings.Buttons.IndexOf(e.Button)
                Case 0
                    PropertyGrid.CollapseAllGridItems()
                Case 1
                    PropertyGrid.ExpandAllGridItems()
            End Select
        Catch ex As Exception
            HandleException(Me.Name, ex)
        Finally
        End Try
    End Sub
    Public BlockClickEvents As Boolean = False
End Class
