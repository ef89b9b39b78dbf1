' Enables and disables the wizard's reporting and message options so that dependent controls
' respond only while their parent checkbox is checked, and lets the user check or uncheck every
' entry in the section list at once. It also holds Course and Student classes and several
' structures describing questions, answers and response ranges. The two checkbox handlers must
' agree: the message controls end up in the same state whichever box changed last, so editing one
' handler without the other lets the form drift out of step.
Option Strict Off
Option Explicit On
Imports WizUtils
Imports BlackboardWiz
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.XML

Partial Public Class BBBBWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The position radios and message text follow this box, but the reports handler can still
    ''' override them by disabling everything.
    ''' </summary>
    Private Sub chkCmnMsg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCmnMsg.CheckedChanged
        If chkCmnMsg.Checked = True Then
            rdTop.Enabled = True
            rdBottom.Enabled = True
            txtCmnMsg.Enabled = True
        Else
            rdTop.Enabled = False
            rdBottom.Enabled = False
            txtCmnMsg.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Checking reports re-enables the common-message checkbox and restores the message controls
    ''' from its current checked state. Unchecking disables the whole chain but leaves chkCmnMsg's
    ''' Checked value alone, so the user's earlier choice comes back when reports is checked again.
    ''' </summary>
    Private Sub chkReports_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReports.CheckedChanged
        If chkReports.Checked = True Then
            chkCmnMsg.Enabled = True
            txtYourEmail.Enabled = True
            lblYourEmail.Enabled = True
            If chkCmnMsg.Checked = True Then
                rdTop.Enabled = True
                rdBottom.Enabled = True
                txtCmnMsg.Enabled = True
            Else
                rdTop.Enabled = False
                rdBottom.Enabled = False
                txtCmnMsg.Enabled = False
            End If
        Else
            txtYourEmail.Enabled = False
            lblYourEmail.Enabled = False
            chkCmnMsg.Enabled = False
            rdTop.Enabled = False
            rdBottom.Enabled = False
            txtCmnMsg.Enabled = False
        End If
    End Sub


    Private Sub GroupBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbExpOpts.Enter
    End Sub

    ''' <summary>
    ''' Items are copied out first because Clear discards them, then re-added with checked set to
    ''' True. For an empty list both loops do nothing.
    ''' </summary>
    Private Sub btnSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        Dim tmpList As New ArrayList
        For i As Integer = 0 To lstSections.Items.Count - 1
            tmpList.Add(lstSections.Items.Item(i))
        Next
        ' BeginUpdate and EndUpdate hold off repainting while the list is cleared and rebuilt, so
        ' it redraws once instead of flickering per item.
        lstSections.BeginUpdate()
        lstSections.Items.Clear()
        For i As Integer = 0 To tmpList.Count - 1
            lstSections.Items.Add(tmpList.Item(i), True)
        Next
        lstSections.EndUpdate()
    End Sub

    ''' <summary>
    ''' Same rebuild as btnSelAll_Click, except every item is re-added unchecked.
    ''' </summary>
    Private Sub btnDSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDSelAll.Click
        Dim tmpList As New ArrayList
        For i As Integer = 0 To lstSections.Items.Count - 1
            tmpList.Add(lstSections.Items.Item(i))
        Next
        lstSections.BeginUpdate()
        lstSections.Items.Clear()
        For i As Integer = 0 To tmpList.Count - 1
            lstSections.Items.Add(tmpList.Item(i), False)
        Next
        lstSections.EndUpdate()
    End Sub

#Region "Student, Course"
    ''' <summary>
    ''' The two-argument constructor leaves crsRole as Nothing, so code reading it must allow for
    ''' that.
    ''' </summary>
    Public Class Course
        Public crsName As String
        Public crsBatchUID As String
        Public crsRole As String

        Public Sub New(ByVal cName As String, ByVal cBatchUID As String)
            crsName = cName
            crsBatchUID = cBatchUID
        End Sub
        Public Sub New(ByVal cName As String, ByVal cBatchUID As String, ByVal cRole As String)
            crsName = cName
            crsBatchUID = cBatchUID
            crsRole = cRole
        End Sub
    End Class
    Public Class Student
        Public fName, lName As String 'Last, First
        Public courses As Collections.ArrayList
        Public BBUID As String 'BB Student ID
        Public KPID As String 'Student ID, pulled from registration Id in KEEP
        Public Score As String
        ''' <summary>
        ''' Builds a one-line label in the form "LN, FN (B1) : K1", with the last name first and the
        ''' two IDs after it.
        ''' </summary>
        Public Function toWords() As String
            Return lName + ", " + fName + " (" + BBUID + ") : " + KPID
        End Function
        ''' <summary>
        ''' Sets the strings to empty and creates an empty course list, so no field is Nothing after
        ''' construction.
        ''' </summary>
        Public Sub New()
            fName = ""
            lName = ""
            courses = New Collections.ArrayList
            BBUID = ""
            KPID = ""
            ' "-" stands in for a score until one is assigned.
            Score = "-"
        End Sub
        ''' <summary>
        ''' The arguments come last name first, which is the reverse of the field declaration order.
        ''' </summary>
        Public Sub New(ByVal LN As String, ByVal FN As String, ByVal BBID As String, ByVal RIID As String, Optional ByVal crses As Collections.ArrayList = Nothing)
            fName = FN
            lName = LN
            courses = crses
            ' When the optional course list is omitted, a fresh list is created, so courses is
            ' never Nothing after either constructor.
            If courses Is Nothing Then courses = New Collections.ArrayList
            BBUID = BBID
            KPID = RIID
            Score = "-"
        End Sub
    End Class
#End Region

    Private Structure DBAInfo
        Public recid As Long
        Public answergrp As Long
        Public answer As String
        Public chartlabel As String
        Public answervalu As String
    End Structure

    Private Structure DBInfo
        Public Used As Boolean
        Public order As Long
        Public uniqueid As String
        Public presuniqueid As String
        Public answergrp As Long
        Public SlideType As String
        Public pptpresdir As String
        Public pptpresnam As String
        Public quesvalue As String
        Public numanswers As Long
        Public Question As String
        Public Title As String
        Public datetime As String
        Public Dt As String
        Public tm As String
        Public Responses As String
        ''' <summary>
        ''' Remains Nothing until the array is dimensioned, so it must be sized before any element
        ''' is written.
        ''' </summary>
        Public answertable() As DBAInfo
    End Structure

    Private Structure KPInfo
        Public BuiltResponses As String
        Public RespInfo() As RInfo
    End Structure

    Private Structure MResps
        Public Use As Boolean
        Public StartKey As Long
        Public EndKey As Long
        Public Results As String
    End Structure

    ''' <summary>
    ''' Plain integer constants for automation calls. Several values repeat, such as 0 and 1, so a
    ''' value cannot be mapped back to a single name.
    ''' </summary>
    Public Enum OfficeConst As Integer
        xlBottom = -4107
        xlleft = -4131
        xlcenter = -4108
        xlRight = -4152
        xlDown = -4121
        xlDelimited = 1
        xlLandscape = 2
        xlContinuous = 1
        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlEdgeBottom = 9
        wdPageNumberStyleArabic = 0
        wdSeparatorHyphen = 0
        wdAlignPageNumberCenter = 1
        msoPropertyTypeString = 4
        xlInsideHorizontal = 12
        xlInsideVertical = 11
    End Enum

    Private Structure RInfo
        Public Port As Long
        Public StartKey As Long
        Public EndKey As Long
        Public Responses As String
        Public RespType As String
    End Structure

    ''' <summary>
    ''' A structure's layout is sequential by default, so the field order decides how it is
    ''' marshaled and must not be rearranged.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT
        Public hwnd As Integer
        Public wFunc As Integer
        Public pFrom As String
        Public pTo As String
        Public fFlags As Short
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As Integer
        Public lpszProgressTitle As String
    End Structure

End Class
