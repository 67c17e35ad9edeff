<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGCodeSettings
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImportSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ssTab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.lblDecimals = New System.Windows.Forms.Label()
        Me.txtDecimals = New System.Windows.Forms.TextBox()
        Me.chkThreeAxisOutput = New System.Windows.Forms.CheckBox()
        Me.chkIncrementalOutput = New System.Windows.Forms.CheckBox()
        Me.chkRapidAsG00 = New System.Windows.Forms.CheckBox()
        Me.lblFastFeedRate = New System.Windows.Forms.Label()
        Me.txtFastFeedRate = New System.Windows.Forms.TextBox()
        Me.chkAddSpaces = New System.Windows.Forms.CheckBox()
        Me.optArcIJRelative = New System.Windows.Forms.RadioButton()
        Me.optArcIJAbsolute = New System.Windows.Forms.RadioButton()
        Me.optArcR = New System.Windows.Forms.RadioButton()
        Me.optNumNone = New System.Windows.Forms.RadioButton()
        Me.optNumAuto = New System.Windows.Forms.RadioButton()
        Me.lblNumFirstBlock = New System.Windows.Forms.Label()
        Me.txtNumFirstBlock = New System.Windows.Forms.TextBox()
        Me.lblNumBlockInc = New System.Windows.Forms.Label()
        Me.txtNumBlockInc = New System.Windows.Forms.TextBox()
        Me.lblNumMaxDigits = New System.Windows.Forms.Label()
        Me.txtNumMaxDigits = New System.Windows.Forms.TextBox()
        Me.chkNumComments = New System.Windows.Forms.CheckBox()
        Me.lblCutStartCode = New System.Windows.Forms.Label()
        Me.txtCutStartCode = New System.Windows.Forms.TextBox()
        Me.lblCutEndCode = New System.Windows.Forms.Label()
        Me.txtCutEndCode = New System.Windows.Forms.TextBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.txtHeader = New System.Windows.Forms.TextBox()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.txtFooter = New System.Windows.Forms.TextBox()
        Me.lblToolChangeCode = New System.Windows.Forms.Label()
        Me.txtToolChangeCode = New System.Windows.Forms.TextBox()
        Me.lblCodesNote = New System.Windows.Forms.Label()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.ssTab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(434, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileImportSettings, Me.mnuFileExportSettings})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuFileImportSettings
        '
        Me.mnuFileImportSettings.Name = "mnuFileImportSettings"
        Me.mnuFileImportSettings.Size = New System.Drawing.Size(155, 22)
        Me.mnuFileImportSettings.Text = "Import Settings"
        '
        'mnuFileExportSettings
        '
        Me.mnuFileExportSettings.Name = "mnuFileExportSettings"
        Me.mnuFileExportSettings.Size = New System.Drawing.Size(155, 22)
        Me.mnuFileExportSettings.Text = "Export Settings"
        '
        'ssTab1
        '
        Me.ssTab1.Controls.Add(Me.TabPage1)
        Me.ssTab1.Controls.Add(Me.TabPage2)
        Me.ssTab1.Controls.Add(Me.TabPage3)
        Me.ssTab1.Controls.Add(Me.TabPage4)
        Me.ssTab1.Location = New System.Drawing.Point(5, 27)
        Me.ssTab1.Name = "ssTab1"
        Me.ssTab1.SelectedIndex = 0
        Me.ssTab1.Size = New System.Drawing.Size(424, 260)
        Me.ssTab1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblDecimals)
        Me.TabPage1.Controls.Add(Me.txtDecimals)
        Me.TabPage1.Controls.Add(Me.chkThreeAxisOutput)
        Me.TabPage1.Controls.Add(Me.chkIncrementalOutput)
        Me.TabPage1.Controls.Add(Me.chkRapidAsG00)
        Me.TabPage1.Controls.Add(Me.lblFastFeedRate)
        Me.TabPage1.Controls.Add(Me.txtFastFeedRate)
        Me.TabPage1.Controls.Add(Me.chkAddSpaces)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(416, 234)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Output"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.optArcIJRelative)
        Me.TabPage2.Controls.Add(Me.optArcIJAbsolute)
        Me.TabPage2.Controls.Add(Me.optArcR)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(416, 234)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Arc Centers"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.optNumNone)
        Me.TabPage3.Controls.Add(Me.optNumAuto)
        Me.TabPage3.Controls.Add(Me.lblNumFirstBlock)
        Me.TabPage3.Controls.Add(Me.txtNumFirstBlock)
        Me.TabPage3.Controls.Add(Me.lblNumBlockInc)
        Me.TabPage3.Controls.Add(Me.txtNumBlockInc)
        Me.TabPage3.Controls.Add(Me.lblNumMaxDigits)
        Me.TabPage3.Controls.Add(Me.txtNumMaxDigits)
        Me.TabPage3.Controls.Add(Me.chkNumComments)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(416, 234)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Block Numbers"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lblCutStartCode)
        Me.TabPage4.Controls.Add(Me.txtCutStartCode)
        Me.TabPage4.Controls.Add(Me.lblCutEndCode)
        Me.TabPage4.Controls.Add(Me.txtCutEndCode)
        Me.TabPage4.Controls.Add(Me.lblHeader)
        Me.TabPage4.Controls.Add(Me.txtHeader)
        Me.TabPage4.Controls.Add(Me.lblFooter)
        Me.TabPage4.Controls.Add(Me.txtFooter)
        Me.TabPage4.Controls.Add(Me.lblToolChangeCode)
        Me.TabPage4.Controls.Add(Me.txtToolChangeCode)
        Me.TabPage4.Controls.Add(Me.lblCodesNote)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(416, 234)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Codes"
        '
        'lblDecimals
        '
        Me.lblDecimals.Location = New System.Drawing.Point(12, 18)
        Me.lblDecimals.Name = "lblDecimals"
        Me.lblDecimals.Size = New System.Drawing.Size(150, 20)
        Me.lblDecimals.TabIndex = 0
        Me.lblDecimals.Text = "Decimals:"
        '
        'txtDecimals
        '
        Me.txtDecimals.Location = New System.Drawing.Point(170, 15)
        Me.txtDecimals.Name = "txtDecimals"
        Me.txtDecimals.Size = New System.Drawing.Size(80, 22)
        Me.txtDecimals.TabIndex = 1
        '
        'chkThreeAxisOutput
        '
        Me.chkThreeAxisOutput.Location = New System.Drawing.Point(12, 48)
        Me.chkThreeAxisOutput.Name = "chkThreeAxisOutput"
        Me.chkThreeAxisOutput.Size = New System.Drawing.Size(300, 20)
        Me.chkThreeAxisOutput.TabIndex = 2
        Me.chkThreeAxisOutput.Text = "Three axis output (Z moves)"
        Me.chkThreeAxisOutput.UseVisualStyleBackColor = True
        '
        'chkIncrementalOutput
        '
        Me.chkIncrementalOutput.Location = New System.Drawing.Point(12, 74)
        Me.chkIncrementalOutput.Name = "chkIncrementalOutput"
        Me.chkIncrementalOutput.Size = New System.Drawing.Size(300, 20)
        Me.chkIncrementalOutput.TabIndex = 3
        Me.chkIncrementalOutput.Text = "Incremental output"
        Me.chkIncrementalOutput.UseVisualStyleBackColor = True
        '
        'chkRapidAsG00
        '
        Me.chkRapidAsG00.Location = New System.Drawing.Point(12, 100)
        Me.chkRapidAsG00.Name = "chkRapidAsG00"
        Me.chkRapidAsG00.Size = New System.Drawing.Size(300, 20)
        Me.chkRapidAsG00.TabIndex = 4
        Me.chkRapidAsG00.Text = "Output rapid moves as G00"
        Me.chkRapidAsG00.UseVisualStyleBackColor = True
        '
        'lblFastFeedRate
        '
        Me.lblFastFeedRate.Location = New System.Drawing.Point(12, 133)
        Me.lblFastFeedRate.Name = "lblFastFeedRate"
        Me.lblFastFeedRate.Size = New System.Drawing.Size(150, 20)
        Me.lblFastFeedRate.TabIndex = 5
        Me.lblFastFeedRate.Text = "Fast feed rate:"
        '
        'txtFastFeedRate
        '
        Me.txtFastFeedRate.Location = New System.Drawing.Point(170, 130)
        Me.txtFastFeedRate.Name = "txtFastFeedRate"
        Me.txtFastFeedRate.Size = New System.Drawing.Size(80, 22)
        Me.txtFastFeedRate.TabIndex = 6
        '
        'chkAddSpaces
        '
        Me.chkAddSpaces.Location = New System.Drawing.Point(12, 163)
        Me.chkAddSpaces.Name = "chkAddSpaces"
        Me.chkAddSpaces.Size = New System.Drawing.Size(300, 20)
        Me.chkAddSpaces.TabIndex = 7
        Me.chkAddSpaces.Text = "Insert spaces"
        Me.chkAddSpaces.UseVisualStyleBackColor = True
        '
        'optArcIJRelative
        '
        Me.optArcIJRelative.Location = New System.Drawing.Point(12, 18)
        Me.optArcIJRelative.Name = "optArcIJRelative"
        Me.optArcIJRelative.Size = New System.Drawing.Size(340, 20)
        Me.optArcIJRelative.TabIndex = 0
        Me.optArcIJRelative.Text = "I, J relative to the arc start point"
        Me.optArcIJRelative.UseVisualStyleBackColor = True
        '
        'optArcIJAbsolute
        '
        Me.optArcIJAbsolute.Location = New System.Drawing.Point(12, 44)
        Me.optArcIJAbsolute.Name = "optArcIJAbsolute"
        Me.optArcIJAbsolute.Size = New System.Drawing.Size(340, 20)
        Me.optArcIJAbsolute.TabIndex = 1
        Me.optArcIJAbsolute.Text = "I, J absolute"
        Me.optArcIJAbsolute.UseVisualStyleBackColor = True
        '
        'optArcR
        '
        Me.optArcR.Location = New System.Drawing.Point(12, 70)
        Me.optArcR.Name = "optArcR"
        Me.optArcR.Size = New System.Drawing.Size(340, 20)
        Me.optArcR.TabIndex = 2
        Me.optArcR.Text = "Radius (R)"
        Me.optArcR.UseVisualStyleBackColor = True
        '
        'optNumNone
        '
        Me.optNumNone.Location = New System.Drawing.Point(12, 18)
        Me.optNumNone.Name = "optNumNone"
        Me.optNumNone.Size = New System.Drawing.Size(200, 20)
        Me.optNumNone.TabIndex = 0
        Me.optNumNone.Text = "No block numbers"
        Me.optNumNone.UseVisualStyleBackColor = True
        '
        'optNumAuto
        '
        Me.optNumAuto.Location = New System.Drawing.Point(12, 44)
        Me.optNumAuto.Name = "optNumAuto"
        Me.optNumAuto.Size = New System.Drawing.Size(200, 20)
        Me.optNumAuto.TabIndex = 1
        Me.optNumAuto.Text = "Number blocks"
        Me.optNumAuto.UseVisualStyleBackColor = True
        '
        'lblNumFirstBlock
        '
        Me.lblNumFirstBlock.Location = New System.Drawing.Point(12, 77)
        Me.lblNumFirstBlock.Name = "lblNumFirstBlock"
        Me.lblNumFirstBlock.Size = New System.Drawing.Size(150, 20)
        Me.lblNumFirstBlock.TabIndex = 2
        Me.lblNumFirstBlock.Text = "First block number:"
        '
        'txtNumFirstBlock
        '
        Me.txtNumFirstBlock.Location = New System.Drawing.Point(170, 74)
        Me.txtNumFirstBlock.Name = "txtNumFirstBlock"
        Me.txtNumFirstBlock.Size = New System.Drawing.Size(80, 22)
        Me.txtNumFirstBlock.TabIndex = 3
        '
        'lblNumBlockInc
        '
        Me.lblNumBlockInc.Location = New System.Drawing.Point(12, 105)
        Me.lblNumBlockInc.Name = "lblNumBlockInc"
        Me.lblNumBlockInc.Size = New System.Drawing.Size(150, 20)
        Me.lblNumBlockInc.TabIndex = 4
        Me.lblNumBlockInc.Text = "Block increment:"
        '
        'txtNumBlockInc
        '
        Me.txtNumBlockInc.Location = New System.Drawing.Point(170, 102)
        Me.txtNumBlockInc.Name = "txtNumBlockInc"
        Me.txtNumBlockInc.Size = New System.Drawing.Size(80, 22)
        Me.txtNumBlockInc.TabIndex = 5
        '
        'lblNumMaxDigits
        '
        Me.lblNumMaxDigits.Location = New System.Drawing.Point(12, 133)
        Me.lblNumMaxDigits.Name = "lblNumMaxDigits"
        Me.lblNumMaxDigits.Size = New System.Drawing.Size(150, 20)
        Me.lblNumMaxDigits.TabIndex = 6
        Me.lblNumMaxDigits.Text = "Maximum digits:"
        '
        'txtNumMaxDigits
        '
        Me.txtNumMaxDigits.Location = New System.Drawing.Point(170, 130)
        Me.txtNumMaxDigits.Name = "txtNumMaxDigits"
        Me.txtNumMaxDigits.Size = New System.Drawing.Size(80, 22)
        Me.txtNumMaxDigits.TabIndex = 7
        '
        'chkNumComments
        '
        Me.chkNumComments.Location = New System.Drawing.Point(12, 163)
        Me.chkNumComments.Name = "chkNumComments"
        Me.chkNumComments.Size = New System.Drawing.Size(300, 20)
        Me.chkNumComments.TabIndex = 8
        Me.chkNumComments.Text = "Number comment blocks"
        Me.chkNumComments.UseVisualStyleBackColor = True
        '
        'lblCutStartCode
        '
        Me.lblCutStartCode.Location = New System.Drawing.Point(12, 21)
        Me.lblCutStartCode.Name = "lblCutStartCode"
        Me.lblCutStartCode.Size = New System.Drawing.Size(120, 20)
        Me.lblCutStartCode.TabIndex = 0
        Me.lblCutStartCode.Text = "Cut start code:"
        '
        'txtCutStartCode
        '
        Me.txtCutStartCode.Location = New System.Drawing.Point(140, 18)
        Me.txtCutStartCode.Name = "txtCutStartCode"
        Me.txtCutStartCode.Size = New System.Drawing.Size(250, 22)
        Me.txtCutStartCode.TabIndex = 1
        '
        'lblCutEndCode
        '
        Me.lblCutEndCode.Location = New System.Drawing.Point(12, 51)
        Me.lblCutEndCode.Name = "lblCutEndCode"
        Me.lblCutEndCode.Size = New System.Drawing.Size(120, 20)
        Me.lblCutEndCode.TabIndex = 2
        Me.lblCutEndCode.Text = "Cut end code:"
        '
        'txtCutEndCode
        '
        Me.txtCutEndCode.Location = New System.Drawing.Point(140, 48)
        Me.txtCutEndCode.Name = "txtCutEndCode"
        Me.txtCutEndCode.Size = New System.Drawing.Size(250, 22)
        Me.txtCutEndCode.TabIndex = 3
        '
        'lblHeader
        '
        Me.lblHeader.Location = New System.Drawing.Point(12, 81)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(120, 20)
        Me.lblHeader.TabIndex = 4
        Me.lblHeader.Text = "Program header:"
        '
        'txtHeader
        '
        Me.txtHeader.Location = New System.Drawing.Point(140, 78)
        Me.txtHeader.Name = "txtHeader"
        Me.txtHeader.Size = New System.Drawing.Size(250, 22)
        Me.txtHeader.TabIndex = 5
        '
        'lblFooter
        '
        Me.lblFooter.Location = New System.Drawing.Point(12, 111)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(120, 20)
        Me.lblFooter.TabIndex = 6
        Me.lblFooter.Text = "Program footer:"
        '
        'txtFooter
        '
        Me.txtFooter.Location = New System.Drawing.Point(140, 108)
        Me.txtFooter.Name = "txtFooter"
        Me.txtFooter.Size = New System.Drawing.Size(250, 22)
        Me.txtFooter.TabIndex = 7
        '
        'lblToolChangeCode
        '
        Me.lblToolChangeCode.Location = New System.Drawing.Point(12, 141)
        Me.lblToolChangeCode.Name = "lblToolChangeCode"
        Me.lblToolChangeCode.Size = New System.Drawing.Size(120, 20)
        Me.lblToolChangeCode.TabIndex = 8
        Me.lblToolChangeCode.Text = "Tool change code:"
        '
        'txtToolChangeCode
        '
        Me.txtToolChangeCode.Location = New System.Drawing.Point(140, 138)
        Me.txtToolChangeCode.Name = "txtToolChangeCode"
        Me.txtToolChangeCode.Size = New System.Drawing.Size(250, 22)
        Me.txtToolChangeCode.TabIndex = 9
        '
        'lblCodesNote
        '
        Me.lblCodesNote.Location = New System.Drawing.Point(12, 171)
        Me.lblCodesNote.Name = "lblCodesNote"
        Me.lblCodesNote.Size = New System.Drawing.Size(378, 20)
        Me.lblCodesNote.TabIndex = 10
        Me.lblCodesNote.Text = "^M starts a new line."
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(242, 293)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(88, 28)
        Me.BtnOk.TabIndex = 2
        Me.BtnOk.Text = "OK"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(336, 293)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(88, 28)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'frmGCodeSettings
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(434, 328)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.ssTab1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGCodeSettings"
        Me.Text = "G-Code Settings"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ssTab1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ssTab1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lblDecimals As System.Windows.Forms.Label
    Friend WithEvents txtDecimals As System.Windows.Forms.TextBox
    Friend WithEvents chkThreeAxisOutput As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncrementalOutput As System.Windows.Forms.CheckBox
    Friend WithEvents chkRapidAsG00 As System.Windows.Forms.CheckBox
    Friend WithEvents lblFastFeedRate As System.Windows.Forms.Label
    Friend WithEvents txtFastFeedRate As System.Windows.Forms.TextBox
    Friend WithEvents chkAddSpaces As System.Windows.Forms.CheckBox
    Friend WithEvents optArcIJRelative As System.Windows.Forms.RadioButton
    Friend WithEvents optArcIJAbsolute As System.Windows.Forms.RadioButton
    Friend WithEvents optArcR As System.Windows.Forms.RadioButton
    Friend WithEvents optNumNone As System.Windows.Forms.RadioButton
    Friend WithEvents optNumAuto As System.Windows.Forms.RadioButton
    Friend WithEvents lblNumFirstBlock As System.Windows.Forms.Label
    Friend WithEvents txtNumFirstBlock As System.Windows.Forms.TextBox
    Friend WithEvents lblNumBlockInc As System.Windows.Forms.Label
    Friend WithEvents txtNumBlockInc As System.Windows.Forms.TextBox
    Friend WithEvents lblNumMaxDigits As System.Windows.Forms.Label
    Friend WithEvents txtNumMaxDigits As System.Windows.Forms.TextBox
    Friend WithEvents chkNumComments As System.Windows.Forms.CheckBox
    Friend WithEvents lblCutStartCode As System.Windows.Forms.Label
    Friend WithEvents txtCutStartCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCutEndCode As System.Windows.Forms.Label
    Friend WithEvents txtCutEndCode As System.Windows.Forms.TextBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtHeader As System.Windows.Forms.TextBox
    Friend WithEvents lblFooter As System.Windows.Forms.Label
    Friend WithEvents txtFooter As System.Windows.Forms.TextBox
    Friend WithEvents lblToolChangeCode As System.Windows.Forms.Label
    Friend WithEvents txtToolChangeCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCodesNote As System.Windows.Forms.Label
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
