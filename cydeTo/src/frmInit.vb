''' <summary>
''' Lets the user pick a language from three option buttons and stores its two-letter code in the
''' shared TheLanguage variable, while Command1 just closes the form.
''' </summary>
Friend Class frmInit
	
    Private Sub BtnOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnOption.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked
        ' button updates TheLanguage.
        If eventSender.Checked Then
            Dim Index As Short = BtnOption.GetIndex(eventSender)
            ' Any other index leaves TheLanguage as it was.
            Select Case Index

                Case 0 ' HEBREW 
                    If (BtnOption(Index).Checked) Then
                        TheLanguage = "HE"
                    End If

                Case 1 '  ENGLISH 
                    If (BtnOption(Index).Checked) Then
                        TheLanguage = "EN"
                    End If

                Case 2 ' FRENCH
                    If (BtnOption(Index).Checked) Then
                        TheLanguage = "FR"
                    End If
            End Select
        End If
    End Sub
	
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Dispose()
    End Sub
End Class
