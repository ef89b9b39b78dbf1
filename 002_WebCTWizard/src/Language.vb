''' <summary>
''' Keeps the program's display strings in one shared hashtable keyed by short ids, and fills it
''' with built-in English or with overrides from an XML language file. InitLanguage always loads the
''' English set first and then lays the file's Key/text pairs over it, so any key the file lacks
''' keeps its English text. The per-user file takes precedence, and the machine-wide file is read
''' only when no per-user file exists. CreateLanguageXML goes the other way: it writes whatever the
''' table currently holds into TP-Language.xml, so the output is pure English only when no overrides
''' have been loaded since the last SetEnglish.
''' </summary>
Module Language

    'Add all language display text to this hashtable with private strings for the keys
    Public DISPLAYTEXT As New Hashtable

    'InitLanguage looks for the language file in the users appdata folder,
    'then in the common appdata folder, and loads the text from there.
    Private APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' The machine-wide application data folder with the same subfolder, used only as a fallback
    ''' source for the language file.
    ''' </summary>
    Private COMMONAPPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"

    Public Sub InitLanguage()
        Dim langdoc As New System.Xml.XmlDocument

        DISPLAYTEXT.Clear()
        ' Loading English first gives every key a value, so a partial language file replaces only
        ' the entries it names.
        SetEnglish()


        ' Only one file is ever read: if the per-user file exists, the common file is skipped,
        ' even when the per-user one fails to parse.
        If System.IO.File.Exists(APPDATA & "\Language.xml") Then
            'Retrieve the hash values from the XML file
            Try
                langdoc.Load(APPDATA & "\Language.xml")

                Dim tmpNode As Xml.XmlElement
                ' Expects a root element holding a webctwiz element whose children each carry a
                ' Key attribute. The indexer assigns, so existing keys are replaced and new keys
                ' are added. A missing webctwiz node, or a child that is not an element, raises an
                ' exception that lands in the Catch below.
                For Each tmpNode In langdoc.DocumentElement.SelectSingleNode("webctwiz").ChildNodes
                    'Fill hashtable with key values
                    DISPLAYTEXT(tmpNode.GetAttribute("Key")) = tmpNode.InnerText
                Next

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                ' Resets the table to the pure English set and discards any file entries applied
                ' before the error, so the table is not left partly translated.
                SetEnglish()
            Finally

            End Try

        ElseIf System.IO.File.Exists(COMMONAPPDATA & "\Language.xml") Then
            'Retrieve the hash values from the XML file
            Try
                langdoc.Load(COMMONAPPDATA & "\Language.xml")

                Dim tmpNode As Xml.XmlElement
                ' Uses the same layout and override rules as the per-user file.
                For Each tmpNode In langdoc.DocumentElement.SelectSingleNode("webctwiz").ChildNodes
                    'Fill hashtable with key values
                    DISPLAYTEXT(tmpNode.GetAttribute("Key")) = tmpNode.InnerText
                Next

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                SetEnglish()
            Finally

            End Try
        End If


    End Sub

    'Add all of your hash values to this xml for adding to the file
    Public Sub SetEnglish()
        ' Hashtable.Add throws on an existing key, so the table must be emptied first and each key
        ' below may appear only once.
        DISPLAYTEXT.Clear()

        DISPLAYTEXT.Add("InvalidSrv", "Invalid Server Name")
        DISPLAYTEXT.Add("MustBeDesignerExport", "You must be the Designer of at least one course to export data.")
        DISPLAYTEXT.Add("InvalidUserPwd", "Invalid Username and/or Password")
        DISPLAYTEXT.Add("EntColName", "You must enter a column name and maximum value.")
        DISPLAYTEXT.Add("ErrReceivingTxt", "Error recieving export text.")
        DISPLAYTEXT.Add("ExportSuccess", "Export Successful.")
        DISPLAYTEXT.Add("MustSelectClass", "You must select a class.")
        DISPLAYTEXT.Add("KeyPadIDNotFnd", "Field KeyPadID not found, please create and try again.")
        DISPLAYTEXT.Add("MustBeDesignerImport", "You must be the Designer of at least one course to import data.")
        DISPLAYTEXT.Add("wctwiz-SelectTask", "Select a Task to Perform")
        DISPLAYTEXT.Add("wctwiz-ExpGradeData", "Export Grade Data")
        DISPLAYTEXT.Add("wctwiz-ImpPartList", "Import Participant List")
        DISPLAYTEXT.Add("wctwiz-UploadStudList", "Upload Student List")
        DISPLAYTEXT.Add("wctwiz-WCTInterface", "WebCT Interface")
        DISPLAYTEXT.Add("wctwiz-UseSSL", "Using SSL Encryption")
        DISPLAYTEXT.Add("wctwiz-Login", "WebCT Log-In")
        DISPLAYTEXT.Add("wctwiz-Pwd", "Password:")
        DISPLAYTEXT.Add("wctwiz-User", "User Name:")
        DISPLAYTEXT.Add("wctwiz-Port", "Port Number:")
        DISPLAYTEXT.Add("wctwiz-Server", "Server Name (IP):")
        DISPLAYTEXT.Add("wctwiz-SelectUpload", "Select a file to upload:")
        DISPLAYTEXT.Add("wctwiz-MaxValCol", "Maximum Value for Column:")
        DISPLAYTEXT.Add("wctwiz-SelectClass", "WebCT Class Select")
        DISPLAYTEXT.Add("wctwiz-ChkClassImport", "Please check the classes you would like to import from the list below:")
        DISPLAYTEXT.Add("wctwiz-ColName", "Column Name:")
        DISPLAYTEXT.Add("wctwiz", "WebCT Wizard")
        DISPLAYTEXT.Add("wctwiz-SessFileFilter", "Session Files")
        DISPLAYTEXT.Add("wctwiz-SelectSession", "Select a Session to Export...")
        DISPLAYTEXT.Add("wctwiz-MsgNoSessSelected", "No session selected, Wizard cannot continue.")
        DISPLAYTEXT.Add("wctwiz-ChkClassExport", "Please check the class you would like to export to from the list below:")
        DISPLAYTEXT.Add("wctwiz-SelClassUpload", "Please select the class you would like to upload to.")
        DISPLAYTEXT.Add("wctwiz-MsgLoginFailed", "Login Failure.")
        DISPLAYTEXT.Add("wctwiz-MsgMustCheckClass", "You must check at least one class to continue.")
        DISPLAYTEXT.Add("wctwiz-MsgWizardImpFailed", "The WebCT wizard was unable to successfully complete the import.  Would you like to try again?")
        DISPLAYTEXT.Add("wctwiz-MsgTooManyExportItems", "You may only select one item in export mode")
        DISPLAYTEXT.Add("wctwiz-MsgSelOneExportItem", "You must select one item in export mode")
        DISPLAYTEXT.Add("wctwiz-MsgWizardExpFailed", "The WebCT wizard was unable to successfully complete the export.  Would you like to try again?")
        DISPLAYTEXT.Add("wctwiz-ExpSuccess", "Export Successfully Completed")
        DISPLAYTEXT.Add("wctwiz-MsgTooManyUploadItems", "You may only select one item in upload mode")
        DISPLAYTEXT.Add("wctwiz-MsgSelOneUploadItem", "You must select one item in upload mode")
        DISPLAYTEXT.Add("wctwiz-MsgSelFileUpload", "You must select a file to upload")
        DISPLAYTEXT.Add("wctwiz-MsgWizardUploadFailed", "The WebCT wizard was unable to successfully complete the upload.  Would you like to try again?")
        DISPLAYTEXT.Add("wctwiz-UploadSuccess", "Upload Successfully Completed")
        DISPLAYTEXT.Add("wctwiz-MsgErrSave", "Error Writing Settings File; your settings may have not been saved.")
        DISPLAYTEXT.Add("wctwiz-SaveTitle", "WebCT Upload a File")
        DISPLAYTEXT.Add("wctwiz-TxtFile", "Text files")
        DISPLAYTEXT.Add("wctwiz-Participant", "Participant")
        DISPLAYTEXT.Add("wctwiz-MsgErrLoad", "Error loading session data, Wizard cannot continue.")

        'These are the textual labels for the upload fields
        DISPLAYTEXT.Add("FieldLName", "Last Name")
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
        DISPLAYTEXT.Add("FieldWebCTID", "WebCT ID")

        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")
    End Sub

    ''' <summary>
    ''' Writes every current key and text into TP-Language.xml in the per-user folder. It keeps the
    ''' rest of an existing file but rebuilds that file's webctwiz section. Load and write errors
    ''' are not caught here, so they reach the caller.
    ''' </summary>
    Public Sub CreateLanguageXML()
        Dim tmpXMLWriter As Xml.XmlTextWriter = Nothing

        Dim masterDoc As New Xml.XmlDocument
        Dim tmpFrag As Xml.XmlDocumentFragment
        Dim tmpElement As Xml.XmlElement
        Dim newElement As Xml.XmlElement

        ' An existing file keeps its root and its other sections. Only webctwiz is rebuilt, and it
        ' is created if it is absent.
        If System.IO.File.Exists(APPDATA & "\TP-Language.xml") Then
            masterDoc.Load(APPDATA & "\TP-Language.xml")
            newElement = masterDoc.DocumentElement.SelectSingleNode("webctwiz")
            If newElement Is Nothing Then
                newElement = masterDoc.CreateElement("webctwiz")
                masterDoc.DocumentElement.AppendChild(newElement)
            End If
        Else
            masterDoc = New Xml.XmlDocument
            masterDoc.PreserveWhitespace = True
            ' A new file gets the root Language with Type English-US, and webctwiz is added under
            ' it, which is the root-then-webctwiz layout InitLanguage reads.
            tmpElement = masterDoc.CreateElement("Language")
            tmpElement.SetAttribute("Type", "English-US")
            masterDoc.AppendChild(tmpElement)

            newElement = masterDoc.CreateElement("webctwiz")
            tmpElement.AppendChild(newElement)
        End If

        tmpFrag = masterDoc.CreateDocumentFragment
        Dim Keys As ICollection = DISPLAYTEXT.Keys
        Dim element As Xml.XmlElement
        Dim k As Object
        Dim arrNames As New ArrayList
        For Each k In Keys
            arrNames.Add(k.ToString)
        Next
        ' Sorting gives a stable key order instead of hashtable order. ArrayList.Sort uses the
        ' default culture comparer, so for example "Back", "Cancel" and "EntColName" come before
        ' "wctwiz".
        arrNames.Sort()
        Dim kStr As String
        For Each kStr In arrNames
            element = masterDoc.CreateElement("String")
            element.SetAttribute("Key", kStr)
            ' Each entry becomes a String element with a Key attribute and the text as its
            ' content, which is the shape InitLanguage reads back.
            element.InnerText = CStr(DISPLAYTEXT(kStr))
            tmpFrag.AppendChild(element)
        Next
        ' Clearing before the append means the section is replaced rather than duplicated on each
        ' run. RemoveAll also drops any attributes on webctwiz.
        If newElement.HasChildNodes Then
            newElement.RemoveAll()
        End If
        newElement.AppendChild(tmpFrag)

        ' Overwrites the file as UTF-8. The folder must already exist, because the writer does not
        ' create it.
        tmpXMLWriter = New Xml.XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        tmpXMLWriter.Formatting = Xml.Formatting.Indented
        tmpXMLWriter.IndentChar = Chr(32)
        ' Saving through the writer applies its indented, space-character formatting to the whole
        ' document.
        masterDoc.Save(tmpXMLWriter)
        tmpXMLWriter.WriteEndDocument()
        tmpXMLWriter.Flush()
        tmpXMLWriter.Close()

        masterDoc = Nothing
        tmpFrag = Nothing
        tmpElement = Nothing
        newElement = Nothing
        element = Nothing
        Keys = Nothing
        k = Nothing
    End Sub

End Module
