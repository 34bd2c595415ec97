<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmWait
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
	Public WithEvents lblMsg As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.lblMsg = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.lblMsg.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblMsg.Name = "lblMsg"
		Me.lblMsg.TabIndex = 0
		Me.lblMsg.Text = "Please Wait..."
		Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ClientSize = New System.Drawing.Size(320, 80)
		Me.ControlBox = False
		Me.Controls.Add(Me.lblMsg)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "frmWait"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "cydeTo"
		Me.TopMost = True
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
