<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddAddress
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        Me.InitializeComponent()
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
    Public WithEvents _optURL_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optURL_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optURL_0 As System.Windows.Forms.RadioButton
    Public WithEvents txtURL As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblURL As System.Windows.Forms.Label
    Public WithEvents optURL As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddAddress))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me._optURL_2 = New System.Windows.Forms.RadioButton
        Me._optURL_1 = New System.Windows.Forms.RadioButton
        Me._optURL_0 = New System.Windows.Forms.RadioButton
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblURL = New System.Windows.Forms.Label
        Me.optURL = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        CType(Me.optURL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Text = "Add local URL"
        Me.ClientSize = New System.Drawing.Size(425, 119)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.ControlBox = False
        Me.Icon = CType(resources.GetObject("frmAddAddress.Icon"), System.Drawing.Icon)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmAddAddress"
        Me._optURL_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optURL_2.Text = "IP"
        Me._optURL_2.Size = New System.Drawing.Size(65, 25)
        Me._optURL_2.Location = New System.Drawing.Point(88, 0)
        Me._optURL_2.TabIndex = 6
        Me._optURL_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optURL_2.BackColor = System.Drawing.SystemColors.Control
        Me._optURL_2.CausesValidation = True
        Me._optURL_2.Enabled = True
        Me._optURL_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optURL_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optURL_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optURL_2.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optURL_2.TabStop = True
        Me._optURL_2.Checked = False
        Me._optURL_2.Visible = True
        Me._optURL_2.Name = "_optURL_2"
        Me._optURL_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optURL_1.Text = "Port"
        Me._optURL_1.Size = New System.Drawing.Size(65, 25)
        Me._optURL_1.Location = New System.Drawing.Point(8, 0)
        Me._optURL_1.TabIndex = 5
        Me._optURL_1.Checked = True
        Me._optURL_1.Visible = False
        Me._optURL_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optURL_1.BackColor = System.Drawing.SystemColors.Control
        Me._optURL_1.CausesValidation = True
        Me._optURL_1.Enabled = True
        Me._optURL_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optURL_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optURL_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optURL_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optURL_1.TabStop = True
        Me._optURL_1.Name = "_optURL_1"
        Me._optURL_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optURL_0.Text = "URL"
        Me._optURL_0.Size = New System.Drawing.Size(65, 25)
        Me._optURL_0.Location = New System.Drawing.Point(160, 0)
        Me._optURL_0.TabIndex = 4
        Me._optURL_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optURL_0.BackColor = System.Drawing.SystemColors.Control
        Me._optURL_0.CausesValidation = True
        Me._optURL_0.Enabled = True
        Me._optURL_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optURL_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optURL_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optURL_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optURL_0.TabStop = True
        Me._optURL_0.Checked = False
        Me._optURL_0.Visible = True
        Me._optURL_0.Name = "_optURL_0"
        Me.txtURL.AutoSize = False
        Me.txtURL.Size = New System.Drawing.Size(377, 25)
        Me.txtURL.Location = New System.Drawing.Point(8, 48)
        Me.txtURL.TabIndex = 2
        Me.txtURL.AcceptsReturn = True
        Me.txtURL.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtURL.CausesValidation = True
        Me.txtURL.Enabled = True
        Me.txtURL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtURL.HideSelection = True
        Me.txtURL.ReadOnly = False
        Me.txtURL.MaxLength = 0
        Me.txtURL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtURL.Multiline = False
        Me.txtURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtURL.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtURL.TabStop = True
        Me.txtURL.Visible = True
        Me.txtURL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtURL.Name = "txtURL"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCancel.Text = "ביטול"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.Location = New System.Drawing.Point(128, 88)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "אישור"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.Location = New System.Drawing.Point(216, 88)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.lblURL.Text = "Label1"
        Me.lblURL.Size = New System.Drawing.Size(32, 13)
        Me.lblURL.Location = New System.Drawing.Point(392, 54)
        Me.lblURL.TabIndex = 3
        Me.lblURL.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblURL.BackColor = System.Drawing.SystemColors.Control
        Me.lblURL.Enabled = True
        Me.lblURL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblURL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblURL.UseMnemonic = True
        Me.lblURL.Visible = True
        Me.lblURL.AutoSize = False
        Me.lblURL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblURL.Name = "lblURL"
        Me.Controls.Add(_optURL_2)
        Me.Controls.Add(_optURL_1)
        Me.Controls.Add(_optURL_0)
        Me.Controls.Add(txtURL)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(lblURL)
        Me.optURL.SetIndex(_optURL_2, CType(2, Short))
        Me.optURL.SetIndex(_optURL_1, CType(1, Short))
        Me.optURL.SetIndex(_optURL_0, CType(0, Short))
        CType(Me.optURL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
