<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.textBoxInfo = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.numUpDownTimeout = New System.Windows.Forms.NumericUpDown()
        Me.label5 = New System.Windows.Forms.Label()
        Me.coBoxChannel = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnSingleRead = New System.Windows.Forms.Button()
        Me.btnResetSubdev = New System.Windows.Forms.Button()
        Me.coBoxSubDevs = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.btnClearHwInfo = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        CType(Me.numUpDownTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'textBoxInfo
        '
        Me.textBoxInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxInfo.Location = New System.Drawing.Point(14, 116)
        Me.textBoxInfo.Multiline = True
        Me.textBoxInfo.Name = "textBoxInfo"
        Me.textBoxInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.textBoxInfo.Size = New System.Drawing.Size(628, 256)
        Me.textBoxInfo.TabIndex = 24
        Me.textBoxInfo.WordWrap = False
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(11, 100)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(151, 13)
        Me.label3.TabIndex = 23
        Me.label3.Text = "Hardware info and data output"
        '
        'groupBox1
        '
        Me.groupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBox1.Controls.Add(Me.numUpDownTimeout)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.coBoxChannel)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.btnSingleRead)
        Me.groupBox1.Controls.Add(Me.btnResetSubdev)
        Me.groupBox1.Controls.Add(Me.coBoxSubDevs)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(14, 11)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(628, 86)
        Me.groupBox1.TabIndex = 22
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = " FI Subdevices "
        '
        'numUpDownTimeout
        '
        Me.numUpDownTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numUpDownTimeout.Location = New System.Drawing.Point(391, 54)
        Me.numUpDownTimeout.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numUpDownTimeout.Name = "numUpDownTimeout"
        Me.numUpDownTimeout.Size = New System.Drawing.Size(120, 20)
        Me.numUpDownTimeout.TabIndex = 8
        Me.numUpDownTimeout.Value = New Decimal(New Integer() {10000, 0, 0, 0})
        '
        'label5
        '
        Me.label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(273, 59)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(112, 13)
        Me.label5.TabIndex = 7
        Me.label5.Text = "Timeout ms: 0...10000"
        '
        'coBoxChannel
        '
        Me.coBoxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coBoxChannel.FormattingEnabled = True
        Me.coBoxChannel.Location = New System.Drawing.Point(83, 54)
        Me.coBoxChannel.Name = "coBoxChannel"
        Me.coBoxChannel.Size = New System.Drawing.Size(102, 21)
        Me.coBoxChannel.TabIndex = 6
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(28, 59)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(49, 13)
        Me.label4.TabIndex = 5
        Me.label4.Text = "Channel:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnSingleRead
        '
        Me.btnSingleRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSingleRead.Enabled = False
        Me.btnSingleRead.Location = New System.Drawing.Point(517, 54)
        Me.btnSingleRead.Name = "btnSingleRead"
        Me.btnSingleRead.Size = New System.Drawing.Size(105, 23)
        Me.btnSingleRead.TabIndex = 3
        Me.btnSingleRead.Text = "Read Data"
        Me.btnSingleRead.UseVisualStyleBackColor = True
        '
        'btnResetSubdev
        '
        Me.btnResetSubdev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetSubdev.Enabled = False
        Me.btnResetSubdev.Location = New System.Drawing.Point(517, 23)
        Me.btnResetSubdev.Name = "btnResetSubdev"
        Me.btnResetSubdev.Size = New System.Drawing.Size(105, 23)
        Me.btnResetSubdev.TabIndex = 2
        Me.btnResetSubdev.Text = "Reset Subdevice"
        Me.btnResetSubdev.UseVisualStyleBackColor = True
        '
        'coBoxSubDevs
        '
        Me.coBoxSubDevs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.coBoxSubDevs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coBoxSubDevs.FormattingEnabled = True
        Me.coBoxSubDevs.Location = New System.Drawing.Point(83, 23)
        Me.coBoxSubDevs.Name = "coBoxSubDevs"
        Me.coBoxSubDevs.Size = New System.Drawing.Size(428, 21)
        Me.coBoxSubDevs.TabIndex = 1
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(16, 26)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(61, 13)
        Me.label2.TabIndex = 0
        Me.label2.Text = "Subdevice:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAbout
        '
        Me.btnAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAbout.Location = New System.Drawing.Point(125, 378)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(105, 23)
        Me.btnAbout.TabIndex = 21
        Me.btnAbout.Text = "Info"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'btnClearHwInfo
        '
        Me.btnClearHwInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearHwInfo.Location = New System.Drawing.Point(14, 378)
        Me.btnClearHwInfo.Name = "btnClearHwInfo"
        Me.btnClearHwInfo.Size = New System.Drawing.Size(105, 23)
        Me.btnClearHwInfo.TabIndex = 20
        Me.btnClearHwInfo.Text = "Clear Output"
        Me.btnClearHwInfo.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(537, 378)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(105, 23)
        Me.btnClose.TabIndex = 19
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(652, 411)
        Me.Controls.Add(Me.textBoxInfo)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.btnClearHwInfo)
        Me.Controls.Add(Me.btnClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(580, 300)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ME-iDS - Single Read Frequency"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        CType(Me.numUpDownTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents textBoxInfo As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents numUpDownTimeout As System.Windows.Forms.NumericUpDown
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents coBoxChannel As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents btnSingleRead As System.Windows.Forms.Button
    Private WithEvents btnResetSubdev As System.Windows.Forms.Button
    Private WithEvents coBoxSubDevs As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents btnAbout As System.Windows.Forms.Button
    Private WithEvents btnClearHwInfo As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button

End Class
