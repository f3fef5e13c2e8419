<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddCells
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
	Public WithEvents cmbChildLayers As System.Windows.Forms.ComboBox
	Public WithEvents chRelatedMicro As System.Windows.Forms.CheckBox
	Public WithEvents lblcmbMicro As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents chDeleteAllGraphics As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmbBudget As System.Windows.Forms.ComboBox
	Public WithEvents btnAdd As System.Windows.Forms.Button
	Public WithEvents optAllGraphics As System.Windows.Forms.RadioButton
	Public WithEvents optSelGraphics As System.Windows.Forms.RadioButton
	Public WithEvents frmGraphics As System.Windows.Forms.GroupBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddCells))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.cmbChildLayers = New System.Windows.Forms.ComboBox
		Me.chRelatedMicro = New System.Windows.Forms.CheckBox
		Me.lblcmbMicro = New System.Windows.Forms.Label
		Me.chDeleteAllGraphics = New System.Windows.Forms.CheckBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmbBudget = New System.Windows.Forms.ComboBox
		Me.btnAdd = New System.Windows.Forms.Button
		Me.frmGraphics = New System.Windows.Forms.GroupBox
		Me.optAllGraphics = New System.Windows.Forms.RadioButton
		Me.optSelGraphics = New System.Windows.Forms.RadioButton
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.frmGraphics.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.cmbChildLayers)
		Me.Frame1.Controls.Add(Me.chRelatedMicro)
		Me.Frame1.Controls.Add(Me.lblcmbMicro)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(21, 93)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(212, 90)
		Me.Frame1.TabIndex = 10
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Macro Cell Layer Options"
		'
		'cmbChildLayers
		'
		Me.cmbChildLayers.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.cmbChildLayers.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbChildLayers.Enabled = False
		Me.cmbChildLayers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbChildLayers.ForeColor = System.Drawing.SystemColors.MenuText
		Me.cmbChildLayers.Location = New System.Drawing.Point(26, 56)
		Me.cmbChildLayers.Name = "cmbChildLayers"
		Me.cmbChildLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbChildLayers.Size = New System.Drawing.Size(153, 22)
		Me.cmbChildLayers.TabIndex = 12
		'
		'chRelatedMicro
		'
		Me.chRelatedMicro.BackColor = System.Drawing.SystemColors.Control
		Me.chRelatedMicro.Cursor = System.Windows.Forms.Cursors.Default
		Me.chRelatedMicro.Enabled = False
		Me.chRelatedMicro.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chRelatedMicro.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chRelatedMicro.Location = New System.Drawing.Point(8, 16)
		Me.chRelatedMicro.Name = "chRelatedMicro"
		Me.chRelatedMicro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chRelatedMicro.Size = New System.Drawing.Size(169, 25)
		Me.chRelatedMicro.TabIndex = 11
		Me.chRelatedMicro.Text = "Check if adding to Macro Layer"
		Me.chRelatedMicro.UseVisualStyleBackColor = False
		'
		'lblcmbMicro
		'
		Me.lblcmbMicro.BackColor = System.Drawing.SystemColors.Control
		Me.lblcmbMicro.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblcmbMicro.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblcmbMicro.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblcmbMicro.Location = New System.Drawing.Point(24, 40)
		Me.lblcmbMicro.Name = "lblcmbMicro"
		Me.lblcmbMicro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblcmbMicro.Size = New System.Drawing.Size(153, 17)
		Me.lblcmbMicro.TabIndex = 14
		Me.lblcmbMicro.Text = "Micro Budget Cell Layer:"
		'
		'chDeleteAllGraphics
		'
		Me.chDeleteAllGraphics.BackColor = System.Drawing.SystemColors.Control
		Me.chDeleteAllGraphics.Checked = True
		Me.chDeleteAllGraphics.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chDeleteAllGraphics.Cursor = System.Windows.Forms.Cursors.Default
		Me.chDeleteAllGraphics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chDeleteAllGraphics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chDeleteAllGraphics.Location = New System.Drawing.Point(25, 287)
		Me.chDeleteAllGraphics.Name = "chDeleteAllGraphics"
		Me.chDeleteAllGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chDeleteAllGraphics.Size = New System.Drawing.Size(204, 23)
		Me.chDeleteAllGraphics.TabIndex = 6
		Me.chDeleteAllGraphics.Text = "Delete All Graphics after Conversion"
		Me.chDeleteAllGraphics.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(132, 349)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(105, 25)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmbBudget
		'
		Me.cmbBudget.BackColor = System.Drawing.SystemColors.Window
		Me.cmbBudget.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbBudget.Enabled = False
		Me.cmbBudget.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbBudget.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbBudget.Location = New System.Drawing.Point(21, 37)
		Me.cmbBudget.Name = "cmbBudget"
		Me.cmbBudget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbBudget.Size = New System.Drawing.Size(212, 22)
		Me.cmbBudget.TabIndex = 2
		'
		'btnAdd
		'
		Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnAdd.BackColor = System.Drawing.SystemColors.Control
		Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnAdd.Enabled = False
		Me.btnAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnAdd.Location = New System.Drawing.Point(10, 349)
		Me.btnAdd.Name = "btnAdd"
		Me.btnAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnAdd.Size = New System.Drawing.Size(105, 25)
		Me.btnAdd.TabIndex = 1
		Me.btnAdd.Text = "&Add Graphics"
		Me.btnAdd.UseVisualStyleBackColor = False
		'
		'frmGraphics
		'
		Me.frmGraphics.BackColor = System.Drawing.SystemColors.Control
		Me.frmGraphics.Controls.Add(Me.optAllGraphics)
		Me.frmGraphics.Controls.Add(Me.optSelGraphics)
		Me.frmGraphics.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmGraphics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frmGraphics.Location = New System.Drawing.Point(21, 214)
		Me.frmGraphics.Name = "frmGraphics"
		Me.frmGraphics.Padding = New System.Windows.Forms.Padding(0)
		Me.frmGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmGraphics.Size = New System.Drawing.Size(212, 98)
		Me.frmGraphics.TabIndex = 7
		Me.frmGraphics.TabStop = False
		Me.frmGraphics.Text = "Graphic Conversion Options"
		'
		'optAllGraphics
		'
		Me.optAllGraphics.BackColor = System.Drawing.SystemColors.Control
		Me.optAllGraphics.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAllGraphics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAllGraphics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAllGraphics.Location = New System.Drawing.Point(8, 16)
		Me.optAllGraphics.Name = "optAllGraphics"
		Me.optAllGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAllGraphics.Size = New System.Drawing.Size(121, 17)
		Me.optAllGraphics.TabIndex = 9
		Me.optAllGraphics.TabStop = True
		Me.optAllGraphics.Text = "All Graphics"
		Me.optAllGraphics.UseVisualStyleBackColor = False
		'
		'optSelGraphics
		'
		Me.optSelGraphics.BackColor = System.Drawing.SystemColors.Control
		Me.optSelGraphics.Checked = True
		Me.optSelGraphics.Cursor = System.Windows.Forms.Cursors.Default
		Me.optSelGraphics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optSelGraphics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optSelGraphics.Location = New System.Drawing.Point(8, 32)
		Me.optSelGraphics.Name = "optSelGraphics"
		Me.optSelGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optSelGraphics.Size = New System.Drawing.Size(153, 17)
		Me.optSelGraphics.TabIndex = 8
		Me.optSelGraphics.TabStop = True
		Me.optSelGraphics.Text = "Selected Graphics"
		Me.optSelGraphics.UseVisualStyleBackColor = False
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(14, 398)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(201, 42)
		Me.Label2.TabIndex = 3
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(22, 21)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(178, 36)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Select Layer to Edit:"
		'
		'frmAddCells
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(249, 386)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.chDeleteAllGraphics)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmbBudget)
		Me.Controls.Add(Me.btnAdd)
		Me.Controls.Add(Me.frmGraphics)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(373, 362)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAddCells"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Add Graphics to Layer"
		Me.Frame1.ResumeLayout(False)
		Me.frmGraphics.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
