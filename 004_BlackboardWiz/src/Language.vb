' Keeps a shared table of user-interface text keyed by short names, filled first with built-in
' English strings and then overridden by entries from a Language.xml file when one is found.
' InitLanguage checks the per-user application data folder first, then the all-users folder, and
' copies each child of the "blackbrdwiz" element into the table under its "Key" attribute.
' CreateLanguageXML goes the other way, writing the current table, sorted by key, into
' TP-Language.xml in the per-user folder. Looking up a key that was never added returns Nothing
' from the Hashtable.
Option Strict On
Option Explicit On

Imports Microsoft.Win32
Imports System.IO
Imports System.Xml
Module Language

    ''' <summary>
    ''' Untyped Hashtable, so readers must cast each value, as CreateLanguageXML does with
    ''' CType(DISPLAYTEXT(key), String).
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable

    ''' <summary>
    ''' Per-user folder; InitLanguage checks it first, and it is the only folder CreateLanguageXML
    ''' reads from or writes to.
    ''' </summary>
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' All-users folder, consulted only when no per-user Language.xml exists.
    ''' </summary>
    Private COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"

    'load the language file
    Public Sub InitLanguage()

        Dim lang_xml As New XmlDocument
        Dim root As XmlElement
        Dim node As XmlElement

        DISPLAYTEXT.Clear()
        ' English is loaded first so that any key the XML file omits keeps its English text; the
        ' file only overrides or adds the keys it lists.
        SetEnglish()

        If System.IO.File.Exists((APPDATA + "\Language.xml")) Then
            Try
                lang_xml.Load(APPDATA & "\Language.xml")

                ' If "blackbrdwiz" is absent, SelectSingleNode returns Nothing and the loop
                ' throws; a child that is not an element fails the cast to XmlElement. Both cases
                ' land in the Catch below.
                For Each node In lang_xml.DocumentElement.SelectSingleNode("blackbrdwiz").ChildNodes
                    ' Indexer assignment adds or replaces, unlike Add, so a key repeated in the
                    ' file takes its last value rather than throwing.
                    DISPLAYTEXT.Item(node.GetAttribute("Key")) = node.InnerText
                Next
                Exit Sub
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                ' A failure part-way through can leave some overrides already applied, so English
                ' is rebuilt from scratch; the all-users file is not tried after a per-user
                ' failure.
                SetEnglish()
            End Try
        ElseIf System.IO.File.Exists((COMMONAPPDATA + "\Language.xml")) Then
            Try
                lang_xml.Load(COMMONAPPDATA & "\Language.xml")

                For Each node In lang_xml.DocumentElement.SelectSingleNode("blackbrdwiz").ChildNodes
                    DISPLAYTEXT.Item(node.GetAttribute("Key")) = node.InnerText
                Next
            Catch ex As Exception
                Console.WriteLine(ex.ToString)

                SetEnglish()
            End Try

        Else
            ' With no file in either folder, the English table set above stays in use.
            Exit Sub
        End If
    End Sub

    'set the language file to English.

    Public Sub SetEnglish()
        ' Clearing is required because Hashtable.Add throws ArgumentException for a key already
        ' present, so a second call without it would fail on "Cancel".
        DISPLAYTEXT.Clear()
        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")

        DISPLAYTEXT.Add("SelectTask", "Select a Task to Perform")
        DISPLAYTEXT.Add("ExportGrade", "Export Grade Data")
        DISPLAYTEXT.Add("ImportList", "Import Participant List")
        DISPLAYTEXT.Add("Interface", "Interface")
        DISPLAYTEXT.Add("Login", "Log-In")
        DISPLAYTEXT.Add("Pwd", "Password:")
        DISPLAYTEXT.Add("User", "User Name:")
        DISPLAYTEXT.Add("Server", "Server Name (IP):")
        DISPLAYTEXT.Add("ClassSelect", "Blackboard Class Select")
        DISPLAYTEXT.Add("FieldCountry", "Country")
        DISPLAYTEXT.Add("FieldHome", "Home Phone")
        DISPLAYTEXT.Add("FieldWork", "Work Phone")
        DISPLAYTEXT.Add("FieldMobile", "Mobile Phone")
        DISPLAYTEXT.Add("FieldFax", "Work Fax")
        DISPLAYTEXT.Add("FieldCompany", "Company")
        DISPLAYTEXT.Add("FieldTitle", "Job Title")
        DISPLAYTEXT.Add("FieldWeb", "Website")
        DISPLAYTEXT.Add("FieldDept", "Department")
        DISPLAYTEXT.Add("SelectField", "Please select the field that contains the Response Device ID:")
        DISPLAYTEXT.Add("SelectCourseID", "Please enter the Course ID of the course you would like to import from:")
        DISPLAYTEXT.Add("MaxValCol", "Maximum Value for Column:")
        DISPLAYTEXT.Add("ColName", "Column Name:")
        DISPLAYTEXT.Add("Wizard", "Wizard")

        DISPLAYTEXT.Add("EntServer", "You must enter a server name.")
        DISPLAYTEXT.Add("EntUser", "You must enter a user name.")
        DISPLAYTEXT.Add("EntPwd", "You must enter a password.")
        DISPLAYTEXT.Add("EntCourseImp", "Please enter the Course ID of the course you would like to import from:")
        DISPLAYTEXT.Add("EntCourseExp", "Please enter the Course ID of the course you would like to export to:")
        DISPLAYTEXT.Add("MustEntCourse", "You must enter a Course ID.")
        DISPLAYTEXT.Add("MustEntCol", "You must enter a Column Name.")
        DISPLAYTEXT.Add("MustEntMaxVal", "You must enter an integer maximum value.")
        DISPLAYTEXT.Add("Import", "Import")
        DISPLAYTEXT.Add("Export", "Export")
        DISPLAYTEXT.Add("Success", "Completed Successfully")
        DISPLAYTEXT.Add("Failed", "Import Failed: Please check the information you have entered and try again.")
        DISPLAYTEXT.Add("MsgErrSave", "Error Writing Settings File; your settings may have not been saved.")
    End Sub

    'creates/updates the language file with all languages in the hashtable.
    'Not required if not developing or adding additional strings.
    Public Sub CreateLanguageXML()
        Dim myXmlTextWriter As XmlTextWriter = Nothing
        Dim LangTable As New XmlDocument
        Dim dataRoot As XmlElement
        Dim bbRoot As XmlElement
        Dim bbItem As XmlElement
        Dim documentFragment As XmlDocumentFragment

        'check if XML exists	
        If System.IO.File.Exists((APPDATA & "\TP-Language.xml")) = True Then
            LangTable.Load(APPDATA & "\TP-Language.xml")
            bbRoot = CType(LangTable.DocumentElement.SelectSingleNode("blackbrdwiz"), XmlElement)
            If bbRoot Is Nothing Then
                bbRoot = LangTable.CreateElement("blackbrdwiz")
                LangTable.DocumentElement.AppendChild(bbRoot)
            End If
        Else
            ' A new file gets the structure InitLanguage expects: root "Language" with Type
            ' "English-US", containing "blackbrdwiz".
            LangTable = New XmlDocument
            LangTable.PreserveWhitespace = True
            dataRoot = LangTable.CreateElement("Language")
            dataRoot.SetAttribute("Type", "English-US")
            LangTable.AppendChild(dataRoot)
            bbRoot = LangTable.CreateElement("blackbrdwiz")
            dataRoot.AppendChild(bbRoot)
        End If

        ' The fragment gathers all new String elements so they can be attached in one AppendChild
        ' after the old contents are removed.
        documentFragment = LangTable.CreateDocumentFragment()


        Dim keys As ICollection = DISPLAYTEXT.Keys
        Dim k As Object
        Dim key As String
        Dim SortedArray As ArrayList = New ArrayList

        For Each k In keys ' sort keys
            SortedArray.Add(k.ToString)
        Next

        ' Sorting gives a stable alphabetical order in the file, for example "Back", "Cancel",
        ' "ClassSelect", instead of the Hashtable's arbitrary order.
        SortedArray.Sort()

        For Each key In SortedArray
            bbItem = LangTable.CreateElement("String")
            bbItem.SetAttribute("Key", key)
            bbItem.InnerText = CType(DISPLAYTEXT(key), String)
            documentFragment.AppendChild(bbItem)
        Next

        If bbRoot.HasChildNodes Then
            ' RemoveAll clears both the child elements and any attributes on "blackbrdwiz".
            bbRoot.RemoveAll()
        End If

        bbRoot.AppendChild(documentFragment)

        ' The writer creates or overwrites the file; Indented formatting with a space IndentChar
        ' puts each String element on its own indented line.
        myXmlTextWriter = New XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        myXmlTextWriter.Formatting = Formatting.Indented
        myXmlTextWriter.IndentChar = CType(" ", Char)

        LangTable.Save(myXmlTextWriter)
        myXmlTextWriter.WriteEndDocument()

        'close your XmlTextWriter.
        myXmlTextWriter.Flush()
        myXmlTextWriter.Close()

        LangTable = Nothing

        documentFragment = Nothing
        dataRoot = Nothing
        bbRoot = Nothing
        bbItem = Nothing
        keys = Nothing
        k = Nothing

    End Sub



End Module
