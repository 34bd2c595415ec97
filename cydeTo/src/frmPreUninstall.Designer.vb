<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPreUninstall
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then components.Dispose()
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	Private components As System.ComponentModel.IContainer
	Public WithEvents lblMessage As System.Windows.Forms.Label
	Public WithEvents lblVolume As System.Windows.Forms.Label
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents txtCode As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.lblMessage = New System.Windows.Forms.Label
		Me.lblVolume = New System.Windows.Forms.Label
		Me.lblCode = New System.Windows.Forms.Label
		Me.txtCode = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.lblMessage.Location = New System.Drawing.Point(12, 9)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(360, 90)
		Me.lblVolume.Location = New System.Drawing.Point(12, 105)
		Me.lblVolume.Name = "lblVolume"
		Me.lblVolume.Size = New System.Drawing.Size(360, 20)
		Me.lblCode.Location = New System.Drawing.Point(12, 135)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.Size = New System.Drawing.Size(80, 20)
		Me.lblCode.Text = "Key"
		Me.txtCode.Location = New System.Drawing.Point(100, 132)
		Me.txtCode.Name = "txtCode"
		Me.txtCode.Size = New System.Drawing.Size(272, 20)
		Me.txtCode.TabIndex = 0
		Me.cmdOK.Location = New System.Drawing.Point(200, 165)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(80, 25)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "OK"
		Me.cmdCancel.Location = New System.Drawing.Point(292, 165)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(384, 202)
		Me.Controls.Add(Me.lblMessage)
		Me.Controls.Add(Me.lblVolume)
		Me.Controls.Add(Me.lblCode)
		Me.Controls.Add(Me.txtCode)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "frmPreUninstall"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Before you uninstall"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
