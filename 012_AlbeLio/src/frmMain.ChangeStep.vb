' Drives the main form's step-by-step wizard. Going forward from step 1, it resets the session
' lists and action buttons, fills and preselects sessions, and shows only the buttons the chosen
' option uses. Going forward from step 2, it branches on the caption in lblStepChoice. For the
' report, export and edit tasks it unpacks the selected session archive from Sessions or
' Sessions\Backup under m_sMyDocs and leaves a TPSession.xml in the Current Report folder. Which
' panels are visible is the state that picks each call's path. m_sSessionName, TabHold and
' ChkChangedIndex carry choices from one call to the next.
Imports System
Imports Microsoft.Office.Interop.Word
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.Logging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Chilkat
Imports System.Net.Mail
Imports System.Xml.XPath


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Methods"
    ''' <summary>
    ''' Moves the wizard one panel forward when bforward is True and one panel back otherwise. It
    ''' works out where it is from which panels are visible, so every branch that changes steps must
    ''' hide the old panel and show the new one.
    ''' </summary>
    Private Sub ChangeStep(ByVal bforward As Boolean)
        Dim i As Integer
        Dim lvTemp As ListView
        Dim lviTemp As New ListViewItem
        ' Scratch folder used for unpacking sessions in the export and edit tasks.
        Dim sTempAppData As String = USERAPPDATA & "\Temp"
        ' Folder from which the later panels read TPSession.xml; the report branch unpacks
        ' straight into it.
        Dim sCurSess As String = USERAPPDATA & "\Current Report"
        ' Decides which branch of the Select below runs after leaving step 1.
        Dim sOper As String = ""

        If bforward = True Then
            'if step 1 is visible then go to step two.
            If pnlStep1.Visible = True Then
                ' Clears the report tree left from an earlier pass, so step 3 never shows stale
                ' reports.
                If ReportTree.Nodes.Count > 0 Then
                    ReportTree.Nodes.Clear()
                End If
                'go to step 2
                pnlStep1.Visible = False
                pnlStep2.Visible = True
                ' Makes step 2 start on the normal session list. Step 2 reads SessionView rather
                ' than BackupView whenever this option is checked.
                optSessions.Checked = True
                'change information regarding refresh key, and change the refresh key.
                TabData.SelectedTab = tabQuestions
                btnBack.Enabled = True
                Me.lblRefresh.Text = CType(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), String)
                ' Runs before the selection below, so row 0 is the first row SessionView holds
                ' after this call.
                Call FillSessions(False)
                Me.SessionView.Focus()
                If Me.SessionView.Items.Count > 0 Then
                    Me.SessionView.Items.Item(0).Selected = True
                End If
                ' Resets to single selection and hides every action button. The option checks
                ' further down then turn back on only what the chosen task needs, so nothing from
                ' an earlier option lingers after going back.
                Me.SessionView.MultiSelect = False
                Me.BackupView.MultiSelect = False
                Me.BtnExtractPPP.Visible = False
                Me.BtnExtractSessionXML.Visible = False
                Me.BtnExportSessionData.Visible = False
                Me.BtnMerge.Visible = False
                Me.BtnExtractPartList.Visible = False
                Me.ChkIncludePPT.Visible = False

                ' m_sCurSession is routed one of two ways. For example, if it is
                ' "D:\Sessions\Week1" and that file exists, sOper becomes "File". If it equals the
                ' localized current-session text, the first case runs. Any other value matches
                ' neither case, and only the row 0 selection made above stays.
                sOper = m_sCurSession
                If File.Exists(m_sCurSession) = True Then
                    sOper = "File"
                End If

                Select Case sOper
                    Case LanguageInitialization.DISPLAYTEXT("CurSess").ToString
                        If m_sCurSession <> "" Then
                            If m_sCurSession = LanguageInitialization.DISPLAYTEXT("CurSess") Then
                                ' The current-session row is offered only for report generation,
                                ' export, part list, XML extraction and merge; every other option
                                ' jumps past it.
                                If optGenerateReports.Checked = False Then
                                    If optExport.Checked = True Then
                                        'continue below
                                    ElseIf optExtractPartList.Checked = True Then
                                        'continue below
                                    ElseIf optExtractXML.Checked = True Then
                                        'continue below
                                    ElseIf optMerge.Checked = True Then
                                        'continue below
                                    Else
                                        GoTo SkipCur
                                    End If
                                End If
                                ' Puts the row at the top with image index 10. The "Current
                                ' Session" tag is how step 2 tells this row apart from real
                                ' session files, whatever its displayed text. Because MultiSelect
                                ' is off at this point, selecting it replaces the row 0 selection.
                                lviTemp = CType(Me.SessionView.Items.Insert(0, CType(LanguageInitialization.DISPLAYTEXT("ChgStepCurSess"), String), 10), ListViewItem)
                                lviTemp.Tag = "Current Session"
                                ' The Visual Basic named format "short date" shows today's date in
                                ' the system's short date pattern.
                                lviTemp.SubItems.Add(Convert.ToString(Format(Today, "short date")))
                                lviTemp.ForeColor = Color.Red
                                lviTemp.Selected = True
                            End If
                        End If
' GoTo target that ends the current-session case without adding the row.
SkipCur:
                    Case "File"
                        ' BeginUpdate and EndUpdate bracket the scan so the list is not repainted
                        ' while rows are compared.
                        SessionView.BeginUpdate()
                        For i = 0 To SessionView.Items.Count - 1
                            ' Rows hold bare file names, so the path is cut after its last
                            ' backslash or slash. For example, "D:\Sessions\Week1" becomes "Week1".
                            ' With neither, LastIndexOfAny gives -1 and the whole string is kept.
                            If SessionView.Items.Item(i).Text = (m_sCurSession.Substring(m_sCurSession.LastIndexOfAny("\/") + 1)) Then
                                SessionView.Items.Item(i).Selected = True
                                Exit For
                            End If
                        Next
                        SessionView.EndUpdate()
                End Select
                ' Merge works on several sessions at once and finishes on this step, so Next is
                ' disabled and Finish is shown.
                If optMerge.Checked = True Then
                    SessionView.MultiSelect = True
                    BackupView.MultiSelect = True
                    BtnMerge.Visible = True
                    ChkIncludePPT.Checked = False
                    ChkIncludePPT.Visible = True
                    btnNext.Enabled = False
                    btnFinish.Visible = True
                End If

                ' Like the XML and part list options below, PPT extraction ends on step 2 with its
                ' own button, so Next is turned off.
                If optExtractPPT.Checked = True Then
                    btnNext.Enabled = False
                    btnFinish.Visible = True
                    BtnExtractPPP.Visible = True
                End If

                ' Sending mail also allows several sessions, but it keeps Next because a mail
                ' panel follows.
                If optSendMail.Checked = True Then
                    SessionView.MultiSelect = True
                    BackupView.MultiSelect = True
                End If

                If optExtractXML.Checked = True Then
                    btnNext.Enabled = False
                    btnFinish.Visible = True
                    BtnExtractSessionXML.Visible = True
                End If

                If optExtractPartList.Checked = True Then
                    btnNext.Enabled = False
                    btnFinish.Visible = True
                    BtnExtractPartList.Visible = True
                End If
                ' Forces a repaint so the new panel and button states show at once, then stops
                ' before the panel checks at the end.
                Me.Refresh()
                Exit Sub
            ElseIf pnlStep2.Visible = True Then
                'go to step 3 which is the ReportTree or the list of reports.
                If optSessions.Checked Then
                    ' The list the user worked in is chosen by the session/backup option, and
                    ' every later selection check reads lvTemp.
                    lvTemp = SessionView
                Else
                    lvTemp = BackupView
                End If
                ' The task is chosen by comparing the step label with the localized option
                ' captions. A label that matches none does nothing here.
                Select Case Me.lblStepChoice.Text
                    Case LanguageInitialization.DISPLAYTEXT("optGenerateReports").ToString
                        If lvTemp.SelectedItems.Count = 0 Then
                            MessageBox.Show(CType(LanguageInitialization.DISPLAYTEXT("ChgStepSelSess"), String), CType(LanguageInitialization.DISPLAYTEXT("TP-Reps"), String), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        'a session here is extracted and put into its new place. 
                        'this copies the readers version of the current session to the ReportsDataFile.
                        If lvTemp.SelectedItems.Item(0).Tag = "Current Session" Then
                            'if the current session, as a whole, is chosen to be worked with.
                            m_sSessionName = CType(LanguageInitialization.DISPLAYTEXT("CurSess"), String)
                            If File.Exists(sCurSess & "\TPSession.xml") Then
                                File.Delete(sCurSess & "\TPSession.xml")
                            End If
                            File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", sCurSess & "\TPSession.xml")
                        Else
                            'if a session is chosen to be worked with. (either backup or normal session group)
                            If lvTemp.SelectedItems.Count = 0 Then
                                MessageBox.Show(CType(LanguageInitialization.DISPLAYTEXT("ChgStepSelSess"), String), CType(LanguageInitialization.DISPLAYTEXT("TP-Reps"), String), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            Else
                                ' The Current Report folder is emptied before unzipping, so files
                                ' from an earlier session cannot mix with this one. m_bOnHold is
                                ' set to True here and set back to False only on the missing-file
                                ' exits.
                                m_sSessionName = lvTemp.SelectedItems.Item(0).Text
                                m_bOnHold = True
                                DeleteFiles(sCurSess)
                                If optSessions.Checked = True Then
                                    If Not File.Exists(m_sMyDocs & "\Sessions\" & m_sSessionName) Then
                                        MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                        m_bOnHold = False
                                        Exit Sub
                                    Else
                                        ' Unzips the archive straight into the Current Report
                                        ' folder.
                                        UnZipFile(m_sMyDocs & "\Sessions\" & lvTemp.SelectedItems.Item(0).Text, sCurSess)
                                    End If
                                Else
                                    If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & m_sSessionName) Then
                                        MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                        m_bOnHold = False
                                        Exit Sub
                                    Else
                                        UnZipFile(m_sMyDocs & "\Sessions\Backup\" & lvTemp.SelectedItems.Item(0).Text, sCurSess)
                                    End If
                                End If
                                ' Converts the unpacked files in place when the check says the
                                ' archive needs it, before any file is read.
                                If tpzNeedsConverted(sCurSess) = True Then
                                    tpzConvert(sCurSess)
                                End If
                            End If
                        End If
                        'if there is no file then display a message and break out of the OK code snippet.
                        If Not File.Exists(sCurSess & "\TPSession.xml") Then
                            MessageBox.Show(LanguageInitialization.DISPLAYTEXT("ChgStepNoData"), LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                            Exit Sub
                        End If
                        ' Report generation is the last step, so Next is disabled and Finish is
                        ' shown. When bFromXL is set, Back stays usable here.
                        FillReportTree()
                        pnlStep2.Visible = False
                        pnlGenReports.Visible = True
                        pbReportSample.Image = pbReportSample.InitialImage
                        BtnGenReport.Visible = True
                        btnNext.Enabled = False
                        btnFinish.Visible = True
                        If bFromXL Then btnBack.Enabled = True
                    Case LanguageInitialization.DISPLAYTEXT("optExport").ToString
                        'if the user chose the export data option then...
                        txtExample.Clear()
                        txtExport.Clear()
                        ' Saves the current data tab so it can be restored when the export wizard
                        ' moves on or back.
                        TabHold = TabData.SelectedTab
                        ' Lets pending window messages, such as repaints of the cleared boxes, run
                        ' before the unpacking below.
                        System.Windows.Forms.Application.DoEvents()
                        ChkUseSchemes.Checked = False

                        If pnlStep2.Visible Then
                            If lvTemp.SelectedItems.Count = 0 Then
                                MessageBox.Show(CType(LanguageInitialization.DISPLAYTEXT("ChgStepSelSess"), String), CType(LanguageInitialization.DISPLAYTEXT("TP-Reps"), String), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            ' Same current-session handling as the report branch.
                            If lvTemp.SelectedItems.Item(0).Tag = "Current Session" Then
                                'if the current session, as a whole, is chosen to be worked with.
                                m_sSessionName = CType(LanguageInitialization.DISPLAYTEXT("CurSess"), String)
                                If File.Exists(sCurSess & "\TPSession.xml") Then
                                    File.Delete(sCurSess & "\TPSession.xml")
                                End If
                                File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", sCurSess & "\TPSession.xml")
                            Else
                                If lvTemp.SelectedItems.Count = 0 Then
                                    MessageBox.Show(CType(LanguageInitialization.DISPLAYTEXT("ChgStepSelSess"), String), CType(LanguageInitialization.DISPLAYTEXT("TP-Reps"), String), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                Else
                                    m_sSessionName = lvTemp.SelectedItems.Item(0).Text
                                    ' Export unpacks into the Temp folder and copies only
                                    ' TPSession.xml into Current Report, so the Current Report
                                    ' folder is not emptied here.
                                    DeleteFiles(sTempAppData)
                                    If optSessions.Checked = True Then
                                        'if the session is in the normal sessions folder then unzip.
                                        If Not File.Exists(m_sMyDocs & "\Sessions\" & m_sSessionName) Then
                                            MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                            m_bOnHold = False
                                            Exit Sub
                                        Else
                                            UnZipFile(m_sMyDocs & "\Sessions\" & lvTemp.SelectedItems.Item(0).Text, sTempAppData)
                                        End If
                                    Else
                                        'the session is in the backup folder then unzip from there.
                                        If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & m_sSessionName) Then
                                            MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                            m_bOnHold = False
                                            Exit Sub
                                        Else
                                            UnZipFile(m_sMyDocs & "\Sessions\Backup\" & lvTemp.SelectedItems.Item(0).Text, sTempAppData)
                                        End If
                                    End If

                                    If tpzNeedsConverted(sTempAppData) = True Then
                                        'if the selected session zip file is password protected then convert it accordingly.
                                        tpzConvert(sTempAppData)
                                    End If
                                    ' The old TPSession.xml is removed first so the File.Copy
                                    ' below does not fail on an existing target. If the archive
                                    ' held no TPSession.xml, the wizard stops with the no-data
                                    ' message and nothing new is copied.
                                    If File.Exists(sCurSess & "\TPSession.xml") Then
                                        File.Delete(sCurSess & "\TPSession.xml")
                                    End If
                                    If File.Exists(sTempAppData & "\TPSession.xml") Then
                                        File.Copy(sTempAppData & "\TPSession.xml", sCurSess & "\TPSession.xml")
                                    Else
                                        MessageBox.Show(LanguageInitialization.DISPLAYTEXT("ChgStepNoData"), LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' Builds the four export groups in a fixed order: questions and
                            ' answers, participant info, responses, scores. Each row is then
                            ' checked to match the flags set to True below.
                            QnAView.Items.Clear()
                            QnAView.Items.Add(LanguageInitialization.DISPLAYTEXT("ChgStepQnA"))
                            QnAView.Items.Add(LanguageInitialization.DISPLAYTEXT("ChgStepPartInfo"))
                            QnAView.Items.Add(LanguageInitialization.DISPLAYTEXT("Resps"))
                            QnAView.Items.Add(LanguageInitialization.DISPLAYTEXT("ChgStepScores"))

                            'for now, all Q and a will be checked by default as well as participant info.
                            m_tGoups.ParInfo = True
                            m_tGoups.QnAInfo = True
                            m_tGoups.ResInfo = True
                            m_tGoups.Scores = True
                            For i = 0 To QnAView.Items.Count - 1
                                QnAView.Items.Item(i).Checked = True
                            Next
                            pnlExportStep1.Visible = True
                            pnlGenReports.Visible = False
                            pnlStep2.Visible = False
                            ' Stops here so the panel checks at the end do not advance past export
                            ' step 1 in the same click.
                            Exit Sub
                        End If
                        'if the question and answer step is being viewed then go to step three.
                        If pnlExportStep1.Visible = True Then
                            pnlExportStep1.Visible = False
                            pnlExportStep2.Visible = True

                            ChangeScoreValues()
                            Exit Sub
                        ElseIf pnlExportStep2.Visible Then
                            pnlExportStep2.Visible = False
                            pnlExportStep3.Visible = True
                            Exit Sub
                        End If
                    Case LanguageInitialization.DISPLAYTEXT("optSendMail").ToString
                        'Prepare the E-Mail form for sending messages.
                        'Check all Session files
                        EmailSessionView.Items.Clear()
                        If lvTemp.SelectedItems.Count = 0 Then
                            MsgBox(LanguageInitialization.DISPLAYTEXT("ChgStepSelSend"), MsgBoxStyle.OkOnly, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                            Exit Sub
                        End If
                        ' Only the first selected name is kept in m_sSessionName; all selected
                        ' names go to EmailSessionView.
                        m_sSessionName = lvTemp.SelectedItems.Item(0).Text
                        ' The folder is chosen from lvTemp's name, which matches the
                        ' session/backup option used to pick lvTemp. The loop stops at the first
                        ' missing file, keeping the names it had already added.
                        For i = 0 To lvTemp.SelectedItems.Count - 1
                            If lvTemp.Name = "SessionView" Then
                                If Not File.Exists(m_sMyDocs & "\Sessions\" & lvTemp.SelectedItems.Item(i).Text) Then
                                    MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                    m_bOnHold = False
                                    Exit Sub
                                End If
                            Else
                                If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & lvTemp.SelectedItems.Item(i).Text) Then
                                    MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                    m_bOnHold = False
                                    Exit Sub
                                End If
                            End If
                            EmailSessionView.Items.Add(lvTemp.SelectedItems.Item(i).Text)
                        Next
                        ' Sending is the final step, so Next is disabled and Finish is shown.
                        pnlStep2.Visible = False
                        pnlSendSessionFiles.Visible = True
                        btnNext.Enabled = False
                        btnFinish.Visible = True

                    Case LanguageInitialization.DISPLAYTEXT("optEditSession").ToString
                        If lvTemp.SelectedItems.Count = 0 Then
                            MsgBox(LanguageInitialization.DISPLAYTEXT("ChgStepSelEdit"), MsgBoxStyle.OkOnly, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                            Exit Sub
                        End If
                        m_sSessionName = lvTemp.SelectedItems.Item(0).Text
                        lblEditQuesInfo.Text = ""
                        lblEditAnsInfo.Text = ""
                        'create a new file called, Edit Session.
                        If Not Directory.Exists(sTempAppData & "\Edit Session") Then
                            Directory.CreateDirectory(sTempAppData & "\Edit Session")
                        End If
                        DeleteFiles(sTempAppData + "\Edit Session")
                        If optSessions.Checked = True Then
                            If Not File.Exists(m_sMyDocs & "\Sessions\" & lvTemp.SelectedItems.Item(0).Text) Then
                                MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                Exit Sub
                            Else
                                UnZipFile(m_sMyDocs & "\Sessions\" & lvTemp.SelectedItems.Item(0).Text, sTempAppData & "\Edit Session")
                            End If
                        Else
                            If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & lvTemp.SelectedItems.Item(0).Text) Then
                                MsgBox(LanguageInitialization.DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                                Exit Sub
                            Else
                                UnZipFile(m_sMyDocs & "\Sessions\Backup\" & lvTemp.SelectedItems.Item(0).Text, sTempAppData & "\Edit Session")
                            End If

                        End If
                        If tpzNeedsConverted(sTempAppData + "\Edit Session") = True Then
                            tpzConvert(sTempAppData + "\Edit Session")
                        End If
                        'copy the TPSession.xml to the current report folder.
                        If File.Exists(sCurSess & "\TPSession.xml") Then
                            File.Delete(sCurSess & "\TPSession.xml")
                        End If
                        If File.Exists(sTempAppData & "\Edit Session\TPSession.xml") Then
                            File.Copy(sTempAppData & "\Edit Session\TPSession.xml", sCurSess & "\TPSession.xml")
                        Else
                            MessageBox.Show(LanguageInitialization.DISPLAYTEXT("ChgStepNoData"), LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                            Exit Sub
                        End If
                        ' A fresh index list is created before filling. It is cleared again once
                        ' the panel is shown, so the list starts empty when editing begins.
                        ChkChangedIndex = New List(Of Integer)
                        'then use the current session location as the location of data.
                        FillEditSessionInfo(sCurSess)
                        pnlStep2.Visible = False
                        pnlEditSession.Visible = True
                        ChkChangedIndex.Clear()
                        'by selecting Row 0 the ListView_GotFocus event handler is automatically fired, so no code needs to be written.
                        Try
                            ' If EditQuesView has no rows, Items.Item(0) throws. The Catch then
                            ' puts step 2 back and reports no data, so an empty session never
                            ' opens the edit panel.
                            m_frmMain.EditQuesView.Focus()
                            m_frmMain.EditQuesView.Items.Item(0).Selected = True
                        Catch
                            pnlStep2.Visible = True
                            pnlEditSession.Visible = False
                            MessageBox.Show(LanguageInitialization.DISPLAYTEXT("ChgStepNoData"), LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                            Exit Sub
                        End Try
                        btnNext.Enabled = False
                        btnFinish.Visible = True
                End Select
            End If
            'if the form is viewing the report screen then go 
            If pnlGenReports.Visible = True Then
                Exit Sub
            ElseIf pnlExportStep1.Visible Then
                ' Restores the tab saved in TabHold when leaving export step 1.
                ChangeExportStep(2)
                TabData.SelectedTab = TabHold
            ElseIf pnlExportStep2.Visible Then
                ' Saves the current tab before moving from export step 2 to step 3.
                TabHold = TabData.SelectedTab
                ChangeExportStep(3)
            ElseIf pnlExportStep3.Visible Then
                ' The fourth export step is the last one, so Next is disabled and Finish is shown.
                ChangeExportStep(4)
                btnNext.Enabled = False
                btnFinish.Visible = True
            End If
        Else
            'if going backstep 1 is visible then we know the last visible panel was Step 2.
            btnNext.Enabled = True
            btnFinish.Visible = False
            ' From step 2 the wizard returns to the option page. Back is disabled because there is
            ' no earlier panel.
            If pnlStep2.Visible = True Then
                pnlStep1.Visible = True
                pnlStep2.Visible = False
                pnlSendSessionFiles.Visible = False
                pnlGenReports.Visible = False
                btnBack.Enabled = False
                Exit Sub
            ElseIf pnlStep1.Visible = False And pnlStep2.Visible = False Then
                pnlSendSessionFiles.Visible = False
                pnlGenReports.Visible = False
                'When this sub is called from pressing the back key this decides which panel should be visible
                Select Case lblStepChoice.Text
                    Case LanguageInitialization.DISPLAYTEXT("optGenerateReports").ToString
                        pnlGenReports.Visible = False
                    Case LanguageInitialization.DISPLAYTEXT("optExport").ToString
                        ' Export steps back one panel at a time. From export step 1 it returns to
                        ' the session list.
                        If pnlExportStep1.Visible Then
                            pnlExportStep1.Visible = False
                            pnlStep2.Visible = True
                            Exit Sub
                        ElseIf pnlExportStep2.Visible Then
                            TabHold = TabData.SelectedTab
                            pnlExportStep2.Visible = False
                            pnlExportStep1.Visible = True
                            Exit Sub
                        ElseIf pnlExportStep3.Visible Then
                            pnlExportStep3.Visible = False
                            pnlExportStep2.Visible = True
                            TabData.SelectedTab = TabHold
                            Exit Sub
                        ElseIf pnlExportStep4.Visible Then
                            pnlExportStep4.Visible = False
                            pnlExportStep3.Visible = True
                            Exit Sub
                        End If

                    ' Leaving the edit panel discards the changed-index list; a forward move to
                    ' editing creates a new one.
                    Case LanguageInitialization.DISPLAYTEXT("optEditSession").ToString
                        pnlEditSession.Visible = False
                        ChkChangedIndex = Nothing
                End Select
                ' Report, edit and mail panels, and an export panel state not matched above, all
                ' return to step 2. With bFromXL set, Back is left disabled there.
                pnlStep2.Visible = True
                If bFromXL Then
                    btnBack.Enabled = False
                End If
            End If
        End If
    End Sub
#End Region
End Class
