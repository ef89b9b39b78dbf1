' Drives a step-by-step form in which the Next and Back buttons move between stacked panels
' tracked by curStep. A session manager on the same form lists, imports and recycles .tpz files in
' a Sessions folder, or its Backup subfolder, under m_sMyDocs. Load and showWizard both reset the
' panels to the options panel and empty the TempSession folder before InitValues runs. showWizard
' then shows the form modally and calls WriteToXML only after it closes. LoadSession and
' DeleteSession both end by calling FillSessions, which rebuilds the active list view, while the
' m_bOnHold and m_bInDelete flags keep toolbar clicks from overlapping those operations.
' BreakdownData reads TPSession.xml from TempSession and appends a Student to pStuds for each
' matched participant with responses, counting them in StudCnt.
Imports System.Xml

Partial Public Class BBBBWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps back one panel: it shows the panel for curStep - 1, hides the current one, then
    ''' decrements curStep. Import and export follow different panel sequences after the login step,
    ''' chosen by rdImp and rdExp. For example, exporting at curStep 5 brings pnlSection forward,
    ''' hides pnlSessions and leaves curStep at 4.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click


        ' Restores the normal caption of Next on every backward move, whichever step it came from.
        btnNext.Text = DISPLAYTEXT("Next")

        ' The step before the login panel is the options panel in both modes, so Back is disabled
        ' once it returns there.
        If curStep = 2 Then
            btnBack.Enabled = False

            'opts(import & export) panel active(visible) now returning to login panel
            pnlOpts.Visible = True
            pnlOpts.Enabled = True
            pnlOpts.BringToFront()
            pnlLogin.Visible = False
            pnlLogin.Enabled = False
            pnlLogin.SendToBack()
        End If

        ' Import order is login (2), instructions (3), then pnlSectionImp (4).
        If rdImp.Checked = True Then
            If curStep = 3 Then
                'login panel active(visible) now returning to Instructions panel
                pnlLogin.Visible = True
                pnlLogin.Enabled = True
                pnlLogin.BringToFront()
                pnlInst.Visible = False
                pnlInst.Enabled = False
                pnlInst.SendToBack()
            ElseIf curStep = 4 Then
                pnlInst.Visible = True
                pnlInst.Enabled = True
                pnlInst.BringToFront()
                pnlSectionImp.Visible = False
                pnlSectionImp.Enabled = False
                pnlSectionImp.SendToBack()
            End If
        End If

        ' Export runs further: login (2), instructions (3), section (4), sessions (5), preview
        ' (6).
        If rdExp.Checked = True Then
            'returning to login
            If curStep = 3 Then
                'login panel active(visible) now returning to Instructions panel
                pnlLogin.Visible = True
                pnlLogin.Enabled = True
                pnlLogin.BringToFront()
                pnlInst.Visible = False
                pnlInst.Enabled = False
                pnlInst.SendToBack()
            ElseIf curStep = 4 Then
                'Instructions panel active(visible) now returning to select section panel
                pnlInst.Visible = True
                pnlInst.Enabled = True
                pnlInst.BringToFront()
                pnlSection.Visible = False
                pnlSection.Enabled = False
                pnlSection.SendToBack()
            ElseIf curStep = 5 Then
                pnlSection.Visible = True
                pnlSection.Enabled = True
                pnlSection.BringToFront()
                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                pnlSessions.SendToBack()
            ElseIf curStep = 6 Then
                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                pnlSessions.BringToFront()
                pnlPreview.Visible = False
                pnlPreview.Enabled = False
                pnlPreview.SendToBack()
            End If
        End If

        ' The decrement comes after the panel swap so the checks above compare against the step
        ' being left.
        curStep -= 1

    End Sub

    ''' <summary>
    ''' Runs when the form is first shown. It returns the wizard to the options panel with every
    ''' other panel hidden and clears leftovers from TempSession before InitValues.
    ''' </summary>
    Private Sub BBBBWiz_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' StudCnt is the next free slot in pStuds that BreakdownData fills, so zero starts a fresh
        ' student list.
        StudCnt = 0

        ' With single selection, the loop over SelectedItems in DeleteSession handles at most one
        ' session at a time.
        SessionView.MultiSelect = False
        BackupView.MultiSelect = False

        pnlOpts.Visible = True
        pnlOpts.Enabled = True
        pnlOpts.BringToFront()

        pnlLogin.Visible = False
        pnlLogin.Enabled = False
        pnlLogin.SendToBack()

        pnlInst.Visible = False
        pnlInst.Enabled = False
        pnlInst.SendToBack()

        pnlSection.Visible = False
        pnlSection.Enabled = False
        pnlSection.SendToBack()

        pnlSectionImp.Visible = False
        pnlSectionImp.Enabled = False
        pnlSectionImp.SendToBack()

        pnlSessions.Visible = False
        pnlSessions.Enabled = False
        pnlSessions.SendToBack()

        pnlPreview.Visible = False
        pnlPreview.Enabled = False
        pnlPreview.SendToBack()

        'create temp folder if it does not already exist
        'otherwise clear its contents (only applible if program has terminated incorrectly
        If Not IO.Directory.Exists(TempSession) Then
            IO.Directory.CreateDirectory(TempSession)
        Else
            ' GetFiles returns only top-level files, so subfolders inside TempSession are left in
            ' place.
            Dim files As String() = IO.Directory.GetFiles(TempSession)
            For i As Integer = 0 To files.Length - 1
                IO.File.Delete(files(i))
            Next
        End If

        InitValues()

    End Sub

    ''' <summary>
    ''' Public entry point. It repeats the Load reset so a reused form starts again at the options
    ''' panel, and it pre-fills the login when ShibbolethUser is set. It then blocks in ShowDialog
    ''' until the form closes and calls WriteToXML.
    ''' </summary>
    Public Sub showWizard()

        StudCnt = 0

        SessionView.MultiSelect = False
        BackupView.MultiSelect = False

        pnlOpts.Visible = True
        pnlOpts.Enabled = True
        pnlOpts.BringToFront()

        pnlLogin.Visible = False
        pnlLogin.Enabled = False
        pnlLogin.SendToBack()

        pnlInst.Visible = False
        pnlInst.Enabled = False
        pnlInst.SendToBack()

        pnlSection.Visible = False
        pnlSection.Enabled = False
        pnlSection.SendToBack()

        pnlSectionImp.Visible = False
        pnlSectionImp.Enabled = False
        pnlSectionImp.SendToBack()

        pnlSessions.Visible = False
        pnlSessions.Enabled = False
        pnlSessions.SendToBack()

        pnlPreview.Visible = False
        pnlPreview.Enabled = False
        pnlPreview.SendToBack()

        'create temp folder if it does not already exist
        'otherwise clear its contents (only applible if program has terminated incorrectly
        If Not IO.Directory.Exists(TempSession) Then
            IO.Directory.CreateDirectory(TempSession)
        Else
            Dim files As String() = IO.Directory.GetFiles(TempSession)
            For i As Integer = 0 To files.Length - 1
                IO.File.Delete(files(i))
            Next
        End If

        InitValues()

        ' A non-empty ShibbolethUser locks every login control. The user name also fills the
        ' password box, and server and SSL come from sShibServer and bSSL, so none of these can be
        ' edited.
        If ShibbolethUser.Length > 0 Then
            uname.Enabled = False
            uname.Text = ShibbolethUser
            pass.Enabled = False
            pass.Text = ShibbolethUser
            server.Enabled = False
            server.Text = sShibServer
            chkUseSSL.Enabled = False
            chkUseSSL.Checked = bSSL
        End If

        ' ShowDialog is modal, so WriteToXML below runs only after the wizard has been closed,
        ' whichever way it was closed.
        Me.ShowDialog()

        WriteToXML()

    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck; the Checked test makes only the newly chosen
    ''' option swap the views and refill.
    ''' </summary>
    Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged
        If optSessions.Checked Then
            SessionView.Visible = True
            BackupView.Visible = False
            FillSessions()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds one list view from the .tpz files in a folder. The target list follows
    ''' optSessions.Checked while the folder follows BackupView.Visible. The option handlers set
    ''' both before calling here, so the two agree.
    ''' </summary>
    Private Sub FillSessions()

        'Called whenever the sessions list needs to be filled...
        'directory is dependent on whether or not we are showing the backup sessions or the regular sessions

        Dim fileCnt As Integer
        Dim itmX As ListViewItem
        Dim itm As ListViewItem
        Dim sessList() As String
        Dim sDirectory As String

        Dim m_lwSessionView As ListView

        If optSessions.Checked Then
            m_lwSessionView = SessionView
        Else
            m_lwSessionView = BackupView
        End If

        'Clear listview
        m_lwSessionView.Items.Clear()
        ' With no custom comparer, rows stay in the order added, so a live-session row stays on
        ' top.
        m_lwSessionView.ListViewItemSorter = Nothing

        ' When curSess is True and the regular list is showing, a red live-session row goes first,
        ' ahead of the files.
        If curSess = True And BackupView.Visible = False Then 'if DraleZa is running add Live Connection as the 1st session
            itmX = m_lwSessionView.Items.Add(DISPLAYTEXT("WebCTExp-CurSess"))
            itmX.ForeColor = Color.Red

        End If

        ' m_tRepSessions.Total is reset to 0 on every refill.
        m_tRepSessions.Total = 0

        'Add backup if checked
        sDirectory = CStr(IIf(BackupView.Visible, m_sMyDocs & "\DraleZa\Sessions\Backup", m_sMyDocs & "\DraleZa\Sessions"))

        ' GetFiles sits outside the Try, so a missing Sessions or Backup folder throws out of
        ' FillSessions instead of being skipped.
        sessList = IO.Directory.GetFiles(sDirectory)

        For fileCnt = 0 To sessList.Length - 1
            Try
                ' The extension test is exact and case-sensitive: "quiz.tpz" is listed and
                ' "quiz.TPZ" is not. A path with no dot at all makes Substring(-1) throw, and the
                ' empty Catch then skips that file.
                If sessList(fileCnt).Substring(sessList(fileCnt).LastIndexOf(".")) = ".tpz" Then
                    ' Only the part after the last backslash or slash is shown, with the file's
                    ' creation time as a second column.
                    itmX = m_lwSessionView.Items.Add(CStr(sessList(fileCnt).Substring(sessList(fileCnt).LastIndexOfAny({"\"c, "/"c}) + 1)), 10)
                    itmX.SubItems.Add(Convert.ToString(IO.File.GetCreationTime(sessList(fileCnt))))
                End If
            Catch
            End Try

        Next fileCnt

        itm = Nothing

    End Sub

    ''' <summary>
    ''' Lets the user pick one or more .tpz files and copies each into the active folder through
    ''' CopySession. It then refreshes the list and selects the row matching the first chosen file's
    ''' name.
    ''' </summary>
    Private Sub LoadSession()

        Dim sessionPath As String = ""
        Dim sessionName As String = ""
        Dim fullPath As String = ""
        Dim fCnt, selCnt As Integer

        ' m_bOnHold stays True while the dialog is open, so ToolBar5 ignores the delete button
        ' until this returns. Every exit path clears it.
        m_bOnHold = True

        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor paint before the dialog opens.
        Application.DoEvents()

        OpenFileDialog1.Title = DISPLAYTEXT("WebCTExp-OpenSessDlgTitle")
        OpenFileDialog1.DefaultExt = ".tpz"
        OpenFileDialog1.Filter = "DraleZa " & DISPLAYTEXT("WebCTExp-OpenSessDlgFilter") & " (*.tpz) |*.tpz"
        OpenFileDialog1.FilterIndex = 0
        OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        ' Cancel has to undo the hold flag and cursor here, because the cleanup at the end is
        ' skipped.
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            m_bOnHold = False
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim Paths As String()

        Paths = OpenFileDialog1.FileNames

        ' UBound 0 means exactly one file was picked; more than one goes through the loop below.
        If UBound(Paths) = 0 Then
            sessionName = OpenFileDialog1.FileName
            fullPath = sessionName
            sessionName = sessionName.Substring(sessionName.LastIndexOfAny({"\"c, "/"c}) + 1)
            CopySession(Paths(0), sessionName)
            sessionPath = OpenFileDialog1.FileName
        Else
            ' fullPath keeps the first file, which is the one selected after the refresh.
            For fCnt = 0 To UBound(Paths)
                If fCnt = 0 Then
                    fullPath = Paths(fCnt)
                End If
                sessionName = Paths(fCnt)
                sessionName = sessionName.Substring(sessionName.LastIndexOfAny({"\"c, "/"c}) + 1)
                CopySession(Paths(fCnt), sessionName)
                If fCnt = 1 Then
                    sessionPath = Paths(fCnt)
                End If
            Next
        End If

        FillSessions()

        For fCnt = 0 To SessionView.Items.Count - 1
            ' Matching uses the bare file name: for a path ending in \quiz.tpz, the row whose text
            ' is quiz.tpz is selected and every other row is deselected.
            If SessionView.Items(fCnt).Text = fullPath.Substring(fullPath.LastIndexOfAny({"\"c, "/"c}) + 1) Then
                SessionView.Items(fCnt).Selected = True
                selCnt = fCnt
            Else
                SessionView.Items(fCnt).Selected = False
            End If
        Next fCnt

        Me.Cursor = Cursors.Default
        Application.DoEvents()

        m_bOnHold = False

    End Sub

    ''' <summary>
    ''' Copies SourcePath into the Sessions folder, or into Backup when BackupView is visible, under
    ''' SessionName. It never replaces an existing session: on a name clash it prepends the
    ''' localised copy-of text until the name is free.
    ''' </summary>
    Private Sub CopySession(ByVal SourcePath As String, ByVal SessionName As String)

        'Copy the session with the same name
        'if exists confirm dialog asking if it's ok to overwrite 

        Dim nName As String
        Dim over As Boolean
        Dim sDirectory As String = CStr(IIf(BackupView.Visible, m_sMyDocs & "\DraleZa\Sessions\Backup", m_sMyDocs & "\DraleZa\Sessions"))

        If IO.File.Exists(sDirectory & "\" & SessionName) Then
            over = True
            nName = DISPLAYTEXT("WebCTExp-CopyOf") & " " & SessionName
            ' Example: if quiz.tpz and "<prefix> quiz.tpz" both exist, the loop ends at "<prefix>
            ' <prefix> quiz.tpz". Each pass adds one more prefix.
            While IO.File.Exists(sDirectory & "\" & nName)
                nName = DISPLAYTEXT("WebCTExp-CopyOf") & " " & nName
            End While
            '      Copies a file and its contents to a new location.
            '      SOURCEPATH     The file to copy.
            '      DESTPATH       The name of the new file to create.
            '      OVERWRITE      True to allow an existing file to be overwritten.
            IO.File.Copy(SourcePath, sDirectory & "\" & nName, True)		' copyfile name
        Else
            ' When copying to a free name fails, the full exception text is shown and the copy is
            ' abandoned.
            Try
                '     Copies a file and its contents to a new location.
                '     SOURCEPATH     The file to copy.
                '     DESTPATH       The name of the new file to create.
                '     OVERWRITE      True to allow an existing file to be overwritten.
                IO.File.Copy(SourcePath, sDirectory & "\" & SessionName, True) 'copyfile name
            Catch e As Exception
                MessageBox.Show(e.ToString())
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Button 0 imports sessions. Button 1 deletes the selected one, but only while no import is on
    ''' hold.
    ''' </summary>
    Private Sub ToolBar5_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick

        Select Case ToolBar5.Buttons.IndexOf(e.Button)
            Case 0
                System.Threading.Thread.Sleep(200)
                LoadSession()
            Case 1
                If m_bOnHold Then
                    Exit Sub
                End If
                DeleteSession()
        End Select
    End Sub

    ''' <summary>
    ''' Recycles the selected session file from the folder matching the current option after a
    ''' Yes/No confirmation, then refreshes the list.
    ''' </summary>
    Public Sub DeleteSession()

        Dim fCnt As Integer

        Dim m_lwSessionView As ListView
        Dim sSessPath As String
        Dim sDirectory As String

        If optSessions.Checked Then
            m_lwSessionView = SessionView
            sDirectory = m_sMyDocs & "\DraleZa\Sessions"
        Else
            m_lwSessionView = BackupView
            sDirectory = m_sMyDocs & "\DraleZa\Sessions\Backup"
        End If

        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        'Verify that a lesson is currently selected...
        If m_lwSessionView.SelectedItems.Count = 0 Then
            MsgBox(DISPLAYTEXT("WebCTExp-MsgNoSelForDel"))
            Exit Sub
        End If

        If m_lwSessionView.SelectedItems Is Nothing = False Then
            ' m_bInDelete guards against re-entry, since the DoEvents calls here can let a second
            ' delete request run while one is in progress. That second request only beeps.
            If m_bInDelete Then
                Beep()
                Exit Sub
            End If

            If MsgBox(DISPLAYTEXT("WebCTExp-MsgAreYouSureDel"), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            m_bInDelete = True

            ' Each item's text is a bare file name joined to sDirectory; a row with no matching
            ' file on disk is skipped.
            For fCnt = 0 To m_lwSessionView.SelectedItems.Count - 1
                sSessPath = m_lwSessionView.SelectedItems(fCnt).Text

                If IO.File.Exists(sDirectory & "\" & sSessPath) Then
                    Recycle(sDirectory & "\" & sSessPath)

                End If

            Next fCnt

            Application.DoEvents()
            FillSessions()

            m_bInDelete = False

        End If

    End Sub

    ''' <summary>
    ''' Sends sPath to the Recycle Bin through the shell's SHFileOperation. It returns -1 after a
    ''' message if the file is missing, otherwise 0, including when the delete failed and its error
    ''' was shown.
    ''' </summary>
    Function Recycle(ByRef sPath As String) As Integer
        Dim FileOp As SHFILEOPSTRUCT

        Const FO_DELETE As Integer = &H3
        Const FOF_ALLOWUNDO As Integer = &H40
        Const FOF_NOCONFIRMATION As Integer = &H10

        ' Delete a File
        If IO.File.Exists(sPath) = False Then
            MsgBox(DISPLAYTEXT("WebCTExp-MsgCouldNotFind") & " " & sPath & "." & vbCrLf & DISPLAYTEXT("WebCTExp-MsgPleaseVerifyPath"))
            Return -1
        End If
        With FileOp
            .wFunc = FO_DELETE
            ' pFrom is a list of paths ended by an extra null. The added vbNullChar plus the
            ' marshalled string's own terminator give that double null. pTo is unused for deletes.
            .pFrom = sPath & vbNullChar
            .pTo = vbNullChar
            ' FOF_ALLOWUNDO sends the file to the Recycle Bin instead of erasing it, and
            ' FOF_NOCONFIRMATION skips the shell prompt, since DeleteSession has already asked.
            .fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION
            .lpszProgressTitle = DISPLAYTEXT("WebCTExp-Sending") & " " & sPath & " " & DISPLAYTEXT("WebCTExp-MsgRecycleBin")
        End With
        Try
            SHFileOperation(FileOp)
        Catch ex As DllNotFoundException
            ' If the shell library cannot be loaded, the Visual Basic FileSystem helper performs
            ' the same recycle and shows only error dialogs.
            FileIO.FileSystem.DeleteFile(sPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Backup counterpart of optSessions_CheckedChanged, wired to Click; it shows BackupView and
    ''' refills from the Backup folder.
    ''' </summary>
    Private Sub optBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackup.Click
        If optBackup.Checked Then
            BackupView.Visible = True
            SessionView.Visible = False
            FillSessions()
        End If
    End Sub

    ''' <summary>
    ''' The grade column and maximum fields can be edited only while chkAddGrade is checked.
    ''' </summary>
    Private Sub chkAddGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddGrade.CheckedChanged
        lblCol.Enabled = chkAddGrade.Checked
        txtCol.Enabled = chkAddGrade.Checked
        lblMax.Enabled = chkAddGrade.Checked
        txtMax.Enabled = chkAddGrade.Checked
    End Sub


    ''' <summary>
    ''' Turns the temporary session XML into student records. Participants are grouped by location,
    ''' and each location is matched to the report with the same Location. Each participant whose
    ''' UnitID points at a non-empty response entry is then appended to pStuds with name, IDs and
    ''' score.
    ''' </summary>
    Public Sub BreakdownData()

        Dim rCnt, cnt2, Cnt1 As Integer
        Dim repInfo() As ReportInfo
        Dim resplist() As String
        Dim sResps() As String
        Dim FntID As Integer
        Dim resp As String
        Dim xRoot, xSess, xPart, xResp As XmlElement

        ' Without the temp session file, the Else branch shows a warning and re-enables Back and
        ' Next so the user can move on or retry.
        If IO.File.Exists(TempSession & "\" & "TPSession.xml") Then
            Dim x As XmlDocument

            x = New XmlDocument
            Cursor.Current = Cursors.WaitCursor

            Try
                ' A load failure is shown and x is set to Nothing; that skips all processing but
                ' still runs the cleanup below.
                x.Load(TempSession & "\" & "TPSession.xml")
            Catch excp As Exception
                MessageBox.Show(excp.ToString())
                x = Nothing
            End Try
            PBar.Value = PBar.Value + 1
            If Not x Is Nothing Then
                Dim partList As ParticipantList
                ' FillPartInfo fills partList from the document; when it reports no participants,
                ' nothing is added to pStuds.
                FillPartInfo(partList, x)
                If partList.HasParticipants Then
                    PBar.Value = PBar.Value + 1
                    FillReportInfo(repInfo, x, True)
                    PBar.Value = PBar.Value + 1

                    ' resplist holds each report's Location in repInfo order, so an index found in
                    ' it is also an index into repInfo.
                    If Not repInfo Is Nothing Then
                        ReDim resplist(UBound(repInfo))
                        For rCnt = 0 To UBound(repInfo)
                            resplist(rCnt) = repInfo(rCnt).Location
                        Next
                    End If

                    For cnt2 = 0 To UBound(partList.Location)
                        ' The maximum is locations times this location's participant count plus
                        ' one. For example, 2 locations with 5 participants each gives 11.
                        PBar.Maximum = partList.Location.Length * partList.Location(cnt2).Participant.Length + 1
                        PBar.Value = 0
                        For Cnt1 = 0 To UBound(partList.Location(cnt2).Participant)
                            Application.DoEvents()
                            If resplist Is Nothing Then
                                FntID = -1
                            Else
                                ' FntID is this location's position in resplist, or -1 when no
                                ' report covers it. In that case its participants only advance the
                                ' progress bar.
                                FntID = Array.IndexOf(resplist, partList.LocIndex(cnt2))
                            End If
                            If FntID <> -1 Then
                                ' UnitID is read as a number that must be above 0 and no greater
                                ' than the last index of PartResps. For example, UnitID "3" needs
                                ' PartResps to reach index 3.
                                If CDbl(partList.Location(cnt2).Participant(Cnt1).UnitID) > 0 And repInfo(FntID).HasResponses Then
                                    If CDbl(partList.Location(cnt2).Participant(Cnt1).UnitID) <= UBound(repInfo(FntID).PartResps) Then
                                        Dim bRespCopied As Boolean
                                        ' Only participants whose response string is non-empty
                                        ' become students.
                                        If repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses <> "" Then
                                            bRespCopied = True

                                            ' Order matters: plain semicolons become tabs first,
                                            ' and only then is DEL1 turned back into ";". So "A;B"
                                            ' splits into A and B, while a DEL1 inside an answer
                                            ' stays a literal ";" within one field.
                                            repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses = Replace(repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses, ";", vbTab)
                                            repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses = Replace(repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses, DEL1, ";")
                                            repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses = Replace(repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses, DEL2, ",")
                                            repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses = Replace(repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses, DEL3, "/")

                                            sResps = Split(repInfo(FntID).PartResps(CInt(partList.Location(cnt2).Participant(Cnt1).UnitID)).Responses, vbTab)
                                            resp = ""
                                            ' resp becomes " First Last" from whichever name
                                            ' columns exist and are non-empty. If only spaces
                                            ' remain, it falls back to the participant label
                                            ' followed by the UnitID.
                                            If partList.HeaderNameHash.Contains("First Name") Then
                                                If Not partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("First Name"))) Is Nothing _
                                                    AndAlso partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("First Name"))) <> "" Then
                                                    resp = resp & " " & partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("First Name")))
                                                End If
                                            End If
                                            If partList.HeaderNameHash.Contains("Last Name") Then
                                                If Not partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("Last Name"))) Is Nothing _
                                                    AndAlso partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("Last Name"))) <> "" Then
                                                    resp = resp & " " & partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("Last Name")))
                                                End If
                                            End If
                                            If Replace(resp, " ", "") = "" Then resp = DISPLAYTEXT("WebCTExp-Participant") & " " & partList.Location(cnt2).Participant(Cnt1).UnitID


                                            ' ReDim Preserve grows pStuds by one slot and keeps
                                            ' earlier students. StudCnt is the new slot's index
                                            ' and, after the increment below, the total count.
                                            ReDim Preserve pStuds(StudCnt)
                                            pStuds(StudCnt) = New Student
                                            pStuds(StudCnt).fName = partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("First Name")))
                                            pStuds(StudCnt).lName = partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("Last Name")))
                                            pStuds(StudCnt).BBUID = partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("Blackboard User ID")))
                                            pStuds(StudCnt).KPID = partList.Location(cnt2).Participant(Cnt1).Pfields(CInt(partList.HeaderNameHash.Item("Device ID")))


                                            ' PTotal is read from the slot given by UnitIDIndex;
                                            ' any failure, such as an out-of-range index, leaves
                                            ' the score as "-".
                                            Try
                                                pStuds(StudCnt).Score = repInfo(FntID).PartResps(partList.Location(cnt2).UnitIDIndex(Cnt1)).PTotal

                                                ' A total of "0" is kept only if something was
                                                ' answered. Responses made only of dashes, tabs and
                                                ' spaces, such as "-" tab "-", turn the score into
                                                ' "-".
                                                If pStuds(StudCnt).Score = "0" Then
                                                    Dim strTemp As String

                                                    strTemp = repInfo(FntID).PartResps(partList.Location(cnt2).UnitIDIndex(Cnt1)).Responses
                                                    strTemp = strTemp.Replace("-", "")
                                                    strTemp = strTemp.Replace(vbTab, "")
                                                    strTemp = strTemp.Replace(" ", "")

                                                    If strTemp = "" Then
                                                        pStuds(StudCnt).Score = "-"
                                                    End If

                                                End If

                                            Catch excp As Exception
                                                pStuds(StudCnt).Score = "-"
                                            End Try

                                            StudCnt += 1

                                        End If
                                    End If
                                End If
                            End If

                            ' Advances once per participant, matched or not.
                            PBar.Value = PBar.Value + 1

                        Next Cnt1
                    Next cnt2


                End If
            End If
            xPart = Nothing
            xResp = Nothing
            xRoot = Nothing
            xSess = Nothing
            x = Nothing

            ' Dropping the references and forcing a collection releases the XML document before
            ' the cursor is restored.
            System.GC.Collect()

            Cursor.Current = Cursors.Default
        Else
            lblWarning3.Text = DISPLAYTEXT("WebCTExp-ErrRetrievingSess")
            lblWarning3.Visible = True
            btnBack.Enabled = True
            btnNext.Enabled = True
            Exit Sub
        End If

    End Sub


End Class
