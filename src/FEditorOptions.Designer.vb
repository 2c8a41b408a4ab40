Partial Class FEditorOptions
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblDelimiter As System.Windows.Forms.Label
    Friend WithEvents cboDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents lblMinChars As System.Windows.Forms.Label
    Friend WithEvents updnMinChars As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblDelimiter = New System.Windows.Forms.Label()
        Me.cboDelimiter = New System.Windows.Forms.ComboBox()
        Me.lblMinChars = New System.Windows.Forms.Label()
        Me.updnMinChars = New System.Windows.Forms.NumericUpDown()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.updnMinChars, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDelimiter
        '
        Me.lblDelimiter.Location = New System.Drawing.Point(8, 12)
        Me.lblDelimiter.Name = "lblDelimiter"
        Me.lblDelimiter.Size = New System.Drawing.Size(220, 16)
        Me.lblDelimiter.TabIndex = 0
        Me.lblDelimiter.Text = "&Delimiter for importing delimited text:"
        '
        'cboDelimiter
        '
        Me.cboDelimiter.Items.AddRange(New Object() {"Tab", ",", ";", "|"})
        Me.cboDelimiter.Location = New System.Drawing.Point(232, 9)
        Me.cboDelimiter.Name = "cboDelimiter"
        Me.cboDelimiter.Size = New System.Drawing.Size(72, 21)
        Me.cboDelimiter.TabIndex = 1
        '
        'lblMinChars
        '
        Me.lblMinChars.Location = New System.Drawing.Point(8, 42)
        Me.lblMinChars.Name = "lblMinChars"
        Me.lblMinChars.Size = New System.Drawing.Size(220, 16)
        Me.lblMinChars.TabIndex = 2
        Me.lblMinChars.Text = "&Magic Text Distiller minimum word length:"
        '
        'updnMinChars
        '
        Me.updnMinChars.Location = New System.Drawing.Point(232, 40)
        Me.updnMinChars.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.updnMinChars.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updnMinChars.Name = "updnMinChars"
        Me.updnMinChars.Size = New System.Drawing.Size(72, 20)
        Me.updnMinChars.TabIndex = 3
        Me.updnMinChars.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(118, 74)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 22)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(214, 74)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 22)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'FEditorOptions
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(312, 104)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.updnMinChars)
        Me.Controls.Add(Me.lblMinChars)
        Me.Controls.Add(Me.cboDelimiter)
        Me.Controls.Add(Me.lblDelimiter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FEditorOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Word List Editor Options"
        CType(Me.updnMinChars, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
