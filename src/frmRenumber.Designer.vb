<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRenumber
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRenumber))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMaxDigits = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIncrement = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStartBlock = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnRenumber = New System.Windows.Forms.Button()
        Me.chkAddSpc = New System.Windows.Forms.CheckBox()
        Me.optRenExisting = New System.Windows.Forms.RadioButton()
        Me.optRenGoto = New System.Windows.Forms.RadioButton()
        Me.optRenNoBlank = New System.Windows.Forms.RadioButton()
        Me.optRenumberAll = New System.Windows.Forms.RadioButton()
        Me.optRemoveBlock = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtMaxDigits)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtIncrement)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtStartBlock)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.btnRenumber)
        Me.GroupBox1.Controls.Add(Me.chkAddSpc)
        Me.GroupBox1.Controls.Add(Me.optRenExisting)
        Me.GroupBox1.Controls.Add(Me.optRenGoto)
        Me.GroupBox1.Controls.Add(Me.optRenNoBlank)
        Me.GroupBox1.Controls.Add(Me.optRenumberAll)
        Me.GroupBox1.Controls.Add(Me.optRemoveBlock)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(336, 348)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtMaxDigits
        '
        Me.txtMaxDigits.Location = New System.Drawing.Point(6, 312)
        Me.txtMaxDigits.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMaxDigits.Name = "txtMaxDigits"
        Me.txtMaxDigits.Size = New System.Drawing.Size(123, 22)
        Me.txtMaxDigits.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 295)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 14)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Max # Digits"
        '
        'txtIncrement
        '
        Me.txtIncrement.Location = New System.Drawing.Point(6, 259)
        Me.txtIncrement.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtIncrement.Name = "txtIncrement"
        Me.txtIncrement.Size = New System.Drawing.Size(123, 22)
        Me.txtIncrement.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 242)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 14)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Block # Increment"
        '
        'txtStartBlock
        '
        Me.txtStartBlock.Location = New System.Drawing.Point(6, 209)
        Me.txtStartBlock.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtStartBlock.Name = "txtStartBlock"
        Me.txtStartBlock.Size = New System.Drawing.Size(123, 22)
        Me.txtStartBlock.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 14)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Start Block #"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(181, 259)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(140, 38)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnRenumber
        '
        Me.btnRenumber.Location = New System.Drawing.Point(181, 209)
        Me.btnRenumber.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRenumber.Name = "btnRenumber"
        Me.btnRenumber.Size = New System.Drawing.Size(140, 38)
        Me.btnRenumber.TabIndex = 6
        Me.btnRenumber.Text = "Renumber"
        Me.btnRenumber.UseVisualStyleBackColor = True
        '
        'chkAddSpc
        '
        Me.chkAddSpc.AutoSize = True
        Me.chkAddSpc.Location = New System.Drawing.Point(6, 153)
        Me.chkAddSpc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAddSpc.Name = "chkAddSpc"
        Me.chkAddSpc.Size = New System.Drawing.Size(201, 18)
        Me.chkAddSpc.TabIndex = 5
        Me.chkAddSpc.Text = "Add a space after block number"
        Me.chkAddSpc.UseVisualStyleBackColor = True
        '
        'optRenExisting
        '
        Me.optRenExisting.AutoSize = True
        Me.optRenExisting.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRenExisting.Location = New System.Drawing.Point(6, 119)
        Me.optRenExisting.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optRenExisting.Name = "optRenExisting"
        Me.optRenExisting.Size = New System.Drawing.Size(246, 20)
        Me.optRenExisting.TabIndex = 4
        Me.optRenExisting.TabStop = True
        Me.optRenExisting.Text = "Renumber existing block numbers only"
        Me.optRenExisting.UseVisualStyleBackColor = True
        '
        'optRenGoto
        '
        Me.optRenGoto.AutoSize = True
        Me.optRenGoto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRenGoto.Location = New System.Drawing.Point(6, 94)
        Me.optRenGoto.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optRenGoto.Name = "optRenGoto"
        Me.optRenGoto.Size = New System.Drawing.Size(217, 20)
        Me.optRenGoto.TabIndex = 3
        Me.optRenGoto.TabStop = True
        Me.optRenGoto.Text = "Renumber referenced blocks only"
        Me.optRenGoto.UseVisualStyleBackColor = True
        '
        'optRenNoBlank
        '
        Me.optRenNoBlank.AutoSize = True
        Me.optRenNoBlank.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRenNoBlank.Location = New System.Drawing.Point(6, 70)
        Me.optRenNoBlank.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optRenNoBlank.Name = "optRenNoBlank"
        Me.optRenNoBlank.Size = New System.Drawing.Size(279, 20)
        Me.optRenNoBlank.TabIndex = 2
        Me.optRenNoBlank.TabStop = True
        Me.optRenNoBlank.Text = "Renumber all but blank and comment blocks"
        Me.optRenNoBlank.UseVisualStyleBackColor = True
        '
        'optRenumberAll
        '
        Me.optRenumberAll.AutoSize = True
        Me.optRenumberAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRenumberAll.Location = New System.Drawing.Point(6, 46)
        Me.optRenumberAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optRenumberAll.Name = "optRenumberAll"
        Me.optRenumberAll.Size = New System.Drawing.Size(141, 20)
        Me.optRenumberAll.TabIndex = 1
        Me.optRenumberAll.TabStop = True
        Me.optRenumberAll.Text = "Renumber all blocks"
        Me.optRenumberAll.UseVisualStyleBackColor = True
        '
        'optRemoveBlock
        '
        Me.optRemoveBlock.AutoSize = True
        Me.optRemoveBlock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveBlock.Location = New System.Drawing.Point(6, 21)
        Me.optRemoveBlock.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.optRemoveBlock.Name = "optRemoveBlock"
        Me.optRemoveBlock.Size = New System.Drawing.Size(159, 20)
        Me.optRemoveBlock.TabIndex = 0
        Me.optRemoveBlock.TabStop = True
        Me.optRemoveBlock.Text = "Remove block numbers"
        Me.optRemoveBlock.UseVisualStyleBackColor = True
        '
        'frmRenumber
        '
        Me.AcceptButton = Me.btnRenumber
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(349, 357)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmRenumber"
        Me.Text = "Renumber Program"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents txtStartBlock As Windows.Forms.TextBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents btnCancel As Windows.Forms.Button
    Friend WithEvents btnRenumber As Windows.Forms.Button
    Friend WithEvents chkAddSpc As Windows.Forms.CheckBox
    Friend WithEvents optRenExisting As Windows.Forms.RadioButton
    Friend WithEvents optRenGoto As Windows.Forms.RadioButton
    Friend WithEvents optRenNoBlank As Windows.Forms.RadioButton
    Friend WithEvents optRenumberAll As Windows.Forms.RadioButton
    Friend WithEvents optRemoveBlock As Windows.Forms.RadioButton
    Friend WithEvents txtMaxDigits As Windows.Forms.TextBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents txtIncrement As Windows.Forms.TextBox
    Friend WithEvents Label2 As Windows.Forms.Label
End Class
