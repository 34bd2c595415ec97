<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSettings_en
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents txtTimeout As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtTimeout = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkSafeLine = New System.Windows.Forms.CheckBox
		Me.chkAutostart = New System.Windows.Forms.CheckBox
		Me.lblProxy = New System.Windows.Forms.Label
		Me.txtProxy = New System.Windows.Forms.TextBox
		Me.chkRememberPwd = New System.Windows.Forms.CheckBox
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(8, 17)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(112, 13)
		Me.Label1.TabIndex = 17
		Me.Label1.Text = "Explorer Timeout (sec)"
		'
		'txtTimeout
		'
		Me.txtTimeout.AcceptsReturn = True
		Me.txtTimeout.BackColor = System.Drawing.SystemColors.Window
		Me.txtTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTimeout.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTimeout.Location = New System.Drawing.Point(121, 13)
		Me.txtTimeout.MaxLength = 0
		Me.txtTimeout.Name = "txtTimeout"
		Me.txtTimeout.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.txtTimeout.Size = New System.Drawing.Size(44, 20)
		Me.txtTimeout.TabIndex = 16
		Me.txtTimeout.Text = "30"
		Me.txtTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(171, 153)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.cmdCancel.Size = New System.Drawing.Size(81, 24)
		Me.cmdCancel.TabIndex = 14
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(53, 153)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.cmdOK.Size = New System.Drawing.Size(81, 24)
		Me.cmdOK.TabIndex = 13
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'chkSafeLine
		'
		Me.chkSafeLine.AutoSize = True
		Me.chkSafeLine.Location = New System.Drawing.Point(11, 51)
		Me.chkSafeLine.Name = "chkSafeLine"
		Me.chkSafeLine.Size = New System.Drawing.Size(93, 17)
		Me.chkSafeLine.TabIndex = 19
		Me.chkSafeLine.Text = "Use Safe Line"
		Me.chkSafeLine.UseVisualStyleBackColor = True
		'
		'chkAutostart
		'
		Me.chkAutostart.AutoSize = True
		Me.chkAutostart.Location = New System.Drawing.Point(11, 97)
		Me.chkAutostart.Name = "chkAutostart"
		Me.chkAutostart.Size = New System.Drawing.Size(190, 17)
		Me.chkAutostart.TabIndex = 21
		Me.chkAutostart.Text = "Launch cydeTo at Windows startup"
		Me.chkAutostart.UseVisualStyleBackColor = True
		'
		'lblProxy
		'
		Me.lblProxy.AutoSize = True
		Me.lblProxy.Location = New System.Drawing.Point(10, 124)
		Me.lblProxy.Name = "lblProxy"
		Me.lblProxy.Size = New System.Drawing.Size(33, 13)
		Me.lblProxy.TabIndex = 22
		Me.lblProxy.Text = "Proxy"
		'
		'txtProxy
		'
		Me.txtProxy.Location = New System.Drawing.Point(50, 120)
		Me.txtProxy.Name = "txtProxy"
		Me.txtProxy.Size = New System.Drawing.Size(216, 20)
		Me.txtProxy.TabIndex = 23
		'
		'chkRememberPwd
		'
		Me.chkRememberPwd.AutoSize = True
		Me.chkRememberPwd.Location = New System.Drawing.Point(11, 74)
		Me.chkRememberPwd.Name = "chkRememberPwd"
		Me.chkRememberPwd.Size = New System.Drawing.Size(126, 17)
		Me.chkRememberPwd.TabIndex = 26
		Me.chkRememberPwd.Text = "Remember Password"
		Me.chkRememberPwd.UseVisualStyleBackColor = True
		'
		'frmSettings_en
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(293, 189)
		Me.Controls.Add(Me.chkRememberPwd)
		Me.Controls.Add(Me.txtProxy)
		Me.Controls.Add(Me.lblProxy)
		Me.Controls.Add(Me.chkAutostart)
		Me.Controls.Add(Me.chkSafeLine)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.txtTimeout)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Name = "frmSettings_en"
		Me.Text = "Settings"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents chkSafeLine As System.Windows.Forms.CheckBox
	Friend WithEvents chkAutostart As System.Windows.Forms.CheckBox
	Friend WithEvents lblProxy As System.Windows.Forms.Label
	Friend WithEvents txtProxy As System.Windows.Forms.TextBox
	Friend WithEvents chkRememberPwd As System.Windows.Forms.CheckBox
#End Region 
End Class
