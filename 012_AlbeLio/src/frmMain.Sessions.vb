' Handles the main form's session and report workflow. Startup picks a folder set from the command
' line and creates the folders. The session list is built from .tpz files, and chosen files are
' copied in under names that do not clash. Report generation runs each checked report node and
' bundles them when more than one is checked. LoadPartInfo reads TPSession.xml from the Current
' Report folder into m_tCurPartList and Partview. LoadResponses then uses that list's LocIndex to
' spread each question's response string into m_tResponses per location. frmMain_Load sets
' USERAPPDATA and m_sMyDocs, which every other method here builds its paths from.
Imports System.IO
Imports System.Xml
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True at once if part info is already loaded; otherwise loads the session XML, fills
    ''' m_tCurPartList and rebuilds Partview, returning False only when the XML load throws.
    ''' </summary>
    Private Function LoadPartInfo() As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim sSettingsPath As String
        Dim xmlSess As XmlDocument
        Dim bPartInfo As Boolean = False

        ' Once PartLoaded is set, later calls skip the reload, so Partview keeps whatever checks
        ' the user has made since.
        If m_tExInfo.PartLoaded Then
            Return (True)
        End If

        sSettingsPath = USERAPPDATA & "\Current Report"
        xmlSess = New XmlDocument

        Try
            'Load the Session xml file
            xmlSess.Load(sSettingsPath & "\TPSession.xml")

        Catch e As Exception
            ' If the load fails, the message is shown, the steps below are skipped and PartLoaded
            ' stays clear.
            MessageBox.Show(e.ToString)
            xmlSess = Nothing
        End Try

        If Not xmlSess Is Nothing Then
            ' The flag is set as soon as the XML loads, before the list is filled.
            m_tExInfo.PartLoaded = True
            'Informational question part info
            m_tCurPartList.Clear()
            FillPartInfo(m_tCurPartList, xmlSess)

            Partview.Items.Clear()
            ' The list is hidden while items are added so it is not redrawn once per item; it is
            ' shown again after the loop.
            Partview.Visible = False

            For i = 0 To m_tCurPartList.HeaderIndex.Count - 1
                Partview.Items.Add(m_tCurPartList.HeaderIndex(i))
                ' Tag keeps the item's position in HeaderIndex.
                Partview.Items(i).Tag = i
                ' With scheme "none" every header except "Location" starts checked; with any other
                ' scheme only headers named in m_bPartCheckedFields are checked. For example,
                ' headers {"Location","Name"} under "none" check only "Name".
                If (m_sCurScheme = "none" And m_tCurPartList.HeaderIndex(i) <> "Location") Then
                    Partview.Items(i).Checked = True
                ElseIf m_sCurScheme <> "none" Then
                    If (Not m_bPartCheckedFields Is Nothing) Then
                        ' Each header is compared with every saved name; a name listed twice just
                        ' sets Checked twice.
                        For j = 0 To UBound(m_bPartCheckedFields)
                            If Partview.Items(i).Text = m_bPartCheckedFields(j) Then
                                Partview.Items(i).Checked = True
                            End If
                        Next j
                    End If 'Not m_bPartCheckedFields is Nothing
                End If
            Next i

            Partview.Visible = True
            Partview.Refresh()
            bPartInfo = True
        End If

        xmlSess = Nothing
        Return (bPartInfo)
    End Function


    'START TKT 2490
    Private Function LoadResponses() As Boolean
        ' Each m_tQnA(i).Responses holds "/"-separated records of the form
        ' "location,startKey,endKey,data", with data ";"-separated, one value per key. For each
        ' record it finds the location, grows that location's PartResps so index endKey+1 exists,
        ' and appends one entry per value to PartResps(key).Responses, padding so entry i-1
        ' belongs to question i. It returns True in every case that completes.
        Dim sDRsp() As String
        Dim sRsps() As String
        Dim sData() As String
        Dim i As Long
        Dim j As Long
        Dim k As Long
        Dim lPos As Long
        Dim lCurLoc As Long
        Dim lCurStudent As Long
        Dim lResponse As Long
        Dim bResponses As Boolean

        ' Column 1 holds the PartResps upper bound already set for each location row, with -1
        ' meaning not sized yet; column 0 is only copied when the table grows.
        Dim lLast(32, 1) As Long

        For i = 1 To 32
            lLast(i, 1) = -1
        Next i

        ' m_tQnA is walked from index 1, so i is the 1-based question number used for padding
        ' below.
        For i = 1 To UBound(m_tQnA)

            Dim sRespVal As String = ""

            ' Empty pieces, such as the one after a trailing "/", are skipped by the check that
            ' follows.
            sDRsp = Split(m_tQnA(i).Responses, "/")

            For j = 0 To UBound(sDRsp)
                If Not sDRsp(j) = "" Then
                    sRsps = Split(sDRsp(j), ",")

                    'Run through each location that has responded
                    lCurLoc = Array.IndexOf(m_tCurPartList.LocIndex, sRsps(0))
                    ' A location index past the table's last row replaces lLast with a larger copy
                    ' whose new rows start at -1. For example, rows 0..32 and lCurLoc 40 give rows
                    ' 0..40 with rows 33..40 set to -1. A location that is not found gives -1 and
                    ' never grows the table.
                    If (lCurLoc > UBound(lLast, 1)) Then
                        Dim lGrown(lCurLoc, 1) As Long
                        For k = 0 To UBound(lLast, 1)
                            lGrown(k, 0) = lLast(k, 0)
                            lGrown(k, 1) = lLast(k, 1)
                        Next k
                        For k = UBound(lLast, 1) + 1 To lCurLoc
                            lGrown(k, 1) = -1
                        Next k
                        lLast = lGrown
                    End If
                    'LR coming from question
                    lResponse = CLng(sRsps(1))
                    ' Remove all line breaks, this is necessary so that even if a user
                    ' enters a line break in a long response question, it will not mess
                    ' with how the data is encoded, this is the cause of NER bug
                    sRsps(3) = Replace(sRsps(3), vbCrLf, " ")
                    ' Tabs are flattened too, and both replacements happen before the ";" split,
                    ' so each value stays one entry.
                    sRsps(3) = Replace(sRsps(3), vbTab, " ")

                    ' A trailing ";" leaves an empty last piece, which the loop skips by stopping
                    ' at UBound - 1. For example, "1;2;" gives {"1","2",""} and k runs over 0 and
                    ' 1.
                    sData = Split(sRsps(3), ";")
                    ' Records for a location that is not in LocIndex are skipped entirely.
                    If Not lCurLoc = -1 Then
                        'Else use the current response info for the location
                        If ((CDbl(sRsps(2)) + 1) > lLast(lCurLoc, 1)) Then
                            'This is the response key
                            'Note that this only applies to student segmentation and
                            'not the section (for non-location reports).
                            m_tResponses(lCurLoc).StartKey = CInt(sRsps(1))
                            m_tResponses(lCurLoc).EndKey = CInt(sRsps(2))
                            m_tResponses(lCurLoc).HasResponses = True
                            ' ReDim Preserve keeps entries already written, and only a record
                            ' whose endKey+1 exceeds the stored bound gets here. For example,
                            ' endKey 5 sets bound 6, and a later endKey 3 (4 > 6 is false) leaves
                            ' the array, StartKey and EndKey unchanged.
                            ReDim Preserve m_tResponses(lCurLoc).PartResps(CDbl(sRsps(2)) + 1)
                            ' The new bound is recorded so later records for this location cannot
                            ' shrink the array.
                            lLast(lCurLoc, 1) = CDbl(sRsps(2)) + 1
                        End If

                        'Now that we have the proper section/student
                        'run through the parts of the response
                        For k = 0 To UBound(sData) - 1
                            ' Entry i - 1 of a device is question i's: an earlier question the
                            ' device has no entry for gets the no-response entry "-;".
                            Do While UBound(Split(m_tResponses(lCurLoc).PartResps(lResponse).Responses, ";")) < i - 1
                                ' Example: for question 3 with Responses "1;", Split gives
                                ' {"1",""} (UBound 1 < 2), so "-;" is added to make "1;-;" (UBound
                                ' 2) and the loop stops; this question's value then becomes the
                                ' third entry.
                                m_tResponses(lCurLoc).PartResps(lResponse).Responses &= "-;"
                            Loop
                            Select Case m_tQnA(i).SlideType
                                ' Text answers are stored as received, after the line-break and
                                ' tab replacement above.
                                Case "E", "F"
                                    'Question type is essay
                                    m_tResponses(lCurLoc).PartResps(lResponse).Responses = _
                                        m_tResponses(lCurLoc).PartResps(lResponse).Responses & _
                                        sData(k) & ";"

                                ' Slide type "M" always stores the no-response entry "-;",
                                ' whatever the data holds.
                                Case "M"
                                    'Question type is Multiple Choice
                                    ' Not currently populated by draleza.
                                    ' Will always be blank for now...
                                    m_tResponses(lCurLoc).PartResps(lResponse).Responses = _
                                        m_tResponses(lCurLoc).PartResps(lResponse).Responses & _
                                        "-" & ";"

                                Case Else
                                    'Question type is something other than essay or Multiple Choice
                                    If IsNumeric(sData(k)) Then
                                        ' A single digit is stored as it is, except that 0 becomes
                                        ' 10 when the question is not zero-based; for example, "0"
                                        ' is stored as "10;".
                                        If Len(sData(k)) = 1 Then
                                            lCurStudent = sData(k)
                                            'Add a check for responses from a question that is displayed as 0 based
                                            If Not m_tQnA(i).ZeroBased And lCurStudent = 0 Then
                                                lCurStudent = 10
                                            End If
                                            m_tResponses(lCurLoc).PartResps(lResponse).Responses = _
                                                m_tResponses(lCurLoc).PartResps(lResponse).Responses & _
                                                lCurStudent & ";"
                                        Else
                                            ' A longer numeric value is treated as one choice per
                                            ' character and joined with commas. For example, "103"
                                            ' on a question that is not zero-based becomes
                                            ' "1,10,3;". Val of a non-digit character such as a
                                            ' sign or a point gives 0 and is then handled like the
                                            ' digit 0.
                                            sRespVal = ""
                                            For lPos = 1 To Len(sData(k))
                                                lCurStudent = Val(Mid(sData(k), lPos, 1))
                                                'Add a check for responses from a question that is displayed as 0 based
                                                If Not m_tQnA(i).ZeroBased And lCurStudent = 0 Then
                                                    lCurStudent = 10
                                                End If
                                                sRespVal = sRespVal & lCurStudent & ","
                                            Next lPos
                                            ' Len is at least 2 here, so at least one digit and
                                            ' its comma exist before the last comma is cut.
                                            sRespVal = sRespVal.Substring(0, sRespVal.Length - 1)       'remove last delimiter
                                            m_tResponses(lCurLoc).PartResps(lResponse).Responses = _
                                                        m_tResponses(lCurLoc).PartResps(lResponse).Responses & _
                                                        sRespVal & ";"
                                        End If
                                    Else
                                        'Somehow there's an item in the response list that is neither
                                        'numeric nor blank. So let's be generous and use that as a signal
                                        'that there is no response from this part. Default to essay?????
                                        m_tResponses(lCurLoc).PartResps(lResponse).Responses = _
                                                        m_tResponses(lCurLoc).PartResps(lResponse).Responses & _
                                                        "-" & ";"
                                    End If

                            End Select

                            ' Consecutive values go to consecutive slots: a record with start key
                            ' 4 and three values fills PartResps 4, 5 and 6.
                            lResponse = lResponse + 1
                        Next k
                    End If

                End If
            Next j
        Next i

        bResponses = True
        LoadResponses = bResponses
    End Function
    'END TKT 2490

    Private Sub LoadBonusView()
        ' Lists in Bonusview each checked QuestionView question that has at least one answer with
        ' a non-empty AnswerVal, and marks scores as loaded. QuestionView item i matches m_tQnA(i
        ' + 1).
        Dim i As Integer
        Dim iCurItem As Integer
        Dim bIsNormal As Boolean

        iCurItem = 0
        m_tExInfo.ScoresLoaded = True
        Bonusview.Items.Clear()
        Bonusview.Visible = False
        For i = 0 To QuestionView.Items.Count - 1
            If (QuestionView.Items(i).Checked = True) Then

                'Does this question have bonus points??????????????

                Dim j As Integer
                bIsNormal = False
                ' The scan stops at the first answer carrying a value; a question whose answers
                ' all have empty values is left out.
                For j = 1 To m_tQnA(i + 1).AnswerCnt
                    If m_tQnA(i + 1).Answers(j).AnswerVal <> "" Then
                        bIsNormal = True
                        Exit For
                    End If
                Next j

                If bIsNormal Then
                    ' Items show "n.  question" with image 14, and Tag holds the 1-based question
                    ' number. Skipped questions leave gaps in i, so iCurItem tracks the index of
                    ' the item just added. Each item starts unchecked.
                    Bonusview.Items.Add((i + 1) & ".  " & m_tQnA(i + 1).Question, 14)
                    Bonusview.Items(iCurItem).Tag = i + 1
                    Bonusview.Items(iCurItem).Checked = False
                    iCurItem = iCurItem + 1
                End If

            End If
        Next
        Bonusview.Refresh()
        Bonusview.Visible = True
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim sCmdLine() As String

        'see if we have any command line out of the ordinary
        sCmdLine = System.Environment.GetCommandLineArgs
        ' An argument exactly equal to "/xl" (case-sensitive, in any position) switches the form
        ' to the alternate folder set, title and startup step.
        If sCmdLine.Length > 0 Then
            For i = 0 To sCmdLine.Length - 1
                If sCmdLine(i).ToString = "/xl" Then
                    bFromXL = True
                End If
            Next
        End If

        ' Each mode has its own ApplicationData and MyDocuments folders, and every other path in
        ' this form is built from these two values.
        If bFromXL Then
            USERAPPDATA = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\Turning eXtended Learning"
            m_sMyDocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Turning eXtended Learning"
        Else
            USERAPPDATA = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
            m_sMyDocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\DraleZa"
        End If

        ' CreateDirectory also creates any missing parent folders.
        If Not System.IO.Directory.Exists(m_sMyDocs) Then
            System.IO.Directory.CreateDirectory(m_sMyDocs)
        End If

        SetText()

        If bFromXL Then
            Me.Text = "Turning eXtended Learning - " & DISPLAYTEXT(Me.Name)
        Else
            Me.Text = "DraleZa - " & DISPLAYTEXT(Me.Name)
        End If
        optGenerateReports.Checked = True
        lblStepChoice.Text = optGenerateReports.Text
        ' The process list includes this process, so UBound gives the number of other processes
        ' with the same name; when there are any, ActivatePrevInstance gets the title just set.
        Dim PreviousInstances As Integer = UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName))
        If PreviousInstances > 0 Then
            Call ActivatePrevInstance(Me.Text)
        End If

        ' CopySession and FillSessions read and write these Sessions and Backup folders.
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Sessions") Then
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions")
        End If
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Sessions\Backup") Then
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions\Backup")
        End If

        'Default schemes are now compressed for installer space considerations.
        'decompress if the destination folder does not exist:
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Export Schemes") Then
            ' The folder is created before the unzip, so if unzipping fails it is not tried again
            ' at the next start, because the folder then exists.
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Export Schemes")
            ' The Chilkat Zip component opens the "schemes" archive next to the executable and
            ' extracts it into the new folder.
            Dim zipSchems As New Chilkat.Zip
            zipSchems.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")

            zipSchems.OpenZip(System.Windows.Forms.Application.StartupPath & "\schemes")
            zipSchems.Unzip(m_sMyDocs & "\Export Schemes")
            zipSchems.CloseZip()
            zipSchems = Nothing
        End If

        ' LoadPartInfo reads from Current Report and GenerateReport writes reports to it.
        If Not System.IO.Directory.Exists(USERAPPDATA & "\Current Report") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Current Report")
        End If

        If Not System.IO.Directory.Exists(USERAPPDATA & "\Current Session") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Current Session")
        End If

        If Not System.IO.Directory.Exists(USERAPPDATA & "\Temp") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
        End If

        If Not System.IO.Directory.Exists(USERAPPDATA & "\Bundle") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Bundle")
        End If

        btnBack.Enabled = False

        ' In /xl mode the form goes straight to the report step with Back disabled.
        If bFromXL Then
            lblStepChoice.Text = DISPLAYTEXT.Item("optGenerateReports").ToString
            Call ChangeStep(True)
            btnBack.Enabled = False
        Else
            ' Outside /xl mode these buttons are stacked at BtnExtractSessionXML's position so
            ' they all take one spot on the form.
            BtnExtractPPP.Top = BtnExtractSessionXML.Top
            BtnExtractPPP.Left = BtnExtractSessionXML.Left
            BtnExportSessionData.Top = BtnExtractSessionXML.Top
            BtnExportSessionData.Left = BtnExtractSessionXML.Left
            BtnMerge.Top = BtnExtractSessionXML.Top
            BtnMerge.Left = BtnExtractSessionXML.Left
            BtnExtractPartList.Top = BtnExtractSessionXML.Top
            BtnExtractPartList.Left = BtnExtractSessionXML.Left
        End If

        If sCmdLine.Length > 0 Then
            tmrCmdLine.Enabled = True
        End If

        m_bReportGenerated = False

        ' m_frmMain is set to this form as the last step of loading.
        m_frmMain = Me
    End Sub

    Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged
        ' Nothing happens until m_bInitialized is set.
        If Not m_bInitialized Then
        Else
            If optSessions.Checked Then
                SessionView.Visible = True
                ' BackupView is hidden before FillSessions because FillSessions picks the folder
                ' by BackupView.Visible; called in the other order it would list the Backup folder
                ' into SessionView.
                BackupView.Visible = False
                BtnClearBkUpSession.Visible = False
                Call FillSessions()
                If m_sCurSession <> "" Then
                    ' When the session is the current one and any of the five step options is
                    ' checked, a red "current session" row dated today is put at the top and
                    ' selected.
                    If m_sCurSession = DISPLAYTEXT.Item("CurSess") Then
                        If Not optGenerateReports.Checked And Not optExtractPartList.Checked And Not optExport.Checked _
                            And Not optMerge.Checked And Not optExtractXML.Checked Then
                        Else
                            Dim tViewItem As New System.Windows.Forms.ListViewItem
                            tViewItem = Me.SessionView.Items.Insert(0, DISPLAYTEXT.Item("ChgStepCurSess"), 10)
                            tViewItem.Tag = "Current Session"
                            tViewItem.SubItems.Add(Convert.ToString(Format(Date.Today, "short date")))
                            tViewItem.ForeColor = Color.Red
                            tViewItem.Selected = True
                        End If 'Not optGenerateReports.Checked amd not OptExtract...
                    End If
                End If 'm_sCurSession <> ""
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for one or more .tpz files, copies each into the sessions folder, refreshes the list
    ''' and selects the last file loaded; m_bOnHold stays set until the method ends or the dialog is
    ''' cancelled.
    ''' </summary>
    Private Sub LoadSession()
        Dim sFile As String
        Dim sFiles() As String
        Dim i As Integer
        Dim sLoadFile As String
        Dim lCurIndex As Long
        Dim sSourcePath As String

        m_bOnHold = True

        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        OpenFileDialog1.Title = DISPLAYTEXT.Item("LoadTPSess")
        OpenFileDialog1.DefaultExt = ".tpz"
        OpenFileDialog1.Filter = DISPLAYTEXT.Item("LoadTPSessTPSess") & " (*.tpz) |*.tpz"
        OpenFileDialog1.FilterIndex = 0
        OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        If (OpenFileDialog1.ShowDialog = DialogResult.Cancel) Then
            m_bOnHold = False
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        'open each file
        sFiles = OpenFileDialog1.FileNames
        ' UBound 0 means exactly one file was chosen.
        If UBound(sFiles) = 0 Then
            sFile = OpenFileDialog1.FileName
            sFile = sFile.Substring(sFile.LastIndexOfAny("\/") + 1)
            ' CopySession returns a new name only when it had to rename the copy; otherwise it
            ' returns Nothing and the plain file name is used.
            sLoadFile = CopySession(sFiles(0), sFile)
            If sLoadFile Is Nothing Then
                sLoadFile = sFile
            End If
            sSourcePath = OpenFileDialog1.FileName
        Else
            For i = 0 To UBound(sFiles)
                sFile = sFiles(i)
                sFile = sFile.Substring(sFile.LastIndexOfAny("\/") + 1)
                ' With several files, only the last one's name is kept for selection; if it was
                ' not renamed the full path is kept and trimmed to the file name in the match
                ' below.
                If i = UBound(sFiles) Then
                    sLoadFile = CopySession(sFiles(i), sFile)
                    If sLoadFile Is Nothing Then
                        sLoadFile = sFiles(i)
                    End If
                Else
                    CopySession(sFiles(i), sFile)
                End If

                If i = 1 Then
                    sSourcePath = sFiles(i)
                End If
            Next i
        End If

        ' The list is rebuilt so the copied files appear; the loop then selects the first item
        ' whose text matches and stops there.
        Call FillSessions()
        'Find the item that includes the name
        For i = 0 To SessionView.Items.Count - 1
            ' sLoadFile may be a bare file name or a full path; taking the text after the last
            ' backslash or slash matches either against the item text.
            If SessionView.Items(i).Text = sLoadFile.Substring(sLoadFile.LastIndexOfAny("\/") + 1) Then
                SessionView.Items(i).Selected = True
                lCurIndex = i
                Exit For
            Else
                SessionView.Items(i).Selected = False
            End If
        Next i

        Me.Cursor = Cursors.Default
        Application.DoEvents()
        m_bOnHold = False

    End Sub

    ''' <summary>
    ''' Copies a session file into the Backup folder if BackupView is visible, else into Sessions.
    ''' If the name is taken, the "copy of" display text and a space are added in front again and
    ''' again until the name is free. For example, with "a.tpz" and "X a.tpz" both present it writes
    ''' "X X a.tpz". It returns that new name, or Nothing when no rename was needed.
    ''' </summary>
    Private Function CopySession(ByVal SourcePath As String, ByVal SessionName As String) As String
        Dim sFileCopy As String
        Dim bExists As Boolean
        Dim sCopyPath As String

        sCopyPath = IIf(BackupView.Visible, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")
        If System.IO.File.Exists(sCopyPath & "\" & SessionName) = True Then
            bExists = True
            sFileCopy = DISPLAYTEXT.Item("CpySessCpyOf") & " " & SessionName
            Do While System.IO.File.Exists(sCopyPath & "\" & sFileCopy)
                sFileCopy = DISPLAYTEXT.Item("CpySessCpyOf") & " " & sFileCopy
            Loop
            System.IO.File.Copy(SourcePath, sCopyPath & "\" & sFileCopy, True)
        Else
            System.IO.File.Copy(SourcePath, sCopyPath & "\" & SessionName, True)
        End If
        Return (sFileCopy)
    End Function

    ''' <summary>
    ''' Rebuilds SessionView when optSessions is checked, else BackupView, with one row per .tpz
    ''' file and its creation time. The folder is chosen separately by BackupView.Visible. With
    ''' Refresh set, it also adds the red current-session row to SessionView under the same rule as
    ''' the option handler.
    ''' </summary>
    Private Sub FillSessions(Optional ByVal Refresh As Boolean = False)
        Dim i As Integer
        Dim sFiles() As String
        Dim tViewItem As System.Windows.Forms.ListViewItem
        Dim tListView As System.Windows.Forms.ListView

        If optSessions.Checked Then
            tListView = SessionView
        Else
            tListView = BackupView
        End If

        tListView.Items.Clear()
        ' Clearing the sorter keeps items in the order GetFiles returns them instead of re-sorting
        ' on each add.
        tListView.ListViewItemSorter = Nothing
        m_tRepSessions.Total = 0

        Dim sPath As String = IIf(BackupView.Visible, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")
        sFiles = System.IO.Directory.GetFiles(sPath)
        For i = 0 To sFiles.Length - 1
            ' A file name without a "." makes LastIndexOf return -1 and Substring throw; the empty
            ' Catch skips that file. The ".tpz" comparison is case-sensitive.
            Try
                If sFiles(i).Substring(sFiles(i).LastIndexOf(".")) = ".tpz" Then
                    tViewItem = tListView.Items.Add((sFiles(i).Substring(sFiles(i).LastIndexOfAny("\/") + 1)), 10)
                    tViewItem.Name = tViewItem.Text
                    tViewItem.SubItems.Add(Convert.ToString(System.IO.File.GetCreationTime(sFiles(i))))
                End If
            Catch
            End Try
        Next i

        If Refresh = True Then
            If Not m_sCurSession = "" Then
                If m_sCurSession = DISPLAYTEXT.Item("CurSess") Then
                    If Not optGenerateReports.Checked And Not optExtractPartList.Checked And Not optExport.Checked _
                        And Not optMerge.Checked And Not optExtractXML.Checked Then
                    Else
                        tViewItem = Me.SessionView.Items.Insert(0, DISPLAYTEXT.Item("ChgStepCurSess"), 10)
                        tViewItem.Tag = "Current Session"
                        tViewItem.SubItems.Add(Convert.ToString(Format(Date.Today, "short date")))
                        tViewItem.ForeColor = Color.Red
                        tViewItem.Selected = True
                    End If 'Not optGenerateReports.Checked amd not OptExtract...
                End If
            End If
        End If
        tViewItem = Nothing
    End Sub

    ''' <summary>
    ''' Runs each checked report leaf through ReportSelection into the Current Report folder. When
    ''' more than one is checked it works as a bundle, clearing old bundle files first and calling
    ''' MakeBundle at the end. A double-click runs only LeafNode, never as a bundle. The tree, menu
    ''' item and page-break box are disabled while it runs, and m_bBundleCancel is checked between
    ''' reports.
    ''' </summary>
    Private Sub GenerateReport(Optional ByVal bDblClick As Boolean = False, Optional ByRef LeafNode As System.Windows.Forms.TreeNode = Nothing)
        Dim tTopNode As System.Windows.Forms.TreeNode
        Dim tLeafNode As System.Windows.Forms.TreeNode
        Dim bIsBndl As Boolean
        Dim iSelectCnt As Integer
        Dim sTmpDir As String
        Dim sRepDir As String
        Dim tView As System.Windows.Forms.ListView

        sTmpDir = USERAPPDATA & "\Temp"
        sRepDir = USERAPPDATA & "\Current Report"
        bIsBndl = False
        m_bReportGenerated = True
        mnuItemSelNewSess.Enabled = False
        If optSessions.Checked Then
            tView = SessionView
        Else
            tView = BackupView
        End If

        'If only one report is checked, don't create a bundle, even if there was a previous one
        'If on the other hand more than one report is checked, create a new bundle
        m_iReportBundNum = 0 'new file
        BtnGenReport.Text = DISPLAYTEXT.Item("btnCancel")
        ReportTree.Enabled = False
        ChkPrintPageBreaks.Enabled = False
        If bDblClick = False Then
            'Go through the selected reports first
            For Each tTopNode In ReportTree.Nodes
                For Each tLeafNode In tTopNode.Nodes
                    ' Counting stops once a second checked leaf is found, since two are enough to
                    ' decide on a bundle.
                    If iSelectCnt > 1 Then Exit For 'No need to know more than 2 (definitely a bundle)
                    If tLeafNode.Checked Then iSelectCnt += 1
                Next
            Next
            If iSelectCnt > 1 Then
                bIsBndl = True
                DeleteBundleFiles()
            End If

            For Each tTopNode In ReportTree.Nodes
                'toggled this so that the cancel button is reenabled once the report is done generating. 
                If m_bBundleCancel Then Exit For
                For Each tLeafNode In tTopNode.Nodes
                    If m_bBundleCancel Then Exit For
                    If tLeafNode.Checked Then
                        lblCurRep.Text = DISPLAYTEXT.Item("TViewGenerating") & tLeafNode.Text & " " & DISPLAYTEXT.Item("TViewRepEllipsis")
                        ReportSelection(tLeafNode, sRepDir, bIsBndl)
                        lblCurRep.Text = ""
                        m_iReportBundNum = m_iReportBundNum + 1
                    End If
                Next
            Next
        Else
            'DblClk generate report
            lblCurRep.Text = DISPLAYTEXT.Item("TViewGenerating") & LeafNode.Text & " " & DISPLAYTEXT.Item("TViewRepEllipsis")
            ReportSelection(LeafNode, sRepDir, bIsBndl)
            lblCurRep.Text = ""
        End If 'bDblClick = False
        BtnGenReport.Text = DISPLAYTEXT.Item("BtnGenReport")
        mnuItemSelNewSess.Enabled = True

        If bIsBndl And (Not m_bBundleCancel) Then
            MakeBundle()
        Else
            ' A cancelled run deletes bundle files even when only one report was being generated.
            If m_bBundleCancel Then DeleteBundleFiles()
        End If
        m_bOnHold = False
        ReportTree.Enabled = True
        ChkPrintPageBreaks.Enabled = True
        btnBack.Enabled = True
    End Sub
End Class
