Option Strict Off
Option Explicit On
''' <summary>
''' The Hebrew login form: frmLogin_en laid out right-to-left.
''' </summary>
Friend Class frmLogin
	Inherits frmLogin_en
End Class
