<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class frmInit
    Inherits System.Windows.Forms.Form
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
    Public WithEvents _BtnOption_1 As System.Windows.Forms.RadioButton
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _BtnOption_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public WithEvents BtnOption As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInit))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._BtnOption_1 = New System.Windows.Forms.RadioButton()
        Me.Command1 = New System.Windows.Forms.Button()
        Me._BtnOption_0 = New System.Windows.Forms.RadioButton()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me.BtnOption = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me.BtnOption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_BtnOption_1
        '
        Me._BtnOption_1.BackColor = System.Drawing.SystemColors.Control
        Me._BtnOption_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._BtnOption_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnOption.SetIndex(Me._BtnOption_1, CType(1, Short))
        Me._BtnOption_1.Location = New System.Drawing.Point(8, 64)
        Me._BtnOption_1.Name = "_BtnOption_1"
        Me._BtnOption_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._BtnOption_1.Size = New System.Drawing.Size(65, 25)
        Me._BtnOption_1.TabIndex = 2
        Me._BtnOption_1.TabStop = True
        Me._BtnOption_1.Text = "English"
        Me._BtnOption_1.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(120, 120)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 33)
        Me.Command1.TabIndex = 1
        Me.Command1.Text = "OK"
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_BtnOption_0
        '
        Me._BtnOption_0.BackColor = System.Drawing.SystemColors.Control
        Me._BtnOption_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._BtnOption_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnOption.SetIndex(Me._BtnOption_0, CType(0, Short))
        Me._BtnOption_0.Location = New System.Drawing.Point(256, 64)
        Me._BtnOption_0.Name = "_BtnOption_0"
        Me._BtnOption_0.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._BtnOption_0.Size = New System.Drawing.Size(65, 25)
        Me._BtnOption_0.TabIndex = 0
        Me._BtnOption_0.TabStop = True
        Me._BtnOption_0.Text = "עברית"
        Me._BtnOption_0.UseVisualStyleBackColor = False
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(208, 24)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._Label1_1.Size = New System.Drawing.Size(113, 25)
        Me._Label1_1.TabIndex = 4
        Me._Label1_1.Text = "בחר את שפת המימשק"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(8, 24)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(153, 25)
        Me._Label1_0.TabIndex = 3
        Me._Label1_0.Text = "Select your interface language"
        '
        'frmInit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(331, 166)
        Me.ControlBox = False
        Me.Controls.Add(Me._BtnOption_1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me._BtnOption_0)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me._Label1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmInit"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wellavio"
        CType(Me.BtnOption, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
