<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm3DConnexionSetup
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
        Me.lblAxisHeader = New System.Windows.Forms.Label()
        Me.lblSpeedHeader = New System.Windows.Forms.Label()
        Me.lblFunction1 = New System.Windows.Forms.Label()
        Me.cboAxis1 = New System.Windows.Forms.ComboBox()
        Me.sldAxis1 = New System.Windows.Forms.TrackBar()
        Me.chkReversed1 = New System.Windows.Forms.CheckBox()
        Me.lblFunction2 = New System.Windows.Forms.Label()
        Me.cboAxis2 = New System.Windows.Forms.ComboBox()
        Me.sldAxis2 = New System.Windows.Forms.TrackBar()
        Me.chkReversed2 = New System.Windows.Forms.CheckBox()
        Me.lblFunction3 = New System.Windows.Forms.Label()
        Me.cboAxis3 = New System.Windows.Forms.ComboBox()
        Me.sldAxis3 = New System.Windows.Forms.TrackBar()
        Me.chkReversed3 = New System.Windows.Forms.CheckBox()
        Me.lblFunction4 = New System.Windows.Forms.Label()
        Me.cboAxis4 = New System.Windows.Forms.ComboBox()
        Me.sldAxis4 = New System.Windows.Forms.TrackBar()
        Me.chkReversed4 = New System.Windows.Forms.CheckBox()
        Me.lblFunction5 = New System.Windows.Forms.Label()
        Me.cboAxis5 = New System.Windows.Forms.ComboBox()
        Me.sldAxis5 = New System.Windows.Forms.TrackBar()
        Me.chkReversed5 = New System.Windows.Forms.CheckBox()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        CType(Me.sldAxis1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldAxis5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAxisHeader
        '
        Me.lblAxisHeader.AutoSize = True
        Me.lblAxisHeader.Location = New System.Drawing.Point(120, 8)
        Me.lblAxisHeader.Name = "lblAxisHeader"
        Me.lblAxisHeader.Size = New System.Drawing.Size(68, 14)
        Me.lblAxisHeader.TabIndex = 24
        Me.lblAxisHeader.Text = "Device Axis"
        '
        'lblSpeedHeader
        '
        Me.lblSpeedHeader.AutoSize = True
        Me.lblSpeedHeader.Location = New System.Drawing.Point(262, 8)
        Me.lblSpeedHeader.Name = "lblSpeedHeader"
        Me.lblSpeedHeader.Size = New System.Drawing.Size(39, 14)
        Me.lblSpeedHeader.TabIndex = 25
        Me.lblSpeedHeader.Text = "Speed"
        '
        'lblFunction1
        '
        Me.lblFunction1.AutoSize = True
        Me.lblFunction1.Location = New System.Drawing.Point(12, 32)
        Me.lblFunction1.Name = "lblFunction1"
        Me.lblFunction1.Size = New System.Drawing.Size(90, 14)
        Me.lblFunction1.TabIndex = 0
        Me.lblFunction1.Text = "Pan Left/Right"
        '
        'cboAxis1
        '
        Me.cboAxis1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis1.FormattingEnabled = True
        Me.cboAxis1.Items.AddRange(New Object() {"Rotate X", "Rotate Y", "Rotate Z", "Move X", "Move Y", "Move Z"})
        Me.cboAxis1.Location = New System.Drawing.Point(120, 28)
        Me.cboAxis1.Name = "cboAxis1"
        Me.cboAxis1.Size = New System.Drawing.Size(130, 22)
        Me.cboAxis1.TabIndex = 1
        '
        'sldAxis1
        '
        Me.sldAxis1.AutoSize = False
        Me.sldAxis1.LargeChange = 10
        Me.sldAxis1.Location = New System.Drawing.Point(262, 28)
        Me.sldAxis1.Maximum = 100
        Me.sldAxis1.Minimum = 1
        Me.sldAxis1.Name = "sldAxis1"
        Me.sldAxis1.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis1.TabIndex = 2
        Me.sldAxis1.TickFrequency = 10
        Me.sldAxis1.Value = 50
        '
        'chkReversed1
        '
        Me.chkReversed1.AutoSize = True
        Me.chkReversed1.Location = New System.Drawing.Point(474, 30)
        Me.chkReversed1.Name = "chkReversed1"
        Me.chkReversed1.Size = New System.Drawing.Size(76, 18)
        Me.chkReversed1.TabIndex = 3
        Me.chkReversed1.Text = "Reversed"
        Me.chkReversed1.UseVisualStyleBackColor = True
        '
        'lblFunction2
        '
        Me.lblFunction2.AutoSize = True
        Me.lblFunction2.Location = New System.Drawing.Point(12, 76)
        Me.lblFunction2.Name = "lblFunction2"
        Me.lblFunction2.Size = New System.Drawing.Size(90, 14)
        Me.lblFunction2.TabIndex = 4
        Me.lblFunction2.Text = "Pan Up/Down"
        '
        'cboAxis2
        '
        Me.cboAxis2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis2.FormattingEnabled = True
        Me.cboAxis2.Items.AddRange(New Object() {"Rotate X", "Rotate Y", "Rotate Z", "Move X", "Move Y", "Move Z"})
        Me.cboAxis2.Location = New System.Drawing.Point(120, 72)
        Me.cboAxis2.Name = "cboAxis2"
        Me.cboAxis2.Size = New System.Drawing.Size(130, 22)
        Me.cboAxis2.TabIndex = 5
        '
        'sldAxis2
        '
        Me.sldAxis2.AutoSize = False
        Me.sldAxis2.LargeChange = 10
        Me.sldAxis2.Location = New System.Drawing.Point(262, 72)
        Me.sldAxis2.Maximum = 100
        Me.sldAxis2.Minimum = 1
        Me.sldAxis2.Name = "sldAxis2"
        Me.sldAxis2.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis2.TabIndex = 6
        Me.sldAxis2.TickFrequency = 10
        Me.sldAxis2.Value = 50
        '
        'chkReversed2
        '
        Me.chkReversed2.AutoSize = True
        Me.chkReversed2.Location = New System.Drawing.Point(474, 74)
        Me.chkReversed2.Name = "chkReversed2"
        Me.chkReversed2.Size = New System.Drawing.Size(76, 18)
        Me.chkReversed2.TabIndex = 7
        Me.chkReversed2.Text = "Reversed"
        Me.chkReversed2.UseVisualStyleBackColor = True
        '
        'lblFunction3
        '
        Me.lblFunction3.AutoSize = True
        Me.lblFunction3.Location = New System.Drawing.Point(12, 120)
        Me.lblFunction3.Name = "lblFunction3"
        Me.lblFunction3.Size = New System.Drawing.Size(90, 14)
        Me.lblFunction3.TabIndex = 8
        Me.lblFunction3.Text = "Spin"
        '
        'cboAxis3
        '
        Me.cboAxis3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis3.FormattingEnabled = True
        Me.cboAxis3.Items.AddRange(New Object() {"Rotate X", "Rotate Y", "Rotate Z", "Move X", "Move Y", "Move Z"})
        Me.cboAxis3.Location = New System.Drawing.Point(120, 116)
        Me.cboAxis3.Name = "cboAxis3"
        Me.cboAxis3.Size = New System.Drawing.Size(130, 22)
        Me.cboAxis3.TabIndex = 9
        '
        'sldAxis3
        '
        Me.sldAxis3.AutoSize = False
        Me.sldAxis3.LargeChange = 10
        Me.sldAxis3.Location = New System.Drawing.Point(262, 116)
        Me.sldAxis3.Maximum = 100
        Me.sldAxis3.Minimum = 1
        Me.sldAxis3.Name = "sldAxis3"
        Me.sldAxis3.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis3.TabIndex = 10
        Me.sldAxis3.TickFrequency = 10
        Me.sldAxis3.Value = 50
        '
        'chkReversed3
        '
        Me.chkReversed3.AutoSize = True
        Me.chkReversed3.Location = New System.Drawing.Point(474, 118)
        Me.chkReversed3.Name = "chkReversed3"
        Me.chkReversed3.Size = New System.Drawing.Size(76, 18)
        Me.chkReversed3.TabIndex = 11
        Me.chkReversed3.Text = "Reversed"
        Me.chkReversed3.UseVisualStyleBackColor = True
        '
        'lblFunction4
        '
        Me.lblFunction4.AutoSize = True
        Me.lblFunction4.Location = New System.Drawing.Point(12, 164)
        Me.lblFunction4.Name = "lblFunction4"
        Me.lblFunction4.Size = New System.Drawing.Size(90, 14)
        Me.lblFunction4.TabIndex = 12
        Me.lblFunction4.Text = "Tilt"
        '
        'cboAxis4
        '
        Me.cboAxis4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis4.FormattingEnabled = True
        Me.cboAxis4.Items.AddRange(New Object() {"Rotate X", "Rotate Y", "Rotate Z", "Move X", "Move Y", "Move Z"})
        Me.cboAxis4.Location = New System.Drawing.Point(120, 160)
        Me.cboAxis4.Name = "cboAxis4"
        Me.cboAxis4.Size = New System.Drawing.Size(130, 22)
        Me.cboAxis4.TabIndex = 13
        '
        'sldAxis4
        '
        Me.sldAxis4.AutoSize = False
        Me.sldAxis4.LargeChange = 10
        Me.sldAxis4.Location = New System.Drawing.Point(262, 160)
        Me.sldAxis4.Maximum = 100
        Me.sldAxis4.Minimum = 1
        Me.sldAxis4.Name = "sldAxis4"
        Me.sldAxis4.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis4.TabIndex = 14
        Me.sldAxis4.TickFrequency = 10
        Me.sldAxis4.Value = 50
        '
        'chkReversed4
        '
        Me.chkReversed4.AutoSize = True
        Me.chkReversed4.Location = New System.Drawing.Point(474, 162)
        Me.chkReversed4.Name = "chkReversed4"
        Me.chkReversed4.Size = New System.Drawing.Size(76, 18)
        Me.chkReversed4.TabIndex = 15
        Me.chkReversed4.Text = "Reversed"
        Me.chkReversed4.UseVisualStyleBackColor = True
        '
        'lblFunction5
        '
        Me.lblFunction5.AutoSize = True
        Me.lblFunction5.Location = New System.Drawing.Point(12, 208)
        Me.lblFunction5.Name = "lblFunction5"
        Me.lblFunction5.Size = New System.Drawing.Size(90, 14)
        Me.lblFunction5.TabIndex = 16
        Me.lblFunction5.Text = "Zoom"
        '
        'cboAxis5
        '
        Me.cboAxis5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis5.FormattingEnabled = True
        Me.cboAxis5.Items.AddRange(New Object() {"Rotate X", "Rotate Y", "Rotate Z", "Move X", "Move Y", "Move Z"})
        Me.cboAxis5.Location = New System.Drawing.Point(120, 204)
        Me.cboAxis5.Name = "cboAxis5"
        Me.cboAxis5.Size = New System.Drawing.Size(130, 22)
        Me.cboAxis5.TabIndex = 17
        '
        'sldAxis5
        '
        Me.sldAxis5.AutoSize = False
        Me.sldAxis5.LargeChange = 10
        Me.sldAxis5.Location = New System.Drawing.Point(262, 204)
        Me.sldAxis5.Maximum = 100
        Me.sldAxis5.Minimum = 1
        Me.sldAxis5.Name = "sldAxis5"
        Me.sldAxis5.Size = New System.Drawing.Size(200, 35)
        Me.sldAxis5.TabIndex = 18
        Me.sldAxis5.TickFrequency = 10
        Me.sldAxis5.Value = 50
        '
        'chkReversed5
        '
        Me.chkReversed5.AutoSize = True
        Me.chkReversed5.Location = New System.Drawing.Point(474, 206)
        Me.chkReversed5.Name = "chkReversed5"
        Me.chkReversed5.Size = New System.Drawing.Size(76, 18)
        Me.chkReversed5.TabIndex = 19
        Me.chkReversed5.Text = "Reversed"
        Me.chkReversed5.UseVisualStyleBackColor = True
        '
        'btnDefaults
        '
        Me.btnDefaults.Location = New System.Drawing.Point(12, 252)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(80, 28)
        Me.btnDefaults.TabIndex = 20
        Me.btnDefaults.Text = "Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(290, 252)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 28)
        Me.btnOk.TabIndex = 21
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(378, 252)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 28)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(466, 252)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(80, 28)
        Me.btnApply.TabIndex = 23
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'frm3DConnexionSetup
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(558, 292)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDefaults)
        Me.Controls.Add(Me.chkReversed5)
        Me.Controls.Add(Me.sldAxis5)
        Me.Controls.Add(Me.cboAxis5)
        Me.Controls.Add(Me.lblFunction5)
        Me.Controls.Add(Me.chkReversed4)
        Me.Controls.Add(Me.sldAxis4)
        Me.Controls.Add(Me.cboAxis4)
        Me.Controls.Add(Me.lblFunction4)
        Me.Controls.Add(Me.chkReversed3)
        Me.Controls.Add(Me.sldAxis3)
        Me.Controls.Add(Me.cboAxis3)
        Me.Controls.Add(Me.lblFunction3)
        Me.Controls.Add(Me.chkReversed2)
        Me.Controls.Add(Me.sldAxis2)
        Me.Controls.Add(Me.cboAxis2)
        Me.Controls.Add(Me.lblFunction2)
        Me.Controls.Add(Me.chkReversed1)
        Me.Controls.Add(Me.sldAxis1)
        Me.Controls.Add(Me.cboAxis1)
        Me.Controls.Add(Me.lblFunction1)
        Me.Controls.Add(Me.lblSpeedHeader)
        Me.Controls.Add(Me.lblAxisHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm3DConnexionSetup"
        Me.Text = "3Dconnexion Device Settings"
        CType(Me.sldAxis1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldAxis5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAxisHeader As Windows.Forms.Label
    Friend WithEvents lblSpeedHeader As Windows.Forms.Label
    Friend WithEvents lblFunction1 As Windows.Forms.Label
    Friend WithEvents cboAxis1 As Windows.Forms.ComboBox
    Friend WithEvents sldAxis1 As Windows.Forms.TrackBar
    Friend WithEvents chkReversed1 As Windows.Forms.CheckBox
    Friend WithEvents lblFunction2 As Windows.Forms.Label
    Friend WithEvents cboAxis2 As Windows.Forms.ComboBox
    Friend WithEvents sldAxis2 As Windows.Forms.TrackBar
    Friend WithEvents chkReversed2 As Windows.Forms.CheckBox
    Friend WithEvents lblFunction3 As Windows.Forms.Label
    Friend WithEvents cboAxis3 As Windows.Forms.ComboBox
    Friend WithEvents sldAxis3 As Windows.Forms.TrackBar
    Friend WithEvents chkReversed3 As Windows.Forms.CheckBox
    Friend WithEvents lblFunction4 As Windows.Forms.Label
    Friend WithEvents cboAxis4 As Windows.Forms.ComboBox
    Friend WithEvents sldAxis4 As Windows.Forms.TrackBar
    Friend WithEvents chkReversed4 As Windows.Forms.CheckBox
    Friend WithEvents lblFunction5 As Windows.Forms.Label
    Friend WithEvents cboAxis5 As Windows.Forms.ComboBox
    Friend WithEvents sldAxis5 As Windows.Forms.TrackBar
    Friend WithEvents chkReversed5 As Windows.Forms.CheckBox
    Friend WithEvents btnDefaults As Windows.Forms.Button
    Friend WithEvents btnOk As Windows.Forms.Button
    Friend WithEvents btnCancel As Windows.Forms.Button
    Friend WithEvents btnApply As Windows.Forms.Button
End Class
