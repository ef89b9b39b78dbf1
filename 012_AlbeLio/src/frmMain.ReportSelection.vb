' Handles part of the main form's session screen: routing a report request to its generator,
' sorting the session and backup lists, and exporting data from stored session archives. Most
' exports use the optSessions option to pick between the Sessions folder and its Backup subfolder,
' and between SessionView and BackupView. The PowerPoint and XML exports empty USERAPPDATA\Temp,
' unzip the selected archive into it, and copy the chosen file out through SaveFileDialog1.
' Sorting keeps the last clicked column and direction in form fields, and those fields are shared
' by both lists. Saving writes a folder's whole contents into the archive named by m_sMSaveName.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


   ''' <summary>
   ''' Routes a report by the Tag text of the chosen tree node to one generator, passing the report
   ''' name and bundle flag through. A tag with no matching case does nothing. The tags nPartRes,
   ''' nPartResC-I and nPartResPts all call ExcelPartResults, differing only in its two middle flags
   ''' (False/False, True/False, True/True). Leaf.Tag must not be Nothing, because ToString is
   ''' called on it directly.
   ''' </summary>
   Public Sub ReportSelection(ByRef Leaf As TreeNode, ByVal sCurReport As String, ByVal bBundle As Boolean)
        Dim CurTag As String
        CurTag = Leaf.Tag.ToString
        Select Case CurTag
            Case "nResQues"
                Call ExcelResByQues(sCurReport, bBundle)
            Case "nResQuesChart"
                Call ExcelResByQuesChart(sCurReport, bBundle)
            Case "nRankSum"
                Call ExcelRanking(sCurReport, bBundle)
            Case "nM2MRes"
                Call ExcelM2M(sCurReport, bBundle)
            Case "nDemoComp"
                Call ExcelCrosstab(sCurReport, bBundle)
            Case "nGraphComp"
                Call ExcelCrosstabChart(sCurReport, bBundle)
            Case "nPListXL"
                Call ExcelPartList(sCurReport, bBundle)
            Case "nPListWord"
                Call WordPartList(sCurReport, bBundle)
            Case "nPartRes"
                Call ExcelPartResults(sCurReport, False, False, bBundle)
            Case "nResPartADet"
                Call ExcelResByPartAnswerDetail(sCurReport, bBundle)
            Case "nResPartRDet"
                Call ExcelResByPartResponseDetail(sCurReport, bBundle)
            Case "nPartResC-I"
                Call ExcelPartResults(sCurReport, True, False, bBundle)
            Case "nPartResPts"
                Call ExcelPartResults(sCurReport, True, True, bBundle)
            Case "nRespDataExp"
                Call ExcelRespData(sCurReport, bBundle)
            Case "nResPart"
                Call ExcelResByPart(sCurReport, bBundle)
            Case "nOutline"
                Call WordOutline(sCurReport, bBundle)
            Case "nPartQC"
                Call ExcelPartQC(sCurReport, bBundle)
            Case "nResGrp"
                Call ExcelResultsByGroup(sCurReport, bBundle)
            Case "nOAllStds"
                Call ExcelOverallStandards(sCurReport, bBundle)
            Case "nIndStds"
                Call ExcelIndividualStandards(sCurReport, bBundle)
            Case "nGrpStds"
                Call ExcelGroupStandards(sCurReport, bBundle)
            Case "nIndScor"
                Call ExcelSelfAssessmentScoring(sCurReport, bBundle)
            Case "nAttend"
                Call ExcelAttendance(sCurReport, bBundle)
        End Select
    End Sub

    ''' <summary>
    ''' Sorts a list by a column and then moves the item whose text matches ChgStepCurSess to the
    ''' top. m_iLastColClicked and m_iSortOrder are shared by both lists. So clicking column 1 in
    ''' SessionView and then column 1 in BackupView counts as a second click on the same column and
    ''' flips the order. ColType 1 hands MyComparer type 1, and ColType 2 hands it type 2; the sort
    ''' order is passed to the comparer in both cases.
    ''' </summary>
    Private Sub ListViewSort(ByRef CurView As ListView, ByVal Index As Integer, ByVal ColType As Integer)
        Dim iCtr As Integer
        Dim iRecToMov As Integer
        Dim lvdRecToMove As ListViewItem

        ' A new column starts at order 1. A repeat click toggles between 1 and 2, so the sequence
        ' for three clicks on one column is 1, 2, 1.
        If Me.m_iLastColClicked <> Index Then
            Me.m_iLastColClicked = Index
            Me.m_iSortOrder = 1
        Else
            If Me.m_iSortOrder = 1 Then
                Me.m_iSortOrder = 2
            Else
                Me.m_iSortOrder = 1
            End If
        End If
        Select Case ColType
            Case 1      'STRING SORTING
                ' Assigning ListViewItemSorter re-sorts the list by itself, so this branch needs
                ' no explicit Sort call.
                CurView.ListViewItemSorter = New MyComparer(Index, Me.m_iSortOrder, 1)
            Case 2      'NUMERIC SORTING
                CurView.ListViewItemSorter = New MyComparer(Index, Me.m_iSortOrder, 2)
                ' Order 1 maps to Descending and order 2 to Ascending before the explicit Sort.
                Select Case Me.m_iSortOrder
                    Case 1
                        CurView.Sorting = SortOrder.Descending
                    Case 2
                        CurView.Sorting = SortOrder.Ascending
                End Select
                CurView.Sort()
            Case 3      'DATE SORT
        End Select

        ' Finds the ChgStepCurSess item only when it is not already first. iRecToMov keeps its
        ' default of 0 when the item is absent or already at index 0, and then no move happens.
        For iCtr = 0 To CurView.Items.Count - 1
            If CurView.Items.Item(iCtr).Text = DISPLAYTEXT.Item("ChgStepCurSess") Then
                If Not (iCtr = 0) Then
                    lvdRecToMove = CurView.Items(iCtr)
                    iRecToMov = iCtr
                    Exit For
                End If
            End If
        Next
        If iRecToMov <> 0 Then
            ' The sorter is removed before re-inserting the item. With a sorter still set, the
            ' list would place the inserted item by sort order rather than at index 0.
            CurView.ListViewItemSorter = Nothing
            CurView.Items(iRecToMov).Remove()
            CurView.Items.Insert(0, lvdRecToMove)
        End If
        ' After every sort the first row is selected, so an empty list is guarded against.
        If CurView.Items.Count > 0 Then
            CurView.Items(0).Selected = True
        End If
        Return
    End Sub

    ''' <summary>
    ''' Clears the mnuItemSelNewSess drop-down on each header click, then sorts. Column 1 uses
    ''' comparer type 2 and every other column uses type 1.
    ''' </summary>
    Private Sub SessionView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles SessionView.ColumnClick
        Dim iColType As Integer
        Me.mnuItemSelNewSess.DropDownItems.Clear()
        Select Case e.Column
            Case 0      'STRINGS
                iColType = 1
            Case 1      'DATE
                iColType = 2
            Case Else
                iColType = 1
        End Select
        Call ListViewSort(Me.SessionView, e.Column, iColType)
    End Sub

    ''' <summary>
    ''' Switching to backups shows BackupView and its clear button, hides SessionView, and refills
    ''' the list with FillSessions(False).
    ''' </summary>
    Private Sub optBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles optBackup.Click
        If Me.optBackup.Checked = True Then
            Me.BackupView.Visible = True
            Me.SessionView.Visible = False
            Me.BtnClearBkUpSession.Visible = True
            FillSessions(False)
        End If
    End Sub

    ''' <summary>
    ''' Same column-to-type mapping as SessionView, but without clearing the menu.
    ''' </summary>
    Private Sub BackupView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles BackupView.ColumnClick
        Dim iColType As Integer
        Select Case e.Column
            Case 0      'STRINGS
                iColType = 1
            Case 1      'DATE
                iColType = 2
            Case Else
                iColType = 1
        End Select
        Call ListViewSort(Me.BackupView, e.Column, iColType)
    End Sub

    ''' <summary>
    ''' Shared by all six step options: copies the clicked option's caption into lblStepChoice. Only
    ''' RadioButton senders are wired here, which the CType cast relies on.
    ''' </summary>
    Private Sub ChoiceGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles optSendMail.Click, optExport.Click, optExtractXML.Click, optEditSession.Click, optExtractPPT.Click, optGenerateReports.Click
        Dim tButton As RadioButton
        tButton = CType(sender, RadioButton)
        Me.lblStepChoice.Text = tButton.Text
    End Sub

   ''' <summary>
   ''' Builds an Outlook mail to the addresses in TxtEmail and attaches each file listed in
   ''' EmailSessionView that exists in the session or backup folder. It sends the mail, or only
   ''' displays it when ChkAdd is checked. Files named in the list but missing on disk are skipped
   ''' without notice.
   ''' </summary>
   Public Sub SendIt()
        Dim objMailItem As Microsoft.Office.Interop.Outlook.MailItem
        Dim objOL As Microsoft.Office.Interop.Outlook.Application
        Dim iCtr As Integer
        Dim recipient As Microsoft.Office.Interop.Outlook.Recipient
        Dim bResult As Boolean
        Dim sFileToAttach As String
        Dim sRepPath As String

        If Me.optSessions.Checked = True Then
            sRepPath = m_sMyDocs & "\Sessions\"
        Else
            sRepPath = m_sMyDocs & "\Sessions\Backup\"
        End If

        Try
            objOL = New Microsoft.Office.Interop.Outlook.Application
            objMailItem = objOL.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
            With objMailItem
                ' A single address is added whole. Otherwise the text is split on ";", so "a;b"
                ' adds two recipients, and every piece of the split is added, including empty
                ' ones.
                If InStr(Me.TxtEmail.Text, ";") = 0 Then
                    .Recipients.Add(Me.TxtEmail.Text)
                Else
                    Dim sRecip() As String
                    sRecip = Split(Me.TxtEmail.Text, ";")
                    For iCtr = 0 To UBound(sRecip)
                        .Recipients.Add(sRecip(iCtr))
                    Next
                End If

                ' ResolveAll decides the outcome below. If any recipient fails to resolve, the
                ' draft is shown for the user to correct and nothing is sent.
                bResult = .Recipients.ResolveAll

                For iCtr = 0 To Me.EmailSessionView.Items.Count - 1
                    sFileToAttach = Me.EmailSessionView.Items.Item(iCtr).Text
                    If System.IO.File.Exists(sRepPath & "\" & sFileToAttach) Then
                        .Attachments.Add(sRepPath & "\" & sFileToAttach)
                    End If
                Next

                .Subject = DISPLAYTEXT.Item("SendItTurnSess")

                ' The success message after the With block is reached after Display as well as
                ' after Send.
                If bResult = True Then
                    If Me.ChkAdd.Checked = True Then
                        .Display()
                    Else
                        .Send()
                    End If
                Else
                    MsgBox(DISPLAYTEXT.Item("SendItUnableResolve"), MsgBoxStyle.Information, DISPLAYTEXT.Item("Turning"))
                    .Display()
                    objOL = Nothing
                    objMailItem = Nothing
                    Exit Sub
                End If

            End With

            objOL = Nothing
            objMailItem = Nothing
            MessageBox.Show(DISPLAYTEXT.Item("SendItSucc"), DISPLAYTEXT.Item("TP-Reps"))
        Catch ex As Exception
            ' Error 429 gets its own message about installing Outlook. Any other failure is only
            ' written to the event log, with no message to the user.
            If Err.Number = 429 Then
                MsgBox(DISPLAYTEXT.Item("SendItInstOutlk"), MsgBoxStyle.Exclamation, DISPLAYTEXT.Item("Turning"))
                Err.Clear()
            Else
                LogNewEvent("SendIt " & Err.Number & " - " & Err.Description)
                Err.Clear()
            End If
        End Try
    End Sub

   ''' <summary>
   ''' Copies .ppt files out of the selected session archive. It clears or creates USERAPPDATA\Temp,
   ''' unzips the archive there, and then offers one save dialog per presentation found. Nothing
   ''' happens when no list item is selected. If the archive file is gone from disk, the user is
   ''' told to refresh and the method returns.
   ''' </summary>
   Public Sub ExportPowerPoint()
        Dim bPPTFound As Boolean = False
        Dim iPPTFound As Integer = 0, iCtr As Integer
        Dim CurView As ListView
        Dim CurFile As String
        Dim PPTFileName() As String

        'GET THE CURRENT SESSION TO EXPORT POWERPOINT FROM
        If optSessions.Checked = True Then
            CurView = Me.SessionView
        Else
            CurView = Me.BackupView
        End If

        Try
            If CurView.SelectedItems.Count > 0 Then
                'GET ALL THE FILES IN THE TEMP DIRECTORY
                If System.IO.Directory.Exists(USERAPPDATA & "\Temp") = True Then
                    Dim CurFiles As String() = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp")
                    For iCtr = 0 To CurFiles.Length - 1
                        System.IO.File.Delete(CurFiles(iCtr))
                    Next
                Else
                    System.IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
                End If

                'EXTRACT EVERYTHING IN THE CURRENT SESSION TO THE TEMP DIRECTORY
                If CurView.Name = "SessionView" Then
                    If System.IO.File.Exists(m_sMyDocs & "\Sessions\" & CurView.SelectedItems.Item(0).Text) = False Then
                        MsgBox(DISPLAYTEXT.Item("SessViewF5Key"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                        Return
                    Else
                        UnZipFile(m_sMyDocs & "\Sessions\" & CurView.SelectedItems.Item(0).Text, USERAPPDATA & "\Temp")
                    End If

                ElseIf CurView.Name = "BackupView" Then
                    Dim CurSessName As String
                    CurSessName = CurView.SelectedItems.Item(0).Text
                    If System.IO.File.Exists(m_sMyDocs & "\Sessions\Backup\" & CurView.SelectedItems.Item(0).Text) = False Then
                        MsgBox(DISPLAYTEXT.Item("SessViewF5Key"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                        Return
                    Else
                        UnZipFile(m_sMyDocs & "\Sessions\Backup\" & CurView.SelectedItems.Item(0).Text, USERAPPDATA & "\Temp")
                    End If
                End If

                'GET ALL THE FILES IN THE TEMP DIRECTORY
                Dim ExtractedFiles As String() = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp")
                'LOOK FOR A .PPT FILE 
                For iCtr = 0 To ExtractedFiles.Length - 1
                    ' Takes the extension from the last dot onward and upper-cases it, so .ppt and
                    ' .PPT both match. Other extensions are ignored.
                    CurFile = ExtractedFiles(iCtr).Substring(ExtractedFiles(iCtr).LastIndexOf("."))
                    CurFile = CurFile.ToUpper
                    If CurFile = ".PPT" Then
                        iPPTFound += 1
                        ' ReDim to index iPPTFound gives iPPTFound+1 slots, so the last slot
                        ' always stays Nothing. With two presentations, slots 0 and 1 hold names
                        ' and slot 2 is empty; the export loop skips it through the Nothing check.
                        ReDim Preserve PPTFileName(iPPTFound)
                        ' Keeps only the file name after the last backslash or slash, so the later
                        ' copy can rebuild the path under Temp.
                        PPTFileName(iPPTFound - 1) = ExtractedFiles(iCtr).Substring(ExtractedFiles(iCtr).LastIndexOfAny("\/") + 1)
                        bPPTFound = True
                    End If
                Next

                'EXPORT IF A .PPT IS FOUND
                If bPPTFound = True Then
                    For iCtr = 0 To PPTFileName.Length - 1
                        If Not PPTFileName(iCtr) = Nothing Then
                            Me.SaveFileDialog1.Title = DISPLAYTEXT.Item("ExpPPTPPPP")
                            Me.SaveFileDialog1.FileName = PPTFileName(iCtr)
                            Me.SaveFileDialog1.DefaultExt = ".ppt"
                            Me.SaveFileDialog1.Filter = DISPLAYTEXT.Item("ExpPPTPres") & " (*.ppt)|*.ppt"
                            Me.SaveFileDialog1.FilterIndex = 0
                            Me.SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                            ' Cancelling any one dialog ends the whole export, and presentations
                            ' after it are not offered.
                            If Me.SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
                                Exit Sub
                            Else
                                ' An existing target is deleted first, because File.Copy without
                                ' overwrite fails when the destination exists. File.Delete on a
                                ' missing path does not fail.
                                System.IO.File.Delete(SaveFileDialog1.FileName)
                                System.IO.File.Copy(USERAPPDATA & "\Temp\" & PPTFileName(iCtr), Me.SaveFileDialog1.FileName)
                                MsgBox(DISPLAYTEXT.Item("ExpPPTSucc"), MsgBoxStyle.OkOnly, DISPLAYTEXT.Item("TP-Reps"))
                            End If
                        End If
                    Next
                Else
                    MsgBox(DISPLAYTEXT.Item("ExpPPTNotFound"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                End If

            End If
            Exit Sub
        Catch
            LogNewEvent("ExportPowerPoint " & Err.Number & " - " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Exports either TPSession.xml (IsSession True) or TPParticipantList.xml from the selected
    ''' session through a save dialog. With no selection, it shows the not-found message and
    ''' returns. The same Temp clearing and unzipping as the PowerPoint export come first.
    ''' </summary>
    Private Sub ExportXMLData(ByVal IsSession As Boolean)
        Dim iCtr As Integer, CurView As ListView, CurFile As String, OutputFile As String
        Dim bTPFound As Boolean = False
        'GET THE CURRENT SESSION TO EXPORT
        If optSessions.Checked = True Then
            CurView = Me.SessionView
        Else
            CurView = Me.BackupView
        End If
        Try
            If CurView.SelectedItems.Count = 0 Then
                MsgBox(DISPLAYTEXT.Item("ExpXMLSessNotFound"), MsgBoxStyle.Information, DISPLAYTEXT.Item("Turning"))
                Exit Sub
            Else

                If System.IO.Directory.Exists(USERAPPDATA & "\Temp") = True Then
                    Dim CurFiles As String() = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp")
                    For iCtr = 0 To CurFiles.Length - 1
                        System.IO.File.Delete(CurFiles(iCtr))
                    Next
                Else
                    System.IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
                End If

                ' The Current Session entry is not an archive. Its session XML is copied from
                ' USERAPPDATA\Current Session, and the participant list from Current Report only
                ' if it exists there.
                If CurView.SelectedItems.Item(0).Text = DISPLAYTEXT.Item("CurSess") Then
                    System.IO.File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", USERAPPDATA & "\Temp\TPSession.xml")
                    If System.IO.File.Exists(USERAPPDATA & "\Current Report\TPParticipantList.xml") Then
                        System.IO.File.Copy(USERAPPDATA & "\Current Report\TPParticipantList.xml", USERAPPDATA & "\Temp\TPParticipantList.xml")
                    End If
                ElseIf CurView.Name = "SessionView" Then
                    If System.IO.File.Exists(m_sMyDocs & "\Sessions\" & CurView.SelectedItems.Item(0).Text) = False Then
                        MsgBox(DISPLAYTEXT.Item("SessViewF5Key"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                        Return
                    Else
                        UnZipFile(m_sMyDocs & "\Sessions\" & CurView.SelectedItems.Item(0).Text, USERAPPDATA & "\Temp")
                    End If
                Else
                    If System.IO.File.Exists(m_sMyDocs & "\Sessions\Backup\" & CurView.SelectedItems.Item(0).Text) = False Then
                        MsgBox(DISPLAYTEXT.Item("SessViewF5Key"), MsgBoxStyle.Information, DISPLAYTEXT.Item("TP-Reps"))
                        Return
                    Else
                        UnZipFile(m_sMyDocs & "\Sessions\Backup\" & CurView.SelectedItems.Item(0).Text, USERAPPDATA & "\Temp")
                    End If
                End If

                If IsSession Then
                    ' The presence check runs after extraction, so an archive without the
                    ' requested XML stops with a message instead of a copy error.
                    If System.IO.File.Exists(USERAPPDATA & "\Temp\TPSession.xml") = False Then
                        MsgBox(DISPLAYTEXT.Item("ExpXMLSessNotFound"), MsgBoxStyle.Information, DISPLAYTEXT.Item("Turning"))
                        Exit Sub
                    End If
                    OutputFile = "TPSession.xml"
                    Me.SaveFileDialog1.Title = DISPLAYTEXT.Item("ExpXMLSess2XML")
                    ' The suggested name is the item text plus a suffix text, with every ".tpz"
                    ' removed. A suffix added to "Quiz.tpz" therefore yields "Quiz" followed by
                    ' the suffix.
                    Me.SaveFileDialog1.FileName = Replace(CurView.SelectedItems.Item(0).Text & DISPLAYTEXT.Item("ExpXML_Sess"), ".tpz", "")
                Else
                    If System.IO.File.Exists(USERAPPDATA & "\Temp\TPParticipantList.xml") = False Then
                        MsgBox(DISPLAYTEXT.Item("ExpXMLPListNotFound"), MsgBoxStyle.Information, DISPLAYTEXT.Item("Turning"))
                        Exit Sub
                    End If
                    OutputFile = "TPParticipantList.xml"
                    Me.SaveFileDialog1.Title = DISPLAYTEXT.Item("ExpXMLPList2XML")
                    Me.SaveFileDialog1.FileName = Replace(CurView.SelectedItems.Item(0).Text & DISPLAYTEXT.Item("ExpXML_PList"), ".tpz", "")
                End If
                Me.SaveFileDialog1.DefaultExt = ".xml"
                Me.SaveFileDialog1.Filter = DISPLAYTEXT.Item("ExpXMLDoc") & " (*.xml)|*.xml"
                Me.SaveFileDialog1.FilterIndex = 0

                Me.SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                If Me.SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                Else
                    ' The target is deleted before copying, so an existing file can be replaced
                    ' without File.Copy failing.
                    System.IO.File.Delete(SaveFileDialog1.FileName)
                    System.IO.File.Copy(USERAPPDATA & "\Temp\" & OutputFile, Me.SaveFileDialog1.FileName)
                    MsgBox(DISPLAYTEXT.Item("ExpXMLSucc"), MsgBoxStyle.OkOnly, DISPLAYTEXT.Item("SvExpCompTitle"))
                End If

            End If
        Catch
            ' Errors numbered 32755 are not logged. All other errors are logged, and the error
            ' state is cleared in both cases.
            If Not Err.Number = 32755 Then
                LogNewEvent("ExportXMLData " & Err.Number & " - " & Err.Description)
            End If
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Appends the current month-day-year and hour.minute.second to CurName, with no zero padding.
    ''' A time of 14:05:09 becomes "14.5.9", and month and day are likewise unpadded. Now is read
    ''' separately for each part.
    ''' </summary>
    Private Function CreateSessionName(ByVal CurName As String) As String
        Dim sDate As String
        Dim sTime As String
        Dim sTotal As String
        sDate = Month(Now) & "-" & Now.Day & "-" & Year(Now)
        sTime = Hour(Now) & "." & Minute(Now) & "." & Second(Now)
        sTotal = CurName & " " & sDate & " " & sTime

        Return sTotal

    End Function

   ''' <summary>
   ''' Unlocks the zip component, then writes every file under NewPath, with subfolders through the
   ''' True flag, into a new archive at m_sMSaveName. The archive is written and closed in one call.
   ''' </summary>
   Public Sub SaveSession(ByVal NewPath As String)
        Dim oZip As New Chilkat.Zip
        oZip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")

        oZip.NewZip(m_sMSaveName)
        oZip.AppendFiles(NewPath & "\*", True)
        oZip.WriteZipAndClose()
        oZip = Nothing

    End Sub


End Class
