<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFontSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFontSelection))
        Me.lbFonts = New System.Windows.Forms.ListBox()
        Me.sBar = New System.Windows.Forms.StatusStrip()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbFonts
        '
        Me.lbFonts.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFonts.FormattingEnabled = True
        Me.lbFonts.IntegralHeight = False
        Me.lbFonts.ItemHeight = 19
        Me.lbFonts.Location = New System.Drawing.Point(6, 12)
        Me.lbFonts.Name = "lbFonts"
        Me.lbFonts.Size = New System.Drawing.Size(216, 251)
        Me.lbFonts.TabIndex = 0
        '
        'sBar
        '
        Me.sBar.Location = New System.Drawing.Point(0, 434)
        Me.sBar.Name = "sBar"
        Me.sBar.Size = New System.Drawing.Size(302, 22)
        Me.sBar.TabIndex = 1
        Me.sBar.Text = "StatusStrip1"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(12, 402)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(144, 29)
        Me.btnBrowse.TabIndex = 3
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'frmFontSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(302, 456)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.lbFonts)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 250)
        Me.Name = "frmFontSelection"
        Me.Text = "Select Font"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbFonts As ListBox
    Friend WithEvents sBar As StatusStrip
    Friend WithEvents btnBrowse As Button
End Class
