Imports System.IO
Imports System.Text
Imports System.Xml
''' <summary>
''' Holds the program's user-interface strings in one shared table. The table is filled with
''' built-in English text and can be overridden from a Language.xml file.
''' </summary>
Module Language
    ''' <summary>
    ''' Maps a string key such as "WebCTExp-Pwd" to the text shown for it. Looking up a key that was
    ''' never added returns Nothing rather than throwing.
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable

    ''' <summary>
    ''' Per-user folder that is searched first for Language.xml. It is also the only place
    ''' CreateLanguageXML reads and writes TP-Language.xml.
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' Machine-wide folder, used for Language.xml only when the per-user folder has no such file.
    ''' </summary>
    Private COMMONAPPDATA As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"

    ''' <summary>
    ''' Loads English first, so a translation file only has to list the keys it changes and every
    ''' other key keeps its English text. Forms read DISPLAYTEXT, so this must run before they need
    ''' their captions.
    ''' </summary>
    Public Sub InitLanguage()
        Dim mydoc As New XmlDocument
        Dim tmpElement As XmlElement
        DISPLAYTEXT.Clear()
        SetEnglish()
        ' The per-user file wins outright: once it exists, the machine-wide file is never read,
        ' even if loading the per-user file fails.
        If File.Exists(APPDATA & "\Language.xml") Then
            Try
                mydoc.Load(APPDATA & "\Language.xml")
                ' Expects a root element with a child named wctvistawiz whose element children
                ' each carry a Key attribute and the text, e.g. <String
                ' Key="WebCTExp-Pwd">Password:</String>. If wctvistawiz is missing,
                ' SelectSingleNode returns Nothing and the loop throws, landing in the Catch. A
                ' child that is not an element, such as an XML comment, fails the cast to
                ' XmlElement and lands there too.
                For Each tmpElement In mydoc.DocumentElement.SelectSingleNode("wctvistawiz").ChildNodes
                    ' The indexer adds new keys and replaces existing English ones without the
                    ' duplicate-key error Add would raise. Each loaded value has "WebCT" replaced
                    ' case-sensitively, so "WebCT Course" becomes "Blackboard Course". Keys are
                    ' not changed, so "WebCTExp-..." keys still match.
                    DISPLAYTEXT(tmpElement.GetAttribute("Key")) = tmpElement.InnerText.Replace("WebCT", "Blackboard")
                Next
                ' Returning here keeps the machine-wide file from overwriting the per-user
                ' translation.
                Exit Sub
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                ' A failure part-way through the loop leaves a mix of translated and English
                ' entries. SetEnglish clears the table and reloads every English string, so the
                ' program never runs half translated.
                SetEnglish()
                Exit Sub
            End Try
        End If
        ' Reached only when no per-user file exists.
        If File.Exists(COMMONAPPDATA & "\Language.xml") Then
            Try
                mydoc.Load(COMMONAPPDATA & "\Language.xml")
                For Each tmpElement In mydoc.DocumentElement.SelectSingleNode("wctvistawiz").ChildNodes
                    DISPLAYTEXT(tmpElement.GetAttribute("Key")) = tmpElement.InnerText.Replace("WebCT", "Blackboard")
                Next
                Exit Sub
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                ' Same reset as above, then falls through to the end with English text.
                SetEnglish()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Replaces the whole table with the built-in English text. InitLanguage also uses it as the
    ''' fallback, and it supplies the full key list that CreateLanguageXML writes out.
    ''' </summary>
    Public Sub SetEnglish()
        ' Hashtable.Add throws ArgumentException on a key that is already present. The table must
        ' therefore be empty before the first Add below, or a second call to SetEnglish would
        ' fail.
        DISPLAYTEXT.Clear()
        DISPLAYTEXT.Add("WebCTExp-UseSSL", "Using Server-Wide SSL Encryption (ie Server name starts with ""https://"")")
        DISPLAYTEXT.Add("WebCTExp-NotUsingSignIn", "(if not using Blackboard sign-in, please leave password blank)")
        DISPLAYTEXT.Add("WebCTExp-WebCTLogin", "Blackboard Log-In")
        DISPLAYTEXT.Add("WebCTExp-Pwd", "Password:")
        DISPLAYTEXT.Add("WebCTExp-User", "User Name:")
        DISPLAYTEXT.Add("WebCTExp-Port", "Port Number:")
        DISPLAYTEXT.Add("WebCTExp-Server", "Server Name (IP):")
        DISPLAYTEXT.Add("WebCTExp-SelInstitution", "Please select the institution you belong to:")
        DISPLAYTEXT.Add("WebCTExp-WCTInstitution", "Blackboard Institution Selection")
        DISPLAYTEXT.Add("WebCTExp-SelCourse", "Please select the course you wish to export to:")
        DISPLAYTEXT.Add("WebCTExp-WCTCourse", "Blackboard Course Selection")
        DISPLAYTEXT.Add("WebCTExp-MyBackup", "My Backup Session Files")
        DISPLAYTEXT.Add("WebCTExp-MySessions", "My Session Files")
        DISPLAYTEXT.Add("WebCTExp-WCTSession", "Blackboard Session Selection")
        DISPLAYTEXT.Add("WebCTExp-Name", "Name")
        DISPLAYTEXT.Add("WebCTExp-Date", "Date")
        DISPLAYTEXT.Add("WebCTExp-TTipImpSess", "Import Session(s)")
        DISPLAYTEXT.Add("WebCTExp-DelSess", "Delete Session")
        DISPLAYTEXT.Add("WebCTExp-EmailReports", "Email individualized reports to students through Blackboard")
        DISPLAYTEXT.Add("WebCTExp-AddGrades", "Add grades shown above to Blackboard gradebook")
        DISPLAYTEXT.Add("WebCTExp-Score", "Score")
        DISPLAYTEXT.Add("WebCTExp-WCTPreview", "Blackboard Export Preview/Options")
        DISPLAYTEXT.Add("WebCTExp-MaxVal", "Maximum Value:")
        DISPLAYTEXT.Add("WebCTExp-ColHeader", "Column Header:")
        DISPLAYTEXT.Add("WebCTExp-WhatToDo", "What would you like to do?")
        DISPLAYTEXT.Add("WebCTExp-ExportToGradebook", "Export Student Data to the Blackboard Gradebook/Email Student Reports")
        DISPLAYTEXT.Add("WebCTExp-ImpPartList", "Import Participant Lists")
        DISPLAYTEXT.Add("WebCTExp-WCTWiz", "Blackboard Wizard")
        DISPLAYTEXT.Add("WebCTExp-SelCourseImp", "Please select the course(s) you wish to import from:")
        DISPLAYTEXT.Add("WebCTExp-MsgErrSaving", "Error Writing Settings File; your settings may have not been saved.")
        DISPLAYTEXT.Add("WebCTExp-InvalidIPPort", "Invalid IP and/or Port (note: if port is unknown, leave the field blank)")
        DISPLAYTEXT.Add("WebCTExp-MustSelInstitution", "You must select an institution")
        DISPLAYTEXT.Add("WebCTExp-LoginError", "Login Error, please check your information/contact your network administrator")
        DISPLAYTEXT.Add("WebCTExp-ConnectFailed", "Unable to connect to needed server resources.")
        DISPLAYTEXT.Add("WebCTExp-MustCheckSectionImp", "You must check at least one section import (or Cancel to exit).")
        DISPLAYTEXT.Add("WebCTExp-ErrDownload", "Error downloading data")
        DISPLAYTEXT.Add("WebCTExp-ErrCreatePList", "Error creating participant list, please try again.")
        DISPLAYTEXT.Add("WebCTExp-MustSelCourseExp", "You must select exactly one course to export to.")
        DISPLAYTEXT.Add("WebCTExp-CurSess", "Current Session")
        DISPLAYTEXT.Add("WebCTExp-MustSelSessionExp", "You must select exactly one session to export (or check current session).")
        DISPLAYTEXT.Add("WebCTExp-ErrRetrievingSess", "Error retrieving session data, please verify data or choose another session.")
        DISPLAYTEXT.Add("WebCTExp-NoData", "No data found for used participant list/Data error.")
        DISPLAYTEXT.Add("WebCTExp-MsgWarning", "WARNING: At least one user in this session does not have a Blackboard ID, this may lead to errors.")
        DISPLAYTEXT.Add("WebCTExp-MustColNameMaxVal", "You must enter a Column Name and Maximum Value.")
        DISPLAYTEXT.Add("WebCTExp-MaxValInteger", "Maximum value must be an integer value.")
        DISPLAYTEXT.Add("WebCTExp-ErrGradebook", "Network error/Unable to connect to Gradebook.")
        DISPLAYTEXT.Add("WebCTExp-AccessDenied", "You do not have sufficient access to perform this operation.")
        DISPLAYTEXT.Add("WebCTExp-ErrUpload", "Error uploading data.")
        DISPLAYTEXT.Add("WebCTExp-EmailSubject", "DraleZa Results from")
        DISPLAYTEXT.Add("WebCTExp-ErrOutgoingMail", "Error creating outgoing mail message.")
        DISPLAYTEXT.Add("WebCTExp-MsgNoOptionsChecked", "Continuing with no options checked will exit without uploading any information, do you want to continue?")
        DISPLAYTEXT.Add("WebCTExp-MsgExpSuccess", "Export successully completed.")
        DISPLAYTEXT.Add("WebCTExp-OpenSessDlgTitle", "Load DraleZa session(s)")
        DISPLAYTEXT.Add("WebCTExp-OpenSessDlgFilter", "Session")
        DISPLAYTEXT.Add("WebCTExp-CopyOf", "Copy of")
        DISPLAYTEXT.Add("WebCTExp-MsgNoSelForDel", "You have not selected any sessions to be deleted")
        DISPLAYTEXT.Add("WebCTExp-MsgAreYouSureDel", "Are you sure you want to delete the selected session(s)")
        DISPLAYTEXT.Add("WebCTExp-MsgCouldNotFind", "Could not find")
        DISPLAYTEXT.Add("WebCTExp-MsgPleaseVerifyPath", "Please verify the path.")
        DISPLAYTEXT.Add("WebCTExp-Sending", "Sending")
        DISPLAYTEXT.Add("WebCTExp-MsgRecycleBin", "to the Recycle Bin")
        DISPLAYTEXT.Add("WebCTExp-Participant", "Participant")
        DISPLAYTEXT.Add("WebCTExp-CorrectAns", "The correct answer:")
        DISPLAYTEXT.Add("WebCTExp-YourResp", "Your response:")
        DISPLAYTEXT.Add("WebCTExp-TotalCor", "Your total percent correct:")
        DISPLAYTEXT.Add("WebCTExp-Fixed", "Fixed")
        DISPLAYTEXT.Add("WebCTExp-PList", "2006 Participant List")
        DISPLAYTEXT.Add("WebCTExp-AllFiles", "All Files")
        DISPLAYTEXT.Add("WebCTExp-MsgImpClassSuccess1", "DraleZa has successfully imported your class participant list(s).")
        DISPLAYTEXT.Add("WebCTExp-MsgImpClassSuccess2", "Click on the participant list pulldown menu to load your list or click the participants menu to for other options.")
        DISPLAYTEXT.Add("WebCTExp-MsgImpClassFailed1", "DraleZa has encountered an error while importing your class Participant list(s).")
        DISPLAYTEXT.Add("WebCTExp-MsgImpClassFailed2", "Please try again.")
        DISPLAYTEXT.Add("WebCTExp-IncludeCM", "Include Common Message:")
        DISPLAYTEXT.Add("WebCTExp-Bottom", "Bottom of Report")
        DISPLAYTEXT.Add("WebCTExp-Top", "Top of Report")
        DISPLAYTEXT.Add("WebCTExp-ExpOpts", "Export Options")
        DISPLAYTEXT.Add("WebCTExp-EmAdd", "Your E-mail Address:")
        DISPLAYTEXT.Add("WebCTExp-EmWarn", "Please enter a valid e-mail address.")
        DISPLAYTEXT.Add("WebCTExp-SelAll", "Select All")
        DISPLAYTEXT.Add("WebCTExp-DSelAll", "De-Select All")
        DISPLAYTEXT.Add("WebCTExp-CannotCnt", "Cannot connect to DraleZa Building Block at specified location, switch to non-Building Block integration?")

        'Custom Fields

        DISPLAYTEXT.Add("FieldLName", "Last Name")
        ' Captions for participant-list fields. These keys do not share the WebCTExp- prefix, so a
        ' translation file must use them exactly as written here.
        DISPLAYTEXT.Add("FieldFName", "First Name")
        DISPLAYTEXT.Add("FieldDevID", "Device ID")
        DISPLAYTEXT.Add("FieldVote", "Voting Weight")
        DISPLAYTEXT.Add("FieldAdd1", "Address 1")
        DISPLAYTEXT.Add("FieldAdd2", "Address 2")
        DISPLAYTEXT.Add("FieldCity", "City")
        DISPLAYTEXT.Add("FieldState", "State/Province")
        DISPLAYTEXT.Add("FieldPostal", "Zip/Postal Code")
        DISPLAYTEXT.Add("FieldCountry", "Country")
        DISPLAYTEXT.Add("FieldPhone", "Phone")
        DISPLAYTEXT.Add("FieldMobile", "Mobile")
        DISPLAYTEXT.Add("FieldFax", "Fax")
        DISPLAYTEXT.Add("FieldCompany", "Company")
        DISPLAYTEXT.Add("FieldTitle", "Title")
        DISPLAYTEXT.Add("FieldEmail", "Email")
        DISPLAYTEXT.Add("FieldDept", "Department")
        DISPLAYTEXT.Add("FieldStudID", "Student ID")
        DISPLAYTEXT.Add("FieldLoc", "Location")
        DISPLAYTEXT.Add("FieldDevnum", "Device #")
        DISPLAYTEXT.Add("FieldWCTPerson", "WCT Person ID")
        DISPLAYTEXT.Add("FieldWebCTID", "Blackboard ID")


        ' VISTA LANG
        DISPLAYTEXT.Add("Cancel", "Cancel")
        ' Captions for the wizard's navigation buttons.
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")
        DISPLAYTEXT.Add("Auto", "Auto")


    End Sub

    ''' <summary>
    ''' Writes TP-Language.xml in the per-user folder as a key template. It takes its keys from
    ''' DISPLAYTEXT, so call SetEnglish or InitLanguage first or the key list is empty.
    ''' </summary>
    Public Sub CreateLanguageXML()
        Dim key As Object
        Dim keyCollection As System.Collections.ICollection
        Dim outXML As XmlTextWriter = Nothing
        Dim mydoc As New XmlDocument
        Dim items As XmlDocumentFragment
        Dim ele As XmlElement
        Dim tmp As XmlElement
        ' An existing template is reused, keeping its other content. Its wctvistawiz section is
        ' created under the root if missing.
        If File.Exists(APPDATA & "\TP-Language.xml") Then
            ' Load throws on a malformed file; nothing here catches it, so the exception reaches
            ' the caller.
            mydoc.Load(APPDATA & "\TP-Language.xml")
            ele = CType(mydoc.DocumentElement.SelectSingleNode("wctvistawiz"), XmlElement)
            If ele Is Nothing Then
                ele = mydoc.CreateElement("wctvistawiz")
                mydoc.DocumentElement.AppendChild(ele)
            End If
        Else
            ' A new template gets a Language root with Type="English-US" and an empty wctvistawiz
            ' child, the layout InitLanguage reads.
            mydoc = New XmlDocument
            mydoc.PreserveWhitespace = True
            ' Add the intro
            Dim langElement As XmlElement = mydoc.CreateElement("Language")
            langElement.SetAttribute("Type", "English-US")
            mydoc.AppendChild(langElement)
            ele = mydoc.CreateElement("wctvistawiz")
            langElement.AppendChild(ele)
        End If

        items = mydoc.CreateDocumentFragment()
        ' Hashtable key order is unpredictable, so the keys are copied into a list and sorted to
        ' get a stable order.
        keyCollection = DISPLAYTEXT.Keys
        Dim keyList As New ArrayList()
        For Each key In keyCollection
            keyList.Add(key.ToString)
        Next key

        ' ArrayList.Sort on strings uses the default culture-aware comparer. For example, "Auto"
        ' sorts before "Back", and "FieldAdd1" before "WebCTExp-AddGrades".
        keyList.Sort()
        Dim item As String
        ' Creates one String element per sorted key, with the key stored in its Key attribute.
        For Each item In keyList
            tmp = mydoc.CreateElement("String")
            tmp.SetAttribute("Key", item)
        Next

        If ele.HasChildNodes Then
        End If

        ' Overwrites any existing TP-Language.xml, encoding it as UTF-8 and indenting with spaces.
        outXML = New XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        outXML.Formatting = Formatting.Indented
        outXML.IndentChar = Microsoft.VisualBasic.ChrW(32)
        mydoc.Save(outXML)
        outXML.WriteEndDocument()
        outXML.Flush()
        outXML.Close()
        mydoc = Nothing
        items = Nothing
        tmp = Nothing
        ele = Nothing
        keyCollection = Nothing
        key = Nothing
    End Sub

End Module
