Imports System.Xml

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The participant-list library through its public classes, as a presenting program calls it:
''' the wizard, the Participant Information Dialog and the caption-to-key map.
''' </summary>
Public Class ParticipantListTests
    ''' <summary>
    ''' Folder under the user's Personal folder where the wizard writes its lists. The first test
    ''' compares the returned path with it, and custom templates are kept in its Templates
    ''' subfolder.
    ''' </summary>
    Private Shared ReadOnly Property Participants As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa", "Participants")

    ''' <summary>
    ''' Runs work on the UI thread while a timer calls drive with each open form (and oMain), one
    ''' call at a time, until work returns.
    ''' </summary>
    Private Shared Sub Driving(ByVal work As Action, ByVal drive As Action(Of Form), Optional ByVal oMain As Form = Nothing)
        ' Everything runs inside OnUi, so the timer and the work share one thread. A Windows Forms
        ' timer ticks only while that thread pumps messages, so drive runs from inside the message
        ' loop of whatever modal form work is showing.
        OnUi(Sub()
                 ' Guards against re-entry. drive may pump messages itself (Pump, or a click that
                 ' shows a modal form), and a tick raised meanwhile would call drive again on the
                 ' same forms. The flag makes that nested tick return at once.
                 Dim bBusy As Boolean
                 ' At 100 ms the open forms are polled about ten times a second.
                 Dim oTimer As New Timer With {.Interval = 100}
                 AddHandler oTimer.Tick, Sub()
                                             If bBusy Then Return
                                             bBusy = True
                                             Try
                                                 ' Mono may drop the main form from OpenForms once a dialog over it has closed.
                                                 Dim lForms As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
                                                 ' The main form is added back only while it is still
                                                 ' visible, so a form that has already closed is
                                                 ' never driven.
                                                 If oMain IsNot Nothing AndAlso oMain.Visible AndAlso Not lForms.Contains(oMain) Then lForms.Add(oMain)
                                                 ' Iterates a snapshot, so drive can open or close
                                                 ' forms without changing the collection being
                                                 ' walked.
                                                 For Each f As Form In lForms
                                                     drive(f)
                                                 Next
                                             Finally
                                                 ' The flag is cleared even when drive throws, so
                                                 ' later ticks still reach the forms.
                                                 bBusy = False
                                             End Try
                                         End Sub
                 ' The timer is started before work, so it is already running when work shows its
                 ' first modal form.
                 oTimer.Start()
                 Try
                     work()
                 Finally
                     ' Disposing in Finally stops the ticks once work returns or throws, so no
                     ' later test is driven by this test's callback.
                     oTimer.Dispose()
                 End Try
             End Sub)
    End Sub

    ''' <summary>A copy of the hand-made list (Data/List.tpp) in a new file.</summary>
    Private Shared Function ListCopy() As String
        ' The "N" format gives 32 hex digits without hyphens, so each call yields a distinct file
        ' and no two tests edit the same copy.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "plist-" & Guid.NewGuid().ToString("N") & ".tpp")
        ' The source list sits next to the test binaries. File.Copy fails if the target exists,
        ' which the fresh name avoids.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "List.tpp"), sFile)
        Return sFile
    End Function

    <Fact>
    Public Sub Wizard_WritesTheListOfTheCurrentLocations_AndOpensItInTheDialog()
        ' Gives the library a response-device file with an empty root element before the wizard
        ' runs.
        Dim sAppData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa")
        Directory.CreateDirectory(sAppData)
        File.WriteAllText(Path.Combine(sAppData, "responsedevices.xml"), "<responsedevices/>")
        ' Removes lists left by earlier runs whose names begin with "Class A", so each run starts
        ' without them.
        If Directory.Exists(Participants) Then Array.ForEach(Directory.GetFiles(Participants, "Class A*"), AddressOf File.Delete)
        ' One row of three cells: location COM3, 1 and 3. The assertion below expects this to
        ' yield three participants, COM3:1, COM3:2 and COM3:3.
        Dim Locations(0, 2) As String
        Locations(0, 0) = "COM3" : Locations(0, 1) = "1" : Locations(0, 2) = "3"
        Dim sPath As String = Nothing
        ' bDialog records that the dialog appeared. bStarted makes the wizard steps run once,
        ' since the timer sees frmPList on every tick.
        Dim bDialog As Boolean, bStarted As Boolean
        Driving(Sub() sPath = New TPParticipantListWizard().ShowWizard(Locations),
                Sub(f)
                    If AnswerMessage(f) IsNot Nothing Then Return
                    ' The dialog counts only when it and the wizard are the only open forms, that
                    ' is, with no message box over it. Its close is posted to run after this tick
                    ' returns.
                    If TypeOf f Is TPPartInfoDialog AndAlso Application.OpenForms.Count <= 2 Then
                        bDialog = True
                        f.BeginInvoke(New Action(AddressOf f.Close))
                    ElseIf TypeOf f Is frmPList AndAlso Not bStarted Then
                        bStarted = True
                        Dim w As frmPList = CType(f, frmPList)
                        w.txtNamePlist.Text = "Class A"
                        w.optCurrent.Checked = True
                        ' Four Next clicks, each followed by 100 ms of pumping so that step's
                        ' events settle. The fifth click is posted: it opens the modal dialog, and
                        ' if it ran inside drive, bBusy would stay True and no tick could ever
                        ' close the dialog.
                        For i As Integer = 1 To 4
                            w.btnNext.PerformClick()
                            Pump(100)
                        Next
                        f.BeginInvoke(New Action(Sub() w.btnNext.PerformClick()))
                    End If
                End Sub)
        ' The returned path is turned to forward slashes before it is compared with the
        ' Path.Combine result.
        Assert.Equal(Path.Combine(Participants, "Class A.tpp"), sPath.Replace("\", "/"))
        Assert.True(bDialog, "the list opens in the Participant Information Dialog")
        Dim doc As XmlDocument = LoadXml(sPath)
        ' Pairs of location and unit id in document order, one participant per unit from 1 to 3.
        Assert.Equal({"COM3:1", "COM3:2", "COM3:3"}, doc.SelectNodes("//participant").Cast(Of XmlElement).Select(Function(p) p.GetAttribute("location") & ":" & p.GetAttribute("unitid")).ToArray())
        ' The six header items a list written with the current-locations option carries.
        Assert.Equal({"Location", "Device #", "Last Name", "First Name", "Device ID", "Student ID"}, doc.SelectNodes("//headeritems/item").Cast(Of XmlElement).Select(Function(i) i.InnerText).ToArray())
    End Sub

    ''' <summary>Answers an input box (a form of the runtime with a text box) with the text; False for any other form.</summary>
    Private Shared Function AnswerInput(ByVal f As Form, ByVal sText As String) As Boolean
        ' Both library forms hold text boxes, so they are excluded. Any other form with at least
        ' one text box is taken as an input box.
        If TypeOf f Is frmPList OrElse TypeOf f Is TPPartInfoDialog OrElse Not AllControls(f).OfType(Of TextBox).Any() Then Return False
        AllControls(f).OfType(Of TextBox).First().Text = sText
        ' "&" is stripped because it marks a mnemonic in button captions. First throws if the form
        ' has no OK button.
        Dim oOK As Button = AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK")
        ' The click is posted, so the input box's modal loop ends after this tick rather than
        ' inside it.
        f.BeginInvoke(New Action(Sub() oOK.PerformClick()))
        Return True
    End Function

    ''' <summary>
    ''' A custom template: named on step 1 and saved with its field on Finish; listed by its name in
    ''' the next run, where choosing it loads its field; Delete removes its file.
    ''' </summary>
    <Fact>
    Public Sub Wizard_CustomTemplateIsSavedChosenAndDeleted()
        ' The template is deleted first, so the assertion reads the file this run writes.
        Dim sTemplate As String = Path.Combine(Participants, "Templates", "Mine.tpc")
        If File.Exists(sTemplate) Then File.Delete(sTemplate)
        Dim Locations(0, 2) As String
        Locations(0, 0) = "COM3" : Locations(0, 1) = "1" : Locations(0, 2) = "2"
        ' Stages: 0 fills step one and chooses Custom, 1 waits for the name prompt, 2 adds the
        ' field and finishes, 3 and later do nothing further to the wizard.
        Dim iStage As Integer = 0
        ' While the wizard changes step (its events run meanwhile), it ignores Next.
        Dim OnHold = Function() CBool(GetType(frmPList).Assembly.GetType("TPParticipantListLib.PListData").GetField("m_bOnHold").GetValue(Nothing))
        ' Call is needed because a VB statement cannot begin with New.
        Driving(Sub() Call New TPParticipantListWizard().ShowWizard(Locations),
                Sub(f)
                    If AnswerMessage(f) IsNot Nothing Then Return
                    ' At stage 1, the input box raised by the posted Next receives the template
                    ' name "Mine".
                    If iStage = 1 AndAlso AnswerInput(f, "Mine") Then
                        iStage = 2
                    ElseIf TypeOf f Is TPPartInfoDialog Then
                        f.BeginInvoke(New Action(AddressOf f.Close))
                    ElseIf TypeOf f Is frmPList AndAlso iStage <> 1 AndAlso iStage < 3 AndAlso Application.OpenForms.Count = 1 AndAlso Not OnHold() Then
                        Dim w As frmPList = CType(f, frmPList)
                        If iStage = 0 Then
                            w.txtNamePlist.Text = "Class T"
                            w.optCurrent.Checked = True
                            w.btnNext.PerformClick() : Pump(100)
                            w.btnCustom.Checked = True
                            ' Next is posted, so the name prompt it raises is driven by a later
                            ' tick that sees stage 1.
                            f.BeginInvoke(New Action(Sub() w.btnNext.PerformClick()))
                        ElseIf iStage = 2 Then
                            w.txtMyField.Text = "Shoe"
                            ' Puts "Shoe" into the template's field list before the remaining
                            ' steps.
                            w.btnAddField.PerformClick()
                            w.btnNext.PerformClick() : Pump(100)
                            w.btnNext.PerformClick() : Pump(100)
                            ' The final Next is posted: it finishes the wizard, and the dialog it
                            ' opens is closed by the branch above.
                            f.BeginInvoke(New Action(Sub() w.btnNext.PerformClick()))
                        End If
                        ' Moves 0 to 1 and 2 to 3.
                        iStage += 1
                    End If
                End Sub)
        ' The saved template holds exactly the one field added at stage 2.
        Assert.Equal("<template><field>Shoe</field></template>", LoadXml(sTemplate).DocumentElement.OuterXml)
        Dim lFields As New List(Of String)
        Dim lShown As New List(Of String)
        iStage = 0
        ' Second run of the wizard: it should list "Mine", load its field, and delete it.
        Driving(Sub() Call New TPParticipantListWizard().ShowWizard(Locations),
                Sub(f)
                    ' AnswerMessage would click OK or No, so the message box raised after Delete
                    ' is answered Yes here instead.
                    If iStage = 1 AndAlso f.GetType().Name.Contains("MessageBox") Then
                        Dim oYes As Button = AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes")
                        f.BeginInvoke(New Action(Sub() oYes.PerformClick()))
                    ElseIf TypeOf f Is frmPList AndAlso iStage = 0 Then
                        iStage = 1
                        Dim w As frmPList = CType(f, frmPList)
                        w.btnNext.PerformClick() : Pump(100)
                        w.btnCustom.Checked = True
                        ' The first entry of TempView is skipped; the remaining names are the
                        ' custom templates, expected to be exactly {"Mine"}.
                        lShown.AddRange(w.TempView.Items.Cast(Of ListViewItem).Skip(1).Select(Function(i) i.Text))
                        ' Selecting the first custom template loads its fields into
                        ' lstFieldsAdded, which the next line reads.
                        w.TempView.Items(1).Selected = True
                        lFields.AddRange(w.lstFieldsAdded.Items.Cast(Of String))
                        f.BeginInvoke(New Action(Sub() w.btnDelete.PerformClick()))
                    ElseIf TypeOf f Is frmPList AndAlso iStage = 1 AndAlso Application.OpenForms.Count = 1 Then
                        iStage = 2
                        f.BeginInvoke(New Action(AddressOf f.Close))
                    End If
                End Sub)
        Assert.Equal({"Mine"}, lShown)
        Assert.Equal({"Shoe"}, lFields)
        Assert.False(File.Exists(sTemplate))
    End Sub

    ''' <summary>A click on a column header selects the column for the column commands: a field is removed, another renamed, and the list saved so.</summary>
    <Fact>
    Public Sub Dialog_HeaderClick_RemovesAndRenamesAField()
        ' A fresh copy, so the saved changes do not reach Data/List.tpp.
        Dim sFile As String = ListCopy()
        Dim iStage As Integer = 0
        ' A click on a header as the grid gets it: down, up, then click.
        Dim ClickHeader As Action(Of DataGridView, String) = Sub(g, sName)
                                                                 Dim r As Drawing.Rectangle = g.GetCellDisplayRectangle(g.Columns(sName).Index, -1, False)
                                                                 Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
                                                                 CallPrivate(g, "OnMouseDown", e)
                                                                 CallPrivate(g, "OnMouseUp", e)
                                                                 CallPrivate(g, "OnMouseClick", e)
                                                             End Sub
        Driving(Sub() Call New TPPartInfoDialog().ShowPartInfoDialog(sFile),
                Sub(f)
                    ' The input box opened by Rename Field receives "Size", the column's new name.
                    If AnswerMessage(f) IsNot Nothing OrElse AnswerInput(f, "Size") Then Return
                    If Not TypeOf f Is TPPartInfoDialog OrElse Application.OpenForms.Count > 1 Then Return
                    Dim d As TPPartInfoDialog = CType(f, TPPartInfoDialog)
                    ' Fewer than two rows means the list has not loaded yet, so the tick waits.
                    If d.PLGridView.Rows.Count < 2 Then Return
                    Select Case iStage
                        Case 0
                            ClickHeader(d.PLGridView, "fld-Voting Weight")
                            ' MenuConfigurations is invoked after each header click, before the
                            ' column command is clicked.
                            CallPrivate(d, "MenuConfigurations", d.MenuStrip1, EventArgs.Empty)
                            d.mnuRemoveField.PerformClick()
                            ClickHeader(d.PLGridView, "fld-Shoe")
                            CallPrivate(d, "MenuConfigurations", d.MenuStrip1, EventArgs.Empty)
                            ' Rename is posted, because its input box must be answered by a later
                            ' tick.
                            d.BeginInvoke(New Action(Sub() d.mnuRenameField.PerformClick()))
                        Case 1
                            d.BeginInvoke(New Action(Sub() d.mnuSave.PerformClick()))
                        Case 2
                            d.BeginInvoke(New Action(Sub() d.btnDone.PerformClick()))
                    End Select
                    iStage += 1
                End Sub)
        Dim doc As XmlDocument = LoadXml(sFile)
        ' "Voting Weight" is gone and "Shoe" now reads "Size"; the other headers keep their order.
        Assert.Equal({"Location", "Device #", "Last Name", "Device ID", "Size", "Team A"}, doc.SelectNodes("//headeritems/item").Cast(Of XmlElement).Select(Function(i) i.InnerText).ToArray())
        ' Unit 2's value 40 stays under the renamed column.
        Assert.Equal("40", doc.SelectSingleNode("//participant[@unitid='2']/custom[@name='Size']").InnerText)
    End Sub

    ''' <summary>A caption shown in another language (Language.xml, section partlist) turns back into its English key.</summary>
    <Fact>
    Public Sub GetKeyFromValueShared_TurnsATranslatedCaptionBackIntoItsKey()
        Dim sFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa", "Language.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ' One translation in the partlist section: "Stimmgewicht" stands for the key "Voting
        ' Weight".
        File.WriteAllText(sFile, "<Language><partlist><String Key=""Voting Weight"">Stimmgewicht</String></partlist></Language>")
        Try
            ' The language is loaded again after the file is written, so the new caption is known.
            Language.InitLanguage()
            Dim oWizard As New TPParticipantListWizard()
            Assert.Equal("Voting Weight", oWizard.GetKeyFromValueShared("Stimmgewicht"))
            ' A caption with no entry comes back unchanged.
            Assert.Equal("Shoe", oWizard.GetKeyFromValueShared("Shoe"))
        Finally
            File.Delete(sFile)
            ' The file is removed and the language reloaded, so later tests use the default
            ' captions.
            Language.InitLanguage()
        End Try
    End Sub
    ''' <summary>Answers a message box with OK (or No) and returns its text; Nothing for any other form.</summary>
    Private Shared Function AnswerMessage(ByVal f As Form) As String
        ' A message box is recognised only by its type name containing "MessageBox".
        If Not f.GetType().Name.Contains("MessageBox") Then Return Nothing
        ' Joins every control's text with MessageText(f), so tests can search the result with
        ' Contains.
        Dim sText As String = String.Join(" ", AllControls(f).Select(Function(c) c.Text)) & " " & MessageText(f)
        Dim lButtons As List(Of Button) = AllControls(f).OfType(Of Button).ToList()
        ' OK is preferred; otherwise No, so a Yes/No prompt to save changes is declined.
        Dim oButton As Button = If(lButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK"), lButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "No"))
        ' Posted for the same reason as in AnswerInput: the box closes after this tick.
        f.BeginInvoke(New Action(Sub() oButton.PerformClick()))
        Return sText
    End Function

    ''' <summary>
    ''' Open keeps an edited list through a cancelled file dialog and offers to save it before another
    ''' list is opened; a list that cannot be read is reported, and the emptied grid cannot be saved.
    ''' </summary>
    <Fact>
    Public Sub Dialog_OpenAnotherList_OffersToSaveTheEdits_AndReportsAnUnreadableOne()
        Dim sFile As String = ListCopy()
        Dim sOther As String = ListCopy()
        ' A file that is not a list, used for the unreadable case.
        Dim sBad As String = Path.Combine(Path.GetTempPath(), "plist-bad.tpp")
        File.WriteAllText(sBad, "not a list")
        Dim lSeen As New List(Of String)
        Dim iStage As Integer = 0
        ' Starts True, so the assertion fails if stage 4 is never reached.
        Dim bSaveOn As Boolean = True
        Driving(Sub() Call New TPPartInfoDialog().ShowPartInfoDialog(sFile),
                Sub(f)
                    Dim sMessage As String = AnswerMessage(f)
                    If sMessage IsNot Nothing Then lSeen.Add(sMessage) : Return
                    ' A file dialog is recognised by a combo named fileNameComboBox or by a combo
                    ' in DropDown style.
                    Dim oCombo As ComboBox = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.Name = "fileNameComboBox" OrElse c.DropDownStyle = ComboBoxStyle.DropDown)
                    If oCombo IsNot Nothing Then
                        ' The first file dialog is cancelled, the second opens the other list, the third the unreadable one.
                        If iStage = 2 Then oCombo.Text = sOther
                        If iStage = 4 Then oCombo.Text = sBad
                        ' Stage 1 cancels; stages 2 and 4 open the name just typed. Answering the
                        ' save prompt with No happens in between, before the other list loads.
                        Dim oButton As Button = AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = If(iStage = 1, "Cancel", "Open"))
                        f.BeginInvoke(New Action(Sub() oButton.PerformClick()))
                        Return
                    End If
                    If Not TypeOf f Is TPPartInfoDialog OrElse Application.OpenForms.Count > 1 Then Return
                    Dim d As TPPartInfoDialog = CType(f, TPPartInfoDialog)
                    ' Stage 4 waits for the grid that the unreadable list leaves empty.
                    If (d.PLGridView.Rows.Count < 2) <> (iStage = 4) Then Return
                    Select Case iStage
                        Case 0
                            ' An edit, so the later Open meets unsaved changes.
                            d.PLGridView("fld-Device ID", 1).Value = "AB14"
                            d.BeginInvoke(New Action(Sub() d.mnuOpen.PerformClick()))
                        Case 1, 3
                            d.BeginInvoke(New Action(Sub() d.mnuOpen.PerformClick()))
                        Case 4
                            bSaveOn = d.mnuSave.Enabled
                            d.BeginInvoke(New Action(Sub() d.mnuReturn.PerformClick()))
                    End Select
                    iStage += 1
                End Sub)
        ' Exactly two messages: the save prompt, then the report for the unreadable list.
        Assert.Equal(2, lSeen.Count)
        Assert.Contains(Language.DISPLAYTEXT("InfoDlg-MsgSaveChanges"), lSeen(0))
        Assert.False(bSaveOn)
    End Sub

    ''' <summary>
    ''' Edit the list in the dialog: a duplicate Device ID and a bad voting weight are marked and
    ''' block saving; once mended, Save writes a list that opens again with the same content.
    ''' </summary>
    <Fact>
    Public Sub Dialog_DuplicateIdsAndBadWeightsBlockSaving_SaveWritesTheEdits()
        Dim sFile As String = ListCopy()
        Dim lSeen As New List(Of String)
        Dim iStage As Integer = 0
        Driving(Sub() Call New TPPartInfoDialog().ShowPartInfoDialog(sFile),
                Sub(f)
                    Dim sMessage As String = AnswerMessage(f)
                    If sMessage IsNot Nothing Then lSeen.Add(sMessage) : Return
                    ' Any file dialog is recorded and cancelled. The count of four below shows
                    ' that Save As never reached one.
                    If AllControls(f).OfType(Of ComboBox).Any(Function(c) c.Name = "fileNameComboBox" OrElse c.DropDownStyle = ComboBoxStyle.DropDown) Then
                        lSeen.Add("file dialog")
                        Dim oCancel As Button = AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Cancel")
                        f.BeginInvoke(New Action(Sub() oCancel.PerformClick()))
                        Return
                    End If
                    If Not TypeOf f Is TPPartInfoDialog OrElse Application.OpenForms.Count > 1 Then Return
                    Dim d As TPPartInfoDialog = CType(f, TPPartInfoDialog)
                    If d.PLGridView.Rows.Count < 2 Then Return
                    Select Case iStage
                        Case 0
                            ' A Device ID already used by another row, so Save reports duplicates.
                            d.PLGridView("fld-Device ID", 1).Value = "AB12"
                            d.BeginInvoke(New Action(Sub() d.mnuSave.PerformClick()))
                        Case 1
                            d.PLGridView("fld-Device ID", 1).Value = "AB14"
                            ' A weight of 0 is refused by Save at stage 1 and by Save As at stage
                            ' 2.
                            d.PLGridView("fld-Voting Weight", 1).Value = "0"
                            d.BeginInvoke(New Action(Sub() d.mnuSave.PerformClick()))
                        Case 2
                            d.BeginInvoke(New Action(Sub() d.mnuSaveAs.PerformClick()))
                        Case 3
                            d.PLGridView("fld-Voting Weight", 1).Value = "3"
                            ' Paste with an image on the clipboard leaves the selected cell as it is.
                            Clipboard.SetImage(New Drawing.Bitmap(1, 1))
                            d.PLGridView.ClearSelection()
                            ' Selects only the Shoe cell of unit 2, so the paste targets that cell
                            ' alone.
                            d.PLGridView("fld-Shoe", 1).Selected = True
                            ' The paste handler is called directly, with the menu item as sender.
                            CallPrivate(d, "mnuPaste_Click", d.mnuPaste, EventArgs.Empty)
                            d.BeginInvoke(New Action(Sub() d.mnuSave.PerformClick()))
                        Case 4
                            d.BeginInvoke(New Action(Sub() d.btnDone.PerformClick()))
                    End Select
                    iStage += 1
                End Sub)
        ' Duplicates, bad weight twice, then Saved; a file dialog would have made five.
        Assert.Equal(4, lSeen.Count)
        Assert.Contains(Language.DISPLAYTEXT("InfoDlg-DupsFound1"), lSeen(0))
        ' Save and Save As both refuse the bad weight.
        Assert.Contains(Language.DISPLAYTEXT("InfoDlg-InvalWeight1"), lSeen(1))
        Assert.Contains(Language.DISPLAYTEXT("InfoDlg-InvalWeight1"), lSeen(2))
        Assert.Contains(Language.DISPLAYTEXT("InfoDlg-Saved"), lSeen(3))
        Dim doc As XmlDocument = LoadXml(sFile)
        ' The header count stays at seven.
        Assert.Equal("7", CType(doc.SelectSingleNode("//headeritems"), XmlElement).GetAttribute("count"))
        Dim oJones As XmlElement = CType(doc.SelectSingleNode("//participant[@unitid='2']"), XmlElement)
        Assert.Equal("AB14", oJones.GetAttribute("id"))
        Assert.Equal("3", oJones.SelectSingleNode("weight").InnerText)
        ' The paste with an image left 40 in the Shoe cell.
        Assert.Equal("40", oJones.SelectSingleNode("custom[@name='Shoe']").InnerText)
        ' Unit 1's Team A group value survives the save.
        Assert.Equal("True", doc.SelectSingleNode("//participant[@unitid='1']/group[@name='Team A']").InnerText)
    End Sub
    ''' <summary>Import into the open list: comma-separated text (also with line feeds alone and only the names quoted), and the first sheet of an .xls file, land from the first row on and are saved.</summary>
    <Theory>
    <InlineData(False, False)>
    <InlineData(False, True)>
    <InlineData(True, False)>
    Public Sub Dialog_ImportsDelimitedTextAndExcelFromTheFirstRow(ByVal bXls As Boolean, ByVal bQuotedNamesLf As Boolean)
        Dim sFile As String = ListCopy()
        ' One fixed name per kind in the temp folder, overwritten by each case.
        Dim sImport As String = Path.Combine(Path.GetTempPath(), "plist-import" & If(bXls, ".xls", ".txt"))
        ' Two rows of four cells. The assertions read the first cell as the last name, the second
        ' as the Device ID and the fourth as the Shoe value.
        Dim rows As String()() = {New String() {"Brown", "CC01", "1", "44"}, New String() {"Green", "CC02", "2", "45"}}
        If bXls Then
            ' An HSSF workbook writes the binary .xls format; every cell is written as a string.
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim ws = wb.CreateSheet("Sheet1")
            For r As Integer = 0 To 1
                Dim oRow = ws.CreateRow(r)
                For c As Integer = 0 To 3
                    oRow.CreateCell(c).SetCellValue(rows(r)(c))
                Next
            Next
            Using fs As New FileStream(sImport, FileMode.Create)
                wb.Write(fs)
            End Using
        ElseIf bQuotedNamesLf Then
            ' Lines joined by a line feed alone, with only the name quoted, for example
            ' "Brown",CC01,1,44.
            File.WriteAllText(sImport, String.Join(vbLf, rows.Select(Function(r) """" & r(0) & """," & String.Join(",", r.Skip(1)))))
        Else
            File.WriteAllText(sImport, String.Join(vbCrLf, rows.Select(Function(r) String.Join(",", r))))
        End If
        Dim iStage As Integer = 0
        Dim bImported As Boolean
        ' Kept so drive can tell the dialog apart and pass it as oMain.
        Dim oDialog As New TPPartInfoDialog()
        Driving(Sub() oDialog.ShowPartInfoDialog(sFile),
                Sub(f)
                    If AnswerMessage(f) IsNot Nothing Then Return
                    Dim oCombo As ComboBox = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.Name = "fileNameComboBox" OrElse c.DropDownStyle = ComboBoxStyle.DropDown)
                    ' The import form is excluded because its own combos could match the
                    ' file-dialog test.
                    If oCombo IsNot Nothing AndAlso TypeOf f IsNot frmTxtImport Then
                        oCombo.Text = sImport
                        Dim oOpen As Button = AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open")
                        f.BeginInvoke(New Action(Sub() oOpen.PerformClick()))
                    ElseIf TypeOf f Is frmTxtImport Then
                        Dim t As frmTxtImport = CType(f, frmTxtImport)
                        ' Comma is chosen as the delimiter for text. Index 0 of cboTQ is chosen
                        ' for the quoted-names case.
                        If Not bXls Then t.radComma.Checked = True
                        If bQuotedNamesLf Then t.cboTQ.SelectedIndex = 0
                        bImported = True
                        t.btnImport.PerformClick()
                    ElseIf f Is oDialog AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(x) x IsNot oDialog) Then
                        Dim d As TPPartInfoDialog = CType(f, TPPartInfoDialog)
                        If d.PLGridView.Rows.Count < 2 Then Return
                        If iStage = 0 Then
                            ' The current cell is set to column 4 of row 1 before Get Delimited
                            ' Text. The asserts then expect the rows to land from unit 1 with the
                            ' last name and Device ID filled.
                            d.PLGridView.CurrentCell = d.PLGridView(4, 1)
                            d.BeginInvoke(New Action(Sub() d.mnuGetDelText.PerformClick()))
                        ElseIf iStage = 1 Then
                            ' The import has landed once the dialog has taken its text.
                            If Not bImported OrElse PListData.m_sText IsNot Nothing Then Return
                            ' Saves once the import has landed; the next stage closes the dialog
                            ' with Done.
                            d.BeginInvoke(New Action(Sub() d.mnuSave.PerformClick()))
                        Else
                            d.BeginInvoke(New Action(Sub() d.btnDone.PerformClick()))
                        End If
                        iStage += 1
                    End If
                End Sub, oDialog)
        Dim doc As XmlDocument = LoadXml(sFile)
        Dim oFirst As XmlElement = CType(doc.SelectSingleNode("//participant[@unitid='1']"), XmlElement)
        Assert.Equal("Brown", oFirst.SelectSingleNode("lastname").InnerText)
        Assert.Equal("CC01", oFirst.GetAttribute("id"))
        ' The second imported row's fourth cell, 45, lands in unit 2's Shoe field.
        Assert.Equal("45", doc.SelectSingleNode("//participant[@unitid='2']/custom[@name='Shoe']").InnerText)
    End Sub
End Class
