#Region "Imports statements"
Imports System.Net
Imports System.Data.OleDb
Imports System.Xml
Imports System.Math
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Chilkat
Imports BlackboardWiz
Imports System.Net.Security

#End Region
Partial Public Class BBBBWiz
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Advances the wizard by one step on each click. curStep picks the step, and rdImp or rdExp
    ''' picks the import or export path. Every failure path shows a warning, re-enables both buttons
    ''' and exits before curStep is incremented at the end, so the user stays on the same step and
    ''' can retry. Values stored in fields here (sHost, sUser, sPass, inst, bbtp, and course_list
    ''' filled by breakdownCourseList) are read by later steps, so the steps only work when run in
    ''' order.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        'Disable buttons so they won't be clicked twice while doing something
        btnNext.Enabled = False
        btnBack.Enabled = False
        'If we have not selected a step,
        'this handles the actions for the first step
        If curStep = 1 Then
            ' Step 1 only swaps the options panel for the login panel. curStep is 1 here, so
            ' neither mode branch below matches and execution falls straight through to the
            ' increment; the radio buttons are first read on step 2.
            pnlOpts.Visible = False
            pnlOpts.Enabled = False
            pnlOpts.SendToBack()
            pnlLogin.Visible = True
            pnlLogin.Enabled = True
            pnlLogin.BringToFront()
        End If
        'This is the Import Section
        If rdImp.Checked Then
            'This handles the actions for the second step
            If curStep = 2 Then
                ' Hides any warning left by an earlier failed attempt before this one starts.
                lblWarning.Visible = False
                'Enter the server and Port and Password details
                'Then use them to populate the Institutions List
                Try
                    'Control the Progress Bar
                    PBar.Maximum = 3
                    ' The three progress values match three stages: the service object is created
                    ' (1), the reply is parsed and the list refilled (2), and the list is complete
                    ' (3).
                    PBar.Value = 0
                    PBar.Visible = True
                    Cursor.Current = Cursors.WaitCursor
                    'If we are using SSL, set it up
                    If chkUseSSL.Checked = True Then
                        ' sSSL is spliced into "http" & sSSL & "://" below, so a checked box gives
                        ' an https address and an unchecked one gives http.
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If
                    'Start getting the Server and Port Name
                    sHost = server.Text
                    'Strip the HTTP from the server
                    If sHost.IndexOf("http://") > -1 Or sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If
                    'Set up the Password in case we are not using one
                    'but the web service needs some value to see
                    sUser = uname.Text
                    ' User name and password go into fields because step 3 sends them both to the
                    ' remote validateUser call and to the local ValidateUser check.
                    sPass = pass.Text
                    If sPass = "" Then
                        ' An empty password field is replaced by a fixed non-empty value, so the
                        ' service always receives some password. Step 3 then validates that same
                        ' substituted value.
                        sPass = "AlvaTra"
                    End If
                    'Set up the bbtp and control the Progress Bar
                    PBar.Value = 1
                    sHost = "http" & sSSL & "://" & sHost

                    If sHost.EndsWith("/bbtp") = False Then
                        bbtp = New bbtpInterfaceService(sHost & "/webapps/trat-Blackboard-DraleZa-bb_bb60/services/bbtp")
                    Else
                        bbtp = New bbtpInterfaceService(sHost)

                    End If

                    'Control the Progress Bar
                    ' Create a new XMLDocument and fill it with the contents returned from BB
                    ' THEN disorganize the XMLDocument
                    Dim xdTemp As XmlDocument
                    ' Starts empty so the variable holds a value even when the service call below
                    ' throws.
                    Dim strList As String = ""
                    Try
                        ' If the service cannot be reached, the user is offered the separate
                        ' Blackboard wizard. Answering No shows the invalid server warning and
                        ' leaves the user on this step with both buttons enabled.
                        strList = bbtp.getInstitutionsList(sHost)
                    Catch ex As Exception
                        If MessageBox.Show(Language.DISPLAYTEXT("WebCTExp-CannotCnt"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                            Dim temp As New BlackboardWiz.BlkBrdWiz
                            ' The other wizard's ShowWizard result is passed straight to
                            ' GenerateTPPFile, and then this form is closed.
                            GenerateTPPFile(temp.ShowWizard(Nothing, "", "", ""))
                            temp = Nothing
                            Me.Close()
                        Else
                            lblWarning.Text = Language.DISPLAYTEXT("WebCTExp-InvalidIPPort")
                            lblWarning.Visible = True
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                    End Try

                    xdTemp = New XmlDocument
                    ' LoadXml throws on a malformed or empty reply. The outer Catch reports that
                    ' as an invalid server and port, so a reachable server that returns bad data
                    ' looks the same to the user as a wrong address.
                    xdTemp.LoadXml(strList)

                    ' breakdownInstList turns the reply into institution names. An empty array
                    ' leaves lstBox empty, and step 3 then has nothing for the user to select.
                    Dim listInsts() As String = breakdownInstList(xdTemp)
                    xdTemp = Nothing

                    'Fill up the Institutions List
                    Dim i As Integer = 0
                    PBar.Value = 2
                    lstBox.BeginUpdate()
                    ' Clear drops names from an earlier attempt, so going Back and then Next again
                    ' does not duplicate entries. BeginUpdate and EndUpdate keep the list from
                    ' repainting once per added item.
                    lstBox.Items.Clear()
                    For i = 0 To listInsts.Length - 1
                        lstBox.Items.Add(listInsts(i))
                    Next
                    lstBox.EndUpdate()

                    'Complete the Progress Bar
                    PBar.Value = PBar.Maximum
                Catch ex As Exception
                    'This is if there is an error in the try block
                    'if this is a bad Server and Port Name
                    lblWarning.Text = Language.DISPLAYTEXT("WebCTExp-InvalidIPPort")
                    lblWarning.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try
                'Set up the Wizard for Step 3
                lblWarning.Visible = False
                ' Only Back is re-enabled here; Next is re-enabled together with Back at the end
                ' of the handler, right before the step counter moves on.
                btnBack.Enabled = True
                pnlLogin.Visible = False
                pnlLogin.Enabled = False
                pnlLogin.SendToBack()
                pnlInst.Visible = True
                pnlInst.Enabled = True
                pnlInst.BringToFront()
                PBar.Visible = False
                Cursor.Current = Cursors.Default

            ElseIf curStep = 3 Then
                ' Hides the step-3 warning so a message from a previous try does not linger over a
                ' new result.
                lblWarning1.Visible = False

                'Try logging in to bbtp and populating the Course Sections Lists
                Try
                    Cursor.Current = Cursors.WaitCursor
                    'Control the Progress Bar
                    PBar.Maximum = 4
                    PBar.Value = 0
                    PBar.Visible = True

                    'Try to get the Institutions Name
                    Try
                        ' inst holds the selected institution name. Every later service call in
                        ' both paths (validateUser, getCourseList, importParticipantList) and the
                        ' export document use it.
                        inst = lstBox.SelectedItem
                    Catch ex As Exception
                        lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-MustSelInstitution")
                        lblWarning1.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try

                    'Control the Progress Bar
                    Dim i As Integer = 0
                    PBar.Value = 1
                    ' The stored password is passed on unchanged; sMyDecoded is only a local copy
                    ' of sPass.
                    Dim sMyDecoded As String = sPass
                    Dim bValid As Boolean = False

                    Dim xdTemp As New XmlDocument
                    Dim strList As String
                    Try
                        ' Any failure of the remote check is swallowed and leaves bValid False: a
                        ' call error, unparsable XML or a missing ValidUser element. The local
                        ' ValidateUser check below still gets a chance in each of these cases.
                        strList = bbtp.validateUser(sHost, inst, sUser, sMyDecoded)
                        xdTemp.LoadXml(strList)
                        ' The ValidUser value is upper-cased before the comparison, so "true",
                        ' "True" and "TRUE" are all accepted.
                        If UCase(extractData(xdTemp.DocumentElement, "ValidUser", False, "")) = "TRUE" Then
                            bValid = True
                        End If
                    Catch ex As Exception
                    End Try

                    'Since there is no available password checker on output, compare it to files on local system
                    If bValid OrElse ValidateUser(sHost, sUser, sPass) = True Then
                        ' Control reaches this point when either the remote reply or the local
                        ' ValidateUser check accepted the user. OrElse skips the local check
                        ' whenever the remote one already succeeded.
                        xdTemp = Nothing

                        'Get the list of completed sections
                        strList = bbtp.getCourseList(sHost, inst, sUser)

                        ' An exception from getCourseList or from parsing its reply goes to the
                        ' outer Catch and is shown as a login error.
                        xdTemp = New XmlDocument
                        xdTemp.LoadXml(strList)

                        ' breakdownCourseList fills course_list. Later steps index course_list by
                        ' list position, so its order must match the order of lstSections and
                        ' lstCourses.
                        breakdownCourseList(xdTemp)

                        xdTemp = Nothing

                        PBar.Value = 3
                        'Mark all and add to the section
                        lstSections.BeginUpdate()
                        lstSections.Items.Clear()
                        For i = 0 To course_list.Count - 1
                            Dim temp As Course = course_list(i)
                            ' Each section is added already checked, so every section is imported
                            ' unless the user unchecks it.
                            lstSections.Items.Add(temp.crsName, True)
                        Next
                        lstSections.EndUpdate()
                        ' An empty course list is treated as access denied, and the user stays on
                        ' this step.
                        If course_list.Count = 0 Then
                            lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-AccessDenied")
                            lblWarning1.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    Else
                        'Actions for not a valid user
                        xdTemp = Nothing
                        lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-LoginError")
                        lblWarning1.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If
                Catch ex As Exception
                    lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-LoginError")
                    lblWarning1.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try
                'Complete the Progress Bar
                PBar.Value = PBar.Maximum
                'Set up the Wizard for Step 4
                lblWarning1.Visible = False
                pnlInst.Visible = False
                pnlInst.Enabled = False
                pnlInst.SendToBack()
                ' The button becomes Finish because step 4 is the last step of the import path.
                btnNext.Text = Language.DISPLAYTEXT("Finish")
                Cursor.Current = Cursors.Default
                pnlSectionImp.Visible = True
                pnlSectionImp.Enabled = True
                pnlSectionImp.BringToFront()
                PBar.Visible = False

            ElseIf curStep = 4 Then
                ' Clears the import warning before the selection is checked again.
                lblWarning5.Visible = False

                'Import the participant(s) lists and create the plist file(s)
                'Turn on the PBar, then get a SAA built of the selected sections
                'and create a course object with the needed pieces of data
                PBar.Visible = True
                ' One progress unit for each checked section.
                PBar.Maximum = lstSections.CheckedIndices.Count
                ' With no sections checked, this declares a zero-length array (upper bound -1).
                ' The loop then does nothing, and the check below reports the missing selection.
                Dim course_array(lstSections.CheckedIndices.Count - 1) As String
                Dim o As Integer = 0
                For o = 0 To lstSections.CheckedIndices.Count - 1
                    Dim course_items As Course
                    ' CheckedIndices are positions in lstSections, which was filled from
                    ' course_list in the same order, so they index course_list directly.
                    course_items = course_list(lstSections.CheckedIndices(o))
                    course_array(o) = course_items.crsName
                Next
                If lstSections.CheckedIndices.Count < 1 Then
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-MustCheckSectionImp")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If

                Dim xdTemp As New XmlDocument
                Dim strList As String
                Try
                    ' All selected section names go to importParticipantList in one call.
                    ' parseUsers then reads the participants from the reply so that
                    ' getStudentsForCourse can pick them per course.
                    strList = bbtp.importParticipantList(sHost, inst, sUser, course_array)
                    xdTemp.LoadXml(strList)
                    parseUsers(xdTemp)

                    xdTemp = Nothing
                    ' plists gets one row per selected section. Column 0 holds the section name
                    ' and column 1 holds getStudentsForCourse's result for that section's batch
                    ' UID.
                    ReDim plists(course_array.Length - 1, 1)

                    For i As Integer = 0 To course_array.Length - 1
                        plists(i, 0) = course_array(i).ToString
                        ' The first course whose name equals the section name supplies the batch
                        ' UID, and Exit For stops the search there. If no course matches, column 1
                        ' stays Nothing.
                        For j As Integer = 0 To course_list.Count - 1
                            Dim courseComp As Course
                            courseComp = course_list(j)
                            If courseComp.crsName = course_array(i).ToString Then
                                plists(i, 1) = getStudentsForCourse(courseComp.crsBatchUID)
                                Exit For
                            End If
                        Next
                    Next
                Catch ex As Exception
                    xdTemp = Nothing
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-ErrDownload")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try
                PBar.Value = PBar.Maximum

                'Prepare the plist fie setup

                Try
                    ' GenerateTPP writes the participant list output from plists. A failure there
                    ' gets its own message, separate from the download error above.
                    GenerateTPP(plists)
                Catch ex As Exception
                    lblWarning5.Text = Language.DISPLAYTEXT("WebCTExp-ErrCreatePList")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try
                'Finalize the Wizard
                PBar.Visible = False
                lblWarning5.Visible = False
                ' A successful import ends by closing the wizard.
                Me.Close()

            End If

        End If

        ' The export path repeats the server and login steps of the import path. It then continues
        ' through course selection, session choice, preview and upload.
        If rdExp.Checked Then
            If curStep = 2 Then
                lblWarning.Visible = False
                'Enter the server and Port
                'Then use them to populate the Institutions List
                Try
                    'Control the Progress Bar
                    PBar.Maximum = 3
                    PBar.Value = 0
                    PBar.Visible = True
                    Cursor.Current = Cursors.WaitCursor
                    'If we are using SSL, set it up
                    If chkUseSSL.Checked = True Then
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If
                    'Start getting the Server and Port Name
                    sHost = server.Text
                    'Strip the HTTP from the server
                    If sHost.IndexOf("http://") > -1 Or sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If
                    'Set up the Password in case we are not using one
                    'but the web service needs some value to see
                    sUser = uname.Text
                    sPass = pass.Text
                    If sPass = "" Then
                        sPass = "AlvaTra"
                    End If
                    'Set up the bbtp and control the Progress Bar
                    PBar.Value = 1
                    ' Unlike the import path, surrounding spaces are trimmed from the host before
                    ' the scheme is added.
                    sHost = "http" & sSSL & "://" & Trim(sHost)


                    If sHost.EndsWith("/bbtp") = False Then
                        bbtp = New bbtpInterfaceService(sHost & "/webapps/trat-Blackboard-DraleZa-bb_bb60/services/bbtp")
                    Else
                        bbtp = New bbtpInterfaceService(sHost)

                    End If
                    'Control the Progress Bar
                    ' Create a new XMLDocument and fill it with the contents returned from BB
                    ' THEN disorganize the XMLDocument
                    Dim strList As String = bbtp.getInstitutionsList(sHost)
                    ' Here a failed getInstitutionsList call goes straight to the Catch below and
                    ' shows the invalid server message; the other wizard is not offered.
                    Dim xdTemp As New XmlDocument
                    xdTemp.LoadXml(strList)

                    Dim listInsts() As String = breakdownInstList(xdTemp)
                    xdTemp = Nothing

                    'Fill up the Institutions List
                    Dim i As Integer = 0
                    PBar.Value = 2
                    lstBox.BeginUpdate()
                    lstBox.Items.Clear()
                    ' Refills the institution list in server order after clearing leftovers from a
                    ' previous attempt.
                    For i = 0 To listInsts.Length - 1
                        lstBox.Items.Add(listInsts(i))
                    Next
                    lstBox.EndUpdate()
                    'Complete the Progress Bar
                    PBar.Value = PBar.Maximum
                Catch ex As Exception
                    'This is if there is an error in the try block
                    'if this is a bad Server and Port Name
                    lblWarning.Text = Language.DISPLAYTEXT("WebCTExp-InvalidIPPort")
                    lblWarning.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try
                'Set up the Wizard for Step 3
                lblWarning.Visible = False
                btnBack.Enabled = True
                pnlLogin.Visible = False
                pnlLogin.Enabled = False
                pnlLogin.SendToBack()
                pnlInst.Visible = True
                pnlInst.Enabled = True
                pnlInst.BringToFront()
                PBar.Visible = False
                Cursor.Current = Cursors.Default

            ElseIf curStep = 3 Then
                lblWarning1.Visible = False

                'Try logging in to bbtp and populating the Course Sections Lists
                Try
                    Cursor.Current = Cursors.WaitCursor
                    'Control the Progress Bar
                    PBar.Maximum = 4
                    PBar.Value = 0
                    PBar.Visible = True

                    'Try to get the Institutions Name
                    Try
                        ' The chosen institution is stored in inst for the course query below and
                        ' for the exported document in step 6.
                        inst = lstBox.SelectedItem
                    Catch ex As Exception
                        lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-MustSelInstitution")
                        lblWarning1.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try

                    Dim i As Integer
                    Dim sMyDecoded As String = sPass
                    Dim bValid As Boolean = False

                    Dim xdTemp As New XmlDocument
                    Dim strList As String
                    Try
                        ' As in the import path, remote validation errors are swallowed and leave
                        ' bValid False, so the local ValidateUser check can still accept the user.
                        strList = bbtp.validateUser(sHost, inst, sUser, sMyDecoded)
                        xdTemp.LoadXml(strList)
                        If UCase(extractData(xdTemp.DocumentElement, "ValidUser", False, "")) = "TRUE" Then
                            bValid = True
                        End If
                    Catch ex As Exception
                    End Try

                    'Since there is no available password checker on output, compare it to files on local system
                    If bValid OrElse ValidateUser(sHost, sUser, sPass) = True Then
                        xdTemp = Nothing

                        'Get the list of completed sections

                        strList = bbtp.getCourseList(sHost, inst, sUser)
                        ' The course list reply is parsed into course_list, which step 6 later
                        ' searches by name to find the batch UID.
                        xdTemp = New XmlDocument
                        xdTemp.LoadXml(strList)

                        breakdownCourseList(xdTemp)

                        xdTemp = Nothing

                        PBar.Value = 3
                        'Mark all and add to the section
                        lstCourses.BeginUpdate()
                        lstCourses.Items.Clear()
                        PBar.Value = 2
                        For i = 0 To course_list.Count - 1
                            Dim temp As Course = course_list(i)
                            ' Courses are added without check marks; the export takes a single
                            ' selected course in step 4.
                            lstCourses.Items.Add(temp.crsName)
                        Next
                        lstCourses.EndUpdate()
                        ' No courses for this user and institution means access denied, and the
                        ' user stays on the login step.
                        If course_list.Count = 0 Then
                            lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-AccessDenied")
                            lblWarning1.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If

                    Else
                        'Actions for not a valid user
                        xdTemp = Nothing
                        lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-LoginError")
                        lblWarning1.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If

                Catch ex As Exception
                    lblWarning1.Text = Language.DISPLAYTEXT("WebCTExp-LoginError")
                    lblWarning1.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub

                End Try

                'Complete the Progress Bar
                PBar.Value = PBar.Maximum
                lblWarning1.Visible = False
                pnlInst.Visible = False
                pnlInst.Enabled = False
                pnlInst.SendToBack()
                ' A successful export login moves to the course panel.
                pnlSection.Visible = True
                Cursor.Current = Cursors.Default
                pnlSection.Enabled = True
                pnlSection.BringToFront()
                PBar.Visible = False

            ElseIf curStep = 4 Then
                lblWarning2.Visible = False
                ' Exactly one course must be selected. Both zero and several selections keep the
                ' user on this step.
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
                ' The session panel comes next; step 5 reads from whichever of its two lists is
                ' visible.
                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                pnlSessions.BringToFront()

            ElseIf curStep = 5 Then
                lblWarning3.Visible = False
                'Breakdown XML data and put into Preview Pane
                PBar.Maximum = 10
                PBar.Value = 0
                ' StudCnt is reset so a count from an earlier session pick does not carry over;
                ' the preview below reads pStuds only up to StudCnt.
                StudCnt = 0
                PBar.Visible = True
                Cursor.Current = Cursors.WaitCursor

                'Ensure a session is selected
                If IIf(SessionView.Visible, SessionView, BackupView).SelectedItems.Count = 0 Then
                    ' IIf picks whichever of SessionView and BackupView is visible. With nothing
                    ' selected there, the step stops without a message and leaves the user here.
                    PBar.Visible = False
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                Dim testS As String
                ' An item whose text equals the localized current-session label is handled by the
                ' Else branch, which copies the live session file. Any other item names a zip
                ' archive in the sessions folder, or in its Backup subfolder.
                If Not IIf(SessionView.Visible, SessionView, BackupView).SelectedItems(0).Text = Language.DISPLAYTEXT("WebCTExp-CurSess") Then
                    If SessionView.Visible = True Then
                        If SessionView.SelectedIndices.Count = 1 Then
                            ' The visible list decides the folder: SessionView archives are under
                            ' Sessions and BackupView archives are under Sessions\Backup.
                            testS = m_sMyDocs & "\DraleZa\Sessions\"
                            Dim sZipLibrary As New Zip
                            Dim sArray As New StringArray
                            sZipLibrary.UnlockComponent("CHILKAT-ZIP-UNLOCK-CODE")
                            ' An earlier pick's TPSession.xml goes first, so an archive that cannot
                            ' be opened or extracted ends in BreakdownData's retrieval error.
                            File.Delete(TempSession & "\TPSession.xml")
                            ' The archive is extracted into TempSession, where BreakdownData reads
                            ' TPSession.xml.
                            sZipLibrary.OpenZip(testS & SessionView.SelectedItems(0).Text)
                            sZipLibrary.Extract(TempSession)
                            PBar.Value = 1
                            'End of code to extract files
                            BreakdownData()
                            ' BreakdownData reports a problem by leaving lblWarning3 visible with
                            ' non-empty text, and that is the only failure signal checked here.
                            If lblWarning3.Visible = True And Not lblWarning3.Text = "" Then Exit Sub
                        Else
                            lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-MustSelSessionExp")
                            lblWarning3.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    Else
                        If BackupView.SelectedIndices.Count = 1 Then
                            ' Backup archives are read from the Backup subfolder; the steps after
                            ' this mirror the SessionView branch.
                            testS = m_sMyDocs & "\DraleZa\Sessions\Backup\"
                            Dim sZipLibrary As New Zip
                            Dim sArray As New StringArray
                            sZipLibrary.UnlockComponent("CHILKAT-ZIP-UNLOCK-CODE")
                            ' As in the SessionView branch, the old TPSession.xml is removed
                            ' before extraction.
                            File.Delete(TempSession & "\TPSession.xml")
                            sZipLibrary.OpenZip(testS & BackupView.SelectedItems(0).Text)
                            sZipLibrary.Extract(TempSession)
                            PBar.Value = 1
                            'End of code to extract files

                            BreakdownData()
                            ' The same warning-label signal from BreakdownData ends the step; here
                            ' the progress bar and cursor are also reset.
                            If lblWarning3.Visible = True And Not lblWarning3.Text = "" Then
                                PBar.Visible = False
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If
                        Else
                            lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-MustSelSessionExp")
                            lblWarning3.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    End If
                Else    'The Selected session is the Current Session
                    Try
                        ' The live session file is copied into TempSession, so BreakdownData reads
                        ' it just as it reads an extracted archive. An exception from the copy or
                        ' from BreakdownData ends in the retrieval error.
                        File.Copy(APPDATA & "\Current Session\TPSession.xml", TempSession & "\TPSession.xml")
                        BreakdownData()
                        PBar.Value = 1
                        'End of code to retrieve the needed Files
                        If lblWarning3.Visible = True And Not lblWarning3.Text = "" Then Exit Sub
                    Catch
                        lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-ErrRetrievingSess")
                        lblWarning3.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End Try
                End If
                PBar.Value = PBar.Maximum - 1

                ' Set when any student lacks a BBUID. Such students are still listed, and one
                ' warning box follows the whole list.
                Dim userBBUID_Not_Found As Boolean = False
                If StudCnt > 0 Then

                    lstPreview.BeginUpdate()
                    lstPreview.Items.Clear()
                    Dim lstDummy As ListViewItem
                    ' Only the first StudCnt entries of pStuds are shown. Each row holds BBUID,
                    ' "last, first" and the score.
                    For icnt As Integer = 0 To StudCnt - 1
                        If pStuds(icnt).BBUID = "" Then
                            userBBUID_Not_Found = True
                        End If
                        lstDummy = lstPreview.Items.Add(pStuds(icnt).BBUID)
                        lstDummy.SubItems.Add(pStuds(icnt).lName & ", " & pStuds(icnt).fName)
                        lstDummy.SubItems.Add(pStuds(icnt).Score)
                    Next
                    lstPreview.EndUpdate()
                Else
                    ' A session with no students cannot be previewed or exported, so the user
                    ' stays on the session step.
                    lblWarning3.Text = Language.DISPLAYTEXT("WebCTExp-NoData")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If
                If userBBUID_Not_Found Then
                    MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgWarning"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "DraleZa")
                End If

                'Complete the Progress Bar
                PBar.Value = PBar.Maximum
                lblWarning3.Visible = False
                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                pnlSessions.SendToBack()
                pnlPreview.Visible = True
                pnlPreview.Enabled = True
                pnlPreview.BringToFront()
                PBar.Visible = False
                Cursor.Current = Cursors.Default
                ' The preview step precedes the final upload, so Next is relabelled Finish.
                btnNext.Text = Language.DISPLAYTEXT("Finish")


            ElseIf curStep = 6 Then
                'Email Defaults are entered here in case the user clicked Next and Back one or more times
                'If email is checked make sure that My Email contains the correct characters
                If chkReports.Checked = True AndAlso (txtYourEmail.Text = "" Or txtYourEmail.Text.IndexOf("@") < 1 Or txtYourEmail.Text.LastIndexOf(".") < txtYourEmail.Text.IndexOf("@")) Then
                    lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-EmWarn")
                    lblWarning4.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                Else
                    PBar.Value = 0
                    ' One progress unit for each entry of pStuds, advanced as each user element is
                    ' written.
                    PBar.Maximum = pStuds.Length
                    PBar.Visible = True

                    'Prepare the User Email Strings
                    Dim sAr(pStuds.Length - 1) As String

                    'Start creating the string to export
                    Dim strStudentsToExport As String = "<DraleZa_BB>" & vbCrLf & _
                                "<BB_Server>" & System.Security.SecurityElement.Escape(sHost) & "</BB_Server>" & vbCrLf & _
                                "<BB_Institution>" & System.Security.SecurityElement.Escape(inst) & "</BB_Institution>" & vbCrLf & _
                                "<BB_Course batch_uid="""

                    'Add batch_uid

                    For idx As Integer = 0 To course_list.Count - 1
                        ' Every course whose name equals the selected course, ignoring case,
                        ' appends its escaped batch UID inside the open batch_uid attribute. Two
                        ' courses sharing that name would therefore put both UIDs side by side in
                        ' the attribute.
                        Dim crsComp As Course = CType(course_list(idx), Course)
                        If UCase(crsComp.crsName) = UCase(lstCourses.SelectedItem) Then
                            ' SecurityElement.Escape replaces <, >, &, quotes and apostrophes, so
                            ' values stay valid inside this hand-built XML text and attribute.
                            strStudentsToExport += System.Security.SecurityElement.Escape(crsComp.crsBatchUID)
                        End If
                    Next
                    ' Closes the attribute quote opened earlier, adds the escaped course name and
                    ' opens the user list that the loop below fills.
                    strStudentsToExport = strStudentsToExport & """>" & System.Security.SecurityElement.Escape(CStr(lstCourses.SelectedItem)) & "</BB_Course>" & vbCrLf & _
                                "<BB_Users>" & vbCrLf

                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    If chkAddGrade.Checked = True Then
                        ' With the grade option on, both a column name and a maximum are required.
                        If txtCol.Text = "" Or txtMax.Text = "" Then
                            lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-MustColNameMaxVal")
                            lblWarning4.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                        Dim maxVal As Integer = 0
                        Try
                            ' maxVal is used only to test that the maximum parses as an Integer:
                            ' "10.5" or "ten" is rejected. The text box value itself is what gets
                            ' sent.
                            maxVal = Integer.Parse(txtMax.Text)
                        Catch
                            lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-MaxValInteger")
                            lblWarning4.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End Try
                    End If
                    If chkReports.Checked = True Then
                        ' CreateContentStrings supplies one report text per student, read by index
                        ' i below in step with pStuds. Without reports, sAr keeps empty slots and
                        ' is never read.
                        sAr = CreateContentStrings()
                    End If
                    For i As Integer = 0 To pStuds.Length - 1
                        PBar.Value = i + 1
                        strStudentsToExport += "<BB_User>" & vbCrLf & _
                                                "<BB_User_Id>" & System.Security.SecurityElement.Escape(pStuds(i).BBUID) & "</BB_User_Id>" & vbCrLf

                        'Set up the score and email for this grade column
                        If chkAddGrade.Checked = True Then
                            ' A score of "-" is sent as an empty Score element.
                            If pStuds(i).Score = "-" Then
                                strStudentsToExport += "<Score></Score>" & vbCrLf
                            Else
                                strStudentsToExport += "<Score>" & System.Security.SecurityElement.Escape(pStuds(i).Score) & "</Score>" & vbCrLf
                            End If

                            ' The same column header and maximum are repeated under every user.
                            strStudentsToExport += "<Gradebook_Header>" & System.Security.SecurityElement.Escape(txtCol.Text) & "</Gradebook_Header>" & vbCrLf
                            strStudentsToExport += "<Max_Value>" & System.Security.SecurityElement.Escape(txtMax.Text) & "</Max_Value>" & vbCrLf

                        Else
                            ' Without the grade option, empty elements are still written, so every
                            ' BB_User element has the same set of children.
                            strStudentsToExport += "<Score></Score>" & vbCrLf
                            strStudentsToExport += "<Gradebook_Header></Gradebook_Header>" & vbCrLf
                            strStudentsToExport += "<Max_Value></Max_Value>" & vbCrLf
                        End If
                        Dim stringTop As String = ""
                        Dim stringBottom As String = ""
                        'If checked, and the common message is not blank, build the message
                        If chkCmnMsg.Checked = True And txtCmnMsg.Text <> "" Then
                            If rdTop.Checked Then
                                stringTop = txtCmnMsg.Text & vbCrLf & vbCrLf
                            ElseIf rdBottom.Checked Then
                                stringBottom = vbCrLf & txtCmnMsg.Text & vbCrLf
                            End If
                        End If
                        If chkReports.Checked = True Then
                            ' The subject combines first and last name, course name and
                            ' sessionDate's short date, and the whole subject text is escaped as
                            ' one value.
                            strStudentsToExport = strStudentsToExport & "<Email>" & vbCrLf & _
                            "<Subject>" & System.Security.SecurityElement.Escape("DraleZa report for " & pStuds(i).fName & " " & pStuds(i).lName & " in " & lstCourses.SelectedItem & " for " & sessionDate.ToShortDateString()) & "</Subject>" & vbCrLf & _
                            "<From>" & System.Security.SecurityElement.Escape(txtYourEmail.Text) & "</From>" & vbCrLf & _
                            "<Content>" & System.Security.SecurityElement.Escape(stringTop & sAr(i) & stringBottom) & "</Content>" & vbCrLf & _
                            "</Email>" & vbCrLf

                        Else
                            ' Empty email elements keep the user element's shape when no reports
                            ' are sent.
                            strStudentsToExport += "<Email>" & vbCrLf & "<Subject></Subject>" & vbCrLf & "<From></From>" & vbCrLf & "<Content></Content>" & vbCrLf & "</Email>" & vbCrLf

                        End If

                        strStudentsToExport += "</BB_User>" + vbCrLf

                    Next

                    If chkReports.Checked = False And chkAddGrade.Checked = False Then
                        ' With neither option checked, the user is asked whether to go on. No
                        ' keeps them on this step. Yes skips the upload entirely and continues to
                        ' the success message and close.
                        If MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgNoOptionsChecked"), MsgBoxStyle.YesNo, "DraleZa") = MsgBoxResult.No Then
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    Else
                        ' The closing tags are added only on the upload path, completing the
                        ' document sent to exportGrades.
                        strStudentsToExport += "</BB_Users>" & vbCrLf & "</DraleZa_BB>"
                        Try
                            ' Any exception from exportGrades shows the upload error and keeps the
                            ' user on this step so they can retry.
                            Dim dRet As String = bbtp.exportGrades(strStudentsToExport)
                        Catch ex As Exception
                            lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-ErrUpload")
                            lblWarning4.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End Try

                    End If
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    lblWarning4.Visible = False
                    MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgExpSuccess"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "DraleZa")
                    ' A finished export closes the wizard after the success message.
                    Me.Close()
                End If
            End If
        End If

        ' Reached by every step that did not exit early; this re-enables the buttons disabled at
        ' the top of the handler.
        btnBack.Enabled = True
        btnNext.Enabled = True

        ' The step only advances on success. Failure paths exited earlier, so after a failure
        ' curStep still names the step that failed.
        curStep += 1

    End Sub

End Class
