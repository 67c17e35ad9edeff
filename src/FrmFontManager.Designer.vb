<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFontManager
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
        Me.MnuAddFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRemoveFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbFolders = New System.Windows.Forms.ListBox()
        Me.lbFonts = New System.Windows.Forms.ListBox()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(464, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAddFolder, Me.MnuRemoveFolder, Me.MnuClose})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Text = "&File"
        '
        'MnuAddFolder
        '
        Me.MnuAddFolder.Name = "MnuAddFolder"
        Me.MnuAddFolder.Text = "&Add Font Folder..."
        '
        'MnuRemoveFolder
        '
        Me.MnuRemoveFolder.Name = "MnuRemoveFolder"
        Me.MnuRemoveFolder.Text = "&Remove Font Folder"
        '
        'MnuClose
        '
        Me.MnuClose.Name = "MnuClose"
        Me.MnuClose.Text = "&Close"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 339)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(464, 22)
        Me.StatusStrip1.TabIndex = 3
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'lbFolders
        '
        Me.lbFolders.FormattingEnabled = True
        Me.lbFolders.IntegralHeight = False
        Me.lbFolders.Location = New System.Drawing.Point(6, 30)
        Me.lbFolders.Name = "lbFolders"
        Me.lbFolders.Size = New System.Drawing.Size(270, 303)
        Me.lbFolders.TabIndex = 1
        '
        'lbFonts
        '
        Me.lbFonts.FormattingEnabled = True
        Me.lbFonts.IntegralHeight = False
        Me.lbFonts.Location = New System.Drawing.Point(282, 30)
        Me.lbFonts.Name = "lbFonts"
        Me.lbFonts.Size = New System.Drawing.Size(176, 303)
        Me.lbFonts.TabIndex = 2
        '
        'FrmFontManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 361)
        Me.Controls.Add(Me.lbFonts)
        Me.Controls.Add(Me.lbFolders)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFontManager"
        Me.Text = "Font Manager"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MnuFile As ToolStripMenuItem
    Friend WithEvents MnuAddFolder As ToolStripMenuItem
    Friend WithEvents MnuRemoveFolder As ToolStripMenuItem
    Friend WithEvents MnuClose As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents lbFolders As ListBox
    Friend WithEvents lbFonts As ListBox
End Class
