<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDialUp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdDial As System.Windows.Forms.Button
	Public WithEvents cmbDialNames As System.Windows.Forms.ComboBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDialUp))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdDial = New System.Windows.Forms.Button
		Me.cmbDialNames = New System.Windows.Forms.ComboBox
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Dial-Up"
		Me.ClientSize = New System.Drawing.Size(290, 129)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Icon = CType(resources.GetObject("frmDialUp.Icon"), System.Drawing.Icon)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmDialUp"
		Me.cmdDial.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdDial.Text = "Dial"
		Me.cmdDial.Size = New System.Drawing.Size(81, 25)
		Me.cmdDial.Location = New System.Drawing.Point(104, 88)
		Me.cmdDial.TabIndex = 1
		Me.cmdDial.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDial.CausesValidation = True
		Me.cmdDial.Enabled = True
		Me.cmdDial.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDial.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDial.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDial.TabStop = True
		Me.cmdDial.Name = "cmdDial"
		Me.cmbDialNames.Size = New System.Drawing.Size(265, 21)
		Me.cmbDialNames.Location = New System.Drawing.Point(16, 40)
		Me.cmbDialNames.TabIndex = 0
		Me.cmbDialNames.BackColor = System.Drawing.SystemColors.Window
		Me.cmbDialNames.CausesValidation = True
		Me.cmbDialNames.Enabled = True
		Me.cmbDialNames.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbDialNames.IntegralHeight = True
		Me.cmbDialNames.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbDialNames.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbDialNames.Sorted = False
		Me.cmbDialNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
		Me.cmbDialNames.TabStop = True
		Me.cmbDialNames.Visible = True
		Me.cmbDialNames.Name = "cmbDialNames"
		Me.Controls.Add(cmdDial)
		Me.Controls.Add(cmbDialNames)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
