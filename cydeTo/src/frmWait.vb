Option Strict Off
Option Explicit On
''' <summary>
''' The wait window of Start_Wait and End_Wait; lblMsg holds the message.
''' </summary>
Friend Class frmWait
	Inherits System.Windows.Forms.Form
End Class
