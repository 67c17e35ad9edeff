<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNLMSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNLMSetup))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.txtHostName = New System.Windows.Forms.TextBox()
        Me.txtNLMIP = New System.Windows.Forms.TextBox()
        Me.optSpecifyHostname = New System.Windows.Forms.RadioButton()
        Me.optNLMSpecify = New System.Windows.Forms.RadioButton()
        Me.optNLMAuto = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.btnOk)
        Me.GroupBox1.Controls.Add(Me.txtHostName)
        Me.GroupBox1.Controls.Add(Me.txtNLMIP)
        Me.GroupBox1.Controls.Add(Me.optSpecifyHostname)
        Me.GroupBox1.Controls.Add(Me.optNLMSpecify)
        Me.GroupBox1.Controls.Add(Me.optNLMAuto)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(455, 198)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(334, 81)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 36)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(334, 20)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(112, 36)
        Me.btnOk.TabIndex = 19
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'txtHostName
        '
        Me.txtHostName.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHostName.Location = New System.Drawing.Point(25, 156)
        Me.txtHostName.Name = "txtHostName"
        Me.txtHostName.Size = New System.Drawing.Size(421, 27)
        Me.txtHostName.TabIndex = 18
        '
        'txtNLMIP
        '
        Me.txtNLMIP.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNLMIP.Location = New System.Drawing.Point(25, 90)
        Me.txtNLMIP.Name = "txtNLMIP"
        Me.txtNLMIP.Size = New System.Drawing.Size(197, 27)
        Me.txtNLMIP.TabIndex = 17
        Me.txtNLMIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'optSpecifyHostname
        '
        Me.optSpecifyHostname.AutoSize = True
        Me.optSpecifyHostname.Location = New System.Drawing.Point(10, 132)
        Me.optSpecifyHostname.Name = "optSpecifyHostname"
        Me.optSpecifyHostname.Size = New System.Drawing.Size(213, 18)
        Me.optSpecifyHostname.TabIndex = 16
        Me.optSpecifyHostname.TabStop = True
        Me.optSpecifyHostname.Text = "Specify license manager hostname"
        Me.optSpecifyHostname.UseVisualStyleBackColor = True
        '
        'optNLMSpecify
        '
        Me.optNLMSpecify.AutoSize = True
        Me.optNLMSpecify.Location = New System.Drawing.Point(10, 65)
        Me.optNLMSpecify.Name = "optNLMSpecify"
        Me.optNLMSpecify.Size = New System.Drawing.Size(215, 18)
        Me.optNLMSpecify.TabIndex = 15
        Me.optNLMSpecify.TabStop = True
        Me.optNLMSpecify.Text = "Specify license manager IP address"
        Me.optNLMSpecify.UseVisualStyleBackColor = True
        '
        'optNLMAuto
        '
        Me.optNLMAuto.AutoSize = True
        Me.optNLMAuto.Location = New System.Drawing.Point(10, 20)
        Me.optNLMAuto.Name = "optNLMAuto"
        Me.optNLMAuto.Size = New System.Drawing.Size(212, 18)
        Me.optNLMAuto.TabIndex = 14
        Me.optNLMAuto.TabStop = True
        Me.optNLMAuto.Text = "Find license manager automatically"
        Me.optNLMAuto.UseVisualStyleBackColor = True
        '
        'FrmNLMSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(469, 211)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(485, 250)
        Me.MinimumSize = New System.Drawing.Size(485, 250)
        Me.Name = "FrmNLMSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Network License Manager Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents txtHostName As TextBox
    Friend WithEvents txtNLMIP As TextBox
    Friend WithEvents optSpecifyHostname As RadioButton
    Friend WithEvents optNLMSpecify As RadioButton
    Friend WithEvents optNLMAuto As RadioButton
End Class
