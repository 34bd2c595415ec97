' Shows up to 100 lines of the blocked-address file in the temporary folder in a list box. On
' close, it sends a write-blocked-addresses request to oVxD with a zero argument. Any exception in
' either handler is swallowed.
Imports System.IO

Public Class frmDoCube

    Private Sub frmDoCube_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim X As String
        Dim i As Integer
        Dim f As TextReader

        i = 0
        Try
            Me.Text = Msg(MNU_CHECK_BLOCKED_ADDRESSES)

            f = New StreamReader(WELLAVIO_TEMP_PATH & "\ba.dat")
            ListBox1.Items.Clear()

            btnClose.Text = Msg(CLOSE_CAPTION)


            ' Stops after 100 reads, or earlier when ReadLine returns Nothing at end of file.
            Do While i < 100
                X = f.ReadLine
                i = i + 1
                If X Is Nothing Then Exit Do
                ListBox1.Items.Add(X)
            Loop

            f.Close()
            f = Nothing


        Catch
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim u As Integer
        u = 0
        Try
            oVxD.Action(IO_CONTROL_WRITE_BLOCKED_ADDRESSES, u, 0, 0, 0, 0, 0)
        Catch ex As Exception

        End Try
    End Sub

End Class
