' Runs a step-by-step wizard form that switches between stacked panels for an import path and an
' export path. It also lists, copies in and recycles saved .tpz session files under
' DraleZa\Sessions and its Backup subfolder, and turns a session XML file into Student records.
' curStep tracks the visible panel, and btnBack steps it down. Load and showWizard reset the
' panels and empty the TempSession folder before InitValues runs. FillSessions reads whichever
' folder matches the visible list view, LoadSession and DeleteSession refresh it afterwards, and
' BreakdownData fills pStuds from TempSession\TPSession.xml.
Imports System.IO
Imports System.Threading
Imports System.Xml

Partial Public Class WebCTExp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working folder that is created or emptied each time the wizard starts; BreakdownData reads
    ''' TPSession.xml from it.
    ''' </summary>
    Dim TempSession As String

    ''' <summary>
    ''' True while DeleteSession is recycling files; a second delete request in that time beeps and
    ''' returns without asking.
    ''' </summary>
    Private m_bInDelete As Boolean
    ''' <summary>
    ''' Only its Total is touched here, reset to 0 on every FillSessions call.
    ''' </summary>
    Private m_tRepSessions As SortInfo
    ''' <summary>
    ''' Root folder under which the DraleZa\Sessions and DraleZa\Sessions\Backup paths are built.
    ''' </summary>
    Public m_sMyDocs As String

    ''' <summary>
    ''' Grown by one with ReDim Preserve for each matched participant in BreakdownData; StudCnt is
    ''' both the count of filled entries and the next index to write.
    ''' </summary>
    Private pStuds() As Student
    Private StudCnt As Integer

    ''' <summary>
    ''' When True and the backup list is hidden, FillSessions puts a red current-session row at the
    ''' top of the list.
    ''' </summary>
    Private curSess As Boolean
    ''' <summary>
    ''' Wizard step number; btnBack handles values 2 to 6 and then lowers it by one.
    ''' </summary>
    Private curStep As Integer

    ''' <summary>
    ''' Set for the whole of LoadSession; while it is True the toolbar's delete button does nothing.
    ''' </summary>
    Public m_bOnHold As Boolean

    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents pnlInst As System.Windows.Forms.Panel
    Friend WithEvents pnlSection As System.Windows.Forms.Panel
    Friend WithEvents pnlSessions As System.Windows.Forms.Panel
    Friend WithEvents SessionView As System.Windows.Forms.ListView
    Friend WithEvents BackupView As System.Windows.Forms.ListView
    Friend WithEvents ToolBar5 As System.Windows.Forms.ToolBar
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Going back always restores the Next caption, whatever text a later step gave it.
        btnNext.Text = DISPLAYTEXT("Next")
        ' Step 2 returns to the options panel, and Back is disabled because there is no earlier
        ' step.
        If curStep = 2 Then
            btnBack.Enabled = False
            pnlOpts.Visible = True
            pnlOpts.Enabled = True
            pnlOpts.BringToFront()
            pnlLogin.Visible = False
            pnlLogin.Enabled = False
            pnlLogin.SendToBack()
        End If
        ' The import path only reaches step 4, where pnlSectionImp is hidden and pnlInst shown
        ' again.
        If rdImp.Checked Then
            If curStep = 3 Then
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


        ' The export path runs to step 6; for example, at curStep 5 pnlSection is shown,
        ' pnlSessions hidden, and curStep becomes 4.
        If rdExp.Checked Then
            If curStep = 3 Then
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
        ' The decrement runs whichever branch matched, after the panel switch that used the old
        ' step value.
        curStep = curStep - 1
    End Sub

    ''' <summary>
    ''' Puts the options panel on top, hides every other panel, and empties the temp folder so that
    ''' a TPSession.xml from an earlier run is not read.
    ''' </summary>
    Private Sub WebCTExp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

        ' GetFiles is not recursive, so only files directly in TempSession are deleted and any
        ' subfolders stay.
        If Directory.Exists(TempSession) = False Then
            Directory.CreateDirectory(TempSession)
        Else
            Dim TempFilez() As String
            Dim w As Integer
            TempFilez = Directory.GetFiles(TempSession)
            For w = 0 To TempFilez.Length - 1
                File.Delete(TempFilez(w))
            Next w
        End If
        ' InitValues runs only after the panels and temp folder are reset.
        InitValues()

    End Sub
    ''' <summary>
    ''' Repeats the Load reset so the form can be shown again, then shows it modally.
    ''' </summary>
    Sub showWizard()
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

        If Directory.Exists(TempSession) = False Then
            Directory.CreateDirectory(TempSession)
        Else
            Dim TempFilez() As String
            Dim w As Integer
            TempFilez = Directory.GetFiles(TempSession)
            For w = 0 To TempFilez.Length - 1
                File.Delete(TempFilez(w))
            Next w
        End If
        InitValues()
        ' Blocks until the wizard closes.
        Me.ShowDialog()
        ' Runs after the dialog closes, whatever result it closed with.
        WriteToXML()
    End Sub
    ''' <summary>
    ''' Shows the saved-session list and refills it; visibility is set first because FillSessions
    ''' picks its folder from BackupView.Visible.
    ''' </summary>
    Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged

        If optSessions.Checked = True Then
            SessionView.Visible = True
            BackupView.Visible = False
            FillSessions()
        End If
    End Sub
    ' Fills the Session listview control with available data
    Private Sub FillSessions()
        ' Standard list loop var.
        Dim loopx As Integer 'standard lopp var
        ' Row just added; reused for the current-session row and for each file row.
        Dim mlitm As ListViewItem
        Dim litm As ListViewItem 'listview item obj 
        Dim LVx As ListView 'listview object

        ' Set the LVx object to use based on whether we want to 
        ' view the saved or backup session files.
        If optSessions.Checked Then
            ' The view to fill follows the option button, while the folder below follows
            ' BackupView.Visible; the two option handlers keep these in step.
            LVx = SessionView
        Else
            LVx = BackupView
        End If


        ' Clear any previous items.
        LVx.Items.Clear()

        ' Turn off the sorter to add items
        LVx.ListViewItemSorter = Nothing

        ' Add the current session to the list if the backup list is hidden.
        If curSess = True And BackupView.Visible = False Then
            ' Added before any file rows, so it is always first when present.
            mlitm = LVx.Items.Add(DISPLAYTEXT("WebCTExp-CurSess"))
            mlitm.ForeColor = Color.Red
        End If

        m_tRepSessions.Total = 0

        ' Set sPath to the backup or session destination
        Dim sPath As String
        ' For example, with the backup view hidden the folder is m_sMyDocs & "\DraleZa\Sessions".
        If BackupView.Visible = True Then
            sPath = m_sMyDocs & "\DraleZa\Sessions\Backup"
        Else
            sPath = m_sMyDocs & "\DraleZa\Sessions"
        End If

        ' Hold each file's name in the array.
        Dim strFile() As String
        ' A missing folder makes GetFiles raise DirectoryNotFoundException, which is not caught
        ' here.
        strFile = Directory.GetFiles(sPath)


        For loopx = 0 To strFile.Length - 1
            Try
                ' The comparison is case-sensitive, so a ".TPZ" file is left out; a path with no
                ' dot makes Substring throw, and the empty Catch skips that file.
                If strFile(loopx).Substring(strFile(loopx).LastIndexOf(".")) = ".tpz" Then
                    ' Only the name after the last backslash or slash is shown, with image index 10.
                    ' DeleteSession rebuilds the full path from this text.
                    mlitm = LVx.Items.Add(strFile(loopx).Substring(strFile(loopx).LastIndexOfAny({"\"c, "/"c}) + 1), 10)
                    ' Second column is the file's creation time, converted to text in the current
                    ' culture's format.
                    mlitm.SubItems.Add(Convert.ToString(File.GetCreationTime(strFile(loopx))))
                End If
            Catch
            End Try
        Next loopx
        litm = Nothing
    End Sub
    'Presents user with browse dialog and begins load 
    Private Sub LoadSession()
        ' After the dialog, FullPath holds the first picked file; its name is used to select the
        ' matching row.
        Dim loopx As Integer
        Dim ndx As Integer
        Dim FullPath As String
        Dim MySession As String
        Dim SelPath As String

        ' Raised before the dialog so the toolbar delete button is ignored while files are picked
        ' and copied.
        m_bOnHold = True

        Me.Cursor = Cursors.WaitCursor
        ' Lets the wait cursor appear before the modal dialog opens.
        Application.DoEvents()

        ' Set the dialog's caption.
        OpenFileDialog1.Title = DISPLAYTEXT("WebCTExp-OpenSessDlgTitle")

        ' Want to open only DraleZa Data Files 
        OpenFileDialog1.DefaultExt = ".tpz"
        ' Only the DraleZa data filter is offered, matching the .tpz files FillSessions lists.
        OpenFileDialog1.Filter = "DraleZa " & DISPLAYTEXT("WebCTExp-OpenSessDlgFilter") & " (*.tpz) |*.tpz"

        ' Starting filter index.
        OpenFileDialog1.FilterIndex = 0

        ' Initial directory is the My Documents folder
        OpenFileDialog1.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

        ' If the user cancels the dialog, return.
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            ' Cancelling must undo the hold flag and cursor, since the normal exit at the end is
            ' skipped.
            m_bOnHold = False
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' UBound 0 means one file was picked; with more files, FullPath is the first and SelPath
        ' the second, for example a.tpz and b.tpz give FullPath ...\a.tpz and SelPath ...\b.tpz.
        Dim tFNs() As String = OpenFileDialog1.FileNames
        If UBound(tFNs) = 0 Then
            MySession = OpenFileDialog1.FileName
            FullPath = MySession
            MySession = MySession.Substring(MySession.LastIndexOfAny({"\"c, "/"c}) + 1)
            CopySession(tFNs(0), MySession)

            SelPath = OpenFileDialog1.FileName
        Else
            For loopx = 0 To UBound(tFNs)
                If loopx = 0 Then FullPath = tFNs(loopx)
                MySession = tFNs(loopx)
                MySession = MySession.Substring(MySession.LastIndexOfAny({"\"c, "/"c}) + 1)
                CopySession(tFNs(loopx), MySession)
                If loopx = 1 Then SelPath = tFNs(loopx)
            Next loopx
        End If

        ' Update the listview.
        FillSessions()

        ' Select the proper row in the fillsessions routine.
        For loopx = 0 To SessionView.Items.Count - 1
            ' Matches on the original file name; if CopySession renamed the copy with the copy-of
            ' prefix, the older file of the same name is the row that gets selected.
            If SessionView.Items(loopx).Text = FullPath.Substring(FullPath.LastIndexOfAny({"\"c, "/"c}) + 1) Then
                SessionView.Items(loopx).Selected = True
                ndx = loopx
            Else
                SessionView.Items(loopx).Selected = False
            End If
        Next loopx

        Me.Cursor = Cursors.Default
        Application.DoEvents()

        m_bOnHold = False
    End Sub
    'Copies a session file into the sessions folder, prefixing the name while a file of that name exists.
    Private Sub CopySession(ByVal SourcePath As String, ByVal SessionName As String)
        ' The destination follows BackupView.Visible, the same test FillSessions uses for its
        ' folder.
        Dim chkExist As Boolean
        Dim destPath As String
        destPath = IIf(BackupView.Visible = True, m_sMyDocs & "\DraleZa\Sessions\Backup", m_sMyDocs & "\DraleZa\Sessions")

        ' On a name clash the copy-of text and a space are prefixed again and again until the name
        ' is free, for example quiz.tpz, then "<copy-of> quiz.tpz", then "<copy-of> <copy-of>
        ' quiz.tpz".
        If File.Exists(destPath & "\" & SessionName) Then
            chkExist = True
            Dim Newover As String = DISPLAYTEXT("WebCTExp-CopyOf") & " " & SessionName
            While File.Exists(destPath & "\" & Newover)
                Newover = DISPLAYTEXT("WebCTExp-CopyOf") & " " & Newover
            End While
            ' This copy is outside the Try, so an error here reaches the caller instead of a
            ' message box.
            File.Copy(SourcePath, destPath & "\" & Newover, True)
        Else
            Try
                File.Copy(SourcePath, destPath & "\" & SessionName, True)
            Catch E As Exception
                ' Shows the full exception text, including its stack trace.
                MessageBox.Show(E.ToString)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Button 0 loads session files and button 1 deletes the selected ones.
    ''' </summary>
    Private Sub ToolBar5_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick
        Select Case ToolBar5.Buttons.IndexOf(e.Button)
            Case 0
                Thread.Sleep(200)
                LoadSession()
            Case 1
                ' Put in To avoid delete question/ error after 2 clicks
                If m_bOnHold Then Exit Sub
                DeleteSession()
        End Select
    End Sub

    ''' <summary>
    ''' Here both the list view and its folder follow optSessions, unlike FillSessions, which checks
    ''' BackupView.Visible for the folder.
    ''' </summary>
    Sub DeleteSession()
        ' Standard list loop var.
        Dim lngX As Integer

        ' Var. for holding the name of the session
        ' to be deleted.
        Dim sDeleteSession As String
        Dim lvw As ListView
        Dim sPath As String


        ' For example, with saved sessions chosen, a row "quiz.tpz" maps to m_sMyDocs &
        ' "\DraleZa\Sessions\quiz.tpz".
        If optSessions.Checked Then
            lvw = SessionView
            sPath = m_sMyDocs & "\DraleZa\Sessions"
        Else
            lvw = BackupView
            sPath = m_sMyDocs & "\DraleZa\Sessions\Backup"
        End If

        ' Handles pending UI events and then pauses 200 ms before the selection is read.
        Application.DoEvents()
        Thread.Sleep(200)

        ' If they've selected no files, warn them and return.
        If lvw.SelectedItems.Count = 0 Then
            ' Nothing is deleted when no row is selected.
            MsgBox(DISPLAYTEXT("WebCTExp-MsgNoSelForDel"))
            Exit Sub
        End If

        ' If they've selected files..
        If Not (lvw.SelectedItems Is Nothing) Then

            ' Raise the Flag
            If m_bInDelete Then
                ' A delete already in progress blocks this one; the user only hears a beep.
                Beep()
                Exit Sub
            End If

            ' Answering No leaves before the flag is raised, so no reset is needed.
            If MsgBox(DISPLAYTEXT("WebCTExp-MsgAreYouSureDel"), MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            m_bInDelete = True

            For lngX = 0 To lvw.SelectedItems.Count - 1
                sDeleteSession = lvw.SelectedItems(lngX).Text
                ' Only names that exist as files are recycled, so the red current-session row,
                ' which has no file, is passed over.
                If File.Exists(sPath & "\" & sDeleteSession) Then

                    Recycle(sPath & "\" & sDeleteSession)

                End If
            Next

            Application.DoEvents()

            ' Refresh lvw and lower the flag
            FillSessions()
            ' The list is refreshed before the flag drops, so the reload still counts as part of
            ' the delete.
            m_bInDelete = False
        End If

    End Sub
    ''' <summary>
    ''' Returns -1 after a message when the file does not exist, and 0 otherwise, including when the
    ''' shell call failed and its error was shown.
    ''' </summary>
    Function Recycle(ByRef sPath As String) As Integer
        ' Declare which FileOperation parameter struct to use
        Dim oFileOp As SHFILEOPSTRUCT ' For files & directories
        ' Var. for holding an exception to display.
        Dim oEx As Exception

        ' Checked up front so a missing file gives a readable message rather than a shell error.
        If Not (File.Exists(sPath)) Then
            Dim smsg As String = DISPLAYTEXT("WebCTExp-MsgCouldNotFind") & " " & sPath & "." & vbCrLf & DISPLAYTEXT("WebCTExp-MsgPleaseVerifyPath")
            MsgBox(smsg)
            Return (-1)
        End If

        ' Set the source path (deleting), the flag to not display any messages, and the API header to use.
        oFileOp.wFunc = FileFunc.FO_DELETE
        ' SHFileOperation wants a double-null-terminated list; the extra vbNullChar adds the
        ' second terminator after the marshaled string's own one.
        oFileOp.pFrom = (sPath & vbNullChar)
        ' Delete operations take no destination, so this is an empty null-terminated string.
        oFileOp.pTo = vbNullChar
        ' Send the file to the recycle bin without confirmation dialogs

        oFileOp.fFlags = CType(FILEOP_FLAGS.FOF_ALLOWUNDO Or _
            FILEOP_FLAGS.FOF_NOCONFIRMATION, FILEOP_FLAGS)

        ' Caption text built from the display strings and the path.
        oFileOp.lpszProgressTitle = DISPLAYTEXT("WebCTExp-Sending") & " " & sPath & " " & DISPLAYTEXT("WebCTExp-MsgRecycleBin")
        ' Call the FileOperation function to begin deletion.
        Try
            ' Delegates the function to the SHFileOperation function in the shell32 dll.
            SHFileOperation(oFileOp)


        Catch ex As DllNotFoundException
            ' If shell32 cannot be loaded, the VB file-system helper still sends the file to the
            ' recycle bin and only shows dialogs on errors.
            FileIO.FileSystem.DeleteFile(sPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch oEx
            ' Any other failure is shown as a message, and the function still returns 0.
            MsgBox(oEx.Message)

        End Try

        ' The SHFileOperation result is not inspected, so 0 only means the call was made.
        Return (0)

    End Function

    ''' <summary>
    ''' Shows the backup list and refills it; BackupView must be visible first so FillSessions reads
    ''' the Backup folder.
    ''' </summary>
    Private Sub optBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackup.Click

        If optBackup.Checked = True Then
            BackupView.Visible = True
            SessionView.Visible = False
            FillSessions()
        End If

    End Sub

    ''' <summary>
    ''' The grade column and maximum fields can only be edited while the box is checked.
    ''' </summary>
    Private Sub chkAddGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddGrade.CheckedChanged

        lblCol.Enabled = chkAddGrade.Checked
        txtCol.Enabled = chkAddGrade.Checked
        lblMax.Enabled = chkAddGrade.Checked
        txtMax.Enabled = chkAddGrade.Checked
    End Sub

    ''' <summary>
    ''' Needs TempSession\TPSession.xml. It matches each participant location to the report with the
    ''' same location name and turns participants with non-empty responses into Student entries in
    ''' pStuds. If the file is missing, it shows a warning and re-enables navigation.
    ''' </summary>
    Sub BreakdownData()
        'Fill structure and intialize main vars
        Dim rReps() As Structures.ReportInfo
        Dim ppartcnt As Integer, tqcnt As Integer, ltcnt As Integer, partcnt As Integer
        Dim ValueFound As Boolean

        If File.Exists(TempSession & "\TPSession.xml") = True Then
            Dim xmlLastQuestions As XmlDocument = New XmlDocument
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Try
                ' A load error is shown, and the document is set to Nothing so the rest is
                ' skipped.
                xmlLastQuestions.Load(TempSession & "\TPSession.xml")
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                xmlLastQuestions = Nothing

            End Try

            ' The progress bar is stepped once after each main stage: load, participants and
            ' reports.
            PBar.Value = PBar.Value + 1

            If xmlLastQuestions Is Nothing = False Then


                'Fill the participantlist object with the participants and information 
                Dim pList As Structures.ParticipantList
                ' Fills pList from the loaded XML with the participant locations, fields and
                ' header-name lookup used below.
                FillPartInfo(pList, xmlLastQuestions)
                'in the participant object and reports object

                'Only go on if there are participants.
                If pList.HasParticipants Then


                    PBar.Value = PBar.Value + 1

                    'Fill the report info object
                    FillReportInfo(rReps, xmlLastQuestions, True)
                    ' FillReportInfo has filled rReps from the same XML by this point.
                    PBar.Value = PBar.Value + 1
                    Dim tmpLocs() As String
                    If rReps Is Nothing = False Then
                        ' tmpLocs runs parallel to rReps, so Array.IndexOf on a location name
                        ' gives the matching report's index.
                        ReDim tmpLocs(UBound(rReps))
                        For ltcnt = 0 To UBound(rReps)
                            tmpLocs(ltcnt) = rReps(ltcnt).Location

                        Next ltcnt
                    End If
                    For tqcnt = LBound(pList.Location) To UBound(pList.Location)
                        ' The maximum is recomputed for each location as the location count times
                        ' that location's participant count, plus one, and Value restarts at 0; 2
                        ' locations of 10 participants give 21.
                        PBar.Maximum = pList.Location.Length * pList.Location(tqcnt).Participant.Length + 1
                        PBar.Value = 0
                        For partcnt = LBound(pList.Location(tqcnt).Participant) To UBound(pList.Location(tqcnt).Participant)
                            System.Windows.Forms.Application.DoEvents()
                            'Find the index of the report's location name in the pList's location array
                            If tmpLocs Is Nothing Then
                                ppartcnt = -1
                            Else
                                ' -1 means no report carries this location's name, and each
                                ' participant of the location is skipped.
                                ppartcnt = Array.IndexOf(tmpLocs, pList.LocIndex(tqcnt))
                            End If
                            'Check to see if report's location has data for this participant
                            'is pList.Location(x).Participant(z).UnitID within the number of lines
                            ' of rList().Participant?
                            'Allow for cases where no particpant information is available
                            If ppartcnt <> -1 AndAlso (pList.Location(tqcnt).Participant(partcnt).UnitID > 0 And rReps(ppartcnt).HasResponses) AndAlso pList.Location(tqcnt).Participant(partcnt).UnitID <= UBound(rReps(ppartcnt).PartResps) AndAlso rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses <> "" Then

                                ' Reached only when a report matched, the UnitID is above 0 and no
                                ' higher than PartResps' upper bound, and that row's Responses is
                                ' not empty; AndAlso stops rReps(-1) from being read, and UnitID 3
                                ' with an upper bound of 5 passes.
                                ValueFound = True

                                'Replace symbols with ExcelFriendly symbols
                                rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses = Replace(rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses, ";", Chr(9))
                                ' Original ";" were turned into tabs on the line above before DEL1
                                ' becomes ";" here; in the other order the restored semicolons
                                ' would also become tabs. The edits are written back into rReps.
                                rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses = Replace(rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses, DEL1, ";")
                                rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses = Replace(rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses, DEL2, ",")
                                rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses = Replace(rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses, DEL3, "/")


                                Dim sData() As String
                                ' Tabs now separate the individual answers.
                                sData = Split(rReps(ppartcnt).PartResps(pList.Location(tqcnt).Participant(partcnt).UnitID).Responses, Chr(9))
                                Dim tmpName As String
                                tmpName = ""


                                ' Each name part is added with a leading space only when its
                                ' header exists and the field is not empty.
                                If pList.HeaderNameHash.Contains("First Name") Then
                                    If pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("First Name"))) IsNot Nothing AndAlso pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("First Name"))) <> "" Then
                                        tmpName = tmpName & " " & pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("First Name")))
                                    End If
                                End If
                                If pList.HeaderNameHash.Contains("Last Name") Then
                                    If pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("Last Name"))) IsNot Nothing AndAlso pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("Last Name"))) <> "" Then
                                        tmpName = tmpName & " " & pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("Last Name")))
                                    End If
                                End If
                                'if there is no data, assign a default value to the participant's name.
                                If Replace(tmpName, " ", "") = "" Then
                                    ' With no usable name, a label plus the UnitID is used, for
                                    ' example UnitID 7 gives the Participant display text followed
                                    ' by " 7".
                                    tmpName = DISPLAYTEXT("WebCTExp-Participant") & " " & pList.Location(tqcnt).Participant(partcnt).UnitID
                                End If

                                ' Grows the array by one and keeps earlier students; StudCnt was
                                ' reset to 0 when the wizard started, so a new run writes from
                                ' index 0 again.
                                ReDim Preserve pStuds(StudCnt)
                                pStuds(StudCnt) = New Student()
                                ' These field lookups index HeaderNameHash directly, without the
                                ' Contains checks used for the display name.
                                pStuds(StudCnt).fName = pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("First Name")))
                                pStuds(StudCnt).lName = pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("Last Name")))
                                pStuds(StudCnt).PiD = pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("WCT Person ID")))
                                pStuds(StudCnt).WCTiD = pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("WebCT ID")))
                                pStuds(StudCnt).KPID = pList.Location(tqcnt).Participant(partcnt).Pfields(CInt(pList.HeaderNameHash("Device ID")))
                                Try
                                    ' The score row comes from Location.UnitIDIndex(partcnt), not
                                    ' from the UnitID used in the response check above.
                                    pStuds(StudCnt).Score = CStr(rReps(ppartcnt).PartResps(pList.Location(tqcnt).UnitIDIndex(partcnt)).PTotal)
                                    ' A total of "0" whose responses are only dashes, tabs and
                                    ' spaces counts as unanswered and becomes "-"; for example "-
                                    ' \t-" strips to "".
                                    If pStuds(StudCnt).Score = "0" Then
                                        Dim tmp As String = rReps(ppartcnt).PartResps(pList.Location(tqcnt).UnitIDIndex(partcnt)).Responses
                                        tmp = tmp.Replace("-", "")
                                        tmp = tmp.Replace(Chr(9), "")
                                        tmp = tmp.Replace(" ", "")
                                        If tmp = "" Then
                                            pStuds(StudCnt).Score = "-"
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Any failed lookup or conversion also marks the student as
                                    ' "-".
                                    pStuds(StudCnt).Score = "-"
                                End Try
                                ' Only matched participants advance the count.
                                StudCnt += 1

                            End If
                            ' Steps once per participant, matched or not, in line with the
                            ' per-location maximum set above.
                            PBar.Value = PBar.Value + 1
                        Next partcnt
                    Next tqcnt
                End If

            End If

            ' Drops the document and forces a collection before the cursor is restored.
            xmlLastQuestions = Nothing

            GC.Collect()
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Else
            'If no session file exists, this is sent. 
            lblWarning3.Text = DISPLAYTEXT("WebCTExp-ErrRetrievingSess")
            ' The Back and Next buttons are enabled again so the user can leave this step after
            ' the failure.
            lblWarning3.Visible = True
            btnBack.Enabled = True
            btnNext.Enabled = True
        End If


    End Sub

End Class
