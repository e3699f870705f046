' Declares the frmMain controls for a user-adjustment group for scaling, with pH and concentration
' text boxes, a dosing-chemical combo box, their labels and two calculate buttons.
Imports System.Math
Imports C1.Win.C1TrueDBGrid

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets frmMain methods bind to these controls' events through Handles clauses; each
    ''' field is Nothing until assigned.
    ''' </summary>
    Public WithEvents fraUserAdj As System.Windows.Forms.GroupBox
    Public WithEvents txtScalePh As System.Windows.Forms.TextBox
    Public WithEvents lblScalingDosingChem As System.Windows.Forms.Label
    Public WithEvents lblScalingConc As System.Windows.Forms.Label
    Public WithEvents lblScalingPh As System.Windows.Forms.Label
    Public WithEvents cboScalingDosingChem As System.Windows.Forms.ComboBox
    Public WithEvents txtScaleConc As System.Windows.Forms.TextBox
    Public WithEvents btnCalScaleConc As System.Windows.Forms.Button
    Public WithEvents btnCalScalePh As System.Windows.Forms.Button
#End Region


End Class
