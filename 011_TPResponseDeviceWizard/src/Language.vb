' Keeps the wizard's on-screen text in one shared table, DISPLAYTEXT, which maps string keys to
' the text to show. InitLanguage builds the table: SetEnglish first fills every key with built-in
' English, then a Language.xml file, if one is found, overrides the entries it names.
' CreateLanguageXML goes the other way and writes the whole current table to TP-Language.xml in
' the per-user folder, in the same RDWiz layout the loader reads. The table starts empty, so
' lookups made before InitLanguage or SetEnglish has run find nothing.
Imports System.IO
Imports System.Xml

Module Language
    ''' <summary>
    ''' Keys are the names used in SetEnglish and values are the text shown. The Hashtable indexer
    ''' returns Nothing for a key it lacks, so a missing key yields no text rather than an error.
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable
    ''' <summary>
    ''' Per-user roaming application data folder. A Language.xml here takes priority over the
    ''' all-users one, and CreateLanguageXML writes its file here.
    ''' </summary>
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' All-users folder, read only when the per-user folder has no Language.xml.
    ''' </summary>
    Private COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"

        ''' <summary>
        ''' Rebuilds DISPLAYTEXT from the English defaults plus at most one language file. When the
        ''' per-user file exists it is the only file tried, even if it fails to load; the all-users
        ''' file is used only when the per-user one is absent. A file needs only the keys it
        ''' translates: unlisted keys keep their English, and keys that SetEnglish does not know are
        ''' added.
        ''' </summary>
        Public Sub InitLanguage()

        Dim XHDoc As New Xml.XmlDocument()
        'need to clear
        DISPLAYTEXT.Clear()
        'set English into the language file rather than referencing things. Otherwise, changing any 1 thing
        'on the form can cause problems.
        SetEnglish()


        If System.IO.File.Exists(APPDATA & "\Language.xml") Then
            Try
                XHDoc.Load(APPDATA & "\Language.xml")
                Dim xmlNode As XmlElement
                ' Any problem here lands in the Catch, for example a root with no RDWiz child
                ' (SelectSingleNode gives Nothing) or a child node that is not an element and so
                ' fails the XmlElement cast.
                For Each xmlNode In XHDoc.DocumentElement.SelectSingleNode("RDWiz").ChildNodes
                    ' The indexer replaces an existing entry or adds a new one, whereas Add would
                    ' throw on the keys SetEnglish has already put in.
                    DISPLAYTEXT(xmlNode.GetAttribute("Key")) = xmlNode.InnerText
                Next
                ' Returning here keeps the all-users file from being layered on top of the
                ' per-user one.
                Exit Sub
            Catch e As Exception
                ' The error goes only to the console. Entries already applied from the file are
                ' thrown away by the following SetEnglish, so the result is all English rather
                ' than a mix.
                Console.WriteLine(e.ToString)
                ' set everything to English if there was a problem in the language file.
                SetEnglish()
                ' Even after this failure the all-users file is not consulted.
                Exit Sub
            End Try
        End If

        ' Reached only when no per-user Language.xml exists; the same parsing and English fallback
        ' apply.
        If System.IO.File.Exists(COMMONAPPDATA & "\Language.xml") Then
            Try
                XHDoc.Load(COMMONAPPDATA & "\Language.xml")
                Dim xmlNode As XmlElement
                For Each xmlNode In XHDoc.DocumentElement.SelectSingleNode("RDWiz").ChildNodes
                    DISPLAYTEXT(xmlNode.GetAttribute("Key")) = xmlNode.InnerText

                Next
            Catch e As Exception
                Console.WriteLine(e.ToString)
                ' set everything to English if there was a problem in the language file.
                SetEnglish()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Resets DISPLAYTEXT to built-in English for every key. It clears first because Hashtable.Add
    ''' throws ArgumentException on a key already present, so a second call without the Clear would
    ''' fail on the first key; for the same reason each key below may appear only once. InitLanguage
    ''' uses this both as the base that a file overrides and as the fallback after a bad file.
    ''' </summary>
    Public Sub SetEnglish()
        DISPLAYTEXT.Clear()
        DISPLAYTEXT.Add("MyComm-Connected", "Connected")
        DISPLAYTEXT.Add("MyComm-Disconnected", "Disconnected")
        '
        DISPLAYTEXT.Add("Setup-SkipVer", "Skip Verification")
        DISPLAYTEXT.Add("Setup-RestartWiz", "Restart Wizard")
        DISPLAYTEXT.Add("Setup-TTipRestartWiz", "Click to clear the current configuration and restart the wizard")
        DISPLAYTEXT.Add("Setup-RunPollTest", "Run Polling Test")
        DISPLAYTEXT.Add("Setup-TTipRunPollTest", "Click to run the polling test")
        DISPLAYTEXT.Add("Setup-ChangeRange", "Change Range/Channel(s)")
        DISPLAYTEXT.Add("Setup-TTipChangeRange", "Click to change the device range(s)")
        DISPLAYTEXT.Add("Setup-LicCap", "License Capacity:")
        DISPLAYTEXT.Add("Setup-RDConfigSummary", "Response device configuration summary")
        ' A doubled quote inside a VB string literal produces one quote character, so this text
        ' reads Press "F5" to refresh the configuration summary.
        DISPLAYTEXT.Add("Setup-TTipRefresh", "Press ""F5"" to refresh the configuration summary")
        DISPLAYTEXT.Add("Setup-RespDev", "Response Device")
        DISPLAYTEXT.Add("Setup-DevRange", "Device Range")
        DISPLAYTEXT.Add("Setup-Channel", "Channel")
        DISPLAYTEXT.Add("Setup-COMSearch", "The wizard is currently searching for valid COM ports.  To skip this search press the ""Esc"" key or click the ""Cancel"" button.")
        DISPLAYTEXT.Add("Setup-Loading", "Please wait while loading...")
        DISPLAYTEXT.Add("Setup-ChkSerial", "My receiver uses a serial port or serial to USB converter")
        DISPLAYTEXT.Add("Setup-SmallIco", "Small Icons")
        DISPLAYTEXT.Add("Setup-LargeIco", "Large Icons")
        DISPLAYTEXT.Add("Setup-SelectDevs", "Please select which device(s) you are using")
        DISPLAYTEXT.Add("Setup-RefreshCOMList", "Refresh COM port list")
        DISPLAYTEXT.Add("Setup-Refresh", "Refresh")
        DISPLAYTEXT.Add("Setup-lblvPadPort", "Please note that Turning vPad uses Local Port 1001 by default but other applications may also use this port or you may be limited to certain ports due to network security reasons.")
        DISPLAYTEXT.Add("Setup-Change", "Change")
        DISPLAYTEXT.Add("Setup-TTipChangePort", "Click to change the current vPad port")
        DISPLAYTEXT.Add("Setup-CurVPPort", "Current vPad Port:")
        DISPLAYTEXT.Add("Setup-NoCOMFnd", "No accessible COM ports were found")
        DISPLAYTEXT.Add("Setup-TTipClickRefresh", "Click ""F5"" to refresh COM port list")
        DISPLAYTEXT.Add("Setup-Status", "Status")
        DISPLAYTEXT.Add("Setup-ChkPorts", "Please check the ports to be searched")
        DISPLAYTEXT.Add("Setup-Searching", "Searching...")
        DISPLAYTEXT.Add("Setup-PortNum", "Port Number:")
        DISPLAYTEXT.Add("Setup-IPAdd", "IP Address:")
        DISPLAYTEXT.Add("Setup-FriendName", "Friendly Name:")
        DISPLAYTEXT.Add("Setup-SearchForRespDevs", "Search for your Response Device(s)")
        DISPLAYTEXT.Add("Setup-SearchAgain", "Search Again")
        DISPLAYTEXT.Add("Setup-NotFnd", "Not Found")
        DISPLAYTEXT.Add("Setup-ProgFixed", "Certain Response Device types can be changed to support Fixed ID or Programmable ID devices by right-clicking on the particular item above.")
        DISPLAYTEXT.Add("Setup-EndDevNum", "Ending device number:")
        DISPLAYTEXT.Add("Setup-RefreshCapacity", "Click ""F5"" to refresh the current capacity")
        DISPLAYTEXT.Add("Setup-StartDevNum", "Starting device number:")
        DISPLAYTEXT.Add("Setup-CurLicCap", "Current license capacity:")
        DISPLAYTEXT.Add("Setup-SetKeypadRange", "Please set keypad range(s)")
        DISPLAYTEXT.Add("Setup-GrpLocs", "Group Locations")
        DISPLAYTEXT.Add("Setup-TTipGrpLocs", "Checking this option will treat all locations as one")
        DISPLAYTEXT.Add("Setup-Magnify", "Magnify Values")
        DISPLAYTEXT.Add("Setup-StartTest", "Start Test")
        DISPLAYTEXT.Add("Setup-Response", "Response")
        DISPLAYTEXT.Add("Setup-StartStopPollTest", "Start the polling test or finish")
        DISPLAYTEXT.Add("Setup-RDWiz", "Response Device Wizard")
        DISPLAYTEXT.Add("Setup-Prog", "Programmable")
        DISPLAYTEXT.Add("Setup-or", "or")
        DISPLAYTEXT.Add("Setup-MsgCheckADev", "You must check at least one type of Response Device before continuing.")
        DISPLAYTEXT.Add("Setup-MsgCheckAPort", "You must check at least one valid port before continuing.")
        DISPLAYTEXT.Add("Setup-MsgNoDevDetected", "A Response Device must be detected before continuing.")
        DISPLAYTEXT.Add("Setup-MsgExit1", "If you exit before the Response Device Wizard is complete the current device configuration may not be correct.")
        DISPLAYTEXT.Add("Setup-MsgExit2", "Are you sure you wish to exit?")
        DISPLAYTEXT.Add("Setup-SearchingCOMPorts", "Searching COM ports")
        DISPLAYTEXT.Add("Setup-ReadyToSearch", "ready to search")
        DISPLAYTEXT.Add("Setup-CouldNotModifyConfig", "Could not modify serial communications port configuration")
        DISPLAYTEXT.Add("Setup-UnAvail", "unavailable")
        DISPLAYTEXT.Add("Setup-AccessDenied", "Could not open port: access denied.")
        DISPLAYTEXT.Add("Setup-InUse", "in use by another process")
        DISPLAYTEXT.Add("Setup-Fixed", "Fixed")
        DISPLAYTEXT.Add("Setup-MsgNotAbleToSearchPort", "You will not be able to search this port until the problem with it is resolved.")
        DISPLAYTEXT.Add("Setup-WaitSearchRC", "Please wait while searching for a ""ResponseCard""  receiver.")
        DISPLAYTEXT.Add("Setup-HardwareFnd", "Hardware Found...")
        DISPLAYTEXT.Add("Setup-PressBtnOnRC", "Please press a button on a ""ResponseCard"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-PressBtnOnPRS", "Please press a button on a ""PRS"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-PressBtnOnHITT", "Please press a button on a ""H-ITT"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-PressBtnOnCPS", "Please press a button on a ""CPS"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-SearchingStandard", "Please wait while searching for a ""Reply Standard or UK/EU""  receiver.")
        DISPLAYTEXT.Add("Setup-SearchingEZ", "Please wait while searching for a ""Reply EZ""  receiver.")
        DISPLAYTEXT.Add("Setup-SearchingDL", "Please wait while searching for a ""Reply DL""  receiver.")
        DISPLAYTEXT.Add("Setup-PressBtnOnReply", "Please press a button on a ""Reply"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-PressBtnOnEZ", "Please press a button on a ""Reply EZ"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-PressBtnOnDL", "Please press a button on a ""Reply DL"" keypad now.  If the button press was not detected click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-Port", "Port")
        DISPLAYTEXT.Add("Setup-PressBtnVPad", "Please connect a Turning vPad using the settings below and send a response.  If the connection fails click the ""Not Found"" button below or press the ""Escape"" key.")
        DISPLAYTEXT.Add("Setup-DoneSearching", "Done Searching...")
        DISPLAYTEXT.Add("Setup-SearchComplete", "The response device search has completed.  If you change devices or port settings and need to repeat this search click the ""Search Again"" button below or to continue click ""Next"".")
        DISPLAYTEXT.Add("Setup-QuesComment1", "Device")
        DISPLAYTEXT.Add("Setup-QuesComment2", "at location")
        DISPLAYTEXT.Add("Setup-QuesComment3", "has a question or comment.")
        DISPLAYTEXT.Add("Setup-MsgCustomerIDInval", "PRS Customer ID is invalid.  Would you like to input your PRS Customer ID now?")
        DISPLAYTEXT.Add("Setup-EnterCustomerID", "Please enter you PRS Customer ID.  If you do not know this ID it can be found contained in a file named ""PRS.ini"" on your PC or by contacting technical support.")
        DISPLAYTEXT.Add("Setup-MsgDevWithinCap", "Starting and ending device numbers must be a numeric value within the range of the current license capacity.")
        DISPLAYTEXT.Add("Setup-MsgEndDev", "The ending device number must be greater or equal to the starting device number.")
        DISPLAYTEXT.Add("Setup-MsgTotDevRange", "The total device range(s) can not exceed the current license capacity.")
        DISPLAYTEXT.Add("Setup-MsgGreaterZero", "A valid device range must start with a value greater than zero.")
        ' The limits quoted in these messages (greater than zero, at most 9999, ports 1 - 65535)
        ' are only text here; nothing in this module checks them.
        DISPLAYTEXT.Add("Setup-MsgLess9999", "A valid device range must end with a value no greater than 9999.")
        DISPLAYTEXT.Add("Setup-MsgValidChannel", "A valid channel for this receiver must be numeric value")
        DISPLAYTEXT.Add("Setup-ErrVPServerConnect", "Turning vPad Server is unable to connect to the current Local Port number.  Please try setting a different Port number in the Response Device Wizard.")
        DISPLAYTEXT.Add("Setup-EntLocalPort", "Enter a local port number 1 - 65535.")
        DISPLAYTEXT.Add("Setup-EndTest", "End Test")
        DISPLAYTEXT.Add("Setup-MsgLicRCVPOnly", "Your current license only supports ResponseCard and Turning vPad.")
        DISPLAYTEXT.Add("Setup-MsgFixedOnly", "This feature is only available for Fixed ID devices excluding Turning vPad.")

        DISPLAYTEXT.Add("FieldDevID", "Device ID")
        DISPLAYTEXT.Add("FieldLoc", "Location")
        DISPLAYTEXT.Add("FieldDevnum", "Device #")

        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")
        DISPLAYTEXT.Add("Done", "Done")
        DISPLAYTEXT.Add("Add", "Add")
        DISPLAYTEXT.Add("FixedID", "Fixed ID")
        DISPLAYTEXT.Add("ProgID", "Programmable ID")


    End Sub
    ''' <summary>
    ''' Saves every current DISPLAYTEXT entry, whatever language it holds, into the RDWiz section of
    ''' TP-Language.xml in the per-user folder. Each entry becomes a String element with a Key
    ''' attribute and the text as its content; InitLanguage's loop reads only the Key attribute and
    ''' the inner text, so it can load these back. Exceptions from loading or writing are not caught
    ''' and reach the caller.
    ''' </summary>
    Public Sub CreateLanguageXML()
        Dim tKey As Object
        Dim tKeys As ICollection
        Dim tWriter As XmlTextWriter = Nothing
        Dim tXMLDoc As New XmlDocument
        Dim tXMLFrag As XmlDocumentFragment
        Dim tNode As XmlElement
        Dim tRDWiz As XmlElement
        Dim tRootNode As XmlElement

        ' An existing file is updated so that sections other than RDWiz survive; an RDWiz section
        ' is added if the root lacks one.
        If File.Exists(APPDATA & "\TP-Language.xml") Then
            tXMLDoc.Load(APPDATA & "\TP-Language.xml")
            tRDWiz = tXMLDoc.DocumentElement.SelectSingleNode("RDWiz")
            If tRDWiz Is Nothing Then
                tRDWiz = tXMLDoc.CreateElement("RDWiz")
                tXMLDoc.DocumentElement.AppendChild(tRDWiz)
            End If
        Else
            'file doesn't exist, create it
            tXMLDoc = New XmlDocument
            ' A new file gets a Language root marked English-US, holding an empty RDWiz section.
            tXMLDoc.PreserveWhitespace = True
            tRootNode = tXMLDoc.CreateElement("Language")
            tRootNode.SetAttribute("Type", "English-US")
            tXMLDoc.AppendChild(tRootNode)
            tRDWiz = tXMLDoc.CreateElement("RDWiz")
            tRootNode.AppendChild(tRDWiz)
        End If


        ' Elements are gathered in a fragment, and one AppendChild then moves all of them into
        ' RDWiz together.
        tXMLFrag = tXMLDoc.CreateDocumentFragment

        tKeys = DISPLAYTEXT.Keys
        ' Hashtable key order is unpredictable, so the keys are copied and sorted to give the file
        ' a stable alphabetical order, for example Add, Back, Cancel.
        Dim strKeys As New ArrayList
        For Each tKey In tKeys
            strKeys.Add(tKey.ToString)
        Next
        strKeys.Sort()
        For Each tStrKey As String In strKeys
            tNode = tXMLDoc.CreateElement("String")
            tNode.SetAttribute("Key", tStrKey)
            tNode.InnerText = DISPLAYTEXT(tStrKey)
            tXMLFrag.AppendChild(tNode)
        Next

        ' RemoveAll drops the old entries, and any attributes on RDWiz, so keys that are no longer
        ' in the table do not linger in the file.
        If tRDWiz.HasChildNodes Then
            tRDWiz.RemoveAll()
        End If
        tRDWiz.AppendChild(tXMLFrag)

        ' The constructor creates or overwrites the file in UTF-8; the per-user folder must
        ' already exist.
        tWriter = New XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        ' With IndentChar set to a space and the default indentation of 2, each nesting level is
        ' indented by two spaces.
        tWriter.Formatting = Formatting.Indented
        tWriter.IndentChar = " "
        ' Save writes the whole document through the writer. WriteEndDocument then closes anything
        ' still left open before the flush and close.
        tXMLDoc.Save(tWriter)
        tWriter.WriteEndDocument()
        tWriter.Flush()
        tWriter.Close()
        tXMLDoc = Nothing
        tXMLFrag = Nothing
        tRootNode = Nothing
        tRDWiz = Nothing
        tNode = Nothing
        tKeys = Nothing
        tKey = Nothing


    End Sub
End Module
