Option Strict Off
Option Explicit On

Imports AxSHDocVw

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

End Class
