<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLayers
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLayers))
        Me.gbMachining = New System.Windows.Forms.GroupBox()
        Me.chkZLevel = New System.Windows.Forms.CheckBox()
        Me.lblFeedRate = New System.Windows.Forms.Label()
        Me.txtFeedRate = New System.Windows.Forms.TextBox()
        Me.lblPlungeRate = New System.Windows.Forms.Label()
        Me.txtPlungeRate = New System.Windows.Forms.TextBox()
        Me.lblZDepth = New System.Windows.Forms.Label()
        Me.txtZDepth = New System.Windows.Forms.TextBox()
        Me.lblZStep = New System.Windows.Forms.Label()
        Me.txtZStep = New System.Windows.Forms.TextBox()
        Me.lblZTop = New System.Windows.Forms.Label()
        Me.txtZTop = New System.Windows.Forms.TextBox()
        Me.lblZApproach = New System.Windows.Forms.Label()
        Me.txtZApproach = New System.Windows.Forms.TextBox()
        Me.lblZRetract = New System.Windows.Forms.Label()
        Me.txtZRetract = New System.Windows.Forms.TextBox()
        Me.lblLayerColor = New System.Windows.Forms.Label()
        Me.chkEnableZStep = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lvLayers = New System.Windows.Forms.ListView()
        Me.ColumnName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnNewLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnDeleteLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnRenameLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.btnMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.btnCopyLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnPasteLayer = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabMachiningSettings = New System.Windows.Forms.TabPage()
        Me.tabDrillingSettings = New System.Windows.Forms.TabPage()
        Me.gbDrilling = New System.Windows.Forms.GroupBox()
        Me.txtDrillingCode = New System.Windows.Forms.TextBox()
        Me.btnSelectLayer = New System.Windows.Forms.ToolStripButton()
        Me.gbMachining.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabMachiningSettings.SuspendLayout()
        Me.tabDrillingSettings.SuspendLayout()
        Me.gbDrilling.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMachining
        '
        Me.gbMachining.Controls.Add(Me.chkZLevel)
        Me.gbMachining.Controls.Add(Me.lblFeedRate)
        Me.gbMachining.Controls.Add(Me.txtFeedRate)
        Me.gbMachining.Controls.Add(Me.lblPlungeRate)
        Me.gbMachining.Controls.Add(Me.txtPlungeRate)
        Me.gbMachining.Controls.Add(Me.lblZDepth)
        Me.gbMachining.Controls.Add(Me.txtZDepth)
        Me.gbMachining.Controls.Add(Me.lblZStep)
        Me.gbMachining.Controls.Add(Me.txtZStep)
        Me.gbMachining.Controls.Add(Me.lblZTop)
        Me.gbMachining.Controls.Add(Me.txtZTop)
        Me.gbMachining.Controls.Add(Me.lblZApproach)
        Me.gbMachining.Controls.Add(Me.txtZApproach)
        Me.gbMachining.Controls.Add(Me.lblZRetract)
        Me.gbMachining.Controls.Add(Me.txtZRetract)
        Me.gbMachining.Controls.Add(Me.lblLayerColor)
        Me.gbMachining.Controls.Add(Me.chkEnableZStep)
        Me.gbMachining.Controls.Add(Me.Label1)
        Me.gbMachining.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbMachining.Location = New System.Drawing.Point(3, 3)
        Me.gbMachining.Name = "gbMachining"
        Me.gbMachining.Size = New System.Drawing.Size(246, 261)
        Me.gbMachining.TabIndex = 8
        Me.gbMachining.TabStop = False
        '
        'chkZLevel
        '
        Me.chkZLevel.Location = New System.Drawing.Point(7, 64)
        Me.chkZLevel.Name = "chkZLevel"
        Me.chkZLevel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkZLevel.Size = New System.Drawing.Size(210, 20)
        Me.chkZLevel.TabIndex = 17
        Me.chkZLevel.Text = "Z Level Machining"
        Me.chkZLevel.UseVisualStyleBackColor = True
        '
        'lblFeedRate
        '
        Me.lblFeedRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedRate.Location = New System.Drawing.Point(7, 226)
        Me.lblFeedRate.Name = "lblFeedRate"
        Me.lblFeedRate.Size = New System.Drawing.Size(98, 21)
        Me.lblFeedRate.TabIndex = 16
        Me.lblFeedRate.Text = "Feed Rate"
        '
        'txtFeedRate
        '
        Me.txtFeedRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFeedRate.Location = New System.Drawing.Point(115, 226)
        Me.txtFeedRate.Name = "txtFeedRate"
        Me.txtFeedRate.Size = New System.Drawing.Size(107, 21)
        Me.txtFeedRate.TabIndex = 15
        Me.txtFeedRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPlungeRate
        '
        Me.lblPlungeRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlungeRate.Location = New System.Drawing.Point(7, 203)
        Me.lblPlungeRate.Name = "lblPlungeRate"
        Me.lblPlungeRate.Size = New System.Drawing.Size(98, 21)
        Me.lblPlungeRate.TabIndex = 14
        Me.lblPlungeRate.Text = "Plunge Feed Rate"
        '
        'txtPlungeRate
        '
        Me.txtPlungeRate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlungeRate.Location = New System.Drawing.Point(115, 203)
        Me.txtPlungeRate.Name = "txtPlungeRate"
        Me.txtPlungeRate.Size = New System.Drawing.Size(107, 21)
        Me.txtPlungeRate.TabIndex = 13
        Me.txtPlungeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZDepth
        '
        Me.lblZDepth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZDepth.Location = New System.Drawing.Point(7, 180)
        Me.lblZDepth.Name = "lblZDepth"
        Me.lblZDepth.Size = New System.Drawing.Size(98, 21)
        Me.lblZDepth.TabIndex = 12
        Me.lblZDepth.Text = "Z Final Depth"
        '
        'txtZDepth
        '
        Me.txtZDepth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZDepth.Location = New System.Drawing.Point(115, 180)
        Me.txtZDepth.Name = "txtZDepth"
        Me.txtZDepth.Size = New System.Drawing.Size(107, 21)
        Me.txtZDepth.TabIndex = 11
        Me.txtZDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZStep
        '
        Me.lblZStep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZStep.Location = New System.Drawing.Point(7, 157)
        Me.lblZStep.Name = "lblZStep"
        Me.lblZStep.Size = New System.Drawing.Size(98, 21)
        Me.lblZStep.TabIndex = 10
        Me.lblZStep.Text = "Z Step Amount"
        '
        'txtZStep
        '
        Me.txtZStep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZStep.Location = New System.Drawing.Point(115, 157)
        Me.txtZStep.Name = "txtZStep"
        Me.txtZStep.Size = New System.Drawing.Size(107, 21)
        Me.txtZStep.TabIndex = 9
        Me.txtZStep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZTop
        '
        Me.lblZTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZTop.Location = New System.Drawing.Point(7, 134)
        Me.lblZTop.Name = "lblZTop"
        Me.lblZTop.Size = New System.Drawing.Size(98, 21)
        Me.lblZTop.TabIndex = 8
        Me.lblZTop.Text = "Z Top of Material"
        '
        'txtZTop
        '
        Me.txtZTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZTop.Location = New System.Drawing.Point(115, 134)
        Me.txtZTop.Name = "txtZTop"
        Me.txtZTop.Size = New System.Drawing.Size(107, 21)
        Me.txtZTop.TabIndex = 7
        Me.txtZTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZApproach
        '
        Me.lblZApproach.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZApproach.Location = New System.Drawing.Point(7, 111)
        Me.lblZApproach.Name = "lblZApproach"
        Me.lblZApproach.Size = New System.Drawing.Size(98, 21)
        Me.lblZApproach.TabIndex = 6
        Me.lblZApproach.Text = "Z Approach"
        '
        'txtZApproach
        '
        Me.txtZApproach.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZApproach.Location = New System.Drawing.Point(115, 111)
        Me.txtZApproach.Name = "txtZApproach"
        Me.txtZApproach.Size = New System.Drawing.Size(107, 21)
        Me.txtZApproach.TabIndex = 5
        Me.txtZApproach.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblZRetract
        '
        Me.lblZRetract.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZRetract.Location = New System.Drawing.Point(7, 88)
        Me.lblZRetract.Name = "lblZRetract"
        Me.lblZRetract.Size = New System.Drawing.Size(98, 21)
        Me.lblZRetract.TabIndex = 4
        Me.lblZRetract.Text = "Z Retract"
        '
        'txtZRetract
        '
        Me.txtZRetract.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZRetract.Location = New System.Drawing.Point(115, 88)
        Me.txtZRetract.Name = "txtZRetract"
        Me.txtZRetract.Size = New System.Drawing.Size(107, 21)
        Me.txtZRetract.TabIndex = 3
        Me.txtZRetract.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLayerColor
        '
        Me.lblLayerColor.BackColor = System.Drawing.Color.White
        Me.lblLayerColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLayerColor.Location = New System.Drawing.Point(115, 16)
        Me.lblLayerColor.Name = "lblLayerColor"
        Me.lblLayerColor.Size = New System.Drawing.Size(107, 21)
        Me.lblLayerColor.TabIndex = 2
        '
        'chkEnableZStep
        '
        Me.chkEnableZStep.Location = New System.Drawing.Point(7, 40)
        Me.chkEnableZStep.Name = "chkEnableZStep"
        Me.chkEnableZStep.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkEnableZStep.Size = New System.Drawing.Size(210, 20)
        Me.chkEnableZStep.TabIndex = 1
        Me.chkEnableZStep.Text = "Create multiple Z passes"
        Me.chkEnableZStep.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Layer Color"
        '
        'Timer1
        '
        '
        'lvLayers
        '
        Me.lvLayers.CheckBoxes = True
        Me.lvLayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName})
        Me.lvLayers.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvLayers.FullRowSelect = True
        Me.lvLayers.GridLines = True
        Me.lvLayers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvLayers.HideSelection = False
        Me.lvLayers.Location = New System.Drawing.Point(5, 28)
        Me.lvLayers.MultiSelect = False
        Me.lvLayers.Name = "lvLayers"
        Me.lvLayers.ShowGroups = False
        Me.lvLayers.Size = New System.Drawing.Size(260, 129)
        Me.lvLayers.TabIndex = 9
        Me.lvLayers.UseCompatibleStateImageBehavior = False
        Me.lvLayers.View = System.Windows.Forms.View.Details
        '
        'ColumnName
        '
        Me.ColumnName.Text = "Layer Name"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNewLayer, Me.btnDeleteLayer, Me.btnRenameLayer, Me.btnMoveUp, Me.btnMoveDown, Me.btnCopyLayer, Me.btnPasteLayer, Me.btnSelectLayer})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(269, 25)
        Me.ToolStrip1.TabIndex = 10
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnNewLayer
        '
        Me.btnNewLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNewLayer.Image = CType(resources.GetObject("btnNewLayer.Image"), System.Drawing.Image)
        Me.btnNewLayer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnNewLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewLayer.Name = "btnNewLayer"
        Me.btnNewLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnNewLayer.Text = "New Layer"
        '
        'btnDeleteLayer
        '
        Me.btnDeleteLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDeleteLayer.Image = CType(resources.GetObject("btnDeleteLayer.Image"), System.Drawing.Image)
        Me.btnDeleteLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDeleteLayer.Name = "btnDeleteLayer"
        Me.btnDeleteLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnDeleteLayer.Text = "Delete Layer"
        '
        'btnRenameLayer
        '
        Me.btnRenameLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRenameLayer.Image = CType(resources.GetObject("btnRenameLayer.Image"), System.Drawing.Image)
        Me.btnRenameLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRenameLayer.Name = "btnRenameLayer"
        Me.btnRenameLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnRenameLayer.Text = "Rename Layer"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(23, 22)
        Me.btnMoveUp.Text = "Move Layer Up"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(23, 22)
        Me.btnMoveDown.Text = "Move Layer Down"
        '
        'btnCopyLayer
        '
        Me.btnCopyLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopyLayer.Image = CType(resources.GetObject("btnCopyLayer.Image"), System.Drawing.Image)
        Me.btnCopyLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopyLayer.Name = "btnCopyLayer"
        Me.btnCopyLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnCopyLayer.Text = "Copy Layer Settings"
        '
        'btnPasteLayer
        '
        Me.btnPasteLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPasteLayer.Image = CType(resources.GetObject("btnPasteLayer.Image"), System.Drawing.Image)
        Me.btnPasteLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPasteLayer.Name = "btnPasteLayer"
        Me.btnPasteLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnPasteLayer.Text = "Paste Layer Settings"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabMachiningSettings)
        Me.TabControl1.Controls.Add(Me.tabDrillingSettings)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.ItemSize = New System.Drawing.Size(100, 20)
        Me.TabControl1.Location = New System.Drawing.Point(5, 160)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(260, 295)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 11
        '
        'tabMachiningSettings
        '
        Me.tabMachiningSettings.BackColor = System.Drawing.SystemColors.Control
        Me.tabMachiningSettings.Controls.Add(Me.gbMachining)
        Me.tabMachiningSettings.Location = New System.Drawing.Point(4, 24)
        Me.tabMachiningSettings.Name = "tabMachiningSettings"
        Me.tabMachiningSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMachiningSettings.Size = New System.Drawing.Size(252, 267)
        Me.tabMachiningSettings.TabIndex = 0
        Me.tabMachiningSettings.Text = "Machining"
        '
        'tabDrillingSettings
        '
        Me.tabDrillingSettings.BackColor = System.Drawing.SystemColors.Control
        Me.tabDrillingSettings.Controls.Add(Me.gbDrilling)
        Me.tabDrillingSettings.Location = New System.Drawing.Point(4, 24)
        Me.tabDrillingSettings.Name = "tabDrillingSettings"
        Me.tabDrillingSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDrillingSettings.Size = New System.Drawing.Size(252, 267)
        Me.tabDrillingSettings.TabIndex = 1
        Me.tabDrillingSettings.Text = "Drilling"
        '
        'gbDrilling
        '
        Me.gbDrilling.Controls.Add(Me.txtDrillingCode)
        Me.gbDrilling.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbDrilling.Location = New System.Drawing.Point(3, 3)
        Me.gbDrilling.Name = "gbDrilling"
        Me.gbDrilling.Size = New System.Drawing.Size(246, 261)
        Me.gbDrilling.TabIndex = 0
        Me.gbDrilling.TabStop = False
        '
        'txtDrillingCode
        '
        Me.txtDrillingCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDrillingCode.Location = New System.Drawing.Point(3, 19)
        Me.txtDrillingCode.Multiline = True
        Me.txtDrillingCode.Name = "txtDrillingCode"
        Me.txtDrillingCode.Size = New System.Drawing.Size(240, 239)
        Me.txtDrillingCode.TabIndex = 0
        '
        'btnSelectLayer
        '
        Me.btnSelectLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSelectLayer.Image = CType(resources.GetObject("btnSelectLayer.Image"), System.Drawing.Image)
        Me.btnSelectLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSelectLayer.Name = "btnSelectLayer"
        Me.btnSelectLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnSelectLayer.Text = "Select Layer"
        '
        'FrmLayers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 462)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lvLayers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmLayers"
        Me.Text = "Layers"
        Me.gbMachining.ResumeLayout(False)
        Me.gbMachining.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tabMachiningSettings.ResumeLayout(False)
        Me.tabDrillingSettings.ResumeLayout(False)
        Me.gbDrilling.ResumeLayout(False)
        Me.gbDrilling.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbMachining As System.Windows.Forms.GroupBox
    Friend WithEvents lblFeedRate As System.Windows.Forms.Label
    Friend WithEvents txtFeedRate As System.Windows.Forms.TextBox
    Friend WithEvents lblPlungeRate As System.Windows.Forms.Label
    Friend WithEvents txtPlungeRate As System.Windows.Forms.TextBox
    Friend WithEvents lblZDepth As System.Windows.Forms.Label
    Friend WithEvents txtZDepth As System.Windows.Forms.TextBox
    Friend WithEvents lblZStep As System.Windows.Forms.Label
    Friend WithEvents txtZStep As System.Windows.Forms.TextBox
    Friend WithEvents lblZTop As System.Windows.Forms.Label
    Friend WithEvents txtZTop As System.Windows.Forms.TextBox
    Friend WithEvents lblZApproach As System.Windows.Forms.Label
    Friend WithEvents txtZApproach As System.Windows.Forms.TextBox
    Friend WithEvents lblZRetract As System.Windows.Forms.Label
    Friend WithEvents txtZRetract As System.Windows.Forms.TextBox
    Friend WithEvents lblLayerColor As System.Windows.Forms.Label
    Friend WithEvents chkEnableZStep As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lvLayers As System.Windows.Forms.ListView
    Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnNewLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDeleteLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRenameLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopyLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPasteLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkZLevel As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabMachiningSettings As System.Windows.Forms.TabPage
    Friend WithEvents tabDrillingSettings As System.Windows.Forms.TabPage
    Friend WithEvents gbDrilling As System.Windows.Forms.GroupBox
    Friend WithEvents txtDrillingCode As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectLayer As System.Windows.Forms.ToolStripButton
End Class
