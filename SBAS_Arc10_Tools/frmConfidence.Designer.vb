<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfidence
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
	Public WithEvents _optConf_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optConf_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optConf_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optConf_3 As System.Windows.Forms.RadioButton
	Public WithEvents ConfidenceGroup As System.Windows.Forms.GroupBox
	Public WithEvents cmdShow As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents cmbLayer As System.Windows.Forms.ComboBox
	Public WithEvents lstValues As System.Windows.Forms.ListBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ConfidenceGroup = New System.Windows.Forms.GroupBox
        Me._optConf_0 = New System.Windows.Forms.RadioButton
        Me._optConf_1 = New System.Windows.Forms.RadioButton
        Me._optConf_2 = New System.Windows.Forms.RadioButton
        Me._optConf_3 = New System.Windows.Forms.RadioButton
        Me.cmdShow = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.cmbLayer = New System.Windows.Forms.ComboBox
        Me.lstValues = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ConfidenceGroup.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ConfidenceGroup
        '
        Me.ConfidenceGroup.BackColor = System.Drawing.SystemColors.Control
        Me.ConfidenceGroup.Controls.Add(Me._optConf_0)
        Me.ConfidenceGroup.Controls.Add(Me._optConf_1)
        Me.ConfidenceGroup.Controls.Add(Me._optConf_2)
        Me.ConfidenceGroup.Controls.Add(Me._optConf_3)
        Me.ConfidenceGroup.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfidenceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConfidenceGroup.Location = New System.Drawing.Point(16, 184)
        Me.ConfidenceGroup.Name = "ConfidenceGroup"
        Me.ConfidenceGroup.Padding = New System.Windows.Forms.Padding(0)
        Me.ConfidenceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConfidenceGroup.Size = New System.Drawing.Size(193, 121)
        Me.ConfidenceGroup.TabIndex = 8
        Me.ConfidenceGroup.TabStop = False
        Me.ConfidenceGroup.Text = "New Value:"
        '
        '_optConf_0
        '
        Me._optConf_0.BackColor = System.Drawing.SystemColors.Control
        Me._optConf_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConf_0.Enabled = False
        Me._optConf_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConf_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optConf_0.Location = New System.Drawing.Point(48, 16)
        Me._optConf_0.Name = "_optConf_0"
        Me._optConf_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConf_0.Size = New System.Drawing.Size(97, 25)
        Me._optConf_0.TabIndex = 12
        Me._optConf_0.TabStop = True
        Me._optConf_0.Text = "High"
        Me._optConf_0.UseVisualStyleBackColor = False
        '
        '_optConf_1
        '
        Me._optConf_1.BackColor = System.Drawing.SystemColors.Control
        Me._optConf_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConf_1.Enabled = False
        Me._optConf_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConf_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optConf_1.Location = New System.Drawing.Point(48, 40)
        Me._optConf_1.Name = "_optConf_1"
        Me._optConf_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConf_1.Size = New System.Drawing.Size(97, 25)
        Me._optConf_1.TabIndex = 11
        Me._optConf_1.TabStop = True
        Me._optConf_1.Text = "Medium"
        Me._optConf_1.UseVisualStyleBackColor = False
        '
        '_optConf_2
        '
        Me._optConf_2.BackColor = System.Drawing.SystemColors.Control
        Me._optConf_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConf_2.Enabled = False
        Me._optConf_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConf_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optConf_2.Location = New System.Drawing.Point(48, 64)
        Me._optConf_2.Name = "_optConf_2"
        Me._optConf_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConf_2.Size = New System.Drawing.Size(97, 25)
        Me._optConf_2.TabIndex = 10
        Me._optConf_2.TabStop = True
        Me._optConf_2.Text = "Low"
        Me._optConf_2.UseVisualStyleBackColor = False
        '
        '_optConf_3
        '
        Me._optConf_3.BackColor = System.Drawing.SystemColors.Control
        Me._optConf_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConf_3.Enabled = False
        Me._optConf_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConf_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optConf_3.Location = New System.Drawing.Point(48, 88)
        Me._optConf_3.Name = "_optConf_3"
        Me._optConf_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConf_3.Size = New System.Drawing.Size(97, 25)
        Me._optConf_3.TabIndex = 9
        Me._optConf_3.TabStop = True
        Me._optConf_3.Text = "No Data"
        Me._optConf_3.UseVisualStyleBackColor = False
        '
        'cmdShow
        '
        Me.cmdShow.BackColor = System.Drawing.SystemColors.Control
        Me.cmdShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdShow.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShow.Location = New System.Drawing.Point(32, 344)
        Me.cmdShow.Name = "cmdShow"
        Me.cmdShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdShow.Size = New System.Drawing.Size(153, 25)
        Me.cmdShow.TabIndex = 2
        Me.cmdShow.Text = "Show Confidence Layer"
        Me.cmdShow.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(112, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Enabled = False
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(32, 312)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(73, 25)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "Set"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmbLayer)
        Me.Frame1.Controls.Add(Me.lstValues)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(193, 161)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Feature"
        '
        'cmbLayer
        '
        Me.cmbLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLayer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLayer.Location = New System.Drawing.Point(8, 32)
        Me.cmbLayer.Name = "cmbLayer"
        Me.cmbLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLayer.Size = New System.Drawing.Size(177, 22)
        Me.cmbLayer.TabIndex = 5
        '
        'lstValues
        '
        Me.lstValues.BackColor = System.Drawing.SystemColors.Window
        Me.lstValues.ColumnWidth = 169
        Me.lstValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstValues.Enabled = False
        Me.lstValues.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstValues.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstValues.ItemHeight = 14
        Me.lstValues.Location = New System.Drawing.Point(8, 72)
        Me.lstValues.MultiColumn = True
        Me.lstValues.Name = "lstValues"
        Me.lstValues.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstValues.Size = New System.Drawing.Size(169, 74)
        Me.lstValues.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 17)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select Layer:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(121, 17)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Select Record to Edit:"
        '
        'frmConfidence
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(228, 390)
        Me.Controls.Add(Me.ConfidenceGroup)
        Me.Controls.Add(Me.cmdShow)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 27)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfidence"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Confidence Levels"
        Me.ConfidenceGroup.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
