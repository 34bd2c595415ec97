Option Strict Off
Option Explicit On
''' <summary>
''' Never shown: it holds the Inet control through which TheInet reads the server's pages.
''' </summary>
Friend Class frmMain
	Inherits System.Windows.Forms.Form
End Class
