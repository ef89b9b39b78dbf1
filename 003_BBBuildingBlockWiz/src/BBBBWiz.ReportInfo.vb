' Turns a session's XML export into report data for this form: per-location, per-keypad response
' strings with correct counts and point totals, plus a participant roster grouped by location.
' FillReportInfo walks the questions node in document order. For each question it builds an answer
' map, reads the response timing and appends one ";"-terminated entry per keypad, then pads every
' keypad to the same number of entries using the "-;" blanks that GetBlankResponses builds.
' FillPartInfo resolves each participant field's element name to a display heading through
' m_oHeaderDefs, which InitValues fills along with its reverse table. Results also land in the
' sessionDate and m_iCTotal fields.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports BlackboardWiz.Classes

Partial Public Class BBBBWiz
	Inherits System.Windows.Forms.Form

#Region "Test"
''' <summary>
''' Appends to CurInfo, one element per distinct response location, and scores answers only when
''' Graded is True. Each PartResps(k).Responses ends up as a list like "2 c;-;3 i;" with one entry
''' per question, where "-" marks no answer; CTotal counts correct answers and PTotal sums points.
''' CurInfo must arrive as Nothing, because the local Location array that maps location text to
''' indexes is only created on that branch.
''' </summary>
Private Function FillReportInfo(ByRef CurInfo() As Structures.ReportInfo, ByRef XMLDoc As System.Xml.XmlDocument, ByVal Graded As Boolean) As Boolean

	' Set once per answer-map entry, so after the map loop it reflects only the last entry; True
	' means that entry is a C/I mark rather than a point weight.
	Dim DirectAnswers As Boolean
	Dim Correct(), MapString(), AnsIndex(,), AnsList(), AnswerList() As String
	Dim Resp(), Times() As String
	Dim Ans() As Integer
	Dim SpeedScore As Boolean
	Dim IsMultiple As Boolean
	Dim ans_tot As Integer
    Dim AnsPoints, Points As Double
    Dim Correct_Mult, PointsCorrect, Correct_Ans, Ans_Points As Integer
    Dim PointsIncorrect As Integer
    Dim CorrectMatrix() As Boolean
    Dim Val2 As Boolean
    Dim IgnoreZero As Boolean
	Dim MapIndex() As Integer
	Dim CorrectCeck As Integer
    Dim ansval, ansnum, i, total, j, ansKey As Integer
    Dim StartTime, EndTime As Long
    Dim ResponseCount, oldtotal, AnswerCorrect, respCount, LastResponse As Integer
    Dim TotalTime As Double
	Dim CorrectAnswerScore As Integer
    Dim Location() As String
    Dim SectNodes, AnswerNodes, ResponseNodes As System.Xml.XmlElement
    Dim oElement, oElem As System.Xml.XmlElement
    Dim TempString As String
    Dim sTempStr() As String
    Dim sDate As DateTime
    Dim ReportEnd As Integer
    ' Column 1 holds, per location, the end key plus 1 of the widest key range seen so far. Rows 1
    ' to 32 start at -1 and row 0 at 0, so the first response with an end of 0 or more sets the
    ' range. Rows run 0 to 32, so at most 33 locations fit.
    Dim LastQPos(,) As Integer

    ' Defaults that apply until a question supplies cvalue or ivalue; a value read from one
    ' question stays in force for later questions that omit the attribute.
    PointsCorrect = 100
    PointsIncorrect = 0
    IgnoreZero = False
    ReDim CorrectMatrix(50)
    ReDim LastQPos(32, 1)

    For i = 1 To 32
        LastQPos(i, 1) = -1
    Next i

    ' respCount is the 1-based ordinal of the current question within this node and advances for
    ' every child, including type "M" ones that are otherwise skipped.
    SectNodes = XMLDoc.DocumentElement.SelectSingleNode("questions")

    If SectNodes Is Nothing = False Then
        respCount = 1
        For Each oElement In SectNodes.ChildNodes
            Val2 = False

            If oElement.GetAttribute("zerobased") = "True" Then
                IgnoreZero = True
            Else
                IgnoreZero = False
            End If

            ' An unparsable ivalue falls back to 0, and an unparsable cvalue falls back to 100.
            If oElement.GetAttribute("ivalue") <> "" Then
                Try
                    PointsIncorrect = Integer.Parse(oElement.GetAttribute("ivalue"))
                Catch myEx As Exception
                    PointsIncorrect = 0
                End Try

            End If

            If oElement.GetAttribute("cvalue") <> "" Then
                Try
                    PointsCorrect = Integer.Parse(oElement.GetAttribute("cvalue"))
                Catch myEx As Exception
                    PointsCorrect = 100
                End Try
            End If

            ' Questions of type "M" add no entries here, but they still take a question position
            ' through respCount. When a location later answers another question, the padding step
            ' gives each of its keypads a blank entry for them.
            If oElement.GetAttribute("type") <> "M" Then


                Try
                    ' The speed attribute turns on time-scaled scoring; missing or non-Boolean
                    ' text leaves it off.
                    Val2 = CBool(oElement.GetAttribute("speed"))
                Catch myEx As Exception
                    Val2 = False
                End Try

                AnswerNodes = oElement.SelectSingleNode("date")
                Try
                    ' A missing date node or unparsable text stores the default Date value
                    ' instead.
                    sessionDate = Date.Parse(AnswerNodes.InnerText)
                Catch myEx As Exception
                    sessionDate = New Date()
                End Try

                AnswerNodes = oElement.SelectSingleNode("answers")
                ReDim Ans(Val(AnswerNodes.GetAttribute("count")) - 1)

                ' Builds a space-separated answer map indexed by choice number minus 1: "C" or "I"
                ' for marked answers, the number itself for point-weighted answers, and "0" for
                ' anything else. For example, values correct, incorrect, 5 give the map C, I, 5.
                TempString = ""
                For Each oElem In AnswerNodes
                    Select Case LCase(oElem.GetAttribute("value"))
                        Case "incorrect"
                            TempString = TempString & "I "
                            DirectAnswers = True
                        Case "correct"
                            TempString = TempString & "C "
                            DirectAnswers = True
                        Case Else
                            If IsNumeric(oElem.GetAttribute("value")) = True Then
                                TempString = TempString & oElem.GetAttribute("value") & " "
                            Else
                                TempString = TempString & "0 "
                            End If
                            DirectAnswers = False
                    End Select
                Next

                MapString = Split(RTrim(TempString), " ")
                ' oldtotal counts questions whose last answer-map entry was a C/I mark; it becomes
                ' m_iCTotal at the end.
                If DirectAnswers = True Then oldtotal = oldtotal + 1

                ReDim Times(0)
                ResponseNodes = oElement.SelectSingleNode("responses")

                Try
                    ' Missing or non-numeric times become 0. TotalTime, the window that speed
                    ' scaling divides by, is only refreshed for speed questions.
                    StartTime = CType(ResponseNodes.GetAttribute("starttime"), Long)
                Catch
                    StartTime = 0
                End Try

                Try
                    EndTime = CType(ResponseNodes.GetAttribute("endtime"), Long)
                Catch
                    EndTime = 0
                End Try

                If Val2 = True Then
                    TotalTime = EndTime - StartTime
                End If

                For Each ResponseNodes In oElement.SelectSingleNode("responses")
                    If ResponseNodes.Name = "times" Then
                        ' Press times are the text after the last comma, split on ";", so Times(n)
                        ' pairs with AnswerList(n) for the n-th keypad of the range.
                        Times = Split(ResponseNodes.InnerText.Substring(ResponseNodes.InnerText.LastIndexOf(",") + 1), ";")
                    End If
                Next

                For Each ResponseNodes In oElement.SelectSingleNode("responses")
                    If ResponseNodes.Name = "response" Then
                        ' Finds or creates the CurInfo slot for this response's location and
                        ' counts the question against it; a new location starts at QuesCount 0 and
                        ' is counted to 1 here.
                        If CurInfo Is Nothing = True Then
                            ReDim CurInfo(0)
                            ReDim Location(0)
                            i = 0
                            CurInfo(i).QuesCount += 1
                            Location(i) = ResponseNodes.GetAttribute("location")
                            CurInfo(i).Location = Location(i)
                        Else
                            i = Array.IndexOf(Location, ResponseNodes.GetAttribute("location"))
                            If i = -1 Then
                                ReDim Preserve CurInfo(UBound(CurInfo) + 1)
                                i = UBound(CurInfo)
                                ReDim Preserve Location(i)
                                Location(i) = ResponseNodes.GetAttribute("location")
                                CurInfo(i).Location = Location(i)

                            End If

                            CurInfo(i).QuesCount += 1
                        End If

                        ' Same layout as the times node: the answers after the last comma, one per
                        ' keypad in StartKey to EndKey order.
                        AnswerList = Split(ResponseNodes.InnerText.Substring(ResponseNodes.InnerText.LastIndexOf(",") + 1), ";")

                        ' The first response for a location, or one whose end key lies beyond
                        ' every earlier one, redefines StartKey and EndKey. It also grows
                        ' PartResps with Preserve to end + 2 slots, keeping strings already built.
                        ' For example, end 9 and then end 14 takes PartResps from 0..10 to 0..15.
                        If (Val(ResponseNodes.GetAttribute("end"))) + 1 > LastQPos(i, 1) Then
                            CurInfo(i).Location = ResponseNodes.GetAttribute("location")
                            CurInfo(i).StartKey = Val(ResponseNodes.GetAttribute("start"))
                            CurInfo(i).EndKey = Val(ResponseNodes.GetAttribute("end"))
                            CurInfo(i).HasResponses = True
                            ReDim Preserve CurInfo(i).PartResps(Val(ResponseNodes.GetAttribute("end")) + 1)
                            LastQPos(i, 1) = (Val(ResponseNodes.GetAttribute("end"))) + 1
                        End If

                        ' Pads a location that missed earlier questions. For example, a location
                        ' first answering question 3 has QuesCount 1 while respCount is 3, so each
                        ' key in its range gets two "-;" entries and QuesCount becomes 3.
                        If CurInfo(i).QuesCount <> respCount Then
                            j = CurInfo(i).StartKey
                            For total = 0 To CurInfo(i).EndKey - CurInfo(i).StartKey
                                CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & GetBlankResponses(respCount - CurInfo(i).QuesCount)
                                j += 1
                            Next total
                            CurInfo(i).QuesCount = respCount
                        End If

                        j = CurInfo(i).StartKey

                        ' total is the offset into AnswerList and Times, while j walks the key
                        ' numbers from StartKey; exactly one entry is appended per key for this
                        ' question.
                        For total = 0 To CurInfo(i).EndKey - CurInfo(i).StartKey
                            Select Case oElement.GetAttribute("type")
                                ' Types E and F keep the raw answer text ungraded; keys past the
                                ' end of the answer list get "-".
                                Case "E", "F"
                                    If total <= UBound(AnswerList) Then
                                        CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & AnswerList(total) & ";"
                                    Else
                                        CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & "-;"
                                    End If
                                Case "M"
                                    CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & "-;"
                                Case Else

                                    ' A single-character answer is one choice, and a longer
                                    ' numeric answer is read as several digit choices. Empty,
                                    ' missing or non-numeric answers become "-".
                                    If total <= UBound(AnswerList) AndAlso IsNumeric(AnswerList(total)) Then
                                        If Len(AnswerList(total)) = 1 Then
                                            ansval = CType(AnswerList(total), Long)
                                            ' Converts the key digit to a 1-based choice number.
                                            ' Without zerobased, 0 means choice 10 and 3 stays 3;
                                            ' with zerobased every digit shifts up, so 0 becomes 1
                                            ' and 3 becomes 4.
                                            If ansval = 0 And Not IgnoreZero Then
                                                ansval = 10
                                            ElseIf IgnoreZero Then
                                                ansval += 1
                                            End If

                                            If Not Graded Then
                                                CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & ansval & ";"
                                            Else
                                                ' Choices beyond the answer map are recorded without
                                                ' a mark and score nothing.
                                                If (ansval - 1) <= UBound(MapString) Then
                                                    Select Case MapString(ansval - 1)
                                                        Case "I"

                                                            CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & ansval & " i;"
                                                            AnswerCorrect = PointsIncorrect

                                                            ' Speed scaling keeps the share of the window left
                                                            ' at press time. For example, with start 1000 and
                                                            ' end 11000 (TotalTime 10000), a press at 3500 gives
                                                            ' 7500/10000 × 100, which rounds to 75. A press
                                                            ' before StartTime keeps full points, a zero
                                                            ' TotalTime or a value outside the window gives 0,
                                                            ' and non-positive points such as a negative ivalue
                                                            ' are never scaled.
                                                            If Val2 AndAlso StartTime <= CType(Times(total), Long) And AnswerCorrect > 0 Then
                                                                Points = EndTime - CType(Times(total), Long)
                                                                If TotalTime > 0 And Points <= TotalTime Then
                                                                    AnswerCorrect = System.Math.Round((Points / TotalTime) * AnswerCorrect, MidpointRounding.AwayFromZero)
                                                                Else
                                                                    AnswerCorrect = 0
                                                                End If
                                                            End If
                                                            CurInfo(i).PartResps(j).PTotal += AnswerCorrect
                                                        Case "C"
                                                            CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & ansval & " c;"
                                                            CurInfo(i).PartResps(j).CTotal += 1
                                                            AnswerCorrect = PointsCorrect
                                                            If Val2 AndAlso StartTime <= CType(Times(total), Long) And AnswerCorrect > 0 Then
                                                                Points = EndTime - CType(Times(total), Long)
                                                                If TotalTime > 0 And Points <= TotalTime Then
                                                                    AnswerCorrect = System.Math.Round((Points / TotalTime) * AnswerCorrect, MidpointRounding.AwayFromZero)
                                                                Else
                                                                    AnswerCorrect = 0
                                                                End If
                                                            End If
                                                            CurInfo(i).PartResps(j).PTotal += AnswerCorrect

                                                        Case Else
                                                            ' A numeric map entry gives the points for that
                                                            ' choice. It is marked "c" and scaled by speed like
                                                            ' a C answer, but it does not add to CTotal.
                                                            AnswerCorrect = Val(MapString(ansval - 1))
                                                            CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & ansval & " c;"
                                                            If Val2 AndAlso StartTime <= CType(Times(total), Long) And AnswerCorrect > 0 Then
                                                                Points = EndTime - CType(Times(total), Long)
                                                                If TotalTime > 0 And Points <= TotalTime Then
                                                                    AnswerCorrect = System.Math.Round((Points / TotalTime) * AnswerCorrect, MidpointRounding.AwayFromZero)
                                                                Else
                                                                    AnswerCorrect = 0
                                                                End If
                                                            End If
                                                            CurInfo(i).PartResps(j).PTotal += AnswerCorrect
                                                    End Select
                                                Else
                                                    CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & ansval & ";"
                                                End If
                                            End If
                                        Else
                                            'Multiple answer or true if all are correct
                                            TempString = ""
                                            ' Clears the per-answer record of which choices were
                                            ' already counted, so a repeated digit within one
                                            ' answer scores a C choice only once.
                                            For ansnum = 1 To 50
                                                CorrectMatrix(ansnum) = False
                                            Next

                                            For ansval = 1 To Len(AnswerList(total))
                                                ' Each digit is one choice; 0 means 10, and
                                                ' zerobased is not applied on this path.
                                                ansnum = Val(Mid(AnswerList(total), ansval, 1))

                                                If ansnum = 0 Then
                                                    ansnum = 10
                                                End If

                                                If Not Graded Then
                                                    TempString = TempString & ansnum & ","
                                                Else
                                                    If ansnum - 1 <= UBound(MapString) Then
                                                        Select Case MapString(ansnum - 1)
                                                            Case "I"
                                                                DirectAnswers = True
                                                                TempString = TempString & ansnum & " i,"
                                                                AnswerCorrect = PointsIncorrect
                                                                If Val2 AndAlso StartTime <= CType(Times(total), Long) And AnswerCorrect > 0 Then
                                                                    Points = EndTime - CType(Times(total), Long)
                                                                    If TotalTime > 0 And Points <= TotalTime Then
                                                                        AnswerCorrect = System.Math.Round((Points / TotalTime) * AnswerCorrect, MidpointRounding.AwayFromZero)
                                                                    Else
                                                                        AnswerCorrect = 0
                                                                    End If
                                                                End If
                                                                CurInfo(i).PartResps(j).PTotal += AnswerCorrect
                                                            Case "C"
                                                                DirectAnswers = True
                                                                ' A repeated correct choice, such as "11", is marked
                                                                ' "1 c,1 i" and scores only once.
                                                                If CorrectMatrix(ansnum) = False Then
                                                                    TempString = TempString & ansnum & " c,"
                                                                    AnswerCorrect = PointsCorrect
                                                                    If Val2 AndAlso StartTime <= CType(Times(total), Long) And AnswerCorrect > 0 Then
                                                                        Points = EndTime - CType(Times(total), Long)
                                                                        If TotalTime > 0 And Points <= TotalTime Then
                                                                            AnswerCorrect = System.Math.Round((Points / TotalTime) * AnswerCorrect, MidpointRounding.AwayFromZero)
                                                                        Else
                                                                            AnswerCorrect = 0
                                                                        End If
                                                                    End If
                                                                    CurInfo(i).PartResps(j).PTotal += AnswerCorrect
                                                                Else
                                                                    TempString = TempString & ansnum & " i,"
                                                                End If
                                                            Case Else
                                                                DirectAnswers = False
                                                                TempString = TempString & ansnum & ","
                                                                AnswerCorrect = Val(MapString(ansnum - 1))
                                                                If Val2 AndAlso StartTime <= CType(Times(total), Long) And AnswerCorrect > 0 Then
                                                                    Points = EndTime - CType(Times(total), Long)
                                                                    If TotalTime > 0 And Points <= TotalTime Then
                                                                        AnswerCorrect = System.Math.Round((Points / TotalTime) * AnswerCorrect, MidpointRounding.AwayFromZero)
                                                                    Else
                                                                        AnswerCorrect = 0
                                                                    End If
                                                                End If
                                                                CurInfo(i).PartResps(j).PTotal += AnswerCorrect
                                                        End Select
                                                        CorrectMatrix(ansnum) = True
                                                    End If
                                                End If
                                            Next

                                            ' A multi-choice answer adds one to CTotal only when
                                            ' no digit got an "i" mark and the last map entry
                                            ' consulted was a C/I mark. For example, with the map
                                            ' C, I, C the answer "13" gives "1 c,3 c" and counts,
                                            ' while "12" gives "1 c,2 i" and does not. InStr
                                            ' returns 0 when there is no match, which is what the
                                            ' comparison with Nothing tests.
                                            If Graded And DirectAnswers = True Then
                                                If InStr(TempString, "i") = Nothing Then
                                                    CurInfo(i).PartResps(j).CTotal += 1
                                                End If
                                            End If
                                            ' Drops the trailing comma, so the digits are
                                            ' comma-separated inside one ";"-terminated entry.
                                            If Len(TempString) > 0 Then TempString = Strings.Left(TempString, (Len(TempString) - 1))
                                            CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & TempString & ";"
                                        End If
                                    Else
                                        CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & "-;"
                                    End If

                            End Select

                            j += 1
                        Next

                        For total = 0 To UBound(CurInfo)
                            If total <> i AndAlso CurInfo(total).QuesCount <> respCount Then
                                j = CurInfo(total).StartKey
                                For ansnum = 0 To CurInfo(total).EndKey - CurInfo(total).StartKey
                                    j += 1
                                Next
                            End If
                        Next
                    End If
                Next
            End If

            ' Advances for every question child, whether answered or not.
            respCount += 1
        Next

    End If

    ' After all questions, respCount becomes the highest QuesCount of any location.
    respCount = 0

    ' CurInfo stays Nothing when no question had a response, and then nothing is padded.
    If CurInfo Is Nothing = False Then
        For i = 0 To UBound(CurInfo)
            If CurInfo(i).QuesCount > respCount Then
                respCount = CurInfo(i).QuesCount
            End If
        Next

        For i = 0 To UBound(CurInfo)
            For j = 0 To UBound(CurInfo(i).PartResps)
                AnsList = Split(CurInfo(i).PartResps(j).Responses, ";")
                ' Splitting a ";"-terminated list yields one more element than there are entries,
                ' so UBound equals the entry count. For example, with respCount 5, "2 c;-;"
                ' (UBound 2) gets three "-;" added. Slots outside a location's key range are
                ' padded the same way.
                If UBound(AnsList) < respCount Then
                    ReportEnd = respCount - UBound(AnsList)
                    For total = 1 To ReportEnd
                        CurInfo(i).PartResps(j).Responses = CurInfo(i).PartResps(j).Responses & "-;"
                    Next total
                End If
            Next
        Next
    End If

    ' Exposes the count of C/I-marked questions gathered above.
    m_iCTotal = oldtotal
    ' Always returns True.
    Return True

    End Function

    ''' <summary>
    ''' Builds NumResponses blank "-;" entries; zero or a negative count gives an empty string.
    ''' </summary>
    Public Function GetBlankResponses(ByVal NumResponses As Integer) As String

        Dim i As Integer
        Dim ReturnString As String = ""

        For i = 1 To NumResponses
            ReturnString &= "-;"
        Next
        Return ReturnString
    End Function

    ''' <summary>
    ''' Fills PartList from the participantlist node: header items become ordered columns, and each
    ''' participant is stored under its location with one field slot per column. Returns False, and
    ''' sets HasParticipants to False, when the node is missing or has no children.
    ''' </summary>
    Private Function FillPartInfo(ByRef PartList As Structures.ParticipantList, ByRef XMLDoc As System.Xml.XmlDocument) As Boolean
        Dim HasParticipants As Boolean = True
        Dim LocIndex As Integer
        Dim HeadNode As System.Xml.XmlElement
        Dim PartNode As System.Xml.XmlElement
        Dim ParticipantInfo As System.Xml.XmlElement
        Dim HeadItems As System.Xml.XmlElement
        Dim UnitIndex As Integer
        Dim ParticipantIndex As Integer
        Dim HItemIndex As Integer

        Dim sHeadDefName As String
        PartList.Init()

        ParticipantInfo = XMLDoc.DocumentElement.SelectSingleNode("participantlist")

        If ParticipantInfo Is Nothing = False Then
            If ParticipantInfo.HasChildNodes = True Then
                HItemIndex = 0

                ' A header's position is its column index. HeaderIndex, HeaderTypes and
                ' HeaderNameHash stay parallel, so HeaderNameHash(name) addresses Pfields.
                HeadItems = ParticipantInfo.SelectSingleNode("headeritems")

                For Each HeadNode In HeadItems
                    PartList.HeaderIndex.Add(HeadNode.InnerText)
                    PartList.HeaderTypes.Add(HeadNode.GetAttribute("type"))
                    PartList.HeaderNameHash.Add(HeadNode.InnerText, HItemIndex)
                    HItemIndex = HItemIndex + 1
                Next

                HeadItems = ParticipantInfo.SelectSingleNode("participants")

                ' Locations are numbered in first-seen order; LocIndex holds the location text,
                ' and Location holds the matching participant group at the same index.
                For Each PartNode In HeadItems
                    If PartList.LocIndex Is Nothing = True Then
                        ReDim Preserve PartList.LocIndex(0)
                        ReDim Preserve PartList.Location(0)
                        PartList.LocIndex(0) = PartNode.GetAttribute("location")
                        LocIndex = 0
                    Else
                        LocIndex = Array.IndexOf(PartList.LocIndex, PartNode.GetAttribute("location"))
                        If LocIndex = -1 Then
                            LocIndex = UBound(PartList.LocIndex) + 1
                            ReDim Preserve PartList.LocIndex(LocIndex)
                            ReDim Preserve PartList.Location(LocIndex)
                            PartList.LocIndex(LocIndex) = PartNode.GetAttribute("location")

                        End If
                    End If

                    ' Participant and UnitIDIndex grow together, so one index addresses both;
                    ' Pfields gets one slot per header item.
                    If PartList.Location(LocIndex).Participant Is Nothing = True Then
                        ReDim Preserve PartList.Location(LocIndex).Participant(0)
                        ReDim Preserve PartList.Location(LocIndex).UnitIDIndex(0)
                        ReDim Preserve PartList.Location(LocIndex).Participant(0).Pfields(PartList.HeaderNameHash.Count - 1)
                        ParticipantIndex = 0
                    Else
                        ParticipantIndex = UBound(PartList.Location(LocIndex).Participant) + 1
                        ReDim Preserve PartList.Location(LocIndex).Participant(ParticipantIndex)
                        ReDim Preserve PartList.Location(LocIndex).UnitIDIndex(ParticipantIndex)
                        ReDim Preserve PartList.Location(LocIndex).Participant(ParticipantIndex).Pfields(PartList.HeaderNameHash.Count - 1)
                    End If

                    PartList.Location(LocIndex).Participant(ParticipantIndex).ID = PartNode.GetAttribute("id")
                    ' Val yields 0 for a missing or non-numeric unitid.
                    PartList.Location(LocIndex).Participant(ParticipantIndex).UnitID = Val(PartNode.GetAttribute("unitid"))
                    PartList.Location(LocIndex).UnitIDIndex(ParticipantIndex) = PartList.Location(LocIndex).Participant(ParticipantIndex).UnitID


                    For Each HeadNode In PartNode

                        'If it is a known header def then set its definition here
                        'If no specific header def can be found then it is the name attribute of the field node.
                        If m_oHeaderDefs.Contains(HeadNode.Name) = True Then
                            sHeadDefName = m_oHeaderDefs(HeadNode.Name)
                        Else
                            sHeadDefName = HeadNode.GetAttribute("name")
                        End If


                        ' The resolved heading has to match a header item's text to find its
                        ' column. For example, a firstname element resolves to "First Name", so
                        ' that text must appear in headeritems. With m_oHeaderDefs empty, every
                        ' field falls back to its name attribute.
                        UnitIndex = PartList.HeaderNameHash(sHeadDefName)
                        PartList.Location(LocIndex).Participant(ParticipantIndex).Pfields(UnitIndex) = HeadNode.InnerText
                    Next
                Next
            Else
                HasParticipants = False
            End If
        Else
            HasParticipants = False
        End If

        PartList.HasParticipants = HasParticipants

        ParticipantInfo = Nothing
        PartNode = Nothing
        HeadNode = Nothing
        HeadItems = Nothing

        Return HasParticipants
    End Function

#End Region

	''' <summary>
	''' Fills the element-name-to-heading table used by FillPartInfo, together with its reverse.
	''' Each table is filled only while it is empty, so repeated calls add no duplicates.
	''' </summary>
	Public Sub InitValues()
		If m_oHeaderDefs.Count = 0 Then
			m_oHeaderDefs.Add("location", "Location")
			m_oHeaderDefs.Add("unitid", "Device #")
			m_oHeaderDefs.Add("firstname", "First Name")
			m_oHeaderDefs.Add("lastname", "Last Name")
			m_oHeaderDefs.Add("weight", "Voting Weight")
			m_oHeaderDefs.Add("company", "Company")
			m_oHeaderDefs.Add("title", "Title")
			m_oHeaderDefs.Add("address1", "Address 1")
			m_oHeaderDefs.Add("address2", "Address 2")
            m_oHeaderDefs.Add("city", "City")
            m_oHeaderDefs.Add("stateprovince", "State/Province")
            m_oHeaderDefs.Add("zippostalcode", "Zip/Postal Code")
            m_oHeaderDefs.Add("country", "Country")
            m_oHeaderDefs.Add("phone1", "Phone")
            m_oHeaderDefs.Add("mobile", "Mobile")
            m_oHeaderDefs.Add("fax", "Fax")
            m_oHeaderDefs.Add("email", "Email")
            m_oHeaderDefs.Add("department", "Department")
            m_oHeaderDefs.Add("id", "Student ID")
		End If
		' Reverse of m_oHeaderDefs, mapping a heading back to its element name; an entry added to
		' one table needs its counterpart here to keep the two in step.
		If m_oHeaderFieldDefs.Count = 0 Then
			m_oHeaderFieldDefs.Add("Location", "location")
			m_oHeaderFieldDefs.Add("Device #", "unitid")
			m_oHeaderFieldDefs.Add("First Name", "firstname")
			m_oHeaderFieldDefs.Add("Last Name", "lastname")
			m_oHeaderFieldDefs.Add("Voting Weight", "weight")
            m_oHeaderFieldDefs.Add("Company", "company")
            m_oHeaderFieldDefs.Add("Title", "title")
            m_oHeaderFieldDefs.Add("Address 1", "address1")
            m_oHeaderFieldDefs.Add("Address 2", "address2")
            m_oHeaderFieldDefs.Add("City", "city")
            m_oHeaderFieldDefs.Add("State/Province", "stateprovince")
            m_oHeaderFieldDefs.Add("Zip/Postal Code", "zippostalcode")
            m_oHeaderFieldDefs.Add("Country", "country")
            m_oHeaderFieldDefs.Add("Phone", "phone1")
            m_oHeaderFieldDefs.Add("Mobile", "mobile")
            m_oHeaderFieldDefs.Add("Fax", "fax")
            m_oHeaderFieldDefs.Add("Email", "email")
            m_oHeaderFieldDefs.Add("Department", "department")
            m_oHeaderFieldDefs.Add("Student ID", "id")

        End If
	End Sub
End Class
