<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Me.btnAbout = New System.Windows.Forms.Button()
    Me.textBoxInfo = New System.Windows.Forms.TextBox()
    Me.label3 = New System.Windows.Forms.Label()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.btnClearHwInfo = New System.Windows.Forms.Button()
    Me.groupBox1 = New System.Windows.Forms.GroupBox()
    Me.coBoxRange = New System.Windows.Forms.ComboBox()
    Me.label5 = New System.Windows.Forms.Label()
    Me.coBoxChannel = New System.Windows.Forms.ComboBox()
    Me.label4 = New System.Windows.Forms.Label()
    Me.btnSingleRead = New System.Windows.Forms.Button()
    Me.btnResetSubdev = New System.Windows.Forms.Button()
    Me.coBoxSubDevs = New System.Windows.Forms.ComboBox()
    Me.label2 = New System.Windows.Forms.Label()
    Me.groupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnAbout
    '
    Me.btnAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnAbout.Location = New System.Drawing.Point(123, 337)
    Me.btnAbout.Name = "btnAbout"
    Me.btnAbout.Size = New System.Drawing.Size(105, 23)
    Me.btnAbout.TabIndex = 14
    Me.btnAbout.Text = "Info"
    Me.btnAbout.UseVisualStyleBackColor = True
    '
    'textBoxInfo
    '
    Me.textBoxInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.textBoxInfo.Location = New System.Drawing.Point(12, 116)
    Me.textBoxInfo.Multiline = True
    Me.textBoxInfo.Name = "textBoxInfo"
    Me.textBoxInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.textBoxInfo.Size = New System.Drawing.Size(628, 215)
    Me.textBoxInfo.TabIndex = 18
    Me.textBoxInfo.WordWrap = False
    '
    'label3
    '
    Me.label3.AutoSize = True
    Me.label3.Location = New System.Drawing.Point(12, 100)
    Me.label3.Name = "label3"
    Me.label3.Size = New System.Drawing.Size(151, 13)
    Me.label3.TabIndex = 17
    Me.label3.Text = "Hardware info and data output"
    '
    'btnClose
    '
    Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClose.Location = New System.Drawing.Point(535, 337)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(105, 23)
    Me.btnClose.TabIndex = 16
    Me.btnClose.Text = "Close"
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'btnClearHwInfo
    '
    Me.btnClearHwInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnClearHwInfo.Location = New System.Drawing.Point(12, 337)
    Me.btnClearHwInfo.Name = "btnClearHwInfo"
    Me.btnClearHwInfo.Size = New System.Drawing.Size(105, 23)
    Me.btnClearHwInfo.TabIndex = 15
    Me.btnClearHwInfo.Text = "Clear Output"
    Me.btnClearHwInfo.UseVisualStyleBackColor = True
    '
    'groupBox1
    '
    Me.groupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.groupBox1.Controls.Add(Me.coBoxRange)
    Me.groupBox1.Controls.Add(Me.label5)
    Me.groupBox1.Controls.Add(Me.coBoxChannel)
    Me.groupBox1.Controls.Add(Me.label4)
    Me.groupBox1.Controls.Add(Me.btnSingleRead)
    Me.groupBox1.Controls.Add(Me.btnResetSubdev)
    Me.groupBox1.Controls.Add(Me.coBoxSubDevs)
    Me.groupBox1.Controls.Add(Me.label2)
    Me.groupBox1.Location = New System.Drawing.Point(12, 12)
    Me.groupBox1.Name = "groupBox1"
    Me.groupBox1.Size = New System.Drawing.Size(628, 85)
    Me.groupBox1.TabIndex = 19
    Me.groupBox1.TabStop = False
    Me.groupBox1.Text = " AI Subdevices "
    '
    'coBoxRange
    '
    Me.coBoxRange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.coBoxRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.coBoxRange.FormattingEnabled = True
    Me.coBoxRange.Location = New System.Drawing.Point(280, 54)
    Me.coBoxRange.MaxDropDownItems = 15
    Me.coBoxRange.Name = "coBoxRange"
    Me.coBoxRange.Size = New System.Drawing.Size(231, 21)
    Me.coBoxRange.TabIndex = 7
    '
    'label5
    '
    Me.label5.AutoSize = True
    Me.label5.Location = New System.Drawing.Point(232, 57)
    Me.label5.Name = "label5"
    Me.label5.Size = New System.Drawing.Size(42, 13)
    Me.label5.TabIndex = 6
    Me.label5.Text = "Range:"
    '
    'coBoxChannel
    '
    Me.coBoxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.coBoxChannel.FormattingEnabled = True
    Me.coBoxChannel.Location = New System.Drawing.Point(83, 54)
    Me.coBoxChannel.MaxDropDownItems = 32
    Me.coBoxChannel.Name = "coBoxChannel"
    Me.coBoxChannel.Size = New System.Drawing.Size(121, 21)
    Me.coBoxChannel.TabIndex = 5
    '
    'label4
    '
    Me.label4.AutoSize = True
    Me.label4.Location = New System.Drawing.Point(21, 57)
    Me.label4.Name = "label4"
    Me.label4.Size = New System.Drawing.Size(49, 13)
    Me.label4.TabIndex = 4
    Me.label4.Text = "Channel:"
    '
    'btnSingleRead
    '
    Me.btnSingleRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSingleRead.Enabled = False
    Me.btnSingleRead.Location = New System.Drawing.Point(517, 52)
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
    '
    'frmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(652, 366)
    Me.Controls.Add(Me.groupBox1)
    Me.Controls.Add(Me.textBoxInfo)
    Me.Controls.Add(Me.label3)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.btnClearHwInfo)
    Me.Controls.Add(Me.btnAbout)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(600, 300)
    Me.Name = "frmMain"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "ME-iDS - Single Read Analog"
    Me.groupBox1.ResumeLayout(False)
    Me.groupBox1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents btnAbout As System.Windows.Forms.Button
  Private WithEvents textBoxInfo As System.Windows.Forms.TextBox
  Private WithEvents label3 As System.Windows.Forms.Label
  Private WithEvents btnClose As System.Windows.Forms.Button
  Private WithEvents btnClearHwInfo As System.Windows.Forms.Button
  Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
  Private WithEvents coBoxRange As System.Windows.Forms.ComboBox
  Private WithEvents label5 As System.Windows.Forms.Label
  Private WithEvents coBoxChannel As System.Windows.Forms.ComboBox
  Private WithEvents label4 As System.Windows.Forms.Label
  Private WithEvents btnSingleRead As System.Windows.Forms.Button
  Private WithEvents btnResetSubdev As System.Windows.Forms.Button
  Private WithEvents coBoxSubDevs As System.Windows.Forms.ComboBox
  Private WithEvents label2 As System.Windows.Forms.Label

End Class
