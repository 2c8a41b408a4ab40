<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPrint
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents grpPrinter As System.Windows.Forms.GroupBox
	Friend WithEvents cboPrinters As System.Windows.Forms.ComboBox
	Friend WithEvents grpCopies As System.Windows.Forms.GroupBox
	Friend WithEvents chkSaveSettings As System.Windows.Forms.CheckBox
	Friend WithEvents updnAnswerKeys As System.Windows.Forms.NumericUpDown
	Friend WithEvents updnWorksheets As System.Windows.Forms.NumericUpDown
	Friend WithEvents chkCollate As System.Windows.Forms.CheckBox
	Friend WithEvents cboPrintPages As System.Windows.Forms.ComboBox
	Friend WithEvents lblPrint As System.Windows.Forms.Label
	Friend WithEvents picCollateImage As System.Windows.Forms.PictureBox
	Friend WithEvents picNotCollateImage As System.Windows.Forms.PictureBox
	Friend WithEvents picCollate As System.Windows.Forms.PictureBox
	Friend WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents chkRegenerate As System.Windows.Forms.CheckBox
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents btnPrint As System.Windows.Forms.Button
	Friend WithEvents lblWorksheets As System.Windows.Forms.Label
	Friend WithEvents lblAnswerKeys As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FPrint))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.grpPrinter = New System.Windows.Forms.GroupBox
        Me.lblName = New System.Windows.Forms.Label
        Me.cboPrinters = New System.Windows.Forms.ComboBox
        Me.grpCopies = New System.Windows.Forms.GroupBox
        Me.picCollate = New System.Windows.Forms.PictureBox
        Me.chkCollate = New System.Windows.Forms.CheckBox
        Me.chkSaveSettings = New System.Windows.Forms.CheckBox
        Me.lblWorksheets = New System.Windows.Forms.Label
        Me.lblAnswerKeys = New System.Windows.Forms.Label
        Me.updnAnswerKeys = New System.Windows.Forms.NumericUpDown
        Me.updnWorksheets = New System.Windows.Forms.NumericUpDown
        Me.cboPrintPages = New System.Windows.Forms.ComboBox
        Me.lblPrint = New System.Windows.Forms.Label
        Me.picCollateImage = New System.Windows.Forms.PictureBox
        Me.picNotCollateImage = New System.Windows.Forms.PictureBox
        Me.chkRegenerate = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpPrinter.SuspendLayout()
        Me.grpCopies.SuspendLayout()
        CType(Me.updnAnswerKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updnWorksheets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(278, 252)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'btnPrint
        '
        Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.Location = New System.Drawing.Point(194, 252)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 22)
        Me.btnPrint.TabIndex = 5
        Me.btnPrint.Text = "Print"
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(362, 252)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 22)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "Help"
        '
        'grpPrinter
        '
        Me.grpPrinter.Controls.Add(Me.lblName)
        Me.grpPrinter.Controls.Add(Me.cboPrinters)
        Me.grpPrinter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpPrinter.Location = New System.Drawing.Point(7, 6)
        Me.grpPrinter.Name = "grpPrinter"
        Me.grpPrinter.Size = New System.Drawing.Size(438, 53)
        Me.grpPrinter.TabIndex = 0
        Me.grpPrinter.TabStop = False
        Me.grpPrinter.Text = "Printer"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(8, 22)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(40, 12)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name:"
        '
        'cboPrinters
        '
        Me.cboPrinters.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cboPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinters.Location = New System.Drawing.Point(51, 20)
        Me.cboPrinters.Name = "cboPrinters"
        Me.cboPrinters.Size = New System.Drawing.Size(379, 21)
        Me.cboPrinters.TabIndex = 1
        '
        'grpCopies
        '
        Me.grpCopies.Controls.Add(Me.picCollate)
        Me.grpCopies.Controls.Add(Me.chkCollate)
        Me.grpCopies.Controls.Add(Me.chkSaveSettings)
        Me.grpCopies.Controls.Add(Me.lblWorksheets)
        Me.grpCopies.Controls.Add(Me.lblAnswerKeys)
        Me.grpCopies.Controls.Add(Me.updnAnswerKeys)
        Me.grpCopies.Controls.Add(Me.updnWorksheets)
        Me.grpCopies.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCopies.Location = New System.Drawing.Point(194, 64)
        Me.grpCopies.Name = "grpCopies"
        Me.grpCopies.Size = New System.Drawing.Size(251, 175)
        Me.grpCopies.TabIndex = 4
        Me.grpCopies.TabStop = False
        Me.grpCopies.Text = "Copies"
        '
        'picCollate
        '
        Me.picCollate.Enabled = False
        Me.picCollate.Image = CType(resources.GetObject("picCollate.Image"), System.Drawing.Image)
        Me.picCollate.Location = New System.Drawing.Point(36, 78)
        Me.picCollate.Name = "picCollate"
        Me.picCollate.Size = New System.Drawing.Size(92, 52)
        Me.picCollate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCollate.TabIndex = 18
        Me.picCollate.TabStop = False
        '
        'chkCollate
        '
        Me.chkCollate.Checked = True
        Me.chkCollate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCollate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCollate.Location = New System.Drawing.Point(162, 90)
        Me.chkCollate.Name = "chkCollate"
        Me.chkCollate.Size = New System.Drawing.Size(60, 17)
        Me.chkCollate.TabIndex = 4
        Me.chkCollate.Text = "Collate"
        '
        'chkSaveSettings
        '
        Me.chkSaveSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSaveSettings.Location = New System.Drawing.Point(10, 152)
        Me.chkSaveSettings.Name = "chkSaveSettings"
        Me.chkSaveSettings.Size = New System.Drawing.Size(115, 17)
        Me.chkSaveSettings.TabIndex = 5
        Me.chkSaveSettings.Text = "Save Copy Settings"
        '
        'lblWorksheets
        '
        Me.lblWorksheets.AutoSize = True
        Me.lblWorksheets.Location = New System.Drawing.Point(8, 20)
        Me.lblWorksheets.Name = "lblWorksheets"
        Me.lblWorksheets.Size = New System.Drawing.Size(123, 16)
        Me.lblWorksheets.TabIndex = 0
        Me.lblWorksheets.Text = "Number of Worksheets:"
        '
        'lblAnswerKeys
        '
        Me.lblAnswerKeys.AutoSize = True
        Me.lblAnswerKeys.Location = New System.Drawing.Point(8, 50)
        Me.lblAnswerKeys.Name = "lblAnswerKeys"
        Me.lblAnswerKeys.Size = New System.Drawing.Size(129, 16)
        Me.lblAnswerKeys.TabIndex = 2
        Me.lblAnswerKeys.Text = "Number of Answer Keys:"
        '
        'updnAnswerKeys
        '
        Me.updnAnswerKeys.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.updnAnswerKeys.Location = New System.Drawing.Point(146, 46)
        Me.updnAnswerKeys.Name = "updnAnswerKeys"
        Me.updnAnswerKeys.Size = New System.Drawing.Size(96, 20)
        Me.updnAnswerKeys.TabIndex = 3
        Me.updnAnswerKeys.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'updnWorksheets
        '
        Me.updnWorksheets.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.updnWorksheets.Location = New System.Drawing.Point(146, 16)
        Me.updnWorksheets.Name = "updnWorksheets"
        Me.updnWorksheets.Size = New System.Drawing.Size(96, 20)
        Me.updnWorksheets.TabIndex = 1
        Me.updnWorksheets.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboPrintPages
        '
        Me.cboPrintPages.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cboPrintPages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrintPages.Items.AddRange(New Object() {"All pages", "Odd pages", "Even pages"})
        Me.cboPrintPages.Location = New System.Drawing.Point(58, 78)
        Me.cboPrintPages.Name = "cboPrintPages"
        Me.cboPrintPages.Size = New System.Drawing.Size(127, 21)
        Me.cboPrintPages.TabIndex = 2
        '
        'lblPrint
        '
        Me.lblPrint.Location = New System.Drawing.Point(16, 80)
        Me.lblPrint.Name = "lblPrint"
        Me.lblPrint.Size = New System.Drawing.Size(34, 14)
        Me.lblPrint.TabIndex = 1
        Me.lblPrint.Text = "Print:"
        '
        'picCollateImage
        '
        Me.picCollateImage.Image = CType(resources.GetObject("picCollateImage.Image"), System.Drawing.Image)
        Me.picCollateImage.Location = New System.Drawing.Point(37, 196)
        Me.picCollateImage.Name = "picCollateImage"
        Me.picCollateImage.Size = New System.Drawing.Size(30, 18)
        Me.picCollateImage.TabIndex = 18
        Me.picCollateImage.TabStop = False
        Me.picCollateImage.Visible = False
        '
        'picNotCollateImage
        '
        Me.picNotCollateImage.Image = CType(resources.GetObject("picNotCollateImage.Image"), System.Drawing.Image)
        Me.picNotCollateImage.Location = New System.Drawing.Point(75, 194)
        Me.picNotCollateImage.Name = "picNotCollateImage"
        Me.picNotCollateImage.Size = New System.Drawing.Size(25, 24)
        Me.picNotCollateImage.TabIndex = 19
        Me.picNotCollateImage.TabStop = False
        Me.picNotCollateImage.Visible = False
        '
        'chkRegenerate
        '
        Me.chkRegenerate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRegenerate.Location = New System.Drawing.Point(18, 124)
        Me.chkRegenerate.Name = "chkRegenerate"
        Me.chkRegenerate.Size = New System.Drawing.Size(158, 35)
        Me.chkRegenerate.TabIndex = 3
        Me.chkRegenerate.Text = "Regenerate between Copies"
        '
        'FPrint
        '
        Me.AcceptButton = Me.btnPrint
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(452, 283)
        Me.Controls.Add(Me.chkRegenerate)
        Me.Controls.Add(Me.picNotCollateImage)
        Me.Controls.Add(Me.picCollateImage)
        Me.Controls.Add(Me.lblPrint)
        Me.Controls.Add(Me.cboPrintPages)
        Me.Controls.Add(Me.grpPrinter)
        Me.Controls.Add(Me.grpCopies)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print"
        Me.grpPrinter.ResumeLayout(False)
        Me.grpCopies.ResumeLayout(False)
        CType(Me.updnAnswerKeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updnWorksheets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#Region " Variables etc. "
    Private components As System.ComponentModel.IContainer

#End Region
End Class
