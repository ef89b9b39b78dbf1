' Runs a multi-step wizard that either imports section rosters from a learning-management server's
' web services or exports scores from a saved session back to that server as a gradebook column
' and per-student mail. One Next handler reads the form-level step counter curStep and the
' import/export radio buttons, does the work for the current page, hides that panel, shows the
' next one and then adds one to curStep. Earlier steps store the connection settings, the login
' session, the learning-context list lcs and the parallel arrays GIDs and sections in form fields,
' and later steps read them, so the pages must be passed in order. Error paths show a localized
' warning and return without advancing the step.
Imports System.Xml
Imports System.Globalization
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class WebCTExp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both buttons are disabled while a step's work runs, and the error paths turn them back on
    ''' before returning. Step 1 only swaps the options panel for the login panel. Because curStep
    ''' is still 1, no branch below matches, and control falls through to the shared tail, which
    ''' increments the step.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' MAVs collects one grade value per scored student in export step 6 and is sent in a
        ' single call. lc holds the learning context chosen in step 3 and is then reused as a
        ' scratch variable while sections are listed.
        Dim MAVs() As MemberAttrValueVO = Nothing
        Dim lc As LearningCtxtVO = Nothing
        btnNext.Enabled = False
        btnBack.Enabled = False
        If curStep = 1 Then
            pnlOpts.Visible = False
            pnlOpts.Enabled = False
            pnlOpts.SendToBack()
            pnlLogin.Visible = True
            pnlLogin.Enabled = True
            pnlLogin.BringToFront()
        End If
        ' On the import path, step 2 connects and lists institutions. Step 3 logs in and lists
        ' sections as checked items. Step 4 downloads each checked section's roster and builds the
        ' plists table.
        If rdImp.Checked = True Then
            If curStep = 2 Then
                Dim b As Integer
                lblWarning.Visible = False
                Try
                    PBar.Maximum = 3
                    PBar.Value = 0
                    PBar.Visible = True
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' sSSL is inserted right after "http" in every service URL built here and in
                    ' later steps, so this checkbox chooses http or https for the whole run.
                    If chkUseSSL.Checked Then
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If
                    sHost = server.Text
                    If sHost.IndexOf("http://") > -1 OrElse sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If
                    sPort = port.Text
                    sUser = uname.Text
                    sPass = pass.Text
                    ' An empty password field is replaced by a fixed fallback string, which is
                    ' then used for the login in step 3.
                    If sPass = "" Then
                        sPass = "AlvaTra"
                    End If
                    PBar.Value = 1
                    ' The URL is built from the scheme, "://", the host, an optional ":" plus
                    ' port, and the service path. The port part is added only when the port box is
                    ' non-empty, so port 8080 inserts ":8080" and an empty box inserts nothing.
                    If Not sPort.Equals("") Then
                        ctxt = New ContextWebService("http" & sSSL & "://" & sHost & ":" & sPort & "/webct/axis/Context")
                    Else
                        ctxt = New ContextWebService("http" & sSSL & "://" & sHost & "/webct/axis/Context")
                    End If
                    ' The learning-context list is fetched before any login. lcs keeps it for step
                    ' 3, which indexes it with the list box's SelectedIndex, so lstBox items must
                    ' stay in lcs order.
                    lcs = ctxt.getLearningContextList
                    b = 0
                    PBar.Value = 2
                    lstBox.BeginUpdate()
                    lstBox.Items.Clear()
                    For b = 0 To lcs.Length - 1
                        lstBox.Items.Add(lcs(b).name)
                    Next
                    lstBox.EndUpdate()
                    PBar.Value = PBar.Maximum
                Catch ex As Exception
                    lblWarning.Text = Language.DISPLAYTEXT("WebCTExp-InvalidIPPort")
                    lblWarning.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End Try
                lblWarning.Visible = False
                btnBack.Enabled = True
                pnlLogin.Visible = False
                pnlLogin.Enabled = False
                pnlLogin.SendToBack()
                pnlInst.Visible = True
                pnlInst.Enabled = True
                pnlInst.BringToFront()
                PBar.Visible = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ElseIf curStep = 3 Then
                Dim d As Integer
                Dim selIndex As Integer
                lblWarning1.Visible = False
                Try
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    PBar.Maximum = 4
                    PBar.Value = 0
                    PBar.Visible = True

                    Dim lcID As Long
                    Try
                        ' When nothing is selected, SelectedIndex is -1, so lcs(-1) throws. This
                        ' inner catch then reports that an institution must be chosen, instead of
                        ' letting the outer catch report a login error.
                        selIndex = lstBox.SelectedIndex
                        lcID = lcs(selIndex).ifsID
                        lc = lcs(selIndex)
                    Catch ex As Exception
                        lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-MustSelInstitution")
                        lblWarning1.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try

                    ' GIDs(0) = 0 acts as the "nothing stored yet" marker that the section loop
                    ' tests before deciding whether to overwrite slot 0 or append a slot.
                    ReDim students(0)
                    ReDim GIDs(0)
                    GIDs(0) = 0
                    d = 0
                    Dim lc_Set(3) As SettingVO

                    PBar.Value = 1
                    ' The login uses the stored credentials and the glcID of the chosen
                    ' institution. The returned session is kept in a form field and passed to
                    ' every later service call, including the gradebook, calendar and mail
                    ' services in later steps.
                    session = ctxt.login(sUser, sPass, lc.glcID)

                    subject = session.subject

                    ' Each ID returned here is fetched one by one below, and only contexts
                    ' labelled exactly "Section" are kept.
                    IDs = ctxt.getLearningContextIDs(session)

                    PBar.Value = 3
                    lstSections.BeginUpdate()
                    lstSections.Items.Clear()
                    For d = 0 To IDs.Length - 1
                        lc = ctxt.getLearningContext(session, IDs(d))

                        ' GIDs and sections grow in step with the list, so list item k, GIDs(k)
                        ' and sections(k) all describe the same section. For example, matches with
                        ' IDs 11, 12 and 13 give {11}, then {11,12}, then {11,12,13}. The first
                        ' match redims to one slot, and each later match adds a slot with ReDim
                        ' Preserve.
                        If lc.label = "Section" Then
                            lstSections.Items.Add(lc.name, True)
                            If GIDs(0) <> 0 Then
                                ReDim Preserve GIDs(GIDs.Length)
                                ReDim Preserve sections(sections.Length)
                            Else
                                ReDim GIDs(0)
                                ReDim sections(0)
                            End If
                            GIDs(GIDs.Length - 1) = IDs(d)
                            sections(sections.Length - 1) = lc.name
                        End If
                    Next
                    lstSections.EndUpdate()
                Catch ex As Exception
                    lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-LoginError")
                    lblWarning1.Visible = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try
                PBar.Value = PBar.Maximum
                lblWarning1.Visible = False
                pnlInst.Visible = False
                pnlInst.Enabled = False
                pnlInst.SendToBack()
                ' The button is relabelled Finish because step 4 is the last import page and
                ' closes the form when it succeeds.
                btnNext.Text = Language.DISPLAYTEXT("Finish")
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                pnlSectionImp.Visible = True
                pnlSectionImp.Enabled = True
                pnlSectionImp.BringToFront()
                PBar.Visible = False
            ElseIf curStep = 4 Then
                Dim gms As GradeBookWebService
                Dim cws As CalendarWebService
                Dim r, s, t, sc As Integer
                Dim sIDs() As Long
                Dim membs() As SubjectVO
                Dim evts() As CalendarEntryVO
                lblWarning5.Visible = False
                PBar.Visible = True
                ' The progress bar counts checked sections, and sc advances by one as each
                ' section's roster is finished.
                PBar.Maximum = lstSections.CheckedIndices.Count
                ' These four instants define the marker calendar entry searched for below: it
                ' starts at 1:00 or 2:00 and ends at 2:00 or 3:00 on this date. Start and end are
                ' tested separately, so any pairing matches, including start 1:00 with end 3:00.
                Dim starts As New Date(1985, 5, 25, 1, 0, 0, 0)
                Dim st6 As New Date(1985, 5, 25, 2, 0, 0, 0)
                Dim ends As New Date(1985, 5, 25, 2, 0, 0, 0)
                Dim end6 As New Date(1985, 5, 25, 3, 0, 0, 0)
                sc = 0
                ' The gradebook and calendar proxies are built with the same scheme, host and
                ' optional-port rule as the Context service in step 2.
                Try
                    If sPort <> "" Then
                        gms = New GradeBookWebService("http" & sSSL & "://" & sHost & ":" & sPort & "/webct/axis/GradeBook")
                        cws = New CalendarWebService("http" & sSSL & "://" & sHost & ":" & sPort & "/webct/axis/Calendar")
                    Else
                        gms = New GradeBookWebService("http" & sSSL & "://" & sHost & "/webct/axis/GradeBook")
                        cws = New CalendarWebService("http" & sSSL & "://" & sHost & "/webct/axis/Calendar")
                    End If
                Catch ex As Exception
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-ConnectFailed")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End Try
                If lstSections.CheckedIndices.Count < 1 Then
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-MustCheckSectionImp")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If
                Try
                    ' plists has one row per checked section. Column 0 holds the section name and
                    ' column 1 holds that section's Student array. For example, checking sections
                    ' 0 and 2 of three gives a 2x2 table with rows for sections(0) and
                    ' sections(2).
                    ReDim plists(lstSections.CheckedIndices.Count - 1, 1)
                    ' Every section index is walked and only checked ones are processed. Because
                    ' GIDs and sections are aligned with the list items, r picks the right ID and
                    ' name.
                    For r = 0 To GIDs.Length - 1 Step 1
                        If lstSections.CheckedIndices.Contains(r) Then
                            ' The student IDs of the section are passed straight to
                            ' getMemberDescriptions, which yields one SubjectVO per member for the
                            ' Student records built below.
                            sIDs = gms.getSectionStudentIDs(session, GIDs(r))

                            membs = gms.getMemberDescriptions(session, sIDs)

                            'Get the students' information from WebCT
                            ReDim students(-1)
                            ' students is reset to an empty array for each section and grows one
                            ' slot per member. Each plists row therefore receives its own array
                            ' rather than a shared one.
                            For s = 0 To membs.Length - 1 Step 1
                                ReDim Preserve students(s)
                                'Create a new student with their info
                                students(s) = New Student(membs(s).lastName, membs(s).firstName, CStr(membs(s).personID), membs(s).webctID, "")
                                ' Calendar entries are looked up per member by personID. A member
                                ' with no matching entry keeps whatever KPID the Student
                                ' constructor gave it.
                                evts = cws.getEntriesForUser(session, membs(s).personID)
                                'Now use that information to find their unique DraleZa ID
                                If Not evts Is Nothing Then
                                    For t = 0 To evts.Length - 1 Step 1
                                        ' The first calendar entry whose summary starts with
                                        ' "DraleZa06", or whose start and end match the fixed
                                        ' times above, supplies the device ID from its detail.
                                        ' Later entries are not checked.
                                        If evts(t).summary.StartsWith("DraleZa06") Then
                                            students(s).KPID = evts(t).detail
                                            Exit For
                                        End If
                                        ' Date equality compares exact ticks, so an entry must
                                        ' start and end precisely on the fixed instants to match.
                                        If evts(t).startDateTime = starts OrElse evts(t).startDateTime = st6 Then
                                            If evts(t).endDateTime = ends OrElse evts(t).endDateTime = end6 Then
                                                students(s).KPID = evts(t).detail
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            Next

                            For t = 0 To students.Length - 1 Step 1
                            Next
                            ' sc, not r, indexes plists, so rows are packed with no gaps for
                            ' unchecked sections.
                            plists(sc, 0) = sections(r)
                            plists(sc, 1) = students
                            sc += 1
                            PBar.Value = sc
                        End If
                    Next
                Catch ex As Exception
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-ErrDownload")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End Try


                PBar.Value = PBar.Maximum
                Try
                    ' GenerateTPP receives the complete table only after every checked section has
                    ' downloaded. Its own failure is reported with a separate message.
                    GenerateTPP(plists)
                Catch ex As Exception
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-ErrCreatePList")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True

                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End Try
                PBar.Visible = False
                lblWarning5.Visible = False
                ' Me.Close returns to this handler, so the shared tail below still runs after
                ' Finish.
                Me.Close()
            End If
        End If
        ' On the export path, step 2 connects and step 3 logs in and lists sections in lstCourses.
        ' Step 4 requires exactly one course. Step 5 loads a session and previews it. Step 6
        ' uploads grades, sends mail, or both.
        If rdExp.Checked = True Then
            ' This step matches import step 2 and fills the same lcs and lstBox fields, so step 3
            ' works the same way on either path.
            If curStep = 2 Then
                Dim b As Integer
                lblWarning.Visible = False
                Try
                    PBar.Maximum = 3
                    PBar.Value = 0
                    PBar.Visible = True
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    If chkUseSSL.Checked Then
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If
                    sHost = server.Text
                    If sHost.IndexOf("http://") > -1 OrElse sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If
                    sPort = port.Text
                    sUser = uname.Text
                    sPass = pass.Text
                    If sPass = "" Then
                        sPass = "AlvaTra"
                    End If
                    PBar.Value = 1
                    If Not sPort.Equals("") Then
                        ctxt = New ContextWebService("http" & sSSL & "://" & sHost & ":" & sPort & "/webct/axis/Context")
                    Else
                        ctxt = New ContextWebService("http" & sSSL & "://" & sHost & "/webct/axis/Context")
                    End If
                    lcs = ctxt.getLearningContextList
                    b = 0
                    PBar.Value = 2
                    lstBox.BeginUpdate()
                    lstBox.Items.Clear()
                    For b = 0 To lcs.Length - 1
                        lstBox.Items.Add(lcs(b).name)
                    Next
                    lstBox.EndUpdate()
                    PBar.Value = PBar.Maximum
                Catch ex As Exception
                    lblWarning.Text = Language.DISPLAYTEXT("WebCTExp-InvalidIPPort")
                    lblWarning.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End Try
                lblWarning.Visible = False
                btnBack.Enabled = True
                pnlLogin.Visible = False
                pnlLogin.Enabled = False
                pnlLogin.SendToBack()
                pnlInst.Visible = True
                pnlInst.Enabled = True
                pnlInst.BringToFront()
                PBar.Visible = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ElseIf curStep = 3 Then
                Dim d As Integer
                Dim selIndex As Integer
                lblWarning1.Visible = False
                Try
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    PBar.Maximum = 4
                    PBar.Value = 0
                    PBar.Visible = True

                    Dim lcID As Long
                    Try
                        selIndex = lstBox.SelectedIndex
                        lcID = lcs(selIndex).ifsID
                        lc = lcs(selIndex)
                    Catch ex As Exception
                        lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-MustSelInstitution")
                        lblWarning1.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try


                    ReDim students(0)
                    ReDim GIDs(0)
                    GIDs(0) = 0
                    d = 0
                    Dim lc_Set(3) As SettingVO

                    PBar.Value = 1
                    session = ctxt.login(sUser, sPass, lc.glcID)

                    subject = session.subject

                    IDs = ctxt.getLearningContextIDs(session)

                    PBar.Value = 3
                    lstCourses.BeginUpdate()
                    lstCourses.Items.Clear()
                    For d = 0 To IDs.Length - 1
                        lc = ctxt.getLearningContext(session, IDs(d))

                        ' The same alignment rule holds here with lstCourses: step 6 reads
                        ' GIDs(lstCourses.SelectedIndex) to find the section ID.
                        If lc.label = "Section" Then
                            lstCourses.Items.Add(lc.name)
                            If GIDs(0) <> 0 Then
                                ReDim Preserve GIDs(GIDs.Length)
                                ReDim Preserve sections(sections.Length)
                            Else
                                ReDim GIDs(0)
                                ReDim sections(0)
                            End If
                            GIDs(GIDs.Length - 1) = IDs(d)
                            sections(sections.Length - 1) = lc.name
                        End If
                    Next
                    lstCourses.EndUpdate()
                Catch ex As Exception
                    lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-LoginError")
                    lblWarning1.Visible = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try
                PBar.Value = PBar.Maximum
                lblWarning1.Visible = False
                pnlInst.Visible = False
                pnlInst.Enabled = False
                pnlInst.SendToBack()
                pnlSection.Visible = True
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                pnlSection.Enabled = True
                pnlSection.BringToFront()
                PBar.Visible = False
            ElseIf curStep = 4 Then
                lblWarning2.Visible = False
                ' The test passes only with exactly one selected course. Or evaluates both
                ' comparisons, which is harmless here.
                If lstCourses.SelectedIndices.Count < 1 Or lstCourses.SelectedIndices.Count > 1 Then
                    lblWarning2.Text = Language.DISPLAYTEXT("WebCTExp-MustSelCourseExp")
                    lblWarning2.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If
                pnlSection.Visible = False
                pnlSection.Enabled = False
                pnlSection.SendToBack()
                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                pnlSessions.BringToFront()
            ElseIf curStep = 5 Then
                Dim n As Integer
                lblWarning3.Visible = False
                PBar.Maximum = 10
                PBar.Value = 0
                StudCnt = 0
                PBar.Visible = True
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' The current session is used only when the session list is visible, exactly one
                ' item is selected and its text equals the localized current-session label. Any
                ' other state takes one of the archive branches.
                If Not (SessionView.Visible AndAlso SessionView.SelectedIndices.Count = 1 AndAlso SessionView.SelectedItems(0).Text = Language.DISPLAYTEXT("WebCTExp-CurSess")) Then
                    ' With the session list visible, a single pick names an archive in the
                    ' Sessions folder under the user's documents. No pick, or several picks, gives
                    ' the must-select warning.
                    If SessionView.Visible Then
                        If SessionView.SelectedIndices.Count = 1 Then
                            Dim n2 As String = m_sMyDocs & "\DraleZa\Sessions\"
                            Dim zip As New Chilkat.Zip()
                            Dim saStr As New Chilkat.StringArray()
                            'unlock the ChilkatZip
                            Dim success As Boolean = zip.UnlockComponent("CHILKAT_UNLOCK_CODE")
                            ' The archive is extracted into TempSession before BreakdownData runs,
                            ' just as the current-session branch copies TPSession.xml there first.
                            ' An earlier pick's TPSession.xml goes first, so an archive that cannot
                            ' be opened or extracted ends in BreakdownData's retrieval error.
                            File.Delete(TempSession & "\TPSession.xml")
                            ' The archive path is the folder plus the selected item's text, and
                            ' its contents land in TempSession, where BreakdownData reads them.
                            success = zip.OpenZip(n2 & SessionView.SelectedItems(0).Text)
                            success = zip.Extract(TempSession)
                            PBar.Value = 1
                            BreakdownData()
                            ' BreakdownData signals failure by leaving lblWarning3 visible with
                            ' text, which is why this check stops the step.
                            If lblWarning3.Visible = True And Not lblWarning3.Text = "" Then
                                Exit Sub
                            End If
                        Else
                            lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-MustSelSessionExp")
                            lblWarning3.Visible = True
                            PBar.Visible = False
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    Else
                        ' This branch is reached when the session list is hidden. It applies the
                        ' same single-pick rule to the backup list and its Backup subfolder.
                        If BackupView.SelectedIndices.Count = 1 Then
                            Dim n2 As String = m_sMyDocs & "\DraleZa\Sessions\Backup\"
                            Dim zip As New Chilkat.Zip()
                            Dim saStr As New Chilkat.StringArray()
                            'unlock the ChilkatZip
                            Dim success As Boolean = zip.UnlockComponent("CHILKAT_UNLOCK_CODE")
                            File.Delete(TempSession & "\TPSession.xml")
                            success = zip.OpenZip(n2 & BackupView.SelectedItems(0).Text)
                            success = zip.Extract(TempSession)
                            PBar.Value = 1
                            BreakdownData()
                            If lblWarning3.Visible = True And Not lblWarning3.Text = "" Then

                                PBar.Visible = False
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                Exit Sub
                            End If
                        Else
                            lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-MustSelSessionExp")
                            lblWarning3.Visible = True
                            PBar.Visible = False
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    End If
                Else
                    Try
                        ' The current session file is copied into TempSession rather than read in
                        ' place. File.Copy without the overwrite flag throws if TPSession.xml
                        ' already exists there, and that exception ends in the retrieval error
                        ' below.
                        File.Copy(APPDATA & "\Current Session\TPSession.xml", TempSession & "\TPSession.xml")
                        BreakdownData()
                        PBar.Value = 1
                        If lblWarning3.Visible = True And Not lblWarning3.Text = "" Then
                            Exit Sub
                        End If
                    Catch ex As Exception
                        lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-ErrRetrievingSess")
                        lblWarning3.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                End If
                PBar.Value = PBar.Maximum - 1
                'Load the information from the file into the preview screen here
                Dim HasStuds As Boolean = False
                ' StudCnt was reset to 0 at the start of this step, so a non-zero count was set
                ' during BreakdownData. Entries pStuds(0) to pStuds(StudCnt - 1) are shown.
                If StudCnt > 0 Then
                    lstPreview.BeginUpdate()
                    lstPreview.Items.Clear()
                    For n = 0 To StudCnt - 1
                        ' HasStuds becomes true when any entry has an empty WCTiD. The warning box
                        ' it triggers appears after the preview is filled and does not stop the
                        ' wizard from going on.
                        If pStuds(n).WCTiD = "" Then
                            HasStuds = True
                        End If
                        ' The preview columns are WCTiD, "last, first" and Score, in that order.
                        Dim lvI As ListViewItem = lstPreview.Items.Add(pStuds(n).WCTiD)
                        lvI.SubItems.Add(pStuds(n).lName & ", " & pStuds(n).fName)
                        lvI.SubItems.Add(pStuds(n).Score)
                    Next
                    lstPreview.EndUpdate()
                Else
                    lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-NoData")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If
                If HasStuds = True Then
                    MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgWarning"), MsgBoxStyle.Exclamation, "DraleZa")
                End If
                PBar.Value = PBar.Maximum
                lblWarning3.Visible = False
                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                pnlSessions.SendToBack()
                pnlPreview.Visible = True
                pnlPreview.Enabled = True
                pnlPreview.BringToFront()
                PBar.Visible = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                btnNext.Text = Language.DISPLAYTEXT("Finish")
            ElseIf curStep = 6 Then
                Dim gms As GradeBookWebService
                PBar.Value = 0
                PBar.Visible = True
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                If chkAddGrade.Checked = True Then
                    Dim n, i As Integer
                    Dim SCv As SectionColumnVO
                    ' The progress maximum is four fixed stages plus one per pStuds entry.
                    ' PBar.Value = n + 4 below therefore stays within range for every n below
                    ' StudCnt.
                    PBar.Maximum = pStuds.Length + 4
                    ' Both the column name and the maximum are required. Or evaluates both tests.
                    If txtCol.Text = "" Or txtMax.Text = "" Then
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-MustColNameMaxVal")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If
                    Dim maxPts As Integer = 0
                    Try
                        ' Integer.Parse accepts only whole numbers, so a maximum such as "10.5" or
                        ' "abc" gives the integer warning and stays on this page.
                        maxPts = Integer.Parse(txtMax.Text)
                    Catch ex As Exception
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-MaxValInteger")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                    Try
                        If Not sPort.Equals("") Then
                            gms = New GradeBookWebService("http" & sSSL & "://" & sHost & ":" & sPort & "/webct/axis/GradeBook")
                        Else
                            gms = New GradeBookWebService("http" & sSSL & "://" & sHost & "/webct/axis/GradeBook")
                        End If
                    Catch ex As Exception
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-ErrGradebook")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                    PBar.Value = 1
                    SCv = New SectionColumnVO()
                    Dim sentSID As Long
                    Dim sIDs As Long()
                    Dim MDs As SubjectVO()
                    Try
                        ' Step 4 guaranteed exactly one selected course, and its index picks the
                        ' matching section ID from GIDs.
                        sentSID = GIDs(lstCourses.SelectedIndex)
                        sIDs = gms.getSectionStudentIDs(session, sentSID)
                        ' The matching loop below takes sIDs(i) as the member ID for MDs(i), so it
                        ' assumes the two arrays are in the same order.
                        MDs = gms.getMemberDescriptions(session, sIDs)

                        'Set up the SectionColumnVO to create a column, and set a point value
                        SCv.alignment = 1
                        SCv.decimalScale = 2
                        SCv.editable = True
                        SCv.gradeColumn = True
                        SCv.histogramReleased = False
                        SCv.inherited = True
                        SCv.isAllowedForEdit = True
                        SCv.label = txtCol.Text
                        SCv.learningActivityId = 0
                        SCv.mandatory = False
                        SCv.maxValue = maxPts
                        SCv.meanReleased = False
                        SCv.overridable = False
                        SCv.released = True
                        SCv.sortAscending = True
                        SCv.sourceColumnIdForLetterGrade = 0
                        ' The new column is a numeric, released grade column with two decimals.
                        ' Its maximum is the value parsed from txtMax, and its label is the text
                        ' in txtCol.
                        SCv.type = "Num"
                        PBar.Value = 2
                        ' createColumn returns the created column, and its id tags every value in
                        ' MAVs. That is why this call must come before the upload loop.
                        SCv = gms.createColumn(session, sentSID, SCv)
                        PBar.Value = 3
                    Catch ex As Exception
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-AccessDenied")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                    Try
                        Dim magv As Integer = 0
                        n = 0
                        i = 0
                        For n = 0 To StudCnt - 1
                            ' A score of "-" marks an entry without a score, so no value is sent
                            ' for it.
                            If Not pStuds(n).Score = "-" Then
                                Dim mav As New MemberAttrValueVO()
                                For i = 0 To MDs.Length - 1
                                    ' A member matches only when both its personID equals PiD
                                    ' converted with CDbl and its webctID equals WCTiD. With no
                                    ' match, memberId keeps the new object's default; with several
                                    ' matches, the last one wins.
                                    If MDs(i).personID = CDbl(pStuds(n).PiD) AndAlso MDs(i).webctID = pStuds(n).WCTiD Then
                                        mav.memberId = sIDs(i)
                                    End If
                                Next
                                mav.exportStatus = ""
                                ' The score is parsed and turned back into text, so "07" is sent
                                ' as "7". A score like "7.5" throws and ends in the upload
                                ' warning.
                                mav.value = CStr(Integer.Parse(pStuds(n).Score))
                                mav.label = txtCol.Text
                                mav.sectionColumnId = SCv.id
                                mav.updateDate = Nothing
                                ' MAVs grows by one slot per scored student and magv counts them,
                                ' so skipped "-" entries leave no gaps.
                                ReDim Preserve MAVs(magv)
                                MAVs(magv) = mav
                                magv += 1
                                PBar.Value = n + 4
                            End If
                        Next
                        ' All values for the section are uploaded in one call after the loop, so a
                        ' failure here sends none of them.
                        gms.setMemberValues(session, sentSID, MAVs)
                        PBar.Value = PBar.Maximum
                    Catch ex As Exception
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-ErrUpload")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                End If
                PBar.Value = 0
                If chkReports.Checked = True Then
                    Dim mms As MailWebService
                    Dim mtResp As MessageData
                    Dim mm As MailMessage
                    Dim stdInfos As PersonData
                    Dim stdData() As PersonData
                    Dim GrID, mID As Long
                    Dim mTag() As String
                    Dim mt() As MessageTarget
                    Dim cd As Date
                    Dim mta As MessageTarget
                    Try
                        If Not sPort.Equals("") Then
                            mms = New MailWebService("http" & sSSL & "://" & sHost & ":" & sPort & "/webct/axis/Mail")
                        Else
                            mms = New MailWebService("http" & sSSL & "://" & sHost & "/webct/axis/Mail")
                        End If
                    Catch ex As Exception
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-ErrGradebook")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                    mm = New MailMessage
                    cd = Now.Date
                    ' CreateContentStrings yields the mail bodies by pStuds position: mTag(ptr) is
                    ' the body for pStuds(ptr).
                    mTag = CreateContentStrings()
                    GrID = GIDs(lstCourses.SelectedIndex)
                    ' The subject is the localized subject text, a space, and today's date in the
                    ' current culture's long format.
                    mm.subject = Language.DISPLAYTEXT("WebCTExp-EmailSubject") & " " & cd.ToLongDateString()
                    mm.format = "PLAIN_TEXT"
                    mm.learningContextId = GrID
                    stdInfos = New PersonData
                    ReDim mt(0)
                    Try
                        stdData = mms.getMembers(session, GrID)
                        Dim ptr, btr As Integer
                        ' For each preview entry, the section's members are searched for a
                        ' userName equal to WCTiD. With no match, the For loop leaves btr at
                        ' stdData.Length, so the test below skips that student; for example, three
                        ' members and no match leave btr at 3.
                        For ptr = 0 To pStuds.Length - 1 Step 1
                            For btr = 0 To stdData.Length - 1 Step 1
                                If stdData(btr).userName = pStuds(ptr).WCTiD Then
                                    Exit For
                                End If
                            Next
                            If btr < stdData.Length Then
                                mta = New MessageTarget
                                mta.visibility = "TO"
                                mta.name = stdData(btr).userName
                                ' mm and mt are reused for each recipient, with the body and the
                                ' single TO target replaced first. create returns a receipt whose
                                ' id is passed to deliverMail, so each matched student gets one
                                ' message that is created and then delivered.
                                mm.content = mTag(ptr)
                                mt(0) = mta
                                mtResp = mms.create(session, mm, mt, Nothing)
                                mID = mtResp.receipt.receiptId
                                mms.deliverMail(session, GrID, mID)
                            End If
                        Next
                    Catch ex As Exception
                        lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-ErrOutgoingMail")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                End If
                ' When neither option is checked, the user confirms. No stays on this page, and
                ' Yes goes on to the success message and closes the form.
                If chkReports.Checked = False And chkAddGrade.Checked = False Then
                    Dim m = MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgNoOptionsChecked"), MsgBoxStyle.YesNo, "DraleZa")
                    If m = MsgBoxResult.No Then
                        PBar.Visible = False
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If
                End If
                PBar.Visible = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                lblWarning4.Visible = False
                MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgExpSuccess"), MsgBoxStyle.Information, "DraleZa")
                Me.Close()
            End If
        End If
        ' Every step that does not return early reaches this tail, which re-enables the buttons
        ' and moves curStep on by one.
        btnBack.Enabled = True
        btnNext.Enabled = True
        curStep += 1
    End Sub
End Class
