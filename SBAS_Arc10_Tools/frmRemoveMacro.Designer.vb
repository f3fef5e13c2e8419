<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemoveMacro
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()

        singletonSBAS = frmSingletonSBAS.GetSingleton()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents btnRemove As System.Windows.Forms.Button
	Public WithEvents cmbMacroCell As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRemoveMacro))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.cmbMacroCell = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmRemoveMacro
        '
        Me.Text = "Remove Macro/Collapsed Budget Cell"
        Me.ClientSize = New System.Drawing.Size(304, 46)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmRemoveMacro"
        '
        'btnRemove
        '
        Me.btnRemove.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.Size = New System.Drawing.Size(89, 23)
        Me.btnRemove.Location = New System.Drawing.Point(204, 13)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btnRemove.CausesValidation = True
        Me.btnRemove.Enabled = True
        Me.btnRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnRemove.TabStop = True
        Me.btnRemove.Name = "btnRemove"
        '
        'cmbMacroCell
        '
        Me.cmbMacroCell.Size = New System.Drawing.Size(189, 21)
        Me.cmbMacroCell.Location = New System.Drawing.Point(6, 15)
        Me.cmbMacroCell.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMacroCell.TabIndex = 0
        Me.cmbMacroCell.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMacroCell.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMacroCell.CausesValidation = True
        Me.cmbMacroCell.Enabled = True
        Me.cmbMacroCell.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMacroCell.IntegralHeight = True
        Me.cmbMacroCell.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMacroCell.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMacroCell.Sorted = False
        Me.cmbMacroCell.TabStop = True
        Me.cmbMacroCell.Visible = True
        Me.cmbMacroCell.Name = "cmbMacroCell"
        '
        'Label1
        '
        Me.Label1.Text = "Select Macro Budget Layer:"
        Me.Label1.Size = New System.Drawing.Size(187, 16)
        Me.Label1.Location = New System.Drawing.Point(6, 2)
        Me.Label1.TabIndex = 1
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        '
        'frmRemoveMacro
        '
        Me.Controls.Add(btnRemove)
        Me.Controls.Add(cmbMacroCell)
        Me.Controls.Add(Label1)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
