' Builds one shared table of interface and report texts and applies it to forms. InitLanguage
' fills DISPLAYTEXT from Language.xml under USERAPPDATA. When the file is absent, or any step of
' reading it throws, it falls back to SetEnglish, which clears the table and adds the built-in
' English values. SetCtlTexts and SetMenuTexts copy entries onto controls and menu items by
' matching a control's Name, a list view column's Tag, or a "TTip-" prefixed toolbar button name,
' so the table must be filled before either runs. CreateLanguageXML works the other way: it writes
' every key currently in the table, sorted, into the reports section of TP-Language.xml.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Xml

''' <summary>
''' All state here is shared module state, so each call of InitLanguage or SetEnglish replaces the
''' whole table for every reader. Option Strict Off above permits late binding of members such as
''' Name, Text and tooltiptext on objects passed as Object. It also permits implicit conversion of
''' XmlNode or Object values to XmlElement, ListView or String, so a value of the wrong type fails
''' only at run time.
''' </summary>
Public Module LanguageInitialization
    Private testhash As New Hashtable
    ''' <summary>
    ''' Keys are strings compared case-sensitively by the default Hashtable comparer, so "Fax" and
    ''' "fax" are separate entries. Reading a missing key through the indexer returns Nothing rather
    ''' than throwing, while Add throws on a key that is already present.
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable

    'Purpose:   Read Language.xml and add the key/values to the Language hashtable
    '           If Language.xml not found default English values will be added to the Language hashtable
    Public Sub InitLanguage()
        ' The document is local, so each call parses the file afresh; only DISPLAYTEXT keeps
        ' anything after the call returns.
        Dim LANGUAGEDOC As New XmlDocument
        Dim element_Renamed As XmlElement
        Dim i As Integer
        ' The two flags let the draleza loop stop as soon as both of its wanted keys have been
        ' seen, in either order.
        Dim foundITEM As Boolean = False
        Dim foundFEEDBACK As Boolean = False
        Dim myenum As System.Collections.IEnumerator

        ' Clearing first lets InitLanguage run more than once: without it, the Add calls in the
        ' reports loop would throw on keys left from the previous load, and a valid file would
        ' drop into the English fallback.
        DISPLAYTEXT.Clear()

        ' Only the file's presence is checked here; whether it parses and has the expected
        ' sections is discovered inside the Try.
        If System.IO.File.Exists(USERAPPDATA & "\Language.xml") Then
            Try
                ' With no resolver, references in the file to external resources such as a DTD or
                ' external entities are not fetched while it loads.
                LANGUAGEDOC.XmlResolver = Nothing
                LANGUAGEDOC.Load(USERAPPDATA & "\Language.xml")

                'Reports - populate Language Hash table with reports tag keys and text
                myenum = LANGUAGEDOC.DocumentElement.SelectSingleNode("reports").ChildNodes.GetEnumerator
                ' SelectSingleNode returns Nothing when the root has no reports child, and
                ' ChildNodes on Nothing throws. All three sections (reports, draleza,
                ' partlist) must exist for a translation to load at all.
                While myenum.MoveNext
                    ' Each child's Key attribute becomes the table key exactly as written, and its
                    ' InnerText, which joins all descendant text, becomes the value. No prefix is
                    ' added, so reports keys share one namespace with the control names, report
                    ' strings and field names that SetEnglish adds.
                    element_Renamed = myenum.Current
                    ' Add is used here rather than the indexer, so this is the step that rejects a
                    ' repeated key. The draleza and partlist sections assign through the indexer
                    ' and overwrite instead.
                    DISPLAYTEXT.Add(element_Renamed.GetAttribute("Key"), element_Renamed.InnerText)
                End While

                'DraleZa - populate Language Hash table with the DraleZa tag values
                'that are used here (Feedback-All, TBar-ImpPlist)
                myenum = LANGUAGEDOC.DocumentElement.SelectSingleNode("draleza").ChildNodes.GetEnumerator
                ' Only two keys are taken from draleza; every other child is read and ignored.
                ' Both are written through the indexer, so a draleza value replaces a reports
                ' entry with the same key instead of raising an error.
                While myenum.MoveNext
                    element_Renamed = myenum.Current
                    ' A key matched here is stored under its own name with no prefix, the same
                    ' "TBar-ImpPlist" and "Feedback-All" keys that SetEnglish adds.
                    If element_Renamed.GetAttribute("Key") = "TBar-ImpPlist" Then
                        DISPLAYTEXT(element_Renamed.GetAttribute("Key")) = element_Renamed.InnerText
                        foundITEM = True
                    ElseIf element_Renamed.GetAttribute("Key") = "Feedback-All" Then
                        'set "ALL" to translation (ALL in all capital letters)
                        DISPLAYTEXT(element_Renamed.GetAttribute("Key")) = element_Renamed.InnerText.ToUpper
                        ' ToUpper on the line above follows the current culture's casing rules, so
                        ' a translated "Tous" is stored as "TOUS". Once this flag and foundITEM
                        ' are both true the loop exits. If either key is absent, the loop runs to
                        ' the end and that key stays out of the table unless reports supplied it,
                        ' with no error and no English fallback.
                        foundFEEDBACK = True
                    End If

                    'if both keys found then resume loading language keys and text
                    If foundITEM And foundFEEDBACK Then Exit While
                End While

                'Plist - populate Language Hash table with up to 20 Plist tag keys and text
                'note: keys are given a "plist-" prefix to track the key name in the table
                i = 0
                myenum = LANGUAGEDOC.DocumentElement.SelectSingleNode("partlist").ChildNodes.GetEnumerator
                While myenum.MoveNext
                    element_Renamed = myenum.Current

                    ' Exactly twenty field names pass this filter, the same twenty that SetEnglish
                    ' adds with a "plist-" prefix. Any other Key, including one that differs only
                    ' in spacing, is skipped by Continue While and does not count toward the
                    ' limit.
                    If Not (element_Renamed.GetAttribute("Key") = "Device ID") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Location") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "First Name") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Last Name") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Device #") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Voting Weight") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Address 1") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Address 2") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "City") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "State/Province") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Zip/Postal Code") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Country") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Phone") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Mobile") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Fax") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Company") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Title") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Email") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Department") AndAlso _
                       Not (element_Renamed.GetAttribute("Key") = "Student ID") Then Continue While

                    ' The prefix keeps a field label apart from same-named keys elsewhere in the
                    ' table. For example, a partlist Key of "City" is stored as "plist-City",
                    ' leaving any unprefixed "City" key from reports untouched. The indexer
                    ' overwrites, so a repeated field name keeps its last value.
                    DISPLAYTEXT("plist-" & element_Renamed.GetAttribute("Key")) = element_Renamed.InnerText

                    ' Only entries that passed the filter reach this increment, so i counts
                    ' accepted fields, not child elements.
                    i += 1
                    ' The loop ends right after the twentieth accepted entry, when i goes from 19
                    ' to 20. Because only twenty distinct names are accepted, the cap matters only
                    ' when names repeat. If "City" appears twice, both copies count, and any
                    ' accepted element after the twentieth match is never read, even a field name
                    ' not yet seen.
                    If i > 19 Then Exit While
                End While

            Catch ex As Exception
                'if we hit an error, just set language to English
                Console.WriteLine(ex.ToString)
                ' The Catch runs SetEnglish, which clears the table first. Keys already read from
                ' a half-loaded file are dropped rather than mixed with English. Any error in this
                ' Try ends here: malformed XML, a missing reports, draleza or partlist
                ' section, a non-element child, or a repeated Key under reports.
                SetEnglish()
            End Try
        Else
            ' With no Language.xml the table gets the built-in English values, the same call the
            ' Catch makes after a failed load.
            SetEnglish()
        End If
    End Sub

    'Purpose:   Add the English key/values directly to the Language hashtable
    '           If Language.xml is not found then the default English values will be added
    Sub SetEnglish()
        'DraleZa Tags
        DISPLAYTEXT.Clear()
        ' Clear runs first because every entry in this method goes in through Add, which throws on
        ' a key already present. By the same rule, each key below may appear only once. Keys are
        ' case-sensitive, so pairs such as "Fax" and "fax", or "Phone1" and "phone1", both coexist
        ' further down.
        DISPLAYTEXT.Add("TBar-ImpPlist", "Import a Participant List")
        ' Stored already in capitals, matching the ToUpper that InitLanguage applies to a
        ' translated value for this key.
        DISPLAYTEXT.Add("Feedback-All", "ALL")
        ' These twenty "plist-" keys correspond one to one with the twenty partlist names
        ' InitLanguage accepts. In English each value is just the name after the prefix, for
        ' example "plist-Zip/Postal Code" gives "Zip/Postal Code".
        DISPLAYTEXT.Add("plist-Device ID", "Device ID")
        DISPLAYTEXT.Add("plist-First Name", "First Name")
        DISPLAYTEXT.Add("plist-Device #", "Device #")
        DISPLAYTEXT.Add("plist-Address 1", "Address 1")
        DISPLAYTEXT.Add("plist-Address 2", "Address 2")
        DISPLAYTEXT.Add("plist-City", "City")
        DISPLAYTEXT.Add("plist-State/Province", "State/Province")
        DISPLAYTEXT.Add("plist-Zip/Postal Code", "Zip/Postal Code")
        DISPLAYTEXT.Add("plist-Country", "Country")
        DISPLAYTEXT.Add("plist-Phone", "Phone")
        DISPLAYTEXT.Add("plist-Mobile", "Mobile")
        DISPLAYTEXT.Add("plist-Fax", "Fax")
        DISPLAYTEXT.Add("plist-Company", "Company")
        DISPLAYTEXT.Add("plist-Title", "Title")
        DISPLAYTEXT.Add("plist-Email", "Email")
        DISPLAYTEXT.Add("plist-Department", "Department")
        DISPLAYTEXT.Add("plist-Student ID", "Student ID")
        DISPLAYTEXT.Add("plist-Location", "Location")
        DISPLAYTEXT.Add("plist-Voting Weight", "Voting Weight")
        DISPLAYTEXT.Add("plist-Last Name", "Last Name")

        'Primary REPORTS Strings - these keys need to be defined in the Language.xml for the translated langauges
        'Default to English values if Language.xml is not found
        DISPLAYTEXT.Add("WebCTid", "WebCT ID")
        ' From here down, keys are added without a prefix. When a Language.xml loads successfully,
        ' none of these English values are added, so every one of these keys must then come from
        ' the file's reports section.
        DISPLAYTEXT.Add("WCTPersID", "WCT Person ID")
        DISPLAYTEXT.Add("CurSessTPZ", "Current Session.tpz")
        DISPLAYTEXT.Add("Ques", "Question")
        ' A trailing "+" in a key marks the plural of the key without it, as with Ques and Ques+,
        ' and later SelfAssAns and SelfAssAns+.
        DISPLAYTEXT.Add("Ques+", "Questions")
        DISPLAYTEXT.Add("Ans+", "Answers")
        DISPLAYTEXT.Add("SessName", "Session Name")
        DISPLAYTEXT.Add("Created", "Created")
        DISPLAYTEXT.Add("Essay", "(essay)")
        DISPLAYTEXT.Add("Moment", "(moment to moment)")
        DISPLAYTEXT.Add("FillBlank", "(fill in the blank)")
        DISPLAYTEXT.Add("Matching", "(matching)")
        DISPLAYTEXT.Add("KeyWds", "Keywords")
        DISPLAYTEXT.Add("RespOther", "Response Other")
        DISPLAYTEXT.Add("Tot", "Total")
        DISPLAYTEXT.Add("Tots", "Totals")
        DISPLAYTEXT.Add("Page", "Page &P of &N")
        DISPLAYTEXT.Add("TurnRepType", "Turning Report Type")
        DISPLAYTEXT.Add("Bund", "Bundle")
        DISPLAYTEXT.Add("Dev#", "Device #")
        DISPLAYTEXT.Add("DevID", "Device ID")
        DISPLAYTEXT.Add("Loc", "Location")
        DISPLAYTEXT.Add("TotPts", "Total Points")
        DISPLAYTEXT.Add("Tot%Cor", "Total % Correct")
        ' Keys may contain symbols such as "%", "#" or "+". Here "0%" and "100%" map to themselves
        ' so that a translation can replace them.
        DISPLAYTEXT.Add("0%", "0%")
        DISPLAYTEXT.Add("100%", "100%")
        DISPLAYTEXT.Add("VoteWeight", "Voting Weight")
        DISPLAYTEXT.Add("FName", "First Name")
        DISPLAYTEXT.Add("LName", "Last Name")
        DISPLAYTEXT.Add("Resp", "Response")
        DISPLAYTEXT.Add("Resps", "Responses")
        DISPLAYTEXT.Add("Perc", "percent")
        DISPLAYTEXT.Add("Cnt", "count")
        DISPLAYTEXT.Add("VoteWt", "Voting Weight")
        DISPLAYTEXT.Add("NoStds", "No Standards found in selected session.")
        DISPLAYTEXT.Add("NoGrps", "No Groups found in selected session.")
        DISPLAYTEXT.Add("NoRespInPart", "No responses found for the included Participant List.")
        DISPLAYTEXT.Add("TP-Reps", "DraleZa - Reports")
        DISPLAYTEXT.Add("Turning", "Turning")
        DISPLAYTEXT.Add("Part", "Participant")
        DISPLAYTEXT.Add("ResByQues", "Results by Question")
        DISPLAYTEXT.Add("ResByPart", "Results by Participant")

        'Control texts - the key is the control name
        'frmMain
        DISPLAYTEXT.Add("frmMain", "Report Wizard")
        ' Control entries are keyed by control Name. SetCtlTexts sets a control's Text when its
        ' Name is a key, so a label named Label10 shows this prompt. A key that matches no control
        ' is never read by that method.
        DISPLAYTEXT.Add("Label10", "Please select the report(s) to generate")
        DISPLAYTEXT.Add("BtnGenReport", "Generate Report")
        DISPLAYTEXT.Add("ChkPrintPageBreaks", "Include Page Breaks (in all that apply)")
        DISPLAYTEXT.Add("btnCancel", "Cancel")
        DISPLAYTEXT.Add("btnBack", "Back")
        DISPLAYTEXT.Add("btnNext", "Next")
        DISPLAYTEXT.Add("btnFinish", "Finish")
        DISPLAYTEXT.Add("lblCurSess", "Selected session: ")
        ' frmMain: report wizard->current session tab > report viewer>
        DISPLAYTEXT.Add("ColumnHeader10", "Report Name")
        ' frmMain: report wizard->current session tab > report viewer>
        DISPLAYTEXT.Add("ColumnHeader11", "Description")

        'Current Session Start Page
        DISPLAYTEXT.Add("label1", "What would you like to do?")
        DISPLAYTEXT.Add("optGenerateReports", "Generate Reports")
        DISPLAYTEXT.Add("optExport", "Export Session Data")
        DISPLAYTEXT.Add("optMerge", "Merge Session Files")
        DISPLAYTEXT.Add("optExtractPartList", "Extract Participant List")
        DISPLAYTEXT.Add("optExtractPPT", "Extract PowerPoint Presentations")
        DISPLAYTEXT.Add("optExtractXML", "Extract Session XML File")
        DISPLAYTEXT.Add("optSendMail", "Send Sessions Using Outlook")
        DISPLAYTEXT.Add("optEditSession", "Edit Session")

        ' frmMain: Session Wizard
        DISPLAYTEXT.Add("Label3", "Please select your session(s)")
        DISPLAYTEXT.Add("chkUseCurSession", "Use Current Session")
        DISPLAYTEXT.Add("optSessions", "My Session Files")
        DISPLAYTEXT.Add("optBackup", "My Backup Session Files")

        ' frmMain-Session Wizard >Merge Sessions
        DISPLAYTEXT.Add("ColumnHeader1", "Name")
        ' frmMain-Session Wizard >Merge Sessions
        DISPLAYTEXT.Add("ColumnHeader2", "Date")

        'frmMain-Session Wizard >My Session Files
        DISPLAYTEXT.Add("SessViewF5Key", "Press F5 to refresh the sessions list")

        'frmMain-Session Wizard >Merge Sessions
        DISPLAYTEXT.Add("RadioButton1", "Complete Merge")
        'frmMain-Session Wizard >Merge Sessions
        DISPLAYTEXT.Add("RadioButton2", "Only Merge Session Results")

        'toolbar
        DISPLAYTEXT.Add("BtnExtractSessionXML", "Extract Session XML File")
        DISPLAYTEXT.Add("BtnExportSessionData", "Export Session Data")
        DISPLAYTEXT.Add("BtnExtractPPP", "Extract PowerPoint Presentation")
        DISPLAYTEXT.Add("BtnMerge", "Merge")
        DISPLAYTEXT.Add("BtnClearBkUpSession", "Clear Backup Session(s)")

        'frmMain-Session Wizard >Extract PowerPoint Presentation, 
        ' also in session wizard >Extract Participant List tab
        DISPLAYTEXT.Add("btnExtractPartList", "Extract Participant List")
        DISPLAYTEXT.Add("ChkIncludePPT", "Include PowerPoint Presentations (This could increase the size of the merged session dramatically)")

        'frmMain-Session Wizard >Extract Participant List
        DISPLAYTEXT.Add("ColumnHeader3", "Name")
        ' Column headers are not looked up by their own names. SetCtlTexts uses a list view
        ' column's Tag as the key, so each ColumnHeader entry applies to a column whose Tag holds
        ' that key.
        DISPLAYTEXT.Add("ColumnHeader4", "Date")

        'frmMain-Session Wizard >Send DraleZa Sessions
        DISPLAYTEXT.Add("Label2", "Send DraleZa Session File(s)")
        ' Generic names such as Label2 through Label7 are shared by any control of that name in a
        ' tree passed to SetCtlTexts. Every such control receives the same text.
        DISPLAYTEXT.Add("Label4", "Step 1 - Enter recipient's e-mail address")
        DISPLAYTEXT.Add("Label5", "Step 2 - Select session file(s) to send")
        DISPLAYTEXT.Add("Label7", "Step 3 - Choose option and send")
        DISPLAYTEXT.Add("lblEmailFile", "Send File(s)")
        DISPLAYTEXT.Add("ChkAdd", "Add a message to the e-mail")
        DISPLAYTEXT.Add("BtnSendFiles", "Send File(s)")

        'frmMain-Session Wizard >Export Sessions Data-step 1
        DISPLAYTEXT.Add("ColumnHeader5", "Name")
        DISPLAYTEXT.Add("Label15", "Select export scheme or data group(s) to include")
        DISPLAYTEXT.Add("ColumnHeader6", "Data Group")

        'frmMain-Session Wizard >Export Sessions Data-step 2
        DISPLAYTEXT.Add("ChkUseSchemes", "Use export schemes")
        DISPLAYTEXT.Add("lblCurScheme", "Current Scheme: none")

        'frmMain-Session Wizard >Load DraleZa Export Scheme(s) dialog
        DISPLAYTEXT.Add("ColumnHeader8", "Name")
        DISPLAYTEXT.Add("ColumnHeader9", "Date")

        'frmMain-Session Wizard >Export Sessions Data-step 3
        DISPLAYTEXT.Add("Label9", "Include or exclude specific data from export...")
        'tab page 1
        DISPLAYTEXT.Add("tabQuestions", "Questions & Answers")
        DISPLAYTEXT.Add("ColumnHeader7", "Questions")
        DISPLAYTEXT.Add("ColumnHeader12", "Answers")
        DISPLAYTEXT.Add("ColumnHeader13", "Values")
        DISPLAYTEXT.Add("optAnsAll", "Show all answers")
        DISPLAYTEXT.Add("optAnsCor", "Show correct answers only")
        DISPLAYTEXT.Add("optAnsNone", "Do not show any answers")
        'tab page 2-participant info
        DISPLAYTEXT.Add("tabPartInfo", "Participant Info")
        DISPLAYTEXT.Add("PartListRefresh", "Refresh Participant List Data")
        DISPLAYTEXT.Add("ColumnHeader14", "Participant List Fields (F5 or Right click to review or refresh participant information)")
        'tab page 3- responses
        DISPLAYTEXT.Add("tabResponses", "Responses")
        DISPLAYTEXT.Add("optHorizontal", "Show results Horizontally")
        DISPLAYTEXT.Add("optVertical", "Show results Vertically")
        'tab page 4- scores
        DISPLAYTEXT.Add("tabScores", "Scores")
        DISPLAYTEXT.Add("optCI", "Calculate using correct/incorrect values")
        DISPLAYTEXT.Add("optPVALS", "Calculate using point values")
        DISPLAYTEXT.Add("lblTotPoints", "Total points possible")
        ' Text boxes are matched the same way, so SetCtlTexts overwrites txtTotPoints with "100".
        ' It also sets the six txtScale boxes below to 100, 90, 80, 70, 60 and 0, so in English
        ' these entries act as starting values rather than labels.
        DISPLAYTEXT.Add("txtTotPoints", "100")
        DISPLAYTEXT.Add("chkScoreFormat0", "Show score as percent")
        DISPLAYTEXT.Add("chkScoreFormat1", "Show score as letter")
        DISPLAYTEXT.Add("chkScoreFormat2", "Show score as point value")
        DISPLAYTEXT.Add("Label12", "(bonus information is not included in schemes)")
        DISPLAYTEXT.Add("Label8", "Select questions to be treated as bonus questions")
        DISPLAYTEXT.Add("ColumnHeader16", "Question")
        DISPLAYTEXT.Add("Label13", "Adjust the grading scale")
        DISPLAYTEXT.Add("Label14", "Scale is from 0 to ")
        DISPLAYTEXT.Add("txtScale5", "100")
        DISPLAYTEXT.Add("txtScale4", "90")
        DISPLAYTEXT.Add("txtScale3", "80")
        DISPLAYTEXT.Add("txtScale2", "70")
        DISPLAYTEXT.Add("txtScale1", "60")
        DISPLAYTEXT.Add("txtScale0", "0")

        'frmMain-Session Wizard >Export Sessions Data-step 4
        DISPLAYTEXT.Add("Label23", "Select order and delimiter format…")

        'tab page 1
        DISPLAYTEXT.Add("optDelFor", "Delimited format")
        DISPLAYTEXT.Add("optFixWid", "Fixed Width")
        DISPLAYTEXT.Add("Label22", "Data is delimited by a specific character")
        DISPLAYTEXT.Add("Label25", "Data is delimited by a fixed number of spaces")
        DISPLAYTEXT.Add("Label26", "Determines what delimiter is used for Join fields")
        DISPLAYTEXT.Add("Label27", "Text qualifier")
        DISPLAYTEXT.Add("Label28", "Example export:")
        ' Numbered suffixes follow the control names in a group, from optDelimiter0 to
        ' optDelimiter4. Each is a separate key, and each control is matched by its full name.
        DISPLAYTEXT.Add("optDelimiter0", "Comma")
        DISPLAYTEXT.Add("optDelimiter1", "Semicolon")
        DISPLAYTEXT.Add("optDelimiter2", "Tab")
        DISPLAYTEXT.Add("optDelimiter3", "Space")
        DISPLAYTEXT.Add("optDelimiter4", "User Defined")
        'tab page 2
        DISPLAYTEXT.Add("optFixed0", "5")
        DISPLAYTEXT.Add("optFixed1", "10")
        DISPLAYTEXT.Add("optFixed2", "15")
        DISPLAYTEXT.Add("optFixed3", "20")
        DISPLAYTEXT.Add("optFixed4", "User defined")
        DISPLAYTEXT.Add("optJoin0", "Space")
        DISPLAYTEXT.Add("optJoin1", "Semicolon")
        DISPLAYTEXT.Add("optJoin2", "Tab")
        DISPLAYTEXT.Add("optJoin3", "Comma")
        DISPLAYTEXT.Add("optJoin4", "User defined")
        ' The VB literal """" is a one-character string holding a double quote, so optText0 is
        ' labelled with a quote mark and optText1 with an apostrophe.
        DISPLAYTEXT.Add("optText0", """")
        DISPLAYTEXT.Add("optText1", "'")
        DISPLAYTEXT.Add("optText2", "None")

        'frmMain-Session Wizard >Export Sessions Data-step 5
        DISPLAYTEXT.Add("Label30", "Final verification of export...")
        DISPLAYTEXT.Add("pnlExp4Finish", "Are you sure you want to exit without saving an export?")

        'frmMain-Session Wizard >Edit Sessions
        DISPLAYTEXT.Add("Label6", "Edit Session")
        DISPLAYTEXT.Add("ColumnHeader18", "Questions")
        DISPLAYTEXT.Add("ColumnHeader19", "Answers")
        DISPLAYTEXT.Add("pnlEditSessionWarn", "Are you sure you want to exit without saving your edited session?")
        DISPLAYTEXT.Add("btnSaveEditedSession", "Save Session")
        ' A doubled quote inside a VB literal produces one quote, so this menu text shows Standard
        ' Question inside quote marks.
        DISPLAYTEXT.Add("MenuItem1", "Change question type to a ""Standard Question""")
        DISPLAYTEXT.Add("MenuItem2", "Change question type to a ""Demographic Question""")
        DISPLAYTEXT.Add("MenuItem4", "Exclude question")
        DISPLAYTEXT.Add("MenuItemChgCVal", "Change default ""Correct"" point value")
        DISPLAYTEXT.Add("MenuItemChgIVal", "Change default ""Incorrect"" point value")
        DISPLAYTEXT.Add("MenuItem5", "Change answer value to ""Correct""")
        DISPLAYTEXT.Add("MenuItem6", "Change answer value to ""Incorrect""")
        DISPLAYTEXT.Add("MenuItem7", "Change answer value to a point value")
        DISPLAYTEXT.Add("MenuItem8", "Clear answer value")

        'tool tips
        DISPLAYTEXT.Add("BtnClearBkUpSessionTTip", "Click to Delete ""all"" Backup Session Files")
        ' These tooltip strings use a "TTip" suffix, unlike the "TTip-" prefix on the toolbar
        ' entries at the end. SetCtlTexts builds only the prefixed form.
        DISPLAYTEXT.Add("optSessionsTTip", "Click to show My Session Files")
        DISPLAYTEXT.Add("optBackupTTip", "Click to show My Backup Session Files")

        'left nav bar links
        DISPLAYTEXT.Add("optGenerateReportsTTip", "Generate reports from DraleZa Sessions")
        DISPLAYTEXT.Add("optExportTTip", "Export data from a DraleZa Session")
        DISPLAYTEXT.Add("optMergeTTip", "Merge two or more DraleZa Sessions together")
        DISPLAYTEXT.Add("optExtractPPTTTip", "Extract a PowerPoint Presentation from a DraleZa Session")
        DISPLAYTEXT.Add("optSendMailTTip", "Send DraleZa Session Files using Outlook")
        DISPLAYTEXT.Add("optExtractXMLTTip", "Extract a DraleZa Session XML file")

        'buttons, labels
        DISPLAYTEXT.Add("CurSess", "Current Session")
        ' Several keys below carry the same English text as others, for example ChgStepSelSess,
        ' BtnExtractSessCont and BtnExtSel2Cont. They stay separate entries, and a translation may
        ' give each its own wording.
        DISPLAYTEXT.Add("ChgStepSv", "Save")
        DISPLAYTEXT.Add("ChgStepCurSess", "Current Session")
        DISPLAYTEXT.Add("ChgStepSelSess", "You must first select a session file before continuing.")
        DISPLAYTEXT.Add("ChgStepQnA", "Questions and Answers")
        DISPLAYTEXT.Add("ChgStepPartInfo", "Participant Information")
        DISPLAYTEXT.Add("ChgStepScores", "Scores")
        DISPLAYTEXT.Add("ChgStepSelSend", "You must first select the files to send before clicking ""Next"".")
        DISPLAYTEXT.Add("ChgStepSelEdit", "You must first select a session to edit before clicking ""Next"".")
        DISPLAYTEXT.Add("ChgStepNoData", "The session you have selected contains no data")
        DISPLAYTEXT.Add("ChgExStepNoScheme", "You do not have any export schemes selected")
        DISPLAYTEXT.Add("ClSchemeMod", "The current scheme format has been modified.")
        DISPLAYTEXT.Add("ClSchemeMustSv", "If you would like to keep these changes you must save them as a new scheme.")
        DISPLAYTEXT.Add("ColDataAns", "Answers")
        DISPLAYTEXT.Add("ColDataScore%", "Scores (percent)")
        DISPLAYTEXT.Add("ColDataScorePtVal", "Scores (point value)")
        DISPLAYTEXT.Add("ColDataScoreLtr", "Scores (letter)")
        DISPLAYTEXT.Add("ColDataBlank", "Blank")
        DISPLAYTEXT.Add("ColDataJoin", "Join")
        DISPLAYTEXT.Add("FillResLocDev", "Location - Device#")
        DISPLAYTEXT.Add("LoadTPSess", "Load DraleZa session(s)")
        DISPLAYTEXT.Add("LoadTPSessTPSess", "DraleZa Session")
        DISPLAYTEXT.Add("CpySessCpyOf", "Copy of")
        DISPLAYTEXT.Add("GenRepCanc", "Cancel")
        DISPLAYTEXT.Add("GenRep", "Generate Report")
        DISPLAYTEXT.Add("SendItTurnSess", "Turning session(s)")
        DISPLAYTEXT.Add("SendItUnableResolve", "Unable to resolve the recipient(s).  Please verify that the ""To..."" line is correct.")
        DISPLAYTEXT.Add("SendItSucc", "Email successfully sent.")
        DISPLAYTEXT.Add("SendItInstOutlk", "Outlook needs to be installed to use this feature.")
        DISPLAYTEXT.Add("ExpPPTPPPP", "Export DraleZa PowerPoint presentation")
        DISPLAYTEXT.Add("ExpPPTNotFound", "A PowerPoint presentation was not found in the selected DraleZa session.")
        DISPLAYTEXT.Add("ExpPPTPres", "PowerPoint Presentation")
        DISPLAYTEXT.Add("ExpPPTSucc", "PowerPoint Presentation successfully extracted.")
        DISPLAYTEXT.Add("ExpXMLSessNotFound", "XML session data was not found in the selected Turning session.")
        DISPLAYTEXT.Add("ExpXMLSess2XML", "Export Turning Session Data to XML")
        DISPLAYTEXT.Add("ExpXMLPListNotFound", "XML participant list data was not found in the selected Turning session.")
        DISPLAYTEXT.Add("ExpXMLPList2XML", "Export Turning Participant List to XML")
        DISPLAYTEXT.Add("ExpXMLDoc", "XML Document")
        DISPLAYTEXT.Add("ExpXML_Sess", "_Session")
        DISPLAYTEXT.Add("ExpXML_PList", "_ParticipantList")
        DISPLAYTEXT.Add("ExpXMLSucc", "XML file successfully extracted.")
        DISPLAYTEXT.Add("MrgSessCreatedOn", "Turning Merged Session Created on")
        DISPLAYTEXT.Add("MrgSessSucc", "Merge completed successfully")
        DISPLAYTEXT.Add("LdSchemesTPExp", "Load DraleZa Export Scheme(s)")
        'file filter description
        DISPLAYTEXT.Add("LdSchemesTPScheme", "DraleZa Scheme")
        DISPLAYTEXT.Add("ApSchemesInval", "The selected scheme appears to be invalid.")
        DISPLAYTEXT.Add("ApSchemesNone", "Current Scheme: none")
        DISPLAYTEXT.Add("lblEClkNoAdd", "You have not specified an email address.")
        DISPLAYTEXT.Add("lblEClkNoSess", "There are no Turning sessions to send.")
        DISPLAYTEXT.Add("TB3ClkCInUse", "You cannot delete the scheme that is currently in use.")
        DISPLAYTEXT.Add("TB3ClkDataExp", "DraleZa Data Export")
        DISPLAYTEXT.Add("InitValsNone", "none")
        DISPLAYTEXT.Add("InitValsSel2Incl", "Select export scheme or data group(s) to include...")
        DISPLAYTEXT.Add("InitValsData", "Include or exclude specific data from export...")
        DISPLAYTEXT.Add("InitValsOrderDelim", "Select order and delimeter format...")
        DISPLAYTEXT.Add("InitValsFinalVerif", "Final verification of export...")

        'Employee Roster fields - hashkey = DB field name, hashvalue = TP Display Name
        DISPLAYTEXT.Add("Keypad", "Keypad")
        DISPLAYTEXT.Add("Comport", "Comport")
        DISPLAYTEXT.Add("ID", "ID")
        DISPLAYTEXT.Add("Team", "Team")
        DISPLAYTEXT.Add("Wt", "Weight")
        DISPLAYTEXT.Add("Add1", "Address One")
        DISPLAYTEXT.Add("Add2", "Address Two")
        DISPLAYTEXT.Add("City", "City")
        DISPLAYTEXT.Add("State", "State")
        DISPLAYTEXT.Add("Zip", "Zip Code")
        DISPLAYTEXT.Add("CoTitle", "Company Title")
        DISPLAYTEXT.Add("Co", "Company")
        DISPLAYTEXT.Add("Phone1", "Phone One")
        DISPLAYTEXT.Add("Phone2", "Phone Two")
        ' Roster keys are short field names, and some differ from keys in the participant group
        ' only by case, such as "Fax" here and "fax" below. The case-sensitive table keeps them
        ' apart.
        DISPLAYTEXT.Add("Fax", "Fax")
        DISPLAYTEXT.Add("E-Add", "Email Address")
        DISPLAYTEXT.Add("Country", "Country")

        'Participant List fields - hashkey = DB field name, hashvalue = TP Display Name
        DISPLAYTEXT.Add("firstname", "First Name")
        DISPLAYTEXT.Add("lastname", "Last Name")
        DISPLAYTEXT.Add("title", "Title")
        DISPLAYTEXT.Add("address1", "Address 1")
        DISPLAYTEXT.Add("address2", "Address 2")
        DISPLAYTEXT.Add("stateprovince", "State/Province")
        DISPLAYTEXT.Add("zippostalcode", "Zip/Postal Code")
        DISPLAYTEXT.Add("phone1", "Phone")
        DISPLAYTEXT.Add("mobile", "Mobile")
        DISPLAYTEXT.Add("fax", "Fax")
        DISPLAYTEXT.Add("email", "Email")
        DISPLAYTEXT.Add("department", "Department")
        DISPLAYTEXT.Add("id", "Student ID")
        ' This entry is keyed by the display label, with the lowercase field name as its value, so
        ' looking up "Device #" returns "unitid". It is distinct from the "plist-Device #" and
        ' "Dev#" keys.
        DISPLAYTEXT.Add("Device #", "unitid")

        'Export field list messages
        DISPLAYTEXT.Add("TB1ClkSelItem", "You do not have any items selected to move.")
        DISPLAYTEXT.Add("TB2ClkBlank", "You must first select an item in the list above before inserting a blank.")
        DISPLAYTEXT.Add("TB2ClkJoin", "You must first select an item in the list above before inserting a join.")
        DISPLAYTEXT.Add("TB2ClkJoined", "The selected fields are already joined")
        DISPLAYTEXT.Add("TB2ClkCantJoin", "Question, Answer, and Response fields cannot be joined with any other fields.")
        DISPLAYTEXT.Add("TB2ClkInsert", "A join field must be inserted between two existing fields.  The two existing fields will then be treated as one field.")
        DISPLAYTEXT.Add("TB2ClkDel", "You must first select an item in the list above to delete.")

        'Save As Text
        DISPLAYTEXT.Add("SvExpTPExp", "TP Export")
        DISPLAYTEXT.Add("SvExpTxt", "Text File")
        DISPLAYTEXT.Add("SvExpData", "Export DraleZa Session Data")
        DISPLAYTEXT.Add("SvExpComp", "save complete.")
        DISPLAYTEXT.Add("SvExpCompTitle", "Save Complete.")
        DISPLAYTEXT.Add("SvSchemeXML", "XML File")
        DISPLAYTEXT.Add("SvSchemeExp", "Save export scheme")
        DISPLAYTEXT.Add("SvSchemeProb", "A problem was encountered while overwriting the file.  Please save the scheme again as a different name.")
        DISPLAYTEXT.Add("SvSchemeSvd", "Export Scheme has been successfully saved")

        DISPLAYTEXT.Add("DelSessNoSess", "You have not selected any sessions to be deleted")
        DISPLAYTEXT.Add("DelSessRUSure", "Are you sure you want to delete the selected session(s)")

        DISPLAYTEXT.Add("DViewKyDwnMustSel", "You must first select an item in the list above to delete.")
        DISPLAYTEXT.Add("SViewKydDwnCant", "You cannot delete the scheme that is currently in use.")
        DISPLAYTEXT.Add("SViewTPExp", "DraleZa Data Export")

        DISPLAYTEXT.Add("BtnSndFilNoSpec", "You have not specified an email address.")
        DISPLAYTEXT.Add("BtnSndFilNoSess", "There are no Turning sessions to send.")

        'strings pertaining to the wizard buttons
        DISPLAYTEXT.Add("BtnExtractSessCont", "You must first select a session file before continuing.")
        DISPLAYTEXT.Add("BtnMrg2Fil", "You need to select at least two session files to merge.")
        DISPLAYTEXT.Add("BtnMrgTitle", "Merge Turning Session")
        DISPLAYTEXT.Add("BtnMrgFilter", "Turning Session")
        DISPLAYTEXT.Add("BtnExtSel2Cont", "You must first select a session file before continuing.")
        DISPLAYTEXT.Add("BtnNextChkABox", "Please put a check in one of the boxes in either the Participant Info tab or the Scores tab.")
        DISPLAYTEXT.Add("BtnNextExit", "Are you sure you want to exit without generating a report?")
        DISPLAYTEXT.Add("BtnClrBkUpPermanent", "Are you sure you wish to permanently remove all the backed up sessions from this computer?")
        'Edit Session Strings
        DISPLAYTEXT.Add("EQViewDemo", "Question type: Demographic")
        DISPLAYTEXT.Add("EQViewStd", "Question type: Standard")
        DISPLAYTEXT.Add("EQViewAVal", "Answer value: ")
        DISPLAYTEXT.Add("EQViewKVal", "Keyword(s) value: ")
        DISPLAYTEXT.Add("EQViewNoKVal", "Keyword(s) value: No Value")
        DISPLAYTEXT.Add("EQViewCVal", "Default ""Correct"" value: ")
        DISPLAYTEXT.Add("EQViewNoCVal", "Default ""Correct"" value: No Value")
        DISPLAYTEXT.Add("EQViewIVal", "Default ""Incorrect"" value: ")
        DISPLAYTEXT.Add("EQViewNoIVal", "Default ""Incorrect"" value: No Value")

        ' EAView = edit answers view
        DISPLAYTEXT.Add("EAViewAVal", "Answer value: ")
        DISPLAYTEXT.Add("EAViewNoAVal", "Answer value: No Value")

        ' menu strings for right click of reports control, edit answers control, edit questions control
        DISPLAYTEXT.Add("MnuNoItem", "You have not selected an item to change.")
        DISPLAYTEXT.Add("MnuBadEntry", "You have entered an invalid point value. Please enter a value between 1 - 10000.")
        DISPLAYTEXT.Add("MnuBadEntryTitle", "Invalid Entry")
        DISPLAYTEXT.Add("MnuItPts", "Please enter a point value 1 - 10000.")

        'main menu strings: frmMain-Session Wizard >Edit Sessions
        DISPLAYTEXT.Add("BtnSvEdSessSv", "Save edited session")
        DISPLAYTEXT.Add("BtnSvEdSessSucc", "DraleZa Session successfully saved")
        DISPLAYTEXT.Add("BtnSvEdSessFilter", "DraleZa Session")
        DISPLAYTEXT.Add("BtnExtPListSucc", "Participant list successfully extracted.")
        'reports top of window
        DISPLAYTEXT.Add("TmrCmdCurSess", "Turning Report Wizard - Current Session")
        DISPLAYTEXT.Add("TmrCmdWiz", "Turning Report Wizard -")

        DISPLAYTEXT.Add("FinGenRep", "Are you sure you want to exit without generating a report?")

        'report names and descriptions
        DISPLAYTEXT.Add("ResByQuesDesc", "Displays summary response information by question.")
        DISPLAYTEXT.Add("ResByQuesChart", "Graphical Results by Question")
        DISPLAYTEXT.Add("ResByQuesChartDesc", "Graphically displays summary response information by question.")
        DISPLAYTEXT.Add("RankSum", "Ranking Summary")
        DISPLAYTEXT.Add("RankSumDesc", "Graphically displays ranking information.")
        DISPLAYTEXT.Add("M2MRes", "Moment to Moment Results")
        DISPLAYTEXT.Add("M2MResDesc", "Graphically displays moment to moment results.")
        DISPLAYTEXT.Add("DemoComp", "Demographic Comparison")
        DISPLAYTEXT.Add("DemoCompDesc", "Displays a breakdown of question response information by demographics.")
        DISPLAYTEXT.Add("GraphComp", "Graphical Comparison")
        DISPLAYTEXT.Add("GraphCompDesc", "Graphically displays question response information by demographics.")
        DISPLAYTEXT.Add("PartList", "Participant List")
        DISPLAYTEXT.Add("PartListEDesc", "Displays a list of session participants. (MS Excel)")
        DISPLAYTEXT.Add("PartListWDesc", "Displays a list of session participants. (MS Word)")
        DISPLAYTEXT.Add("PartRes", "Participant Results")
        DISPLAYTEXT.Add("PartResDesc", "Displays responses by participant.")
        DISPLAYTEXT.Add("ResByPartDet", "Results by Participant (Answer Detail)")
        DISPLAYTEXT.Add("ResByPartDetDesc", "Summary report for each participant with answer detail.")
        DISPLAYTEXT.Add("GradedPartResCorInc", "Graded Participant Results (correct/incorrect)")
        DISPLAYTEXT.Add("GradedPartResCorIncDesc", "Displays graded responses by participants for correct/incorrect values.")
        DISPLAYTEXT.Add("GradedPartResPtVals", "Graded Participant Results (point values)")
        DISPLAYTEXT.Add("GradedPartResPtValsDesc", "Displays graded responses by participants for point values.")
        DISPLAYTEXT.Add("RespDataExp", "Response Data Export")
        DISPLAYTEXT.Add("RespDataExpDesc", "Displays all response data.")
        DISPLAYTEXT.Add("ResByPartDesc", "Summary report for each participant.")
        DISPLAYTEXT.Add("OutlineDesc", "Displays an outline of the slide content.")
        DISPLAYTEXT.Add("PartQuesComm", "Participant Questions/Comments")
        DISPLAYTEXT.Add("PartQuesCommDesc", "Displays questions and comments from participants.")
        DISPLAYTEXT.Add("ResByGrp", "Results by Group")
        DISPLAYTEXT.Add("ResByGrpDesc", "Summary report for each group.")
        DISPLAYTEXT.Add("OverallStds", "Overall Standards")
        DISPLAYTEXT.Add("OverallStdsDesc", "Displays summary response information by question per standard.")
        DISPLAYTEXT.Add("IndivStds", "Individual Standards")
        DISPLAYTEXT.Add("IndivStdsDesc", "Displays standards per participant.")
        DISPLAYTEXT.Add("GrpStds", "Group Standards")
        DISPLAYTEXT.Add("GrpStdsDesc", "Displays standards per group.")
        DISPLAYTEXT.Add("IndivScoring", "Individual Scoring")
        DISPLAYTEXT.Add("IndivScoringDesc", "Displays responses and results scores.")
        DISPLAYTEXT.Add("ResByPartRespDet", "Results by Participant (Response Detail)")
        DISPLAYTEXT.Add("ResByPartRespDetDesc", "Summary report for each participant with response detail.")
        DISPLAYTEXT.Add("Attendance", "Attendance")
        DISPLAYTEXT.Add("AttendanceDesc", "Displays which participants attended the session.")
        DISPLAYTEXT.Add("PartQCName", "Participant Qs and Cs")
        DISPLAYTEXT.Add("PartQCTitle", "Turning Participant Questions/Comments")
        DISPLAYTEXT.Add("PartQCNameDev#", "Name/Device #")
        DISPLAYTEXT.Add("PartQCQuesCom", "Questions/Comments")
        DISPLAYTEXT.Add("PartQCPres", "Presenter Says")
        DISPLAYTEXT.Add("PartQCTurn", "Turning Says")
        DISPLAYTEXT.Add("PartQCSez", "Says")
        DISPLAYTEXT.Add("PartQCNotFound", "No Questions/Comments found in selected session.")
        DISPLAYTEXT.Add("PartQCPartQuesCom", "Participant Questions/Comments")

        'Demographic Comparison
        DISPLAYTEXT.Add("TabName", "Demographic Comparison")
        DISPLAYTEXT.Add("TabTitle", "Turning Demographic Comparison")
        DISPLAYTEXT.Add("TabNoDemo", "No Demographic questions found in selected session.")

        'Graphical Comparison
        DISPLAYTEXT.Add("TabChartName", "Graphical Comparison")
        DISPLAYTEXT.Add("TabChartTitle", "Turning Graphical Comparison")

        'Participant List
        DISPLAYTEXT.Add("PListName", "Participant List")
        DISPLAYTEXT.Add("PListTitle", "Turning Participant List")
        DISPLAYTEXT.Add("PListNoPart", "There was no participant list found in the current session.")

        'Participant Results
        DISPLAYTEXT.Add("PResName", "Participant Results")
        DISPLAYTEXT.Add("PResTitle", "Turning Participant Results")
        DISPLAYTEXT.Add("PResNameGraded", "Graded Participant Results")
        DISPLAYTEXT.Add("PResGradedTitle", "Turning Graded Participant Results")
        DISPLAYTEXT.Add("PResNoResp", "No responses found for the included Participant List.")
        DISPLAYTEXT.Add("PResNoPart", "There was no participant list found in the current session.")

        'Results By Participant
        DISPLAYTEXT.Add("ResPartTitle", "Turning Results by Participant")

        'Results By Question
        DISPLAYTEXT.Add("ResQuesTitle", "Turning Results by Question")
        DISPLAYTEXT.Add("ResQuesMatched", "Matched")
        DISPLAYTEXT.Add("ResQuesMatches", "Matches")

        'Reponse Data Export
        DISPLAYTEXT.Add("RespDataNoData", "No data was found to export.")
        DISPLAYTEXT.Add("RespDataName", "Response Data Export")
        DISPLAYTEXT.Add("RespDataTitle", "Turning Response Data Export")

        'Results By Question Chart
        DISPLAYTEXT.Add("ResQuesChartName", "Graphical Results by Question")
        DISPLAYTEXT.Add("ResQuesChartTitle", "Turning Graphical Results by Question")

        'Moment to Moment
        DISPLAYTEXT.Add("M2MTemp", "TempData")
        DISPLAYTEXT.Add("M2MName", "Moment to Moment Results")
        DISPLAYTEXT.Add("M2MTitle", "Turning Moment to Moment Results")
        DISPLAYTEXT.Add("M2MNoData", "No Moment to Moment data found in selected session.")
        DISPLAYTEXT.Add("M2MMin", "minute")
        DISPLAYTEXT.Add("M2MMins", "minutes")
        DISPLAYTEXT.Add("M2MAnd", "and")
        DISPLAYTEXT.Add("M2MSec", "second")
        DISPLAYTEXT.Add("M2MSecs", "seconds")

        'Ranking Summary
        DISPLAYTEXT.Add("RankName", "Ranking Summary")
        DISPLAYTEXT.Add("RankTitle", "Turning Ranking Summary")
        DISPLAYTEXT.Add("RankCrit", "Criterion")
        DISPLAYTEXT.Add("RankXCrit", "X criterion")
        DISPLAYTEXT.Add("RankYCrit", "Y criterion")
        DISPLAYTEXT.Add("RankZCrit", "Z criterion")
        DISPLAYTEXT.Add("RankAxMax", "Axis Max")
        DISPLAYTEXT.Add("RankListItems", "List Items")
        DISPLAYTEXT.Add("RankVals", "Values")
        DISPLAYTEXT.Add("RankX", "X")
        DISPLAYTEXT.Add("RankY", "Y")
        DISPLAYTEXT.Add("RankZ", "Z")
        DISPLAYTEXT.Add("RankBubbSz", "Bubble Size =")
        DISPLAYTEXT.Add("RankNoRank", "No Ranking Data found in selected session.")

        'Outline
        DISPLAYTEXT.Add("Outline", "Outline")
        DISPLAYTEXT.Add("WdOutOLine", "Turning Outline")
        ' vbCrLf splits this one value across two lines when it is displayed.
        DISPLAYTEXT.Add("WdOutOLineMsg", "This report could not be bundled. To manually insert this report into the bundle, in Excel:" & vbCrLf & "click Insert->Worksheet, Insert->Object->Microsoft Word Document and paste the data into the new worksheet.")
        DISPLAYTEXT.Add("WdOutOLineTitle", "Report Could Not Be Bundled")
        DISPLAYTEXT.Add("WdPListTitle", "Turning Participant List")
        DISPLAYTEXT.Add("WdPListWarn", "This report requires the selected session to contain a Participant List.")
        DISPLAYTEXT.Add("MkBundMsg", "This object is an embedded Word Document.  To view or edit the full contents of this Document, right-click on it and select ""Document Object"" then select ""Edit"" or ""Open"".")
        DISPLAYTEXT.Add("MkBundWd", "Word")
        DISPLAYTEXT.Add("MkBundName", "Bundled Report")
        DISPLAYTEXT.Add("OAllName", "Overall Standards")
        DISPLAYTEXT.Add("OAllTitle", "Turning Overall Standards")
        DISPLAYTEXT.Add("IndStdsName", "Individual Standards")
        DISPLAYTEXT.Add("IndStdsTitle", "Turning Individual Standards")
        DISPLAYTEXT.Add("IndStdPart", "Participant")
        DISPLAYTEXT.Add("GrpStdsName", "Group Standards")
        DISPLAYTEXT.Add("GrpStdsTitle", "Turning Group Standards")
        DISPLAYTEXT.Add("GrpStdsNoGrpsOrStds", "No Standards or Groups found in selected session.")
        DISPLAYTEXT.Add("ResGrpName", "Results by Group")
        DISPLAYTEXT.Add("ResGrpTitle", "Turning Results by Group")

        DISPLAYTEXT.Add("SelfAssName", "Individual Scoring")
        DISPLAYTEXT.Add("SelfAssTitle", "Turning Individual Scoring")
        DISPLAYTEXT.Add("SelfAssNumOf", "Number of")
        DISPLAYTEXT.Add("SelfAssAvg%Cor", "Average Percent Correct")
        DISPLAYTEXT.Add("SelfAssUr%", "Your Percent")
        DISPLAYTEXT.Add("SelfAssAbovBel", "Above/Below")
        DISPLAYTEXT.Add("SelfAssAllParts", "All Participants")
        DISPLAYTEXT.Add("SelfAssScore", "Score")
        DISPLAYTEXT.Add("SelfAssClAvg", "Class Average")
        DISPLAYTEXT.Add("SelfAssUr", "Your")
        DISPLAYTEXT.Add("SelfAssCor", "Correct")
        DISPLAYTEXT.Add("SelfAss%Aud", "% Audience")
        DISPLAYTEXT.Add("SelfAssNum", "Number")
        DISPLAYTEXT.Add("SelfAssAns", "Answer")
        DISPLAYTEXT.Add("SelfAssAns+", "Answer(s)")


        DISPLAYTEXT.Add("ResByPartDetName", "Results by Part(Answer Detail)")
        DISPLAYTEXT.Add("ResByPartDetTitle", "Turning Results by Participant (Answer Detail)")
        DISPLAYTEXT.Add("RespByPartAns", "Answers")
        DISPLAYTEXT.Add("RespByPartNoKeys", "No keywords were set.")
        DISPLAYTEXT.Add("ResByPartResDetName", "Results by Part(Resp Detail)")
        DISPLAYTEXT.Add("ResByPartResDetTitle", "Turning Results by Participant (Response Detail)")
        DISPLAYTEXT.Add("RespByPartResNoKeys", "No keywords were set.")
        DISPLAYTEXT.Add("RespByPartResInc", "Incorrect")
        DISPLAYTEXT.Add("RespByPartResNoVal", "No Value")
        DISPLAYTEXT.Add("RespByPartResCor%", "Correct %")
        DISPLAYTEXT.Add("RespByPartResTotPts", "Total Point Value")

        DISPLAYTEXT.Add("ResByPartCorrectOrder", "Correct Order:")

        'Attendance
        DISPLAYTEXT.Add("AttColHead", "Attended")
        DISPLAYTEXT.Add("AttTitle", "Turning Attendance Report")

        'recycle bin message parts
        DISPLAYTEXT.Add("RecNoPath", "Could not find")
        DISPLAYTEXT.Add("RecVerPath", "Please verify the path.")
        DISPLAYTEXT.Add("RecSnd", "Sending")
        DISPLAYTEXT.Add("RecBin", "to the Recycle Bin")

        'message filter 2
        DISPLAYTEXT.Add("SaveEdSessMsg", "A problem was encountered while overwriting the file.  Please save the scheme again as a different name.")
        DISPLAYTEXT.Add("SaveEdSessSaveScheme", "Save export scheme")

        'tree view report menu items
        DISPLAYTEXT.Add("TViewbtnClrChks", "Clear All Checks")
        DISPLAYTEXT.Add("TViewlblCats", "Reports by Category")
        DISPLAYTEXT.Add("TViewlblDescriptions", "Description and Report Sample")
        DISPLAYTEXT.Add("TViewDefaultDesc", "The description of the currently selected report will be displayed here.")
        DISPLAYTEXT.Add("TViewnResQuesReps", "Results by Question Reports")
        DISPLAYTEXT.Add("TViewnPartResReps", "Participant Results Reports")
        DISPLAYTEXT.Add("TViewnResPartReps", "Results by Participant Reports")
        DISPLAYTEXT.Add("TViewnDemoReps", "Demographic Reports")
        DISPLAYTEXT.Add("TViewnStdReps", "Standards Reports")
        DISPLAYTEXT.Add("TViewnPListReps", "Participant Lists")
        DISPLAYTEXT.Add("TViewnOtherReps", "Other Reports")

        'Report Wizard MenuItems
        DISPLAYTEXT.Add("mnuItemChkAll", "Chec&k All")
        ' In Windows Forms menu text, an ampersand marks the next letter as the access key, so
        ' "&Default Panel Sizes" shows as Default Panel Sizes with D as its shortcut letter.
        ' SetMenuTexts copies values like these onto ReportTreeMenu items whose Name equals the
        ' key.
        DISPLAYTEXT.Add("mnuItemRefreshpnlGenReps", "&Default Panel Sizes")
        DISPLAYTEXT.Add("mnuItemClrChks", "C&lear All Checks")
        DISPLAYTEXT.Add("mnuItemExpandAll", "E&xpand All")
        DISPLAYTEXT.Add("mnuItemCollapseAll", "&Collapse All")
        DISPLAYTEXT.Add("mnuItemGenReps", "&Generate Report(s)")

        DISPLAYTEXT.Add("mnuItemSelNewSess", "Select Another Session")

        DISPLAYTEXT.Add("mnuItemSelAnotherSessToolTipTxt", "Italicized item is the currently selected session.")

        'generating report
        DISPLAYTEXT.Add("TViewGenerating", "Generating ")
        DISPLAYTEXT.Add("TViewRepEllipsis", "Report...")

        ' SPACER is six spaces used to indent lines of the help text. The help string reads seven
        ' earlier keys: BtnGenReport, BtnExtractPPP, btnExtractPartList, BtnExtractSessionXML,
        ' BtnMerge, BtnSendFiles and btnSaveEditedSession, so they must be added before it. If one
        ' were missing, the indexer would return Nothing and the & operator would treat it as
        ' empty, leaving a bare "-" line rather than throwing.
        Dim SPACER As String = "      "

        'shortcut help text
        DISPLAYTEXT.Add("frmMainHelpProvider1String2", "                                               -Shortcut Help-" & _
                                                vbCrLf & "F1       Help Menu" & vbCrLf & "F2       Execute Task" & vbCrLf & "F3       Back" & vbCrLf & "F4       Next" _
                                                & vbCrLf & "F5       Refresh" & vbCrLf & "F6       Finish " & vbCrLf & "F7       Open" & vbCrLf & "=         Add blank field in Export Session Data" _
                                                & vbCrLf & "+         Add join field in Export Session Data" & vbCrLf & "[          Scroll left through the export data tabs in Export Session Data" _
                                                & vbCrLf & "]          Scroll right through the export data tabs in Export Session Data" & vbCrLf & "Home  Returns to the Reports start" & vbCrLf _
                                                & "Del      Delete" & vbCrLf & "Esc     Cancels out of reports" & vbCrLf & "Ctrl+S  Save" & vbCrLf & vbCrLf & "Note:" & vbCrLf & SPACER _
                                                & "Execute Task (F2) will perform the following button actions:" & vbCrLf & SPACER _
                                                & SPACER & "-" & DISPLAYTEXT.Item("BtnGenReport") & vbCrLf & SPACER & SPACER & "-" & DISPLAYTEXT("BtnExtractPPP") & vbCrLf & SPACER & SPACER & "-" & DISPLAYTEXT("btnExtractPartList") & vbCrLf & SPACER & SPACER & "-" & DISPLAYTEXT("BtnExtractSessionXML") & vbCrLf & SPACER & SPACER & "-" & DISPLAYTEXT("BtnMerge") & vbCrLf & SPACER & SPACER & "-" & DISPLAYTEXT("BtnSendFiles") & vbCrLf & SPACER & SPACER & "-" & DISPLAYTEXT("btnSaveEditedSession") & vbCrLf & SPACER & "Open (F7) will perform any open task where a folder icon is visible" & vbCrLf & SPACER _
                                                & "Save (Ctrl+S) will save edited/export sessions" & vbCrLf & SPACER & "Delete will perform any delete task where a recycle bin icon is visible")


        'toolbar button tool tips
        DISPLAYTEXT.Add("TTip-tbbOpenExportScheme", "Load an export scheme")
        ' Tooltip keys are "TTip-" followed by a toolbar button's Name, the form SetCtlTexts
        ' builds when it visits a ToolBar. The thirteen entries here match the thirteen distinct
        ' button names that method accepts.
        DISPLAYTEXT.Add("TTip-tbbDeleteExportScheme", "Delete the export scheme")
        DISPLAYTEXT.Add("TTip-ToolBarButton11", "Import(Session(s))")
        DISPLAYTEXT.Add("TTip-ToolBarButton12", "Delete(Session)")
        DISPLAYTEXT.Add("TTip-ToolBarButton1", "Move field to top [Alt + Page Up]")
        DISPLAYTEXT.Add("TTip-ToolBarButton2", "Move field up one [Alt + Up Arrow]")
        DISPLAYTEXT.Add("TTip-ToolBarButton3", "Move field down one [Alt + Down Arrow]")
        DISPLAYTEXT.Add("TTip-ToolBarButton4", "Move field to bottom [Alt + Page Down]")
        DISPLAYTEXT.Add("TTip-ToolBarButton5", "Insert a blank field")
        DISPLAYTEXT.Add("TTip-ToolBarButton6", "Insert a join field")
        DISPLAYTEXT.Add("TTip-ToolBarButton9", "Delete a blank or join field [Delete]")
        DISPLAYTEXT.Add("TTip-ToolBarButton8", "Save the current export file")
        DISPLAYTEXT.Add("TTip-ToolBarButton10", "Save the current format as an export scheme")
    End Sub

    'Purpose:   Set button, checkbox, radiobutton, group, label, etc. text
    '           Set listview column, toolbutton and tabpage text
    Public Sub SetCtlTexts(ByRef CTRL As Object)
        ' This SplitContainer is never shown. It exists only so its Panel1 and Panel2 can supply
        ' the run-time panel type compared below, and each call, recursive ones included, creates
        ' one.
        Dim spnCtl As New SplitContainer
        Dim gCtl As New Object
        Dim ggCtl As New Object
        Dim lvCTRL As ListView
        Dim n As Integer

        ' Types are matched exactly with Is GetType, not by inheritance. A control derived from
        ' Panel or SplitContainer therefore goes to the final Else branch, where its own Text may
        ' be set but its children are not visited. Any container not listed here, such as a
        ' GroupBox, is treated the same way. Panels and SplitContainers themselves are never
        ' renamed, only their contents.
        If CTRL.GetType Is GetType(Panel) OrElse CTRL.GetType Is GetType(SplitContainer) Then
            If CTRL.GetType Is GetType(SplitContainer) Then
                For Each gCtl In CTRL.Controls
                    ' A SplitContainer's Controls collection holds its two splitter panels. The
                    ' walk goes into each panel's children and recurses on them; the panels
                    ' themselves are never passed to SetCtlTexts.
                    If gCtl.GetType Is spnCtl.Panel1.GetType OrElse gCtl.GetType Is spnCtl.Panel2.GetType Then
                        For Each ggCtl In gCtl.Controls
                            'set the "ctlname.Text" to "LanguageXML value where key="ctlname">
                            SetCtlTexts(ggCtl)
                        Next
                    End If
                Next
            Else
                ' Each child goes back into this method, so nesting of any depth is covered as
                ' long as every level is one of the container types tested here.
                For Each gCtl In CTRL.Controls
                    'set the "ctlname.Text" to "LanguageXML value where key="ctlname">
                    SetCtlTexts(gCtl)
                Next
            End If

            'if it is a tab control loop thru each of it's tab pages
        ElseIf CTRL.GetType Is GetType(TabControl) Then
            ' The Controls of a TabControl are its TabPages, which the next branch handles; the
            ' TabControl's own Text is left alone.
            For Each gCtl In CTRL.Controls
                SetCtlTexts(gCtl)
            Next
        ElseIf CTRL.GetType Is GetType(TabPage) Then
            'set the "tabname.Text" to "LanguageXML value where key="tabname">
            If DISPLAYTEXT.ContainsKey(CTRL.Name.ToString) Then
                ' The page's Name is the key, so with the English table a tab named tabScores
                ' shows "Scores".
                CTRL.Text = DISPLAYTEXT(CTRL.Name.ToString).ToString
            End If

            ' A tab page whose name is not a key keeps its designer text, and its children are
            ' still visited.
            For Each gCtl In CTRL.Controls
                SetCtlTexts(gCtl)
            Next
            'if it is a listview control set the column header text
            'to "LanguageXML value where key=column header tag">
        ElseIf CTRL.GetType Is GetType(ListView) Then
            ' CTRL arrives as Object, and Option Strict Off allows assigning it to a ListView
            ' variable without an explicit cast. The exact type has already been checked by this
            ' branch.
            lvCTRL = CTRL
            For n = 0 To lvCTRL.Columns.Count - 1
                ' A column whose Tag is empty or Nothing keeps its designer text. Unlike the other
                ' branches, a non-empty Tag is not checked against the table first, so a Tag that
                ' is not a key sets the column's Text to the Nothing the indexer returns.
                If lvCTRL.Columns(n).Tag <> "" AndAlso Not lvCTRL.Columns(n).Tag Is Nothing Then
                    lvCTRL.Columns(n).Text = DISPLAYTEXT(lvCTRL.Columns(n).Tag)
                End If
            Next
        ElseIf CTRL.GetType Is GetType(ToolBar) Then
            ' Toolbar buttons are not in the Controls collection, so they are reached through
            ' Buttons and given tooltips rather than Text. The toolbar's own Text is not set.
            Dim TBar As ToolBar = CTRL
            'set tool tips for toolbar buttons 
            For Each gCtl In TBar.Buttons
                ' Only buttons with one of the listed names get a tooltip; all others keep what
                ' they had. The list names thirteen distinct buttons, each with a matching "TTip-"
                ' entry in SetEnglish.
                If gCtl.Name = "tbbOpenExportScheme" OrElse gCtl.Name = "tbbDeleteExportScheme" OrElse _
                   gCtl.Name = "ToolBarButton1" OrElse gCtl.Name = "ToolBarButton2" OrElse gCtl.Name = "ToolBarButton3" _
                   OrElse gCtl.Name = "ToolBarButton4" OrElse gCtl.Name = "ToolBarButton5" OrElse gCtl.Name = "ToolBarButton6" _
                   OrElse gCtl.Name = "ToolBarButton8" OrElse gCtl.Name = "ToolBarButton9" OrElse gCtl.Name = "ToolBarButton10" _
                   OrElse gCtl.Name = "ToolBarButton11" OrElse gCtl.Name = "ToolBarButton12" _
                   OrElse gCtl.Name = "tbbOpenExportScheme" OrElse gCtl.Name = "tbbDeleteExportScheme" Then
                    ' The lowercase name and tooltiptext still bind, because VB late-bound member
                    ' lookup ignores case. For a Hashtable, Contains and ContainsKey perform the
                    ' same key test. A button whose tooltip key is missing, as after a translated
                    ' file without it loads, keeps its existing tooltip.
                    If DISPLAYTEXT.Contains("TTip-" & gCtl.name) Then
                        gCtl.tooltiptext = DISPLAYTEXT("TTip-" & gCtl.name).ToString
                    End If
                End If
            Next
        Else
            ' Every other control type lands here, including labels, buttons, check boxes, radio
            ' buttons and group boxes. Its Text is replaced when its Name is a key, and its
            ' children, if any, are not visited. Name is read late-bound, so an object with no
            ' Name member throws here.
            If DISPLAYTEXT.ContainsKey(CTRL.Name) Then
                CTRL.Text = DISPLAYTEXT(CTRL.Name)
            End If
        End If
    End Sub

    'Purpose:   Set the menus text
    Public Sub SetMenuTexts()
        'menus
        Dim MENUITEM As Object
        Dim MENUITEMS As IEnumerator
        Try
            ' An explicit enumerator is used so the Finally block can dispose it. Only entries in
            ' the Items collection are visited, not their sub-items.
            MENUITEMS = frmMain.ReportTreeMenu.Items.GetEnumerator
            While MENUITEMS.MoveNext
                MENUITEM = MENUITEMS.Current
                Try
                    ' Only entries whose exact type is ToolStripMenuItem are renamed, so
                    ' separators and other item types are passed over.
                    If (MENUITEM.GetType Is GetType(ToolStripMenuItem)) Then
                        ' The key is the item's Name, and a Name not in the table makes the
                        ' indexer return Nothing, which is assigned. Any exception here is
                        ' swallowed by the empty Catch, so the remaining items are still
                        ' processed.
                        MENUITEM.Text = LanguageInitialization.DISPLAYTEXT(MENUITEM.Name)
                    End If
                Catch
                End Try
            End While
        Finally
            ' If GetEnumerator itself threw, MENUITEMS is still Nothing. TypeOf Nothing Is
            ' IDisposable is False, so the Finally does not raise a second error on top of the
            ' first.
            If TypeOf MENUITEMS Is IDisposable Then CType(MENUITEMS, IDisposable).Dispose()
        End Try

        'set edit session menu items
        frmMain.MenuItem1.Text = LanguageInitialization.DISPLAYTEXT("MenuItem1")
        ' These nine menu items are set by fixed key outside any Try, so, unlike the loop above,
        ' an exception here ends the method. All nine keys exist in the English table. After a
        ' translated file loads, they exist only if its reports section provides them; otherwise
        ' each Text receives Nothing from the indexer.
        frmMain.MenuItem2.Text = LanguageInitialization.DISPLAYTEXT("MenuItem2")
        frmMain.MenuItem4.Text = LanguageInitialization.DISPLAYTEXT("MenuItem4")
        frmMain.MenuItem5.Text = LanguageInitialization.DISPLAYTEXT("MenuItem5")
        frmMain.MenuItem6.Text = LanguageInitialization.DISPLAYTEXT("MenuItem6")
        frmMain.MenuItem7.Text = LanguageInitialization.DISPLAYTEXT("MenuItem7")
        frmMain.MenuItem8.Text = LanguageInitialization.DISPLAYTEXT("MenuItem8")
        frmMain.MenuItemChgCVal.Text = LanguageInitialization.DISPLAYTEXT("MenuItemChgCVal")
        frmMain.MenuItemChgIVal.Text = LanguageInitialization.DISPLAYTEXT("MenuItemChgIVal")

        ' This item uses the same key SetEnglish lists for the participant-info refresh entry.
        ' Like the menu items above, it receives Nothing when that key is missing.
        frmMain.PartListRefresh.Text = LanguageInitialization.DISPLAYTEXT("PartListRefresh")
    End Sub

    'Purpose:   Write the language XML file (TP-Language.xml) used as a template for translations
    Public Sub CreateLanguageXML()
        Dim key As Object
        Dim vals As System.Collections.ICollection
        ' The writer is created only after the document is fully built. An exception while loading
        ' or building therefore leaves the file on disk as it was.
        Dim writer As XmlTextWriter = Nothing
        Dim LanguageDOC As New XmlDocument
        Dim LanguageFrag As XmlDocumentFragment
        Dim Strings As XmlElement
        Dim AllString As XmlElement
        Dim element_Renamed As XmlElement

        ' An existing template keeps its other sections, such as draleza and partlist; only
        ' the children of reports are rewritten. Load is outside any Try, so a malformed file
        ' throws to the caller.
        If System.IO.File.Exists(USERAPPDATA & "\TP-Language.xml") Then
            ' As in InitLanguage, external references in the existing template are not resolved
            ' while it loads.
            LanguageDOC.XmlResolver = Nothing
            LanguageDOC.Load(USERAPPDATA & "\TP-Language.xml")
            ' reports is looked up as a direct child of the root element, and the XmlNode result
            ' goes into an XmlElement variable through implicit conversion.
            Strings = LanguageDOC.DocumentElement.SelectSingleNode("reports")
            If Strings Is Nothing Then
                ' A template without a reports section gets an empty one appended at the end of
                ' its root, so the later steps always have an element to fill.
                Strings = LanguageDOC.CreateElement("reports")
                LanguageDOC.DocumentElement.AppendChild(Strings)
            End If
        Else
            ' A new file gets only a reports section. InitLanguage reads Language.xml, not this
            ' file, and it also needs draleza and partlist sections. Used unchanged as
            ' Language.xml, this output would make the load fail and fall back to English.
            LanguageDOC = New XmlDocument
            LanguageDOC.PreserveWhitespace = True

            ' The root is named Language and carries a Type attribute of English-US. InitLanguage
            ' reads only the reports, draleza and partlist children of whatever root it finds, and
            ' never looks at this attribute or the root's name.
            AllString = LanguageDOC.CreateElement("Language")
            AllString.SetAttribute("Type", "English-US")
            LanguageDOC.AppendChild(AllString)

            Strings = LanguageDOC.CreateElement("reports")
            AllString.AppendChild(Strings)
        End If

        ' The new elements are built into a fragment first and appended to reports in one call
        ' further down, after the old children are removed.
        LanguageFrag = LanguageDOC.CreateDocumentFragment
        ' Keys is a live view of the table, so the loop below copies it into an ArrayList before
        ' sorting. DISPLAYTEXT is only read in this method, never changed.
        vals = DISPLAYTEXT.Keys


        Dim sortedValues As New ArrayList
        For Each key In vals
            sortedValues.Add(key.ToString)
        Next
        ' Hashtable enumeration order is undefined, so the keys are sorted as strings by the
        ' default comparer to give a stable order. For example, "Bund" is written before
        ' "Created", which comes before "Essay".
        sortedValues.Sort()

        For Each key In sortedValues
            element_Renamed = LanguageDOC.CreateElement("String")
            ' Every table entry becomes one String element, with its key in the Key attribute and
            ' its value as text, all placed under reports. This includes control names and the
            ' "plist-" and "TTip-" keys. InitLanguage's reports loop stores each Key as written,
            ' so these names are read back without change.
            element_Renamed.SetAttribute("Key", key)
            ' InnerText is escaped when the document is saved, so values containing characters
            ' such as & or <, like "Page &P of &N", load back unchanged.
            element_Renamed.InnerText = DISPLAYTEXT.Item(key)
            LanguageFrag.AppendChild(element_Renamed)
        Next

        If Strings.HasChildNodes Then
            ' RemoveAll on an element removes its attributes as well as its children, so any
            ' attribute placed on reports in an existing template is dropped. Other sections under
            ' the root are left alone.
            Strings.RemoveAll()
        End If

        ' Appending a fragment moves all of its children into reports, in sorted order, and leaves
        ' the fragment empty.
        Strings.AppendChild(LanguageFrag)

        ' The XmlTextWriter constructor creates TP-Language.xml, or overwrites it, at this point,
        ' writing with UTF-8 encoding.
        writer = New XmlTextWriter(USERAPPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        ' Indented formatting puts each String element on its own line, using spaces as the indent
        ' character with the writer's default indentation count.
        writer.Formatting = Formatting.Indented
        writer.IndentChar = " "c
        LanguageDOC.Save(writer)
        writer.WriteEndDocument()
        writer.Flush()
        writer.Close()

        LanguageDOC = Nothing
        LanguageFrag = Nothing
        AllString = Nothing
        Strings = Nothing
        element_Renamed = Nothing
        vals = Nothing
        key = Nothing
    End Sub

    Public Sub CreateFauxDispText()
    End Sub

End Module
