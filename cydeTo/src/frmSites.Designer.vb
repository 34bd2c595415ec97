<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSites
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
	Public WithEvents lblDownloading As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSites))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblDownloading = New System.Windows.Forms.Label
        Me.lblAdresses = New System.Windows.Forms.Label
        Me.lblNmbAddresses = New System.Windows.Forms.Label
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'lblDownloading
        '
        Me.lblDownloading.BackColor = System.Drawing.SystemColors.Control
        Me.lblDownloading.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDownloading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDownloading.Location = New System.Drawing.Point(21, 11)
        Me.lblDownloading.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDownloading.Name = "lblDownloading"
        Me.lblDownloading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDownloading.Size = New System.Drawing.Size(311, 21)
        Me.lblDownloading.TabIndex = 1
        Me.lblDownloading.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAdresses
        '
        Me.lblAdresses.AutoSize = True
        Me.lblAdresses.Location = New System.Drawing.Point(84, 75)
        Me.lblAdresses.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAdresses.Name = "lblAdresses"
        Me.lblAdresses.Size = New System.Drawing.Size(81, 17)
        Me.lblAdresses.TabIndex = 3
        Me.lblAdresses.Text = "כתובות נטענו"
        '
        'lblNmbAddresses
        '
        Me.lblNmbAddresses.Location = New System.Drawing.Point(189, 75)
        Me.lblNmbAddresses.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNmbAddresses.Name = "lblNmbAddresses"
        Me.lblNmbAddresses.Size = New System.Drawing.Size(59, 16)
        Me.lblNmbAddresses.TabIndex = 4
        '
        'ProgressBar
        '
        Me.ProgressBar.ForeColor = System.Drawing.Color.LawnGreen
        Me.ProgressBar.Location = New System.Drawing.Point(21, 43)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(311, 21)
        Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar.TabIndex = 5
        '
        'frmSites
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(360, 107)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.lblNmbAddresses)
        Me.Controls.Add(Me.lblAdresses)
        Me.Controls.Add(Me.lblDownloading)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 4)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmSites"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAdresses As System.Windows.Forms.Label
    Friend WithEvents lblNmbAddresses As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
#End Region
End Class
