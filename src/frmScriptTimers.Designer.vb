<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScriptTimers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScriptTimers))
        Me.rtTimers = New System.Windows.Forms.RichTextBox()
        Me.sBar = New System.Windows.Forms.StatusStrip()
        Me.stMsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbStart = New System.Windows.Forms.ToolStripButton()
        Me.tbStop = New System.Windows.Forms.ToolStripButton()
        Me.tbPause = New System.Windows.Forms.ToolStripButton()
        Me.tbResume = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.tbStopAll = New System.Windows.Forms.ToolStripButton()
        Me.tbPauseAll = New System.Windows.Forms.ToolStripButton()
        Me.tbResumeAll = New System.Windows.Forms.ToolStripButton()
        Me.chkTopMost = New System.Windows.Forms.CheckBox()
        Me.sBar.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtTimers
        '
        Me.rtTimers.BackColor = System.Drawing.SystemColors.Window
        Me.rtTimers.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtTimers.Location = New System.Drawing.Point(5, 70)
        Me.rtTimers.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.rtTimers.Name = "rtTimers"
        Me.rtTimers.ReadOnly = True
        Me.rtTimers.ShortcutsEnabled = False
        Me.rtTimers.Size = New System.Drawing.Size(210, 255)
        Me.rtTimers.TabIndex = 1
        Me.rtTimers.TabStop = False
        Me.rtTimers.Text = ""
        Me.rtTimers.WordWrap = False
        '
        'sBar
        '
        Me.sBar.AutoSize = False
        Me.sBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stMsg})
        Me.sBar.Location = New System.Drawing.Point(0, 470)
        Me.sBar.Name = "sBar"
        Me.sBar.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.sBar.Size = New System.Drawing.Size(320, 29)
        Me.sBar.TabIndex = 4
        Me.sBar.Text = "status bar"
        '
        'stMsg
        '
        Me.stMsg.AutoSize = False
        Me.stMsg.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stMsg.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stMsg.Name = "stMsg"
        Me.stMsg.Size = New System.Drawing.Size(300, 24)
        Me.stMsg.Spring = True
        Me.stMsg.Text = "status message"
        Me.stMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tmrUpdate
        '
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbStart, Me.tbStop, Me.tbPause, Me.tbResume})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(320, 31)
        Me.ToolStrip1.TabIndex = 10
        Me.ToolStrip1.Text = "Toolbar"
        '
        'tbStart
        '
        Me.tbStart.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbStart.Image = CType(resources.GetObject("tbStart.Image"), System.Drawing.Image)
        Me.tbStart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbStart.Name = "tbStart"
        Me.tbStart.Size = New System.Drawing.Size(65, 28)
        Me.tbStart.Text = "Start"
        Me.tbStart.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'tbStop
        '
        Me.tbStop.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbStop.Image = CType(resources.GetObject("tbStop.Image"), System.Drawing.Image)
        Me.tbStop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbStop.Name = "tbStop"
        Me.tbStop.Size = New System.Drawing.Size(64, 28)
        Me.tbStop.Text = "Stop"
        Me.tbStop.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'tbPause
        '
        Me.tbPause.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPause.Image = CType(resources.GetObject("tbPause.Image"), System.Drawing.Image)
        Me.tbPause.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPause.Name = "tbPause"
        Me.tbPause.Size = New System.Drawing.Size(73, 28)
        Me.tbPause.Text = "Pause"
        Me.tbPause.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'tbResume
        '
        Me.tbResume.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbResume.Image = CType(resources.GetObject("tbResume.Image"), System.Drawing.Image)
        Me.tbResume.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbResume.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbResume.Name = "tbResume"
        Me.tbResume.Size = New System.Drawing.Size(86, 28)
        Me.tbResume.Text = "Resume"
        Me.tbResume.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbStopAll, Me.tbPauseAll, Me.tbResumeAll})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 439)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(320, 31)
        Me.ToolStrip2.TabIndex = 11
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'tbStopAll
        '
        Me.tbStopAll.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbStopAll.Image = CType(resources.GetObject("tbStopAll.Image"), System.Drawing.Image)
        Me.tbStopAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbStopAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbStopAll.Name = "tbStopAll"
        Me.tbStopAll.Size = New System.Drawing.Size(84, 28)
        Me.tbStopAll.Text = "Stop All"
        '
        'tbPauseAll
        '
        Me.tbPauseAll.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPauseAll.Image = CType(resources.GetObject("tbPauseAll.Image"), System.Drawing.Image)
        Me.tbPauseAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbPauseAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPauseAll.Name = "tbPauseAll"
        Me.tbPauseAll.Size = New System.Drawing.Size(93, 28)
        Me.tbPauseAll.Text = "Pause All"
        '
        'tbResumeAll
        '
        Me.tbResumeAll.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbResumeAll.Image = CType(resources.GetObject("tbResumeAll.Image"), System.Drawing.Image)
        Me.tbResumeAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbResumeAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbResumeAll.Name = "tbResumeAll"
        Me.tbResumeAll.Size = New System.Drawing.Size(106, 28)
        Me.tbResumeAll.Text = "Resume All"
        '
        'chkTopMost
        '
        Me.chkTopMost.AutoSize = True
        Me.chkTopMost.Location = New System.Drawing.Point(10, 40)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(96, 22)
        Me.chkTopMost.TabIndex = 12
        Me.chkTopMost.Text = "Stay on top"
        Me.chkTopMost.UseVisualStyleBackColor = True
        '
        'frmScriptTimers
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(320, 499)
        Me.Controls.Add(Me.chkTopMost)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.rtTimers)
        Me.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmScriptTimers"
        Me.Text = "Script Timers"
        Me.sBar.ResumeLayout(False)
        Me.sBar.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtTimers As System.Windows.Forms.RichTextBox
    Friend WithEvents sBar As System.Windows.Forms.StatusStrip
    Friend WithEvents stMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbResume As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbStopAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkTopMost As System.Windows.Forms.CheckBox
    Friend WithEvents tbPauseAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbResumeAll As System.Windows.Forms.ToolStripButton
End Class
