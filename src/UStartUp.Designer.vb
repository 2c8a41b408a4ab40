<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UStartUp
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Friend WithEvents picThumbnailWebsite As System.Windows.Forms.PictureBox
    Friend WithEvents picWatermark As System.Windows.Forms.PictureBox
    Friend WithEvents lnkLeastYouNeedToKnow As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkForums As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkWebsite As System.Windows.Forms.LinkLabel
    Public Event WorksheetWizard(ByVal sender As Object, ByVal e As System.EventArgs)
    Friend WithEvents lnkTutorial1 As System.Windows.Forms.LinkLabel
    Friend WithEvents picArrows As System.Windows.Forms.PictureBox
    Friend WithEvents picThumbnailTutorial1 As System.Windows.Forms.PictureBox
    Friend WithEvents picThumbnailTutorial2 As System.Windows.Forms.PictureBox
    Friend WithEvents picThumbnailForums As System.Windows.Forms.PictureBox
    Friend WithEvents lnkTutorial2 As System.Windows.Forms.LinkLabel
    Friend WithEvents picThumbnailDiagram As System.Windows.Forms.PictureBox
    Friend WithEvents lblText4 As System.Windows.Forms.Label
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents lblText2 As System.Windows.Forms.Label
    Friend WithEvents pnlPurchaseBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlPurchaseInfo As System.Windows.Forms.Panel
    Friend WithEvents lblTitleP As System.Windows.Forms.Label
    Friend WithEvents pnlLine2 As System.Windows.Forms.Panel
    Friend WithEvents lnkWizard As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlLine1 As System.Windows.Forms.Panel
    Friend WithEvents picWizard As System.Windows.Forms.PictureBox
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlDaysLeftBorder As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblDaysRemainingLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblDaysRemainingCount As System.Windows.Forms.Label
    Friend WithEvents lnkBuy As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTextP As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UStartUp))
        Me.pnlBorder = New System.Windows.Forms.Panel
        Me.pnlText = New System.Windows.Forms.Panel
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pnlLine2 = New System.Windows.Forms.Panel
        Me.pnlLine1 = New System.Windows.Forms.Panel
        Me.lnkWizard = New System.Windows.Forms.LinkLabel
        Me.picWizard = New System.Windows.Forms.PictureBox
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.pnlPurchaseBorder = New System.Windows.Forms.Panel
        Me.pnlPurchaseInfo = New System.Windows.Forms.Panel
        Me.pnlDaysLeftBorder = New System.Windows.Forms.Panel
        Me.lblDaysRemainingCount = New System.Windows.Forms.Label
        Me.lblDaysRemainingLabel = New System.Windows.Forms.Label
        Me.lnkBuy = New System.Windows.Forms.LinkLabel
        Me.lblTextP = New System.Windows.Forms.Label
        Me.lblTitleP = New System.Windows.Forms.Label
        Me.lnkTutorial2 = New System.Windows.Forms.LinkLabel
        Me.picThumbnailForums = New System.Windows.Forms.PictureBox
        Me.picThumbnailTutorial2 = New System.Windows.Forms.PictureBox
        Me.lblText4 = New System.Windows.Forms.Label
        Me.picThumbnailWebsite = New System.Windows.Forms.PictureBox
        Me.picThumbnailTutorial1 = New System.Windows.Forms.PictureBox
        Me.picThumbnailDiagram = New System.Windows.Forms.PictureBox
        Me.picArrows = New System.Windows.Forms.PictureBox
        Me.lnkTutorial1 = New System.Windows.Forms.LinkLabel
        Me.lblText1 = New System.Windows.Forms.Label
        Me.picWatermark = New System.Windows.Forms.PictureBox
        Me.lnkLeastYouNeedToKnow = New System.Windows.Forms.LinkLabel
        Me.lblText2 = New System.Windows.Forms.Label
        Me.lnkForums = New System.Windows.Forms.LinkLabel
        Me.lnkWebsite = New System.Windows.Forms.LinkLabel
        Me.pnlBorder.SuspendLayout()
        Me.pnlText.SuspendLayout()
        Me.pnlPurchaseBorder.SuspendLayout()
        Me.pnlPurchaseInfo.SuspendLayout()
        Me.pnlDaysLeftBorder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBorder
        '
        Me.pnlBorder.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlBorder.Controls.Add(Me.pnlText)
        Me.pnlBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBorder.DockPadding.Bottom = 1
        Me.pnlBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlBorder.Name = "pnlBorder"
        Me.pnlBorder.Size = New System.Drawing.Size(746, 786)
        Me.pnlBorder.TabIndex = 3
        '
        'pnlText
        '
        Me.pnlText.AutoScroll = True
        Me.pnlText.BackColor = System.Drawing.Color.White
        Me.pnlText.Controls.Add(Me.PictureBox3)
        Me.pnlText.Controls.Add(Me.PictureBox2)
        Me.pnlText.Controls.Add(Me.PictureBox1)
        Me.pnlText.Controls.Add(Me.pnlLine2)
        Me.pnlText.Controls.Add(Me.pnlLine1)
        Me.pnlText.Controls.Add(Me.lnkWizard)
        Me.pnlText.Controls.Add(Me.picWizard)
        Me.pnlText.Controls.Add(Me.picHeader)
        Me.pnlText.Controls.Add(Me.pnlPurchaseBorder)
        Me.pnlText.Controls.Add(Me.lnkTutorial2)
        Me.pnlText.Controls.Add(Me.picThumbnailForums)
        Me.pnlText.Controls.Add(Me.picThumbnailTutorial2)
        Me.pnlText.Controls.Add(Me.lblText4)
        Me.pnlText.Controls.Add(Me.picThumbnailWebsite)
        Me.pnlText.Controls.Add(Me.picThumbnailTutorial1)
        Me.pnlText.Controls.Add(Me.picThumbnailDiagram)
        Me.pnlText.Controls.Add(Me.picArrows)
        Me.pnlText.Controls.Add(Me.lnkTutorial1)
        Me.pnlText.Controls.Add(Me.lblText1)
        Me.pnlText.Controls.Add(Me.picWatermark)
        Me.pnlText.Controls.Add(Me.lnkLeastYouNeedToKnow)
        Me.pnlText.Controls.Add(Me.lblText2)
        Me.pnlText.Controls.Add(Me.lnkForums)
        Me.pnlText.Controls.Add(Me.lnkWebsite)
        Me.pnlText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlText.Location = New System.Drawing.Point(0, 0)
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Size = New System.Drawing.Size(746, 785)
        Me.pnlText.TabIndex = 0
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(27, 43)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(123, 30)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 77
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(27, 259)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(356, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 76
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(27, 480)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(428, 31)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 75
        Me.PictureBox1.TabStop = False
        '
        'pnlLine2
        '
        Me.pnlLine2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLine2.BackColor = System.Drawing.Color.PowderBlue
        Me.pnlLine2.BackgroundImage = CType(resources.GetObject("pnlLine2.BackgroundImage"), System.Drawing.Image)
        Me.pnlLine2.Location = New System.Drawing.Point(0, 476)
        Me.pnlLine2.Name = "pnlLine2"
        Me.pnlLine2.Size = New System.Drawing.Size(746, 1)
        Me.pnlLine2.TabIndex = 74
        '
        'pnlLine1
        '
        Me.pnlLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLine1.BackColor = System.Drawing.Color.PowderBlue
        Me.pnlLine1.BackgroundImage = CType(resources.GetObject("pnlLine1.BackgroundImage"), System.Drawing.Image)
        Me.pnlLine1.Location = New System.Drawing.Point(0, 255)
        Me.pnlLine1.Name = "pnlLine1"
        Me.pnlLine1.Size = New System.Drawing.Size(746, 1)
        Me.pnlLine1.TabIndex = 73
        '
        'lnkWizard
        '
        Me.lnkWizard.BackColor = System.Drawing.Color.Transparent
        Me.lnkWizard.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkWizard.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkWizard.Location = New System.Drawing.Point(164, 223)
        Me.lnkWizard.Name = "lnkWizard"
        Me.lnkWizard.Size = New System.Drawing.Size(128, 16)
        Me.lnkWizard.TabIndex = 72
        Me.lnkWizard.TabStop = True
        Me.lnkWizard.Text = "Worksheet Wizard"
        Me.lnkWizard.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picWizard
        '
        Me.picWizard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picWizard.Image = CType(resources.GetObject("picWizard.Image"), System.Drawing.Image)
        Me.picWizard.Location = New System.Drawing.Point(169, 140)
        Me.picWizard.Name = "picWizard"
        Me.picWizard.Size = New System.Drawing.Size(118, 83)
        Me.picWizard.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picWizard.TabIndex = 71
        Me.picWizard.TabStop = False
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.White
        Me.picHeader.BackgroundImage = CType(resources.GetObject("picHeader.BackgroundImage"), System.Drawing.Image)
        Me.picHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.picHeader.Location = New System.Drawing.Point(0, 0)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(746, 40)
        Me.picHeader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picHeader.TabIndex = 70
        Me.picHeader.TabStop = False
        '
        'pnlPurchaseBorder
        '
        Me.pnlPurchaseBorder.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlPurchaseBorder.Controls.Add(Me.pnlPurchaseInfo)
        Me.pnlPurchaseBorder.DockPadding.All = 1
        Me.pnlPurchaseBorder.Location = New System.Drawing.Point(6, 667)
        Me.pnlPurchaseBorder.Name = "pnlPurchaseBorder"
        Me.pnlPurchaseBorder.Size = New System.Drawing.Size(500, 80)
        Me.pnlPurchaseBorder.TabIndex = 68
        Me.pnlPurchaseBorder.Visible = False
        '
        'pnlPurchaseInfo
        '
        Me.pnlPurchaseInfo.BackColor = System.Drawing.Color.White
        Me.pnlPurchaseInfo.Controls.Add(Me.pnlDaysLeftBorder)
        Me.pnlPurchaseInfo.Controls.Add(Me.lnkBuy)
        Me.pnlPurchaseInfo.Controls.Add(Me.lblTextP)
        Me.pnlPurchaseInfo.Controls.Add(Me.lblTitleP)
        Me.pnlPurchaseInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPurchaseInfo.Location = New System.Drawing.Point(1, 1)
        Me.pnlPurchaseInfo.Name = "pnlPurchaseInfo"
        Me.pnlPurchaseInfo.Size = New System.Drawing.Size(498, 78)
        Me.pnlPurchaseInfo.TabIndex = 0
        '
        'pnlDaysLeftBorder
        '
        Me.pnlDaysLeftBorder.BackColor = System.Drawing.Color.Firebrick
        Me.pnlDaysLeftBorder.Controls.Add(Me.lblDaysRemainingCount)
        Me.pnlDaysLeftBorder.Controls.Add(Me.lblDaysRemainingLabel)
        Me.pnlDaysLeftBorder.DockPadding.All = 1
        Me.pnlDaysLeftBorder.Location = New System.Drawing.Point(420, 6)
        Me.pnlDaysLeftBorder.Name = "pnlDaysLeftBorder"
        Me.pnlDaysLeftBorder.Size = New System.Drawing.Size(72, 66)
        Me.pnlDaysLeftBorder.TabIndex = 74
        '
        'lblDaysRemainingCount
        '
        Me.lblDaysRemainingCount.BackColor = System.Drawing.Color.White
        Me.lblDaysRemainingCount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDaysRemainingCount.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDaysRemainingCount.ForeColor = System.Drawing.Color.Firebrick
        Me.lblDaysRemainingCount.Location = New System.Drawing.Point(1, 1)
        Me.lblDaysRemainingCount.Name = "lblDaysRemainingCount"
        Me.lblDaysRemainingCount.Size = New System.Drawing.Size(70, 44)
        Me.lblDaysRemainingCount.TabIndex = 0
        Me.lblDaysRemainingCount.Text = "?"
        Me.lblDaysRemainingCount.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDaysRemainingLabel
        '
        Me.lblDaysRemainingLabel.BackColor = System.Drawing.Color.White
        Me.lblDaysRemainingLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblDaysRemainingLabel.ForeColor = System.Drawing.Color.Firebrick
        Me.lblDaysRemainingLabel.Location = New System.Drawing.Point(1, 45)
        Me.lblDaysRemainingLabel.Name = "lblDaysRemainingLabel"
        Me.lblDaysRemainingLabel.Size = New System.Drawing.Size(70, 20)
        Me.lblDaysRemainingLabel.TabIndex = 1
        Me.lblDaysRemainingLabel.Text = "Days Left "
        Me.lblDaysRemainingLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lnkBuy
        '
        Me.lnkBuy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkBuy.AutoSize = True
        Me.lnkBuy.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkBuy.Location = New System.Drawing.Point(349, 55)
        Me.lnkBuy.Name = "lnkBuy"
        Me.lnkBuy.Size = New System.Drawing.Size(49, 16)
        Me.lnkBuy.TabIndex = 2
        Me.lnkBuy.TabStop = True
        Me.lnkBuy.Text = "Buy Now"
        Me.lnkBuy.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTextP
        '
        Me.lblTextP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTextP.Location = New System.Drawing.Point(7, 42)
        Me.lblTextP.Name = "lblTextP"
        Me.lblTextP.Size = New System.Drawing.Size(401, 40)
        Me.lblTextP.TabIndex = 1
        Me.lblTextP.Text = "Please visit the Maplegrove Learning website to purchase the full version of Vocabulary Worksheet Factory."
        '
        'lblTitleP
        '
        Me.lblTitleP.AutoSize = True
        Me.lblTitleP.BackColor = System.Drawing.Color.Transparent
        Me.lblTitleP.ForeColor = System.Drawing.Color.LightSlateGray
        Me.lblTitleP.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTitleP.Location = New System.Drawing.Point(8, 8)
        Me.lblTitleP.Name = "lblTitleP"
        Me.lblTitleP.Size = New System.Drawing.Size(121, 16)
        Me.lblTitleP.TabIndex = 0
        Me.lblTitleP.Text = "Purchasing Information"
        '
        'lnkTutorial2
        '
        Me.lnkTutorial2.BackColor = System.Drawing.Color.Transparent
        Me.lnkTutorial2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkTutorial2.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkTutorial2.Location = New System.Drawing.Point(309, 428)
        Me.lnkTutorial2.Name = "lnkTutorial2"
        Me.lnkTutorial2.Size = New System.Drawing.Size(120, 33)
        Me.lnkTutorial2.TabIndex = 8
        Me.lnkTutorial2.TabStop = True
        Me.lnkTutorial2.Text = "Creating Your First Word List"
        Me.lnkTutorial2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picThumbnailForums
        '
        Me.picThumbnailForums.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picThumbnailForums.Image = CType(resources.GetObject("picThumbnailForums.Image"), System.Drawing.Image)
        Me.picThumbnailForums.Location = New System.Drawing.Point(169, 562)
        Me.picThumbnailForums.Name = "picThumbnailForums"
        Me.picThumbnailForums.Size = New System.Drawing.Size(118, 83)
        Me.picThumbnailForums.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picThumbnailForums.TabIndex = 66
        Me.picThumbnailForums.TabStop = False
        '
        'picThumbnailTutorial2
        '
        Me.picThumbnailTutorial2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picThumbnailTutorial2.Image = CType(resources.GetObject("picThumbnailTutorial2.Image"), System.Drawing.Image)
        Me.picThumbnailTutorial2.Location = New System.Drawing.Point(310, 345)
        Me.picThumbnailTutorial2.Name = "picThumbnailTutorial2"
        Me.picThumbnailTutorial2.Size = New System.Drawing.Size(118, 83)
        Me.picThumbnailTutorial2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picThumbnailTutorial2.TabIndex = 65
        Me.picThumbnailTutorial2.TabStop = False
        '
        'lblText4
        '
        Me.lblText4.BackColor = System.Drawing.Color.Transparent
        Me.lblText4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblText4.Location = New System.Drawing.Point(28, 521)
        Me.lblText4.Name = "lblText4"
        Me.lblText4.Size = New System.Drawing.Size(444, 36)
        Me.lblText4.TabIndex = 10
        Me.lblText4.Text = "Check out the Maplegrove Learning forums and product pages for helpful tips a" & _
            "nd additional resources. "
        '
        'picThumbnailWebsite
        '
        Me.picThumbnailWebsite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picThumbnailWebsite.Image = CType(resources.GetObject("picThumbnailWebsite.Image"), System.Drawing.Image)
        Me.picThumbnailWebsite.Location = New System.Drawing.Point(29, 562)
        Me.picThumbnailWebsite.Name = "picThumbnailWebsite"
        Me.picThumbnailWebsite.Size = New System.Drawing.Size(118, 83)
        Me.picThumbnailWebsite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picThumbnailWebsite.TabIndex = 63
        Me.picThumbnailWebsite.TabStop = False
        '
        'picThumbnailTutorial1
        '
        Me.picThumbnailTutorial1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picThumbnailTutorial1.Image = CType(resources.GetObject("picThumbnailTutorial1.Image"), System.Drawing.Image)
        Me.picThumbnailTutorial1.Location = New System.Drawing.Point(169, 345)
        Me.picThumbnailTutorial1.Name = "picThumbnailTutorial1"
        Me.picThumbnailTutorial1.Size = New System.Drawing.Size(118, 83)
        Me.picThumbnailTutorial1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picThumbnailTutorial1.TabIndex = 62
        Me.picThumbnailTutorial1.TabStop = False
        '
        'picThumbnailDiagram
        '
        Me.picThumbnailDiagram.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picThumbnailDiagram.Image = CType(resources.GetObject("picThumbnailDiagram.Image"), System.Drawing.Image)
        Me.picThumbnailDiagram.Location = New System.Drawing.Point(29, 345)
        Me.picThumbnailDiagram.Name = "picThumbnailDiagram"
        Me.picThumbnailDiagram.Size = New System.Drawing.Size(118, 83)
        Me.picThumbnailDiagram.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picThumbnailDiagram.TabIndex = 61
        Me.picThumbnailDiagram.TabStop = False
        '
        'picArrows
        '
        Me.picArrows.Image = CType(resources.GetObject("picArrows.Image"), System.Drawing.Image)
        Me.picArrows.Location = New System.Drawing.Point(29, 140)
        Me.picArrows.Name = "picArrows"
        Me.picArrows.Size = New System.Drawing.Size(118, 83)
        Me.picArrows.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picArrows.TabIndex = 60
        Me.picArrows.TabStop = False
        '
        'lnkTutorial1
        '
        Me.lnkTutorial1.BackColor = System.Drawing.Color.Transparent
        Me.lnkTutorial1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkTutorial1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkTutorial1.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkTutorial1.Location = New System.Drawing.Point(160, 428)
        Me.lnkTutorial1.Name = "lnkTutorial1"
        Me.lnkTutorial1.Size = New System.Drawing.Size(136, 33)
        Me.lnkTutorial1.TabIndex = 7
        Me.lnkTutorial1.TabStop = True
        Me.lnkTutorial1.Text = "Creating Your First Worksheet"
        Me.lnkTutorial1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblText1
        '
        Me.lblText1.BackColor = System.Drawing.Color.Transparent
        Me.lblText1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblText1.Location = New System.Drawing.Point(28, 85)
        Me.lblText1.Name = "lblText1"
        Me.lblText1.Size = New System.Drawing.Size(444, 50)
        Me.lblText1.TabIndex = 1
        Me.lblText1.Text = "The quickest way to get started is to simply double-click on a worksheet name in " & _
            "the Worksheets pane. Or use the Worksheet Wizard to put a worksheet together in " & _
            "just a few easy steps."
        '
        'picWatermark
        '
        Me.picWatermark.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.picWatermark.BackColor = System.Drawing.Color.Transparent
        Me.picWatermark.Image = CType(resources.GetObject("picWatermark.Image"), System.Drawing.Image)
        Me.picWatermark.Location = New System.Drawing.Point(497, 535)
        Me.picWatermark.Name = "picWatermark"
        Me.picWatermark.Size = New System.Drawing.Size(288, 252)
        Me.picWatermark.TabIndex = 18
        Me.picWatermark.TabStop = False
        '
        'lnkLeastYouNeedToKnow
        '
        Me.lnkLeastYouNeedToKnow.BackColor = System.Drawing.Color.Transparent
        Me.lnkLeastYouNeedToKnow.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkLeastYouNeedToKnow.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkLeastYouNeedToKnow.Location = New System.Drawing.Point(36, 428)
        Me.lnkLeastYouNeedToKnow.Name = "lnkLeastYouNeedToKnow"
        Me.lnkLeastYouNeedToKnow.Size = New System.Drawing.Size(104, 16)
        Me.lnkLeastYouNeedToKnow.TabIndex = 4
        Me.lnkLeastYouNeedToKnow.TabStop = True
        Me.lnkLeastYouNeedToKnow.Text = "The Big Picture"
        Me.lnkLeastYouNeedToKnow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblText2
        '
        Me.lblText2.BackColor = System.Drawing.Color.Transparent
        Me.lblText2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblText2.Location = New System.Drawing.Point(28, 301)
        Me.lblText2.Name = "lblText2"
        Me.lblText2.Size = New System.Drawing.Size(444, 35)
        Me.lblText2.TabIndex = 3
        Me.lblText2.Text = "For some quick tips that will make creating your first worksheets a snap, take a l" & _
            "ook at the Big Picture and the Getting Started tutorials."
        '
        'lnkForums
        '
        Me.lnkForums.BackColor = System.Drawing.Color.Transparent
        Me.lnkForums.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkForums.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkForums.Location = New System.Drawing.Point(162, 645)
        Me.lnkForums.Name = "lnkForums"
        Me.lnkForums.Size = New System.Drawing.Size(132, 32)
        Me.lnkForums.TabIndex = 12
        Me.lnkForums.TabStop = True
        Me.lnkForums.Text = "Community Forums"
        Me.lnkForums.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lnkWebsite
        '
        Me.lnkWebsite.BackColor = System.Drawing.Color.Transparent
        Me.lnkWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkWebsite.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkWebsite.Location = New System.Drawing.Point(35, 645)
        Me.lnkWebsite.Name = "lnkWebsite"
        Me.lnkWebsite.Size = New System.Drawing.Size(106, 19)
        Me.lnkWebsite.TabIndex = 11
        Me.lnkWebsite.TabStop = True
        Me.lnkWebsite.Text = "Website"
        Me.lnkWebsite.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'UStartUp
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlBorder)
        Me.Name = "UStartUp"
        Me.Size = New System.Drawing.Size(746, 786)
        Me.pnlBorder.ResumeLayout(False)
        Me.pnlText.ResumeLayout(False)
        Me.pnlPurchaseBorder.ResumeLayout(False)
        Me.pnlPurchaseInfo.ResumeLayout(False)
        Me.pnlDaysLeftBorder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
