' Takes a URL typed into txtURL and passes it to oVxD.AddURL when Button1 is clicked.
Option Strict Off
Option Explicit On

Public Class frmGetURL

    Private Sub frmGetURL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        oVxD.AddURL(txtURL.Text, 0, 0, -9999)
        ' Disposing closes the form after one submission.
        Me.Dispose()
    End Sub
End Class
