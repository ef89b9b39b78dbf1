Imports System.Math
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms.DialogResult
Imports Microsoft.Office.Interop.Word
Imports System.Reflection

Public Module ReportingMethods

#Region "List Info"
    ''' <summary>
    ''' Take participant data from XMLDoc, process, and store the data in an object that makes accessing the data easier
    ''' </summary>
    ''' <param name="PartList"></param>
    ''' <param name="XMLDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FillPartInfo(ByRef PartList As TPReportsOther.ParticipantList, ByRef XMLDoc As XmlDocument) As Boolean
        'PartList contains the data from all the participants.
        Dim bData As Boolean = True
        Dim xlCurrentNode As XmlElement = Nothing
        Dim xltempNode As XmlElement
        Dim xlFieldNode As XmlElement
        Dim xlHeaderNode As XmlElement
        Dim iCount As Integer
        Dim locCount As Integer
        Dim partCount As Integer
        Dim HeaderCounter As Integer
        Dim mapQuestion As String
        Dim e As Exception

        PartList.Init() 'Makes sure the PartList object is in its initial state to prevent any accidental data saving

        ' If the document has no root, the lookup throws and is swallowed, xlCurrentNode stays
        ' Nothing, and the function returns False. A missing or empty participantlist also
        ' returns False and sets HasParticipants to False.
        Try
            xlCurrentNode = XMLDoc.DocumentElement.SelectSingleNode("participantlist")
        Catch ex As Exception
            e = ex
        End Try
        If Not (xlCurrentNode Is Nothing) Then
            If xlCurrentNode.HasChildNodes Then
                'load headers
                iCount = 0
                xlHeaderNode = xlCurrentNode.SelectSingleNode("headeritems")
                ' iCount is the header's position. HeaderIndex, HeaderTypes and HeaderNameHash
                ' are appended together so that position matches in all three.
                For Each xltempNode In xlHeaderNode
                    'translate all of the field names
                    If DISPLAYTEXT.Contains("plist-" & xltempNode.InnerText) Then
                        ' These three source names use their own DISPLAYTEXT keys instead of
                        ' "plist-" plus the name. This happens only when the "plist-" key also
                        ' exists.
                        If xltempNode.InnerText = "Device #" Then
                            PartList.HeaderIndex.Add(DISPLAYTEXT("Dev#"))
                            PartList.HeaderTypes.Add(xltempNode.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT("Dev#"), iCount)
                        ElseIf xltempNode.InnerText = "Student ID" Then
                            PartList.HeaderIndex.Add(DISPLAYTEXT("id"))
                            PartList.HeaderTypes.Add(xltempNode.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT("id"), iCount)
                        ElseIf xltempNode.InnerText = "Device ID" Then
                            PartList.HeaderIndex.Add(DISPLAYTEXT("DevID"))
                            PartList.HeaderTypes.Add(xltempNode.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT("DevID"), iCount)
                        Else
                            PartList.HeaderIndex.Add(DISPLAYTEXT("plist-" & xltempNode.InnerText))
                            PartList.HeaderTypes.Add(xltempNode.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT("plist-" & xltempNode.InnerText), iCount)
                        End If
                    Else
                        PartList.HeaderIndex.Add(xltempNode.InnerText)
                        PartList.HeaderTypes.Add(xltempNode.GetAttribute("type"))
                        PartList.HeaderNameHash.Add(xltempNode.InnerText, iCount)
                    End If
                    iCount += 1
                Next
                xlHeaderNode = xlCurrentNode.SelectSingleNode("participants")
                For Each xltempNode In xlHeaderNode
                    'save all of the participants
                    If PartList.LocIndex Is Nothing Then
                        ' LocIndex and Location grow together, so position n in LocIndex names
                        ' the location whose participants are in Location(n).
                        ReDim Preserve PartList.LocIndex(0)
                        ReDim Preserve PartList.Location(0)
                        ' Line breaks are stripped from location here and again when reading
                        ' feedback, so both sides compare the same text. Dropping either strip
                        ' breaks name lookup.
                        PartList.LocIndex(0) = xltempNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                        locCount = 0
                    Else
                        locCount = Array.IndexOf(PartList.LocIndex, xltempNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""))
                        If locCount = -1 Then
                            locCount = UBound(PartList.LocIndex) + 1
                            ReDim Preserve PartList.LocIndex(locCount)
                            ReDim Preserve PartList.Location(locCount)
                            PartList.LocIndex(locCount) = xltempNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                        End If
                    End If
                    If PartList.Location(locCount).Participant Is Nothing Then
                        ' Participant and UnitIDIndex grow together, so an index found in
                        ' UnitIDIndex is valid in Participant.
                        ReDim Preserve PartList.Location(locCount).Participant(0)
                        ReDim Preserve PartList.Location(locCount).UnitIDIndex(0)
                        ' Pfields is sized to the header count, so every index stored in
                        ' HeaderNameHash is valid. For example, 5 headers give Pfields(0 to
                        ' 4).
                        ReDim Preserve PartList.Location(locCount).Participant(0).Pfields(PartList.HeaderNameHash.Count - 1)
                        partCount = 0
                    Else
                        partCount = UBound(PartList.Location(locCount).Participant) + 1
                        ReDim Preserve PartList.Location(locCount).Participant(partCount)
                        ReDim Preserve PartList.Location(locCount).UnitIDIndex(partCount)
                        ReDim Preserve PartList.Location(locCount).Participant(partCount).Pfields(PartList.HeaderNameHash.Count - 1)
                    End If
                    PartList.Location(locCount).Participant(partCount).ID = xltempNode.GetAttribute("id")
                    PartList.Location(locCount).Participant(partCount).UnitID = Val(xltempNode.GetAttribute("unitid"))
                    If xltempNode.HasAttribute("attendance") Then
                        PartList.Location(locCount).Participant(partCount).Attended = xltempNode.GetAttribute("attendance")
                    Else
                        ' A missing attendance attribute is stored as an empty string rather
                        ' than Nothing.
                        PartList.Location(locCount).Participant(partCount).Attended = ""
                    End If

                    ' Feedback is matched later by CInt(Val(unitid)), so this key must go
                    ' through the same Val-then-CInt conversion or lookups will miss. Val
                    ' reads only the leading number, so a non-numeric unitid becomes 0.
                    PartList.Location(locCount).UnitIDIndex(partCount) = CInt(PartList.Location(locCount).Participant(partCount).UnitID)
                    'fill response PartInfo
                    For Each xlFieldNode In xltempNode
                        'figure out the header index for the response
                        If m_oHeaderDefs.Contains(xlFieldNode.Name) Then
                            mapQuestion = m_oHeaderDefs(xlFieldNode.Name)
                        Else
                            mapQuestion = xlFieldNode.GetAttribute("name")
                        End If
                        ' mapQuestion must equal a header as stored by the header loop above,
                        ' which is the translated text where a translation exists. It indexes
                        ' Pfields by that header's position.
                        HeaderCounter = PartList.HeaderNameHash(mapQuestion)
                        PartList.Location(locCount).Participant(partCount).Pfields(HeaderCounter) = xlFieldNode.InnerText
                    Next
                    ' The total counts participants across all locations.
                    PartList.TotalParticipants += 1
                Next
            Else
                bData = False
            End If
        Else
            bData = False
        End If
        PartList.HasParticipants = bData
        xlCurrentNode = Nothing
        xltempNode = Nothing
        xlFieldNode = Nothing
        xlHeaderNode = Nothing

        Return bData
    End Function

#End Region

#Region "Excel QC"
    ''' <summary>
    ''' Builds the participant feedback sheet from TPSession.xml in the Path folder. Each
    ''' feedback entry shows who sent it, when, and its text. Presenter entries are left in the
    ''' default font color, empty-unit entries are grey and participant entries are blue.
    ''' </summary>
    Public Sub ExcelPartQC(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        'This report is very simple.  It provides the User with a listing of participants who provide feedback before the start of the session.

        Dim count As Integer 'Incrementor
        Dim PartCount As Integer 'Incrementor
        Dim LocIndex As Integer
        Dim xp As Integer
        Dim XDoc As XmlDocument 'An instance of an Xml disk object in memory
        Dim XLSess As Excel.Application = New Excel.ApplicationClass 'gets a new excel application instance, in required by VB.

        XDoc = New System.Xml.XmlDocument

        Cursor.Current = Cursors.WaitCursor

        Dim TempNode As XmlElement 'A generic Xml object used to load the data from the Xml doc.
        Dim XLChildNode As XmlElement
        Dim XLRange As Excel.Range 'An instance of the Excel Range object
        Dim xlCurrentNode As XmlElement
        Dim XLSheet As Excel.Worksheet 'An instance of the Excel Worksheet Object
        Dim XLHeadNode As XmlElement
        Dim Partlist As TPReportsOther.ParticipantList
        Dim fName As String
        Dim lName As String
        Dim location As String
        Dim TurnReporting As String
        Dim FirstSheetName As String
        Dim SecondSheetName As String
        Dim ThirdSheetName As String
        Dim QCText As String
        Dim Tstamp As String
        Dim unitID As String
        Dim e As Exception

        Try
            ' On a failed load the error is shown and the report still runs. FillPartInfo then
            ' finds no participants.
            XDoc.Load(Path & "\TPSession.xml") 'loads the XMLDoc object with what is assumed to be an Xml document.
        Catch ex As Exception
            e = ex
            MessageBox.Show(e.ToString)
        End Try

        FillPartInfo(Partlist, XDoc)

        XLSess.Workbooks.Add() 'Creates a new, empty, workbook.

        'Next, we need to rename the first sheet and hide the extra sheets without deleting them.

        TurnReporting = DISPLAYTEXT("PartQCName")
        ' The checked name is used both to rename sheet 1 and to look it up below, so both
        ' must use this same value.
        TurnReporting = CheckReportNameLength(TurnReporting)
        ' Only sheets 1 to 3 are handled. Extra sheets hide instead of being deleted, and a
        ' fourth or later sheet stays visible.
        For count = 1 To XLSess.ActiveWorkbook.Sheets.Count
            Select Case count
                Case 1
                    FirstSheetName = XLSess.ActiveWorkbook.Sheets(count).name
                    XLSess.ActiveWorkbook.Sheets(FirstSheetName).Name = TurnReporting
                Case 2
                    SecondSheetName = XLSess.ActiveWorkbook.Sheets(count).name
                    XLSess.ActiveWorkbook.Sheets(SecondSheetName).Visible = False
                Case 3
                    ThirdSheetName = XLSess.ActiveWorkbook.Sheets(count).name
                    XLSess.ActiveWorkbook.Sheets(ThirdSheetName).Visible = False
            End Select
        Next

        XLSheet = XLSess.ActiveWorkbook.Sheets(TurnReporting)
        SetExcelFontFormat(XLSheet)

        'Fill the workbook with the data.
        PartCount = 6 'Should correspond to row 6 of the spreadsheet, where it is time to put in new data.
        XLRange = XLSheet.Range("A1:I1")
        XLRange.HorizontalAlignment = Excel.Constants.xlCenter
        XLRange.Merge()
        XLRange.FormulaR1C1 = DISPLAYTEXT("PartQCTitle")
        XLRange.Font.Bold = True

        XLRange = XLSheet.Range("A3:I3")
        XLRange.HorizontalAlignment = Excel.Constants.xlLeft
        XLRange.Merge()
        XLRange.FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
        XLRange.Font.Bold = True

        XLRange = XLSheet.Range("A4:I4")
        XLRange.HorizontalAlignment = Excel.Constants.xlLeft
        XLRange.Merge()
        XLRange.FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
        XLRange.Font.Bold = True

        'Now we navigate to the userfeedback node in the XmlDocument and extract the data as necessary.
        If XDoc.DocumentElement IsNot Nothing Then xlCurrentNode = XDoc.DocumentElement.SelectSingleNode("userfeedback")
        If (xlCurrentNode IsNot Nothing) AndAlso (xlCurrentNode.ChildNodes.Count > 0) Then
            'Now we loop through the xlCurrentNode nodes and fill the data
            'DEV# Full Name

            'Label axis and other new stuff.
            XLRange = XLSheet.Range("A" & PartCount & ":C" & PartCount)
            XLRange.HorizontalAlignment = Excel.Constants.xlLeft
            XLRange.Merge()
            XLRange.FormulaR1C1 = DISPLAYTEXT("PartQCNameDev#") & " "
            XLRange.Font.Bold = True
            ' 2 is Excel's single-underline style.
            XLRange.Font.Underline = 2
            XLRange = XLSheet.Range("E" & PartCount & ":G" & PartCount)
            XLRange.Merge()
            XLRange.HorizontalAlignment = Excel.Constants.xlLeft
            XLRange.FormulaR1C1 = DISPLAYTEXT("PartQCQuesCom")
            XLRange.Font.Bold = True
            XLRange.Font.Underline = 2
            ' Row 6 holds the column labels. The first entry goes on row 9.
            PartCount += 3

            XLHeadNode = XDoc.DocumentElement.SelectSingleNode("userfeedback")
            If Not (XLHeadNode Is Nothing) Then
                For Each TempNode In XLHeadNode
                    Tstamp = TempNode.GetAttribute("time")

                    With XLSheet.Range("A" & PartCount & ":C" & PartCount)
                        .Merge()

                        unitID = TempNode.GetAttribute("unitid")

                        location = TempNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                        QCText = unitID

                        ' QCText starts as the raw unit ID and is replaced only in Case Else,
                        ' so the second Select Case still sees "P" or "" for presenter and
                        ' empty-unit rows.
                        Select Case QCText
                            Case "P"
                                .FormulaR1C1 = DISPLAYTEXT("PartQCPres") & " (" & Tstamp & "): " 'Presenter
                                .HorizontalAlignment = OfficeConst.xlleft
                            Case ""
                                .FormulaR1C1 = DISPLAYTEXT("PartQCTurn") & " (" & Tstamp & "): "
                                .HorizontalAlignment = OfficeConst.xlleft
                                .Font.Color = RGB(128, 128, 128)
                            Case Else
                                fName = "" : lName = ""
                                LocIndex = Array.IndexOf(Partlist.LocIndex, location)
                                If LocIndex <> -1 Then
                                    ' Array.IndexOf returns the first match, so if two
                                    ' participants at one location share a unit ID, the
                                    ' feedback is always credited to the first of them. The
                                    ' index is valid in Participant because UnitIDIndex is
                                    ' grown in step with it.
                                    xp = Array.IndexOf(Partlist.Location(LocIndex).UnitIDIndex, CInt(Val(unitID)))
                                    If xp <> -1 Then
                                        ' A name is found only when a header's stored text
                                        ' equals DISPLAYTEXT("FName") or DISPLAYTEXT("LName")
                                        ' exactly, so it depends on how FillPartInfo
                                        ' translated the header names.
                                        If Partlist.HeaderNameHash.Contains(DISPLAYTEXT("FName")) Then
                                            If Not (Partlist.Location(LocIndex).Participant(xp).Pfields(Partlist.HeaderNameHash(DISPLAYTEXT("FName"))) Is Nothing) Then
                                                If Partlist.Location(LocIndex).Participant(xp).Pfields(Partlist.HeaderNameHash(DISPLAYTEXT("FName"))) <> "" Then
                                                    fName = Partlist.Location(LocIndex).Participant(xp).Pfields(Partlist.HeaderNameHash(DISPLAYTEXT("FName")))
                                                End If
                                            End If
                                        End If
                                        If Partlist.HeaderNameHash.Contains(DISPLAYTEXT("LName")) Then
                                            If Not (Partlist.Location(LocIndex).Participant(xp).Pfields(Partlist.HeaderNameHash(DISPLAYTEXT("LName"))) Is Nothing) Then
                                                If Partlist.Location(LocIndex).Participant(xp).Pfields(Partlist.HeaderNameHash(DISPLAYTEXT("LName"))) <> "" Then
                                                    lName = Partlist.Location(LocIndex).Participant(xp).Pfields(Partlist.HeaderNameHash(DISPLAYTEXT("LName")))
                                                End If
                                            End If
                                        End If
                                        ' If both name fields are blank, the raw unit ID is
                                        ' kept. If only one is set, the result has a leading
                                        ' or trailing space.
                                        If Trim(fName & lName) <> "" Then
                                            QCText = fName & " " & lName
                                        End If
                                    End If
                                End If
                                ' AsCellText adds the apostrophe so feedback that starts with
                                ' "=" is shown as typed instead of run as a formula.
                                .FormulaR1C1 = AsCellText(QCText & " " & DISPLAYTEXT("PartQCSez") & "  (" & Tstamp & "): ")
                                .HorizontalAlignment = OfficeConst.xlleft
                                .Font.Color = RGB(0, 0, 255)
                        End Select
                    End With

                    'Insert the Question or Comment next to the date and name.
                    With XLSheet.Range("E" & PartCount & ":K" & PartCount + 1)
                        Select Case QCText
                            Case "P"
                                'Don't change the color
                            Case ""
                                .Font.Color = RGB(128, 128, 128)
                            Case Else
                                .Font.Color = RGB(0, 0, 255)
                        End Select

                        .HorizontalAlignment = OfficeConst.xlleft
                        .Merge()
                        ' Vertical tabs are removed. Other line breaks stay and wrap because
                        ' WrapText is set.
                        .FormulaR1C1 = AsCellText(TempNode.InnerText.Replace(vbVerticalTab, ""))
                        ' -4160 is Excel's top vertical alignment, so text in the two-row
                        ' merge starts level with the name beside it.
                        .VerticalAlignment = -4160
                        .WrapText = True
                    End With
                    PartCount += 3
                Next
            End If
        Else
            ' Row 7 carries the not-found message when there is no feedback to list.
            XLRange = XLSheet.Range("A7:I7")
            XLRange.HorizontalAlignment = Excel.Constants.xlLeft
            XLRange.Merge()
            XLRange.FormulaR1C1 = DISPLAYTEXT("PartQCNotFound")
            XLRange.Font.Bold = True
            XLRange.Font.ColorIndex = 9
        End If

        'setting the orientation and the center footer doesn't always work - this helps it always be set until this bug shows up.
        Try
            ' "&P" and "&N" are Excel footer codes for the page number and total page count.
            XLSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception
            e = ex
        End Try
        Try
            XLSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch
        End Try

        'Set page setup to print comments in place.
        XLSheet.PageSetup.PrintComments = Excel.XlPrintLocation.xlPrintInPlace

        'Put information into excel file about this report that can be accessed by Excel.
        XLSess.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, OfficeConst.msoPropertyTypeString, DISPLAYTEXT("PartQCPartQuesCom"))

        'set view for excel to gridlines off -- doing this because it looks nicer.
        XLSess.ActiveWindow.DisplayGridlines = False

        'if excel report is bundled then the file type needs to be .xls, otherwise let the user choose which file type to save as.
        If Bundled = True Then
            ' A bundled report is saved as .xls under the bundle number and closed without
            ' showing Excel. Otherwise Excel is made visible and left open for the user to
            ' save.
            XLSess.ActiveWorkbook._SaveAs(Filename:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            XLSess.ActiveWorkbook.Close()
            XLSess.Quit()
        Else
            XLSess.Visible = True
        End If

        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ' Ranges taken in the With blocks are never stored in variables, so the collection
        ' below is what lets the runtime drop them. Until every COM reference is gone, the
        ' Excel process can keep running.
        ReleaseCOMObjects(XLRange)
        ReleaseCOMObjects(XLSheet)
        ReleaseCOMObjects(XLSess)
        XLRange = Nothing : XLSheet = Nothing : XLSess = Nothing
        xlCurrentNode = Nothing : XLHeadNode = Nothing : TempNode = Nothing : XLChildNode = Nothing : XDoc = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Marks a value as a literal text constant so Excel shows it as entered instead of evaluating it.
    ''' </summary>
    Private Function AsCellText(ByVal Value As String) As String
        ' Excel hides a leading apostrophe and treats the rest as plain text.
        Return "'" & Value
    End Function
#End Region
End Module
