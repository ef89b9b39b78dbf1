' Backs a multi-step Windows Forms wizard that builds a participant list. The constructor keeps
' the caller's device-location array, builds the controls, makes sure the language table is
' loaded, then writes the localized captions and tooltips through SetFormText. Step panels are
' stored in picStep by step number, and a current-step counter starts at the first one. The
' constructor also checks one of four template radio buttons from the saved template index.
' FillDefaultLocations turns the stored location rows into list-view entries, but only while the
' response-device file exists in the application-data folder; otherwise it switches the wizard to
' manual ranges.
Option Strict Off
Option Explicit On
'*******************************************************************************
'DESCRIPTION: This wizard will allow you to create a new
'             Participant List from device data read from
'             the receivers.
'*******************************************************************************
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports System.Xml
Imports System.Threading.Thread


Partial Friend Class frmPList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private m_bRefill As Boolean = False

    Private m_bAllowEdit As Boolean = False

    Private ValidFields As New Hashtable

    ''' <summary>
    ''' Index of the wizard step in view; 0 is the index the constructor gives pnlStep0 in picStep.
    ''' </summary>
    Private m_iCurStep As Integer = 0
    Private m_iPrevStep As Integer
    ''' <summary>
    ''' Created along with the form, so this dialog instance exists before any step code runs.
    ''' </summary>
    Private m_fmDataGrid As New TPPartInfoDialog

    Private m_sCustomName As String = ""
    Private m_bFinished As Boolean = False

    ''' <summary>
    ''' Device rows from the caller, indexed (row, column), with three columns read by
    ''' FillDefaultLocations: product code, bank code and ID code.
    ''' </summary>
    Private m_sLocations(,) As String

    ' used to see if the UserSelection form was completed yet
    Private m_bLaunchedDialog As Boolean = False

    ' used to track what data should be displayed on each panel.
    Private picStep(5) As Panel

    ' boolean flag to track changes to the current participant list
    Private m_bModified As Boolean = False

    ''' <summary>
    ''' Pipe-separated template of 4 field names.
    ''' </summary>
    Private TEMPEDU As String = "Last Name|First Name|Device ID|Student ID"
    ''' <summary>
    ''' Pipe-separated template of 15 field names.
    ''' </summary>
    Private TEMPCORP As String = "Last Name|First Name|Device ID|Title|Company|Department|Address 1|Address 2|City|State/Province|Zip/Postal Code|Phone|Mobile|Fax|Email"
    ''' <summary>
    ''' Pipe-separated template of 18 field names; the line continuation joins "Phone|" and "Mobile"
    ''' into one string, so no separator or field is lost at the break.
    ''' </summary>
    Private TEMPALL As String = "Last Name|First Name|Device ID|Voting Weight|Address 1|Address 2|City|State/Province|Zip/Postal Code|Country|Phone|" & _
    "Mobile|Fax|Company|Title|Email|Department|Student ID"

    ''' <summary>
    ''' FillDefaultLocations builds this same folder path again locally when it looks for the
    ''' response-device file.
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"

#End Region

    ''' <summary>
    ''' Locations should be shaped (rows, 3) for FillDefaultLocations; Nothing is tolerated there,
    ''' and the location list is then left as it already is.
    ''' </summary>
    Public Sub New(ByVal Locations(,) As String)
        MyBase.New()

        ' Only the array reference is kept, so later changes the caller makes to its elements also
        ' show up here.
        m_sLocations = Locations

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Load the language constants
        If (Language.DISPLAYTEXT.Count <= 0) Then
            ' Loaded only while the table is empty, so a second wizard reuses strings that are
            ' already loaded; this must happen before SetFormText and the tooltip lines, which
            ' look up keys in the table.
            Language.InitLanguage()
        End If

        ' populate the interface
        SetFormText()

        ' populate the step tracking array
        picStep(0) = Me.pnlStep0
        picStep(1) = Me.pnlStep1
        picStep(2) = Me.pnlStep2
        picStep(3) = Me.pnlStep3
        picStep(4) = Me.pnlStep4

        ' setup the tooltips
        ToolTip1.SetToolTip(btnEdu, Language.DISPLAYTEXT("plwiz-TTipEdu"))
        ToolTip1.SetToolTip(btnCorp, Language.DISPLAYTEXT("plwiz-TTipCorp"))
        ToolTip1.SetToolTip(btnAllFields, Language.DISPLAYTEXT("plwiz-TTipAll"))
        ToolTip1.SetToolTip(btnCustom, Language.DISPLAYTEXT("plwiz-TTipCustom"))
        ' The four summary value labels all share one tooltip text.
        ToolTip1.SetToolTip(lblCName, Language.DISPLAYTEXT("plwiz-TTipChangeVal"))
        ToolTip1.SetToolTip(lblCPartNum, Language.DISPLAYTEXT("plwiz-TTipChangeVal"))
        ToolTip1.SetToolTip(lblCGroupNum, Language.DISPLAYTEXT("plwiz-TTipChangeVal"))
        ToolTip1.SetToolTip(lblCFieldNum, Language.DISPLAYTEXT("plwiz-TTipChangeVal"))

        ' initialize your pointer to one of the templates
        Select Case PListData.m_oSettings.TemplateIndex
            ' TemplateIndex values 0 to 3 check btnEdu, btnCorp, btnAllFields or btnCustom in that
            ' order; for any other value, the constructor checks none of the four.
            Case 0
                btnEdu.Checked = True
            Case 1
                btnCorp.Checked = True
            Case 2
                btnAllFields.Checked = True
            Case 3
                btnCustom.Checked = True
        End Select

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents lblMyField As System.Windows.Forms.Label
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents ldlSelected As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnEdu As System.Windows.Forms.RadioButton
    Friend WithEvents btnCorp As System.Windows.Forms.RadioButton
    Friend WithEvents btnAllFields As System.Windows.Forms.RadioButton
    Friend WithEvents btnCustom As System.Windows.Forms.RadioButton
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents pnlStep0 As System.Windows.Forms.Panel
    Friend WithEvents txtNamePlist As System.Windows.Forms.TextBox
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkUseGroups As System.Windows.Forms.CheckBox
    Friend WithEvents txtMyField As System.Windows.Forms.TextBox
    Friend WithEvents lstFieldsAdded As System.Windows.Forms.ListBox
    Friend WithEvents CmnuListBox As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelAll As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnAddField As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrUpDown As System.Windows.Forms.ToolBar
    Friend WithEvents tbrAddRemove As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TempView As System.Windows.Forms.ListView
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep4 As System.Windows.Forms.Panel
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlStep As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents mnuConfig As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ConfigView As System.Windows.Forms.ListView
    Friend WithEvents mnuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModify As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSpacer As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents optManual As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnRemoveGroup As System.Windows.Forms.Button
    Friend WithEvents btnAddGroup As System.Windows.Forms.Button
    Friend WithEvents txtGroup As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblCName As System.Windows.Forms.Label
    Friend WithEvents lblCPartNum As System.Windows.Forms.Label
    Friend WithEvents lblCGroupNum As System.Windows.Forms.Label
    Friend WithEvents lblCFieldNum As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents mnuClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents GroupsView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    '*******************************************************************************
    '
    ' NAME: SetFormText
    '       : INPUT:  None
    '       : OUTPUT: Nothing
    '
    ' DESCRIPTION: Displays the language constants
    '
    '*******************************************************************************
    Public Sub SetFormText()
        ' Language is a module, so the With takes an object that holds its DISPLAYTEXT table.
        With New With {Key .DISPLAYTEXT = Language.DISPLAYTEXT}
            ' btnModify gets both its caption and its tooltip here, unlike the template buttons,
            ' whose tooltips the constructor sets.
            Me.btnModify.Text = .DISPLAYTEXT("plwiz-Edit") ' changed 11/14/03
            Me.ToolTip1.SetToolTip(btnModify, .DISPLAYTEXT("plwiz-TTipEdit")) ' added 11/14/03
            Me.ToolBarButton5.ToolTipText = .DISPLAYTEXT("plwiz-TTipAddFields")
            Me.ToolBarButton6.ToolTipText = .DISPLAYTEXT("plwiz-RemFields")
            Me.ToolBarButton1.ToolTipText = .DISPLAYTEXT("plwiz-TTipMoveTop")
            Me.ToolBarButton2.ToolTipText = .DISPLAYTEXT("plwiz-TTipMoveUp")
            Me.ToolBarButton3.ToolTipText = .DISPLAYTEXT("plwiz-TTipMoveDown")
            Me.ToolBarButton4.ToolTipText = .DISPLAYTEXT("plwiz-TTipMoveBottom")
            ' Shares the "Add" key with btnAddGroup, so one translation serves both buttons.
            Me.btnAddField.Text = .DISPLAYTEXT("Add")

            Me.chkUseGroups.Text = .DISPLAYTEXT("plwiz-UseGroup")
            Me.Label2.Text = .DISPLAYTEXT("plwiz-SelPartFields")
            Me.lblMyField.Text = .DISPLAYTEXT("plwiz-AddCustom")
            Me.lblFields.Text = .DISPLAYTEXT("plwiz-AvailFields")
            Me.ldlSelected.Text = .DISPLAYTEXT("plwiz-SelFields")
            ' The "plwiz-Remove" key is also used for btnRemoveGroup further down.
            Me.mnuDel.Text = .DISPLAYTEXT("plwiz-Remove")  'changed 11/14/03
            Me.mnuDelAll.Text = .DISPLAYTEXT("plwiz-RemoveAll") ' changed 11/14/03
            Me.btnDelete.Text = .DISPLAYTEXT("plwiz-Delete")
            Me.ColumnHeader1.Text = .DISPLAYTEXT("plwiz-Template")
            Me.btnCustom.Text = .DISPLAYTEXT("plwiz-CustomTemp")
            Me.btnAllFields.Text = .DISPLAYTEXT("plwiz-AllTemp")
            Me.btnCorp.Text = .DISPLAYTEXT("plwiz-CorpTemp")
            Me.btnEdu.Text = .DISPLAYTEXT("plwiz-EduTemp")
            Me.Label4.Text = .DISPLAYTEXT("plwiz-SelPartTemp")
            Me.Label3.Text = .DISPLAYTEXT("plwiz-MyCustomTemp")
            Me.Label6.Text = .DISPLAYTEXT("plwiz-DefineRanges")
            Me.Label5.Text = .DISPLAYTEXT("plwiz-Welcome")
            Me.Label7.Text = .DISPLAYTEXT("plwiz-NamePList")
            Me.ColumnHeader10.Text = .DISPLAYTEXT("plwiz-FieldLoc")
            Me.ColumnHeader11.Text = .DISPLAYTEXT("plwiz-PartRange")
            Me.optManual.Text = .DISPLAYTEXT("plwiz-ManualRanges")
            Me.optCurrent.Text = .DISPLAYTEXT("plwiz-UseCurConfig")
            Me.mnuRemove.Text = .DISPLAYTEXT("plwiz-RemLoc")
            Me.mnuModify.Text = .DISPLAYTEXT("plwiz-ModRange")
            Me.MenuItem6.Text = .DISPLAYTEXT("plwiz-ChangeVals")
            ' MenuItem1 and MenuItem4 show the same Autodetect text.
            Me.MenuItem1.Text = .DISPLAYTEXT("plwiz-Autodetect")
            Me.mnuAdd.Text = .DISPLAYTEXT("plwiz-AddLoc")
            ' Only the word after the prefix is translated; the "vPad " and "COM " prefixes stay
            ' fixed in every language.
            Me.MenuItem3.Text = "vPad " & .DISPLAYTEXT("plwiz-Port")
            Me.MenuItem2.Text = "COM " & .DISPLAYTEXT("plwiz-Port")
            Me.MenuItem4.Text = .DISPLAYTEXT("plwiz-Autodetect")
            Me.mnuClearAll.Text = .DISPLAYTEXT("plwiz-ClearAllLocs")
            Me.Label13.Text = .DISPLAYTEXT("plwiz-GrpInTeamComp")
            Me.btnAddGroup.Text = .DISPLAYTEXT("Add")
            Me.Label9.Text = .DISPLAYTEXT("plwiz-CreateGrp")
            Me.Label8.Text = .DISPLAYTEXT("plwiz-IncludeGroups")
            Me.btnRemoveGroup.Text = .DISPLAYTEXT("plwiz-Remove")
            Me.Label12.Text = .DISPLAYTEXT("plwiz-AddGroups")
            Me.ColumnHeader2.Text = .DISPLAYTEXT("plwiz-Group")
            Me.lblGroup.Text = .DISPLAYTEXT("plwiz-InclGroups")
            Me.Label11.Text = .DISPLAYTEXT("plwiz-ClickFinish")
            Me.GroupBox1.Text = .DISPLAYTEXT("plwiz-PLSummary")
            Me.Label20.Text = .DISPLAYTEXT("plwiz-NumGroups")
            Me.Label18.Text = .DISPLAYTEXT("plwiz-NumFields")
            Me.Label16.Text = .DISPLAYTEXT("plwiz-NumParts")
            Me.Label14.Text = .DISPLAYTEXT("plwiz-PLName")
            Me.Label1.Text = .DISPLAYTEXT("plwiz-WaitLoad")
            Me.btnNext.Text = .DISPLAYTEXT("Next")
            Me.btnBack.Text = .DISPLAYTEXT("Back")
            Me.btnCancel.Text = .DISPLAYTEXT("Cancel")
            ' The window title is two entries joined with nothing between them, so any spacing or
            ' separator must be inside the strings themselves.
            Me.Text = .DISPLAYTEXT("plwiz-TPDash") & .DISPLAYTEXT("plwiz-PListWiz")
        End With
    End Sub

    '*******************************************************************************
    '
    ' NAME: FillDefaultLocations
    '       : INPUT: - m_sLocations (array):
    '                 - 3 Column array of device information
    '                 - Col 1: device product code
    '                 - Col 2: Bank Code Assignment
    '                 - Col 3: ID Code Assignment
    '       : OUTPUT: None
    ' DESCRIPTION: Fills the location list with the device ranges.
    '               A location without a product code (blank or "NA")
    '               is shown as auto-detected.
    '*******************************************************************************
    Private Sub FillDefaultLocations()
        ' Any exception, such as a row with fewer than three columns, ends the loop silently; rows
        ' added before it stay in the list.
        Try
            ' With no array, nothing is cleared, so the list keeps whatever it already shows.
            If Not (m_sLocations Is Nothing) Then
                ConfigView.Items.Clear()
                ' Rows run from 0 to GetUpperBound(0); an array with zero rows gives -1, so the
                ' list is cleared and left empty.
                For i As Integer = 0 To m_sLocations.GetUpperBound(0)
                    Dim p_sXMLFileName As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
                    ' The file test runs once per row, before that row is added; while the file is
                    ' missing, no row is added and the message appears on each pass of the loop.
                    If (System.IO.File.Exists(p_sXMLFileName & "\responsedevices.xml") = False) Then

                        MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgNoConfigFnd"), Language.DISPLAYTEXT("plwiz-PListWiz"))
                        ' Switches the wizard to manually entered ranges in place of the current
                        ' configuration.
                        optManual.Checked = True
                    Else
                        ' In VB, a Nothing entry compares equal to "", so it also falls through to
                        ' the auto-detected branch.
                        If m_sLocations(i, 0) <> "" AndAlso m_sLocations(i, 0) <> "NA" Then
                            ' Example: a row ("X", "2", "9") adds an item captioned X with the
                            ' range subitem "2 - 9"; image index 12 refers to the list view's
                            ' image list.
                            ConfigView.Items.Add(m_sLocations(i, 0), 12).SubItems.Add(m_sLocations(i, 1) & " - " & m_sLocations(i, 2))
                        Else
                            ' A row ("NA", "2", "9") keeps its range "2 - 9" but shows the
                            ' localized auto-detect caption in place of a product code.
                            ConfigView.Items.Add(Language.DISPLAYTEXT("plwiz-Auto"), 12).SubItems.Add(m_sLocations(i, 1) & " - " & m_sLocations(i, 2))
                        End If
                    End If

                Next
            End If
        Catch ex As Exception
            'if this fails, likely no config file detected.
        End Try
    End Sub

End Class
