Partial Class FQuotationSelector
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
    Friend WithEvents lblCollection As System.Windows.Forms.Label
    Friend WithEvents cboCollections As System.Windows.Forms.ComboBox
    Friend WithEvents lblItems As System.Windows.Forms.Label
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Friend WithEvents LabelSelection As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblCollection = New System.Windows.Forms.Label()
        Me.cboCollections = New System.Windows.Forms.ComboBox()
        Me.lblItems = New System.Windows.Forms.Label()
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.lblSelection = New System.Windows.Forms.Label()
        Me.LabelSelection = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCollection
        '
        Me.lblCollection.Location = New System.Drawing.Point(8, 11)
        Me.lblCollection.Name = "lblCollection"
        Me.lblCollection.Size = New System.Drawing.Size(80, 16)
        Me.lblCollection.TabIndex = 0
        Me.lblCollection.Text = "&Collection:"
        '
        'cboCollections
        '
        Me.cboCollections.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCollections.Location = New System.Drawing.Point(88, 8)
        Me.cboCollections.Name = "cboCollections"
        Me.cboCollections.Size = New System.Drawing.Size(336, 21)
        Me.cboCollections.TabIndex = 1
        '
        'lblItems
        '
        Me.lblItems.Location = New System.Drawing.Point(8, 38)
        Me.lblItems.Name = "lblItems"
        Me.lblItems.Size = New System.Drawing.Size(416, 16)
        Me.lblItems.TabIndex = 2
        Me.lblItems.Text = "&Quotations and riddles:"
        '
        'lstItems
        '
        Me.lstItems.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lstItems.HorizontalScrollbar = True
        Me.lstItems.IntegralHeight = False
        Me.lstItems.Location = New System.Drawing.Point(8, 56)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(416, 186)
        Me.lstItems.TabIndex = 3
        '
        'lblSelection
        '
        Me.lblSelection.Location = New System.Drawing.Point(8, 250)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(416, 16)
        Me.lblSelection.TabIndex = 4
        Me.lblSelection.Text = "Selection:"
        '
        'LabelSelection
        '
        Me.LabelSelection.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LabelSelection.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelSelection.Location = New System.Drawing.Point(8, 268)
        Me.LabelSelection.Name = "LabelSelection"
        Me.LabelSelection.Size = New System.Drawing.Size(416, 64)
        Me.LabelSelection.TabIndex = 5
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(238, 342)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 22)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(334, 342)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 22)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'FQuotationSelector
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(432, 372)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.LabelSelection)
        Me.Controls.Add(Me.lblSelection)
        Me.Controls.Add(Me.lstItems)
        Me.Controls.Add(Me.lblItems)
        Me.Controls.Add(Me.cboCollections)
        Me.Controls.Add(Me.lblCollection)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FQuotationSelector"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select a Quotation or Riddle"
        Me.ResumeLayout(False)

    End Sub

End Class
