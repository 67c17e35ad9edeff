<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmPreferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPreferences))
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMouseWheelReverse = New System.Windows.Forms.CheckBox()
        Me.lblPickDistance = New System.Windows.Forms.Label()
        Me.sldPickDistance = New System.Windows.Forms.TrackBar()
        Me.chkGraphicsSmoothing = New System.Windows.Forms.CheckBox()
        Me.lblPointMarkerSize = New System.Windows.Forms.Label()
        Me.sldPointMarkerSize = New System.Windows.Forms.TrackBar()
        Me.txtOrtho = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGridY = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGridX = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtAutoSaveInterval = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cmboDimensionAngle = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cmboDimensionLinear = New System.Windows.Forms.ComboBox()
        Me.chkGroupNewGeometry = New System.Windows.Forms.CheckBox()
        Me.txtSketchMinLength = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.chkPocketingMethod = New System.Windows.Forms.CheckBox()
        Me.lblArcFitTolerance = New System.Windows.Forms.Label()
        Me.lblArcResolution = New System.Windows.Forms.Label()
        Me.sldArcFitTolerance = New System.Windows.Forms.TrackBar()
        Me.sldArcResolution = New System.Windows.Forms.TrackBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblObjectColor = New System.Windows.Forms.Label()
        Me.optColorByType = New System.Windows.Forms.RadioButton()
        Me.optColorByLayer = New System.Windows.Forms.RadioButton()
        Me.optColorSelect = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnColor16 = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnColor15 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btnColor14 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnRestoreDefaultColors = New System.Windows.Forms.Button()
        Me.btnColor13 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnColor12 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnColor07 = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnColor11 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.btnColor04 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btnColor10 = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnColor03 = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnColor09 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnColor08 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnColor02 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnColor06 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnColor01 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnColor05 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnColor00 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtMaxGapDistance = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.chkReChain = New System.Windows.Forms.CheckBox()
        Me.chkRemoveColinear = New System.Windows.Forms.CheckBox()
        Me.chkRemoveDuplicate = New System.Windows.Forms.CheckBox()
        Me.chkRemoveZeroLength = New System.Windows.Forms.CheckBox()
        Me.chkHealGaps = New System.Windows.Forms.CheckBox()
        Me.lblColinear = New System.Windows.Forms.Label()
        Me.sldColinearTolerance = New System.Windows.Forms.TrackBar()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImportSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblZoomSpeed = New System.Windows.Forms.Label()
        Me.sldZoomSpeed = New System.Windows.Forms.TrackBar()
        Me.SSTab1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.sldPickDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldPointMarkerSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.sldArcFitTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldArcResolution, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.sldColinearTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.sldZoomSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.TabPage4)
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me.TabPage2)
        Me.SSTab1.Controls.Add(Me.TabPage3)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(150, 30)
        Me.SSTab1.Location = New System.Drawing.Point(5, 25)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(613, 415)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.SSTab1.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 34)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(605, 377)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Viewport"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblZoomSpeed)
        Me.GroupBox1.Controls.Add(Me.sldZoomSpeed)
        Me.GroupBox1.Controls.Add(Me.chkMouseWheelReverse)
        Me.GroupBox1.Controls.Add(Me.lblPickDistance)
        Me.GroupBox1.Controls.Add(Me.sldPickDistance)
        Me.GroupBox1.Controls.Add(Me.chkGraphicsSmoothing)
        Me.GroupBox1.Controls.Add(Me.lblPointMarkerSize)
        Me.GroupBox1.Controls.Add(Me.sldPointMarkerSize)
        Me.GroupBox1.Controls.Add(Me.txtOrtho)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtGridY)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtGridX)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(595, 366)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'chkMouseWheelReverse
        '
        Me.chkMouseWheelReverse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMouseWheelReverse.Location = New System.Drawing.Point(345, 26)
        Me.chkMouseWheelReverse.Name = "chkMouseWheelReverse"
        Me.chkMouseWheelReverse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMouseWheelReverse.Size = New System.Drawing.Size(212, 18)
        Me.chkMouseWheelReverse.TabIndex = 16
        Me.chkMouseWheelReverse.Text = "Reverse Mouse Wheel Zoom"
        Me.chkMouseWheelReverse.UseVisualStyleBackColor = True
        '
        'lblPickDistance
        '
        Me.lblPickDistance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPickDistance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPickDistance.Location = New System.Drawing.Point(10, 194)
        Me.lblPickDistance.Name = "lblPickDistance"
        Me.lblPickDistance.Size = New System.Drawing.Size(150, 35)
        Me.lblPickDistance.TabIndex = 15
        Me.lblPickDistance.Text = "Picking distance"
        Me.lblPickDistance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sldPickDistance
        '
        Me.sldPickDistance.AutoSize = False
        Me.sldPickDistance.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldPickDistance.LargeChange = 1
        Me.sldPickDistance.Location = New System.Drawing.Point(162, 194)
        Me.sldPickDistance.Maximum = 20
        Me.sldPickDistance.Minimum = 2
        Me.sldPickDistance.Name = "sldPickDistance"
        Me.sldPickDistance.Size = New System.Drawing.Size(236, 35)
        Me.sldPickDistance.TabIndex = 14
        Me.sldPickDistance.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldPickDistance.Value = 2
        '
        'chkGraphicsSmoothing
        '
        Me.chkGraphicsSmoothing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGraphicsSmoothing.Location = New System.Drawing.Point(345, 50)
        Me.chkGraphicsSmoothing.Name = "chkGraphicsSmoothing"
        Me.chkGraphicsSmoothing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGraphicsSmoothing.Size = New System.Drawing.Size(212, 18)
        Me.chkGraphicsSmoothing.TabIndex = 13
        Me.chkGraphicsSmoothing.Text = "Enable Graphics Smoothing"
        Me.chkGraphicsSmoothing.UseVisualStyleBackColor = True
        '
        'lblPointMarkerSize
        '
        Me.lblPointMarkerSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPointMarkerSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPointMarkerSize.Location = New System.Drawing.Point(10, 153)
        Me.lblPointMarkerSize.Name = "lblPointMarkerSize"
        Me.lblPointMarkerSize.Size = New System.Drawing.Size(150, 35)
        Me.lblPointMarkerSize.TabIndex = 12
        Me.lblPointMarkerSize.Text = "Size of point marker"
        Me.lblPointMarkerSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sldPointMarkerSize
        '
        Me.sldPointMarkerSize.AutoSize = False
        Me.sldPointMarkerSize.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldPointMarkerSize.LargeChange = 1
        Me.sldPointMarkerSize.Location = New System.Drawing.Point(162, 153)
        Me.sldPointMarkerSize.Minimum = 2
        Me.sldPointMarkerSize.Name = "sldPointMarkerSize"
        Me.sldPointMarkerSize.Size = New System.Drawing.Size(145, 35)
        Me.sldPointMarkerSize.TabIndex = 11
        Me.sldPointMarkerSize.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldPointMarkerSize.Value = 2
        '
        'txtOrtho
        '
        Me.txtOrtho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrtho.Location = New System.Drawing.Point(162, 79)
        Me.txtOrtho.Name = "txtOrtho"
        Me.txtOrtho.Size = New System.Drawing.Size(76, 21)
        Me.txtOrtho.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Ortho Angle"
        '
        'txtGridY
        '
        Me.txtGridY.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGridY.Location = New System.Drawing.Point(162, 52)
        Me.txtGridY.Name = "txtGridY"
        Me.txtGridY.Size = New System.Drawing.Size(76, 21)
        Me.txtGridY.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Y Grid Interval"
        '
        'txtGridX
        '
        Me.txtGridX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGridX.Location = New System.Drawing.Point(162, 25)
        Me.txtGridX.Name = "txtGridX"
        Me.txtGridX.Size = New System.Drawing.Size(76, 21)
        Me.txtGridX.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "X Grid Interval"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 34)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(605, 377)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Drawing"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtAutoSaveInterval)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.cmboDimensionAngle)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.cmboDimensionLinear)
        Me.GroupBox5.Controls.Add(Me.chkGroupNewGeometry)
        Me.GroupBox5.Controls.Add(Me.txtSketchMinLength)
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.chkPocketingMethod)
        Me.GroupBox5.Controls.Add(Me.lblArcFitTolerance)
        Me.GroupBox5.Controls.Add(Me.lblArcResolution)
        Me.GroupBox5.Controls.Add(Me.sldArcFitTolerance)
        Me.GroupBox5.Controls.Add(Me.sldArcResolution)
        Me.GroupBox5.Controls.Add(Me.GroupBox2)
        Me.GroupBox5.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(595, 366)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        '
        'txtAutoSaveInterval
        '
        Me.txtAutoSaveInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAutoSaveInterval.Location = New System.Drawing.Point(455, 115)
        Me.txtAutoSaveInterval.Name = "txtAutoSaveInterval"
        Me.txtAutoSaveInterval.Size = New System.Drawing.Size(76, 21)
        Me.txtAutoSaveInterval.TabIndex = 34
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(310, 118)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(130, 13)
        Me.Label26.TabIndex = 33
        Me.Label26.Text = "Auto Save Interval (mins)"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(180, 285)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(185, 20)
        Me.Label25.TabIndex = 32
        Me.Label25.Text = "Angle Dimension Precision"
        '
        'cmboDimensionAngle
        '
        Me.cmboDimensionAngle.FormattingEnabled = True
        Me.cmboDimensionAngle.Location = New System.Drawing.Point(377, 285)
        Me.cmboDimensionAngle.Name = "cmboDimensionAngle"
        Me.cmboDimensionAngle.Size = New System.Drawing.Size(155, 22)
        Me.cmboDimensionAngle.TabIndex = 31
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(178, 250)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(185, 20)
        Me.Label24.TabIndex = 30
        Me.Label24.Text = "Linear Dimension Precision"
        '
        'cmboDimensionLinear
        '
        Me.cmboDimensionLinear.FormattingEnabled = True
        Me.cmboDimensionLinear.Location = New System.Drawing.Point(375, 250)
        Me.cmboDimensionLinear.Name = "cmboDimensionLinear"
        Me.cmboDimensionLinear.Size = New System.Drawing.Size(155, 22)
        Me.cmboDimensionLinear.TabIndex = 29
        '
        'chkGroupNewGeometry
        '
        Me.chkGroupNewGeometry.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGroupNewGeometry.Location = New System.Drawing.Point(310, 35)
        Me.chkGroupNewGeometry.Name = "chkGroupNewGeometry"
        Me.chkGroupNewGeometry.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkGroupNewGeometry.Size = New System.Drawing.Size(220, 18)
        Me.chkGroupNewGeometry.TabIndex = 28
        Me.chkGroupNewGeometry.Text = "Group New Geometry"
        Me.chkGroupNewGeometry.UseVisualStyleBackColor = True
        '
        'txtSketchMinLength
        '
        Me.txtSketchMinLength.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSketchMinLength.Location = New System.Drawing.Point(455, 90)
        Me.txtSketchMinLength.Name = "txtSketchMinLength"
        Me.txtSketchMinLength.Size = New System.Drawing.Size(76, 21)
        Me.txtSketchMinLength.TabIndex = 27
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(310, 93)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(94, 13)
        Me.Label23.TabIndex = 26
        Me.Label23.Text = "Sketch Min Length"
        '
        'chkPocketingMethod
        '
        Me.chkPocketingMethod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPocketingMethod.Location = New System.Drawing.Point(310, 55)
        Me.chkPocketingMethod.Name = "chkPocketingMethod"
        Me.chkPocketingMethod.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkPocketingMethod.Size = New System.Drawing.Size(220, 18)
        Me.chkPocketingMethod.TabIndex = 25
        Me.chkPocketingMethod.Text = "Old Pocketing Method"
        Me.chkPocketingMethod.UseVisualStyleBackColor = True
        '
        'lblArcFitTolerance
        '
        Me.lblArcFitTolerance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArcFitTolerance.Location = New System.Drawing.Point(23, 194)
        Me.lblArcFitTolerance.Name = "lblArcFitTolerance"
        Me.lblArcFitTolerance.Size = New System.Drawing.Size(132, 26)
        Me.lblArcFitTolerance.TabIndex = 24
        Me.lblArcFitTolerance.Text = "Arc fit tolerance"
        '
        'lblArcResolution
        '
        Me.lblArcResolution.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArcResolution.Location = New System.Drawing.Point(23, 153)
        Me.lblArcResolution.Name = "lblArcResolution"
        Me.lblArcResolution.Size = New System.Drawing.Size(132, 27)
        Me.lblArcResolution.TabIndex = 23
        Me.lblArcResolution.Text = "Arc resolution"
        '
        'sldArcFitTolerance
        '
        Me.sldArcFitTolerance.AutoSize = False
        Me.sldArcFitTolerance.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldArcFitTolerance.LargeChange = 10
        Me.sldArcFitTolerance.Location = New System.Drawing.Point(162, 194)
        Me.sldArcFitTolerance.Maximum = 100
        Me.sldArcFitTolerance.Name = "sldArcFitTolerance"
        Me.sldArcFitTolerance.Size = New System.Drawing.Size(368, 35)
        Me.sldArcFitTolerance.TabIndex = 22
        Me.sldArcFitTolerance.TickFrequency = 4
        Me.sldArcFitTolerance.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'sldArcResolution
        '
        Me.sldArcResolution.AutoSize = False
        Me.sldArcResolution.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldArcResolution.LargeChange = 10
        Me.sldArcResolution.Location = New System.Drawing.Point(162, 153)
        Me.sldArcResolution.Maximum = 100
        Me.sldArcResolution.Name = "sldArcResolution"
        Me.sldArcResolution.Size = New System.Drawing.Size(368, 35)
        Me.sldArcResolution.TabIndex = 21
        Me.sldArcResolution.TickFrequency = 4
        Me.sldArcResolution.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblObjectColor)
        Me.GroupBox2.Controls.Add(Me.optColorByType)
        Me.GroupBox2.Controls.Add(Me.optColorByLayer)
        Me.GroupBox2.Controls.Add(Me.optColorSelect)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(221, 122)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        '
        'lblObjectColor
        '
        Me.lblObjectColor.BackColor = System.Drawing.Color.White
        Me.lblObjectColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblObjectColor.Location = New System.Drawing.Point(123, 51)
        Me.lblObjectColor.Name = "lblObjectColor"
        Me.lblObjectColor.Size = New System.Drawing.Size(83, 58)
        Me.lblObjectColor.TabIndex = 4
        '
        'optColorByType
        '
        Me.optColorByType.AutoSize = True
        Me.optColorByType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optColorByType.Location = New System.Drawing.Point(14, 93)
        Me.optColorByType.Name = "optColorByType"
        Me.optColorByType.Size = New System.Drawing.Size(92, 17)
        Me.optColorByType.TabIndex = 3
        Me.optColorByType.TabStop = True
        Me.optColorByType.Text = "Color By Type"
        Me.optColorByType.UseVisualStyleBackColor = True
        '
        'optColorByLayer
        '
        Me.optColorByLayer.AutoSize = True
        Me.optColorByLayer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optColorByLayer.Location = New System.Drawing.Point(14, 70)
        Me.optColorByLayer.Name = "optColorByLayer"
        Me.optColorByLayer.Size = New System.Drawing.Size(95, 17)
        Me.optColorByLayer.TabIndex = 2
        Me.optColorByLayer.TabStop = True
        Me.optColorByLayer.Text = "Color By Layer"
        Me.optColorByLayer.UseVisualStyleBackColor = True
        '
        'optColorSelect
        '
        Me.optColorSelect.AutoSize = True
        Me.optColorSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optColorSelect.Location = New System.Drawing.Point(14, 47)
        Me.optColorSelect.Name = "optColorSelect"
        Me.optColorSelect.Size = New System.Drawing.Size(82, 17)
        Me.optColorSelect.TabIndex = 1
        Me.optColorSelect.TabStop = True
        Me.optColorSelect.Text = "Select Color"
        Me.optColorSelect.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightGray
        Me.Label4.Location = New System.Drawing.Point(11, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(196, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Default Drawing Color"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 34)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(605, 377)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Colors"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnColor16)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.btnColor15)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.btnColor14)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.btnRestoreDefaultColors)
        Me.GroupBox3.Controls.Add(Me.btnColor13)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.btnColor12)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.btnColor07)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.btnColor11)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.btnColor04)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.btnColor10)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.btnColor03)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.btnColor09)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.btnColor08)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.btnColor02)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.btnColor06)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.btnColor01)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.btnColor05)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.btnColor00)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(595, 366)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'btnColor16
        '
        Me.btnColor16.Location = New System.Drawing.Point(156, 281)
        Me.btnColor16.Name = "btnColor16"
        Me.btnColor16.Size = New System.Drawing.Size(80, 23)
        Me.btnColor16.TabIndex = 34
        Me.btnColor16.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(23, 281)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(121, 21)
        Me.Label22.TabIndex = 33
        Me.Label22.Text = "Theme Text Color"
        '
        'btnColor15
        '
        Me.btnColor15.Location = New System.Drawing.Point(498, 195)
        Me.btnColor15.Name = "btnColor15"
        Me.btnColor15.Size = New System.Drawing.Size(80, 23)
        Me.btnColor15.TabIndex = 32
        Me.btnColor15.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(365, 195)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(121, 21)
        Me.Label20.TabIndex = 31
        Me.Label20.Text = "Command Preview"
        '
        'btnColor14
        '
        Me.btnColor14.Location = New System.Drawing.Point(156, 252)
        Me.btnColor14.Name = "btnColor14"
        Me.btnColor14.Size = New System.Drawing.Size(80, 23)
        Me.btnColor14.TabIndex = 30
        Me.btnColor14.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(23, 252)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(121, 21)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Theme Color 3"
        '
        'btnRestoreDefaultColors
        '
        Me.btnRestoreDefaultColors.Location = New System.Drawing.Point(465, 330)
        Me.btnRestoreDefaultColors.Name = "btnRestoreDefaultColors"
        Me.btnRestoreDefaultColors.Size = New System.Drawing.Size(124, 30)
        Me.btnRestoreDefaultColors.TabIndex = 28
        Me.btnRestoreDefaultColors.Text = "Restore Defaults"
        Me.btnRestoreDefaultColors.UseVisualStyleBackColor = True
        '
        'btnColor13
        '
        Me.btnColor13.Location = New System.Drawing.Point(156, 224)
        Me.btnColor13.Name = "btnColor13"
        Me.btnColor13.Size = New System.Drawing.Size(80, 23)
        Me.btnColor13.TabIndex = 27
        Me.btnColor13.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(23, 224)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(121, 21)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Theme Color 2"
        '
        'btnColor12
        '
        Me.btnColor12.Location = New System.Drawing.Point(156, 195)
        Me.btnColor12.Name = "btnColor12"
        Me.btnColor12.Size = New System.Drawing.Size(80, 23)
        Me.btnColor12.TabIndex = 25
        Me.btnColor12.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(23, 195)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(121, 21)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Theme Color 1"
        '
        'btnColor07
        '
        Me.btnColor07.Location = New System.Drawing.Point(498, 166)
        Me.btnColor07.Name = "btnColor07"
        Me.btnColor07.Size = New System.Drawing.Size(80, 23)
        Me.btnColor07.TabIndex = 23
        Me.btnColor07.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(365, 166)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(121, 21)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "End Points"
        '
        'btnColor11
        '
        Me.btnColor11.Location = New System.Drawing.Point(156, 166)
        Me.btnColor11.Name = "btnColor11"
        Me.btnColor11.Size = New System.Drawing.Size(80, 23)
        Me.btnColor11.TabIndex = 21
        Me.btnColor11.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(23, 166)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(121, 21)
        Me.Label19.TabIndex = 20
        Me.Label19.Text = "Point Entities"
        '
        'btnColor04
        '
        Me.btnColor04.Location = New System.Drawing.Point(498, 137)
        Me.btnColor04.Name = "btnColor04"
        Me.btnColor04.Size = New System.Drawing.Size(80, 23)
        Me.btnColor04.TabIndex = 19
        Me.btnColor04.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(365, 137)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(121, 21)
        Me.Label16.TabIndex = 18
        Me.Label16.Text = "Start Points"
        '
        'btnColor10
        '
        Me.btnColor10.Location = New System.Drawing.Point(156, 137)
        Me.btnColor10.Name = "btnColor10"
        Me.btnColor10.Size = New System.Drawing.Size(80, 23)
        Me.btnColor10.TabIndex = 17
        Me.btnColor10.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(23, 137)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(121, 21)
        Me.Label17.TabIndex = 16
        Me.Label17.Text = "Arc CCW Entities"
        '
        'btnColor03
        '
        Me.btnColor03.Location = New System.Drawing.Point(498, 108)
        Me.btnColor03.Name = "btnColor03"
        Me.btnColor03.Size = New System.Drawing.Size(80, 23)
        Me.btnColor03.TabIndex = 15
        Me.btnColor03.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(365, 108)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(121, 21)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Selection"
        '
        'btnColor09
        '
        Me.btnColor09.Location = New System.Drawing.Point(156, 108)
        Me.btnColor09.Name = "btnColor09"
        Me.btnColor09.Size = New System.Drawing.Size(80, 23)
        Me.btnColor09.TabIndex = 13
        Me.btnColor09.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(23, 108)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(121, 21)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "Arc CW Entities"
        '
        'btnColor08
        '
        Me.btnColor08.Location = New System.Drawing.Point(498, 79)
        Me.btnColor08.Name = "btnColor08"
        Me.btnColor08.Size = New System.Drawing.Size(80, 23)
        Me.btnColor08.TabIndex = 11
        Me.btnColor08.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(365, 79)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(121, 21)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Object Snap"
        '
        'btnColor02
        '
        Me.btnColor02.Location = New System.Drawing.Point(156, 79)
        Me.btnColor02.Name = "btnColor02"
        Me.btnColor02.Size = New System.Drawing.Size(80, 23)
        Me.btnColor02.TabIndex = 9
        Me.btnColor02.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(23, 79)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(121, 21)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Line Entities"
        '
        'btnColor06
        '
        Me.btnColor06.Location = New System.Drawing.Point(498, 50)
        Me.btnColor06.Name = "btnColor06"
        Me.btnColor06.Size = New System.Drawing.Size(80, 23)
        Me.btnColor06.TabIndex = 7
        Me.btnColor06.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(365, 50)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(121, 21)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Crosshair"
        '
        'btnColor01
        '
        Me.btnColor01.Location = New System.Drawing.Point(156, 50)
        Me.btnColor01.Name = "btnColor01"
        Me.btnColor01.Size = New System.Drawing.Size(80, 23)
        Me.btnColor01.TabIndex = 5
        Me.btnColor01.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(23, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(121, 21)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Zero Lines"
        '
        'btnColor05
        '
        Me.btnColor05.Location = New System.Drawing.Point(498, 21)
        Me.btnColor05.Name = "btnColor05"
        Me.btnColor05.Size = New System.Drawing.Size(80, 23)
        Me.btnColor05.TabIndex = 3
        Me.btnColor05.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(365, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 21)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Grid Points"
        '
        'btnColor00
        '
        Me.btnColor00.Location = New System.Drawing.Point(156, 21)
        Me.btnColor00.Name = "btnColor00"
        Me.btnColor00.Size = New System.Drawing.Size(80, 23)
        Me.btnColor00.TabIndex = 1
        Me.btnColor00.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(23, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(121, 21)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Background"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 34)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(605, 377)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Cleanup Settings"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtMaxGapDistance)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.chkReChain)
        Me.GroupBox4.Controls.Add(Me.chkRemoveColinear)
        Me.GroupBox4.Controls.Add(Me.chkRemoveDuplicate)
        Me.GroupBox4.Controls.Add(Me.chkRemoveZeroLength)
        Me.GroupBox4.Controls.Add(Me.chkHealGaps)
        Me.GroupBox4.Controls.Add(Me.lblColinear)
        Me.GroupBox4.Controls.Add(Me.sldColinearTolerance)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(595, 366)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        '
        'txtMaxGapDistance
        '
        Me.txtMaxGapDistance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxGapDistance.Location = New System.Drawing.Point(390, 71)
        Me.txtMaxGapDistance.Name = "txtMaxGapDistance"
        Me.txtMaxGapDistance.Size = New System.Drawing.Size(159, 21)
        Me.txtMaxGapDistance.TabIndex = 28
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(392, 48)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(117, 13)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "Maximum Gap Distance"
        '
        'chkReChain
        '
        Me.chkReChain.AutoSize = True
        Me.chkReChain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReChain.Location = New System.Drawing.Point(22, 140)
        Me.chkReChain.Name = "chkReChain"
        Me.chkReChain.Size = New System.Drawing.Size(131, 17)
        Me.chkReChain.TabIndex = 26
        Me.chkReChain.Text = "Re-Chain the Drawing"
        Me.chkReChain.UseVisualStyleBackColor = True
        '
        'chkRemoveColinear
        '
        Me.chkRemoveColinear.AutoSize = True
        Me.chkRemoveColinear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemoveColinear.Location = New System.Drawing.Point(22, 117)
        Me.chkRemoveColinear.Name = "chkRemoveColinear"
        Me.chkRemoveColinear.Size = New System.Drawing.Size(196, 17)
        Me.chkRemoveColinear.TabIndex = 25
        Me.chkRemoveColinear.Text = "Join Colinear and Cocircular Entities"
        Me.chkRemoveColinear.UseVisualStyleBackColor = True
        '
        'chkRemoveDuplicate
        '
        Me.chkRemoveDuplicate.AutoSize = True
        Me.chkRemoveDuplicate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemoveDuplicate.Location = New System.Drawing.Point(22, 94)
        Me.chkRemoveDuplicate.Name = "chkRemoveDuplicate"
        Me.chkRemoveDuplicate.Size = New System.Drawing.Size(152, 17)
        Me.chkRemoveDuplicate.TabIndex = 24
        Me.chkRemoveDuplicate.Text = "Remove Duplicate Objects"
        Me.chkRemoveDuplicate.UseVisualStyleBackColor = True
        '
        'chkRemoveZeroLength
        '
        Me.chkRemoveZeroLength.AutoSize = True
        Me.chkRemoveZeroLength.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemoveZeroLength.Location = New System.Drawing.Point(22, 71)
        Me.chkRemoveZeroLength.Name = "chkRemoveZeroLength"
        Me.chkRemoveZeroLength.Size = New System.Drawing.Size(166, 17)
        Me.chkRemoveZeroLength.TabIndex = 23
        Me.chkRemoveZeroLength.Text = "Remove Zero Length Objects"
        Me.chkRemoveZeroLength.UseVisualStyleBackColor = True
        '
        'chkHealGaps
        '
        Me.chkHealGaps.AutoSize = True
        Me.chkHealGaps.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHealGaps.Location = New System.Drawing.Point(22, 48)
        Me.chkHealGaps.Name = "chkHealGaps"
        Me.chkHealGaps.Size = New System.Drawing.Size(74, 17)
        Me.chkHealGaps.TabIndex = 22
        Me.chkHealGaps.Text = "Heal Gaps"
        Me.chkHealGaps.UseVisualStyleBackColor = True
        '
        'lblColinear
        '
        Me.lblColinear.AutoSize = True
        Me.lblColinear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColinear.Location = New System.Drawing.Point(25, 200)
        Me.lblColinear.Name = "lblColinear"
        Me.lblColinear.Size = New System.Drawing.Size(228, 13)
        Me.lblColinear.TabIndex = 21
        Me.lblColinear.Text = "Colinear and cocircular entity joining tolerance"
        '
        'sldColinearTolerance
        '
        Me.sldColinearTolerance.LargeChange = 10
        Me.sldColinearTolerance.Location = New System.Drawing.Point(28, 236)
        Me.sldColinearTolerance.Maximum = 100
        Me.sldColinearTolerance.Name = "sldColinearTolerance"
        Me.sldColinearTolerance.Size = New System.Drawing.Size(316, 45)
        Me.sldColinearTolerance.TabIndex = 20
        Me.sldColinearTolerance.TickFrequency = 4
        Me.sldColinearTolerance.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(479, 446)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(135, 39)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(623, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExportSettings, Me.mnuFileImportSettings, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'mnuFileExportSettings
        '
        Me.mnuFileExportSettings.Name = "mnuFileExportSettings"
        Me.mnuFileExportSettings.Size = New System.Drawing.Size(155, 22)
        Me.mnuFileExportSettings.Text = "Export Settings"
        '
        'mnuFileImportSettings
        '
        Me.mnuFileImportSettings.Name = "mnuFileImportSettings"
        Me.mnuFileImportSettings.Size = New System.Drawing.Size(155, 22)
        Me.mnuFileImportSettings.Text = "Import Settings"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'lblZoomSpeed
        '
        Me.lblZoomSpeed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblZoomSpeed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZoomSpeed.Location = New System.Drawing.Point(10, 235)
        Me.lblZoomSpeed.Name = "lblZoomSpeed"
        Me.lblZoomSpeed.Size = New System.Drawing.Size(150, 35)
        Me.lblZoomSpeed.TabIndex = 18
        Me.lblZoomSpeed.Text = "Mouse wheel zoom speed"
        Me.lblZoomSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sldZoomSpeed
        '
        Me.sldZoomSpeed.AutoSize = False
        Me.sldZoomSpeed.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.sldZoomSpeed.LargeChange = 1
        Me.sldZoomSpeed.Location = New System.Drawing.Point(162, 235)
        Me.sldZoomSpeed.Minimum = 1
        Me.sldZoomSpeed.Name = "sldZoomSpeed"
        Me.sldZoomSpeed.Size = New System.Drawing.Size(236, 35)
        Me.sldZoomSpeed.TabIndex = 17
        Me.sldZoomSpeed.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldZoomSpeed.Value = 5
        '
        'FrmPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 493)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximumSize = New System.Drawing.Size(639, 532)
        Me.MinimumSize = New System.Drawing.Size(639, 532)
        Me.Name = "FrmPreferences"
        Me.Text = "SketchNC Preferences"
        Me.SSTab1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.sldPickDistance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldPointMarkerSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.sldArcFitTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldArcResolution, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.sldColinearTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.sldZoomSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SSTab1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnColor07 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnColor11 As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnColor04 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnColor10 As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnColor03 As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnColor09 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnColor08 As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnColor02 As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnColor06 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnColor01 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnColor05 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnColor00 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnColor13 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnColor12 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnRestoreDefaultColors As System.Windows.Forms.Button
    Friend WithEvents btnColor14 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnColor15 As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxGapDistance As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents chkReChain As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveColinear As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveDuplicate As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveZeroLength As System.Windows.Forms.CheckBox
    Friend WithEvents chkHealGaps As System.Windows.Forms.CheckBox
    Friend WithEvents lblColinear As System.Windows.Forms.Label
    Friend WithEvents sldColinearTolerance As System.Windows.Forms.TrackBar
    Friend WithEvents btnColor16 As Button
    Friend WithEvents Label22 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuFileExportSettings As ToolStripMenuItem
    Friend WithEvents mnuFileImportSettings As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkMouseWheelReverse As CheckBox
    Friend WithEvents lblPickDistance As Label
    Friend WithEvents sldPickDistance As TrackBar
    Friend WithEvents chkGraphicsSmoothing As CheckBox
    Friend WithEvents lblPointMarkerSize As Label
    Friend WithEvents sldPointMarkerSize As TrackBar
    Friend WithEvents txtOrtho As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtGridY As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtGridX As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents txtSketchMinLength As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents chkPocketingMethod As CheckBox
    Friend WithEvents lblArcFitTolerance As Label
    Friend WithEvents lblArcResolution As Label
    Friend WithEvents sldArcFitTolerance As TrackBar
    Friend WithEvents sldArcResolution As TrackBar
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblObjectColor As Label
    Friend WithEvents optColorByType As RadioButton
    Friend WithEvents optColorByLayer As RadioButton
    Friend WithEvents optColorSelect As RadioButton
    Friend WithEvents Label4 As Label
    Friend WithEvents chkGroupNewGeometry As CheckBox
    Friend WithEvents Label25 As Label
    Friend WithEvents cmboDimensionAngle As ComboBox
    Friend WithEvents Label24 As Label
    Friend WithEvents cmboDimensionLinear As ComboBox
    Friend WithEvents txtAutoSaveInterval As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents lblZoomSpeed As Label
    Friend WithEvents sldZoomSpeed As TrackBar
End Class
