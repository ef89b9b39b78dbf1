' Builds an Excel worksheet that shows, for each standard tagged on the session's questions, each
' group's percentage of correct responses. ExcelGroupStandards reads TPSession.xml from the given
' folder and collects groups from the participant header items and from the answer texts of type D
' questions. It maps each device key (location plus unit number) to its group lists and its
' attendance, and gathers the distinct standards. It then walks standards, groups and questions in
' nested order, counting possible and correct answers per group only for member devices that are
' present. The workbook is either shown or saved into the bundle folder, and COM references are
' released at the end.
Imports System
Imports System.IO
Imports System.Collections
Imports System.Collections.ArrayList
Imports System.Collections.SortedList
Imports System.Xml
Imports System.Xml.XPath
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.office.core
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports Microsoft.Win32

Partial Public Module ReportingMethods


    '----------------------------------------------------------------------------------
    'Creates the Group standards report that allows the user to view individual students' 
    'responses to question sthat are aligned to a specific standard. The individual 
    'students listed are only those that have been organized into groups.
    '----------------------------------------------------------------------------------
    Public Sub ExcelGroupStandards(ByVal Path As String, Optional ByVal Bundled As Boolean = False)


        'Set Excel variables/objects and Xml variables/objects
        Dim oExcel As New Microsoft.Office.Interop.Excel.ApplicationClass
        ' The Excel application object is created by its declaration, before the XML is loaded, so
        ' every exit path below must quit and release it.
        Dim oXmlDoc As New XmlDocument()
        Dim oXmlElem As System.Xml.XmlElement
        Dim oXmlNodeList As System.Xml.XmlElement
        Dim oRangeList As Object
        Dim oXmlSubElem As System.Xml.XmlElement
        Dim oSheet As Worksheet
        Dim oXmlAtt As System.Xml.XmlElement
        Dim sName As String
        Dim sCharType As String()
        Dim sAnswers As String()
        Dim sShortAns As String
        Dim sLongAns As String
        Dim sKeywords As String
        Dim sKeyAns As String
        ' Despite its name, sError is reused throughout as scratch text: a sheet name, then a
        ' "location:unit" device key, then a response location.
        Dim sError As String = ""
        ' Distinct, non-empty standard texts in first-seen order; one report section is written
        ' per entry.
        Dim oStandArray As New ArrayList
        Dim bExist As Boolean
        Dim bAdd As Boolean
        Dim PartList As ParticipantList
        Dim iRow As Integer
        Dim iFirstRow As Integer
        Dim iLastRow As Integer
        Dim i, k As Integer
        Dim iGroup As Integer
        ' GroupIndex holds group names and Groups holds the matching member lists at the same
        ' index, so both arrays must always be grown together.
        Dim struGroup As GroupsStruct
        Dim iMin As Integer
        Dim iStud As Integer
        Dim totPartInSess As Integer
        Dim imp As Integer
        Dim iStandTot As Integer
        Dim iStartAt As Integer
        ' Per-group tallies for the standard being written: Total is the number of answers
        ' possible, TotCorrect the number judged correct.
        Dim oGroupList As GroupPartTots()
        Dim bGrey As Boolean
        Dim bFound As Boolean
        Dim iTotal As Double
        Dim iCorrect As Double
        Dim iNumAns As Integer
        ' Maps each answer position to the digit a device would send for a correct choice, or -1
        ' for an incorrect choice.
        Dim iCorrAns() As Integer
        Dim sKeyWord As String()
        Dim bZeroBased As Boolean
        Dim sResponses As String()
        Dim iStudnt As Integer
        ' Keys are "location:unitid" with line breaks removed from the location; values are
        ' attendance text. Response keys are built the same way, so the two formats must stay
        ' identical.
        Dim h As New Hashtable()  'Holds the status list for each student
        Dim bFoundKeys As Boolean

        'Initialize variables and objects being used
        iStandTot = 0
        ' A fresh GroupsStruct starts with Nothing arrays, which the code below treats as "no
        ' groups yet".
        struGroup = New GroupsStruct
        iStud = 0
        h = New Hashtable()
        bAdd = False
        bGrey = False

        'Load the XML document that holds the data for this report
        Cursor.Current = Cursors.WaitCursor
        Try
            ' On load failure the error is shown, the Excel instance already started is quit and
            ' released, the cursor is restored, and no report is built.
            oXmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            oExcel.Quit()
            ReleaseCOMObjects(oExcel)
            oExcel = Nothing
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        'Add another sheet to Excel
        oExcel.Workbooks.Add()

        'Format sheet name
        sName = CheckReportNameLength(DISPLAYTEXT("GrpStdsName"))

        'This code sets the unneeded worksheets created by Excel to be hidden
        For i = 1 To oExcel.ActiveWorkbook.Sheets.Count
            ' The first sheet is renamed to the report name and sheets 2 and 3 are hidden; any
            ' further sheets are left as they are. Each sheet's current name is read first and
            ' then used to address it.
            Select Case i
                Case 1
                    sError = oExcel.ActiveWorkbook.Sheets(i).name
                    oExcel.ActiveWorkbook.Sheets(sError).Name = sName
                Case 2
                    sError = oExcel.ActiveWorkbook.Sheets(i).name
                    oExcel.ActiveWorkbook.Sheets(sError).Visible = False
                Case 3
                    sError = oExcel.ActiveWorkbook.Sheets(i).name
                    oExcel.ActiveWorkbook.Sheets(sError).Visible = False
            End Select
        Next
        'End @hide unneeded worksheets

        'Set the worksheet variable and the const variables for creating the column headers
        oSheet = oExcel.ActiveWorkbook.Sheets(sName)

        'Sets the properties of the font used in this report
        oSheet.Cells.HorizontalAlignment = XlHAlign.xlHAlignLeft
        ' SetExcelFontFormat runs after the left alignment is set, so any cell formatting it
        ' applies comes on top of that alignment.
        Call SetExcelFontFormat(oSheet)

        'Sets report name header
        oRangeList = oSheet.Range("A1:I1")
        ' The title row spans columns A through I, the same width used for every standard heading
        ' below.
        With oRangeList
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("GrpStdsTitle")
            .Font.Bold = True
        End With

        'Set the report session name header
        oRangeList = oSheet.Range("A3:I3")
        With oRangeList
            .HorizontalAlignment = XlHAlign.xlHAlignLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        'Set the report created date
        oRangeList = oSheet.Range("A4:I4")
        With oRangeList
            .HorizontalAlignment = XlHAlign.xlHAlignLeft
            .Merge()
            ' The creation stamp uses the local machine's short date and short time formats.
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        'Go load the participant list and a group structure wich holds all of the groups and devices
        iRow = 6
        ' FillPartInfo fills PartList from the loaded document; rows from 6 downward are left for
        ' the standard sections.
        Call FillPartInfo(PartList, oXmlDoc)

        'Calculate the total students
        totPartInSess = 0
        imp = 0
        For iMin = 0 To UBound(PartList.LocIndex)
            ' UBound + 1 is the participant count of one location, so the sum is the session total
            ' across all locations.
            totPartInSess = totPartInSess + UBound(PartList.Location(iMin).Participant) + 1
        Next
        'End @determine total number of participants in this session

        '@this node is only relevant if groups have been organized for this session
        'Get participant node
        oXmlElem = oXmlDoc.DocumentElement.SelectSingleNode("participantlist")
        'Get headers
        oXmlNodeList = oXmlElem.SelectSingleNode("headeritems")
        'Loop on children (header item)
        For Each oXmlSubElem In oXmlNodeList.ChildNodes
            'check to see if element is a group
            If oXmlSubElem.GetAttribute("type") = "group" Then
                ' Header items of type "group" register each distinct group name once, adding an
                ' empty member slot in Groups at the same index.
                If struGroup.GroupIndex Is Nothing = False Then
                    If Array.IndexOf(struGroup.GroupIndex, oXmlSubElem.InnerText) = -1 Then
                        If struGroup.GroupIndex Is Nothing Then
                            ReDim Preserve struGroup.GroupIndex(0)
                            struGroup.GroupIndex(0) = oXmlSubElem.InnerText
                            ReDim Preserve struGroup.Groups(0)
                        Else
                            ReDim Preserve struGroup.GroupIndex(UBound(struGroup.GroupIndex) + 1)
                            struGroup.GroupIndex(UBound(struGroup.GroupIndex)) = oXmlSubElem.InnerText
                            ReDim Preserve struGroup.Groups(UBound(struGroup.Groups) + 1)
                        End If
                    End If
                Else
                    ReDim Preserve struGroup.GroupIndex(0)
                    struGroup.GroupIndex(0) = oXmlSubElem.InnerText
                    ReDim Preserve struGroup.Groups(0)
                End If
            End If
        Next
        'Get participants node
        oXmlElem = oXmlElem.SelectSingleNode("participants")
        'Loop on children of participants (participant)
        For Each oXmlAtt In oXmlElem.ChildNodes
            'Loop on children of participant (headeritem)
            For Each oXmlSubElem In oXmlAtt.ChildNodes
                ' Only a participant's "group" children whose name attribute is a registered group
                ' are considered; the others are ignored.
                If oXmlSubElem.Name = "group" Then
                    If Array.IndexOf(struGroup.GroupIndex, oXmlSubElem.GetAttribute("name")) >= 0 Then
                        k = Array.IndexOf(struGroup.GroupIndex, oXmlSubElem.GetAttribute("name"))
                        ' The device key joins the location, with CR/LF stripped, and the unit id
                        ' with a colon, for example "Room 1:7".
                        sError = (oXmlAtt.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")) & ":" & oXmlAtt.GetAttribute("unitid")
                        ' Hashtable.Add throws on a duplicate key and the empty Catch swallows it,
                        ' so the first attendance seen for a device is the one kept. A missing
                        ' attendance attribute counts as present.
                        Try
                            If oXmlAtt.HasAttribute("attendance") Then
                                h.Add(sError, oXmlAtt.GetAttribute("attendance"))
                            Else
                                h.Add(sError, "True")
                            End If
                        Catch
                        End Try
                        ' A device is listed once per group but may be listed in several groups;
                        ' it is a member only where its element reads True, while its attendance
                        ' above is kept for every listed group element.
                        If oXmlSubElem.InnerText Then
                            If struGroup.Groups(k).LocDevice Is Nothing Then
                                ReDim Preserve struGroup.Groups(k).LocDevice(0)
                                struGroup.Groups(k).LocDevice(0) = sError
                            Else
                                ' A device is added to a group's list at most once, even if it is
                                ' listed in that group again.
                                If Array.IndexOf(struGroup.Groups(k).LocDevice, sError) = -1 Then
                                    ReDim Preserve struGroup.Groups(k).LocDevice(UBound(struGroup.Groups(k).LocDevice) + 1)
                                    struGroup.Groups(k).LocDevice(UBound(struGroup.Groups(k).LocDevice)) = sError
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
        ''choose questions node
        oXmlElem = oXmlDoc.DocumentElement.SelectSingleNode("questions")
        If oXmlElem IsNot Nothing Then
            For Each oXmlSubElem In oXmlElem.ChildNodes
                oXmlAtt = oXmlSubElem.SelectSingleNode("standards")

                If oXmlAtt IsNot Nothing Then

                    For Each oXmlNodeList In oXmlAtt.ChildNodes
                        ' Each standard text is kept once, however many questions carry it; blank
                        ' standard entries are skipped.
                        If oXmlNodeList.InnerText IsNot Nothing AndAlso oXmlNodeList.InnerText <> "" AndAlso oStandArray.Contains(oXmlNodeList.InnerText) = False Then
                            oStandArray.Add(oXmlNodeList.InnerText)
                            iStandTot = iStandTot + 1
                        End If
                    Next

                End If
                ' Type D questions act as grouping questions: each answer text becomes a group
                ' name, and devices that chose that answer become its members.
                If oXmlSubElem.GetAttribute("type") = "D" Then
                    oXmlAtt = oXmlSubElem.SelectSingleNode("answers")
                    If oXmlAtt IsNot Nothing Then
                        ' ReDim takes an upper bound, so an answer count of 3 gives four slots (0
                        ' to 3), one more than the answers.
                        ReDim sAnswers(CInt(oXmlAtt.GetAttribute("count")))
                        i = 0
                        For Each oXmlNodeList In oXmlAtt.ChildNodes
                            sAnswers(i) = oXmlNodeList.InnerText

                            ' An answer text that matches an existing group name joins that group
                            ' rather than creating a new one.
                            If struGroup.GroupIndex Is Nothing OrElse Array.IndexOf(struGroup.GroupIndex, oXmlNodeList.InnerText) = -1 Then
                                If struGroup.GroupIndex Is Nothing Then
                                    ReDim Preserve struGroup.GroupIndex(0)
                                    ReDim Preserve struGroup.Groups(0)
                                    struGroup.GroupIndex(0) = oXmlNodeList.InnerText
                                Else
                                    k = Array.IndexOf(struGroup.GroupIndex, oXmlNodeList.InnerText)
                                    If k = -1 Then
                                        ReDim Preserve struGroup.GroupIndex(UBound(struGroup.GroupIndex) + 1)
                                        ReDim Preserve struGroup.Groups(UBound(struGroup.Groups) + 1)
                                        struGroup.GroupIndex(UBound(struGroup.GroupIndex)) = oXmlNodeList.InnerText
                                    End If
                                End If
                            End If
                            i = i + 1
                        Next
                    End If
                    'End Get answers
                    'Get responses
                    oXmlAtt = oXmlSubElem.SelectSingleNode("responses")
                    If oXmlAtt IsNot Nothing Then

                        'Assign responses to variables and trim
                        For Each oXmlNodeList In oXmlAtt.ChildNodes
                            If oXmlNodeList.Name = "response" Then
                                sError = oXmlNodeList.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                iStartAt = CInt(oXmlNodeList.GetAttribute("start"))
                                ' The response text is comma-separated and its fourth field (index
                                ' 3) holds the semicolon-separated responses, one per unit counted
                                ' from the "start" attribute.
                                sResponses = Split(oXmlNodeList.InnerText, ",")
                                sResponses = Split(sResponses(3), ";")

                                'determine the correctness of a response
                                For i = 0 To UBound(sAnswers)
                                    ' UBound - 1 leaves out the last split piece, which is the
                                    ' empty text after a trailing semicolon.
                                    For k = 0 To UBound(sResponses) - 1
                                        iStudnt = iStartAt + k
                                        sKeyAns = sError & ":" & CStr(iStudnt)

                                        ' A response of n selects answer n - 1. For answers Red
                                        ' and Blue, with location Lab, start 5 and field "2;1;",
                                        ' Lab:5 joins Blue and Lab:6 joins Red.
                                        If IsNumeric(sResponses(k)) AndAlso CDbl(sResponses(k)) = i + 1 Then
                                            ' The lookup succeeds because every answer text was
                                            ' registered as a group name in the loop above.
                                            iGroup = Array.IndexOf(struGroup.GroupIndex, sAnswers(i))

                                            ' Devices added here have no entry in h unless they
                                            ' were also listed in the participant data.
                                            If struGroup.Groups(iGroup).LocDevice Is Nothing Then
                                                ReDim Preserve struGroup.Groups(iGroup).LocDevice(0)
                                                struGroup.Groups(iGroup).LocDevice(0) = sKeyAns
                                            Else
                                                If Array.IndexOf(struGroup.Groups(iGroup).LocDevice, sKeyAns) = -1 Then
                                                    ReDim Preserve struGroup.Groups(iGroup).LocDevice(UBound(struGroup.Groups(iGroup).LocDevice) + 1)
                                                    struGroup.Groups(iGroup).LocDevice(UBound(struGroup.Groups(iGroup).LocDevice)) = sKeyAns
                                                End If
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        Next
                    End If
                    'End get response
                End If
            Next
        End If

        If oStandArray.Count > 0 Then
            ' The progress bar advances one step per standard; when there are no standards its
            ' maximum is left unchanged.
            m_frmMain.PBar.Maximum = oStandArray.Count
        End If

        m_frmMain.PBar.Visible = True
        m_frmMain.PBar.Value = 0

        'If no groups exist data cannot be populated - Only create this report if groups exist
        'if groups have been organized
        If struGroup.GroupIndex Is Nothing = False Then

            ' bGrey records whether at least one group exists, whether from header items or from
            ' type D answers. It decides below between building the report and writing a message.
            bGrey = True
        End If

        iStud = 0
        ' Sections are built only when there are both standards and groups; every other
        ' combination writes one explanatory line at row 7 instead.
        If oStandArray.Count > 0 AndAlso bGrey <> False Then

            If oXmlElem Is Nothing = False Then
                'For each standard in the section

                For i = 0 To oStandArray.Count - 1

                    m_frmMain.PBar.Value = i + 1
                    ' DoEvents lets the form process input, which is how a cancel request can set
                    ' m_bCancelReport while this loop runs.
                    System.Windows.Forms.Application.DoEvents()

                    If m_bCancelReport = True Then
                        ' The flag is cleared so the next report does not start cancelled. The
                        ' workbook is then closed without saving and Excel is shut down exactly as
                        ' on normal completion.
                        m_bCancelReport = False

                        oExcel.ActiveWorkbook.Close(False)
                        oExcel.Quit()

                        m_frmMain.PBar.Value = 0
                        m_frmMain.PBar.Visible = False

                        ReleaseCOMObjects(oRangeList)
                        ReleaseCOMObjects(oSheet)
                        ReleaseCOMObjects(oExcel)

                        oRangeList = Nothing
                        oSheet = Nothing
                        oExcel = Nothing
                        oXmlElem = Nothing
                        oXmlAtt = Nothing
                        oXmlNodeList = Nothing
                        oXmlSubElem = Nothing
                        oXmlDoc = Nothing
                        System.GC.Collect()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    iStud = 0
                    'insert the standard title into the report
                    oRangeList = oSheet.Range("A" & CStr(iRow) & ":I" & CStr(iRow))
                    iFirstRow = iRow
                    iLastRow = iRow
                    With oRangeList
                        .HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .Merge()
                        .FormulaR1C1 = oStandArray(i)
                        .Font.Bold = True
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                        .Interior.ColorIndex = 24
                    End With
                    iRow = iRow + 2

                    ' The tallies are reallocated for every standard, so counts never carry over
                    ' from one standard to the next.
                    ReDim oGroupList(UBound(struGroup.GroupIndex))
                    'Increment to the next group
                    For k = 0 To UBound(struGroup.GroupIndex)
                        'initialize the array of tallies for each group
                        oGroupList(k).Total = 0
                        oGroupList(k).TotCorrect = 0

                        'increment the row
                        oRangeList = oSheet.Range("B" & CStr(iRow) & ":I" & CStr(iRow))
                        iFirstRow = iRow
                        iLastRow = iRow
                        With oRangeList
                            .HorizontalAlignment = XlHAlign.xlHAlignLeft
                            .Merge()
                            .FormulaR1C1 = struGroup.GroupIndex(k)
                            .Font.Bold = True
                        End With
                        iRow = iRow + 1

                        iTotal = 0
                        iCorrect = 0

                        'increment within to the questions and only grab those that have the
                        For Each oXmlElem In oXmlDoc.DocumentElement.SelectSingleNode("questions")
                            If oXmlElem.HasAttribute("zerobased") AndAlso oXmlElem.GetAttribute("zerobased") <> "" Then
                                ' The attribute text is converted implicitly to Boolean; when it
                                ' is missing or empty, answer positions are treated as one-based.
                                bZeroBased = oXmlElem.GetAttribute("zerobased")
                            Else
                                bZeroBased = False
                            End If
                            If oXmlElem.Name = "question" AndAlso oXmlElem.GetAttribute("type") = "F" Then    'CheckKeywords
                                ' sKeyWord is set only by type F questions and is read only in the
                                ' F branch below.
                                sKeywords = oXmlElem.SelectSingleNode("keywords").InnerText
                                sKeyWord = Split(sKeywords, ";")
                            End If
                            bAdd = False

                            'Get standard subelement
                            oXmlAtt = oXmlElem.SelectSingleNode("standards")
                            'If standard defined
                            If oXmlAtt IsNot Nothing Then
                                'Check to see if any standards
                                For Each oXmlSubElem In oXmlAtt.ChildNodes
                                    'Get standard child
                                    If oXmlSubElem.InnerText = oStandArray(i) Then
                                        bAdd = True
                                        Exit For
                                    End If
                                Next
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            'End Get standard subelement
                            'Check to see if the question is to be added
                            If bAdd = True AndAlso oXmlElem.GetAttribute("demo").ToUpper <> "TRUE" Then

                                'Increment the total possible
                                '~~check to see if the current location
                                If struGroup.Groups(k).LocDevice IsNot Nothing Then
                                    'Increment through available responses
                                    Select Case oXmlElem.GetAttribute("type")
                                        ' Types E and M add nothing to Total, and they add nothing
                                        ' to TotCorrect below, so they do not affect the
                                        ' percentage.
                                        Case "E"
                                        Case "M"
                                        Case Else
                                            '~~Increment through locations
                                            For imp = 0 To UBound(struGroup.Groups(k).LocDevice)
                                                '~~only increments if the current location is in the GroupList's location list
                                                If CBool(h.Item(struGroup.Groups(k).LocDevice(imp))) = True Then
                                                    oGroupList(k).Total = oGroupList(k).Total + 1
                                                End If
                                            Next
                                    End Select
                                End If
                                'End Increment the total possible

                                'Check for a correct answer
                                Select Case oXmlElem.GetAttribute("type")
                                    Case "E", "F", "M", "H"
                                        Select Case Trim(oXmlElem.GetAttribute("type"))
                                            Case "E"
                                                ' sLongAns only collects text here; it is not
                                                ' written to the sheet.
                                                sLongAns = sLongAns & " " & DISPLAYTEXT("Essay")
                                            Case "F"
                                                'Increment through each response subelement
                                                For Each oXmlSubElem In oXmlElem.SelectSingleNode("responses")
                                                    'Get response child
                                                    If oXmlSubElem.Name = "response" Then
                                                        'Assign response information to variables
                                                        sError = oXmlSubElem.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                                        iStartAt = CInt(oXmlSubElem.GetAttribute("start"))
                                                        ' For F questions the responses are whatever follows
                                                        ' the last comma, split on semicolons. For example
                                                        ' "x,y,z,red;blue;" gives red, blue and a trailing
                                                        ' empty piece that the loop skips.
                                                        sResponses = Split(oXmlSubElem.InnerText.Substring(oXmlSubElem.InnerText.LastIndexOf(",") + 1), ";")

                                                        '@determine the correctness of a response
                                                        If struGroup.Groups(k).LocDevice IsNot Nothing Then
                                                            'Increment through each answer to get its association with a particular location
                                                            For imp = 0 To UBound(sResponses) - 1
                                                                iStudnt = iStartAt + imp
                                                                ' A correct answer counts for a device in the
                                                                ' group's list that is present, as for Total.
                                                                If CheckKeywords(sKeyWord, sResponses(imp)) AndAlso (Array.IndexOf(struGroup.Groups(k).LocDevice, sError & ":" & CStr(iStudnt)) <> -1) AndAlso CBool(h.Item(sError & ":" & CStr(iStudnt))) Then
                                                                    oGroupList(k).TotCorrect = oGroupList(k).TotCorrect + 1
                                                                End If
                                                            Next
                                                        End If
                                                        '@end determine the correctness of a response
                                                    End If
                                                Next
                                            Case "M"
                                                sLongAns = sLongAns & " " & DISPLAYTEXT("Moment")
                                            Case "H"
                                                If oXmlElem.GetAttribute("type") <> "" Then

                                                    ' The expected answer is the keyword text with all
                                                    ' semicolons removed, so keywords "12;" give "12".
                                                    sShortAns = oXmlElem.SelectSingleNode("keywords").InnerText.Replace(";", "")
                                                    For Each oXmlSubElem In oXmlElem.SelectSingleNode("responses").ChildNodes
                                                        If oXmlSubElem.Name = "response" Then
                                                            sError = oXmlSubElem.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                                            iStartAt = CInt(oXmlSubElem.GetAttribute("start"))
                                                            sCharType = Split(oXmlSubElem.InnerText, ",")
                                                            sResponses = Split(sCharType(3), ";")

                                                            If struGroup.Groups(k).LocDevice IsNot Nothing Then
                                                                For imp = 0 To UBound(sResponses) - 1
                                                                    bFoundKeys = False
                                                                    iStudnt = iStartAt + imp
                                                                    If IsNumeric(sResponses(imp)) AndAlso (Array.IndexOf(struGroup.Groups(k).LocDevice, sError & ":" & CStr(iStudnt)) <> -1) AndAlso CBool(h.Item(sError & ":" & CStr(iStudnt))) Then
                                                                        ' Scoring is an exact text comparison: with an
                                                                        ' expected "12", a response of "12" counts as
                                                                        ' correct and "21" does not.
                                                                        If sResponses(imp) <> sShortAns Then
                                                                            bFoundKeys = True
                                                                        End If

                                                                        If bFoundKeys = False Then
                                                                            oGroupList(k).TotCorrect = oGroupList(k).TotCorrect + 1
                                                                        End If
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                        End Select
                                    Case Else
                                        If oXmlElem.GetAttribute("type") <> "" Then
                                            oXmlAtt = oXmlElem.SelectSingleNode("answers")

                                            ' Val turns a missing or non-numeric count into 0, and
                                            ' the array gets one more slot than the count so that
                                            ' index 0 and index count both exist.
                                            ReDim iCorrAns(CInt(Val(oXmlAtt.GetAttribute("count"))))
                                            For iNumAns = 0 To UBound(iCorrAns)
                                                iCorrAns(iNumAns) = -1
                                            Next
                                            If bZeroBased = False Then
                                                ' Answer positions start at the digit a device sends
                                                ' for the first choice: 1 normally, 0 for zero-based
                                                ' questions.
                                                iNumAns = 1
                                            Else
                                                iNumAns = 0
                                            End If


                                            For Each oXmlSubElem In oXmlAtt
                                                'Get answer subelement
                                                If iNumAns = 10 Then
                                                    iNumAns = 0
                                                End If
                                                ' An answer whose value is numeric or reads
                                                ' "correct" (case-insensitive) marks its position as
                                                ' correct. For example, in a one-based question with
                                                ' the second of three answers correct, the array
                                                ' becomes -1, -1, 2, -1.
                                                If IsNumeric(oXmlSubElem.GetAttribute("value")) OrElse oXmlSubElem.GetAttribute("value").ToUpper = "CORRECT" Then
                                                    iCorrAns(iNumAns) = iNumAns
                                                Else
                                                    iCorrAns(iNumAns) = -1
                                                End If
                                                iNumAns = iNumAns + 1
                                            Next
                                            'End get answer

                                            'Get responses
                                            For Each oXmlSubElem In oXmlElem.SelectSingleNode("responses")
                                                'Get response child
                                                If oXmlSubElem.Name = "response" Then
                                                    'Assign response information to variables
                                                    sError = oXmlSubElem.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                                    iStartAt = CInt(oXmlSubElem.GetAttribute("start"))
                                                    sCharType = Split(oXmlSubElem.InnerText, ",")
                                                    sResponses = Split(sCharType(3), ";")

                                                    'Increment through each answer to get its association with a particular location
                                                    If struGroup.Groups(k).LocDevice IsNot Nothing Then
                                                        For imp = 0 To UBound(sResponses) - 1
                                                            bFound = False
                                                            iStudnt = iStartAt + imp

                                                            ' Only numeric responses from devices listed in this
                                                            ' group and present are scored, as for Total.
                                                            If IsNumeric(sResponses(imp)) AndAlso (Array.IndexOf(struGroup.Groups(k).LocDevice, sError & ":" & CStr(iStudnt)) <> -1) AndAlso CBool(h.Item(sError & ":" & CStr(iStudnt))) Then
                                                                'change the search method from a sting search to an array search
                                                                'if sCorrAns contains the answer
                                                                If sResponses(imp).Length > 1 Then
                                                                    For iNumAns = 1 To sResponses(imp).Length
                                                                        Dim iDigit As Integer = CInt(Mid(sResponses(imp), iNumAns, 1))
                                                                        If Array.IndexOf(iCorrAns, CInt(Mid(sResponses(imp), iNumAns, 1))) = -1 Then
                                                                            bFound = True
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                ElseIf Array.IndexOf(iCorrAns, CInt(sResponses(imp))) <> -1 Then
                                                                    bFound = False
                                                                Else
                                                                    bFound = True
                                                                End If

                                                                If bFound = False Then
                                                                    'Increment score
                                                                    oGroupList(k).TotCorrect = oGroupList(k).TotCorrect + 1
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            Next
                                        End If
                                End Select
                            End If
                            ' iStud counts the questions scanned for this group; it is not used in
                            ' the output.
                            iStud = iStud + 1
                        Next


                        'calculates the total number correct and percentag and changes the color
                        'increment the row
                        oRangeList = oSheet.Range("B" & CStr(iFirstRow) & ":I" & CStr(iLastRow))
                        With oRangeList
                            .HorizontalAlignment = XlHAlign.xlHAlignLeft
                            .Merge()

                            Try
                                If oGroupList(k).Total <> 0 Then
                                    ' The percentage is rounded to two decimals, so 2 correct out
                                    ' of 3 possible shows "= 66.67%". A Total of 0 shows N/A
                                    ' instead of dividing.
                                    .FormulaR1C1 = struGroup.GroupIndex(k) & " = " & CStr(Math.Round((oGroupList(k).TotCorrect / oGroupList(k).Total) * 100, 2)) & "%"
                                Else
                                    'Dont divide by 0
                                    .FormulaR1C1 = struGroup.GroupIndex(k) & " = N/A"
                                End If
                            Catch
                                ' Any failure while building the percentage text falls back to the
                                ' localized 0% text.
                                .FormulaR1C1 = struGroup.GroupIndex(k) & " = " & DISPLAYTEXT("0%")
                            End Try

                            .Font.Bold = True
                        End With
                        'End Increment to the next group
                    Next
                Next
                'End For each standard in the section
            End If
            'End Loop on children of section questions (question)
            'End Get questions

        Else

            ' Groups but no standards: the session has nothing to report per standard.
            If oStandArray.Count = 0 Then
                If bGrey = True Then
                    oRangeList = oSheet.Range("A7:I7")
                    With oRangeList
                        .HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("NoStds")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
            End If

            ' Standards but no groups: no rows can be grouped.
            If oStandArray.Count > 0 AndAlso bGrey = False Then
                oRangeList = oSheet.Range("A7:I7")
                With oRangeList
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("NoGrps")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If
            'End @add to spreadsheet question

            If oStandArray.Count = 0 AndAlso bGrey = False Then
                oRangeList = oSheet.Range("A7:I7")
                With oRangeList
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("GrpStdsNoGrpsOrStds")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If

        End If

        'End @determine if groups exist

        'Insert the footer
        Try
            ' &P and &N are Excel footer codes for the current page number and the page count; a
            ' failure to set the footer is ignored.
            oSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception
        End Try


        'Set report properties
        oExcel.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("GrpStdsName"))
        oExcel.ActiveWindow.DisplayGridlines = False

        If Bundled = True Then
            'show workbook
            oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            oExcel.ActiveWorkbook.Close()
            oExcel.Quit()
        Else
            oExcel.visible = True
        End If

        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        ' The range, the sheet and then the application reference are each passed to
        ' ReleaseCOMObjects before the variables are cleared.
        ReleaseCOMObjects(oRangeList)
        ReleaseCOMObjects(oSheet)
        ReleaseCOMObjects(oExcel)

        oRangeList = Nothing
        oSheet = Nothing
        oExcel = Nothing
        oXmlElem = Nothing
        oXmlAtt = Nothing
        oXmlNodeList = Nothing
        oXmlSubElem = Nothing
        oXmlDoc = Nothing
        ' Collection is forced after every reference has been cleared, so the released COM
        ' wrappers can be finalized now rather than later.
        System.GC.Collect()

        Cursor.Current = Cursors.Default

    End Sub
End Module
