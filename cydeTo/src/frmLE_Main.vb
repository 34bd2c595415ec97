' Ends the whole process with ExitCode, which Load sets to -1, when the user clicks cmdOK or when
' Timer1 first ticks.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility
Imports System

Public Class frmLE_Main
    Private Const MODULE_ As String = "frmLE_Main"
    Dim iTimes As Integer
    Dim ExitCode As Integer

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ExitProcess(ExitCode)
    End Sub


    Private Sub frmLE_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ExitCode = -1
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so no further tick runs.
        Timer1.Enabled = False
        ExitProcess(ExitCode)
    End Sub
End Class
