<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEdit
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
        Me.MnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuEditFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditFindNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFormatRenumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFormatAddSpaces = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFormatRemoveSpaces = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFormatAllCaps = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFormatRemoveComments = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuGCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuGCodeSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuGCodeConvertAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuGCodeConvertActiveLayer = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuGCodeConvertSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbFileNew = New System.Windows.Forms.ToolStripButton()
        Me.tbFileOpen = New System.Windows.Forms.ToolStripButton()
        Me.tbFileSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbEditFind = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbGCodeConvertAll = New System.Windows.Forms.ToolStripButton()
        Me.rtPgm = New System.Windows.Forms.RichTextBox()
        Me.sBar = New System.Windows.Forms.StatusStrip()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuEdit, Me.MnuFormat, Me.MnuGCode})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(484, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFileNew, Me.MnuFileOpen, Me.MnuFileSave, Me.MnuFileSaveAs})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(37, 20)
        Me.MnuFile.Text = "&File"
        '
        'MnuFileNew
        '
        Me.MnuFileNew.Name = "MnuFileNew"
        Me.MnuFileNew.Size = New System.Drawing.Size(180, 22)
        Me.MnuFileNew.Text = "&New"
        '
        'MnuFileOpen
        '
        Me.MnuFileOpen.Name = "MnuFileOpen"
        Me.MnuFileOpen.Size = New System.Drawing.Size(180, 22)
        Me.MnuFileOpen.Text = "&Open..."
        '
        'MnuFileSave
        '
        Me.MnuFileSave.Name = "MnuFileSave"
        Me.MnuFileSave.Size = New System.Drawing.Size(180, 22)
        Me.MnuFileSave.Text = "&Save"
        '
        'MnuFileSaveAs
        '
        Me.MnuFileSaveAs.Name = "MnuFileSaveAs"
        Me.MnuFileSaveAs.Size = New System.Drawing.Size(180, 22)
        Me.MnuFileSaveAs.Text = "Save &As..."
        '
        'MnuEdit
        '
        Me.MnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEditCut, Me.MnuEditCopy, Me.MnuEditPaste, Me.ToolStripSeparator1, Me.MnuEditFind, Me.MnuEditFindNext, Me.MnuEditReplace})
        Me.MnuEdit.Name = "MnuEdit"
        Me.MnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.MnuEdit.Text = "&Edit"
        '
        'MnuEditCut
        '
        Me.MnuEditCut.Name = "MnuEditCut"
        Me.MnuEditCut.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditCut.Text = "Cu&t"
        '
        'MnuEditCopy
        '
        Me.MnuEditCopy.Name = "MnuEditCopy"
        Me.MnuEditCopy.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditCopy.Text = "&Copy"
        '
        'MnuEditPaste
        '
        Me.MnuEditPaste.Name = "MnuEditPaste"
        Me.MnuEditPaste.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditPaste.Text = "&Paste"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'MnuEditFind
        '
        Me.MnuEditFind.Name = "MnuEditFind"
        Me.MnuEditFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.MnuEditFind.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditFind.Text = "&Find..."
        '
        'MnuEditFindNext
        '
        Me.MnuEditFindNext.Name = "MnuEditFindNext"
        Me.MnuEditFindNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.MnuEditFindNext.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditFindNext.Text = "Find &Next"
        '
        'MnuEditReplace
        '
        Me.MnuEditReplace.Name = "MnuEditReplace"
        Me.MnuEditReplace.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.MnuEditReplace.Size = New System.Drawing.Size(180, 22)
        Me.MnuEditReplace.Text = "&Replace..."
        '
        'MnuFormat
        '
        Me.MnuFormat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFormatRenumber, Me.MnuFormatAddSpaces, Me.MnuFormatRemoveSpaces, Me.MnuFormatAllCaps, Me.MnuFormatRemoveComments})
        Me.MnuFormat.Name = "MnuFormat"
        Me.MnuFormat.Size = New System.Drawing.Size(57, 20)
        Me.MnuFormat.Text = "F&ormat"
        '
        'MnuFormatRenumber
        '
        Me.MnuFormatRenumber.Name = "MnuFormatRenumber"
        Me.MnuFormatRenumber.Size = New System.Drawing.Size(180, 22)
        Me.MnuFormatRenumber.Text = "&Renumber..."
        '
        'MnuFormatAddSpaces
        '
        Me.MnuFormatAddSpaces.Name = "MnuFormatAddSpaces"
        Me.MnuFormatAddSpaces.Size = New System.Drawing.Size(180, 22)
        Me.MnuFormatAddSpaces.Text = "&Add Spaces"
        '
        'MnuFormatRemoveSpaces
        '
        Me.MnuFormatRemoveSpaces.Name = "MnuFormatRemoveSpaces"
        Me.MnuFormatRemoveSpaces.Size = New System.Drawing.Size(180, 22)
        Me.MnuFormatRemoveSpaces.Text = "Remove &Spaces"
        '
        'MnuFormatAllCaps
        '
        Me.MnuFormatAllCaps.Name = "MnuFormatAllCaps"
        Me.MnuFormatAllCaps.Size = New System.Drawing.Size(180, 22)
        Me.MnuFormatAllCaps.Text = "All &Caps"
        '
        'MnuFormatRemoveComments
        '
        Me.MnuFormatRemoveComments.Name = "MnuFormatRemoveComments"
        Me.MnuFormatRemoveComments.Size = New System.Drawing.Size(180, 22)
        Me.MnuFormatRemoveComments.Text = "Remove Co&mments"
        '
        'MnuGCode
        '
        Me.MnuGCode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuGCodeSettings, Me.ToolStripSeparator2, Me.MnuGCodeConvertAll, Me.MnuGCodeConvertActiveLayer, Me.MnuGCodeConvertSelected})
        Me.MnuGCode.Name = "MnuGCode"
        Me.MnuGCode.Size = New System.Drawing.Size(58, 20)
        Me.MnuGCode.Text = "&G-Code"
        '
        'MnuGCodeSettings
        '
        Me.MnuGCodeSettings.Name = "MnuGCodeSettings"
        Me.MnuGCodeSettings.Size = New System.Drawing.Size(200, 22)
        Me.MnuGCodeSettings.Text = "G-Code &Settings..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(197, 6)
        '
        'MnuGCodeConvertAll
        '
        Me.MnuGCodeConvertAll.Name = "MnuGCodeConvertAll"
        Me.MnuGCodeConvertAll.Size = New System.Drawing.Size(200, 22)
        Me.MnuGCodeConvertAll.Text = "Convert &All"
        '
        'MnuGCodeConvertActiveLayer
        '
        Me.MnuGCodeConvertActiveLayer.Name = "MnuGCodeConvertActiveLayer"
        Me.MnuGCodeConvertActiveLayer.Size = New System.Drawing.Size(200, 22)
        Me.MnuGCodeConvertActiveLayer.Text = "Convert Active &Layer"
        '
        'MnuGCodeConvertSelected
        '
        Me.MnuGCodeConvertSelected.Name = "MnuGCodeConvertSelected"
        Me.MnuGCodeConvertSelected.Size = New System.Drawing.Size(200, 22)
        Me.MnuGCodeConvertSelected.Text = "Convert Se&lected"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbFileNew, Me.tbFileOpen, Me.tbFileSave, Me.ToolStripSeparator3, Me.tbEditFind, Me.ToolStripSeparator4, Me.tbGCodeConvertAll})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(484, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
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
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tbEditFind
        '
        Me.tbEditFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbEditFind.Name = "tbEditFind"
        Me.tbEditFind.Size = New System.Drawing.Size(34, 22)
        Me.tbEditFind.Text = "Find"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tbGCodeConvertAll
        '
        Me.tbGCodeConvertAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbGCodeConvertAll.Name = "tbGCodeConvertAll"
        Me.tbGCodeConvertAll.Size = New System.Drawing.Size(71, 22)
        Me.tbGCodeConvertAll.Text = "Convert All"
        '
        'rtPgm
        '
        Me.rtPgm.AcceptsTab = True
        Me.rtPgm.DetectUrls = False
        Me.rtPgm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtPgm.HideSelection = False
        Me.rtPgm.Location = New System.Drawing.Point(0, 49)
        Me.rtPgm.Name = "rtPgm"
        Me.rtPgm.Size = New System.Drawing.Size(484, 490)
        Me.rtPgm.TabIndex = 2
        Me.rtPgm.Text = ""
        Me.rtPgm.WordWrap = False
        '
        'sBar
        '
        Me.sBar.Location = New System.Drawing.Point(0, 539)
        Me.sBar.Name = "sBar"
        Me.sBar.Size = New System.Drawing.Size(484, 22)
        Me.sBar.TabIndex = 3
        Me.sBar.Text = "StatusStrip1"
        '
        'FrmEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 561)
        Me.Controls.Add(Me.rtPgm)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmEdit"
        Me.Text = "NC Program"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditFindNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFormat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFormatRenumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFormatAddSpaces As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFormatRemoveSpaces As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFormatAllCaps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFormatRemoveComments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuGCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuGCodeSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuGCodeConvertAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuGCodeConvertActiveLayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuGCodeConvertSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbFileNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbEditFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbGCodeConvertAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents rtPgm As System.Windows.Forms.RichTextBox
    Friend WithEvents sBar As System.Windows.Forms.StatusStrip
End Class
