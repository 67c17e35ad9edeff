<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmColorPicker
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmColorPicker))
        Me.btnLoadPal = New System.Windows.Forms.Button()
        Me.btnSavePal = New System.Windows.Forms.Button()
        Me.cmboSysColors = New System.Windows.Forms.ComboBox()
        Me.gbSavedColors = New System.Windows.Forms.GroupBox()
        Me.gbColorSettings = New System.Windows.Forms.GroupBox()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.trkR = New System.Windows.Forms.TrackBar()
        Me.txtBHex = New System.Windows.Forms.TextBox()
        Me.lblR = New System.Windows.Forms.Label()
        Me.txtGHex = New System.Windows.Forms.TextBox()
        Me.lblG = New System.Windows.Forms.Label()
        Me.txtRHex = New System.Windows.Forms.TextBox()
        Me.lblB = New System.Windows.Forms.Label()
        Me.trkB = New System.Windows.Forms.TrackBar()
        Me.txtR = New System.Windows.Forms.TextBox()
        Me.trkG = New System.Windows.Forms.TrackBar()
        Me.txtG = New System.Windows.Forms.TextBox()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCustomColor = New System.Windows.Forms.Button()
        Me.gbColorSettings.SuspendLayout()
        CType(Me.trkR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnLoadPal
        '
        Me.btnLoadPal.Location = New System.Drawing.Point(10, 10)
        Me.btnLoadPal.Name = "btnLoadPal"
        Me.btnLoadPal.Size = New System.Drawing.Size(110, 30)
        Me.btnLoadPal.TabIndex = 103
        Me.btnLoadPal.Text = "Load Pal"
        Me.btnLoadPal.UseVisualStyleBackColor = True
        '
        'btnSavePal
        '
        Me.btnSavePal.Location = New System.Drawing.Point(125, 10)
        Me.btnSavePal.Name = "btnSavePal"
        Me.btnSavePal.Size = New System.Drawing.Size(110, 30)
        Me.btnSavePal.TabIndex = 104
        Me.btnSavePal.Text = "Save Pal"
        Me.btnSavePal.UseVisualStyleBackColor = True
        '
        'cmboSysColors
        '
        Me.cmboSysColors.FormattingEnabled = True
        Me.cmboSysColors.Location = New System.Drawing.Point(245, 12)
        Me.cmboSysColors.Name = "cmboSysColors"
        Me.cmboSysColors.Size = New System.Drawing.Size(255, 26)
        Me.cmboSysColors.TabIndex = 105
        '
        'gbSavedColors
        '
        Me.gbSavedColors.Location = New System.Drawing.Point(10, 225)
        Me.gbSavedColors.Name = "gbSavedColors"
        Me.gbSavedColors.Size = New System.Drawing.Size(595, 320)
        Me.gbSavedColors.TabIndex = 107
        Me.gbSavedColors.TabStop = False
        Me.gbSavedColors.Text = "Saved Colors"
        '
        'gbColorSettings
        '
        Me.gbColorSettings.Controls.Add(Me.btnRemoveAll)
        Me.gbColorSettings.Controls.Add(Me.btnRemove)
        Me.gbColorSettings.Controls.Add(Me.btnSave)
        Me.gbColorSettings.Controls.Add(Me.trkR)
        Me.gbColorSettings.Controls.Add(Me.txtBHex)
        Me.gbColorSettings.Controls.Add(Me.lblR)
        Me.gbColorSettings.Controls.Add(Me.txtGHex)
        Me.gbColorSettings.Controls.Add(Me.lblG)
        Me.gbColorSettings.Controls.Add(Me.txtRHex)
        Me.gbColorSettings.Controls.Add(Me.lblB)
        Me.gbColorSettings.Controls.Add(Me.trkB)
        Me.gbColorSettings.Controls.Add(Me.txtR)
        Me.gbColorSettings.Controls.Add(Me.trkG)
        Me.gbColorSettings.Controls.Add(Me.txtG)
        Me.gbColorSettings.Controls.Add(Me.txtB)
        Me.gbColorSettings.Location = New System.Drawing.Point(10, 80)
        Me.gbColorSettings.Name = "gbColorSettings"
        Me.gbColorSettings.Size = New System.Drawing.Size(595, 140)
        Me.gbColorSettings.TabIndex = 106
        Me.gbColorSettings.TabStop = False
        Me.gbColorSettings.Text = "Color Settings"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveAll.Location = New System.Drawing.Point(490, 104)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(100, 30)
        Me.btnRemoveAll.TabIndex = 11
        Me.btnRemoveAll.Text = "Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.ForeColor = System.Drawing.Color.Black
        Me.btnRemove.Location = New System.Drawing.Point(490, 62)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(100, 30)
        Me.btnRemove.TabIndex = 10
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(490, 20)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 30)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'trkR
        '
        Me.trkR.AutoSize = False
        Me.trkR.Location = New System.Drawing.Point(200, 30)
        Me.trkR.Maximum = 255
        Me.trkR.Name = "trkR"
        Me.trkR.Size = New System.Drawing.Size(285, 30)
        Me.trkR.TabIndex = 6
        Me.trkR.TickFrequency = 16
        '
        'txtBHex
        '
        Me.txtBHex.Location = New System.Drawing.Point(120, 103)
        Me.txtBHex.Name = "txtBHex"
        Me.txtBHex.Size = New System.Drawing.Size(65, 26)
        Me.txtBHex.TabIndex = 5
        Me.txtBHex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblR
        '
        Me.lblR.Font = New System.Drawing.Font("Consolas", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR.Location = New System.Drawing.Point(10, 30)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(30, 30)
        Me.lblR.TabIndex = 1
        Me.lblR.Text = "R"
        '
        'txtGHex
        '
        Me.txtGHex.Location = New System.Drawing.Point(120, 68)
        Me.txtGHex.Name = "txtGHex"
        Me.txtGHex.Size = New System.Drawing.Size(65, 26)
        Me.txtGHex.TabIndex = 4
        Me.txtGHex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblG
        '
        Me.lblG.Font = New System.Drawing.Font("Consolas", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblG.Location = New System.Drawing.Point(10, 65)
        Me.lblG.Name = "lblG"
        Me.lblG.Size = New System.Drawing.Size(30, 30)
        Me.lblG.TabIndex = 2
        Me.lblG.Text = "G"
        '
        'txtRHex
        '
        Me.txtRHex.Location = New System.Drawing.Point(120, 33)
        Me.txtRHex.Name = "txtRHex"
        Me.txtRHex.Size = New System.Drawing.Size(65, 26)
        Me.txtRHex.TabIndex = 3
        Me.txtRHex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblB
        '
        Me.lblB.Font = New System.Drawing.Font("Consolas", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB.Location = New System.Drawing.Point(10, 100)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(30, 30)
        Me.lblB.TabIndex = 3
        Me.lblB.Text = "B"
        '
        'trkB
        '
        Me.trkB.AutoSize = False
        Me.trkB.Location = New System.Drawing.Point(200, 100)
        Me.trkB.Maximum = 255
        Me.trkB.Name = "trkB"
        Me.trkB.Size = New System.Drawing.Size(285, 30)
        Me.trkB.TabIndex = 8
        Me.trkB.TickFrequency = 16
        '
        'txtR
        '
        Me.txtR.Location = New System.Drawing.Point(50, 33)
        Me.txtR.Name = "txtR"
        Me.txtR.Size = New System.Drawing.Size(65, 26)
        Me.txtR.TabIndex = 0
        Me.txtR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'trkG
        '
        Me.trkG.AutoSize = False
        Me.trkG.Location = New System.Drawing.Point(200, 65)
        Me.trkG.Maximum = 255
        Me.trkG.Name = "trkG"
        Me.trkG.Size = New System.Drawing.Size(285, 30)
        Me.trkG.TabIndex = 7
        Me.trkG.TickFrequency = 16
        '
        'txtG
        '
        Me.txtG.Location = New System.Drawing.Point(50, 68)
        Me.txtG.Name = "txtG"
        Me.txtG.Size = New System.Drawing.Size(65, 26)
        Me.txtG.TabIndex = 1
        Me.txtG.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtB
        '
        Me.txtB.Location = New System.Drawing.Point(50, 103)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(65, 26)
        Me.txtB.TabIndex = 2
        Me.txtB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(515, 10)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 30)
        Me.btnOk.TabIndex = 108
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(515, 45)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 30)
        Me.btnCancel.TabIndex = 109
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCustomColor
        '
        Me.btnCustomColor.Location = New System.Drawing.Point(10, 45)
        Me.btnCustomColor.Name = "btnCustomColor"
        Me.btnCustomColor.Size = New System.Drawing.Size(225, 30)
        Me.btnCustomColor.TabIndex = 110
        Me.btnCustomColor.Text = "Custom Color..."
        Me.btnCustomColor.UseVisualStyleBackColor = True
        '
        'frmMyColorPicker
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(615, 548)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCustomColor)
        Me.Controls.Add(Me.btnLoadPal)
        Me.Controls.Add(Me.btnSavePal)
        Me.Controls.Add(Me.cmboSysColors)
        Me.Controls.Add(Me.gbSavedColors)
        Me.Controls.Add(Me.gbColorSettings)
        Me.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMyColorPicker"
        Me.Text = "Color Picker"
        Me.gbColorSettings.ResumeLayout(False)
        Me.gbColorSettings.PerformLayout()
        CType(Me.trkR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnLoadPal As Button
    Friend WithEvents btnSavePal As Button
    Friend WithEvents cmboSysColors As ComboBox
    Friend WithEvents gbSavedColors As GroupBox
    Friend WithEvents gbColorSettings As GroupBox
    Friend WithEvents btnRemoveAll As Button
    Friend WithEvents btnRemove As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents trkR As TrackBar
    Friend WithEvents txtBHex As TextBox
    Friend WithEvents lblR As Label
    Friend WithEvents txtGHex As TextBox
    Friend WithEvents lblG As Label
    Friend WithEvents txtRHex As TextBox
    Friend WithEvents lblB As Label
    Friend WithEvents trkB As TrackBar
    Friend WithEvents txtR As TextBox
    Friend WithEvents trkG As TrackBar
    Friend WithEvents txtG As TextBox
    Friend WithEvents txtB As TextBox
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnCustomColor As Button
End Class
