<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldInterchange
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
    Public WithEvents cmbConfidence As System.Windows.Forms.ComboBox
    Public WithEvents cmbFlux As System.Windows.Forms.ComboBox
    Public WithEvents cmbCell As System.Windows.Forms.ComboBox
    Public WithEvents cmdDefault As System.Windows.Forms.Button
    Public WithEvents cmdApply As System.Windows.Forms.Button
    Public WithEvents cmbSBASFile As System.Windows.Forms.ComboBox
    Public WithEvents cmbQValue As System.Windows.Forms.ComboBox
    Public WithEvents cmbResidual As System.Windows.Forms.ComboBox
    Public WithEvents cmbFeatName As System.Windows.Forms.ComboBox
    Public WithEvents cmbFeatID As System.Windows.Forms.ComboBox
    Public WithEvents cmbAltName As System.Windows.Forms.ComboBox
    Public WithEvents cmbAltID As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Line1 = New System.Windows.Forms.Label()
        Me.cmbConfidence = New System.Windows.Forms.ComboBox()
        Me.cmbFlux = New System.Windows.Forms.ComboBox()
        Me.cmbCell = New System.Windows.Forms.ComboBox()
        Me.cmdDefault = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmbSBASFile = New System.Windows.Forms.ComboBox()
        Me.cmbQValue = New System.Windows.Forms.ComboBox()
        Me.cmbResidual = New System.Windows.Forms.ComboBox()
        Me.cmbFeatName = New System.Windows.Forms.ComboBox()
        Me.cmbFeatID = New System.Windows.Forms.ComboBox()
        Me.cmbAltName = New System.Windows.Forms.ComboBox()
        Me.cmbAltID = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Line1.Name = "Line1"
        Me.Line1.Location = New System.Drawing.Point(16, 114)
        Me.Line1.Size = New System.Drawing.Size(296, 1)
        '
        'cmbConfidence
        '
        Me.cmbConfidence.BackColor = System.Drawing.SystemColors.Window
        Me.cmbConfidence.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbConfidence.Enabled = False
        Me.cmbConfidence.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbConfidence.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbConfidence.Location = New System.Drawing.Point(136, 216)
        Me.cmbConfidence.Name = "cmbConfidence"
        Me.cmbConfidence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbConfidence.Size = New System.Drawing.Size(177, 22)
        Me.cmbConfidence.TabIndex = 21
        '
        'cmbFlux
        '
        Me.cmbFlux.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFlux.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFlux.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFlux.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFlux.Location = New System.Drawing.Point(136, 88)
        Me.cmbFlux.Name = "cmbFlux"
        Me.cmbFlux.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFlux.Size = New System.Drawing.Size(177, 22)
        Me.cmbFlux.TabIndex = 20
        '
        'cmbCell
        '
        Me.cmbCell.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCell.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCell.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCell.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCell.Location = New System.Drawing.Point(136, 64)
        Me.cmbCell.Name = "cmbCell"
        Me.cmbCell.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCell.Size = New System.Drawing.Size(177, 22)
        Me.cmbCell.TabIndex = 19
        '
        'cmdDefault
        '
        Me.cmdDefault.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDefault.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDefault.Location = New System.Drawing.Point(176, 328)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDefault.Size = New System.Drawing.Size(105, 25)
        Me.cmdDefault.TabIndex = 16
        Me.cmdDefault.Text = "Defaults"
        Me.cmdDefault.UseVisualStyleBackColor = False
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(64, 328)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApply.Size = New System.Drawing.Size(105, 25)
        Me.cmdApply.TabIndex = 14
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmbSBASFile
        '
        Me.cmbSBASFile.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSBASFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSBASFile.Enabled = False
        Me.cmbSBASFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSBASFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSBASFile.Location = New System.Drawing.Point(136, 288)
        Me.cmbSBASFile.Name = "cmbSBASFile"
        Me.cmbSBASFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSBASFile.Size = New System.Drawing.Size(177, 22)
        Me.cmbSBASFile.TabIndex = 13
        '
        'cmbQValue
        '
        Me.cmbQValue.BackColor = System.Drawing.SystemColors.Window
        Me.cmbQValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbQValue.Enabled = False
        Me.cmbQValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbQValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbQValue.Location = New System.Drawing.Point(136, 264)
        Me.cmbQValue.Name = "cmbQValue"
        Me.cmbQValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbQValue.Size = New System.Drawing.Size(177, 22)
        Me.cmbQValue.TabIndex = 12
        '
        'cmbResidual
        '
        Me.cmbResidual.BackColor = System.Drawing.SystemColors.Window
        Me.cmbResidual.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbResidual.Enabled = False
        Me.cmbResidual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbResidual.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbResidual.Location = New System.Drawing.Point(136, 240)
        Me.cmbResidual.Name = "cmbResidual"
        Me.cmbResidual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbResidual.Size = New System.Drawing.Size(177, 22)
        Me.cmbResidual.TabIndex = 11
        '
        'cmbFeatName
        '
        Me.cmbFeatName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFeatName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFeatName.Enabled = False
        Me.cmbFeatName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFeatName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFeatName.Location = New System.Drawing.Point(136, 192)
        Me.cmbFeatName.Name = "cmbFeatName"
        Me.cmbFeatName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFeatName.Size = New System.Drawing.Size(177, 22)
        Me.cmbFeatName.TabIndex = 10
        '
        'cmbFeatID
        '
        Me.cmbFeatID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFeatID.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFeatID.Enabled = False
        Me.cmbFeatID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFeatID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFeatID.Location = New System.Drawing.Point(136, 168)
        Me.cmbFeatID.Name = "cmbFeatID"
        Me.cmbFeatID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFeatID.Size = New System.Drawing.Size(177, 22)
        Me.cmbFeatID.TabIndex = 9
        '
        'cmbAltName
        '
        Me.cmbAltName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAltName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAltName.Enabled = False
        Me.cmbAltName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAltName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAltName.Location = New System.Drawing.Point(136, 144)
        Me.cmbAltName.Name = "cmbAltName"
        Me.cmbAltName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAltName.Size = New System.Drawing.Size(177, 22)
        Me.cmbAltName.TabIndex = 8
        '
        'cmbAltID
        '
        Me.cmbAltID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAltID.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAltID.Enabled = False
        Me.cmbAltID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAltID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAltID.Location = New System.Drawing.Point(136, 120)
        Me.cmbAltID.Name = "cmbAltID"
        Me.cmbAltID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAltID.Size = New System.Drawing.Size(177, 22)
        Me.cmbAltID.TabIndex = 0
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(16, 224)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(113, 17)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Confidence Level:"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(16, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(73, 17)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Flux Layer:"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(16, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(105, 17)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Cell Layer:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(321, 49)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "The following fields are required for each layer (Cells and Fluxes) to be regist" & _
            "ered with the SBAS-A system.  Please fill out the form below to change the defaul" & _
            "t properties."
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(16, 296)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(97, 17)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Interchange File:"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(16, 272)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(121, 17)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "QValue (Fluxes Only):"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(16, 248)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(113, 17)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Residual (Cells Only):"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(16, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(121, 17)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "SBAS Feature Name:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(105, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "SBAS Feature ID:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Alternative Name:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Alternative ID:"
        '
        'frmFieldInterchange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(337, 370)
        Me.Controls.Add(Me.cmbConfidence)
        Me.Controls.Add(Me.cmbFlux)
        Me.Controls.Add(Me.cmbCell)
        Me.Controls.Add(Me.cmdDefault)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmbSBASFile)
        Me.Controls.Add(Me.cmbQValue)
        Me.Controls.Add(Me.cmbResidual)
        Me.Controls.Add(Me.cmbFeatName)
        Me.Controls.Add(Me.cmbFeatID)
        Me.Controls.Add(Me.cmbAltName)
        Me.Controls.Add(Me.cmbAltID)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Line1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 27)
        Me.Name = "frmFieldInterchange"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Attribute Interchange"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
