<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreferences
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.cmbUnits = New System.Windows.Forms.ComboBox()
        Me.lblUncertainty = New System.Windows.Forms.Label()
        Me.cmbUncertainty = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblUnits.Location = New System.Drawing.Point(12, 12)
        Me.lblUnits.Size = New System.Drawing.Size(200, 16)
        Me.lblUnits.Text = "Units of Measure:"
        Me.cmbUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnits.Location = New System.Drawing.Point(12, 30)
        Me.cmbUnits.Name = "cmbUnits"
        Me.cmbUnits.Size = New System.Drawing.Size(220, 21)
        Me.lblUncertainty.Location = New System.Drawing.Point(12, 60)
        Me.lblUncertainty.Size = New System.Drawing.Size(200, 16)
        Me.lblUncertainty.Text = "Uncertainty Method:"
        Me.cmbUncertainty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUncertainty.Location = New System.Drawing.Point(12, 78)
        Me.cmbUncertainty.Name = "cmbUncertainty"
        Me.cmbUncertainty.Size = New System.Drawing.Size(220, 21)
        Me.btnOK.Location = New System.Drawing.Point(76, 112)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(157, 112)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(244, 147)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblUnits, Me.cmbUnits, Me.lblUncertainty, Me.cmbUncertainty, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPreferences"
        Me.Text = "Preferences"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents cmbUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblUncertainty As System.Windows.Forms.Label
    Friend WithEvents cmbUncertainty As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
