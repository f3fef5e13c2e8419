<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAltCopy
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
	Public WithEvents btnCopy As System.Windows.Forms.Button
	Public WithEvents cmbAlts As System.Windows.Forms.ComboBox
	Public WithEvents tbFluxLayer As System.Windows.Forms.TextBox
	Public WithEvents tbCellLayer As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents frmAlt As System.Windows.Forms.GroupBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAltCopy))
Me.components = New System.ComponentModel.Container()
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.btnCopy = New System.Windows.Forms.Button()
Me.cmbAlts = New System.Windows.Forms.ComboBox()
Me.frmAlt = New System.Windows.Forms.GroupBox()
Me.tbFluxLayer = New System.Windows.Forms.TextBox()
Me.tbCellLayer = New System.Windows.Forms.TextBox()
Me.Label3 = New System.Windows.Forms.Label()
Me.Label2 = New System.Windows.Forms.Label()
Me.Label5 = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.frmAlt.SuspendLayout()
Me.SuspendLayout()
Me.ToolTip1.Active = True
Me.Text = "Copy Alternative"
Me.ClientSize = New System.Drawing.Size(314, 247)
Me.Location = New System.Drawing.Point(4, 30)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Control
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
Me.ControlBox = True
Me.Enabled = True
Me.KeyPreview = False
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = True
Me.HelpButton = False
Me.WindowState = System.Windows.Forms.FormWindowState.Normal
Me.Name = "frmAltCopy"
Me.btnCopy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.btnCopy.Text = "Copy"
Me.btnCopy.Enabled = False
Me.btnCopy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btnCopy.Size = New System.Drawing.Size(97, 25)
Me.btnCopy.Location = New System.Drawing.Point(192, 32)
Me.btnCopy.TabIndex = 8
Me.btnCopy.BackColor = System.Drawing.SystemColors.Control
Me.btnCopy.CausesValidation = True
Me.btnCopy.ForeColor = System.Drawing.SystemColors.ControlText
Me.btnCopy.Cursor = System.Windows.Forms.Cursors.Default
Me.btnCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.btnCopy.TabStop = True
Me.btnCopy.Name = "btnCopy"
Me.cmbAlts.Size = New System.Drawing.Size(177, 21)
Me.cmbAlts.Location = New System.Drawing.Point(8, 32)
Me.cmbAlts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.cmbAlts.TabIndex = 6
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
Me.frmAlt.Text = "Selected Alternative Properties:"
Me.frmAlt.Size = New System.Drawing.Size(289, 89)
Me.frmAlt.Location = New System.Drawing.Point(8, 72)
Me.frmAlt.TabIndex = 1
Me.frmAlt.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.frmAlt.BackColor = System.Drawing.SystemColors.Control
Me.frmAlt.Enabled = True
Me.frmAlt.ForeColor = System.Drawing.SystemColors.ControlText
Me.frmAlt.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.frmAlt.Visible = True
Me.frmAlt.Padding = New System.Windows.Forms.Padding(0)
Me.frmAlt.Name = "frmAlt"
Me.tbFluxLayer.AutoSize = False
Me.tbFluxLayer.Size = New System.Drawing.Size(145, 19)
Me.tbFluxLayer.Location = New System.Drawing.Point(112, 48)
Me.tbFluxLayer.ReadOnly = True
Me.tbFluxLayer.TabIndex = 5
Me.tbFluxLayer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.tbFluxLayer.AcceptsReturn = True
Me.tbFluxLayer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
Me.tbFluxLayer.BackColor = System.Drawing.SystemColors.Window
Me.tbFluxLayer.CausesValidation = True
Me.tbFluxLayer.Enabled = True
Me.tbFluxLayer.ForeColor = System.Drawing.SystemColors.WindowText
Me.tbFluxLayer.HideSelection = True
Me.tbFluxLayer.MaxLength = 0
Me.tbFluxLayer.Cursor = System.Windows.Forms.Cursors.IBeam
Me.tbFluxLayer.MultiLine = False
Me.tbFluxLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.tbFluxLayer.ScrollBars = System.Windows.Forms.ScrollBars.None
Me.tbFluxLayer.TabStop = True
Me.tbFluxLayer.Visible = True
Me.tbFluxLayer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me.tbFluxLayer.Name = "tbFluxLayer"
Me.tbCellLayer.AutoSize = False
Me.tbCellLayer.Size = New System.Drawing.Size(145, 19)
Me.tbCellLayer.Location = New System.Drawing.Point(112, 24)
Me.tbCellLayer.ReadOnly = True
Me.tbCellLayer.TabIndex = 4
Me.tbCellLayer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.tbCellLayer.AcceptsReturn = True
Me.tbCellLayer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
Me.tbCellLayer.BackColor = System.Drawing.SystemColors.Window
Me.tbCellLayer.CausesValidation = True
Me.tbCellLayer.Enabled = True
Me.tbCellLayer.ForeColor = System.Drawing.SystemColors.WindowText
Me.tbCellLayer.HideSelection = True
Me.tbCellLayer.MaxLength = 0
Me.tbCellLayer.Cursor = System.Windows.Forms.Cursors.IBeam
Me.tbCellLayer.MultiLine = False
Me.tbCellLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.tbCellLayer.ScrollBars = System.Windows.Forms.ScrollBars.None
Me.tbCellLayer.TabStop = True
Me.tbCellLayer.Visible = True
Me.tbCellLayer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me.tbCellLayer.Name = "tbCellLayer"
Me.Label3.Text = "Flux Layer Name:"
Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label3.Size = New System.Drawing.Size(113, 17)
Me.Label3.Location = New System.Drawing.Point(8, 48)
Me.Label3.TabIndex = 3
Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
Me.Label3.BackColor = System.Drawing.SystemColors.Control
Me.Label3.Enabled = True
Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.UseMnemonic = True
Me.Label3.Visible = True
Me.Label3.AutoSize = False
Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.Label3.Name = "Label3"
Me.Label2.Text = "Cell Layer Name:"
Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label2.Size = New System.Drawing.Size(97, 17)
Me.Label2.Location = New System.Drawing.Point(8, 24)
Me.Label2.TabIndex = 2
Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Enabled = True
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.UseMnemonic = True
Me.Label2.Visible = True
Me.Label2.AutoSize = False
Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.Label2.Name = "Label2"
Me.Label5.Text = "Select Alternative to Copy:"
Me.Label5.Size = New System.Drawing.Size(217, 17)
Me.Label5.Location = New System.Drawing.Point(8, 16)
Me.Label5.TabIndex = 7
Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopLeft
Me.Label5.BackColor = System.Drawing.SystemColors.Control
Me.Label5.Enabled = True
Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label5.UseMnemonic = True
Me.Label5.Visible = True
Me.Label5.AutoSize = False
Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.Label5.Name = "Label5"
Me.Label1.Text = "SBAS alternatives represent a set of conditions for a given point in time.  Geogr"& _ 
"aphically, condition data is attached to cells and fluxes.  Use this tool to copy"& _ 
" a set of cells and fluxes for a selected alternative loaded in your session."
Me.Label1.Size = New System.Drawing.Size(289, 65)
Me.Label1.Location = New System.Drawing.Point(8, 176)
Me.Label1.TabIndex = 0
Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
Me.Controls.Add(btnCopy)
Me.Controls.Add(cmbAlts)
Me.Controls.Add(frmAlt)
Me.Controls.Add(Label5)
Me.Controls.Add(Label1)
Me.frmAlt.Controls.Add(tbFluxLayer)
Me.frmAlt.Controls.Add(tbCellLayer)
Me.frmAlt.Controls.Add(Label3)
Me.frmAlt.Controls.Add(Label2)
Me.frmAlt.ResumeLayout(False)
Me.ResumeLayout(False)
Me.PerformLayout()
	End Sub
#End Region 
End Class
