Partial Public Class FOptions
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabAlphabet As System.Windows.Forms.TabPage
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents tabStartPage As System.Windows.Forms.TabPage
    Friend WithEvents chkStartPage As System.Windows.Forms.CheckBox
    Friend WithEvents tabDefaults As System.Windows.Forms.TabPage
    Friend WithEvents chkApplicationSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkGlobalSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkWorksheetSettings As System.Windows.Forms.CheckBox
    Friend WithEvents TabItem1 As DevComponents.DotNetBar.TabItem
    Friend WithEvents tabTipsReset As System.Windows.Forms.TabPage
    Friend WithEvents btnTipsReset As System.Windows.Forms.Button
    Friend WithEvents cboScript As System.Windows.Forms.ComboBox
    Friend WithEvents txtScript As System.Windows.Forms.TextBox
    Friend WithEvents lblScript As System.Windows.Forms.Label
    Friend WithEvents cboAlphabet As System.Windows.Forms.ComboBox
    Friend WithEvents txtAlphabet As System.Windows.Forms.TextBox
    Friend WithEvents lblAlphabet As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabAlphabet = New System.Windows.Forms.TabPage
        Me.cboScript = New System.Windows.Forms.ComboBox
        Me.txtScript = New System.Windows.Forms.TextBox
        Me.lblScript = New System.Windows.Forms.Label
        Me.cboAlphabet = New System.Windows.Forms.ComboBox
        Me.txtAlphabet = New System.Windows.Forms.TextBox
        Me.lblAlphabet = New System.Windows.Forms.Label
        Me.tabStartPage = New System.Windows.Forms.TabPage
        Me.chkStartPage = New System.Windows.Forms.CheckBox
        Me.tabDefaults = New System.Windows.Forms.TabPage
        Me.chkWorksheetSettings = New System.Windows.Forms.CheckBox
        Me.chkGlobalSettings = New System.Windows.Forms.CheckBox
        Me.chkApplicationSettings = New System.Windows.Forms.CheckBox
        Me.tabTipsReset = New System.Windows.Forms.TabPage
        Me.btnTipsReset = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.TabItem1 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tabAlphabet.SuspendLayout()
        Me.tabStartPage.SuspendLayout()
        Me.tabDefaults.SuspendLayout()
        Me.tabTipsReset.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(108, 219)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 21)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(202, 219)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(296, 219)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(90, 21)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabStartPage)
        Me.TabControl1.Controls.Add(Me.tabDefaults)
        Me.TabControl1.Controls.Add(Me.tabTipsReset)
        Me.TabControl1.Controls.Add(Me.tabAlphabet)
        Me.TabControl1.Location = New System.Drawing.Point(6, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(384, 203)
        Me.TabControl1.TabIndex = 0
        '
        'tabAlphabet
        '
        Me.tabAlphabet.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tabAlphabet.Controls.Add(Me.cboScript)
        Me.tabAlphabet.Controls.Add(Me.txtScript)
        Me.tabAlphabet.Controls.Add(Me.lblScript)
        Me.tabAlphabet.Controls.Add(Me.cboAlphabet)
        Me.tabAlphabet.Controls.Add(Me.txtAlphabet)
        Me.tabAlphabet.Controls.Add(Me.lblAlphabet)
        Me.tabAlphabet.Location = New System.Drawing.Point(4, 22)
        Me.tabAlphabet.Name = "tabAlphabet"
        Me.tabAlphabet.Size = New System.Drawing.Size(376, 177)
        Me.tabAlphabet.TabIndex = 0
        Me.tabAlphabet.Text = "Alphabet"
        '
        'cboScript
        '
        Me.cboScript.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cboScript.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScript.Location = New System.Drawing.Point(45, 108)
        Me.cboScript.Name = "cboScript"
        Me.cboScript.Size = New System.Drawing.Size(289, 21)
        Me.cboScript.TabIndex = 10
        '
        'txtScript
        '
        Me.txtScript.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpString(Me.txtScript, "")
        Me.txtScript.Location = New System.Drawing.Point(45, 129)
        Me.txtScript.Name = "txtScript"
        Me.HelpProvider1.SetShowHelp(Me.txtScript, True)
        Me.txtScript.Size = New System.Drawing.Size(289, 20)
        Me.txtScript.TabIndex = 11
        Me.txtScript.Text = ""
        '
        'lblScript
        '
        Me.lblScript.Location = New System.Drawing.Point(43, 95)
        Me.lblScript.Name = "lblScript"
        Me.lblScript.Size = New System.Drawing.Size(287, 19)
        Me.lblScript.TabIndex = 9
        Me.lblScript.Text = "Current language script:"
        '
        'cboAlphabet
        '
        Me.cboAlphabet.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cboAlphabet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAlphabet.Location = New System.Drawing.Point(45, 41)
        Me.cboAlphabet.Name = "cboAlphabet"
        Me.cboAlphabet.Size = New System.Drawing.Size(289, 21)
        Me.cboAlphabet.TabIndex = 7
        '
        'txtAlphabet
        '
        Me.txtAlphabet.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtAlphabet.Location = New System.Drawing.Point(45, 62)
        Me.txtAlphabet.Name = "txtAlphabet"
        Me.txtAlphabet.Size = New System.Drawing.Size(289, 20)
        Me.txtAlphabet.TabIndex = 8
        Me.txtAlphabet.Text = ""
        '
        'lblAlphabet
        '
        Me.lblAlphabet.Location = New System.Drawing.Point(43, 28)
        Me.lblAlphabet.Name = "lblAlphabet"
        Me.lblAlphabet.Size = New System.Drawing.Size(287, 13)
        Me.lblAlphabet.TabIndex = 6
        Me.lblAlphabet.Text = "Current alphabet:"
        '
        'tabStartPage
        '
        Me.tabStartPage.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tabStartPage.Controls.Add(Me.chkStartPage)
        Me.tabStartPage.Location = New System.Drawing.Point(4, 22)
        Me.tabStartPage.Name = "tabStartPage"
        Me.tabStartPage.Size = New System.Drawing.Size(376, 177)
        Me.tabStartPage.TabIndex = 2
        Me.tabStartPage.Text = "Start Page"
        '
        'chkStartPage
        '
        Me.chkStartPage.Checked = True
        Me.chkStartPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStartPage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStartPage.Location = New System.Drawing.Point(108, 70)
        Me.chkStartPage.Name = "chkStartPage"
        Me.chkStartPage.Size = New System.Drawing.Size(177, 22)
        Me.chkStartPage.TabIndex = 0
        Me.chkStartPage.Text = "Show start page at start-up."
        '
        'tabDefaults
        '
        Me.tabDefaults.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tabDefaults.Controls.Add(Me.chkWorksheetSettings)
        Me.tabDefaults.Controls.Add(Me.chkGlobalSettings)
        Me.tabDefaults.Controls.Add(Me.chkApplicationSettings)
        Me.tabDefaults.Location = New System.Drawing.Point(4, 22)
        Me.tabDefaults.Name = "tabDefaults"
        Me.tabDefaults.Size = New System.Drawing.Size(376, 177)
        Me.tabDefaults.TabIndex = 4
        Me.tabDefaults.Text = "Default Resets"
        '
        'chkWorksheetSettings
        '
        Me.chkWorksheetSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWorksheetSettings.Location = New System.Drawing.Point(32, 72)
        Me.chkWorksheetSettings.Name = "chkWorksheetSettings"
        Me.chkWorksheetSettings.Size = New System.Drawing.Size(291, 29)
        Me.chkWorksheetSettings.TabIndex = 1
        Me.chkWorksheetSettings.Text = "Reset all &worksheet options to default configuration. (Close all worksheets prio" & _
        "r to reset.)"
        '
        'chkGlobalSettings
        '
        Me.chkGlobalSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGlobalSettings.Location = New System.Drawing.Point(32, 120)
        Me.chkGlobalSettings.Name = "chkGlobalSettings"
        Me.chkGlobalSettings.Size = New System.Drawing.Size(296, 22)
        Me.chkGlobalSettings.TabIndex = 2
        Me.chkGlobalSettings.Text = "Remove current &global header and footer formatting."
        '
        'chkApplicationSettings
        '
        Me.chkApplicationSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkApplicationSettings.Location = New System.Drawing.Point(32, 24)
        Me.chkApplicationSettings.Name = "chkApplicationSettings"
        Me.chkApplicationSettings.Size = New System.Drawing.Size(296, 31)
        Me.chkApplicationSettings.TabIndex = 0
        Me.chkApplicationSettings.Text = "Reset all &application options to default configuration. (Application must be res" & _
        "tarted after reset.)"
        '
        'tabTipsReset
        '
        Me.tabTipsReset.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tabTipsReset.Controls.Add(Me.btnTipsReset)
        Me.tabTipsReset.Location = New System.Drawing.Point(4, 22)
        Me.tabTipsReset.Name = "tabTipsReset"
        Me.tabTipsReset.Size = New System.Drawing.Size(376, 177)
        Me.tabTipsReset.TabIndex = 5
        Me.tabTipsReset.Text = "Pop Tips Reset"
        '
        'btnTipsReset
        '
        Me.btnTipsReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTipsReset.Location = New System.Drawing.Point(101, 75)
        Me.btnTipsReset.Name = "btnTipsReset"
        Me.btnTipsReset.Size = New System.Drawing.Size(166, 23)
        Me.btnTipsReset.TabIndex = 0
        Me.btnTipsReset.Text = "Reset All Pop Tips"
        '
        'TabItem1
        '
        Me.TabItem1.Name = "TabItem1"
        Me.TabItem1.Text = "TabItem1"
        '
        'FOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(394, 248)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FOptions"
        Me.HelpProvider1.SetShowHelp(Me, False)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.TabControl1.ResumeLayout(False)
        Me.tabAlphabet.ResumeLayout(False)
        Me.tabStartPage.ResumeLayout(False)
        Me.tabDefaults.ResumeLayout(False)
        Me.tabTipsReset.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
