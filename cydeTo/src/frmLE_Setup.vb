' Shows a setup form that sets its banner text, logo and title from the edition flag, then builds
' a numeric volume value from the application drive's serial number plus a time-based term.
' FillFields turns that value into a code through MakeCode and starts a 65-second timer. The
' Exitcode and code fields keep state between load, the timer and the OK button.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Public Class frmLE_Setup
    Inherits System.Windows.Forms.Form
    Private Const MODULE_ As String = "frmLE_Setup"
    Dim iTimes As Integer
    Dim code As String
    Dim Exitcode As Integer

    Private drvpath As String
    Private Fs As Object

#Region "Ctrl"
    Private Sub cmdOK_Click() Handles cmdOK.Click
        ' Ends the whole process rather than closing the form, so Exitcode, -1 from load unless
        ' changed, becomes the exit status.
        ExitProcess(Exitcode)
    End Sub
#End Region

#Region "Step 3"

    Private Sub FillFields()
        Dim oDrive        As Object   'Scripting.Drive
        Dim strSerialNO   As String
        Dim uDriveType    As Integer
        Dim strDriveName  As String

        '  Code2 to fetch access key.
        Const d2o As Double = 10000.0#
        ' The date is scaled, e.g. 45000.5 (noon) times 10000 gives 450005000; CLng rounds, so the
        ' value changes every 8.64 seconds.
        Dim acode2 As Long
        '

        acode2 = CLng(d2o * CDbl(Now.ToOADate))
        Call WriteToLog("frmLE_SetupFillFields " & acode2, False)

        cmdOK.Enabled = False
        lblMessage.Visible = True
        lblVolume.Visible = True
        txtKey.Visible = True

        ' The drive is resolved from the application folder, so the serial belongs to the drive
        ' the program runs from.
        drvpath = App_Path()

        ' ===================================================
        'Create a FileSystemObject
        Fs = CreateObject("Scripting.FileSystemObject")
        ' ===================================================

        oDrive = Fs.GetDrive(Fs.GetDriveName(Fs.GetAbsolutePathName(drvpath)))
        uDriveType = oDrive.DriveType

        ' DriveType uses the Scripting.Drive numbering 0 to 5; any other value leaves strDriveName
        ' as Nothing.
        Select Case uDriveType
            Case 0
                strDriveName = "Unknown"
            Case 1
                strDriveName = "Removable"
            Case 2
                strDriveName = "Fixed"
            Case 3
                strDriveName = "Network"
            Case 4
                strDriveName = "CD-ROM"
            Case 5
                strDriveName = "RAM Disk"
        End Select
        ' With Option Strict Off, the Double sum built from this is implicitly converted back into
        ' the string.
        strSerialNO = oDrive.SerialNumber

        'Add time delta.
        strSerialNO = CDbl(strSerialNO) + 1.1241601E+7 + acode2

        ' Abs affects only the displayed text; MakeCode still receives the signed value.
        lblVolume.Text = CStr(System.Math.Abs(CDbl(strSerialNO)))

        ' Generate a code
        code = MakeCode(strSerialNO, 1, 2)

        Timer1.Interval = 65000
        Timer1.Enabled = True
    End Sub
#End Region

    Private Sub frmLE_Setup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If bPureNetEdition = True Then
                lblMessage.Text = "חברת 'אופק מערכות' מברכת אותך על התקנת מוצר ה - 'Pure net'." & vbCrLf
                lblMessage.Text = lblMessage.Text & "לקבלת קוד התקנה חייג 03-5550123"
                ' Both branches load the same logo; if the file is missing, the exception goes to
                ' Catch and FillFields never runs.
                Picture.Image() = System.Drawing.Image.FromFile(App_Path() & "\imglogo-PureNet.bmp")
                Me.Text = "PureNet"
            Else
                lblMessage.Text = "חברת 'אופק מערכות' מברכת אותך על התקנת מוצר ה - 'cydeTo'." & vbCrLf
                lblMessage.Text = lblMessage.Text & "לקבלת קוד התקנה חייג 03-5550123"
                Picture.Image() = System.Drawing.Image.FromFile(App_Path() & "\imglogo-PureNet.bmp")
                Me.Text = "cydeTo"
            End If

            iTimes = 1
            ' Exitcode is set before FillFields, so a failure there leaves the premature-exit
            ' value in place.
            Exitcode = -1       'Premature exit.
            '
            ' Prepare the environment in which the user
            ' will be requested to supply a license key
            FillFields()
        Catch ex As Exception
            Dim sText As String = MODULE_ & "frmLE_Setup_Load - " & Err.Description
            ErrHnd(sText)
        End Try
    End Sub
End Class
