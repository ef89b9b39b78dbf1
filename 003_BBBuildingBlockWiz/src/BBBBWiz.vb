' Holds the state and controls of a multi-panel Windows Forms wizard, with panels for login,
' instructor, section, course and session choices. The constructor loads language strings and
' builds the controls. It then reads a saved server address from loginfo.xml in the user's
' application data folder to prefill the server box, and leaves the user name and password empty.
' SetShibboleth copies a user name, plus the server and SSL choices already on screen, into shared
' fields and then locks the login controls. ValidateAll has the shape of a TLS certificate
' validation callback. The remaining fields hold step, student, sorting and export state for the
' wizard.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Collections.CollectionBase
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports BlackboardWiz
Imports Microsoft.Win32


Partial Public Class BBBBWiz
    Inherits System.Windows.Forms.Form
    Dim bbtp As New bbtpInterfaceService
    Dim course_list As ArrayList
    Dim inst As String
    Dim pStuds() As Student
    Dim StudCnt As Integer
    Dim sessionDate As New Date
    ''' <summary>
    ''' Built from the per-user roaming application data folder, with no trailing backslash;
    ''' TempSession nests under it. The constructor builds the same folder again, with a trailing
    ''' backslash.
    ''' </summary>
    Dim APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    Dim TempSession As String = APPDATA & "\Temp\TempExport"

    ''' <summary>
    ''' The character at zero-based position n is the letter of spreadsheet column n+1; for example
    ''' position 2 gives "C". Only the first 26 columns can be named this way.
    ''' </summary>
    Public Const ExcelColumns = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private m_bInitialized As Boolean = False

    Private m_tPWeights() As PartWeights
    Private m_bStopExportStep As Boolean

    'Defines each header's presence and column number in import/export files
    Public m_oHeaderDefs As New Hashtable
    'Defines each header's contained fields in import/export files
    Public m_oHeaderFieldDefs As New Hashtable

    ''' <summary>
    ''' These fields are Shared, so values set by SetShibboleth are seen by every instance of this
    ''' form and remain after the form closes.
    ''' </summary>
    Friend Shared sShibServer As String = ""
    Friend Shared bSSL As Boolean = False
    Friend Shared ShibbolethUser As String = ""

    ''' <summary>
    ''' The server and SSL values are captured before the length test, so the shared fields are
    ''' updated even for an empty user; only a non-empty user fills and disables the login controls.
    ''' A Nothing user throws on Length.
    ''' </summary>
    Friend Sub SetShibboleth(ByVal sUser As String)
        ShibbolethUser = sUser
        bSSL = chkUseSSL.Checked
        sShibServer = server.Text
        If ShibbolethUser.Length > 0 Then
            uname.Enabled = False
            uname.Text = ShibbolethUser
            pass.Enabled = False
            ' The user name is also placed in the password box, so the password box is never empty
            ' once it is locked.
            pass.Text = ShibbolethUser
            server.Enabled = False
            server.Text = sShibServer
            chkUseSSL.Enabled = False
            chkUseSSL.Checked = bSSL
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the platform reports no policy errors, so a name mismatch, a chain
    ''' error or a missing certificate all reject the connection. The sender, certificate and chain
    ''' arguments are not examined.
    ''' </summary>
    Public Function ValidateAll(ByVal sender As Object, _
    ByVal certificate As X509Certificate, _
    ByVal chain As X509Chain, _
    ByVal sslPolicyErrors As SslPolicyErrors) _
    As Boolean


        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    Friend WithEvents chkUseSSL As System.Windows.Forms.CheckBox
    Dim s As String
    Private m_ExportVersion As String

    ''' <summary>
    ''' The order matters: the language setup runs before the controls are created and their text is
    ''' set, and server.Text can only be assigned after InitializeComponent has created the box.
    ''' </summary>
    Public Sub New(Optional ByVal curSession As Boolean = False)
        curSess = curSession
        Language.InitLanguage()
        InitializeComponent()
        'Language Source
        SetFormText()
        'end of Language Source
        s = ""
        p = ""
        Try
            ' Creating the folder first means a later save to it will not fail. A missing
            ' loginfo.xml still makes Load throw, and the empty Catch then leaves s as "".
            Dim sFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            If Not System.IO.Directory.Exists(sFolder) Then
                System.IO.Directory.CreateDirectory(sFolder)
            End If
            Dim sFile As String = sFolder & "loginfo.xml"
            Dim XmlDoc As New System.Xml.XmlDocument
            ' With no resolver, external DTDs and entities referenced by the file are not fetched.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.Load(sFile)
            Dim RootElem As System.Xml.XmlNode = XmlDoc.DocumentElement()
            Dim Elem As System.Xml.XmlNode
            ' Expects <tplogin><Blackboard><ip>…</ip></Blackboard></tplogin>; if several ip
            ' elements appear, the last one read wins.
            If RootElem.Name = "tplogin" AndAlso RootElem.HasChildNodes Then
                For Each Elem In RootElem.ChildNodes
                    If Elem.Name = "Blackboard" AndAlso Elem.HasChildNodes Then
                        For Each i As System.Xml.XmlNode In Elem.ChildNodes
                            Select Case i.Name
                                Case "ip"
                                    s = i.InnerText
                            End Select
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        ' Only the server is prefilled; the user name and password boxes are always cleared,
        ' whatever the file holds.
        server.Text = s
        uname.Text = ""
        pass.Text = ""
    End Sub
    Dim p As String
    Private components As System.ComponentModel.IContainer
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlInst As System.Windows.Forms.Panel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlSection As System.Windows.Forms.Panel
    Friend WithEvents lblInstSel As System.Windows.Forms.Label
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents lblWarning1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblWarning2 As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents lstCourses As System.Windows.Forms.ListBox
    Friend WithEvents pnlSessions As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SessionView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BackupView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
    Friend WithEvents lblStepChoice As System.Windows.Forms.Label

#Region "Windows API Declarations for FT Processing"
    Declare Function OpenIcon Lib "user32" (ByVal hwnd As Long) As Long
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long
    ''' <summary>
    ''' The ANSI entry point of the shell file operation; the SHFILEOPSTRUCT is passed by reference.
    ''' </summary>
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Int32
#End Region

#Region "Global Variables"

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public m_iCTotal As Integer
    Private m_tRepSessions As SortInfo
    Private m_bGoToReports As Boolean
    Private m_bInDelete As Boolean
    Private m_bTipClosed As Boolean
    Private m_bUnloaded As Boolean
    Private m_bExportLaunched As Boolean
    Private m_bHasCurrentSession As Boolean
    Private m_bHasText As Boolean
    Private m_bCheckedCmdLine As Boolean
    Private m_iLastRSortIndex As Integer
    Private m_iLastColClicked As Integer
    Private m_iRSortDirection As Integer
    Private m_iTipTime As Integer
    Private m_iSortOrder As Integer
    Private m_sCurData As String
    Private m_tMergeSessions As SortInfo
    Private m_sMSaveName As String
    Private m_iLastMSortIndex As Integer
    Private m_iMSortDirection As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 33 rows by 2 columns.
    ''' </summary>
    Private m_lGPlist(32, 1) As Long
    Public m_sMyDocs As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Private curSess As Boolean = False
    Public sHost As String
    Public sSSL As String
    Public sUser As String
    Public sPass As String
    Public students() As Student
    Public plists(,) As Object
    ''' <summary>
    ''' Steps count from 1.
    ''' </summary>
    Private curStep As Integer = 1
    ''' <summary>
    ''' Standard shell values: FO_DELETE selects the delete operation, FOF_ALLOWUNDO sends deleted
    ''' items to the Recycle Bin, and FOF_NOCONFIRMATION suppresses confirmation prompts.
    ''' </summary>
    Private Const FO_DELETE As Short = &H3
    Private Const FOF_ALLOWUNDO As Short = &H40
    Private Const FOF_NOCONFIRMATION As Short = &H10
#End Region
    Public m_bOnHold As Boolean
    Friend WithEvents txtCmnMsg As System.Windows.Forms.TextBox
    Friend WithEvents rdBottom As System.Windows.Forms.RadioButton
    Friend WithEvents rdTop As System.Windows.Forms.RadioButton
    Friend WithEvents chkCmnMsg As System.Windows.Forms.CheckBox
    Friend WithEvents gbExpOpts As System.Windows.Forms.GroupBox
    Friend WithEvents lblYourEmail As System.Windows.Forms.Label
    Friend WithEvents txtYourEmail As System.Windows.Forms.TextBox
    Friend WithEvents btnSelAll As System.Windows.Forms.Button
    Friend WithEvents btnDSelAll As System.Windows.Forms.Button

End Class
