Imports System.IO
Imports System.Xml
Module Language
    ''' <summary>
    ''' Maps text keys to display strings; SetEnglish fills it with defaults, and InitLanguage lays
    ''' entries from a Language.xml file over them.
    ''' </summary>
    Public DISPLAYTEXT As Hashtable = New Hashtable
    ''' <summary>
    ''' Per-user folder. InitLanguage checks it before the all-users folder below, and
    ''' CreateLanguageXML writes only here.
    ''' </summary>
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\DraleZa"
    Private COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\AlvaTra\DraleZa"

    ''' <summary>
    ''' Loads the English defaults first, then the per-user Language.xml, and reads the common one
    ''' only when the per-user file is absent. Each String element under the root's activate element
    ''' replaces or adds the entry named by its Key attribute, so keys missing from the file keep
    ''' their English text. Any load or parse error resets everything to English, and an error in
    ''' the per-user file also stops the common file from being read.
    ''' </summary>
    Public Sub InitLanguage()
        Dim mdDoc As XmlDocument = New XmlDocument
        DISPLAYTEXT.Clear()
        SetEnglish()

        ' Check the application data folder for the Language file
        If File.Exists(APPDATA & "\Language.xml") Then
            Try
                Dim xmlElem As XmlElement
                mdDoc.Load(APPDATA & "\Language.xml")
                ' A missing activate element yields Nothing and throws. A non-element child such
                ' as a comment fails the cast to XmlElement. Both cases land in the Catch.
                For Each xmlElem In mdDoc.DocumentElement.SelectSingleNode("activate").ChildNodes
                    DISPLAYTEXT.Item(xmlElem.GetAttribute("Key")) = xmlElem.InnerText
                Next
                ' Returning here gives the per-user file precedence over the common one.
                Return
            Catch ex As Exception ' any error, use default English text
                Console.WriteLine(ex.ToString)
                ' Entries already copied from the file before the error are discarded, because
                ' SetEnglish clears the table first.
                SetEnglish()
                Return
            End Try
        End If

        ' Check the common application data folder for the Language file
        If File.Exists(COMMONAPPDATA & "\Language.xml") Then
            Try
                Dim xmlElem As XmlElement
                ' Same loading as for the per-user file; no Return is needed because nothing
                ' follows.
                mdDoc.Load(COMMONAPPDATA & "\Language.xml")
                For Each xmlElem In mdDoc.DocumentElement.SelectSingleNode("activate").ChildNodes
                    DISPLAYTEXT.Item(xmlElem.GetAttribute("Key")) = xmlElem.InnerText
                Next
            Catch ex As Exception ' any error, use default English text
                Console.WriteLine(ex.ToString)
                SetEnglish()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the table from scratch with the built-in English text. The Clear is required
    ''' because Hashtable.Add throws on a key that is already present, and for the same reason every
    ''' key below must be unique.
    ''' </summary>
    Public Sub SetEnglish()
        DISPLAYTEXT.Clear()

        ' Keys prefixed Activate- hold the activation screens' labels, options, messages and
        ' validation errors.
        DISPLAYTEXT.Add("Activate-MultipleStorageFnd", _
                        "More than one storage device has been detected.  Please select the device you wish to save the license information to and be sure to keep the device plugged in throughout the activation process.")
        DISPLAYTEXT.Add("Activate-ByPhone", _
                        "Activate License by Phone")
        DISPLAYTEXT.Add("Activate-ByWeb", _
                        "Activate License over the Web")
        DISPLAYTEXT.Add("Activate-ChooseActMethod", _
                        "Please choose an activation method")
        DISPLAYTEXT.Add("Activate-WhatisEvalMode", _
                        "(What is evaluation mode?)")
        DISPLAYTEXT.Add("Activate-PurchasedLic", _
                        "I have purchased a license of DraleZa")
        DISPLAYTEXT.Add("Activate-AuthorContent", _
                        "I only want to author content or generate reports from this computer")
        DISPLAYTEXT.Add("Activate-Evaluate", _
                        "I want to evaluate DraleZa")
        DISPLAYTEXT.Add("Activate-ChooseOpt", _
                        "Please choose an option")
        DISPLAYTEXT.Add("Activate-AllFieldsReq", _
                        "(All fields are required)")
        DISPLAYTEXT.Add("Activate-Country", _
                        "Country:")
        DISPLAYTEXT.Add("Activate-LicCode", _
                        "License Code:")
        DISPLAYTEXT.Add("Activate-Postal", _
                        "Zip/Postal Code:")
        DISPLAYTEXT.Add("Activate-Organization", _
                        "Organization:")
        DISPLAYTEXT.Add("Activate-Email", _
                        "Email:")
        DISPLAYTEXT.Add("Activate-Phone", _
                        "Phone:")
        DISPLAYTEXT.Add("Activate-Name", _
                        "Name:")
        DISPLAYTEXT.Add("Activate-WhatisDongle", _
                        "(What is a dongle?)")
        DISPLAYTEXT.Add("Activate-HaveLicCode", _
                        "I have a 16 character license code")
        DISPLAYTEXT.Add("Activate-HaveDongle", _
                        "I have a dongle")
        DISPLAYTEXT.Add("Activate-FilloutInfo", _
                        "Please fill out the following information")
        DISPLAYTEXT.Add("Activate-Privacy", _
                        "(Privacy Information)")
        ' The doubled quotes inside the literal put quote characters around Finish in the
        ' displayed text.
        DISPLAYTEXT.Add("Activate-ClickFinish", _
                        "Click ""Finish"" to activate DraleZa")
        DISPLAYTEXT.Add("Activate-Welcome", _
                        "Welcome to the future of group interactivity. Thank you for taking the time to activate DraleZa.")
        DISPLAYTEXT.Add("Activate-EntActCode", _
                        "Once you enter the Activation Code click ""Finish"" to activate DraleZa")
        DISPLAYTEXT.Add("Activate-ActCode", _
                        "Activation Code")
        DISPLAYTEXT.Add("Activate-KeyCode", _
                        "Key Code:")
        DISPLAYTEXT.Add("Activate-CallToActivate", _
                        "To activate DraleZa by telephone, call 555.010.0142.  You will be required to have the License Code and Key Code below.")
        DISPLAYTEXT.Add("Activate", _
                        "Activate License")
        DISPLAYTEXT.Add("Activate-Receiver", _
                        "Receiver")
        DISPLAYTEXT.Add("Activate-HardwareDongle", _
                        "Hardware Dongle")
        DISPLAYTEXT.Add("Activate-MsgActFailed", _
                        "Activation failed.  The license code could not be verified or your DraleZa software has reached the maximum number of activations permitted.")
        DISPLAYTEXT.Add("Activate-MsgInvalidActCode", _
                        "The Activation Code you entered is invalid.")
        DISPLAYTEXT.Add("Activate-MsgThankYou", _
                        "Thank you for activating DraleZa.")
        DISPLAYTEXT.Add("Activate-MsgServerConnectFailed", _
                        "Unable to contact the DraleZa Activation Server.  Please try again later or activate by phone.")
        ' The character count in this message and in Activate-HaveLicCode is plain text and is not
        ' read from any setting.
        DISPLAYTEXT.Add("Activate-ErrLicCodeLength", _
                        "License code must consist of 16 characters")
        DISPLAYTEXT.Add("Activate-ErrLicCodeInvalid", _
                        "License code is not valid")
        DISPLAYTEXT.Add("Activate-ErrNameBlank", _
                        "Name field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrPhoneBlank", _
                        "Phone field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrEmailBlank", _
                        "Email field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrEmailInvalid", _
                        "Email field does not appear to be valid")
        DISPLAYTEXT.Add("Activate-ErrOrgBlank", _
                        "Organization field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrZipBlank", _
                        "Zip/Postal Code field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrCountryBlank", _
                        "Country field must not be blank")
        DISPLAYTEXT.Add("Activate-MsgPleaseCorrect", _
                        "Please correct the following:")
        DISPLAYTEXT.Add("Activate-Computer", _
                        "Computer")
        DISPLAYTEXT.Add("Activate-Settings", _
                        "Settings")
        DISPLAYTEXT.Add("Activate-UseProxy", _
                        "I connect to the internet through a proxy server")

        ' The Dongle- and Evaluate- keys hold the text that answers the two (What is ...?) prompts
        ' above.
        DISPLAYTEXT.Add("Dongle-Define", _
                        "A dongle is a hardware key that contains your DraleZa license code information.  The dongle can either be a USB key (top left) or a Parallel key (bottom left).")
        DISPLAYTEXT.Add("Dongle-Whatis", _
                        "What is a dongle?")

        DISPLAYTEXT.Add("Evaluate-Whatis", _
                        "What is evaluation mode?")
        ' The device limit of 5 in this text matches the default of m_iCapacity in BravaZo, but
        ' the two are separate values.
        DISPLAYTEXT.Add("Evaluate-Define", _
                        "Evaluation mode allows a user to experience all of DraleZa's features with limited polling of 5 or less Response Devices.  If a user does not currently have Response Devices, DraleZa can accept data by using ""Simulated"" or ""Keyboard Keys"".")
        DISPLAYTEXT.Add("Evaluate", _
                        "Evaluation Mode")

        ' The Privacy- keys hold the text behind the Privacy Information prompt.
        DISPLAYTEXT.Add("Privacy-SharingUsage", _
                        "Sharing and Usage")
        DISPLAYTEXT.Add("Privacy-PrivacyStatement", _
                        "We will never share, sell, or rent individual personal information with anyone without your advance permission or unless ordered by a court of law.  Information submitted to us is only available to employees and contracted service providers managing this information for purposes of contacting you or sending you emails based on your request for information and purposes of providing services relating to our communications with you.")
        DISPLAYTEXT.Add("Privacy-StopEmail", _
                        "How can you stop receiving email from us?")
        DISPLAYTEXT.Add("Privacy-EmailStatement", _
                        "Each email sent contains an easy, automated way for you to stop receiving email from us, or to change your expressed interests.  If you wish to do this, simply follow the instructions at the end of any email.")
        DISPLAYTEXT.Add("Privacy", _
                        "Privacy Information")

        ' The Proxy- keys hold labels and test results for the proxy server settings.
        DISPLAYTEXT.Add("Proxy-Test", _
                        "Test")
        DISPLAYTEXT.Add("Proxy-Auth", _
                        "Authentication")
        DISPLAYTEXT.Add("Proxy-Domain", _
                        "Domain")
        DISPLAYTEXT.Add("Proxy-Pwd", _
                        "Password")
        DISPLAYTEXT.Add("Proxy-User", _
                        "Username")
        DISPLAYTEXT.Add("Proxy-Manual", _
                        "Manually configure proxy settings")
        DISPLAYTEXT.Add("Proxy-Auto", _
                        "Automatically detect proxy settings")
        DISPLAYTEXT.Add("Proxy-ProxySettings", _
                        "Proxy Server Settings")
        DISPLAYTEXT.Add("Proxy-ReqAuth", _
                        "My proxy requires authentication")
        DISPLAYTEXT.Add("Proxy-Port", _
                        "Port:")
        DISPLAYTEXT.Add("Proxy-Address", _
                        "Address:")
        DISPLAYTEXT.Add("Proxy-MsgTestSuccess", _
                        "Test Completed Successfully.")
        DISPLAYTEXT.Add("Proxy-MsgTestFailed", _
                        "Test Failed. Please check your proxy and internet settings and try again")

        ' Common key words
        DISPLAYTEXT.Add("Cancel", _
                        "Cancel")
        DISPLAYTEXT.Add("Back", _
                        "Back")
        DISPLAYTEXT.Add("Next", _
                        "Next")
        DISPLAYTEXT.Add("Finish", _
                        "Finish")
        DISPLAYTEXT.Add("NA", _
                        "NA")
        DISPLAYTEXT.Add("Done", _
                        "Done")
    End Sub

    ''' <summary>
    ''' Exports the current table to TP-Language.xml in the per-user folder. That name differs from
    ''' the Language.xml that InitLanguage reads, so the file must be renamed before it takes
    ''' effect. If the file exists, its other content is kept and only its activate section is
    ''' rebuilt; otherwise a new document is created with a Language root marked English-US. Keys
    ''' are sorted before writing, so the order no longer depends on the hashtable.
    ''' </summary>
    Sub CreateLanguageXML()
        Dim key As Object
        Dim Keystr As ICollection
        Dim xw As XmlTextWriter = Nothing
        Dim mdDoc As XmlDocument = New XmlDocument
        Dim docFragment As XmlDocumentFragment
        Dim xmlActivate As XmlElement
        Dim xmlNode As XmlElement
        Dim xmlElem As XmlElement
        Dim keyText As String

        ' The existing file must have a root element; an activate element is added under it when
        ' absent.
        If File.Exists(APPDATA + "\TP-Language.xml") Then
            mdDoc.Load(APPDATA + "\TP-Language.xml")
            xmlActivate = CType(mdDoc.DocumentElement.SelectSingleNode("activate"), XmlElement)
            If xmlActivate Is Nothing Then
                xmlActivate = mdDoc.CreateElement("activate")
                mdDoc.DocumentElement.AppendChild(xmlActivate)
            End If
        Else
            mdDoc = New XmlDocument
            mdDoc.PreserveWhitespace = True
            xmlNode = mdDoc.CreateElement("Language")
            xmlNode.SetAttribute("Type", "English-US")
            mdDoc.AppendChild(xmlNode)
            xmlActivate = mdDoc.CreateElement("activate")
            xmlNode.AppendChild(xmlActivate)
        End If

        ' Entries are collected in a fragment first, so the activate element can be emptied and
        ' then refilled with one append.
        docFragment = mdDoc.CreateDocumentFragment()
        Keystr = DISPLAYTEXT.Keys
        Dim UnsortedArray As ArrayList = New ArrayList
        For Each key In Keystr
            UnsortedArray.Add(key.ToString)
        Next key
        ' ArrayList.Sort uses the default comparer, a culture-aware string comparison, so the
        ' order can differ from an ordinal one.
        UnsortedArray.Sort()
        For Each keyText In UnsortedArray
            xmlElem = mdDoc.CreateElement("String")
            xmlElem.SetAttribute("Key", keyText)
            ' Each entry becomes a String element with a Key attribute and inner text, the same
            ' shape InitLanguage reads back.
            xmlElem.InnerText = DISPLAYTEXT(keyText)
            docFragment.AppendChild(xmlElem)
        Next
        If xmlActivate.HasChildNodes Then
            ' RemoveAll clears the old entries and also any attributes on the activate element
            ' itself.
            xmlActivate.RemoveAll()
        End If
        xmlActivate.AppendChild(docFragment)
        ' The writer saves as UTF-8 with space indentation. The per-user folder must already
        ' exist, and no exception from here on is caught.
        xw = New XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)
        xw.Formatting = Formatting.Indented
        xw.IndentChar = ChrW(32)
        mdDoc.Save(xw)
        xw.WriteEndDocument()
        xw.Flush()
        xw.Close()
        mdDoc = Nothing
        docFragment = Nothing
        xmlNode = Nothing
        xmlActivate = Nothing
        xmlElem = Nothing
        Keystr = Nothing
        key = Nothing
    End Sub
End Module
