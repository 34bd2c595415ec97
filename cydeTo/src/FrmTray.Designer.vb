<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmTray
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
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
    Public WithEvents TimerServerFiltering As System.Windows.Forms.Timer
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents Inet As AxInetCtlsObjects.AxInet
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtCode As System.Windows.Forms.TextBox
    Public WithEvents Inet_Tray As AxInetCtlsObjects.AxInet
    Public WithEvents lblMessage As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblVolume As System.Windows.Forms.Label
    Public WithEvents mnuPreUninstallation As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDiagnostics As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRepair As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuUpdateSitesList As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAddAddress As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRemoteAssistance As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuUtils As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOpenExplorer As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSwitchUser As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExplorer As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuLog As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTray))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.TimerServerFiltering = New System.Windows.Forms.Timer(components)
        Me.Timer1 = New System.Windows.Forms.Timer(components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblVolume = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuUtils = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPreUninstallation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdateApp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDiagnostics = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoCube = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRepair = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdateSitesList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddAddress = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoteAssistance = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExplorer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpenExplorer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSwitchUser = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLog = New System.Windows.Forms.ToolStripMenuItem
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopShow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.TimerBlockedHours = New System.Windows.Forms.Timer(Me.components)
        Me.TimerComponentsAlive = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Day = New System.Windows.Forms.Timer(Me.components)
        Me.Inet = New AxInetCtlsObjects.AxInet
        Me.Inet_Tray = New AxInetCtlsObjects.AxInet
        Me.MainMenu1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.Inet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Inet_Tray, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TimerServerFiltering
        '
        Me.TimerServerFiltering.Interval = 1
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(192, 98)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdOK.Size = New System.Drawing.Size(97, 31)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "סגור חלון"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'txtCode
        '
        Me.txtCode.AcceptsReturn = True
        Me.txtCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCode.Location = New System.Drawing.Point(11, 116)
        Me.txtCode.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCode.MaxLength = 0
        Me.txtCode.Name = "txtCode"
        Me.txtCode.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtCode.Size = New System.Drawing.Size(139, 22)
        Me.txtCode.TabIndex = 2
        Me.txtCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCode.Visible = False
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMessage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMessage.Location = New System.Drawing.Point(11, 59)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMessage.Size = New System.Drawing.Size(460, 21)
        Me.lblMessage.TabIndex = 4
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblMessage.Visible = False
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(205, 82)
        Me.lblCode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCode.Size = New System.Drawing.Size(63, 17)
        Me.lblCode.TabIndex = 1
        Me.lblCode.Text = "קוד מפתח"
        Me.lblCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCode.Visible = False
        '
        'lblVolume
        '
        Me.lblVolume.BackColor = System.Drawing.SystemColors.Control
        Me.lblVolume.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVolume.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVolume.Location = New System.Drawing.Point(331, 108)
        Me.lblVolume.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVolume.Name = "lblVolume"
        Me.lblVolume.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblVolume.Size = New System.Drawing.Size(140, 25)
        Me.lblVolume.TabIndex = 0
        Me.lblVolume.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblVolume.Visible = False
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUtils, Me.mnuExplorer, Me.mnuAbout})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(485, 28)
        Me.MainMenu1.TabIndex = 5
        '
        'mnuUtils
        '
        Me.mnuUtils.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPreUninstallation, Me.mnuUpdateApp, Me.mnuDiagnostics, Me.mnuSettings, Me.mnuDoCube, Me.mnuRepair, Me.mnuUpdateSitesList, Me.mnuAddAddress, Me.mnuRemoteAssistance})
        Me.mnuUtils.Name = "mnuUtils"
        Me.mnuUtils.Size = New System.Drawing.Size(111, 24)
        Me.mnuUtils.Text = "תוכניות שרות"
        '
        'mnuPreUninstallation
        '
        Me.mnuPreUninstallation.Name = "mnuPreUninstallation"
        Me.mnuPreUninstallation.Size = New System.Drawing.Size(231, 24)
        Me.mnuPreUninstallation.Text = "טרום הסרה"
        '
        'mnuUpdateApp
        '
        Me.mnuUpdateApp.Name = "mnuUpdateApp"
        Me.mnuUpdateApp.Size = New System.Drawing.Size(231, 24)
        Me.mnuUpdateApp.Text = "עידכון תוכנה"
        '
        'mnuDiagnostics
        '
        Me.mnuDiagnostics.Name = "mnuDiagnostics"
        Me.mnuDiagnostics.Size = New System.Drawing.Size(231, 24)
        Me.mnuDiagnostics.Text = "בדיקות תקינות"
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(231, 24)
        Me.mnuSettings.Text = "הגדרות"
        '
        'mnuDoCube
        '
        Me.mnuDoCube.Name = "mnuDoCube"
        Me.mnuDoCube.Size = New System.Drawing.Size(231, 24)
        Me.mnuDoCube.Text = "בדיקת כתובות חסומות"
        '
        'mnuRepair
        '
        Me.mnuRepair.Name = "mnuRepair"
        Me.mnuRepair.Size = New System.Drawing.Size(231, 24)
        Me.mnuRepair.Text = "תיקון חיבור"
        '
        'mnuUpdateSitesList
        '
        Me.mnuUpdateSitesList.Name = "mnuUpdateSitesList"
        Me.mnuUpdateSitesList.Size = New System.Drawing.Size(231, 24)
        Me.mnuUpdateSitesList.Text = "עדכון רשימת אתרים"
        '
        'mnuAddAddress
        '
        Me.mnuAddAddress.Name = "mnuAddAddress"
        Me.mnuAddAddress.Size = New System.Drawing.Size(231, 24)
        Me.mnuAddAddress.Text = "הוספת כתובת מקומית"
        '
        'mnuRemoteAssistance
        '
        Me.mnuRemoteAssistance.Name = "mnuRemoteAssistance"
        Me.mnuRemoteAssistance.Size = New System.Drawing.Size(231, 24)
        Me.mnuRemoteAssistance.Text = "תמיכה מרחוק"
        '
        'mnuExplorer
        '
        Me.mnuExplorer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenExplorer, Me.mnuSwitchUser})
        Me.mnuExplorer.Name = "mnuExplorer"
        Me.mnuExplorer.Size = New System.Drawing.Size(65, 24)
        Me.mnuExplorer.Text = "דפדפן"
        '
        'mnuOpenExplorer
        '
        Me.mnuOpenExplorer.Name = "mnuOpenExplorer"
        Me.mnuOpenExplorer.Size = New System.Drawing.Size(180, 24)
        Me.mnuOpenExplorer.Text = "פתח חלון חדש"
        '
        'mnuSwitchUser
        '
        Me.mnuSwitchUser.Name = "mnuSwitchUser"
        Me.mnuSwitchUser.Size = New System.Drawing.Size(180, 24)
        Me.mnuSwitchUser.Text = "הסבת משתמש"
        '
        'mnuAbout
        '
        Me.mnuAbout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVersion, Me.mnuLog})
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(106, 24)
        Me.mnuAbout.Text = "אודותeWellavio "
        '
        'mnuVersion
        '
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(119, 24)
        Me.mnuVersion.Text = "גירסה"
        '
        'mnuLog
        '
        Me.mnuLog.Name = "mnuLog"
        Me.mnuLog.Size = New System.Drawing.Size(119, 24)
        Me.mnuLog.Text = "יומן "
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopShow, Me.mnuDoSettings, Me.mnuPopRemove})
        Me.ContextMenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ContextMenuStrip1.Name = "ContextMenuStrip"
        Me.ContextMenuStrip1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(172, 70)
        '
        'mnuPopShow
        '
        Me.mnuPopShow.Name = "mnuPopShow"
        Me.mnuPopShow.RightToLeftAutoMirrorImage = True
        Me.mnuPopShow.Size = New System.Drawing.Size(171, 22)
        Me.mnuPopShow.Text = "cydeTo"
        '
        'mnuDoSettings
        '
        Me.mnuDoSettings.Name = "mnuDoSettings"
        Me.mnuDoSettings.Size = New System.Drawing.Size(171, 22)
        Me.mnuDoSettings.Text = "mnuDoSettings"
        '
        'mnuPopRemove
        '
        Me.mnuPopRemove.Name = "mnuPopRemove"
        Me.mnuPopRemove.Size = New System.Drawing.Size(171, 22)
        Me.mnuPopRemove.Text = "Exit"
        '
        'MenuStrip
        '
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(485, 24)
        Me.MenuStrip.TabIndex = 6
        Me.MenuStrip.Text = "MenuStrip1"
        Me.MenuStrip.Visible = False
        '
        'TimerBlockedHours
        '
        '
        'Timer_Day
        '
        Me.Timer_Day.Enabled = True
        Me.Timer_Day.Interval = 60000
        '
        'TimerComponentsAlive
        '
        '
        'Inet
        '
        Me.Inet.Enabled = True
        Me.Inet.Location = New System.Drawing.Point(352, 84)
        Me.Inet.Margin = New System.Windows.Forms.Padding(4)
        Me.Inet.Name = "Inet"
        Me.Inet.OcxState = CType(resources.GetObject("Inet.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Inet.Size = New System.Drawing.Size(47, 47)
        Me.Inet.TabIndex = 0
        '
        'Inet_Tray
        '
        Me.Inet_Tray.Enabled = True
        Me.Inet_Tray.Location = New System.Drawing.Point(32, 264)
        Me.Inet_Tray.Margin = New System.Windows.Forms.Padding(4)
        Me.Inet_Tray.Name = "Inet_Tray"
        Me.Inet_Tray.OcxState = CType(resources.GetObject("Inet_Tray.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Inet_Tray.Size = New System.Drawing.Size(47, 47)
        Me.Inet_Tray.TabIndex = 4
        '
        'FrmTray
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(485, 143)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Inet)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.Inet_Tray)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.lblVolume)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 42)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FrmTray"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "cydeTo"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.Inet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Inet_Tray, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPopShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TimerBlockedHours As System.Windows.Forms.Timer
    Friend WithEvents mnuDoSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDoCube As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerComponentsAlive As System.Windows.Forms.Timer
    Friend WithEvents Timer_Day As System.Windows.Forms.Timer
    Friend WithEvents mnuUpdateApp As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
