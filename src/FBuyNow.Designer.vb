Partial Public Class FBuyNow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblTrialDaysLeft As System.Windows.Forms.Label
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents picProductBox As System.Windows.Forms.PictureBox
    Friend WithEvents picBuyNow As System.Windows.Forms.PictureBox
    Friend WithEvents picBuyLater As System.Windows.Forms.PictureBox
    Friend WithEvents lblDescription1 As System.Windows.Forms.Label
    Friend WithEvents lblDescription2 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picWorksheets As System.Windows.Forms.PictureBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FBuyNow))
        Me.pnlBase = New System.Windows.Forms.Panel()
        Me.picWorksheets = New System.Windows.Forms.PictureBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblDescription2 = New System.Windows.Forms.Label()
        Me.picBuyLater = New System.Windows.Forms.PictureBox()
        Me.picBuyNow = New System.Windows.Forms.PictureBox()
        Me.picProductBox = New System.Windows.Forms.PictureBox()
        Me.lblDescription1 = New System.Windows.Forms.Label()
        Me.lblTrialDaysLeft = New System.Windows.Forms.Label()
        Me.pnlBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlBase.BackgroundImage = CType(resources.GetObject("pnlBase.BackgroundImage"), System.Drawing.Image)
        Me.pnlBase.Controls.Add(Me.picWorksheets)
        Me.pnlBase.Controls.Add(Me.lblTitle)
        Me.pnlBase.Controls.Add(Me.lblDescription2)
        Me.pnlBase.Controls.Add(Me.picBuyLater)
        Me.pnlBase.Controls.Add(Me.picBuyNow)
        Me.pnlBase.Controls.Add(Me.picProductBox)
        Me.pnlBase.Controls.Add(Me.lblDescription1)
        Me.pnlBase.Controls.Add(Me.lblTrialDaysLeft)
        Me.pnlBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBase.Location = New System.Drawing.Point(1, 1)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.Size = New System.Drawing.Size(650, 429)
        Me.pnlBase.TabIndex = 0
        '
        'picWorksheets
        '
        Me.picWorksheets.Image = CType(resources.GetObject("picWorksheets.Image"), System.Drawing.Image)
        Me.picWorksheets.Location = New System.Drawing.Point(280, 176)
        Me.picWorksheets.Name = "picWorksheets"
        Me.picWorksheets.Size = New System.Drawing.Size(186, 179)
        Me.picWorksheets.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picWorksheets.TabIndex = 9
        Me.picWorksheets.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Location = New System.Drawing.Point(109, 81)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(361, 21)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.Text = "Need Worksheets?"
        '
        'lblDescription2
        '
        Me.lblDescription2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription2.Location = New System.Drawing.Point(22, 192)
        Me.lblDescription2.Name = "lblDescription2"
        Me.lblDescription2.Size = New System.Drawing.Size(261, 186)
        Me.lblDescription2.TabIndex = 6
        Me.lblDescription2.Text = "Par2"
        '
        'picBuyLater
        '
        Me.picBuyLater.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBuyLater.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picBuyLater.Image = CType(resources.GetObject("picBuyLater.Image"), System.Drawing.Image)
        Me.picBuyLater.Location = New System.Drawing.Point(320, 384)
        Me.picBuyLater.Name = "picBuyLater"
        Me.picBuyLater.Size = New System.Drawing.Size(112, 31)
        Me.picBuyLater.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBuyLater.TabIndex = 5
        Me.picBuyLater.TabStop = False
        '
        'picBuyNow
        '
        Me.picBuyNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picBuyNow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picBuyNow.Image = CType(resources.GetObject("picBuyNow.Image"), System.Drawing.Image)
        Me.picBuyNow.Location = New System.Drawing.Point(200, 384)
        Me.picBuyNow.Name = "picBuyNow"
        Me.picBuyNow.Size = New System.Drawing.Size(112, 31)
        Me.picBuyNow.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBuyNow.TabIndex = 4
        Me.picBuyNow.TabStop = False
        '
        'picProductBox
        '
        Me.picProductBox.Image = CType(resources.GetObject("picProductBox.Image"), System.Drawing.Image)
        Me.picProductBox.Location = New System.Drawing.Point(24, 72)
        Me.picProductBox.Name = "picProductBox"
        Me.picProductBox.Size = New System.Drawing.Size(71, 100)
        Me.picProductBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picProductBox.TabIndex = 3
        Me.picProductBox.TabStop = False
        '
        'lblDescription1
        '
        Me.lblDescription1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription1.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription1.Location = New System.Drawing.Point(112, 112)
        Me.lblDescription1.Name = "lblDescription1"
        Me.lblDescription1.Size = New System.Drawing.Size(390, 73)
        Me.lblDescription1.TabIndex = 2
        Me.lblDescription1.Text = "Par1"
        '
        'lblTrialDaysLeft
        '
        Me.lblTrialDaysLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTrialDaysLeft.AutoSize = True
        Me.lblTrialDaysLeft.BackColor = System.Drawing.Color.Transparent
        Me.lblTrialDaysLeft.ForeColor = System.Drawing.Color.White
        Me.lblTrialDaysLeft.Location = New System.Drawing.Point(16, 11)
        Me.lblTrialDaysLeft.Name = "lblTrialDaysLeft"
        Me.lblTrialDaysLeft.Size = New System.Drawing.Size(242, 16)
        Me.lblTrialDaysLeft.TabIndex = 0
        Me.lblTrialDaysLeft.Text = "You have 30 days left in your evaluation period."
        Me.lblTrialDaysLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FBuyNow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(652, 431)
        Me.Controls.Add(Me.pnlBase)
        Me.DockPadding.All = 1
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FBuyNow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FBuyNow"
        Me.pnlBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
