<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlBackground As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnOK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FAbout))
		Me.pnlBackground = New System.Windows.Forms.Panel
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lblCopyright = New System.Windows.Forms.Label
		Me.PictureBox2 = New System.Windows.Forms.PictureBox
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.PictureBox3 = New System.Windows.Forms.PictureBox
		Me.btnOK = New System.Windows.Forms.Button
		Me.pnlBackground.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlBackground
		'
		Me.pnlBackground.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.pnlBackground.BackColor = System.Drawing.Color.White
		Me.pnlBackground.Controls.Add(Me.lblVersion)
		Me.pnlBackground.Controls.Add(Me.lblCopyright)
		Me.pnlBackground.Controls.Add(Me.PictureBox2)
		Me.pnlBackground.Controls.Add(Me.PictureBox1)
		Me.pnlBackground.Controls.Add(Me.PictureBox3)
		Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
		Me.pnlBackground.Name = "pnlBackground"
		Me.pnlBackground.Size = New System.Drawing.Size(464, 239)
		Me.pnlBackground.TabIndex = 0
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.ForeColor = System.Drawing.Color.Gray
		Me.lblVersion.Location = New System.Drawing.Point(156, 100)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(43, 16)
		Me.lblVersion.TabIndex = 0
		Me.lblVersion.Text = "Version"
		'
		'lblCopyright
		'
		Me.lblCopyright.BackColor = System.Drawing.Color.White
		Me.lblCopyright.Font = New System.Drawing.Font("Tahoma", 7.0!)
		Me.lblCopyright.ForeColor = System.Drawing.Color.Gray
		Me.lblCopyright.Location = New System.Drawing.Point(156, 138)
		Me.lblCopyright.Name = "lblCopyright"
		Me.lblCopyright.Size = New System.Drawing.Size(235, 39)
		Me.lblCopyright.TabIndex = 1
		Me.lblCopyright.Text = "Copyright © 2000-2005  Example Learning Co. All rights reserved. This co" & _
					"mputer program is protected by copyright laws and international treaties."
		'
		'PictureBox2
		'
		Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
		Me.PictureBox2.Location = New System.Drawing.Point(154, 24)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(287, 70)
		Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox2.TabIndex = 12
		Me.PictureBox2.TabStop = False
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(140, 238)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox1.TabIndex = 11
		Me.PictureBox1.TabStop = False
		'
		'PictureBox3
		'
		Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
		Me.PictureBox3.Location = New System.Drawing.Point(329, 148)
		Me.PictureBox3.Name = "PictureBox3"
		Me.PictureBox3.Size = New System.Drawing.Size(125, 76)
		Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox3.TabIndex = 14
		Me.PictureBox3.TabStop = False
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnOK.Location = New System.Drawing.Point(370, 253)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(82, 21)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		'
		'FAbout
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnOK
		Me.ClientSize = New System.Drawing.Size(464, 285)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.pnlBackground)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FAbout"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.pnlBackground.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
