<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmObjectProperties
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmObjectProperties))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbLayer = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblObjectColor = New System.Windows.Forms.Label()
        Me.optColorByType = New System.Windows.Forms.RadioButton()
        Me.optColorByLayer = New System.Windows.Forms.RadioButton()
        Me.optColorSelect = New System.Windows.Forms.RadioButton()
        Me.gbEntity = New System.Windows.Forms.GroupBox()
        Me.txtAngle = New System.Windows.Forms.TextBox()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.txtDelta = New System.Windows.Forms.TextBox()
        Me.txtCenter = New System.Windows.Forms.TextBox()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblDelta = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gbText = New System.Windows.Forms.GroupBox()
        Me.sldSpacing = New System.Windows.Forms.TrackBar()
        Me.rbMirror2 = New System.Windows.Forms.RadioButton()
        Me.rbMirror1 = New System.Windows.Forms.RadioButton()
        Me.rbMirror0 = New System.Windows.Forms.RadioButton()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.cmbFont = New System.Windows.Forms.ComboBox()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.gbEntity.SuspendLayout()
        Me.gbText.SuspendLayout()
        CType(Me.sldSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Type"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Layer"
        '
        'cmbLayer
        '
        Me.cmbLayer.FormattingEnabled = True
        Me.cmbLayer.Location = New System.Drawing.Point(103, 31)
        Me.cmbLayer.Name = "cmbLayer"
        Me.cmbLayer.Size = New System.Drawing.Size(162, 22)
        Me.cmbLayer.TabIndex = 14
        '
        'lblType
        '
        Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.ForeColor = System.Drawing.Color.Blue
        Me.lblType.Location = New System.Drawing.Point(103, 9)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(163, 18)
        Me.lblType.TabIndex = 15
        Me.lblType.Text = "Line"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblObjectColor)
        Me.GroupBox1.Controls.Add(Me.optColorByType)
        Me.GroupBox1.Controls.Add(Me.optColorByLayer)
        Me.GroupBox1.Controls.Add(Me.optColorSelect)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 225)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 85)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'lblObjectColor
        '
        Me.lblObjectColor.BackColor = System.Drawing.Color.White
        Me.lblObjectColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblObjectColor.Location = New System.Drawing.Point(122, 18)
        Me.lblObjectColor.Name = "lblObjectColor"
        Me.lblObjectColor.Size = New System.Drawing.Size(130, 55)
        Me.lblObjectColor.TabIndex = 3
        '
        'optColorByType
        '
        Me.optColorByType.AutoSize = True
        Me.optColorByType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optColorByType.Location = New System.Drawing.Point(6, 59)
        Me.optColorByType.Name = "optColorByType"
        Me.optColorByType.Size = New System.Drawing.Size(92, 17)
        Me.optColorByType.TabIndex = 2
        Me.optColorByType.TabStop = True
        Me.optColorByType.Text = "Color By Type"
        Me.optColorByType.UseVisualStyleBackColor = True
        '
        'optColorByLayer
        '
        Me.optColorByLayer.AutoSize = True
        Me.optColorByLayer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optColorByLayer.Location = New System.Drawing.Point(6, 36)
        Me.optColorByLayer.Name = "optColorByLayer"
        Me.optColorByLayer.Size = New System.Drawing.Size(95, 17)
        Me.optColorByLayer.TabIndex = 1
        Me.optColorByLayer.TabStop = True
        Me.optColorByLayer.Text = "Color By Layer"
        Me.optColorByLayer.UseVisualStyleBackColor = True
        '
        'optColorSelect
        '
        Me.optColorSelect.AutoSize = True
        Me.optColorSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optColorSelect.Location = New System.Drawing.Point(6, 13)
        Me.optColorSelect.Name = "optColorSelect"
        Me.optColorSelect.Size = New System.Drawing.Size(82, 17)
        Me.optColorSelect.TabIndex = 0
        Me.optColorSelect.TabStop = True
        Me.optColorSelect.Text = "Select Color"
        Me.optColorSelect.UseVisualStyleBackColor = True
        '
        'gbEntity
        '
        Me.gbEntity.Controls.Add(Me.txtAngle)
        Me.gbEntity.Controls.Add(Me.txtLength)
        Me.gbEntity.Controls.Add(Me.txtDelta)
        Me.gbEntity.Controls.Add(Me.txtCenter)
        Me.gbEntity.Controls.Add(Me.txtEnd)
        Me.gbEntity.Controls.Add(Me.txtStart)
        Me.gbEntity.Controls.Add(Me.Label7)
        Me.gbEntity.Controls.Add(Me.Label6)
        Me.gbEntity.Controls.Add(Me.lblDelta)
        Me.gbEntity.Controls.Add(Me.Label5)
        Me.gbEntity.Controls.Add(Me.Label4)
        Me.gbEntity.Controls.Add(Me.Label3)
        Me.gbEntity.Location = New System.Drawing.Point(5, 54)
        Me.gbEntity.Name = "gbEntity"
        Me.gbEntity.Size = New System.Drawing.Size(260, 166)
        Me.gbEntity.TabIndex = 18
        Me.gbEntity.TabStop = False
        '
        'txtAngle
        '
        Me.txtAngle.Location = New System.Drawing.Point(74, 137)
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(178, 22)
        Me.txtAngle.TabIndex = 37
        Me.txtAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(74, 113)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(178, 22)
        Me.txtLength.TabIndex = 36
        Me.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDelta
        '
        Me.txtDelta.Location = New System.Drawing.Point(74, 89)
        Me.txtDelta.Name = "txtDelta"
        Me.txtDelta.Size = New System.Drawing.Size(178, 22)
        Me.txtDelta.TabIndex = 35
        Me.txtDelta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCenter
        '
        Me.txtCenter.Location = New System.Drawing.Point(74, 65)
        Me.txtCenter.Name = "txtCenter"
        Me.txtCenter.Size = New System.Drawing.Size(178, 22)
        Me.txtCenter.TabIndex = 34
        Me.txtCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(74, 41)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(178, 22)
        Me.txtEnd.TabIndex = 33
        Me.txtEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(74, 17)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(178, 22)
        Me.txtStart.TabIndex = 32
        Me.txtStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 138)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 18)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Angle"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 18)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Length"
        '
        'lblDelta
        '
        Me.lblDelta.Location = New System.Drawing.Point(6, 90)
        Me.lblDelta.Name = "lblDelta"
        Me.lblDelta.Size = New System.Drawing.Size(62, 18)
        Me.lblDelta.TabIndex = 29
        Me.lblDelta.Text = "Delta"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 18)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Center"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 18)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "End"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 18)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Start"
        '
        'gbText
        '
        Me.gbText.Controls.Add(Me.sldSpacing)
        Me.gbText.Controls.Add(Me.rbMirror2)
        Me.gbText.Controls.Add(Me.rbMirror1)
        Me.gbText.Controls.Add(Me.rbMirror0)
        Me.gbText.Controls.Add(Me.txtHeight)
        Me.gbText.Controls.Add(Me.cmbFont)
        Me.gbText.Controls.Add(Me.txtText)
        Me.gbText.Location = New System.Drawing.Point(5, 310)
        Me.gbText.Name = "gbText"
        Me.gbText.Size = New System.Drawing.Size(260, 173)
        Me.gbText.TabIndex = 19
        Me.gbText.TabStop = False
        '
        'sldSpacing
        '
        Me.sldSpacing.AutoSize = False
        Me.sldSpacing.Location = New System.Drawing.Point(79, 82)
        Me.sldSpacing.Maximum = 100
        Me.sldSpacing.Name = "sldSpacing"
        Me.sldSpacing.Size = New System.Drawing.Size(173, 29)
        Me.sldSpacing.TabIndex = 8
        Me.sldSpacing.TickFrequency = 5
        '
        'rbMirror2
        '
        Me.rbMirror2.AutoSize = True
        Me.rbMirror2.Location = New System.Drawing.Point(6, 93)
        Me.rbMirror2.Name = "rbMirror2"
        Me.rbMirror2.Size = New System.Drawing.Size(67, 18)
        Me.rbMirror2.TabIndex = 7
        Me.rbMirror2.TabStop = True
        Me.rbMirror2.Text = "Mirror Y"
        Me.rbMirror2.UseVisualStyleBackColor = True
        '
        'rbMirror1
        '
        Me.rbMirror1.AutoSize = True
        Me.rbMirror1.Location = New System.Drawing.Point(6, 69)
        Me.rbMirror1.Name = "rbMirror1"
        Me.rbMirror1.Size = New System.Drawing.Size(66, 18)
        Me.rbMirror1.TabIndex = 6
        Me.rbMirror1.TabStop = True
        Me.rbMirror1.Text = "Mirror X"
        Me.rbMirror1.UseVisualStyleBackColor = True
        '
        'rbMirror0
        '
        Me.rbMirror0.AutoSize = True
        Me.rbMirror0.Location = New System.Drawing.Point(6, 45)
        Me.rbMirror0.Name = "rbMirror0"
        Me.rbMirror0.Size = New System.Drawing.Size(74, 18)
        Me.rbMirror0.TabIndex = 5
        Me.rbMirror0.TabStop = True
        Me.rbMirror0.Text = "No Mirror"
        Me.rbMirror0.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(164, 45)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(88, 22)
        Me.txtHeight.TabIndex = 4
        '
        'cmbFont
        '
        Me.cmbFont.FormattingEnabled = True
        Me.cmbFont.Location = New System.Drawing.Point(6, 15)
        Me.cmbFont.Name = "cmbFont"
        Me.cmbFont.Size = New System.Drawing.Size(246, 22)
        Me.cmbFont.TabIndex = 3
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(6, 117)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtText.Size = New System.Drawing.Size(246, 50)
        Me.txtText.TabIndex = 2
        '
        'FrmObjectProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(270, 488)
        Me.Controls.Add(Me.gbText)
        Me.Controls.Add(Me.gbEntity)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.cmbLayer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmObjectProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Object Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbEntity.ResumeLayout(False)
        Me.gbEntity.PerformLayout()
        Me.gbText.ResumeLayout(False)
        Me.gbText.PerformLayout()
        CType(Me.sldSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLayer As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblObjectColor As System.Windows.Forms.Label
    Friend WithEvents optColorByType As System.Windows.Forms.RadioButton
    Friend WithEvents optColorByLayer As System.Windows.Forms.RadioButton
    Friend WithEvents optColorSelect As System.Windows.Forms.RadioButton
    Friend WithEvents gbEntity As System.Windows.Forms.GroupBox
    Friend WithEvents txtAngle As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents txtDelta As System.Windows.Forms.TextBox
    Friend WithEvents txtCenter As System.Windows.Forms.TextBox
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblDelta As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbText As System.Windows.Forms.GroupBox
    Friend WithEvents cmbFont As System.Windows.Forms.ComboBox
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents sldSpacing As System.Windows.Forms.TrackBar
    Friend WithEvents rbMirror2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMirror1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMirror0 As System.Windows.Forms.RadioButton
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
End Class
