Option Strict Off
Option Explicit On
''' <summary>
''' The Hebrew settings form: frmSettings_en laid out right-to-left.
''' </summary>
Public Class frmSettings
	Inherits frmSettings_en
End Class
