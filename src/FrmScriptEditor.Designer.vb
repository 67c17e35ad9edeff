<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmScriptEditor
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
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuScriptRun = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuScriptVariables = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuScriptTimers = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbScript = New System.Windows.Forms.ToolStrip()
        Me.tbFileNew = New System.Windows.Forms.ToolStripButton()
        Me.tbFileOpen = New System.Windows.Forms.ToolStripButton()
        Me.tbFileSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbEditUndo = New System.Windows.Forms.ToolStripButton()
        Me.tbEditRedo = New System.Windows.Forms.ToolStripButton()
        Me.tbScript2 = New System.Windows.Forms.ToolStrip()
        Me.tbScriptRun = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbScriptVariables = New System.Windows.Forms.ToolStripButton()
        Me.tbScriptTimers = New System.Windows.Forms.ToolStripButton()
        Me.rtScript = New System.Windows.Forms.RichTextBox()
        Me.MenuStrip1.SuspendLayout()
        Me.tbScript.SuspendLayout()
        Me.tbScript2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuEdit, Me.MnuScript})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(584, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFileNew, Me.MnuFileOpen, Me.MnuFileSave})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(37, 20)
        Me.MnuFile.Text = "&File"
        '
        'MnuFileNew
        '
        Me.MnuFileNew.Name = "MnuFileNew"
        Me.MnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.MnuFileNew.Size = New System.Drawing.Size(155, 22)
        Me.MnuFileNew.Text = "&New"
        '
        'MnuFileOpen
        '
        Me.MnuFileOpen.Name = "MnuFileOpen"
        Me.MnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.MnuFileOpen.Size = New System.Drawing.Size(155, 22)
        Me.MnuFileOpen.Text = "&Open..."
        '
        'MnuFileSave
        '
        Me.MnuFileSave.Name = "MnuFileSave"
        Me.MnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MnuFileSave.Size = New System.Drawing.Size(155, 22)
        Me.MnuFileSave.Text = "&Save"
        '
        'MnuEdit
        '
        Me.MnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEditUndo, Me.MnuEditRedo})
        Me.MnuEdit.Name = "MnuEdit"
        Me.MnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.MnuEdit.Text = "&Edit"
        '
        'MnuEditUndo
        '
        Me.MnuEditUndo.Name = "MnuEditUndo"
        Me.MnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.MnuEditUndo.Size = New System.Drawing.Size(144, 22)
        Me.MnuEditUndo.Text = "&Undo"
        '
        'MnuEditRedo
        '
        Me.MnuEditRedo.Name = "MnuEditRedo"
        Me.MnuEditRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.MnuEditRedo.Size = New System.Drawing.Size(144, 22)
        Me.MnuEditRedo.Text = "&Redo"
        '
        'MnuScript
        '
        Me.MnuScript.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuScriptRun, Me.ToolStripSeparator1, Me.MnuScriptVariables, Me.MnuScriptTimers})
        Me.MnuScript.Name = "MnuScript"
        Me.MnuScript.Size = New System.Drawing.Size(49, 20)
        Me.MnuScript.Text = "&Script"
        '
        'MnuScriptRun
        '
        Me.MnuScriptRun.Name = "MnuScriptRun"
        Me.MnuScriptRun.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.MnuScriptRun.Size = New System.Drawing.Size(180, 22)
        Me.MnuScriptRun.Text = "&Run"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'MnuScriptVariables
        '
        Me.MnuScriptVariables.Name = "MnuScriptVariables"
        Me.MnuScriptVariables.Size = New System.Drawing.Size(180, 22)
        Me.MnuScriptVariables.Text = "Saved &Variables"
        '
        'MnuScriptTimers
        '
        Me.MnuScriptTimers.Name = "MnuScriptTimers"
        Me.MnuScriptTimers.Size = New System.Drawing.Size(180, 22)
        Me.MnuScriptTimers.Text = "&Timers"
        '
        'tbScript
        '
        Me.tbScript.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbFileNew, Me.tbFileOpen, Me.tbFileSave, Me.ToolStripSeparator2, Me.tbEditUndo, Me.tbEditRedo})
        Me.tbScript.Location = New System.Drawing.Point(0, 24)
        Me.tbScript.Name = "tbScript"
        Me.tbScript.Size = New System.Drawing.Size(584, 25)
        Me.tbScript.TabIndex = 1
        Me.tbScript.Text = "Toolbar"
        '
        'tbFileNew
        '
        Me.tbFileNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbFileNew.Name = "tbFileNew"
        Me.tbFileNew.Size = New System.Drawing.Size(35, 22)
        Me.tbFileNew.Text = "New"
        '
        'tbFileOpen
        '
        Me.tbFileOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbFileOpen.Name = "tbFileOpen"
        Me.tbFileOpen.Size = New System.Drawing.Size(40, 22)
        Me.tbFileOpen.Text = "Open"
        '
        'tbFileSave
        '
        Me.tbFileSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbFileSave.Name = "tbFileSave"
        Me.tbFileSave.Size = New System.Drawing.Size(35, 22)
        Me.tbFileSave.Text = "Save"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbEditUndo
        '
        Me.tbEditUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbEditUndo.Name = "tbEditUndo"
        Me.tbEditUndo.Size = New System.Drawing.Size(40, 22)
        Me.tbEditUndo.Text = "Undo"
        '
        'tbEditRedo
        '
        Me.tbEditRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbEditRedo.Name = "tbEditRedo"
        Me.tbEditRedo.Size = New System.Drawing.Size(38, 22)
        Me.tbEditRedo.Text = "Redo"
        '
        'tbScript2
        '
        Me.tbScript2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbScriptRun, Me.ToolStripSeparator3, Me.tbScriptVariables, Me.tbScriptTimers})
        Me.tbScript2.Location = New System.Drawing.Point(0, 49)
        Me.tbScript2.Name = "tbScript2"
        Me.tbScript2.Size = New System.Drawing.Size(584, 25)
        Me.tbScript2.TabIndex = 2
        Me.tbScript2.Text = "Toolbar"
        '
        'tbScriptRun
        '
        Me.tbScriptRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbScriptRun.Name = "tbScriptRun"
        Me.tbScriptRun.Size = New System.Drawing.Size(32, 22)
        Me.tbScriptRun.Text = "Run"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tbScriptVariables
        '
        Me.tbScriptVariables.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbScriptVariables.Name = "tbScriptVariables"
        Me.tbScriptVariables.Size = New System.Drawing.Size(97, 22)
        Me.tbScriptVariables.Text = "Saved Variables"
        '
        'tbScriptTimers
        '
        Me.tbScriptTimers.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbScriptTimers.Name = "tbScriptTimers"
        Me.tbScriptTimers.Size = New System.Drawing.Size(46, 22)
        Me.tbScriptTimers.Text = "Timers"
        '
        'rtScript
        '
        Me.rtScript.AcceptsTab = True
        Me.rtScript.DetectUrls = False
        Me.rtScript.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtScript.HideSelection = False
        Me.rtScript.Location = New System.Drawing.Point(0, 74)
        Me.rtScript.Name = "rtScript"
        Me.rtScript.Size = New System.Drawing.Size(584, 487)
        Me.rtScript.TabIndex = 3
        Me.rtScript.Text = ""
        Me.rtScript.WordWrap = False
        '
        'FrmScriptEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 561)
        Me.Controls.Add(Me.rtScript)
        Me.Controls.Add(Me.tbScript2)
        Me.Controls.Add(Me.tbScript)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmScriptEditor"
        Me.Text = "Script Editor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tbScript.ResumeLayout(False)
        Me.tbScript.PerformLayout()
        Me.tbScript2.ResumeLayout(False)
        Me.tbScript2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuScriptRun As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuScriptVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuScriptTimers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbScript As System.Windows.Forms.ToolStrip
    Friend WithEvents tbFileNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbEditUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEditRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbScript2 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbScriptRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbScriptVariables As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbScriptTimers As System.Windows.Forms.ToolStripButton
    Friend WithEvents rtScript As System.Windows.Forms.RichTextBox
End Class
