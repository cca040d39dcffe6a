Imports System.IO.Ports
Partial Class fmDaisy
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents sp1 As System.IO.Ports.SerialPort
    Friend WithEvents tabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents tabMeasurement As System.Windows.Forms.TabPage
    Friend WithEvents pbDisconnect As System.Windows.Forms.PictureBox
    Friend WithEvents pbConnect As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmDaisy))
        Me.sp1 = New System.IO.Ports.SerialPort(Me.components)
        Me.tabCtrl = New System.Windows.Forms.TabControl()
        Me.tabMeasurement = New System.Windows.Forms.TabPage()
        Me.lbStatus = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbTarget = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbRange = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.bnQuit = New System.Windows.Forms.Button()
        Me.bnHide = New System.Windows.Forms.Button()
        Me.lbID = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pbDisconnect = New System.Windows.Forms.PictureBox()
        Me.pbConnect = New System.Windows.Forms.PictureBox()
        Me.lbBMI = New System.Windows.Forms.Label()
        Me.lbHt = New System.Windows.Forms.Label()
        Me.lbWt = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tabConfig = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbOrganisation = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdSGP = New System.Windows.Forms.RadioButton()
        Me.rdWHO = New System.Windows.Forms.RadioButton()
        Me.bnCancel = New System.Windows.Forms.Button()
        Me.bnSave = New System.Windows.Forms.Button()
        Me.tbComPort = New System.Windows.Forms.TextBox()
        Me.lb1 = New System.Windows.Forms.Label()
        Me.tabReport = New System.Windows.Forms.TabPage()
        Me.bnDept = New System.Windows.Forms.Button()
        Me.pbReport = New System.Windows.Forms.ProgressBar()
        Me.bnFull = New System.Windows.Forms.Button()
        Me.bnIndividual = New System.Windows.Forms.Button()
        Me.icoDaisy = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.bnDetect = New System.Windows.Forms.Button()
        Me.tabCtrl.SuspendLayout()
        Me.tabMeasurement.SuspendLayout()
        CType(Me.pbDisconnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConfig.SuspendLayout()
        Me.tabReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'sp1
        '
        Me.sp1.DtrEnable = True
        '
        'tabCtrl
        '
        Me.tabCtrl.Controls.Add(Me.tabMeasurement)
        Me.tabCtrl.Controls.Add(Me.tabConfig)
        Me.tabCtrl.Controls.Add(Me.tabReport)
        Me.tabCtrl.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabCtrl.Location = New System.Drawing.Point(0, 1)
        Me.tabCtrl.Name = "tabCtrl"
        Me.tabCtrl.SelectedIndex = 0
        Me.tabCtrl.Size = New System.Drawing.Size(415, 257)
        Me.tabCtrl.TabIndex = 10
        '
        'tabMeasurement
        '
        Me.tabMeasurement.BackColor = System.Drawing.Color.Azure
        Me.tabMeasurement.Controls.Add(Me.lbStatus)
        Me.tabMeasurement.Controls.Add(Me.Label6)
        Me.tabMeasurement.Controls.Add(Me.lbTarget)
        Me.tabMeasurement.Controls.Add(Me.Label2)
        Me.tabMeasurement.Controls.Add(Me.lbRange)
        Me.tabMeasurement.Controls.Add(Me.Label8)
        Me.tabMeasurement.Controls.Add(Me.bnQuit)
        Me.tabMeasurement.Controls.Add(Me.bnHide)
        Me.tabMeasurement.Controls.Add(Me.lbID)
        Me.tabMeasurement.Controls.Add(Me.Label7)
        Me.tabMeasurement.Controls.Add(Me.pbDisconnect)
        Me.tabMeasurement.Controls.Add(Me.pbConnect)
        Me.tabMeasurement.Controls.Add(Me.lbBMI)
        Me.tabMeasurement.Controls.Add(Me.lbHt)
        Me.tabMeasurement.Controls.Add(Me.lbWt)
        Me.tabMeasurement.Controls.Add(Me.Label5)
        Me.tabMeasurement.Controls.Add(Me.Label4)
        Me.tabMeasurement.Controls.Add(Me.Label3)
        Me.tabMeasurement.Location = New System.Drawing.Point(4, 29)
        Me.tabMeasurement.Name = "tabMeasurement"
        Me.tabMeasurement.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMeasurement.Size = New System.Drawing.Size(407, 224)
        Me.tabMeasurement.TabIndex = 0
        Me.tabMeasurement.Text = "Measurement"
        Me.tabMeasurement.UseVisualStyleBackColor = True
        '
        'lbStatus
        '
        Me.lbStatus.BackColor = System.Drawing.Color.LightCyan
        Me.lbStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbStatus.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbStatus.Location = New System.Drawing.Point(79, 142)
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(307, 23)
        Me.lbStatus.TabIndex = 27
        Me.tt.SetToolTip(Me.lbStatus, "BMI Status based on the BMI computed")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 21)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Status"
        '
        'lbTarget
        '
        Me.lbTarget.BackColor = System.Drawing.Color.LightCyan
        Me.lbTarget.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbTarget.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTarget.Location = New System.Drawing.Point(286, 78)
        Me.lbTarget.Name = "lbTarget"
        Me.lbTarget.Size = New System.Drawing.Size(100, 22)
        Me.lbTarget.TabIndex = 25
        Me.tt.SetToolTip(Me.lbTarget, "Target weight gain or loss to stay in recommended range")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(208, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 21)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Target"
        '
        'lbRange
        '
        Me.lbRange.BackColor = System.Drawing.Color.LightCyan
        Me.lbRange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRange.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRange.Location = New System.Drawing.Point(155, 109)
        Me.lbRange.Name = "lbRange"
        Me.lbRange.Size = New System.Drawing.Size(231, 23)
        Me.lbRange.TabIndex = 23
        Me.tt.SetToolTip(Me.lbRange, "Recommended healthy weight range")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(14, 111)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(126, 21)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Healthy Range"
        '
        'bnQuit
        '
        Me.bnQuit.Location = New System.Drawing.Point(194, 175)
        Me.bnQuit.Name = "bnQuit"
        Me.bnQuit.Size = New System.Drawing.Size(124, 39)
        Me.bnQuit.TabIndex = 21
        Me.bnQuit.Text = "Quit"
        Me.tt.SetToolTip(Me.bnQuit, "Quit the application")
        Me.bnQuit.UseVisualStyleBackColor = True
        '
        'bnHide
        '
        Me.bnHide.Location = New System.Drawing.Point(38, 175)
        Me.bnHide.Name = "bnHide"
        Me.bnHide.Size = New System.Drawing.Size(124, 39)
        Me.bnHide.TabIndex = 20
        Me.bnHide.Text = "Hide"
        Me.tt.SetToolTip(Me.bnHide, "Hide the application to system tray")
        Me.bnHide.UseVisualStyleBackColor = True
        '
        'lbID
        '
        Me.lbID.BackColor = System.Drawing.Color.LightCyan
        Me.lbID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbID.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbID.Location = New System.Drawing.Point(83, 15)
        Me.lbID.Name = "lbID"
        Me.lbID.Size = New System.Drawing.Size(177, 22)
        Me.lbID.TabIndex = 19
        Me.tt.SetToolTip(Me.lbID, "ID number of the user")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 21)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "ID"
        '
        'pbDisconnect
        '
        Me.pbDisconnect.Image = CType(resources.GetObject("pbDisconnect.Image"), System.Drawing.Image)
        Me.pbDisconnect.Location = New System.Drawing.Point(350, 178)
        Me.pbDisconnect.Name = "pbDisconnect"
        Me.pbDisconnect.Size = New System.Drawing.Size(47, 43)
        Me.pbDisconnect.TabIndex = 16
        Me.pbDisconnect.TabStop = False
        Me.tt.SetToolTip(Me.pbDisconnect, "B10000-M is not connected")
        '
        'pbConnect
        '
        Me.pbConnect.Image = CType(resources.GetObject("pbConnect.Image"), System.Drawing.Image)
        Me.pbConnect.Location = New System.Drawing.Point(350, 178)
        Me.pbConnect.Name = "pbConnect"
        Me.pbConnect.Size = New System.Drawing.Size(47, 43)
        Me.pbConnect.TabIndex = 17
        Me.pbConnect.TabStop = False
        Me.tt.SetToolTip(Me.pbConnect, "B1000-M is connected")
        '
        'lbBMI
        '
        Me.lbBMI.BackColor = System.Drawing.Color.LightCyan
        Me.lbBMI.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbBMI.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBMI.Location = New System.Drawing.Point(83, 78)
        Me.lbBMI.Name = "lbBMI"
        Me.lbBMI.Size = New System.Drawing.Size(100, 22)
        Me.lbBMI.TabIndex = 15
        Me.tt.SetToolTip(Me.lbBMI, "BMI reading computed based on height and weight")
        '
        'lbHt
        '
        Me.lbHt.BackColor = System.Drawing.Color.LightCyan
        Me.lbHt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbHt.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbHt.Location = New System.Drawing.Point(286, 46)
        Me.lbHt.Name = "lbHt"
        Me.lbHt.Size = New System.Drawing.Size(100, 22)
        Me.lbHt.TabIndex = 14
        Me.tt.SetToolTip(Me.lbHt, "Height reading of the user")
        '
        'lbWt
        '
        Me.lbWt.BackColor = System.Drawing.Color.LightCyan
        Me.lbWt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbWt.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbWt.Location = New System.Drawing.Point(83, 47)
        Me.lbWt.Name = "lbWt"
        Me.lbWt.Size = New System.Drawing.Size(100, 22)
        Me.lbWt.TabIndex = 13
        Me.tt.SetToolTip(Me.lbWt, "Weight reading of the user")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 21)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "BMI"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(208, 47)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 21)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Ht."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 21)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Wt."
        '
        'tabConfig
        '
        Me.tabConfig.BackColor = System.Drawing.Color.Azure
        Me.tabConfig.Controls.Add(Me.bnDetect)
        Me.tabConfig.Controls.Add(Me.Label9)
        Me.tabConfig.Controls.Add(Me.tbOrganisation)
        Me.tabConfig.Controls.Add(Me.Label1)
        Me.tabConfig.Controls.Add(Me.rdSGP)
        Me.tabConfig.Controls.Add(Me.rdWHO)
        Me.tabConfig.Controls.Add(Me.bnCancel)
        Me.tabConfig.Controls.Add(Me.bnSave)
        Me.tabConfig.Controls.Add(Me.tbComPort)
        Me.tabConfig.Controls.Add(Me.lb1)
        Me.tabConfig.Location = New System.Drawing.Point(4, 29)
        Me.tabConfig.Name = "tabConfig"
        Me.tabConfig.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConfig.Size = New System.Drawing.Size(407, 224)
        Me.tabConfig.TabIndex = 1
        Me.tabConfig.Text = "Configuration"
        Me.tabConfig.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 124)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(117, 21)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "BMI Standard"
        '
        'tbOrganisation
        '
        Me.tbOrganisation.BackColor = System.Drawing.Color.Azure
        Me.tbOrganisation.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbOrganisation.Location = New System.Drawing.Point(150, 21)
        Me.tbOrganisation.Name = "tbOrganisation"
        Me.tbOrganisation.Size = New System.Drawing.Size(234, 27)
        Me.tbOrganisation.TabIndex = 23
        Me.tt.SetToolTip(Me.tbOrganisation, "Name of the organisation")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 21)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Organisation"
        '
        'rdSGP
        '
        Me.rdSGP.AutoSize = True
        Me.rdSGP.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdSGP.Location = New System.Drawing.Point(242, 122)
        Me.rdSGP.Name = "rdSGP"
        Me.rdSGP.Size = New System.Drawing.Size(59, 25)
        Me.rdSGP.TabIndex = 20
        Me.rdSGP.Text = "SGP"
        Me.tt.SetToolTip(Me.rdSGP, "Select this for Singapore BMI standard")
        Me.rdSGP.UseVisualStyleBackColor = True
        '
        'rdWHO
        '
        Me.rdWHO.AutoSize = True
        Me.rdWHO.Checked = True
        Me.rdWHO.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdWHO.Location = New System.Drawing.Point(150, 122)
        Me.rdWHO.Name = "rdWHO"
        Me.rdWHO.Size = New System.Drawing.Size(68, 25)
        Me.rdWHO.TabIndex = 19
        Me.rdWHO.TabStop = True
        Me.rdWHO.Text = "WHO"
        Me.tt.SetToolTip(Me.rdWHO, "Select this for BMI standard set by World Health Organisation")
        Me.rdWHO.UseVisualStyleBackColor = True
        '
        'bnCancel
        '
        Me.bnCancel.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnCancel.Location = New System.Drawing.Point(210, 162)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(116, 50)
        Me.bnCancel.TabIndex = 21
        Me.bnCancel.Text = "Cancel"
        Me.tt.SetToolTip(Me.bnCancel, "Cancel changes")
        Me.bnCancel.UseVisualStyleBackColor = True
        '
        'bnSave
        '
        Me.bnSave.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bnSave.Location = New System.Drawing.Point(73, 161)
        Me.bnSave.Name = "bnSave"
        Me.bnSave.Size = New System.Drawing.Size(116, 50)
        Me.bnSave.TabIndex = 9
        Me.bnSave.Text = "Save"
        Me.tt.SetToolTip(Me.bnSave, "Save the settings")
        Me.bnSave.UseVisualStyleBackColor = True
        '
        'tbComPort
        '
        Me.tbComPort.BackColor = System.Drawing.Color.Azure
        Me.tbComPort.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbComPort.Location = New System.Drawing.Point(150, 70)
        Me.tbComPort.Name = "tbComPort"
        Me.tbComPort.Size = New System.Drawing.Size(63, 27)
        Me.tbComPort.TabIndex = 7
        Me.tt.SetToolTip(Me.tbComPort, "Serial port number where B1000-M is connected to")
        '
        'lb1
        '
        Me.lb1.AutoSize = True
        Me.lb1.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb1.Location = New System.Drawing.Point(16, 73)
        Me.lb1.Name = "lb1"
        Me.lb1.Size = New System.Drawing.Size(87, 21)
        Me.lb1.TabIndex = 5
        Me.lb1.Text = "COM Port"
        '
        'tabReport
        '
        Me.tabReport.Controls.Add(Me.bnDept)
        Me.tabReport.Controls.Add(Me.pbReport)
        Me.tabReport.Controls.Add(Me.bnFull)
        Me.tabReport.Controls.Add(Me.bnIndividual)
        Me.tabReport.Location = New System.Drawing.Point(4, 29)
        Me.tabReport.Name = "tabReport"
        Me.tabReport.Size = New System.Drawing.Size(407, 224)
        Me.tabReport.TabIndex = 2
        Me.tabReport.Text = "Reports"
        Me.tabReport.UseVisualStyleBackColor = True
        '
        'bnDept
        '
        Me.bnDept.Location = New System.Drawing.Point(21, 112)
        Me.bnDept.Name = "bnDept"
        Me.bnDept.Size = New System.Drawing.Size(170, 80)
        Me.bnDept.TabIndex = 3
        Me.bnDept.Text = "Departmental Report"
        Me.tt.SetToolTip(Me.bnDept, "Generate report for department")
        Me.bnDept.UseVisualStyleBackColor = True
        '
        'pbReport
        '
        Me.pbReport.Location = New System.Drawing.Point(1, 198)
        Me.pbReport.Name = "pbReport"
        Me.pbReport.Size = New System.Drawing.Size(404, 23)
        Me.pbReport.Step = 1
        Me.pbReport.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbReport.TabIndex = 2
        Me.pbReport.Visible = False
        '
        'bnFull
        '
        Me.bnFull.Location = New System.Drawing.Point(208, 21)
        Me.bnFull.Name = "bnFull"
        Me.bnFull.Size = New System.Drawing.Size(175, 171)
        Me.bnFull.TabIndex = 1
        Me.bnFull.Text = "Full Report"
        Me.tt.SetToolTip(Me.bnFull, "Generate report for entire namelist")
        Me.bnFull.UseVisualStyleBackColor = True
        '
        'bnIndividual
        '
        Me.bnIndividual.Location = New System.Drawing.Point(21, 21)
        Me.bnIndividual.Name = "bnIndividual"
        Me.bnIndividual.Size = New System.Drawing.Size(170, 81)
        Me.bnIndividual.TabIndex = 0
        Me.bnIndividual.Text = "Individual Report"
        Me.tt.SetToolTip(Me.bnIndividual, "Generate report for individual")
        Me.bnIndividual.UseVisualStyleBackColor = True
        '
        'icoDaisy
        '
        Me.icoDaisy.Icon = CType(resources.GetObject("icoDaisy.Icon"), System.Drawing.Icon)
        Me.icoDaisy.Text = "B1000-M (Daisy)"
        '
        'tt
        '
        Me.tt.IsBalloon = True
        Me.tt.ToolTipTitle = "Daisy"
        '
        'bnDetect
        '
        Me.bnDetect.Location = New System.Drawing.Point(255, 57)
        Me.bnDetect.Name = "bnDetect"
        Me.bnDetect.Size = New System.Drawing.Size(129, 49)
        Me.bnDetect.TabIndex = 25
        Me.bnDetect.Text = "Auto Scan"
        Me.bnDetect.UseVisualStyleBackColor = True
        '
        'fmDaisy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 256)
        Me.Controls.Add(Me.tabCtrl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fmDaisy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Daisy"
        Me.tabCtrl.ResumeLayout(False)
        Me.tabMeasurement.ResumeLayout(False)
        Me.tabMeasurement.PerformLayout()
        CType(Me.pbDisconnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbConnect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConfig.ResumeLayout(False)
        Me.tabConfig.PerformLayout()
        Me.tabReport.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
