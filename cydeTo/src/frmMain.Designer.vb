<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMain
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
	Public WithEvents Inet As AxInetCtlsObjects.AxInet
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.Inet = New AxInetCtlsObjects.AxInet
		CType(Me.Inet, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Inet.Enabled = True
		Me.Inet.Location = New System.Drawing.Point(8, 8)
		Me.Inet.Name = "Inet"
		Me.Inet.Size = New System.Drawing.Size(38, 38)
		Me.Inet.TabIndex = 0
		Me.ClientSize = New System.Drawing.Size(120, 60)
		Me.Controls.Add(Me.Inet)
		Me.Name = "frmMain"
		Me.ShowInTaskbar = False
		Me.Text = "cydeTo"
		CType(Me.Inet, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
