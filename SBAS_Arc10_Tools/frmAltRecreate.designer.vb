<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAltRecreate
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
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
	Public WithEvents cmdRecreate As System.Windows.Forms.Button
	Public WithEvents tbNewAlt As System.Windows.Forms.TextBox
	Public WithEvents cmbAlts As System.Windows.Forms.ComboBox
	Public WithEvents optAltExisting As System.Windows.Forms.RadioButton
	Public WithEvents optAltNew As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAltRecreate))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdRecreate = New System.Windows.Forms.Button()
		Me.tbNewAlt = New System.Windows.Forms.TextBox()
		Me.cmbAlts = New System.Windows.Forms.ComboBox()
		Me.optAltExisting = New System.Windows.Forms.RadioButton()
		Me.optAltNew = New System.Windows.Forms.RadioButton()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Recreate Alternative"
		Me.ClientSize = New System.Drawing.Size(315, 114)
		Me.Location = New System.Drawing.Point(4, 30)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmAltRecreate"
		'
		'cmdRecreate
		'
		Me.cmdRecreate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdRecreate.Text = "Populate Alternative"
		Me.cmdRecreate.Enabled = False
		Me.cmdRecreate.Size = New System.Drawing.Size(153, 25)
		Me.cmdRecreate.Location = New System.Drawing.Point(72, 72)
		Me.cmdRecreate.TabIndex = 4
		Me.cmdRecreate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRecreate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRecreate.CausesValidation = True
		Me.cmdRecreate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRecreate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRecreate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRecreate.TabStop = True
		Me.cmdRecreate.Name = "cmdRecreate"
		'
		'tbNewAlt
		'
		Me.tbNewAlt.AutoSize = False
		Me.tbNewAlt.Size = New System.Drawing.Size(161, 19)
		Me.tbNewAlt.Location = New System.Drawing.Point(136, 16)
		Me.tbNewAlt.TabIndex = 3
		Me.tbNewAlt.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbNewAlt.AcceptsReturn = True
		Me.tbNewAlt.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.tbNewAlt.BackColor = System.Drawing.SystemColors.Window
		Me.tbNewAlt.CausesValidation = True
		Me.tbNewAlt.Enabled = True
		Me.tbNewAlt.ForeColor = System.Drawing.SystemColors.WindowText
		Me.tbNewAlt.HideSelection = True
		Me.tbNewAlt.ReadOnly = False
		Me.tbNewAlt.MaxLength = 0
		Me.tbNewAlt.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.tbNewAlt.Multiline = False
		Me.tbNewAlt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tbNewAlt.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.tbNewAlt.TabStop = True
		Me.tbNewAlt.Visible = True
		Me.tbNewAlt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.tbNewAlt.Name = "tbNewAlt"
		'
		'cmbAlts
		'
		Me.cmbAlts.Size = New System.Drawing.Size(161, 21)
		Me.cmbAlts.Location = New System.Drawing.Point(136, 40)
		Me.cmbAlts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbAlts.TabIndex = 2
		Me.cmbAlts.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbAlts.BackColor = System.Drawing.SystemColors.Window
		Me.cmbAlts.CausesValidation = True
		Me.cmbAlts.Enabled = True
		Me.cmbAlts.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbAlts.IntegralHeight = True
		Me.cmbAlts.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbAlts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbAlts.Sorted = False
		Me.cmbAlts.TabStop = True
		Me.cmbAlts.Visible = True
		Me.cmbAlts.Name = "cmbAlts"
		'
		'optAltExisting
		'
		Me.optAltExisting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optAltExisting.Text = "Existing Alternative"
		Me.optAltExisting.Size = New System.Drawing.Size(137, 25)
		Me.optAltExisting.Location = New System.Drawing.Point(8, 40)
		Me.optAltExisting.TabIndex = 1
		Me.optAltExisting.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAltExisting.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optAltExisting.BackColor = System.Drawing.SystemColors.Control
		Me.optAltExisting.CausesValidation = True
		Me.optAltExisting.Enabled = True
		Me.optAltExisting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAltExisting.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAltExisting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAltExisting.Appearance = System.Windows.Forms.Appearance.Normal
		Me.optAltExisting.TabStop = True
		Me.optAltExisting.Checked = False
		Me.optAltExisting.Visible = True
		Me.optAltExisting.Name = "optAltExisting"
		'
		'optAltNew
		'
		Me.optAltNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optAltNew.Text = "New Alternative"
		Me.optAltNew.Size = New System.Drawing.Size(137, 25)
		Me.optAltNew.Location = New System.Drawing.Point(8, 16)
		Me.optAltNew.TabIndex = 0
		Me.optAltNew.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAltNew.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optAltNew.BackColor = System.Drawing.SystemColors.Control
		Me.optAltNew.CausesValidation = True
		Me.optAltNew.Enabled = True
		Me.optAltNew.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAltNew.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAltNew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAltNew.Appearance = System.Windows.Forms.Appearance.Normal
		Me.optAltNew.TabStop = True
		Me.optAltNew.Checked = False
		Me.optAltNew.Visible = True
		Me.optAltNew.Name = "optAltNew"
		Me.Controls.Add(cmdRecreate)
		Me.Controls.Add(tbNewAlt)
		Me.Controls.Add(cmbAlts)
		Me.Controls.Add(optAltExisting)
		Me.Controls.Add(optAltNew)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
