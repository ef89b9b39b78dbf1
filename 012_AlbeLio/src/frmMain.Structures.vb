Option Strict Off
Option Explicit On
Imports System.io.strings
Imports System.io.File
Imports System.IO
Imports System.IO.Path
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports AlbeLio.clsCompositeFile
Imports AlbeLio.clsTPFile
Imports System.Windows.Forms
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Structures"
    ''' <summary>Summary demographic information</summary>
    Public Structure DemoInfo
        ''' <summary>Demographic question</summary>
        Dim Question As String
        ''' <summary>Number of answers to question</summary>
        Dim AnswerCnt As Long
        ''' <summary>String array holding each answer</summary>
        Dim Answers() As String
        ''' <summary>Total responses for the question</summary>
        Dim Responses As String
    End Structure

    ''' <summary>Results for response location described by DBAInfo</summary>
    <Serializable()> Public Structure PartInfo
        ''' <summary>Total cards scanned in this file</summary>
        Dim CTotal As Integer
        ''' <summary>Total participant responses found</summary>
        Dim PTotal As Long
        ''' <summary>String of responses</summary>
        Dim Responses As String
    End Structure

    ''' <summary>Structure used to identify how part did on session</summary>
    Public Structure RankItemInfo
        ''' <summary>Name of the item being ranked</summary>
        Dim Title As String
        ''' <summary>The results of this 'response' along the scale</summary>
        Dim AxisInfo() As Double
        'Dim column matches the AxisTitles field
    End Structure

    ''' <summary>Structure used to identify how part did on session</summary>
    Public Structure RankingInfo
        ''' <summary>Name of the ranking</summary>
        Dim RankID As String
        ''' <summary>The titles of the axis that the results are graphed against</summary>
        Dim AxisTitles() As String
        ''' <summary>What the positions along the axis mean.  Values must be numeric and higher numbers mean better... used for calculating the average of the ranking</summary>
        Dim AxisScale As Double
        ''' <summary>The number of items that are being ranked</summary>
        Dim RankItemsCount As Long
        ''' <summary>list of he items ranked</summary>
        Dim RankItems() As RankItemInfo
        ''' <summary>identifies if the ranking was used in the session or not</summary>
        Dim Used As Boolean
    End Structure

    ''' <summary>Structure used for parts list</summary>
    Public Structure PartWeights
        ''' <summary>number of Values given weights</summary>
        Dim Count As Long
        ''' <summary>Weight values; first index is 0, then upper is the count of elements</summary>
        Dim Weight() As Long
    End Structure

    ''' <summary>Structure used to handle multiple responses</summary>
    Private Structure MResps

        ''' <summary>Is this a mult response?</summary>
        Dim Use As Boolean

        ''' <summary>If yes, what is the start key?</summary>
        Dim StartKey As Long

        ''' <summary>If yes, what is the end key?</summary>
        Dim EndKey As Long

        ''' <summary>Calculated results</summary>
        Dim Results As String

    End Structure


    ''' <summary>Structure used to identify a response location</summary>
    Private Structure DBAInfo

        ''' <summary>Calculated unique answer ID</summary>
        Dim recid As Long

        ''' <summary>Identifies a set of answers</summary>
        Dim answergrp As Long

        ''' <summary>The answer choice, "a", "b", etc.</summary>
        Dim answer As String

        ''' <summary>What the answer selected actually was</summary>
        Dim chartlabel As String

        ''' <summary>The value that was recorded in the database for this answer, typically the same as 'chartlabel'</summary>
        Dim answervalu As String

    End Structure

    ''' <summary>Structure used to identify a question</summary>
    <Serializable()> Private Structure DBInfo

        ''' <summary>True if used in the session, default is false</summary>
        Dim Used As Boolean

        ''' <summary>The order of this question compared to the others</summary>
        Dim order As Long

        ''' <summary>Identifies the name of the keypad source file/participant that the question came from or that the question is from</summary>
        Dim uniqueid As String

        ''' <summary>Because keypad frames cannot be named with the questions, the frames on the keypad preceding this frame are listed here</summary>
        ''' <remarks>This field is in conjunction with the uniquied field. If the unique id is SP001 and the presunique id is SP000, then the name of this question instance is SP001_SP000</remarks>
        Dim presuniqueid As String

        ''' <summary>Identifies the slide that the question is from</summary>
        Dim answergrp As Long

        ''' <summary>Identifies the type of slide that the question is from</summary>
        Dim SlideType As String

        ''' <summary>Full path to PowerPoint presentation holding this question</summary>
        Dim pptpresdir As String

        ''' <summary>Presentation that this question is in, if PowerPoint isn't being used will not have a presentation</summary>
        Dim pptpresnam As String

        ''' <summary>The A or 5 answer to this question depending on view switches</summary>
        Dim quesvalue As String

        ''' <summary>Number of answers to question</summary>
        Dim numanswers As Long

        ''' <summary>Question that was asked</summary>
        Dim Question As String

        ''' <summary>Title of question (slide title or first part of a frame answer)</summary>
        Dim Title As String

        ''' <summary>Holds the concatenated date and time fields</summary>
        Dim datetime As String

        ''' <summary>Holds reformatted date field</summary>
        Dim Dt As String

        ''' <summary>Holds reformatted time field</summary>
        Dim tm As String

        ''' <summary>Responses that were recorded for this question</summary>
        Dim Responses As String

        ''' <summary>Location of each answer choice</summary>
        Dim answertable() As DBAInfo

    End Structure

    ''' <summary>Structure holding data that describes a session (copied over when storing a session)</summary>
    <Serializable()> Private Structure SInfo

        ''' <summary>Holds all of the questions asked during the session</summary>
        Dim QuesTable() As DBInfo

        ''' <summary>Information about rankings</summary>
        Dim RInfo() As RankingInfo

        ''' <summary>Provides feedback to teachers about parts' answers</summary>
        Dim FBindo() As TPReportsOther.FeedBack

    End Structure

    ''' <summary>Information used for the Keypad Dump report</summary>
    Private Structure KPInfo

        ''' <summary>Final results</summary>
        Dim BuiltResponses As String

        ''' <summary>List of responses</summary>
        Dim RespInfo() As RInfo

    End Structure

    ''' <summary>Response information used for Keypad Dump report</summary>
    Private Structure RInfo

        ''' <summary>Keypad port the parent of the responses was on</summary>
        Dim Port As Long

        ''' <summary>Start of responses for this response type</summary>
        Dim StartKey As Long

        ''' <summary>End for this response type</summary>
        Dim EndKey As Long

        ''' <summary>Responses recorded for the type specified by RespType</summary>
        Dim Responses As String

        ''' <summary>Type of responses</summary>
        Dim RespType As String

    End Structure

    ''' <summary>Info used for the session list</summary>
    <Serializable()> Public Structure ReportInfo

        ''' <summary>Start key used for finding the info in the database</summary>
        Dim StartKey As Long

        ''' <summary>End key used for finding the info in the database</summary>
        Dim EndKey As Long

        Dim HasResponses As Boolean

        ''' <summary>Info about parts</summary>
        Dim PartResps() As PartInfo 'this index is the part number - 1

    End Structure

    ''' <summary>Info used to hold the results of a question or the count of users that gave a specific response to the question depending on location of use</summary>
    Public Structure CrossInfo

        ''' <summary>Holds the responses given to the question that is being crossed or cross tabed</summary>
        Dim Responses() As Long

        ''' <summary>Holds the total responses given in the demographic</summary>
        Dim DemoTotals() As Long 'last index is total

        ''' <summary>holds the total answer used for Second cross mode</summary>
        Dim DemoAnsCount As Long 'if CrsChart set to 1, then this holds total respondents with same answer

        ''' <summary>holds the question answer count used for Second cross mode</summary>
        Dim QuesAnsCount As Long
    End Structure

    ''' <summary>Used to hold information about a question for reports</summary>
    Public Structure QuesInfo
        Dim Title As String
        Dim CorrectAnswers As String
        Dim RowNumber As Long
    End Structure

    Public Structure SortInfo
        Dim Total As Long
        Dim Data() As String
    End Structure

#End Region

#Region "Member Variables"

#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' These values are passed as plain numbers to late-bound Office calls under Option Strict Off.
    ''' Each one must equal the Office constant of the same name.
    ''' </summary>
    Public Enum OfficeConst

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
        wdSeparatorHyphen = 0 ' Page number format - hyphen separator
        wdAlignPageNumberCenter = 1 '  Page number alignment - center on page

        msoPropertyTypeString = 4

        xlInsideHorizontal = 12
        xlInsideVertical = 11

    End Enum

    Private Sub ShortcutKeyDownHandler(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim Arg As ToolBarButtonClickEventArgs
        Try
            Select Case e.KeyCode

                'normal shortcuts
                Case Keys.Home
                    ' Steps back five times in a row, returning the wizard to its first step from
                    ' any depth up to five. Each call goes through the normal Back handler.
                    Dim i As Integer
                    For i = 1 To 5
                        btnBack_Click(sender, e)
                    Next i
                Case Keys.Add, Keys.Oemplus 'This checks the variable Keys.Add is the same as the input button e.KeyCode
                    ' Shift with plus selects ToolBarButton6. Plain plus, on either the keypad or
                    ' the main keyboard, selects ToolBarButton5.
                    If e.Shift Then
                        Arg = New ToolBarButtonClickEventArgs(Me.ToolBarButton6)
                        ToolBar2_ButtonClick(sender, Arg)
                    Else
                        Arg = New ToolBarButtonClickEventArgs(Me.ToolBarButton5)
                        ToolBar2_ButtonClick(sender, Arg)
                    End If
                Case Keys.S
                    If e.Control Then
                        ' Ctrl+S saves in whichever of the two panels is showing. In other panels
                        ' it does nothing.
                        If pnlExportStep4.Visible = True Then
                            Arg = New ToolBarButtonClickEventArgs(Me.ToolBarButton8)
                            ToolBar4_ButtonClick(sender, Arg)
                        ElseIf pnlEditSession.Visible Then
                            btnSaveEditedSession_Click(sender, e)
                        End If
                    End If
                Case Keys.F1
                    HelpProvider1.SetHelpString(Me, CStr(DISPLAYTEXT.Item("frmMainHelpProvider1String2")))
                Case Keys.F2
                    ' The first visible button in this chain wins, so the order of the checks
                    ' decides which action F2 runs when more than one is shown.
                    If Me.pnlStep2.Visible Then
                        If Me.BtnMerge.Visible = True Then
                            BtnMerge_Click(sender, e)
                        ElseIf Me.BtnExtractPPP.Visible Then
                            BtnExtractPPP_Click(sender, e)
                        ElseIf Me.BtnExtractSessionXML.Visible Then
                            BtnExtractSessionXML_Click(sender, e)
                        ElseIf Me.BtnExtractPartList.Visible Then
                            btnExtractPartList_Click(sender, e)
                        End If
                    ElseIf Me.pnlGenReports.Visible Then
                        BtnGenReport_Click(sender, e)
                    ElseIf Me.pnlSendSessionFiles.Visible Then
                        BtnSendFiles_Click(sender, e)
                    ElseIf Me.pnlEditSession.Visible Then
                        btnSaveEditedSession_Click(sender, e)
                    End If


                Case Keys.F3
                    If Me.btnBack.Enabled Then
                        btnBack_Click(sender, e)
                    End If


                Case Keys.F4, Keys.Enter, Keys.Return
                    If (Me.btnNext.Enabled) AndAlso (Me.btnNext.Visible) Then
                        btnNext_Click(sender, e)
                    ElseIf (e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return) Then
                        ' Enter without an available Next step is re-dispatched as F2, so it runs
                        ' the visible panel's main action. The rebuilt arguments carry no modifier
                        ' keys, and the F2 case never calls back into this handler, so the
                        ' recursion stops after one level.
                        Dim f2 As New KeyEventArgs(Keys.F2)

                        ShortcutKeyDownHandler(sender, f2)
                    End If
                Case Keys.F5
                    ' F5 refreshes only what is visible: the session lists, the second data tab of
                    ' export step 2, or the report panel.
                    If Me.SessionView.Visible OrElse Me.BackupView.Visible Then
                        FillSessions(True)
                    ElseIf Me.pnlExportStep2.Visible Then
                        If Me.TabData.SelectedIndex = 1 Then
                            RefreshExportPartInfo()
                        End If
                    ElseIf Me.pnlGenReports.Visible Then
                        mnuItemRefreshpnlGenReps_Click(sender, e)
                    End If
                Case Keys.F6
                    If Me.btnFinish.Visible Then
                        btnFinish_Click(sender, e)
                    End If
                Case Keys.F7
                    If Me.pnlExportStep1.Visible Then
                        Arg = New ToolBarButtonClickEventArgs(tbbOpenExportScheme)
                        ToolBar3_ButtonClick(sender, Arg)
                    ElseIf Me.pnlStep2.Visible Then
                        Arg = New ToolBarButtonClickEventArgs(Me.ToolBarButton11)
                        ToolBar5_ButtonClick(sender, Arg)
                    End If

                Case Keys.Delete
                    If Me.pnlExportStep1.Visible Then
                        Arg = New ToolBarButtonClickEventArgs(tbbDeleteExportScheme)
                        ToolBar3_ButtonClick(sender, Arg)
                    ElseIf Me.pnlExportStep3.Visible Then '** Added in OS verion 8.0.0.24408
                        Arg = New ToolBarButtonClickEventArgs(ToolBarButton9)
                        ToolBar2_ButtonClick(sender, Arg)
                    ElseIf Me.pnlStep2.Visible Then
                        Arg = New ToolBarButtonClickEventArgs(Me.ToolBarButton12)
                        ToolBar5_ButtonClick(sender, Arg)
                    End If

                Case Keys.OemOpenBrackets, Keys.OemOpenBrackets
                    ' The tabs cycle through indexes 0 to 3 and wrap, so going back from tab 0
                    ' selects tab 3. Adding or removing a tab means changing the 3 here and in the
                    ' next case.
                    If Me.pnlExportStep2.Visible Then
                        Select Case Me.TabData.SelectedIndex
                            Case 0
                                TabData.SelectedIndex = 3
                            Case Else
                                TabData.SelectedIndex -= 1
                        End Select
                    End If
                Case Keys.OemCloseBrackets, Keys.OemCloseBrackets
                    If Me.pnlExportStep2.Visible Then
                        Select Case Me.TabData.SelectedIndex
                            Case 3
                                TabData.SelectedIndex = 0
                            Case Else
                                TabData.SelectedIndex += 1
                        End Select
                    End If
                Case Keys.L
                    If Me.pnlGenReports.Visible AndAlso e.Control Then
                        mnuItemClrChks_Click(sender, e)
                    End If
                Case Keys.X
                    If Me.pnlGenReports.Visible AndAlso e.Control Then
                        mnuItemExpandAll_Click(sender, e)
                    End If
                Case Keys.C
                    If Me.pnlGenReports.Visible AndAlso e.Control Then
                        mnuItemCollapseAll_Click(sender, e)
                    End If
                Case Keys.K
                    If Me.pnlGenReports.Visible AndAlso e.Control Then
                        mnuItemChkAll_Click(sender, e)
                    End If
                Case Keys.G
                    If Me.pnlGenReports.Visible AndAlso e.Control Then
                        ' Skipped while the button reads Cancel (in any letter case), so Ctrl+G
                        ' can start a report but never cancels one in progress.
                        If BtnGenReport.Text.ToUpper <> "CANCEL" Then BtnGenReport_Click(sender, e)
                    End If
                Case Keys.Escape
                    ' Escape always goes to the Cancel handler, whatever panel is shown.
                    btnCancel_Click(sender, e)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    Private Sub DeleteBundleFiles()
        Dim i As Integer
        Dim sDeleteFiles() As String

        ' Deletes only the top-level files in the Bundle folder, not subfolders. An empty folder
        ' gives an empty array, so UBound is -1 and the loop is skipped. A missing folder makes
        ' GetFiles throw.
        sDeleteFiles = System.IO.Directory.GetFiles(TPReportsOther.USERAPPDATA & "\Bundle")
        For i = 0 To UBound(sDeleteFiles)
            ' This is File.Delete, reached through the Imports of System.IO.File.
            Delete(sDeleteFiles(i))
        Next i
    End Sub


    Private Sub SessionView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SessionView.SelectedIndexChanged
        ' Only acts in merge mode with a selection. With nothing selected, the checkbox keeps
        ' whatever state it had.
        If Me.optMerge.Checked AndAlso Me.SessionView.SelectedItems.Count > 0 Then
            ' PowerPoint inclusion is turned off when the selected item is the current session.
            If Me.SessionView.SelectedItems(0).Text = DISPLAYTEXT.Item("CurSess") Then
                Me.ChkIncludePPT.Enabled = False
            Else
                Me.ChkIncludePPT.Enabled = True
            End If
        End If
    End Sub

    Private Sub txtJoin_TextChanged(sender As Object, e As EventArgs) Handles txtJoin.TextChanged
        ' The delimiter is stored even before data is loaded, so the first later build picks it
        ' up.
        m_tExport.JoinDelimiter = txtJoin.Text
        If m_bDataLoaded Then
            BuildExport(True)
            ' Lets the form process pending messages so the rebuilt preview shows while the user
            ' keeps typing.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub txtFixed_TextChanged(sender As Object, e As EventArgs) Handles txtFixed.TextChanged
        ' The text box is the delimiter only while the fourth fixed option is selected. Other
        ' edits are ignored until it is chosen.
        If optFixed4.Checked Then
            m_tExport.Delimiter = txtFixed.Text
            If m_bDataLoaded Then
                BuildExport(True)
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub EditAnsMenu_Popup(sender As Object, e As EventArgs) Handles EditAnsMenu.Popup
        ' Questions of type "H" get both answer-editing menu items disabled each time the menu
        ' opens.
        If m_QType = "H" Then
            Me.MenuItem5.Enabled = False
            Me.MenuItem6.Enabled = False
        Else
            Me.MenuItem5.Enabled = True
            Me.MenuItem6.Enabled = True
        End If
    End Sub

End Class

Friend Class ListViewItemComparer
    Implements IComparer
    Dim iCol As Integer
    Dim iOrder As Integer


    Public Sub New()
        iCol = 0
    End Sub

    Public Sub New(ColumnIndex As Integer, Order As Integer)
        iCol = ColumnIndex
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer _
        Implements IComparer.Compare

        ' Always uses an ascending, culture-sensitive comparison of the text in column iCol. Items
        ' with fewer subitems than iCol + 1 throw.
        Return [String].Compare(
            CType(x, ListViewItem).SubItems(iCol).Text, CType(y, ListViewItem).SubItems(iCol).Text)


    End Function


End Class

Public Class MyComparer
    Implements IComparer

    ' Specifies the column to be sorted
    Private iCol As Integer
    Private iOrder As Integer
    Private iSortType As Integer
    Public Sub New()
        iCol = 0
        iOrder = 0
        ' The parameterless form sorts column 0 as ascending text.
        iSortType = 1 'text
    End Sub

    Public Sub New(ColumnIndex As Integer, Order As Integer, SortType As Integer)
        iCol = ColumnIndex
        iOrder = Order

        'iSortType = 1 for text
        'iSortType = 2 for Date
        'iSortType = 3 for Double

        iSortType = SortType

    End Sub

    ''' <summary>
    ''' iOrder 2 sorts descending, and any other value sorts ascending. Any iSortType other than 1
    ''' to 3 falls out of the Select and returns 0, so all items compare equal.
    ''' </summary>
    Overloads Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

        Dim f1 As ListViewItem
        Dim f2 As ListViewItem
        Select Case iSortType
            ' treat as text
            Case 1
                Select Case iOrder
                    Case 1
                        Return [String].Compare(
                            CType(x, ListViewItem).SubItems(iCol).Text, CType(y, ListViewItem).SubItems(iCol).Text)
                    Case 2
                        ' Descending order comes from swapping the two arguments, not from
                        ' negating the result.
                        Return [String].Compare(
                           CType(y, ListViewItem).SubItems(iCol).Text, CType(x, ListViewItem).SubItems(iCol).Text)
                    Case Else
                        Return [String].Compare(
                            CType(x, ListViewItem).SubItems(iCol).Text, CType(y, ListViewItem).SubItems(iCol).Text)
                End Select
                ' Treat as Date
            Case 2
                f1 = CType(x, ListViewItem)
                f2 = CType(y, ListViewItem)

                ' CDate parses using the current culture. Empty or unparsable text throws
                ' InvalidCastException and stops the sort.
                Dim dx As Date = CDate(f1.SubItems(iCol).Text)
                Dim dy As Date = CDate(f2.SubItems(iCol).Text)
                Select Case iOrder
                    Case 1
                        If dx < dy Then Return -1
                        If dx = dy Then Return 0
                        Return 1
                    Case 2
                        ' Inverted test for descending order: the later date returns -1 so it
                        ' sorts first.
                        If dx > dy Then Return -1
                        If dx = dy Then Return 0
                        Return 1
                    Case Else
                        If dx < dy Then Return -1
                        If dx = dy Then Return 0
                        Return 1
                End Select
                'treat as Double
            Case 3
                f1 = CType(x, ListViewItem)
                f2 = CType(y, ListViewItem)

                ' CDbl also follows the current culture, so "1,5" and "1.5" parse differently by
                ' locale. Empty text throws.
                Dim dx As Double = CDbl(f1.SubItems(iCol).Text)
                Dim dy As Double = CDbl(f2.SubItems(iCol).Text)
                Select Case iOrder
                    Case 1
                        If dx < dy Then Return -1
                        If dx = dy Then Return 0
                        Return 1
                    Case 2
                        If dx > dy Then Return -1
                        If dx = dy Then Return 0
                        Return 1
                    Case Else
                        If dx < dy Then Return -1
                        If dx = dy Then Return 0
                        Return 1
                End Select


        End Select
    End Function
End Class
