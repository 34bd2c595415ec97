Option Strict Off
Option Explicit On
''' <summary>
''' The offline uninstall: shows the volume serial for the support staff and takes the key they
''' give. Only a key that matches gl_UninstallCode, compared as FrmTray.txtCode_TextChanged does,
''' removes the blocking components.
''' </summary>
Friend Class frmPreUninstall
	Inherits System.Windows.Forms.Form

	Private Sub frmPreUninstall_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Text = Msg(31)
		lblMessage.Text = Msg(20)
		lblCode.Text = Msg(94)
		lblVolume.Text = GetSerialNumber()
		cmdOK.Text = Msg(26)
		cmdCancel.Text = Msg(25)
		If TheLanguage = "HE" Then
			Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Else
			Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		End If
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim tempText As String = Trim(txtCode.Text)
		Dim tempKey As String = Trim(gl_UninstallCode)

		If Len(tempText) > 1 AndAlso Len(tempKey) > 1 AndAlso Strings.Right(tempText, Len(tempText) - 1) = Strings.Right(tempKey, Len(tempKey) - 1) Then
			RemoveBlockingComponents()
			Me.Close()
		Else
			Message(13)
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
