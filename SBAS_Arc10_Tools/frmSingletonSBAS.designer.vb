<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSingletonSBAS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)

            instance = Nothing 'this will cause a new instance at next request
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSingletonSBAS))
        Me.SBAS = New AxSBAS2001.AxSBAS2001Ctrl()
        CType(Me.SBAS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SBAS
        '
        Me.SBAS.Enabled = True
        Me.SBAS.Location = New System.Drawing.Point(12, 12)
        Me.SBAS.Name = "SBAS"
        Me.SBAS.OcxState = CType(resources.GetObject("SBAS.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SBAS.Size = New System.Drawing.Size(97, 65)
        Me.SBAS.TabIndex = 1
        '
        'singletonSBAS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Desktop
        Me.ClientSize = New System.Drawing.Size(128, 94)
        Me.Controls.Add(Me.SBAS)
        Me.Name = "singletonSBAS"
        Me.Text = "Blackbox"
        CType(Me.SBAS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents SBAS As AxSBAS2001.AxSBAS2001Ctrl

End Class
