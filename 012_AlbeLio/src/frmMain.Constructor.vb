' Builds the main form. The constructor turns on visual styles before the designer creates the
' controls, marks the form as initialized, and then gives the backup-session button and each
' option control a localized tooltip. Dispose releases the designer's component container and then
' hands off to the base form cleanup.
#Region "Option Statements, Namespace, General Declarations, Event Procedures and Properties"

Option Strict On

Imports System
Imports System.Data.OleDb
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Drawing.Drawing2D
Imports ChilkatDotNet

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#End Region
#Region "Local declarations"

    Dim m_bInitialized As Boolean = False
    ''' <summary>
    ''' Upper bounds of 32 and 1 give 33 rows of two Long values each.
    ''' </summary>
    Dim m_lGPlist(32, 1) As Long

    Dim DropDownItemRegularFont As New Font("Tahoma", 8, FontStyle.Regular)
    Dim DropDownItemSelectedFont As New Font("Tahoma", 8, FontStyle.Italic)
#End Region

#Region " Windows Form Designer generated code "



    Public Sub New()
        ' Enabling visual styles before InitializeComponent lets the controls created there draw
        ' with themed rendering.
        Application.EnableVisualStyles()
        InitializeComponent()
        ' This is set after InitializeComponent, so the flag is True only once every designer
        ' control exists.
        m_bInitialized = True
        Dim optionToolTip As New ToolTip()
        ' Each text is looked up by key, and CStr converts the lookup's result because Option
        ' Strict On forbids implicit narrowing.
        optionToolTip.SetToolTip(BtnClearBkUpSession, CStr(LanguageInitialization.DISPLAYTEXT("BtnClearBkUpSessionTTip")))
        optionToolTip.SetToolTip(optSessions, CStr(LanguageInitialization.DISPLAYTEXT("optSessionsTTip")))
        optionToolTip.SetToolTip(optBackup, CStr(LanguageInitialization.DISPLAYTEXT("optBackupTTip")))
        optionToolTip.SetToolTip(optGenerateReports, CStr(LanguageInitialization.DISPLAYTEXT("optGenerateReportsTTip")))
        optionToolTip.SetToolTip(optExport, CStr(LanguageInitialization.DISPLAYTEXT("optExportTTip")))
        optionToolTip.SetToolTip(optMerge, CStr(LanguageInitialization.DISPLAYTEXT("optMergeTTip")))
        optionToolTip.SetToolTip(optExtractPPT, CStr(LanguageInitialization.DISPLAYTEXT("optExtractPPTTTip")))
        optionToolTip.SetToolTip(optSendMail, CStr(LanguageInitialization.DISPLAYTEXT("optSendMailTTip")))
        optionToolTip.SetToolTip(optExtractXML, CStr(LanguageInitialization.DISPLAYTEXT("optExtractXMLTTip")))
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The container can be Nothing when the designer added no components.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
End Class
