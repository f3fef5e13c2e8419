<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewBudget
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents chDeleteAllGraphics As System.Windows.Forms.CheckBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmbLayer As System.Windows.Forms.ComboBox
    Public WithEvents optMacro As System.Windows.Forms.RadioButton
    Public WithEvents optMicro As System.Windows.Forms.RadioButton
    Public WithEvents lblMicroLayer As System.Windows.Forms.Label
    Public WithEvents frmType As System.Windows.Forms.GroupBox
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents tbFileName As System.Windows.Forms.TextBox
    Public WithEvents cmbAltName As System.Windows.Forms.ComboBox
    Public WithEvents btnCreateLayer As System.Windows.Forms.Button
    Public WithEvents optSelGraphics As System.Windows.Forms.RadioButton
    Public WithEvents optAllGraphics As System.Windows.Forms.RadioButton
    Public WithEvents frmGraphics As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewBudget))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chDeleteAllGraphics = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.frmType = New System.Windows.Forms.GroupBox
        Me.cmbLayer = New System.Windows.Forms.ComboBox
        Me.optMacro = New System.Windows.Forms.RadioButton
        Me.optMicro = New System.Windows.Forms.RadioButton
        Me.lblMicroLayer = New System.Windows.Forms.Label
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.tbFileName = New System.Windows.Forms.TextBox
        Me.cmbAltName = New System.Windows.Forms.ComboBox
        Me.btnCreateLayer = New System.Windows.Forms.Button
        Me.frmGraphics = New System.Windows.Forms.GroupBox
        Me.optSelGraphics = New System.Windows.Forms.RadioButton
        Me.optAllGraphics = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.frmType.SuspendLayout()
        Me.frmGraphics.SuspendLayout()
        Me.SuspendLayout()
        '
        'chDeleteAllGraphics
        '
        Me.chDeleteAllGraphics.BackColor = System.Drawing.SystemColors.Control
        Me.chDeleteAllGraphics.Checked = True
        Me.chDeleteAllGraphics.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chDeleteAllGraphics.Cursor = System.Windows.Forms.Cursors.Default
        Me.chDeleteAllGraphics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chDeleteAllGraphics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chDeleteAllGraphics.Location = New System.Drawing.Point(251, 21)
        Me.chDeleteAllGraphics.Name = "chDeleteAllGraphics"
        Me.chDeleteAllGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chDeleteAllGraphics.Size = New System.Drawing.Size(220, 25)
        Me.chDeleteAllGraphics.TabIndex = 16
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
        Me.cmdCancel.Location = New System.Drawing.Point(377, 274)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(113, 25)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmType
        '
        Me.frmType.BackColor = System.Drawing.SystemColors.Control
        Me.frmType.Controls.Add(Me.cmbLayer)
        Me.frmType.Controls.Add(Me.optMacro)
        Me.frmType.Controls.Add(Me.optMicro)
        Me.frmType.Controls.Add(Me.lblMicroLayer)
        Me.frmType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmType.Location = New System.Drawing.Point(8, 49)
        Me.frmType.Name = "frmType"
        Me.frmType.Padding = New System.Windows.Forms.Padding(0)
        Me.frmType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmType.Size = New System.Drawing.Size(483, 78)
        Me.frmType.TabIndex = 8
        Me.frmType.TabStop = False
        Me.frmType.Text = "Budget Layer Type:"
        '
        'cmbLayer
        '
        Me.cmbLayer.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.cmbLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLayer.Enabled = False
        Me.cmbLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLayer.ForeColor = System.Drawing.SystemColors.MenuText
        Me.cmbLayer.Location = New System.Drawing.Point(267, 42)
        Me.cmbLayer.Name = "cmbLayer"
        Me.cmbLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLayer.Size = New System.Drawing.Size(142, 22)
        Me.cmbLayer.TabIndex = 14
        '
        'optMacro
        '
        Me.optMacro.BackColor = System.Drawing.SystemColors.Control
        Me.optMacro.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMacro.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMacro.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMacro.Location = New System.Drawing.Point(45, 44)
        Me.optMacro.Name = "optMacro"
        Me.optMacro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMacro.Size = New System.Drawing.Size(57, 25)
        Me.optMacro.TabIndex = 10
        Me.optMacro.TabStop = True
        Me.optMacro.Text = "Macro"
        Me.optMacro.UseVisualStyleBackColor = False
        '
        'optMicro
        '
        Me.optMicro.BackColor = System.Drawing.SystemColors.Control
        Me.optMicro.Checked = True
        Me.optMicro.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMicro.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMicro.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMicro.Location = New System.Drawing.Point(45, 17)
        Me.optMicro.Name = "optMicro"
        Me.optMicro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMicro.Size = New System.Drawing.Size(105, 25)
        Me.optMicro.TabIndex = 2
        Me.optMicro.TabStop = True
        Me.optMicro.Text = "Micro"
        Me.optMicro.UseVisualStyleBackColor = False
        '
        'lblMicroLayer
        '
        Me.lblMicroLayer.BackColor = System.Drawing.SystemColors.Control
        Me.lblMicroLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMicroLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMicroLayer.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.lblMicroLayer.Location = New System.Drawing.Point(248, 22)
        Me.lblMicroLayer.Name = "lblMicroLayer"
        Me.lblMicroLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMicroLayer.Size = New System.Drawing.Size(145, 33)
        Me.lblMicroLayer.TabIndex = 1
        Me.lblMicroLayer.Text = "Select Related Cell Layer:"
        '
        'CommonDialog1Save
        '
        Me.CommonDialog1Save.DefaultExt = "shp"
        Me.CommonDialog1Save.FileName = "newlayer"
        Me.CommonDialog1Save.Title = "Select New Layer Folder and Name"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(377, 225)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(113, 25)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "&Browse ..."
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'tbFileName
        '
        Me.tbFileName.AcceptsReturn = True
        Me.tbFileName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbFileName.BackColor = System.Drawing.SystemColors.Window
        Me.tbFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbFileName.Location = New System.Drawing.Point(8, 227)
        Me.tbFileName.MaxLength = 0
        Me.tbFileName.Name = "tbFileName"
        Me.tbFileName.ReadOnly = True
        Me.tbFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbFileName.Size = New System.Drawing.Size(363, 20)
        Me.tbFileName.TabIndex = 3
        '
        'cmbAltName
        '
        Me.cmbAltName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAltName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAltName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAltName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAltName.Location = New System.Drawing.Point(120, 13)
        Me.cmbAltName.Name = "cmbAltName"
        Me.cmbAltName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAltName.Size = New System.Drawing.Size(145, 22)
        Me.cmbAltName.Sorted = True
        Me.cmbAltName.TabIndex = 0
        '
        'btnCreateLayer
        '
        Me.btnCreateLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreateLayer.BackColor = System.Drawing.SystemColors.Control
        Me.btnCreateLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCreateLayer.Enabled = False
        Me.btnCreateLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCreateLayer.Location = New System.Drawing.Point(258, 274)
        Me.btnCreateLayer.Name = "btnCreateLayer"
        Me.btnCreateLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCreateLayer.Size = New System.Drawing.Size(113, 25)
        Me.btnCreateLayer.TabIndex = 0
        Me.btnCreateLayer.Text = "Create &New Layer"
        Me.btnCreateLayer.UseVisualStyleBackColor = False
        '
        'frmGraphics
        '
        Me.frmGraphics.BackColor = System.Drawing.SystemColors.Control
        Me.frmGraphics.Controls.Add(Me.chDeleteAllGraphics)
        Me.frmGraphics.Controls.Add(Me.optSelGraphics)
        Me.frmGraphics.Controls.Add(Me.optAllGraphics)
        Me.frmGraphics.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmGraphics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmGraphics.Location = New System.Drawing.Point(8, 133)
        Me.frmGraphics.Name = "frmGraphics"
        Me.frmGraphics.Padding = New System.Windows.Forms.Padding(0)
        Me.frmGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmGraphics.Size = New System.Drawing.Size(481, 65)
        Me.frmGraphics.TabIndex = 17
        Me.frmGraphics.TabStop = False
        Me.frmGraphics.Text = "Graphic Conversion Options"
        '
        'optSelGraphics
        '
        Me.optSelGraphics.BackColor = System.Drawing.SystemColors.Control
        Me.optSelGraphics.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSelGraphics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelGraphics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSelGraphics.Location = New System.Drawing.Point(45, 39)
        Me.optSelGraphics.Name = "optSelGraphics"
        Me.optSelGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSelGraphics.Size = New System.Drawing.Size(153, 17)
        Me.optSelGraphics.TabIndex = 19
        Me.optSelGraphics.TabStop = True
        Me.optSelGraphics.Text = "Selected Graphics"
        Me.optSelGraphics.UseVisualStyleBackColor = False
        '
        'optAllGraphics
        '
        Me.optAllGraphics.BackColor = System.Drawing.SystemColors.Control
        Me.optAllGraphics.Checked = True
        Me.optAllGraphics.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAllGraphics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllGraphics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAllGraphics.Location = New System.Drawing.Point(45, 16)
        Me.optAllGraphics.Name = "optAllGraphics"
        Me.optAllGraphics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAllGraphics.Size = New System.Drawing.Size(121, 17)
        Me.optAllGraphics.TabIndex = 18
        Me.optAllGraphics.TabStop = True
        Me.optAllGraphics.Text = "All Graphics"
        Me.optAllGraphics.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 207)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "New Layer Name:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(137, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select Alternative:"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmNewBudget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(498, 311)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.tbFileName)
        Me.Controls.Add(Me.frmType)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.cmbAltName)
        Me.Controls.Add(Me.btnCreateLayer)
        Me.Controls.Add(Me.frmGraphics)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(354, 314)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewBudget"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Convert Graphics to SBAS Layer"
        Me.frmType.ResumeLayout(False)
        Me.frmGraphics.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
