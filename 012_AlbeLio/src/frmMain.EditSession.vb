' Handles the edit-session and participant-list work of the main form, along with startup,
' change-tracking and exit handlers. Saving an edited session rewrites the questions of the XML in
' the temp "Edit Session" folder so that it keeps only the checked list items, then passes that
' folder to SaveSession. Extracting a participant list copies or unpacks a session into the same
' temp folder. It then adds a group for each new answer of each demo question and writes the
' participant list to its own file. The m_oNode array must stay index-aligned with EditQuesView
' items, and m_bOnHold blocks a second extraction while one is running.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Threading

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
  ''' <summary>
  ''' Asks for a .tpz target and backs up an existing file of that name the first time only. It then
  ''' keeps only the checked questions in the temp session XML and saves the folder. Item a of
  ''' EditQuesView is taken to correspond to m_oNode(a), so the list and the array must be filled in
  ''' the same order.
  ''' </summary>
  Private Sub btnSaveEditedSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEditedSession.Click
    Dim a, x As Integer
    Dim oNewNode As XmlNode
    Dim oDoc As New XmlDocument
    Dim oFilteredQuestions As XmlElement
    Dim oQuestions As XmlElement

    Application.DoEvents()
    SaveFileDialog1.Title = DISPLAYTEXT("BtnSvEdSessSv")
    SaveFileDialog1.DefaultExt = ".tpz"
    SaveFileDialog1.Filter = DISPLAYTEXT("BtnSvEdSessFilter") & " (*.tpz)|*.tpz"
    SaveFileDialog1.FilterIndex = 0
    SaveFileDialog1.FileName = m_sSessionName
    If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions") = False Then
      Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions")
    End If
    SaveFileDialog1.InitialDirectory = (Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions")
    If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

    Dim sSaveName As String
    Dim sFilename As String = SaveFileDialog1.FileName
    ' LastIndexOfAny gives -1 when there is no separator, so adding 1 keeps the whole string;
    ' "C:\S\a.tpz" yields "a.tpz".
    sSaveName = sFilename.Substring(sFilename.LastIndexOfAny("\/") + 1)

    If File.Exists(sFilename) = True Then
      ' The backup is written only if none exists yet, so later saves keep the earliest copy
      ' rather than overwriting it.
      If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions\Backup\" & sSaveName) = False Then
        File.Copy(sFilename, Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions\Backup\" & sSaveName)
      End If
    End If
    Windows.Forms.Cursor.Current = Cursors.WaitCursor
    System.Windows.Forms.Application.DoEvents()
    Try
      oDoc.Load(USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
    Catch
    End Try
    ' RemoveAll clears both the child questions and the attributes, which is why the count
    ' attribute is set again after the loop.
    oFilteredQuestions = oDoc.DocumentElement.SelectSingleNode("questions")
    oFilteredQuestions.RemoveAll()
    x = 0
    For a = 0 To EditQuesView.Items.Count - 1
      If EditQuesView.Items(a).Checked Then
        x += 1
        ' ImportNode makes a deep copy owned by oDoc. AppendChild would reject a node that still
        ' belongs to another document.
        oNewNode = oDoc.ImportNode(m_oNode(a), True)
        oFilteredQuestions.AppendChild(oNewNode)
      End If
    Next
    ' The count is the number of checked items: with 3 of 10 checked it becomes "3".
    oFilteredQuestions.SetAttribute("count", x)
    m_sMSaveName = sFilename
    ' The XML must be written back before SaveSession runs, so that the folder it packages holds
    ' the filtered questions.
    oDoc.Save(USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
    SaveSession(USERAPPDATA & "\Temp\Edit Session")
    btnNext.Enabled = True
    Windows.Forms.Cursor.Current = Cursors.Default
    btnNext.Enabled = False

    oFilteredQuestions = Nothing
    oQuestions = Nothing
    oNewNode = Nothing
    oDoc = Nothing
    MessageBox.Show(DISPLAYTEXT("BtnSvEdSessSucc"), DISPLAYTEXT("TP-Reps"))

    ' Clearing both flags stops btnFinish_Click from asking to discard edits that have just been
    ' saved.
    m_bSessionEdited = False
    ChkChangedIndex.Clear()
  End Sub

	''' <summary>
	''' For m_QType "H" both items are unavailable. Otherwise the selected question's demo attribute
	''' decides which item shows. The test is case-insensitive, and a missing attribute reads as an
	''' empty string, so such a question counts as not demo.
	''' </summary>
	Private Sub EditQuesMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditQuesMenu.Popup
		If m_QType = "H" Then
			MenuItem1.Visible = False
			MenuItem2.Enabled = False
			Exit Sub
		End If
		MenuItem2.Enabled = True
		
		' With no item selected there is no question to inspect, so the menu is left as it is.
		If EditQuesView.SelectedItems.Count = 0 Then Exit Sub
		If m_oNode(EditQuesView.SelectedItems.Item(0).Index).GetAttribute("demo").ToUpper() = "TRUE" Then
			MenuItem1.Visible = True
			MenuItem2.Visible = False
		Else
			MenuItem1.Visible = False
			MenuItem2.Visible = True
		End If
	End Sub

  ''' <summary>
  ''' Ignores the click while an extraction holds m_bOnHold. It picks the same list that
  ''' ExtractParticipantList will read and requires a selection, since that method reads
  ''' SelectedItems(0) without checking.
  ''' </summary>
  Private Sub btnExtractPartList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExtractPartList.Click
    Dim view As ListView

    If m_bOnHold Then Exit Sub
    System.Windows.Forms.Application.DoEvents()
    Thread.Sleep(200)

    If optSessions.Checked Then
      view = SessionView
    Else
      view = BackupView
    End If

    If view.SelectedItems.Count = 0 Then
      MessageBox.Show(DISPLAYTEXT("BtnExtSel2Cont"), DISPLAYTEXT("TP-Reps"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If

    ExtractParticipantList()
  End Sub

	''' <summary>
	''' Copies the current session, or unpacks a saved or backup .tpz, into the temp folder,
	''' converting it in place when needed. It gathers the existing group headers, then turns each
	''' unseen answer text of each demo question into a new group header. Each participant whose
	''' location and unit id match a response that chose that answer gets a group element. Only the
	''' participantlist element is saved, as the root of a new document; the temp session XML is
	''' left unchanged on disk.
	''' </summary>
	Public Sub ExtractParticipantList()
    Dim a, b, x, y, z As Integer
    Dim ThisListView As ListView
		Dim sPath As String
		Dim sFileName As String
		Dim sSaveFile As String
		Dim oImportedNode As XmlNode
		Dim oDoc As New XmlDocument
		Dim oNewDoc As New XmlDocument
		Dim oPList As XmlElement
		Dim oQuestions As XmlElement
		Dim oQuestion As XmlElement
		Dim oAnswers As XmlElement
		Dim oAnswer As XmlElement
		Dim oHeaderItems As XmlElement
		Dim oHeaderItem As XmlElement
		Dim oGroupItem As XmlElement
		Dim oResponses As XmlElement
		Dim oResponse As XmlElement
		Dim oParticipants As XmlElement
		Dim oParticipant As XmlElement
		
		Dim sCTitle As String
		Dim sTitle As String
		Dim sMText As String
		Dim sLocation As String
		Dim sMaps() As String
		Dim sMap() As String
		' Maps each group name to its order of discovery. Only the keys are read, to avoid adding
		' the same group twice.
		Dim hpGroups As New Hashtable
		Dim iHeaderCount As Integer
    Dim bFound As Boolean

		iHeaderCount = 0
		If optSessions.Checked Then
      ThisListView = SessionView
			sPath = (m_sMyDocs & "\Sessions\")
		Else
      ThisListView = BackupView
			sPath = (m_sMyDocs & "\Sessions\Backup\")
		End If
		sFileName = ThisListView.SelectedItems(0).Text
		' The current-session entry has no file under sPath, so the existence check is skipped for
		' it.
		If sFileName <> DISPLAYTEXT("CurSess") Then
			If Not File.Exists(sPath & "\" & sFileName) Then Exit Sub
		End If

	  sMText = sFileName.Replace(".tpz", "") & " " & DISPLAYTEXT("PartList")
		' "A.tpz" becomes "A " plus the PartList text, and slashes and colons turn into dots
		' because Windows forbids them in file names.
		sMText = sMText.Replace("/", ".").Replace(":", ".")

		SaveFileDialog1.Title = (DISPLAYTEXT("TBar-ImpPlist"))
		SaveFileDialog1.FileName = sMText
		SaveFileDialog1.DefaultExt = ".tpp"
		SaveFileDialog1.Filter = DISPLAYTEXT("PartList") & " (*.tpp)|*.tpp"
		SaveFileDialog1.FilterIndex = 0
		If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions") Then
		Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Sessions")
	End If
		SaveFileDialog1.InitialDirectory = (Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Participants")
		If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

		sSaveFile = SaveFileDialog1.FileName
		sTitle = sSaveFile.Substring(sSaveFile.LastIndexOfAny("\/") + 1)
		If File.Exists(sSaveFile) Then
			File.Delete(sSaveFile)
		End If

		Windows.Forms.Cursor.Current = Cursors.WaitCursor

		' Every early exit from here on resets m_bOnHold before returning.
		m_bOnHold = True
		If Not Directory.Exists(USERAPPDATA & "\Temp\Edit Session") Then
			Directory.CreateDirectory(USERAPPDATA & "\Temp\Edit Session")
		End If
		DeleteFiles(USERAPPDATA & "\Temp\Edit Session")
		
		If ThisListView.SelectedItems(0).Text = DISPLAYTEXT("CurSess") Then
            File.Copy(USERAPPDATA & "\Current Session\TPSession.xml",
                        USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
		Else
      ' A file that has gone since the list was filled ends the extraction with a message and
      ' releases the hold.
      If Not File.Exists(sPath & ThisListView.SelectedItems(0).Text) Then
        MsgBox(DISPLAYTEXT("SessViewF5Key"), MsgBoxStyle.Information, DISPLAYTEXT("TP-Reps"))
        m_bOnHold = False
        Exit Sub
      End If

      UnZipFile(sPath & ThisListView.SelectedItems(0).Text, USERAPPDATA & "\Temp\Edit Session")

      ' The conversion runs on the unpacked copy in the temp folder before the XML is loaded.
      If tpzNeedsConverted(USERAPPDATA & "\Temp\Edit Session") = True Then tpzConvert(USERAPPDATA & "\Temp\Edit Session")
		End If

		'GET PARTICIPANTS FROM FILTERED SESSION WHICH WERE NOT ALREADY
		'IN THE PARTICIPANT LIST - ADD A TEMP GROUP ITEM FOR SESSION

		Try
			oDoc.Load(USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
		Catch
			MessageBox.Show(DISPLAYTEXT("ChgStepNoData"), DISPLAYTEXT("TP-Reps"))
			m_bOnHold = False
			Exit Sub
		End Try
		'1. GET PARTICIPANT LIST - COUNT #HEADERS & GROUPS
		oPList = oDoc.DocumentElement.SelectSingleNode("participantlist")
		' A session without a participant list has nothing to extract: the user is told.
		If oPList Is Nothing Then
			Windows.Forms.Cursor.Current = Cursors.Default
			MessageBox.Show(DISPLAYTEXT("ExpXMLPListNotFound"), DISPLAYTEXT("TP-Reps"))
			m_bOnHold = False
			Exit Sub
		End If
		If oPList Is Nothing = False Then

		oHeaderItems = oPList.SelectSingleNode("headeritems")
		If oHeaderItems Is Nothing = False Then
			' iHeaderCount counts every header item, group or not, and ends up as the headeritems
			' count attribute.
			For Each oHeaderItem In oHeaderItems.ChildNodes
				iHeaderCount += 1
				' Only items typed "group" seed hpGroups. A repeated name is kept once.
				If oHeaderItem.GetAttribute("type") = "group" Then
					If hpGroups.Contains(oHeaderItem.InnerText) = False Then
						hpGroups.Add(oHeaderItem.InnerText, hpGroups.Count + 1)
					End If
				End If
			Next
		End If
		End If
		'2. COUNT Q/A ROWS, FIND TEMPORARY GROUP ITEMS FROM S/S. 
		oQuestions = oDoc.DocumentElement.SelectSingleNode("questions")
		If oQuestions Is Nothing = False Then
			' The questions count sets the progress range; z is then reused as the running
			' position.
			z = CInt(oQuestions.GetAttribute("count"))
			PBar.Maximum = z
			PBar.Value = 0
			PBar.Visible = True
			z = 0
			For Each oQuestion In oQuestions.ChildNodes
				z += 1
				PBar.Value = z

				'ELIMINATE S/S HERE.
        If oQuestion.GetAttribute("demo").ToUpper() = "TRUE" Then
          oAnswers = oQuestion.SelectSingleNode("answers")
          If oAnswers Is Nothing = False Then
            'x counts the answer position within the activity
            x = 0
            For Each oAnswer In oAnswers.ChildNodes
              x += 1
              sCTitle = oAnswer.SelectSingleNode("text").InnerText

              ' A name that is already known is skipped entirely, so participants are marked only
              ' for groups that are new in this run.
              If hpGroups.Contains(sCTitle) = False Then
                'TEMPORARY GROUP DIDN'T PREVIOUSLY EXIST.  ADD NODE HERE TO PARTICIPANT LIST
                iHeaderCount += 1
                hpGroups.Add(sCTitle, hpGroups.Count + 1)

                'ADD GROUP ITEM TO PARTICIPANT LIST HEADER SECTION
                oHeaderItems = oPList.SelectSingleNode("headeritems")
                oHeaderItem = oDoc.CreateElement("item")
                oHeaderItem.InnerText = sCTitle
                oHeaderItem.SetAttribute("type", "group")
                oHeaderItems.AppendChild(oHeaderItem)

                '3. GET DATA FROM THIS NEW ACTIVITY - ITERATE MAP LIST - IF GROUP =
                'THEN GET LOCATION, START, ADD TO <GROUPS> SECTION OF PARTICPANTS MATCHING
                'LOCATION
                oResponses = oQuestion.SelectSingleNode("responses")
                If oResponses Is Nothing = False Then
                  For Each oResponse In oResponses.ChildNodes
                    'GET MAPITEMS - SEARCH FOR DIGITS = TEMP GROUP
                    'Only process <response> (not <responses>) nodes.
                    If oResponse.Name = "response" Then
                      'VARIABLES WHICH DON'T CHANGE WITH RESPECT TO THE RESPONSE NODE.
                      y = CInt(oResponse.GetAttribute("start"))
                      sLocation = oResponse.GetAttribute("location")
                      sMaps = Split(oResponse.InnerText, ",")
                      ' The fourth comma field of the response text holds one semicolon-separated
                      ' entry per unit.
                      sMap = Split(sMaps(3), ";")

                      oParticipants = oPList.SelectSingleNode("participants")
                      If oParticipants Is Nothing = False Then
                        For b = 0 To UBound(sMap)
                          ' Each character of an entry is tested alone. A digit equal to x means
                          ' that unit chose this answer, so with x=2 the entry "12" matches. Only
                          ' positions 1 to 9 can ever match.
                          For a = 0 To Len(sMap(b)) - 1 ' NAME OF GROUP id
                            If IsNumeric(sMap(b).Substring(a, 1)) Then
                              If CDbl(sMap(b).Substring(a, 1)) = x Then
                                For Each oParticipant In oParticipants.ChildNodes
                                  ' A participant matches only when both its location and its
                                  ' unitid string agree with the response.
                                  If oParticipant.GetAttribute("location") = sLocation Then
                                    If oParticipant.GetAttribute("unitid") = CStr(y + b) Then
                                      bFound = False
                                      ' An existing group child with the same name prevents a
                                      ' duplicate when several responses point at the same
                                      ' participant.
                                      For Each oGroupItem In oParticipant.ChildNodes
                                        If oGroupItem.Name = "group" Then
                                          If oGroupItem.GetAttribute("name") = sCTitle Then
                                            'GROUP EXISTS
                                            bFound = True
                                            Exit For
                                          End If
                                        End If
                                      Next
                                      If bFound = False Then ' ADD GROUP
                                        oGroupItem = oDoc.CreateElement("group")
                                        oGroupItem.SetAttribute("name", sCTitle)
                                        oGroupItem.InnerText = "True"
                                        oParticipant.AppendChild(oGroupItem)
                                      End If
                                    End If
                                  End If
                                Next
                              End If
                            End If
                          Next
                        Next
                      End If
                    End If 'IF NODE.NAME="response"
                  Next
                End If 'IF RESPONSES NOT NOTHING
              End If 'IF GROUP NOT YET KNOWN
            Next 'NEXT ANSWER
          End If 'IF ANSWERS NOT NOTHING
        End If 'IF NODE.DEMO="TRUE"
      Next 'NEXT QUESTION
    End If
    ' The header list is read again so that the count reflects the groups appended above.
    oHeaderItems = oPList.SelectSingleNode("headeritems")
    oHeaderItems.SetAttribute("count", CStr(iHeaderCount))
		m_bOnHold = False
		' The participant list is imported into a fresh document as its root; the session document
		' itself is never saved.
		oImportedNode = oNewDoc.ImportNode(oPList, True)
		oNewDoc.AppendChild(oImportedNode)
		oNewDoc.Save(sSaveFile)
		PBar.Visible = False
		PBar.Value = 0

		Windows.Forms.Cursor.Current = Cursors.Default
		oQuestions = Nothing
		oQuestion = Nothing
		oAnswers = Nothing
		oAnswer = Nothing
		oPList = Nothing
		oHeaderItems = Nothing
		oHeaderItem = Nothing
		oGroupItem = Nothing
		oResponses = Nothing
		oResponse = Nothing
		oParticipants = Nothing
		oParticipant = Nothing
		oImportedNode = Nothing
		oDoc = Nothing
		oNewDoc = Nothing
		hpGroups = Nothing
		MessageBox.Show(DISPLAYTEXT("BtnExtPListSucc"), DISPLAYTEXT("TP-Reps"))
	End Sub

  ''' <summary>
  ''' Runs once, because it disables its own timer first. A "/cur" argument selects the current
  ''' session if its XML exists. An existing file in argument 1, after the program path, becomes the
  ''' session and is copied into the Sessions folder unless a file of that name is already there.
  ''' With no argument 1, the index is out of range and the empty Catch ends the method quietly.
  ''' </summary>
  Private Sub tmrCmdLine_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCmdLine.Tick
    Dim sPath As String = USERAPPDATA & "\Current Report"
    Dim sCmdLine() As String
    Dim sTrueName As String
    Dim sTempName As String

    tmrCmdLine.Enabled = False
    sCmdLine = Environment.GetCommandLineArgs()

    m_sCurSession = ""
    Try
      For iCmd As Integer = 0 To sCmdLine.Length - 1
        If sCmdLine(iCmd) = "/cur" Then
          If File.Exists(USERAPPDATA & "\Current Session\TPSession.xml") Then
            Me.Text = DISPLAYTEXT("TmrCmdCurSess")
            m_sCurSession = DISPLAYTEXT("CurSess")
          End If
        End If
      Next

      If File.Exists(sCmdLine(1)) Then
        sTrueName = sCmdLine(1).Substring(sCmdLine(1).LastIndexOfAny("\/") + 1)
        sTempName = sCmdLine(1)
        Me.Text = DISPLAYTEXT("TmrCmdWiz")
        m_sCurSession = sTempName
        If File.Exists(m_sMyDocs & "\Sessions\" & sTrueName) = False Then
          File.Copy(sTempName, (m_sMyDocs & "\Sessions\" & sTrueName), True)
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' One handler serves all three score-format boxes. Any change only marks the settings as
  ''' changed.
  ''' </summary>
  Private Sub chkScoreFormat0_CheckedChanged(ByVal sender As System.Object,
                                             ByVal e As System.EventArgs) Handles chkScoreFormat1.CheckedChanged,
                                                                                  chkScoreFormat2.CheckedChanged,
                                                                                  chkScoreFormat0.CheckedChanged

    m_bChanged = True
  End Sub

  ''' <summary>
  ''' ItemCheck is raised before the check state changes, so only the changed flag is set here.
  ''' </summary>
  Private Sub Bonusview_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) _
    Handles Bonusview.ItemCheck
    Try
      m_bChanged = True
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Like the bonus list, any check toggle in the participant list just sets m_bChanged.
  ''' </summary>
  Private Sub Partview_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) _
    Handles Partview.ItemCheck

    Try
      m_bChanged = True
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Finds the first process whose main window title equals the argument, ignoring case. It
  ''' restores that window, brings it to the front, and then End terminates this application. When
  ''' no title matches, the handle stays 0 and the method returns without ending anything.
  ''' </summary>
  Private Sub ActivatePrevInstance(ByVal argStrAppToFind As String)
    Dim objProcess As New Process
    Dim colProcesses() As Process
    Dim lAppToFindHWND As Long
    Dim lRet As Long

    colProcesses = Process.GetProcesses
    For Each objProcess In colProcesses
      With objProcess
        If UCase(.MainWindowTitle) = UCase(argStrAppToFind) Then
          lAppToFindHWND = .MainWindowHandle.ToInt32
          Exit For

        End If
      End With
    Next
    If lAppToFindHWND = 0 Then Exit Sub
    lRet = OpenIcon(lAppToFindHWND)
    lRet = SetForegroundWindow(lAppToFindHWND)
    End
  End Sub

  ''' <summary>
  ''' Each branch applies only when its panel is visible and its work is unsaved; otherwise the next
  ''' branch is tried. Answering No cancels the exit. Agreeing to discard clears ChkChangedIndex
  ''' before ExitReports runs.
  ''' </summary>
  Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
    If pnlGenReports.Visible AndAlso m_bReportGenerated = False Then
      If MessageBox.Show(DISPLAYTEXT("FinGenRep"), DISPLAYTEXT("TP-Reps"),
                         MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then Exit Sub
    ElseIf pnlExportStep4.Visible AndAlso m_bExportSaved = False Then
      If MessageBox.Show(DISPLAYTEXT("pnlExp4Finish"), DISPLAYTEXT("TP-Reps"),
                         MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then Exit Sub
    ElseIf pnlEditSession.Visible Then
      If m_bSessionEdited Then
        If MessageBox.Show(DISPLAYTEXT("pnlEditSessionWarn"), DISPLAYTEXT("TP-Reps"),
                           MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then Exit Sub
      ElseIf ChkChangedIndex.Count > 0 Then
        If MessageBox.Show(DISPLAYTEXT("pnlEditSessionWarn"), DISPLAYTEXT("TP-Reps"),
                           MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then Exit Sub
        ChkChangedIndex.Clear()
      End If
    End If

    ExitReports()
  End Sub


	''' <summary>
	''' Loads the language first, because the texts are looked up afterwards. Only the form's direct
	''' children are passed to SetCtlTexts, and the menus are handled separately.
	''' </summary>
	Private Sub SetText()
		Dim ctlControls As New Object
		Call InitLanguage()
		For Each ctlControls In Me.Controls
			Call SetCtlTexts(ctlControls)
		Next
		Call SetMenuTexts()
	End Sub

  ''' <summary>
  ''' The text becomes the delimiter only while optDelimiter4 is selected. Each keystroke then
  ''' rebuilds the export through BuildExport(True), but only once data is loaded.
  ''' </summary>
  Private Sub txtDelimiter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtDelimiter.TextChanged

    If optDelimiter4.Checked Then
      m_tExport.Delimiter = txtDelimiter.Text
      If m_bDataLoaded Then
        BuildExport(True)
        System.Windows.Forms.Application.DoEvents()
      End If
    End If

  End Sub

End Class
