#Region "Imports"

Imports System.Xml.XPath
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

#End Region

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Event Procedures"

	''' <summary>
	''' Releases the node's COM objects before clearing the reference, then End stops the process at
	''' once, skipping remaining close events.
	''' </summary>
	Private Sub ExitReports()

		'release COM objects, if any
		TPReportsOther.ReleaseCOMObjects(TPReportsOther.m_oNode)

		'destroy module level objects
		TPReportsOther.m_oNode = Nothing

		'exit this application
		End

	End Sub

	''' <summary>
	''' Every close request ends the application; closing is never cancelled here.
	''' </summary>
	Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

		'exit application
		Call ExitReports()

	End Sub

#End Region

End Class
