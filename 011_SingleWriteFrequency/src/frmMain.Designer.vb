Namespace Single_Write_Frequency
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.coBoxPortConfiguration = New System.Windows.Forms.ComboBox()
        Me.btnSetConfig = New System.Windows.Forms.Button()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnReadData = New System.Windows.Forms.Button()
        Me.btnWriteData = New System.Windows.Forms.Button()
        Me.groupBox6 = New System.Windows.Forms.GroupBox()
        Me.rBtnWriteModeSynchronous = New System.Windows.Forms.RadioButton()
        Me.rBtnWriteModeDirect = New System.Windows.Forms.RadioButton()
        Me.groupBox5 = New System.Windows.Forms.GroupBox()
        Me.rBtnStarttypeSoft = New System.Windows.Forms.RadioButton()
        Me.rBtnStarttypeHard = New System.Windows.Forms.RadioButton()
        Me.txtBoxFirstPhase = New System.Windows.Forms.TextBox()
        Me.txtBoxTotalTime = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.rBtnStartLevelLow = New System.Windows.Forms.RadioButton()
        Me.rBtnStartLevelHigh = New System.Windows.Forms.RadioButton()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.rBtnSynchronousOutput = New System.Windows.Forms.RadioButton()
        Me.rBtnImmediateOutput = New System.Windows.Forms.RadioButton()
        Me.coBoxChannel = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnResetSubdev = New System.Windows.Forms.Button()
        Me.coBoxSubDevs = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.textBoxInfo = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.btnClearHwInfo = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.groupBox6.SuspendLayout()
        Me.groupBox5.SuspendLayout()
        Me.groupBox4.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.Label1)
        Me.groupBox1.Controls.Add(Me.coBoxPortConfiguration)
        Me.groupBox1.Controls.Add(Me.btnSetConfig)
        Me.groupBox1.Controls.Add(Me.groupBox3)
        Me.groupBox1.Controls.Add(Me.groupBox2)
        Me.groupBox1.Controls.Add(Me.coBoxChannel)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.btnResetSubdev)
        Me.groupBox1.Controls.Add(Me.coBoxSubDevs)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(11, 10)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(630, 241)
        Me.groupBox1.TabIndex = 33
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = " FO Subdevices "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(238, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Port configuration:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'coBoxPortConfiguration
        '
        Me.coBoxPortConfiguration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coBoxPortConfiguration.Enabled = False
        Me.coBoxPortConfiguration.FormattingEnabled = True
        Me.coBoxPortConfiguration.Location = New System.Drawing.Point(337, 49)
        Me.coBoxPortConfiguration.Name = "coBoxPortConfiguration"
        Me.coBoxPortConfiguration.Size = New System.Drawing.Size(169, 21)
        Me.coBoxPortConfiguration.TabIndex = 15
        '
        'btnSetConfig
        '
        Me.btnSetConfig.Enabled = False
        Me.btnSetConfig.Location = New System.Drawing.Point(11, 151)
        Me.btnSetConfig.Name = "btnSetConfig"
        Me.btnSetConfig.Size = New System.Drawing.Size(105, 23)
        Me.btnSetConfig.TabIndex = 2
        Me.btnSetConfig.Text = "Set Config"
        Me.btnSetConfig.UseVisualStyleBackColor = True
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.btnReadData)
        Me.groupBox3.Controls.Add(Me.btnWriteData)
        Me.groupBox3.Controls.Add(Me.groupBox6)
        Me.groupBox3.Controls.Add(Me.groupBox5)
        Me.groupBox3.Controls.Add(Me.txtBoxFirstPhase)
        Me.groupBox3.Controls.Add(Me.txtBoxTotalTime)
        Me.groupBox3.Controls.Add(Me.label6)
        Me.groupBox3.Controls.Add(Me.label5)
        Me.groupBox3.Controls.Add(Me.groupBox4)
        Me.groupBox3.Location = New System.Drawing.Point(157, 77)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(467, 156)
        Me.groupBox3.TabIndex = 13
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = " Write "
        '
        'btnReadData
        '
        Me.btnReadData.Enabled = False
        Me.btnReadData.Location = New System.Drawing.Point(350, 125)
        Me.btnReadData.Name = "btnReadData"
        Me.btnReadData.Size = New System.Drawing.Size(105, 23)
        Me.btnReadData.TabIndex = 8
        Me.btnReadData.Text = "Read Data"
        Me.btnReadData.UseVisualStyleBackColor = True
        '
        'btnWriteData
        '
        Me.btnWriteData.Enabled = False
        Me.btnWriteData.Location = New System.Drawing.Point(350, 93)
        Me.btnWriteData.Name = "btnWriteData"
        Me.btnWriteData.Size = New System.Drawing.Size(105, 23)
        Me.btnWriteData.TabIndex = 7
        Me.btnWriteData.Text = "Write Data"
        Me.btnWriteData.UseVisualStyleBackColor = True
        '
        'groupBox6
        '
        Me.groupBox6.Controls.Add(Me.rBtnWriteModeSynchronous)
        Me.groupBox6.Controls.Add(Me.rBtnWriteModeDirect)
        Me.groupBox6.Location = New System.Drawing.Point(301, 17)
        Me.groupBox6.Name = "groupBox6"
        Me.groupBox6.Size = New System.Drawing.Size(159, 67)
        Me.groupBox6.TabIndex = 6
        Me.groupBox6.TabStop = False
        Me.groupBox6.Text = " Write mode "
        '
        'rBtnWriteModeSynchronous
        '
        Me.rBtnWriteModeSynchronous.AutoSize = True
        Me.rBtnWriteModeSynchronous.Location = New System.Drawing.Point(6, 42)
        Me.rBtnWriteModeSynchronous.Name = "rBtnWriteModeSynchronous"
        Me.rBtnWriteModeSynchronous.Size = New System.Drawing.Size(147, 17)
        Me.rBtnWriteModeSynchronous.TabIndex = 1
        Me.rBtnWriteModeSynchronous.TabStop = True
        Me.rBtnWriteModeSynchronous.Text = "Synchronous (with others)"
        Me.rBtnWriteModeSynchronous.UseVisualStyleBackColor = True
        '
        'rBtnWriteModeDirect
        '
        Me.rBtnWriteModeDirect.AutoSize = True
        Me.rBtnWriteModeDirect.Checked = True
        Me.rBtnWriteModeDirect.Location = New System.Drawing.Point(6, 19)
        Me.rBtnWriteModeDirect.Name = "rBtnWriteModeDirect"
        Me.rBtnWriteModeDirect.Size = New System.Drawing.Size(105, 17)
        Me.rBtnWriteModeDirect.TabIndex = 0
        Me.rBtnWriteModeDirect.TabStop = True
        Me.rBtnWriteModeDirect.Text = "Direct (start now)"
        Me.rBtnWriteModeDirect.UseVisualStyleBackColor = True
        '
        'groupBox5
        '
        Me.groupBox5.Controls.Add(Me.rBtnStarttypeSoft)
        Me.groupBox5.Controls.Add(Me.rBtnStarttypeHard)
        Me.groupBox5.Location = New System.Drawing.Point(123, 17)
        Me.groupBox5.Name = "groupBox5"
        Me.groupBox5.Size = New System.Drawing.Size(172, 67)
        Me.groupBox5.TabIndex = 5
        Me.groupBox5.TabStop = False
        Me.groupBox5.Text = " Signal start type "
        '
        'rBtnStarttypeSoft
        '
        Me.rBtnStarttypeSoft.AutoSize = True
        Me.rBtnStarttypeSoft.Location = New System.Drawing.Point(7, 42)
        Me.rBtnStarttypeSoft.Name = "rBtnStarttypeSoft"
        Me.rBtnStarttypeSoft.Size = New System.Drawing.Size(155, 17)
        Me.rBtnStarttypeSoft.TabIndex = 1
        Me.rBtnStarttypeSoft.TabStop = True
        Me.rBtnStarttypeSoft.Text = "Soft (on start of new period)"
        Me.rBtnStarttypeSoft.UseVisualStyleBackColor = True
        '
        'rBtnStarttypeHard
        '
        Me.rBtnStarttypeHard.AutoSize = True
        Me.rBtnStarttypeHard.Checked = True
        Me.rBtnStarttypeHard.Location = New System.Drawing.Point(7, 19)
        Me.rBtnStarttypeHard.Name = "rBtnStarttypeHard"
        Me.rBtnStarttypeHard.Size = New System.Drawing.Size(111, 17)
        Me.rBtnStarttypeHard.TabIndex = 0
        Me.rBtnStarttypeHard.TabStop = True
        Me.rBtnStarttypeHard.Text = "Hard (immediately)"
        Me.rBtnStarttypeHard.UseVisualStyleBackColor = True
        '
        'txtBoxFirstPhase
        '
        Me.txtBoxFirstPhase.Location = New System.Drawing.Point(125, 125)
        Me.txtBoxFirstPhase.Name = "txtBoxFirstPhase"
        Me.txtBoxFirstPhase.Size = New System.Drawing.Size(100, 20)
        Me.txtBoxFirstPhase.TabIndex = 4
        Me.txtBoxFirstPhase.Text = "0,2"
        '
        'txtBoxTotalTime
        '
        Me.txtBoxTotalTime.Location = New System.Drawing.Point(125, 96)
        Me.txtBoxTotalTime.Name = "txtBoxTotalTime"
        Me.txtBoxTotalTime.Size = New System.Drawing.Size(100, 20)
        Me.txtBoxTotalTime.TabIndex = 3
        Me.txtBoxTotalTime.Text = "1"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(9, 128)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(110, 13)
        Me.label6.TabIndex = 2
        Me.label6.Text = "Signal first phase sec:"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(9, 99)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(106, 13)
        Me.label5.TabIndex = 1
        Me.label5.Text = "Total signal time sec:"
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.rBtnStartLevelLow)
        Me.groupBox4.Controls.Add(Me.rBtnStartLevelHigh)
        Me.groupBox4.Location = New System.Drawing.Point(6, 17)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(109, 67)
        Me.groupBox4.TabIndex = 0
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = " Signal start level "
        '
        'rBtnStartLevelLow
        '
        Me.rBtnStartLevelLow.AutoSize = True
        Me.rBtnStartLevelLow.Location = New System.Drawing.Point(6, 42)
        Me.rBtnStartLevelLow.Name = "rBtnStartLevelLow"
        Me.rBtnStartLevelLow.Size = New System.Drawing.Size(45, 17)
        Me.rBtnStartLevelLow.TabIndex = 1
        Me.rBtnStartLevelLow.Text = "Low"
        Me.rBtnStartLevelLow.UseVisualStyleBackColor = True
        '
        'rBtnStartLevelHigh
        '
        Me.rBtnStartLevelHigh.AutoSize = True
        Me.rBtnStartLevelHigh.Checked = True
        Me.rBtnStartLevelHigh.Location = New System.Drawing.Point(6, 19)
        Me.rBtnStartLevelHigh.Name = "rBtnStartLevelHigh"
        Me.rBtnStartLevelHigh.Size = New System.Drawing.Size(47, 17)
        Me.rBtnStartLevelHigh.TabIndex = 0
        Me.rBtnStartLevelHigh.TabStop = True
        Me.rBtnStartLevelHigh.Text = "High"
        Me.rBtnStartLevelHigh.UseVisualStyleBackColor = True
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.rBtnSynchronousOutput)
        Me.groupBox2.Controls.Add(Me.rBtnImmediateOutput)
        Me.groupBox2.Location = New System.Drawing.Point(4, 77)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(147, 68)
        Me.groupBox2.TabIndex = 12
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = " FO Configuration "
        '
        'rBtnSynchronousOutput
        '
        Me.rBtnSynchronousOutput.AutoSize = True
        Me.rBtnSynchronousOutput.Location = New System.Drawing.Point(12, 42)
        Me.rBtnSynchronousOutput.Name = "rBtnSynchronousOutput"
        Me.rBtnSynchronousOutput.Size = New System.Drawing.Size(120, 17)
        Me.rBtnSynchronousOutput.TabIndex = 1
        Me.rBtnSynchronousOutput.Text = "Synchronous output"
        Me.rBtnSynchronousOutput.UseVisualStyleBackColor = True
        '
        'rBtnImmediateOutput
        '
        Me.rBtnImmediateOutput.AutoSize = True
        Me.rBtnImmediateOutput.Checked = True
        Me.rBtnImmediateOutput.Location = New System.Drawing.Point(12, 19)
        Me.rBtnImmediateOutput.Name = "rBtnImmediateOutput"
        Me.rBtnImmediateOutput.Size = New System.Drawing.Size(106, 17)
        Me.rBtnImmediateOutput.TabIndex = 0
        Me.rBtnImmediateOutput.TabStop = True
        Me.rBtnImmediateOutput.Text = "Immediate output"
        Me.rBtnImmediateOutput.UseVisualStyleBackColor = True
        '
        'coBoxChannel
        '
        Me.coBoxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coBoxChannel.FormattingEnabled = True
        Me.coBoxChannel.Location = New System.Drawing.Point(78, 49)
        Me.coBoxChannel.Name = "coBoxChannel"
        Me.coBoxChannel.Size = New System.Drawing.Size(73, 21)
        Me.coBoxChannel.TabIndex = 11
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(8, 52)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(49, 13)
        Me.label4.TabIndex = 10
        Me.label4.Text = "Channel:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnResetSubdev
        '
        Me.btnResetSubdev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetSubdev.Enabled = False
        Me.btnResetSubdev.Location = New System.Drawing.Point(512, 19)
        Me.btnResetSubdev.Name = "btnResetSubdev"
        Me.btnResetSubdev.Size = New System.Drawing.Size(105, 23)
        Me.btnResetSubdev.TabIndex = 9
        Me.btnResetSubdev.Text = "Reset Subdevice"
        Me.btnResetSubdev.UseVisualStyleBackColor = True
        '
        'coBoxSubDevs
        '
        Me.coBoxSubDevs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.coBoxSubDevs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coBoxSubDevs.FormattingEnabled = True
        Me.coBoxSubDevs.Location = New System.Drawing.Point(78, 19)
        Me.coBoxSubDevs.Name = "coBoxSubDevs"
        Me.coBoxSubDevs.Size = New System.Drawing.Size(428, 21)
        Me.coBoxSubDevs.TabIndex = 8
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(8, 22)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(61, 13)
        Me.label2.TabIndex = 7
        Me.label2.Text = "Subdevice:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'textBoxInfo
        '
        Me.textBoxInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxInfo.Location = New System.Drawing.Point(11, 270)
        Me.textBoxInfo.Multiline = True
        Me.textBoxInfo.Name = "textBoxInfo"
        Me.textBoxInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.textBoxInfo.Size = New System.Drawing.Size(630, 157)
        Me.textBoxInfo.TabIndex = 32
        Me.textBoxInfo.WordWrap = False
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(11, 254)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(151, 13)
        Me.label3.TabIndex = 31
        Me.label3.Text = "Hardware info and data output"
        '
        'btnAbout
        '
        Me.btnAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAbout.Location = New System.Drawing.Point(124, 433)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(105, 23)
        Me.btnAbout.TabIndex = 30
        Me.btnAbout.Text = "Info"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'btnClearHwInfo
        '
        Me.btnClearHwInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearHwInfo.Location = New System.Drawing.Point(13, 433)
        Me.btnClearHwInfo.Name = "btnClearHwInfo"
        Me.btnClearHwInfo.Size = New System.Drawing.Size(105, 23)
        Me.btnClearHwInfo.TabIndex = 29
        Me.btnClearHwInfo.Text = "Clear Output"
        Me.btnClearHwInfo.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(536, 433)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(105, 23)
        Me.btnClose.TabIndex = 28
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(652, 466)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.textBoxInfo)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.btnClearHwInfo)
        Me.Controls.Add(Me.btnClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(660, 440)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ME-iDS - Single Write Frequency"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.groupBox6.ResumeLayout(False)
        Me.groupBox6.PerformLayout()
        Me.groupBox5.ResumeLayout(False)
        Me.groupBox5.PerformLayout()
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox4.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents btnSetConfig As System.Windows.Forms.Button
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents btnReadData As System.Windows.Forms.Button
    Private WithEvents btnWriteData As System.Windows.Forms.Button
    Private WithEvents groupBox6 As System.Windows.Forms.GroupBox
    Private WithEvents rBtnWriteModeSynchronous As System.Windows.Forms.RadioButton
    Private WithEvents rBtnWriteModeDirect As System.Windows.Forms.RadioButton
    Private WithEvents groupBox5 As System.Windows.Forms.GroupBox
    Private WithEvents rBtnStarttypeSoft As System.Windows.Forms.RadioButton
    Private WithEvents rBtnStarttypeHard As System.Windows.Forms.RadioButton
    Private WithEvents txtBoxFirstPhase As System.Windows.Forms.TextBox
    Private WithEvents txtBoxTotalTime As System.Windows.Forms.TextBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents rBtnStartLevelLow As System.Windows.Forms.RadioButton
    Private WithEvents rBtnStartLevelHigh As System.Windows.Forms.RadioButton
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents rBtnSynchronousOutput As System.Windows.Forms.RadioButton
    Private WithEvents rBtnImmediateOutput As System.Windows.Forms.RadioButton
    Private WithEvents coBoxChannel As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents btnResetSubdev As System.Windows.Forms.Button
    Private WithEvents coBoxSubDevs As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents textBoxInfo As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents btnAbout As System.Windows.Forms.Button
    Private WithEvents btnClearHwInfo As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents coBoxPortConfiguration As System.Windows.Forms.ComboBox
    Private WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
