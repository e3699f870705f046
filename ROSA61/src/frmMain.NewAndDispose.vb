Option Strict Off
Option Explicit On 

Imports Microsoft.Win32
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' The WithEvents control fields stay Nothing until InitializeComponent runs, so no control may
	''' be touched before that call.
	''' </summary>
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		
	End Sub
	
	'Form overrides dispose to clean up the component list.
	Overloads Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on a call from Dispose, not during finalization,
		' when they may already have been collected.
		If Disposing Then
			' components stays Nothing when the designer created no components that need
			' disposing.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs on both paths so the form's own resources are always released.
		MyBase.Dispose(Disposing)
	End Sub
	
#End Region 

	''' <summary>
	''' New Short(2) gives an upper bound of 2, so each array holds three elements, indexes 0 to 2,
	''' all starting at 0.
	''' </summary>
	Dim OrderFlux() As Short = New Short(2) {}
	Dim OrderFeed() As Short = New Short(2) {}
	Dim OrderRec() As Short = New Short(2) {}

	
End Class
