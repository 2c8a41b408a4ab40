Partial Class FDictionary
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents txtSearch As System.Windows.Forms.TextBox
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents ButtonSearch As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FDictionary))
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.btnHelp = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.ButtonSearch = New System.Windows.Forms.Button()
		Me.txtSearch = New System.Windows.Forms.TextBox()
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Panel3 = New System.Windows.Forms.Panel()
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.btnHelp)
		Me.Panel1.Controls.Add(Me.btnCancel)
		Me.Panel1.Controls.Add(Me.btnOK)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 195)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(479, 48)
		Me.Panel1.TabIndex = 2
		'
		'btnHelp
		'
		Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnHelp.DialogResult = System.Windows.Forms.DialogResult.None
		Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnHelp.Location = New System.Drawing.Point(393, 14)
		Me.btnHelp.Name = "btnHelp"
		Me.btnHelp.Size = New System.Drawing.Size(75, 22)
		Me.btnHelp.TabIndex = 2
		Me.btnHelp.Text = "Help"
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnCancel.Location = New System.Drawing.Point(313, 14)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 22)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "Cancel"
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnOK.Location = New System.Drawing.Point(65, 14)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(212, 22)
		Me.btnOK.TabIndex = 0
		Me.btnOK.Text = "&Add Selection to Current Word Item"
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.SystemColors.Control
		Me.Panel2.Controls.Add(Me.ButtonSearch)
		Me.Panel2.Controls.Add(Me.txtSearch)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel2.DockPadding.All = 2
		Me.Panel2.Location = New System.Drawing.Point(0, 0)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(479, 35)
		Me.Panel2.TabIndex = 0
		'
		'ButtonSearch
		'
		Me.ButtonSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ButtonSearch.Location = New System.Drawing.Point(394, 6)
		Me.ButtonSearch.Name = "ButtonSearch"
		Me.ButtonSearch.TabIndex = 1
		Me.ButtonSearch.Text = "Search"
		'
		'txtSearch
		'
		Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtSearch.BackColor = System.Drawing.SystemColors.ControlLightLight
		Me.txtSearch.Location = New System.Drawing.Point(14, 7)
		Me.txtSearch.Multiline = True
		Me.txtSearch.Name = "txtSearch"
		Me.txtSearch.Size = New System.Drawing.Size(368, 20)
		Me.txtSearch.TabIndex = 0
		Me.txtSearch.Text = ""
		'
		'ImageList1
		'
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
		'
		'Panel3
		'
		Me.Panel3.BackColor = System.Drawing.SystemColors.ControlDark
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel3.DockPadding.All = 1
		Me.Panel3.Location = New System.Drawing.Point(0, 35)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(479, 160)
		Me.Panel3.TabIndex = 1
		'
		'FDictionary
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(479, 243)
		Me.Controls.Add(Me.Panel3)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.HelpButton = True
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FDictionary"
		Me.ShowInTaskbar = False
		Me.Text = "Dictionary"
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
