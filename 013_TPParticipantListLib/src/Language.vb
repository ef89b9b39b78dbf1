' Keeps a shared lookup table of user-interface text keyed by short string keys, and moves it to
' and from XML files. InitLanguage fills the table with the built-in English text from SetEnglish
' and then overlays any entries from Language.xml, looking in the per-user application-data folder
' first and the all-users folder second. CreateLanguageXML goes the other way: it writes whatever
' the table holds at that moment, sorted by key, into TP-Language.xml in the per-user folder. The
' table must therefore be filled by InitLanguage or SetEnglish before CreateLanguageXML runs, or
' the file gets an empty partlist.
Imports System.IO
Imports System.Xml

Module Language

    ''' <summary>
    ''' Maps each key string to its display text. Because it is a Hashtable, reading a key that was
    ''' never added returns Nothing rather than throwing. Keys are compared case-sensitively, so
    ''' "ok" would not find "OK".
    ''' </summary>
    Public DISPLAYTEXT As New System.Collections.Hashtable
	''' <summary>
	''' Per-user roaming application-data folder plus a fixed subfolder. InitLanguage checks it
	''' first, and it is the only folder CreateLanguageXML reads or writes. Paths are built with "+"
	''' and a literal backslash, so each file name appended to it starts with "\".
	''' </summary>
	Dim APPDATA As String = System.Environment.GetFolderPath( _
	System.Environment.SpecialFolder.ApplicationData) + _
	"\AlvaTra\DraleZa"
	''' <summary>
	''' All-users fallback folder. InitLanguage reads it only when no Language.xml exists in the
	''' per-user folder.
	''' </summary>
	Dim COMMONAPPDATA As String = System.Environment.GetFolderPath( _
	System.Environment.SpecialFolder.CommonApplicationData) + _
	"\AlvaTra\DraleZa"

    ''' <summary>
    ''' Rebuilds DISPLAYTEXT from scratch, so calling it again after a file changes picks up the new
    ''' text. The result is always a full English table, possibly with some values replaced by the
    ''' file's text, or pure English if the file is absent or fails to load.
    ''' </summary>
    Public Sub InitLanguage()
        Dim oXmlDom As XmlDocument = New XmlDocument
        ' With no resolver, the loader does not fetch external resources such as DTDs or entities
        ' referenced by the file.
        oXmlDom.XmlResolver = Nothing
        Dim English As XmlElement
		DISPLAYTEXT.Clear()
		'Default to English.
		SetEnglish()
		' Precedence is all-or-nothing. If the per-user file exists, the all-users file is never
		' read, even when the per-user file fails to load; in that case the result is plain
		' English.
		If File.Exists(APPDATA + "\Language.xml") Then
			Try
				oXmlDom.Load(APPDATA + "\Language.xml")
				' Expects a root element with a partlist child whose children are elements
				' carrying a Key attribute. If partlist is missing, SelectSingleNode returns
				' Nothing and reading ChildNodes throws. A comment node among the children cannot
				' convert to XmlElement and also throws. Both exceptions land in the Catch below.
				For Each English In oXmlDom.DocumentElement.SelectSingleNode("partlist").ChildNodes
					' The indexer overwrites instead of calling Add, so file entries replace
					' defaults without a duplicate-key error. Keys absent from the file keep their
					' English text, keys not among the defaults are added, and if the file repeats
					' a key, the later entry wins. For example, an entry with Key="Cancel"
					' replaces the default "Cancel" text with the element's inner text.
					DISPLAYTEXT(English.GetAttribute("Key")) = English.InnerText
				Next
			Catch ex As Exception
				' By this point some entries may already be overlaid. Calling SetEnglish clears
				' the table and reloads the defaults, so a broken file never leaves a
				' half-translated table.
				Console.WriteLine(ex.ToString)
				'User might have messed it up
				Call SetEnglish()
			End Try
		ElseIf File.Exists(COMMONAPPDATA + "\Language.xml") Then
			Try
				oXmlDom.Load(COMMONAPPDATA + "\Language.xml")
				' Same parsing and error handling as the per-user branch, applied to the all-users
				' file.
				For Each English In oXmlDom.DocumentElement.SelectSingleNode("partlist").ChildNodes
					DISPLAYTEXT(English.GetAttribute("Key")) = English.InnerText
				Next
			Catch ex As Exception
				Console.WriteLine(ex.ToString)
				'User might have messed it up
				Call SetEnglish()
			End Try
		End If

    End Sub

    ''' <summary>
    ''' Resets the table to the built-in English strings. Clear must come first because Add throws
    ''' ArgumentException on a key already present; that is what lets this be called repeatedly,
    ''' both from InitLanguage and from its Catch blocks. For the same reason, every key added below
    ''' must be unique, and a new string needs a key not used anywhere else in this list.
    ''' </summary>
    Sub SetEnglish()
        'Add each of the strings used in all the forms here to the hash table
        'Call Clear here so don't have mixed language strings if the xml is missing one string we have
        DISPLAYTEXT.Clear()

        'DataMethods to the Hash Table
        DISPLAYTEXT.Add("DataMeth-ImportDlgFilter", "ImportFiles")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterXLS", "Excel Worksheet")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterDel", "Delimited Text File ")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterCSV", "CSV Text File ")
        DISPLAYTEXT.Add("DataMeth-ImpDlgFilterAll", "All Files")
        DISPLAYTEXT.Add("OK", "OK")
        'InputRange to the Hash Table
        DISPLAYTEXT.Add("Input-StartNum", "Starting Number:")
        DISPLAYTEXT.Add("Input-EndNum", "Ending Number:")
        ' These messages state numeric limits only as text. Changing a number here changes what
        ' the user reads, not any check made in this module.
        DISPLAYTEXT.Add("Input-MsgStartEndRange", "Starting and ending numbers must be a numeric value within the range of 9999.")
        DISPLAYTEXT.Add("Input-MsgEndDevice", "The ending device number must be greater or equal to the starting device number.")
        DISPLAYTEXT.Add("Input-MsgTotRange", "The total participant range can not exceed 9999 per location.")
        DISPLAYTEXT.Add("Input-MsgStartValue", "A valid range must start with a value greater than zero.")
        DISPLAYTEXT.Add("Input-MsgEndValue", "A valid range must end with a value no greater than 9999.")
        'ListWizard to the Hash Table
        DISPLAYTEXT.Add("plwiz-FieldLoc", "Location")
        DISPLAYTEXT.Add("plwiz-TTipEdu", "Typical educational use")
        DISPLAYTEXT.Add("plwiz-TTipCorp", "Typical corporate, tradeshow, or general purpose use")
        DISPLAYTEXT.Add("plwiz-TTipAll", "Create a list with all available fields")
        DISPLAYTEXT.Add("plwiz-TTipCustom", "Choose only the fields you want")
        DISPLAYTEXT.Add("plwiz-TTipChangeVal", "Click to change value")
        DISPLAYTEXT.Add("plwiz-Auto", "Auto")
        DISPLAYTEXT.Add("plwiz-Edit", "Edit")
        DISPLAYTEXT.Add("plwiz-TTipEdit", "Click to edit Selected Fields list")
        DISPLAYTEXT.Add("plwiz-TTipAddFields", "Add the selected field(s) [Alt + Right Arrow]")
        DISPLAYTEXT.Add("plwiz-RemFields", "Remove the selected field(s) [Alt + Left Arrow]")
        DISPLAYTEXT.Add("plwiz-TTipMoveTop", "Move field to top [Alt + Page Up]")
        DISPLAYTEXT.Add("plwiz-TTipMoveUp", "Move field up one [Alt + Up Arrow]")
        DISPLAYTEXT.Add("plwiz-TTipMoveDown", "Move field down one [Alt + Down Arrow]")
        DISPLAYTEXT.Add("plwiz-TTipMoveBottom", "Move field to bottom [Alt + Page Down]")
        DISPLAYTEXT.Add("plwiz-UseGroup", "Use Group Names")
        DISPLAYTEXT.Add("plwiz-SelPartFields", "Please select your participant list fields")
        DISPLAYTEXT.Add("plwiz-AddCustom", "Add a custom field")
        DISPLAYTEXT.Add("plwiz-AvailFields", "Available Fields")
        DISPLAYTEXT.Add("plwiz-SelFields", "Selected Fields")
        DISPLAYTEXT.Add("plwiz-Delete", "Delete")
        DISPLAYTEXT.Add("plwiz-DeleteChkMsg", "Are you sure you want to delete the selected template?")
        DISPLAYTEXT.Add("plwiz-Remove", "Remove")
        DISPLAYTEXT.Add("plwiz-RemoveAll", "Remove All")
        DISPLAYTEXT.Add("plwiz-Template", "Template")
        DISPLAYTEXT.Add("plwiz-CustomTemp", "Custom Template")
        DISPLAYTEXT.Add("plwiz-AllTemp", "Available Fields Template")
        DISPLAYTEXT.Add("plwiz-CorpTemp", "Corporate Template")
        DISPLAYTEXT.Add("plwiz-EduTemp", "Education Template")
        DISPLAYTEXT.Add("plwiz-SelPartTemp", "Please select a Participant List Template")
        DISPLAYTEXT.Add("plwiz-MyCustomTemp", "My Custom Templates")
        DISPLAYTEXT.Add("plwiz-DefineRanges", "How would you like to define locations and participant ranges?")
        DISPLAYTEXT.Add("plwiz-Welcome", "Welcome to the Participant List Wizard")
        DISPLAYTEXT.Add("plwiz-NamePList", "What would you like to name your participant list?")
        DISPLAYTEXT.Add("plwiz-PartRange", "Participant Range")
        DISPLAYTEXT.Add("plwiz-ManualRanges", "Manually specify locations and participant ranges")
        DISPLAYTEXT.Add("plwiz-UseCurConfig", "Use the current device configuration")
        DISPLAYTEXT.Add("plwiz-MsgNoConfigFnd", "Unable to detect device configuration.  Please define locations and participant ranges manually or complete the Response Device Wizard to use this option.")
        DISPLAYTEXT.Add("plwiz-RemLoc", "Remove Location")
        DISPLAYTEXT.Add("plwiz-ModRange", "Modify Range")
        DISPLAYTEXT.Add("plwiz-ChangeVals", "Change Values")
        DISPLAYTEXT.Add("plwiz-Autodetect", "Auto-detect")
        DISPLAYTEXT.Add("plwiz-AddLoc", "Add a Location")
        DISPLAYTEXT.Add("plwiz-Port", "Port")
        DISPLAYTEXT.Add("plwiz-ClearAllLocs", "Clear All Locations")
        DISPLAYTEXT.Add("plwiz-GrpInTeamComp", "Check the groups that you wish to be included in team competition.")
        DISPLAYTEXT.Add("plwiz-CreateGrp", "Create a new group")
        DISPLAYTEXT.Add("plwiz-IncludeGroups", "You may optionally include Groups within your Participant List.  Participants may be assigned to these groups for purposes of tracking demographics and/or team competition.")
        DISPLAYTEXT.Add("plwiz-AddGroups", "Add Groups to your Participant List")
        DISPLAYTEXT.Add("plwiz-Group", "Group")
        DISPLAYTEXT.Add("plwiz-InclGroups", "Included Groups")
        DISPLAYTEXT.Add("plwiz-ClickFinish", "Click ""Finish"" to generate your Participant List and launch the Participant Information Dialog.  From this dialog you can add, edit, import, or export participant information and assign participants to groups.")
        DISPLAYTEXT.Add("plwiz-AddPartInfo", "Add Participant Information")
        DISPLAYTEXT.Add("plwiz-PLSummary", "Participant List Summary")
        DISPLAYTEXT.Add("plwiz-NumGroups", "Number of Groups:")
        DISPLAYTEXT.Add("plwiz-NumFields", "Number of Fields:")
        DISPLAYTEXT.Add("plwiz-NumParts", "Number of Participants:")
        DISPLAYTEXT.Add("plwiz-PLName", "Name:")
        DISPLAYTEXT.Add("plwiz-WaitLoad", "Please wait while loading...")
        ' The value ends with a dash and a space, so text joined directly after it reads as a
        ' separate title part.
        DISPLAYTEXT.Add("plwiz-TPDash", "DraleZa - ")
        DISPLAYTEXT.Add("plwiz-PListWiz", "Participant List Wizard")
        DISPLAYTEXT.Add("plwiz-MsgInvalidChars", "A filename cannot contain any of the following characters:")
        DISPLAYTEXT.Add("plwiz-MsgEnterPLName", "You must enter a name for you Participant List before continuing.")
        DISPLAYTEXT.Add("plwiz-MsgIncludeLoc", "You must include at least one location before continuing.")
        DISPLAYTEXT.Add("plwiz-MsgEntCustTempName", "Please enter a name for your custom template.")
        DISPLAYTEXT.Add("plwiz-MsgMustHaveField1", "The selected Fields box must include at least one field.")
        DISPLAYTEXT.Add("plwiz-MsgMustHaveField2", "Please add a field to continue.")
        DISPLAYTEXT.Add("plwiz-MsgCurTempMod", "The current template has been modified.  Would you like to save these changes as a custom template?")
        DISPLAYTEXT.Add("plwiz-EntCustomTempName", "Please enter a name for your custom template.")
        DISPLAYTEXT.Add("plwiz-NewTemp", "New Template")
        DISPLAYTEXT.Add("plwiz-NewList", "New List")
        DISPLAYTEXT.Add("plwiz-CreateNewTemp", "(Create a new template)")
        ' Several values here are sentence fragments: some end without a name, and others, such as
        ' the "is already used" texts, start in lower case. A translation in Language.xml must
        ' keep each fragment combinable in the same way.
        DISPLAYTEXT.Add("plwiz-MsgGrpExists1", "There is already a group named")
        DISPLAYTEXT.Add("plwiz-MsgGrpExists2", "Consider modifying your field name to be unique.")
        DISPLAYTEXT.Add("plwiz-MsgFieldUsed", "is already used by DraleZa.  Please modify your field name.")
        DISPLAYTEXT.Add("plwiz-MsgFieldExists1", "There is already a field named")
        DISPLAYTEXT.Add("plwiz-MsgFieldExists2", "Please modify your field name to be unique.")
        DISPLAYTEXT.Add("plwiz-MsgVPLocExists", "A vPad location already exists.  Only one vPad location may be included per Participant List.")
        DISPLAYTEXT.Add("plwiz-EntPortNum", "Enter a local port number 1 - 65535.  Please note that Turning vPad uses Local Port 1001 by default but other applications may also use this port or you may be limited to certain ports due to network security reasons.")
        DISPLAYTEXT.Add("plwiz-EntCOMPortNum", "Enter a COM port number 1 - 32.")
        DISPLAYTEXT.Add("plwiz-MsgLocExists", "This location already exists.")
        DISPLAYTEXT.Add("plwiz-MsgCOMNumeric", "A valid comport must be a numeric value 1 - 32.")
        DISPLAYTEXT.Add("plwiz-MsgEntTotParts", "Please enter the total number of participants 1 to 9999 for this location.")
        DISPLAYTEXT.Add("plwiz-EntUSBSer", "Please enter the serial number labeled on the back of your USB receiver.")
        DISPLAYTEXT.Add("plwiz-MsgValidSer", "A valid serial number may only contain alpha-numeric characters.")
        DISPLAYTEXT.Add("plwiz-EntPartRange", "Please enter the participant range.  These values correspond to the starting and ending device numbers for this location.")
        DISPLAYTEXT.Add("plwiz-MsgGrpUsed", "is already used by DraleZa.  Please modify your group name.")
        'More Field names
        DISPLAYTEXT.Add("FieldLName", "Last Name")
        DISPLAYTEXT.Add("FieldFName", "First Name")
        DISPLAYTEXT.Add("FieldDevID", "Device ID")
        DISPLAYTEXT.Add("FieldVote", "Voting Weight")
        DISPLAYTEXT.Add("FieldAdd1", "Address 1")
        DISPLAYTEXT.Add("FieldAdd2", "Address 2")
        DISPLAYTEXT.Add("FieldCity", "City")
        DISPLAYTEXT.Add("FieldState", "State/Province")
        DISPLAYTEXT.Add("FieldPostal", "Zip/Postal Code")
        DISPLAYTEXT.Add("FieldFax", "Fax")
        DISPLAYTEXT.Add("FieldDept", "Department")
        DISPLAYTEXT.Add("FieldEmail", "Email")
        DISPLAYTEXT.Add("FieldMobile", "Mobile")
        DISPLAYTEXT.Add("FieldCountry", "Country")
        DISPLAYTEXT.Add("FieldCompany", "Company")
        DISPLAYTEXT.Add("FieldTitle", "Title")
        DISPLAYTEXT.Add("FieldPhone", "Phone")
        DISPLAYTEXT.Add("FieldStudID", "Student ID")

        'Import Text File Wizard to the Hash Table
        DISPLAYTEXT.Add("txtimport-ExcelImp", "Excel File Import")
        DISPLAYTEXT.Add("txtimport-TxtImp", "Text File Import")
        DISPLAYTEXT.Add("txtimport-MsgReadErr1", "Could not read text properly.  Please try to open file in a text editor like Notepad to ensure")
        DISPLAYTEXT.Add("txtimport-MsgReadErr2", "the file is properly formatted and not corrupt. Resave the file in your text editor and try to import again.")
        DISPLAYTEXT.Add("txtimport-TabDel", "Tab Delimited")
        DISPLAYTEXT.Add("txtimport-CommaDel", "Comma Delimited")
        DISPLAYTEXT.Add("txtimport-Options", "Options")
        DISPLAYTEXT.Add("txtimport-StartCol", "Starting Column")
        DISPLAYTEXT.Add("txtimport-StartRow", "Starting Row")
        DISPLAYTEXT.Add("txtimport-TxtQual", "Text qualifier")
        DISPLAYTEXT.Add("txtimport-None", "(none)")
        DISPLAYTEXT.Add("txtimport-Other", "Other")
        DISPLAYTEXT.Add("txtimport-Import", "Import")

        'InfoDialog to the Hash Table
        DISPLAYTEXT.Add("InfoDlg-Loading", "Loading...")
        DISPLAYTEXT.Add("InfoDlg-InputLocMsg", "Please input the participant's location.")
        DISPLAYTEXT.Add("InfoDlg-InputLocTitle", "Input Location")
        DISPLAYTEXT.Add("InfoDlg-SetToAuto", "Set Column Contents to ""Auto""")
        DISPLAYTEXT.Add("InfoDlg-Cut", "Cut")
        DISPLAYTEXT.Add("InfoDlg-Copy", "Copy")
        DISPLAYTEXT.Add("InfoDlg-Paste", "Paste")
        DISPLAYTEXT.Add("InfoDlg-ClearContents", "Clear")
        DISPLAYTEXT.Add("InfoDlg-AddFieldOrGrp", "Add Field/Group")
        DISPLAYTEXT.Add("InfoDlg-RenameField", "Rename Field/Group")
        DISPLAYTEXT.Add("InfoDlg-RemoveField", "Remove Field/Group")
        DISPLAYTEXT.Add("InfoDlg-IncludeTeam", "Include in Team Competition")
        DISPLAYTEXT.Add("InfoDlg-AddRow", "Add Participant to Location")
        DISPLAYTEXT.Add("InfoDlg-FreezeCol", "Freeze Column(s)")
        DISPLAYTEXT.Add("InfoDlg-File", "File")
        DISPLAYTEXT.Add("InfoDlg-Open", "Open")
        DISPLAYTEXT.Add("InfoDlg-Save", "Save")
        DISPLAYTEXT.Add("InfoDlg-SaveAs", "Save As...")
        DISPLAYTEXT.Add("InfoDlg-Exit", "Exit")
        DISPLAYTEXT.Add("InfoDlg-Edit", "Edit")
        DISPLAYTEXT.Add("InfoDlg-SelectAll", "Select All")
        DISPLAYTEXT.Add("InfoDlg-Import", "Import")
        DISPLAYTEXT.Add("InfoDlg-XlDel", "Excel/Delimited Text File")
        DISPLAYTEXT.Add("InfoDlg-TTipOpenList", "Please select a Participant List you would like to edit by clicking the File menu and click Open.")
        DISPLAYTEXT.Add("InfoDlg-PartInfo", "Participant Information")
        DISPLAYTEXT.Add("InfoDlg-UnFreezeCol", "Unfreeze Column(s)")
        DISPLAYTEXT.Add("InfoDlg-OpenDlgFilter1", "2006 Participant List")
        DISPLAYTEXT.Add("InfoDlg-OpenDlgFilter2", "All Files")
        DISPLAYTEXT.Add("InfoDlg-Saved", "Participant Information has been saved.")
        DISPLAYTEXT.Add("InfoDlg-MsgSaveChanges", "Would you like to save your changes?")
        DISPLAYTEXT.Add("InfoDlg-InputField", "Please enter the name of the Field/Group.")
        DISPLAYTEXT.Add("InfoDlg-DupsFound1", "Duplicate device IDs have been found in your list. Please make sure each participant's Device ID is unique.")
        DISPLAYTEXT.Add("InfoDlg-DupsFound2", "The duplicates have been highlighted in yellow.")
        DISPLAYTEXT.Add("InfoDlg-InvalWeight1", "An invalid voting weight has been found.  Valid weights must be blank or contain a number between 1 to 9999.")
        DISPLAYTEXT.Add("InfoDlg-InvalWeight2", "The invalid weights have been highlighted in yellow.")
        DISPLAYTEXT.Add("InfoDlg-TTipSelAll", "Selects All cells for editing.")
        DISPLAYTEXT.Add("InfoDlg-TTipLocation1", "This is the assigned device location. This will contain the COM port number, USB number, vPad port, or Auto.")
        DISPLAYTEXT.Add("InfoDlg-TTipLocation2", "If set to Auto DraleZa will automatically assign locations from the Response Device Wizard configuration.")
        DISPLAYTEXT.Add("InfoDlg-TTipDevNum1", "This is the Device # which represents the ID of the device in the Fixed and Rotating Response Table.")
        DISPLAYTEXT.Add("InfoDlg-TTipDevNum2", "These would also be the Programmable ID device's ID.")
        DISPLAYTEXT.Add("InfoDlg-TTipGroups", "Fields/Groups generated from Participant List or Import Wizards.")
        DISPLAYTEXT.Add("InfoDlg-TTipSaveClose", "Saves Changes and Closes.")
        DISPLAYTEXT.Add("InfoDlg-RenameSelTooManyColMsg", "You may rename only one field at a time. Please deselect any additional fields.")
        DISPLAYTEXT.Add("InfoDlg-RenameSelZeroColMsg", "You must select at least one field to rename.")
        DISPLAYTEXT.Add("InfoDlg-RenameSelTooManyColMsgTitle", "Too Many Fields Selected")
        DISPLAYTEXT.Add("InfoDlg-RenameSelZeroColMsgTitle", "Please Select A Field To Rename")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelTooManyColMsg", "You may Remove only one field at a time. Please deselect any additional fields.")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelZeroColMsg", "You must select at least one field to Remove.")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelTooManyColMsgTitle", "Too Many Fields Selected")
        DISPLAYTEXT.Add("InfoDlg-RemoveSelZeroColMsgTitle", "Please Select A Field To Remove")

        DISPLAYTEXT.Add("InfoDlg-AddField", "Add Field")
        DISPLAYTEXT.Add("InfoDlg-AddGrp", "Add Group")
        DISPLAYTEXT.Add("InfoDlg-NoCellsSelectedMsg", "There are no cells currently selected. Please select a cell or cells to paste to.")
        DISPLAYTEXT.Add("InfoDlg-NoCellsSelectedMsgTitle", "Please Select Cell(s)")

        ' Each key here equals its English text. Code holding the English name can look up its
        ' display form directly, and a Language.xml entry with that key can map it to other text.
        DISPLAYTEXT.Add("Last Name", "Last Name")
        DISPLAYTEXT.Add("First Name", "First Name")
        DISPLAYTEXT.Add("Device ID", "Device ID")
        DISPLAYTEXT.Add("Voting Weight", "Voting Weight")
        DISPLAYTEXT.Add("Address 1", "Address 1")
        DISPLAYTEXT.Add("Address 2", "Address 2")
        DISPLAYTEXT.Add("City", "City")
        DISPLAYTEXT.Add("State/Province", "State/Province")
        DISPLAYTEXT.Add("Zip/Postal Code", "Zip/Postal Code")
        DISPLAYTEXT.Add("Country", "Country")
        DISPLAYTEXT.Add("Phone", "Phone")
        DISPLAYTEXT.Add("Mobile", "Mobile")
        DISPLAYTEXT.Add("Fax", "Fax")
        DISPLAYTEXT.Add("Company", "Company")
        DISPLAYTEXT.Add("Title", "Title")
        DISPLAYTEXT.Add("Email", "Email")
        DISPLAYTEXT.Add("Department", "Department")
        DISPLAYTEXT.Add("Student ID", "Student ID")
        DISPLAYTEXT.Add("Location", "Location")
        DISPLAYTEXT.Add("Device #", "Device #")
        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")
        DISPLAYTEXT.Add("Done", "Done")
        DISPLAYTEXT.Add("Add", "Add")

    End Sub

    ''' <summary>
    ''' Exports the current DISPLAYTEXT as a template file. Any Key/text pairs already in the file's
    ''' partlist are replaced entirely by the table's contents, while other content under an
    ''' existing root element is kept.
    ''' </summary>
    Public Sub CreateLanguageXML()

        Dim obj As Object
        Dim xmlDoc As XmlDocument
        Dim langXML As XmlElement
        Dim EnglishType As XmlElement

        Dim Items As ICollection
        Dim xmlWriter As XmlTextWriter = Nothing

        Dim frag As XmlDocumentFragment

        xmlDoc = New XmlDocument
        ' Blocks external resource fetching for the load below.
        xmlDoc.XmlResolver = Nothing

        ' Try to load the file and get the partlist node
        If File.Exists(APPDATA + "\TP-Language.xml") Then

            ' Not wrapped in Try, so a malformed or unreadable existing file throws to the caller
            ' and nothing is written.
            xmlDoc.Load(APPDATA + "\TP-Language.xml")
            langXML = CType(xmlDoc.DocumentElement.SelectSingleNode("partlist"), XmlElement)
            ' An existing file without a partlist gets a new empty one appended under its current
            ' root, so the export still has a place to go.
            If langXML Is Nothing Then
                langXML = xmlDoc.CreateElement("partlist")
                xmlDoc.DocumentElement.AppendChild(langXML)
            End If
        Else

            ' File didn't exist so create the top level elements
            xmlDoc = New XmlDocument
            ' A fresh document gets the root Language element with Type="English-US" and an empty
            ' partlist beneath it.
            xmlDoc.PreserveWhitespace = True
            EnglishType = xmlDoc.CreateElement("Language")
            EnglishType.SetAttribute("Type", "English-US")
            xmlDoc.AppendChild(EnglishType)
            langXML = xmlDoc.CreateElement("partlist")
            EnglishType.AppendChild(langXML)

        End If

        ' This will hold the new elements that are going to be in the partlist node
        ' Make the fragment
        frag = xmlDoc.CreateDocumentFragment

        ' Get all of our display strings' keys into a collection
        Items = DISPLAYTEXT.Keys

        ' We've got another little problem -- collections are not sorted, but we
        ' can convert the collection to an array, sort the array and then
        ' see what's in our collection in sorted order.
        ' Create an ArrayList, needs ToString though so must convert to strings
        Dim MyArray As New ArrayList()
        ' Hashtable key enumeration order is unspecified, so the keys are copied as strings into a
        ' list that can be sorted. This gives the written file a repeatable order.
        For Each obj In Items
            MyArray.Add(obj.ToString())
        Next
        ' Sort it
        MyArray.Sort()


        ' Loop through our hashed display strings and thier KEYS in alphabetical order
        ' We're going to use this key to populate our XML entries
        ' And create as many entries as we need
        Dim newXmlNode As XmlElement

        ' ArrayList.Sort compares the strings with String.CompareTo, which is culture-sensitive,
        ' so the exact order can depend on the current culture. For example, "Add" sorts before
        ' "Address 1", which sorts before "Back". Each key becomes one String element with a Key
        ' attribute and the table's value as inner text. This is the same shape InitLanguage
        ' reads, apart from the different file name.
        For Each key As String In MyArray

            ' Create an element for new langauge string
            newXmlNode = xmlDoc.CreateElement("String")

            ' Set the required attribute
            newXmlNode.SetAttribute("Key", key)

            ' Set the string text for our new XML node
            newXmlNode.InnerText = CStr(DISPLAYTEXT.Item(key))

            ' OK Add it to our new set of strings
            frag.AppendChild(newXmlNode)

        Next

        ' XmlElement.RemoveAll drops every existing child and any attributes of partlist. Old
        ' entries are therefore replaced, not merged, and keys in the file but missing from the
        ' table are lost.
        If langXML.HasChildNodes Then langXML.RemoveAll()
        ' Then Add the whole bunch of em to our partlist
        ' langXML is the node that holds the set of key/attribute pairs 
        langXML.AppendChild(frag)

        ' Creating the writer overwrites any existing file at this path. It fails if the DraleZa
        ' folder under application data does not exist, because nothing here creates that folder.
        ' Encoding.UTF8 writes a byte-order mark at the start of the file.
        xmlWriter = New XmlTextWriter(APPDATA + "\TP-Language.xml", System.Text.Encoding.UTF8)
        xmlWriter.Formatting = Formatting.Indented
        xmlWriter.IndentChar = " "c

        ' The writer's indented formatting shapes the output. However, a document created in the
        ' Else branch preserves whitespace, and any whitespace nodes it holds are written out as
        ' they are.
        xmlDoc.Save(xmlWriter)

        ' After a complete Save there is nothing left open, so WriteEndDocument has nothing to
        ' close. Flush then Close pushes the bytes to disk and releases the file so InitLanguage
        ' or another program can read it.
        xmlWriter.WriteEndDocument()
        xmlWriter.Flush()
        xmlWriter.Close()

        xmlDoc = Nothing
        frag = Nothing
        EnglishType = Nothing
        langXML = Nothing
        newXmlNode = Nothing
        Items = Nothing

        obj = Nothing
    End Sub

End Module
