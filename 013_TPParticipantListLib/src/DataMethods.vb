' Shared helpers for a participant list. They translate displayed column headers back to fixed
' keys, export a DataGridView of participants to an XML file, pass spreadsheet or text file
' content to an import dialog, and shrink button fonts for some interface languages. ConvertToXml
' uses getKeyFromValue and the display text in Language.DISPLAYTEXT to turn localized headers into
' language-independent keys and tags. Two module-level values are shared with the rest of the
' application. m_aCheckedGroups decides the checked flag of group headers on export, and
' m_iLangSelection caches the language that FormatFormButtons detects.
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Globalization.CultureInfo
Imports System.ComponentModel
Imports System.Collections
Imports Microsoft.Office.Interop
''' <summary>
''' Members of a Module are shared and can be called from anywhere in the project without qualifying
''' them by the module name.
''' </summary>
Module DataMethods
    ' Main module for application, include any functions you
    ' want available the the entire application here.
    Public m_aCheckedGroups As New ArrayList
    Public DEL1 As String = "|smicln|" 'semicolon delimiter
    Public DEL2 As String = "|cma|" 'comma delimiter
    Public DEL3 As String = "|slsh|" 'slash delimiter
    ''' <summary>
    ''' A value of 0 means no language has been detected yet. FormatFormButtons sets it to a code
    ''' from 2 to 7 and reads the language file only while it is still 0.
    ''' </summary>
    Public m_iLangSelection As Integer = 0

    ''' <summary>
    ''' Reverses the display text lookup. It compares the value with the text stored under each
    ''' known key and returns that key, so a header equal to DISPLAYTEXT("City") yields "City".
    ''' Select Case takes the first match, so if two keys share one display text, the earlier case
    ''' wins.
    ''' </summary>
    Public Function getKeyFromValue(ByVal Value As String) As String
        Select Case Value
            Case Language.DISPLAYTEXT.Item("Last Name").ToString()
                Return "Last Name"
            Case Language.DISPLAYTEXT.Item("First Name").ToString()
                Return "First Name"
            Case Language.DISPLAYTEXT.Item("Device ID").ToString()
                Return "Device ID"
            Case Language.DISPLAYTEXT.Item("Voting Weight").ToString()
                Return "Voting Weight"
            Case Language.DISPLAYTEXT.Item("Address 1").ToString()
                Return "Address 1"
            Case Language.DISPLAYTEXT.Item("Address 2").ToString()
                Return "Address 2"
            Case Language.DISPLAYTEXT.Item("City").ToString()
                Return "City"
            Case Language.DISPLAYTEXT.Item("State/Province").ToString()
                Return "State/Province"
            Case Language.DISPLAYTEXT.Item("Zip/Postal Code").ToString()
                Return "Zip/Postal Code"
            Case Language.DISPLAYTEXT.Item("Country").ToString()
                Return "Country"
            Case Language.DISPLAYTEXT.Item("Phone").ToString()
                Return "Phone"
            Case Language.DISPLAYTEXT.Item("Mobile").ToString()
                Return "Mobile"
            Case Language.DISPLAYTEXT.Item("Fax").ToString()
                Return "Fax"
            Case Language.DISPLAYTEXT.Item("Company").ToString()
                Return "Company"
            Case Language.DISPLAYTEXT.Item("Title").ToString()
                Return "Title"
            Case Language.DISPLAYTEXT.Item("Email").ToString()
                Return "Email"
            Case Language.DISPLAYTEXT.Item("Department").ToString()
                Return "Department"
            Case Language.DISPLAYTEXT.Item("Student ID").ToString()
                Return "Student ID"
            Case Language.DISPLAYTEXT.Item("Location").ToString()
                Return "Location"
            Case Language.DISPLAYTEXT.Item("Device #").ToString()
                Return "Device #"
            ' Text that matches no known key, such as a custom or group header, is returned
            ' unchanged.
            Case Else
                Return Value
        End Select
    End Function

    ''' <summary>
    ''' Expects column 0 to hold the location and column 1 the unit id, and treats columns from 2
    ''' onward as participant data. It returns False after showing the exception text if anything in
    ''' building or saving fails. With an empty grid, the scan loop never runs, j ends at -1,
    ''' iMaxRow becomes -1, and the file holds only headers with a participants count of "0".
    ''' </summary>
    Public Function ConvertToXml(ByRef PLGridView As DataGridView, ByVal outfile As String) As Boolean
        Dim iMaxRow As Integer
        Dim sValue As String = ""
        Dim sIsCustomNode As Boolean = False
        Dim sCustTag As String = ""
        Dim bSuccess As Boolean = True
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim xmlFrag As XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
        Dim xmlElem As XmlElement
        Dim xmlChild As XmlElement
        Dim xmlCust As XmlElement
        Dim xmlWriter As XmlTextWriter
        Dim bIncludeNode As Boolean
        Dim iDeviceCol As Integer
        Dim j As Integer
        Dim k As Integer

        Try
            sValue = ""
            ' The scan runs from the bottom row up and stops at the first row that has a value in
            ' column 2 or later, so that row becomes the last participant exported.
            For j = PLGridView.Rows.Count - 1 To 0 Step -1
                For k = 2 To PLGridView.Columns.Count - 1
                    If Not PLGridView.Item(k, j).Value Is Nothing AndAlso CStr(PLGridView.Item(k, j).Value) <> "" Then
                        ' A cell in row has valid data. Set count of rows to here.
                        iMaxRow = j
                        Exit For
                    End If
                Next
                ' Example: with 5 rows where only rows 0 to 2 have data past column 1, rows 4 and
                ' 3 find nothing and row 2 sets iMaxRow to 2, so rows 0 to 2 are exported. If only
                ' row 0 has data, iMaxRow stays 0 and the loop runs out, which leads to the branch
                ' below.
                If iMaxRow > 0 Then Exit For
            Next
            ' When the scan found no row with a value past row 0, every row in the grid is exported.
            If j < 0 Then iMaxRow = PLGridView.Rows.Count - 1

            'Create headeritems root element
            xmlElem = xmlDoc.CreateElement("participantlist")
            xmlDoc.AppendChild(xmlElem)
            xmlElem = xmlDoc.CreateElement("headeritems")
            ' The header count is every column in the grid, including location, unit id and Device
            ' ID, and matches the number of item children written below.
            xmlElem.SetAttribute("count", PLGridView.Columns.Count.ToString)
            iDeviceCol = -1
            For icol As Integer = 0 To PLGridView.Columns.Count - 1
                xmlChild = xmlDoc.CreateElement("item") ' item
                xmlChild.InnerText = PLGridView.Columns(icol).HeaderText
                ' Group (checkbox) items keep the raw header text, while field items get the
                ' language-independent key through getKeyFromValue. A reader can therefore map
                ' fields regardless of the display language.
                If PLGridView.Columns(icol).CellType Is GetType(DataGridViewCheckBoxCell) Then
                    xmlChild.SetAttribute("type", "group") ' type
                    xmlChild.SetAttribute("checked", DataMethods.m_aCheckedGroups.Contains(xmlChild.InnerText).ToString())
                Else
                    xmlChild.InnerText = getKeyFromValue(PLGridView.Columns(icol).HeaderText)
                    xmlChild.SetAttribute("type", "field") 'type
                End If
                xmlElem.AppendChild(xmlChild)
                ' The Device ID column is remembered so its value can be written as the
                ' participant's id attribute and skipped among the child elements.
                If PLGridView.Columns(icol).HeaderText = Language.DISPLAYTEXT.Item("Device ID") Then
                    iDeviceCol = icol
                End If
            Next
            'Add headeritems to document
            xmlFrag.AppendChild(xmlElem)

            'Create participant child nodes by row
            xmlElem = xmlDoc.CreateElement("participants")
            xmlElem.SetAttribute("count", "0")

            For j = 0 To iMaxRow
                xmlChild = xmlDoc.CreateElement("participant")
                'Does the row contain a location?
                If Not PLGridView.Item(0, j).Value Is Nothing Then
                    ' The localized "Auto" display text is stored as the literal "Auto", so the
                    ' file does not depend on the interface language.
                    If PLGridView.Item(0, j).Value.ToString = Language.DISPLAYTEXT.Item("plwiz-Auto") Then
                        xmlChild.SetAttribute("location", "Auto")
                    Else
                        xmlChild.SetAttribute("location", PLGridView.Item(0, j).Value.ToString)
                    End If
                Else
                    ' This participant does not have a location
                    xmlChild.SetAttribute("location", "")
                End If

                'Does the row contain a unit id?
                If Not PLGridView.Item(1, j).Value Is Nothing Then
                    ' A numeric unit id is written as entered. Only non-numeric text is compared
                    ' with the localized Auto text.
                    If Not IsNumeric(PLGridView.Item(1, j).Value.ToString) Then
                        If PLGridView.Item(1, j).Value.ToString = Language.DISPLAYTEXT.Item("plwiz-Auto") Then
                            xmlChild.SetAttribute("unitid", "Auto")
                        Else
                            xmlChild.SetAttribute("unitid", PLGridView.Item(1, j).Value.ToString)
                        End If
                    Else
                        xmlChild.SetAttribute("unitid", PLGridView.Item(1, j).Value.ToString)
                    End If
                Else
                    ' This participant does not have a unit id
                    xmlChild.SetAttribute("unitid", "")
                End If

                ' When the grid has no Device ID column, iDeviceCol stays -1 and no id attribute
                ' is written.
                If iDeviceCol > -1 Then
                    If Not PLGridView.Item(iDeviceCol, j).Value Is Nothing Then
                        xmlChild.SetAttribute("id", PLGridView.Item(iDeviceCol, j).Value.ToString) ' and "id" not "unitid" attribute
                    End If
                End If

                'Create other element children
                For icol As Integer = 2 To PLGridView.Columns.Count - 1
                    ' Columns 0 and 1 are already written as attributes, and the Device ID column
                    ' is excluded here, so each value appears only once in the output.
                    If Not PLGridView.Item(icol, j) Is Nothing And Not iDeviceCol = icol Then
                        'sKey corresponds to Columns(icol).HeaderText displayed in DataGridView
                        Dim sKey As String = PLGridView.Columns(icol).HeaderText

                        If PLGridView.Item(icol, j).Value Is Nothing Then
                            sValue = ""
                        Else
                            sValue = PLGridView.Item(icol, j).Value.ToString
                        End If

                        ' Known headers map to fixed element names. Student ID becomes an "id"
                        ' element, which is separate from the id attribute that carries the Device
                        ' ID. Any other header is marked as custom.
                        Select Case sKey
                            Case Language.DISPLAYTEXT.Item("First Name").ToString
                                sCustTag = "firstname"
                            Case Language.DISPLAYTEXT.Item("Last Name").ToString
                                sCustTag = "lastname"
                            Case Language.DISPLAYTEXT.Item("Voting Weight").ToString
                                sCustTag = "weight"
                            Case Language.DISPLAYTEXT.Item("Address 1").ToString
                                sCustTag = "address1"
                            Case Language.DISPLAYTEXT.Item("Address 2").ToString
                                sCustTag = "address2"
                            Case Language.DISPLAYTEXT.Item("City").ToString
                                sCustTag = "city"
                            Case Language.DISPLAYTEXT.Item("State/Province").ToString
                                sCustTag = "stateprovince"
                            Case Language.DISPLAYTEXT.Item("Zip/Postal Code").ToString
                                sCustTag = "zippostalcode"
                            Case Language.DISPLAYTEXT.Item("Country").ToString
                                sCustTag = "country"
                            Case Language.DISPLAYTEXT.Item("Phone").ToString
                                sCustTag = "phone"
                            Case Language.DISPLAYTEXT.Item("Mobile").ToString
                                sCustTag = "mobile"
                            Case Language.DISPLAYTEXT.Item("Fax").ToString
                                sCustTag = "fax"
                            Case Language.DISPLAYTEXT.Item("Company").ToString
                                sCustTag = "company"
                            Case Language.DISPLAYTEXT.Item("Title").ToString
                                sCustTag = "title"
                            Case Language.DISPLAYTEXT.Item("Email").ToString
                                sCustTag = "email"
                            Case Language.DISPLAYTEXT.Item("Department").ToString
                                sCustTag = "department"
                            Case Language.DISPLAYTEXT.Item("Student ID").ToString
                                sCustTag = "id"
                            Case Else
                                sIsCustomNode = True
                        End Select

                        'Make elements for data
                        bIncludeNode = True
                        If Not sIsCustomNode Then
                            xmlCust = xmlDoc.CreateElement(sCustTag)
                        Else
                            ' The flag is reset straight away so a custom column does not mark the
                            ' next column as custom too.
                            sIsCustomNode = False
                            'Determine if an element is a checkbox or textbox
                            If PLGridView.Columns(icol).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                xmlCust = xmlDoc.CreateElement("group")

                                'Set group membership if value is not nothing, empty
                                'or not convertible to boolean
                                If sValue Is Nothing Or sValue = "" Then
                                    sValue = "False"
                                End If

                                Try
                                    bIncludeNode = CBool(sValue)
                                Catch
                                    bIncludeNode = False
                                End Try

                            Else
                                xmlCust = xmlDoc.CreateElement("custom")
                            End If
                            ' Custom and group elements keep the displayed header text as their
                            ' name, because no fixed key exists for them.
                            xmlCust.SetAttribute("name", sKey)
                        End If

                        xmlCust.InnerText = sValue
                        If bIncludeNode Then
                            xmlChild.AppendChild(xmlCust)
                        End If
                    End If
                Next
                xmlElem.AppendChild(xmlChild)
                ' The count attribute is read back and raised by one per appended participant, so
                ' after three rows it reads "3".
                xmlElem.SetAttribute("count", Val(CDbl(xmlElem.GetAttribute("count")) + 1))
            Next
            ' The fragment holds headeritems and then participants, so appending it under the root
            ' keeps that order in the saved document.
            xmlFrag.AppendChild(xmlElem)
            xmlDoc.DocumentElement.AppendChild(xmlFrag)

            ' Any existing file is deleted first so the writer starts from an empty file.
            If File.Exists(outfile) Then
                File.Delete(outfile)
            End If

            ' Passing Nothing as the encoding lets XmlTextWriter use its default encoding.
            ' Formatting.None writes the document without indentation or line breaks.
            xmlWriter = New XmlTextWriter(outfile, Nothing)
            xmlWriter.Formatting = Formatting.None
            xmlDoc.Save(xmlWriter)
            xmlWriter.WriteEndDocument()
            xmlWriter.Close()
            xmlWriter = Nothing

        Catch ex As Exception
            MsgBox(ex.ToString)
            bSuccess = False
        End Try

        xmlDoc = Nothing
        xmlFrag = Nothing
        xmlElem = Nothing
        xmlChild = Nothing
        xmlCust = Nothing
        Return bSuccess

    End Function

    ''' <summary>
    ''' Lets the user pick a file and hands its full text, plus the file path, to frmTxtImport,
    ''' which handles the rest of the import. The grid argument is not used here. Any exception ends
    ''' the import quietly, and the Finally block still releases the reader and references.
    ''' </summary>
    Public Sub Text2TPP(ByRef PLGridView As DataGridView)
        Dim tempForm As frmTxtImport
        Dim txtReader As StreamReader
        Dim openText As OpenFileDialog = New OpenFileDialog
        Dim xlSheet As Excel.Application
        Dim sFilename As String
        Dim sFileContent As String = ""

        Try
            openText.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            openText.Filter = Language.DISPLAYTEXT.Item("DataMeth-ImportDlgFilter") & " (*.xls,*.txt,*.csv)|*.xls;*.txt;*.csv|" & _
                              Language.DISPLAYTEXT.Item("DataMeth-ImpDlgFilterXLS") & " (*.xls)|*.xls|" & _
                              Language.DISPLAYTEXT.Item("DataMeth-ImpDlgFilterDel") & " (*.txt)|*.txt|" & _
                              Language.DISPLAYTEXT.Item("DataMeth-ImpDlgFilterCSV") & " (*.csv)|*.csv|" & _
                              Language.DISPLAYTEXT.Item("DataMeth-ImpDlgFilterAll") & " (*.*)|*.*"
            openText.FilterIndex = 0
            openText.RestoreDirectory = True
            openText.CheckFileExists = True

            If openText.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The check compares the last four characters exactly, so ".XLS" or ".xlsx" files
                ' take the text file branch.
                If openText.FileName.Substring(openText.FileName.Length - 4) = ".xls" Then
                    'Get content from sheet
                    sFilename = openText.FileName
                    xlSheet = New Excel.ApplicationClass
                    ' Excel is started through COM automation and the chosen workbook is opened in
                    ' it.
                    xlSheet.Workbooks._Open(openText.FileName)
                    If xlSheet.ActiveWorkbook.Sheets.Count > 0 Then
                        ' The used range of the first sheet is copied to the clipboard and read
                        ' back as a string. Excel places that text with tab-separated cells and
                        ' one line per row.
                        xlSheet.ActiveWorkbook.Sheets.Item(1).usedrange.copy()
                        Dim dtoData As DataObject = Clipboard.GetDataObject()
                        sFileContent = dtoData.GetData("System.String", True)
                        'After we use the data object, empty the clipboard
                        Clipboard.SetDataObject("")
                        xlSheet.CutCopyMode = False

                    End If
                    xlSheet.Quit()
                Else
                    'Get content from text file
                    sFilename = openText.FileName
                    ' OpenFile gives a read-only stream of the selected file. The reader takes the
                    ' whole content in one string.
                    txtReader = New System.IO.StreamReader(openText.OpenFile())
                    If Not txtReader Is Nothing Then
                        sFileContent = txtReader.ReadToEnd
                    End If
                End If
                'Create a new import form
                tempForm = New frmTxtImport(sFileContent, sFilename)
                tempForm.ShowDialog()
                tempForm.Dispose()
                tempForm = Nothing
            End If
        Catch oex As Exception

        Finally
            ' Only the text branch creates a reader, so after an Excel import txtReader is still
            ' Nothing and nothing is closed.
            If Not txtReader Is Nothing Then txtReader.Close()
            txtReader = Nothing
            xlSheet = Nothing
            openText = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the language file from the per-user application data folder first and the common
    ''' application data folder second. It returns without changing anything when neither file
    ''' exists, even if a language was already cached. For Dutch, French and Portuguese, which are
    ''' codes 2, 3 and 6, it sets buttons to 7-point Tahoma.
    ''' </summary>
    Public Sub FormatFormButtons(ByRef tempForm As System.Windows.Forms.Form)
        Dim sFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\language.xml"
        Dim sCommonPath As String
        sCommonPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa\language.xml"

        If System.IO.File.Exists(sFilePath) Then
            Dim languageXml As XmlDocument = New XmlDocument()
            ' The file is parsed only while no language is cached. A Type value not listed below
            ' leaves the code at 0, so the file is read again on the next call.
            If m_iLangSelection = 0 Then
                ' Setting XmlResolver to Nothing stops the document from loading external
                ' resources it references while parsing.
                languageXml.XmlResolver = Nothing
                languageXml.Load(sFilePath)
                Dim root As XmlNode = languageXml.DocumentElement
                Select Case root.Attributes("Type").Value
                    Case "Dutch-NL"
                        m_iLangSelection = 2
                    Case "French-EU"
                        m_iLangSelection = 3
                    Case "Japanese-JP"
                        m_iLangSelection = 4
                    Case "Korean-KR"
                        m_iLangSelection = 5
                    Case "Portuguese-BR"
                        m_iLangSelection = 6
                    Case "Spanish-LA"
                        m_iLangSelection = 7
                End Select
            End If
        ElseIf System.IO.File.Exists(sCommonPath) Then
            Dim languageXml As XmlDocument = New XmlDocument()
            If m_iLangSelection = 0 Then
                languageXml.XmlResolver = Nothing
                languageXml.Load(sCommonPath)
                Dim root As XmlNode = languageXml.DocumentElement
                Select Case root.Attributes("Type").Value
                    Case "Dutch-NL"
                        m_iLangSelection = 2
                    Case "French-EU"
                        m_iLangSelection = 3
                    Case "Japanese-JP"
                        m_iLangSelection = 4
                    Case "Korean-KR"
                        m_iLangSelection = 5
                    Case "Portuguese-BR"
                        m_iLangSelection = 6
                    Case "Spanish-LA"
                        m_iLangSelection = 7
                End Select
            End If
        Else
            Exit Sub
        End If
        If m_iLangSelection = 2 Or m_iLangSelection = 3 Or m_iLangSelection = 6 Then
            ' Only buttons placed directly on the form or directly inside a top-level Panel are
            ' changed. Buttons nested deeper, or inside other container types, keep their font.
            For Each c As Windows.Forms.Control In tempForm.Controls
                If c.GetType Is GetType(System.Windows.Forms.Panel) Then
                    For Each p As Windows.Forms.Control In c.Controls
                        If p.GetType Is GetType(System.Windows.Forms.Button) Then
                            p.Font = New Font("Tahoma", 7)
                        End If
                    Next
                Else
                    If c.GetType Is GetType(System.Windows.Forms.Button) Then
                        c.Font = New Font("Tahoma", 7)
                    End If
                End If
            Next
        End If

    End Sub

End Module
