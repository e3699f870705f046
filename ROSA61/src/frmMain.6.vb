Option Strict Off
Option Explicit On
Imports C1.Win.C1TrueDBGrid
Imports DART.PowerTCP.Zip
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

End Class
