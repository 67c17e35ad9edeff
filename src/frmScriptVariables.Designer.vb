<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScriptVariables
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScriptVariables))
        Me.rtVars = New System.Windows.Forms.RichTextBox
        Me.btnClearVars = New System.Windows.Forms.Button
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.btnDeleteVar = New System.Windows.Forms.Button
        Me.sBar = New System.Windows.Forms.StatusStrip
        Me.stMsg = New System.Windows.Forms.ToolStripStatusLabel
        Me.chkTopMost = New System.Windows.Forms.CheckBox
        Me.sBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtVars
        '
        Me.rtVars.BackColor = System.Drawing.SystemColors.Window
        Me.rtVars.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtVars.Location = New System.Drawing.Point(5, 40)
        Me.rtVars.Margin = New System.Windows.Forms.Padding(4)
        Me.rtVars.Name = "rtVars"
        Me.rtVars.ReadOnly = True
        Me.rtVars.ShortcutsEnabled = False
        Me.rtVars.Size = New System.Drawing.Size(423, 460)
        Me.rtVars.TabIndex = 0
        Me.rtVars.Text = ""
        Me.rtVars.WordWrap = False
        '
        'btnClearVars
        '
        Me.btnClearVars.Location = New System.Drawing.Point(110, 5)
        Me.btnClearVars.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClearVars.Name = "btnClearVars"
        Me.btnClearVars.Size = New System.Drawing.Size(100, 30)
        Me.btnClearVars.TabIndex = 1
        Me.btnClearVars.Text = "Clear All"
        Me.btnClearVars.UseVisualStyleBackColor = True
        '
        'tmrUpdate
        '
        '
        'btnDeleteVar
        '
        Me.btnDeleteVar.Image = CType(resources.GetObject("btnDeleteVar.Image"), System.Drawing.Image)
        Me.btnDeleteVar.Location = New System.Drawing.Point(5, 5)
        Me.btnDeleteVar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDeleteVar.Name = "btnDeleteVar"
        Me.btnDeleteVar.Size = New System.Drawing.Size(100, 30)
        Me.btnDeleteVar.TabIndex = 2
        Me.btnDeleteVar.Text = "Delete"
        Me.btnDeleteVar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteVar.UseVisualStyleBackColor = True
        '
        'sBar
        '
        Me.sBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stMsg})
        Me.sBar.Location = New System.Drawing.Point(0, 505)
        Me.sBar.Name = "sBar"
        Me.sBar.Size = New System.Drawing.Size(448, 29)
        Me.sBar.TabIndex = 3
        Me.sBar.Text = "status bar"
        '
        'stMsg
        '
        Me.stMsg.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stMsg.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stMsg.Name = "stMsg"
        Me.stMsg.Size = New System.Drawing.Size(433, 24)
        Me.stMsg.Spring = True
        Me.stMsg.Text = "status message"
        Me.stMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkTopMost
        '
        Me.chkTopMost.AutoSize = True
        Me.chkTopMost.Location = New System.Drawing.Point(230, 10)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(96, 22)
        Me.chkTopMost.TabIndex = 4
        Me.chkTopMost.Text = "Stay on top"
        Me.chkTopMost.UseVisualStyleBackColor = True
        '
        'frmScriptVariables
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(448, 534)
        Me.Controls.Add(Me.chkTopMost)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.btnDeleteVar)
        Me.Controls.Add(Me.btnClearVars)
        Me.Controls.Add(Me.rtVars)
        Me.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "frmScriptVariables"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Saved Script Variables"
        Me.sBar.ResumeLayout(False)
        Me.sBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtVars As System.Windows.Forms.RichTextBox
    Friend WithEvents btnClearVars As System.Windows.Forms.Button
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents btnDeleteVar As System.Windows.Forms.Button
    Friend WithEvents sBar As System.Windows.Forms.StatusStrip
    Friend WithEvents stMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents chkTopMost As System.Windows.Forms.CheckBox
End Class
