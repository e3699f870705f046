Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
End Class
