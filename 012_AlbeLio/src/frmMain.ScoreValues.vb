' Keeps six grade-boundary drop-downs in descending order, stores export settings and rebuilds the
' export preview, emails session files, deletes saved export schemes, and sets start-up defaults
' for the form. The state shared across these handlers is the m_tExport settings record, the
' m_bDataLoaded and m_bChanged flags, and the m_tScale thresholds. Each export option handler
' writes one field of m_tExport. It then calls BuildExport(True), but only once m_bDataLoaded is
' set, so changing options before data is loaded only records the choice. InitValues sets the
' defaults that these handlers later overwrite.
Imports Microsoft.Office.Core
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds each drop-down's item list from the top box (txtScale5) down to the bottom box
    ''' (txtScale0). Each list runs from one below the value of the box above it down to one above
    ''' the value of the box below it, both ends excluded. Because the boxes are rebuilt in order,
    ''' each list reads the freshly rebuilt box above it. For example, with txtScale5 = 95 and
    ''' txtScale3 = 70, txtScale4 gets 94 down to 71.
    ''' </summary>
    Private Sub ChangeScoreValues()
        ' Handles the adjustment of scoring values
        ' Make sure in proper order
        Try

            ' iCtrl counts down from the upper limit, and iMin is the exclusive lower limit, so
            ' iMin itself is never added.
            Dim iCtrl As Integer, iMin As Integer

            ' The Text values are converted implicitly from String to Integer. A blank or
            ' non-numeric value throws here or at any later conversion, and the empty Catch then
            ' skips every list not yet rebuilt.
            iMin = txtScale4.Text
            ' The top box is capped at 100 regardless of its own current value, so with txtScale4
            ' = 90 it gets 100 down to 91.
            iCtrl = 100

            txtScale5.Items.Clear()
            Do While iMin < iCtrl
                txtScale5.Items.Add(iCtrl)
                iCtrl = iCtrl - 1
            Loop

            iMin = txtScale3.Text
            iCtrl = txtScale5.Text - 1

            txtScale4.Items.Clear()
            Do While iMin < iCtrl
                txtScale4.Items.Add(iCtrl)
                iCtrl = iCtrl - 1
            Loop

            iMin = txtScale2.Text
            iCtrl = txtScale4.Text - 1

            txtScale3.Items.Clear()
            Do While iMin < iCtrl
                txtScale3.Items.Add(iCtrl)
                iCtrl = iCtrl - 1
            Loop

            iMin = txtScale1.Text
            iCtrl = txtScale3.Text - 1

            txtScale2.Items.Clear()
            Do While iMin < iCtrl
                txtScale2.Items.Add(iCtrl)
                iCtrl = iCtrl - 1
            Loop

            iMin = txtScale0.Text
            iCtrl = txtScale2.Text - 1

            txtScale1.Items.Clear()
            Do While iMin < iCtrl
                txtScale1.Items.Add(iCtrl)
                iCtrl = iCtrl - 1
            Loop

            ' iMin is -1 so that the bottom box's list reaches 0 inclusive. For example, txtScale1
            ' = 60 gives 59 down to 0.
            iMin = -1
            iCtrl = txtScale1.Text - 1

            txtScale0.Items.Clear()
            Do While iMin < iCtrl
                txtScale0.Items.Add(iCtrl)
                iCtrl = iCtrl - 1
            Loop

        Catch
        End Try

        ' Set after the Try block, so the settings are flagged as changed even when a conversion
        ' failed partway through.
        m_bChanged = True

    End Sub

    ''' <summary>
    ''' Clicking any of the six boxes rebuilds all six lists from the boxes' current values, so a
    ''' list always reflects its neighbours at the moment it is opened.
    ''' </summary>
    Private Sub txtScale5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale5.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale4.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale3.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale2.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale1.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale0.Click
        ChangeScoreValues()
    End Sub

    Private Sub optDelFor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDelFor.CheckedChanged
        ' CheckedChanged also fires when the button is cleared. The Checked test limits the work
        ' to the moment delimited mode is selected.
        If optDelFor.Checked Then

            m_tExport.DelimiterFormat = True

            ' Only one of the two option panels is usable at a time, matching the DelimiterFormat
            ' flag just set.
            pnlDelimiter.Enabled = True
            pnlFixed.Enabled = False

            ' The separator comes from whichever delimiter radio button is checked. If none is
            ' checked, Delimiter keeps its previous value. The custom choice (optDelimiter4)
            ' copies txtDelimiter.Text exactly as typed, with no trimming or length check.
            If optDelimiter0.Checked Then
                m_tExport.Delimiter = ","
            End If

            If optDelimiter1.Checked Then
                m_tExport.Delimiter = ";"
            End If

            If optDelimiter2.Checked Then
                m_tExport.Delimiter = vbTab
            End If

            If optDelimiter3.Checked Then
                m_tExport.Delimiter = " "
            End If

            If optDelimiter4.Checked Then
                m_tExport.Delimiter = txtDelimiter.Text
            End If

            If m_bDataLoaded Then
                BuildExport(True)
                ' DoEvents lets the form repaint after the rebuild before the handler returns.
                Application.DoEvents()
            End If

        End If
    End Sub

    Private Sub optFixWid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFixWid.CheckedChanged
        If optFixWid.Checked Then

            ' In fixed-width mode the width is not stored as a number. Delimiter holds a run of
            ' spaces: 5, 10, 15 or 20 for optFixed0 to optFixed3, or the text of txtFixed for the
            ' custom choice.
            m_tExport.DelimiterFormat = False

            pnlFixed.Enabled = True
            pnlDelimiter.Enabled = False

            If optFixed0.Checked Then m_tExport.Delimiter = "     "
            If optFixed1.Checked Then m_tExport.Delimiter = "          "
            If optFixed2.Checked Then m_tExport.Delimiter = "               "
            If optFixed3.Checked Then m_tExport.Delimiter = "                    "
            If optFixed4.Checked Then m_tExport.Delimiter = txtFixed.Text

            If m_bDataLoaded Then
                BuildExport(True)
                Application.DoEvents()
            End If

        End If
    End Sub

    Private Sub lblEmailFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEmailFile.Click
        Dim oList As ListView
        Dim sDir As String

        ' Ignores the click entirely while m_bOnHold is set.
        If m_bOnHold Then Exit Sub

        If optSessions.Checked Then
            oList = SessionView
            sDir = m_sMyDocs & "\Sessions\"
        Else
            oList = BackupView
            sDir = m_sMyDocs & "\Sessions\Backup\"
        End If

        ' Turns the label blue as click feedback. DoEvents plus the 200 ms sleep makes the colour
        ' change visible before SendIt runs.
        lblEmailFile.ForeColor = Color.FromKnownColor(KnownColor.Blue)

        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        ' Just send the file
        If Trim(TxtEmail.Text) = "" Then
            MsgBox(DISPLAYTEXT("lblEClkNoAdd"), MsgBoxStyle.OkOnly, DISPLAYTEXT("Turning"))
            Exit Sub
        End If


        If EmailSessionView.Items.Count = 0 Then
            MsgBox(DISPLAYTEXT("lblEClkNoSess"), MsgBoxStyle.OkOnly, DISPLAYTEXT("Turning"))
            Exit Sub
        End If

        SendIt()

        lblEmailFile.ForeColor = Color.Black

    End Sub

    Private Sub ToolBar3_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar3.ButtonClick
        Dim bReload As Boolean = False
        Dim i As Integer

        ' A button tagged "Open Scheme" reloads the scheme list. Any other button deletes the
        ' selected schemes, each stored as a file named after the item text in the Export Schemes
        ' folder under m_sMyDocs.
        If e.Button.Tag = "Open Scheme" Then
            LoadSchemes()

        Else
            If SchemeView.SelectedItems.Count > 0 Then

                For i = 0 To SchemeView.SelectedItems.Count - 1
                    ' The scheme currently in use (m_sCurScheme) is never deleted. The user gets a
                    ' message for it instead.
                    If SchemeView.SelectedItems.Item(i).Text <> m_sCurScheme Then
                        ' m_bInDelete guards against re-entry, because the DoEvents call below can
                        ' process another toolbar click mid-delete. A second click just beeps and
                        ' returns.
                        If m_bInDelete Then
                            Beep()
                            Exit Sub
                        End If

                        m_bInDelete = True
                        System.IO.File.Delete(m_sMyDocs & "\Export Schemes\" & SchemeView.SelectedItems.Item(i).Text)

                        Application.DoEvents()
                        ' FillSchemes refreshes the scheme list after each file removal.
                        FillSchemes()
                        m_bInDelete = False
                    Else
                        MsgBox(DISPLAYTEXT("TB3ClkCInUse"), MsgBoxStyle.Information, DISPLAYTEXT("TB3ClkDataExp"))
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the form to its start-up state. It resets the step and participant counters, the
    ''' text tables, the scoring scale, the export defaults and the loaded-data flags, and it
    ''' empties the data arrays.
    ''' </summary>
    Public Sub InitValues()
        ' Initializes values on start up
        Dim i As Integer

        m_bCancelReport = False
        m_iCurStep = 0
        m_lPartNum = 0

        ' "none" marks that no export scheme is in use yet.
        m_sCurScheme = "none"

        ' Information step text for each of the steps
        m_iStepText(0) = DISPLAYTEXT("InitValsSel2Incl")
        ' m_iStepText is indexed 0 to 3, one entry per wizard step, while the participant tables
        ' below use indexes 1 to 19.
        m_iStepText(1) = DISPLAYTEXT("InitValsData")
        m_iStepText(2) = DISPLAYTEXT("InitValsOrderDelim")
        m_iStepText(3) = DISPLAYTEXT("InitValsFinalVerif")

        ' Participant information designations
        m_sParticipantInfo(1) = DISPLAYTEXT("Keypad")
        m_sParticipantInfo(2) = DISPLAYTEXT("Comport")
        m_sParticipantInfo(3) = DISPLAYTEXT("LName")
        m_sParticipantInfo(4) = DISPLAYTEXT("FName")
        m_sParticipantInfo(5) = DISPLAYTEXT("ID")
        m_sParticipantInfo(6) = DISPLAYTEXT("Team")
        m_sParticipantInfo(7) = DISPLAYTEXT("Wt")
        m_sParticipantInfo(8) = DISPLAYTEXT("Add1")
        m_sParticipantInfo(9) = DISPLAYTEXT("Add2")
        m_sParticipantInfo(10) = DISPLAYTEXT("City")
        m_sParticipantInfo(11) = DISPLAYTEXT("State")
        m_sParticipantInfo(12) = DISPLAYTEXT("Zip")
        m_sParticipantInfo(13) = DISPLAYTEXT("CoTitle")
        m_sParticipantInfo(14) = DISPLAYTEXT("Co")
        m_sParticipantInfo(15) = DISPLAYTEXT("Phone1")
        m_sParticipantInfo(16) = DISPLAYTEXT("Phone2")
        m_sParticipantInfo(17) = DISPLAYTEXT("Fax")
        m_sParticipantInfo(18) = DISPLAYTEXT("E-Add")
        m_sParticipantInfo(19) = DISPLAYTEXT("Country")

        ' Default Scoring Values
        m_tScale.Max = 100
        m_bReLoadTotal = True
        m_dTotal = 0
        ' Default Export Values

        m_tExport.ScoreFormat = 1
        ' The delimited or fixed-width flag follows the radio button's current state instead of a
        ' fixed default.
        m_tExport.DelimiterFormat = optDelFor.Checked   'Checked
        m_tExport.Qualifier = """"
        m_tExport.JoinDelimiter = " "
        m_tExport.JustCorrect = False
        m_tExport.ShowAnswers = True
        m_tExport.HorizontalResults = True
        m_tExport.Questions = True
        m_tExport.Participants = True
        m_tExport.Responses = True
        m_tExport.CalculateType = 1

        m_bChanged = True
        m_bUseOrder = False

        m_bDataLoaded = False

        ' The default grade bands start D at 60, C at 70, B at 80 and A at 90, out of a maximum
        ' and total of 100.
        m_tScale.DLow = 60
        m_tScale.CLow = 70
        m_tScale.BLow = 80
        m_tScale.ALow = 90
        m_tScale.Max = 100
        m_tScale.TotalPoints = 100

        ' Clears all 19 participant-field selections, matching indexes 1 to 19 of
        ' m_sParticipantInfo.
        For i = 1 To 19
            m_bParticipantInfo(i) = False
        Next

        m_tExInfo.QnALoaded = False
        m_tExInfo.PartLoaded = False
        m_tExInfo.ScoresLoaded = False

        ' ReDim without Preserve discards any previously loaded questions and participants,
        ' leaving a single empty slot.
        ReDim m_tQnA(0)
        ReDim m_tPList(0)

        ' Leaves 33 empty response slots, indexed 0 to 32.
        ReDim m_tResponses(32)

        'Build Information Definitions if it does not exist
        Try

            ' The two collections receive the same 19 field-name and display-label pairs in
            ' opposite argument order, giving a lookup in each direction. Each is filled only when
            ' empty, so repeated calls add no duplicates.
            If m_oHeaderDefs.Count = 0 Then
                m_oHeaderDefs.Add("location", DISPLAYTEXT("Loc"))
                m_oHeaderDefs.Add("unitid", DISPLAYTEXT("Dev#"))
                m_oHeaderDefs.Add("firstname", DISPLAYTEXT("FName"))
                m_oHeaderDefs.Add("lastname", DISPLAYTEXT("LName"))
                m_oHeaderDefs.Add("weight", DISPLAYTEXT("VoteWeight"))
                m_oHeaderDefs.Add("company", DISPLAYTEXT("Co"))
                m_oHeaderDefs.Add("title", DISPLAYTEXT("title"))
                m_oHeaderDefs.Add("address1", DISPLAYTEXT("address1"))
                m_oHeaderDefs.Add("address2", DISPLAYTEXT("address2"))
                m_oHeaderDefs.Add("city", DISPLAYTEXT("City"))
                m_oHeaderDefs.Add("stateprovince", DISPLAYTEXT("stateprovince"))
                m_oHeaderDefs.Add("zippostalcode", DISPLAYTEXT("zippostalcode"))
                m_oHeaderDefs.Add("country", DISPLAYTEXT("Country"))
                m_oHeaderDefs.Add("phone", DISPLAYTEXT("phone1"))
                m_oHeaderDefs.Add("mobile", DISPLAYTEXT("mobile"))
                m_oHeaderDefs.Add("fax", DISPLAYTEXT("fax"))
                m_oHeaderDefs.Add("email", DISPLAYTEXT("email"))
                m_oHeaderDefs.Add("department", DISPLAYTEXT("department"))
                m_oHeaderDefs.Add("id", DISPLAYTEXT("id"))
            End If
            If m_oHeaderFieldDefs.Count = 0 Then
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("Loc"), "location")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("Dev#"), "unitid")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("FName"), "firstname")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("LName"), "lastname")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("VoteWeight"), "weight")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("Co"), "company")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("title"), "title")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("address1"), "address1")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("address2"), "address2")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("City"), "city")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("stateprovince"), "stateprovince")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("zippostalcode"), "zippostalcode")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("Country"), "country")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("phone1"), "phone")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("mobile"), "mobile")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("fax"), "fax")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("email"), "email")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("department"), "department")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("id"), "id")
            End If
        Catch ex As Exception
            ' An exception from any Add is shown in a message box, and the remaining entries of
            ' that pass are skipped.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub optText0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optText0.CheckedChanged
        'Quotes
        m_tExport.Qualifier = """"

        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optText1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optText1.CheckedChanged
        'apostrophe
        m_tExport.Qualifier = "'"

        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optText2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optText2.CheckedChanged
        'None
        m_tExport.Qualifier = ""

        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub
End Class
