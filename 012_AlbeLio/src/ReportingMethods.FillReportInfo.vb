' Builds report rows, one for each location and keypad key, from a session XML document, and
' accumulates correct counts, points and percentages as it goes. It first reads the attendance of
' each participant. Then, for each question, it turns the answer list into tokens, reads the
' per-key timing lists, and walks every response element. Each key slot's Responses string gains
' one ";"-terminated token per question: the raw answer, or when graded the answer followed by "
' c", " i" or a blank mark, and "-" where nothing was answered. CurInfo gains one entry per
' distinct location. TPReportsOther.m_TotPercentCorrect collects per-question ratios,
' m_dAvgPerCorrect the overall ratio, and m_iCTotal the count of gradable questions. After the
' loop, every row is padded to the same number of tokens, and blank tokens are put in front for
' M-question responses that arrived before any location existed.
Option Strict Off
Option Explicit On

#Region "Imports"
Imports System.Xml
Imports Microsoft.Office.Interop
#End Region

Partial Public Module ReportingMethods

#Region "Question Information Helper Structure"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '               Filling Data Objects Methods
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    'Returns true if CurInfo was used to return report information
    Public Function FillReportInfo(ByRef CurInfo() As TPReportsOther.ReportInfo, ByRef XMLDoc As XmlDocument, ByVal Graded As Boolean, Optional ByVal ShowPoints As Boolean = False) As Boolean
        ' Index of the current response's location in both CurInfo and the local Location list.
        ' For M questions the lookup is skipped, so they reuse whatever index the previous
        ' response left here.
        Dim iKeyIDX As Integer 'Index to use for IN Arrays

        Dim tmpAttendance As Boolean   ' Student Attedance 
        Dim UseKeywords As Boolean   ' Does the current question use keywords?
        Dim Keywords() As String   ' Used to break apart the keywords and values
        ' Marks which choice numbers a multi-digit response has already picked, indexed by choice
        ' number. A second pick of the same correct choice is marked incorrect instead of scoring
        ' again.
        Dim MultiChar(50) As Boolean
        Dim MCHoriz As Boolean
        Dim MCEnd As Boolean
        ' Choice number decoded from one response digit. In zero-based questions it is the digit
        ' plus one; otherwise it is the digit itself, with 0 read as 10.
        Dim iNumVal As Integer
        Dim tmpString As String
        Dim tmpPos As Integer

        Dim sTempRecord As String   ' String making up the answers so far
        Dim chSep() As String   ' Temp string array used to break apart the response
        Dim chAnswers() As String   ' Values of the answers of the current question
        Dim chTimeEnd As String   ' used to figure out the end time for the teams report
        Dim dTempTimeEnd As Boolean   ' Does the current question score by response speed?
        Dim lStartTime As Long  ' Start Time of question
        Dim lEndTime As Long    ' End Time of question
        ' Length of the question's open window (endtime minus starttime), used as the denominator
        ' when points are scaled by speed.
        Dim dTotalTime As Double
        Dim lPoints As Long     ' Number of points awarded for answer
        ' Point settings of the current question taken from its cvalue and ivalue attributes;
        ' CPoints and IPoints say whether each value was actually given.
        Dim tmpQuesPointInfo As QuesPointInfo
        Dim iChar As Integer    ' "Character" in the string
        Dim rightVariable As String   ' Name of Variable user types to assign keywords
        Dim chKeywords() As String ' Holds a series of keywords
        Dim PointsUsed As Integer   ' Make sure that some of the questions where not points were not
        ' assigned points are not figured in(ie iavg)
        Dim iKeywordIDX As Integer
        Dim iEndPos As Integer
        Dim iNumCorrectAttempts As Integer
        Dim iNumTotalAttempts As Integer
        Dim tmpNode As XmlElement
        Dim iTeamIncorrectIndex As Integer
        Dim blnItemFound As Boolean
        Dim xmlPartNodeColl As XmlNodeList
        Dim xmlPartNode As XmlElement
        Dim xmlQuestionNodeColl As XmlElement
        Dim xmlQuestionNode As XmlElement
        Dim xmlResponseNodeColl As XmlNodeList
        Dim xmlResponseNode As XmlElement
        Dim xmlAnswerNodeColl As XmlNodeList
        Dim xmlAnswerNode As XmlElement
        Dim iCorrectIndex As Integer
        Dim iIncorrectIndex As Integer
        Dim dResponseTimeEnd As Double
        Dim dResponseTimeStart As Double
        Dim dEndTime As Double
        Dim strResposeNodeID As String
        Dim ZeroBasedMC As Boolean
        Dim dNewPoints As Double
        ' One entry per "times" child of the question's responses, each holding per-key
        ' timestamps; entry N is read while processing the Nth response that gets handled.
        Dim arrResponseTimes() As ResponseTimes
        Dim ResponseTimeIDX As Integer
        Dim arrTempString() As String
        ' Presence flag per participant position, where True means present. Positions past the end
        ' of the array fail the attendance checks, so their answers are not counted as attempts.
        Dim BlankAttendance() As Boolean

        ' True when the keyword value is a number, in which case a keyword match awards that many
        ' points.
        Dim PutResps As Boolean

        Dim tmpInt As Integer

        ' Counts the questions that have gradable answer data and are neither E nor M; it is
        ' published as m_iCTotal at the end.
        Dim totalCount As Integer
        Dim tempCorrectPercent As Double

        Dim Answer As String

        Dim id As Integer

        ' iTemp is the offset of a key from StartKey; iKeySTemp is the matching PartResps slot,
        ' StartKey + iTemp.
        Dim iTemp As Integer
        Dim iKeySTemp As Integer
        ' Running position across all keys of the current question, in response order. It serves
        ' as the participant index into BlankAttendance and restarts at 0 for each question.
        Dim iTeamIncorrect As Integer
        ' Zero-based position of the current question among all questions, E and M included; it
        ' indexes m_TotPercentCorrect.
        Dim iPoints As Integer
        ' Location names with line breaks removed, kept parallel to CurInfo so that Array.IndexOf
        ' gives a location's CurInfo index.
        Dim Location() As String
        Dim tmpChar As String
        Dim dLetterPoints As Double
        Dim iPadCount As Integer
        Dim iPart As Integer
        Dim NumOfQues As Integer
        ' iPCorrect and iPTotalAttempts add up each question's correct and total attempts to give
        ' the overall average at the end.
        Dim iPCorrect As Integer
        Dim iPTotalAttempts As Integer = 0

        'Used to set the percent correct totals in the question response summary
        ReDim TPReportsOther.m_TotPercentCorrect(0)


        Dim SaveCurPosition As Integer
        ' Column 1 holds, per location index, the PartResps width (end key + 1) reached so far;
        ' column 0 is never read.
        Dim SaveLocationInfo(,) As Integer
        Dim NumLocations As Integer
        Dim MaxRemainder As Integer


        ' Number of M-question response children met while CurInfo was still Nothing; that many
        ' blank tokens are put in front of every slot at the end.
        Dim missing_resp_count As Integer

        ' Overall counters start at zero. If the final division throws, m_dAvgPerCorrect keeps
        ' this 0.
        iPCorrect = 0
        iNumTotalAttempts = 0
        iNumCorrectAttempts = 0
        TPReportsOther.m_dAvgPerCorrect = 0

        ' ReturnNumOfLocs decides how many location rows the width table has, so every location
        ' index met later must fit within it.
        NumLocations = ReturnNumOfLocs(XMLDoc)


        ReDim SaveLocationInfo(NumLocations, 1)

        ' Rows 1 to NumLocations start at -1 while row 0 keeps its default 0. Either way, the
        ' first response at a location with an end key of 0 or more always passes the width check
        ' further down.
        For id = 1 To NumLocations
            SaveLocationInfo(id, 1) = -1
        Next

        id = 0

        tmpNode = XMLDoc.DocumentElement.SelectSingleNode("participantlist").SelectSingleNode("participants")
        ' Sized from the participants' count attribute, so the list has count entries indexed 0 to
        ' count-1; an entry is set for each participant element in document order.
        ReDim BlankAttendance(Val(tmpNode.GetAttribute("count")) - 1)


        ' A missing or empty attendance attribute counts as present. Any other value goes through
        ' CBool, so text such as "False" marks that position absent.
        For Each tmpNode2 As XmlElement In tmpNode
            If (tmpNode2.HasAttribute("attendance")) Then
                If (tmpNode2.GetAttribute("attendance")) <> "" Then
                    BlankAttendance(id) = CBool(tmpNode2.GetAttribute("attendance"))
                Else
                    BlankAttendance(id) = True
                End If
            Else
                BlankAttendance(id) = True
            End If
            id = id + 1
        Next

        tmpNode = Nothing


        'Get all the questions and use if they are not Essay or Multi choice questions  
        xmlQuestionNodeColl = XMLDoc.DocumentElement.SelectSingleNode("questions")
        ' Without a questions element, the whole per-question pass is skipped; only the final
        ' padding and the published totals run.
        If Not xmlQuestionNodeColl Is Nothing Then
            ' Counts the questions already processed that add a column (types other than E and M).
            ' It is the number of tokens each row should hold before the current question's token
            ' is added.
            NumOfQues = 0
            For Each xmlQuestionNode In xmlQuestionNodeColl.ChildNodes
                ' A zerobased value that is missing or empty means choices are numbered from 1,
                ' with key 0 standing for choice 10.
                If (xmlQuestionNode.HasAttribute("zerobased")) Then
                    If (xmlQuestionNode.GetAttribute("zerobased")) <> "" Then
                        ZeroBasedMC = CBool(xmlQuestionNode.GetAttribute("zerobased"))
                    Else
                        ZeroBasedMC = False
                    End If
                Else
                    ZeroBasedMC = False
                End If
                ' Point settings are skipped for E and M questions. Init runs for every other
                ' question, so no point values carry over from the previous question.
                If xmlQuestionNode.GetAttribute("type") <> "E" And xmlQuestionNode.GetAttribute("type") <> "M" Then
                    tmpQuesPointInfo.Init()
                    ' Points are read only when both cvalue and ivalue exist. Within that, an
                    ' empty value leaves its flag False, so the defaults apply later: 100 points
                    ' for correct, nothing for incorrect.
                    If xmlQuestionNode.HasAttribute("cvalue") And xmlQuestionNode.HasAttribute("ivalue") Then
                        If xmlQuestionNode.GetAttribute("cvalue") <> "" Then
                            tmpQuesPointInfo.CVal = Val(xmlQuestionNode.GetAttribute("cvalue"))
                            tmpQuesPointInfo.CPoints = True
                        End If
                        If xmlQuestionNode.GetAttribute("ivalue") <> "" Then
                            tmpQuesPointInfo.IVal = Val(xmlQuestionNode.GetAttribute("ivalue"))
                            tmpQuesPointInfo.IPoints = True
                        End If
                    End If
                End If
                ' Start with no keywords and no attempts outstanding
                UseKeywords = False
                ' Attempt counts and the speed flag are per question; only their sums carry over,
                ' through iPCorrect and iPTotalAttempts.
                iNumTotalAttempts = 0
                iNumCorrectAttempts = 0
                dTempTimeEnd = False
                If xmlQuestionNode.GetAttribute("type") = "F" Then
                    ' For F questions the keywords element text is split on ";" into the list that
                    ' CheckKeywords matches responses against.
                    Keywords = Split(xmlQuestionNode.SelectSingleNode("keywords").InnerText, ";")
                    tmpNode = xmlQuestionNode.SelectSingleNode("keywords")
                    ' The keywords element's value attribute says what a match is worth:
                    ' "correct", a number of points, or "no value"/"incorrect", in which case no
                    ' grading is applied. Any non-empty value makes the question gradable.
                    rightVariable = tmpNode.GetAttribute("value")
                    If rightVariable <> "" Then
                        UseKeywords = True
                    End If
                End If
                Try
                    ' Under Option Strict Off the attribute text is converted to Boolean. A
                    ' missing (empty) attribute or text that cannot be converted throws, and the
                    ' catch turns that into no speed scoring.
                    dTempTimeEnd = xmlQuestionNode.GetAttribute("speed")
                Catch ex As Exception
                    dTempTimeEnd = False
                End Try

                ' The answers element gives one token per choice, in choice order; token N-1
                ' belongs to choice N.
                tmpNode = xmlQuestionNode.SelectSingleNode("answers")

                tmpString = ""
                ' Tokens are separated by spaces: "incorrect" or "0" gives I, "correct" gives C, a
                ' number is kept as a point weight, "no value" or empty gives N, and any other
                ' text gives 0. For example, values correct, incorrect, 25 and an empty value
                ' build "C I 25 N ".
                For Each tmpNode2 As XmlElement In tmpNode

                    Select Case LCase(tmpNode2.GetAttribute("value"))
                        Case "incorrect", "0"
                            tmpString = tmpString & "I "
                            ' Any I, C or numeric answer marks the question as gradable, which
                            ' enables the c/i marks and the attempt counting.
                            UseKeywords = True
                        Case "correct"
                            tmpString = tmpString & "C "
                            UseKeywords = True
                        Case Else
                            If (IsNumeric(tmpNode2.GetAttribute("value"))) Then
                                tmpString = tmpString & tmpNode2.GetAttribute("value") & " "
                                UseKeywords = True
                            ElseIf tmpNode2.GetAttribute("value") <> "" Then
                                If (LCase(tmpNode2.GetAttribute("value")) <> "no value") Then
                                    If (LCase(tmpNode2.GetAttribute("value")) <> ("")) Then
                                        tmpString = tmpString & "0 "
                                    Else
                                        tmpString = tmpString & "N "
                                    End If
                                Else
                                    tmpString = tmpString & "N "
                                End If
                            Else
                                tmpString = tmpString & "N "
                            End If

                    End Select
                Next


                ' RTrim drops the trailing space so that Split yields no empty last token; "C I 25
                ' N " becomes {"C","I","25","N"}.
                chAnswers = Split(RTrim(tmpString), " ")
                If UseKeywords = True Then
                    If xmlQuestionNode.GetAttribute("type") <> "E" And xmlQuestionNode.GetAttribute("type") <> "M" Then
                        totalCount = totalCount + 1
                    End If
                End If

                ' The times array is rebuilt for each question, so timestamps never leak from one
                ' question to the next.
                ReDim arrResponseTimes(0)
                xmlResponseNode = xmlQuestionNode.SelectSingleNode("responses")

                Try
                    ' A missing or non-numeric starttime or endtime makes CLng throw, and the
                    ' catch uses 0.
                    lStartTime = CLng(xmlResponseNode.GetAttribute("starttime"))
                Catch
                    lStartTime = 0
                End Try

                Try
                    lEndTime = CLng(xmlResponseNode.GetAttribute("endtime"))
                Catch
                    lEndTime = 0
                End Try

                ' dTotalTime is refreshed only for speed-scored questions, which are the only ones
                ' that read it.
                If dTempTimeEnd Then
                    dTotalTime = lEndTime - lStartTime
                End If

                'Pull out the timing in formation
                ResponseTimeIDX = 0
                ' All children of the responses node are scanned, but only "times" elements are
                ' kept here; "response" elements are handled in the next loop.
                For Each xmlResponseNode In xmlQuestionNode.SelectSingleNode("responses")
                    If xmlResponseNode.Name = "times" Then

                        ResponseTimeIDX = ResponseTimeIDX + 1
                        ReDim Preserve arrResponseTimes(ResponseTimeIDX)

                        ' Only the text after the last comma is used. When there is no comma,
                        ' LastIndexOf returns -1 and the whole text is kept. For example,
                        ' "x,100;250;300" gives {"100","250","300"}.
                        arrResponseTimes(ResponseTimeIDX - 1).Times = Split(xmlResponseNode.InnerText.Substring(xmlResponseNode.InnerText.LastIndexOf(",") + 1), ";")

                    End If
                Next

                ' Restarted so that each processed response reads the times entry at the same
                ' position.
                ResponseTimeIDX = 0
                iTeamIncorrect = 0
                'loop through all the responses looking for responses that are not Multiple Choice(MCH)
                For Each xmlResponseNode In xmlQuestionNode.SelectSingleNode("responses")
                    ' For M questions every child of responses is processed, "times" elements
                    ' included; for other types only "response" elements are.
                    If xmlResponseNode.Name = "response" Or xmlQuestionNode.GetAttribute("type") = "M" Then
                        If CurInfo Is Nothing Then
                            If xmlQuestionNode.GetAttribute("type") = "M" Then
                                ' No location exists yet to hold an M-question column, so it is
                                ' only counted here and put in front of every row at the end.
                                missing_resp_count = missing_resp_count + 1
                            Else
                                ' The first non-M response creates both CurInfo and Location, each
                                ' with one entry for its location.
                                ReDim CurInfo(0)
                                ReDim Location(0)
                                iKeyIDX = 0
                                ' Put location into text array so to do a compare
                                Location(iKeyIDX) = (xmlResponseNode.GetAttribute("location")).Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                CurInfo(iKeyIDX).Location = Location(iKeyIDX)
                            End If
                        Else
                            If xmlQuestionNode.GetAttribute("type") <> "M" Then

                                ' Add locations here to Location String array 
                                iKeyIDX = Array.IndexOf(Location, (xmlResponseNode.GetAttribute("location")).Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""))
                                ' If no location info then add Location
                                If iKeyIDX = -1 Then
                                    ' A location not seen before gets a new CurInfo entry and a
                                    ' matching Location entry, at the same index.
                                    ReDim Preserve CurInfo(UBound(CurInfo) + 1)
                                    iKeyIDX = UBound(CurInfo)
                                    ReDim Preserve Location(iKeyIDX)
                                    Location(iKeyIDX) = (xmlResponseNode.GetAttribute("location")).Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                    CurInfo(iKeyIDX).Location = Location(iKeyIDX)
                                End If
                            End If
                        End If
                        ' The response text after the last comma, split on ";", gives one answer
                        ' per key; element iTemp belongs to key StartKey + iTemp.
                        chSep = Split(xmlResponseNode.InnerText.Substring(xmlResponseNode.InnerText.LastIndexOf(",") + 1), ";")

                        If Not BlankAttendance Is Nothing Then
                            ' Grows the attendance list when a response carries more keys than the
                            ' participant list. For example, UBound 29 and a chSep UBound of 32
                            ' grow it to 31. The new positions default to False and so count as
                            ' absent.
                            If UBound(chSep) - 1 > UBound(BlankAttendance) Then
                                ReDim Preserve BlankAttendance(UBound(chSep) - 1)
                            End If
                        End If

                        If Not CurInfo Is Nothing Then

                            ' A location's key range and slot array are reset only when this
                            ' response reaches further than any before. With keys 1 to 24 saved as
                            ' width 25, a later response ending at 30 gives 31 > 25 and takes over
                            ' StartKey and EndKey, while one ending at 10 leaves the 1 to 24 range
                            ' in place.
                            If Val(xmlResponseNode.GetAttribute("end")) + 1 > SaveLocationInfo(iKeyIDX, 1) Then
                                CurInfo(iKeyIDX).Location = (xmlResponseNode.GetAttribute("location")).Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                CurInfo(iKeyIDX).StartKey = Val(xmlResponseNode.GetAttribute("start"))
                                CurInfo(iKeyIDX).EndKey = Val(xmlResponseNode.GetAttribute("end"))
                                CurInfo(iKeyIDX).HasResponses = True
                                ' Slots run from 0 to end + 1, and ReDim Preserve keeps the
                                ' strings already built for the lower slots.
                                ReDim Preserve CurInfo(iKeyIDX).PartResps(Val(xmlResponseNode.GetAttribute("end")) + 1)
                                SaveLocationInfo(iKeyIDX, 1) = Val(xmlResponseNode.GetAttribute("end")) + 1

                            End If
                            ' When you are not doing the Multi Choice horizontal then you need to set the new limits for THIS QUESTION ONLY
                            ' since NumofQues may be greater if you are starting in the middle of a session
                            ' The above code gets the end limit setup.
                            ' You need to get the begining restriction set up
                            If CurInfo(iKeyIDX).QuesCount <> NumOfQues Then
                                ' The location missed questions since its last update, so each of
                                ' its keys gets TPReportsOther.GetBlankResponses for that many
                                ' questions before the new token is added.
                                iKeySTemp = CurInfo(iKeyIDX).StartKey
                                For iTemp = 0 To CurInfo(iKeyIDX).EndKey - CurInfo(iKeyIDX).StartKey
                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & TPReportsOther.GetBlankResponses(NumOfQues - CurInfo(iKeyIDX).QuesCount)
                                    iKeySTemp = iKeySTemp + 1
                                Next

                                CurInfo(iKeyIDX).QuesCount = NumOfQues
                            End If
                            ' Keys come from the location's saved range, which can be wider than
                            ' this response. The check on the next line skips keys that this
                            ' response's answer list does not reach.
                            iKeySTemp = CurInfo(iKeyIDX).StartKey
                            For iTemp = 0 To CurInfo(iKeyIDX).EndKey - CurInfo(iKeyIDX).StartKey
                                If iTemp <= UBound(chSep) Then

                                    ' A key that has no text yet, while earlier questions exist,
                                    ' first gets one "-;" per earlier question so its tokens line
                                    ' up; with NumOfQues 3 it starts as "-;-;-;".
                                    If CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = "" And NumOfQues > 0 Then
                                        ' If this is Multi-Question, make sure to pad out the array with blank answers
                                        For iPadCount = 0 To NumOfQues - 1
                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & "-;"
                                        Next

                                    End If


                                    ' Each branch below appends one ";"-terminated token for the
                                    ' key, except M, which writes to every slot and leaves the key
                                    ' loop.
                                    Select Case xmlQuestionNode.GetAttribute("type")
                                        Case "E"
                                            ' E answers are stored unchanged and never graded or
                                            ' counted.
                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & ";"
                                        Case "F"
                                            tmpString = ""

                                            ' Graded F answers are compared with the keywords.
                                            ' Ungraded ones are stored as typed, in the Else
                                            ' branch below.
                                            If Graded = True Then
                                                ' If we have the table, retrieve multiplier
                                                lPoints = 0
                                                ' With "no value" or "incorrect" as the match value,
                                                ' the answer is stored without a mark and no points
                                                ' are added.
                                                If rightVariable.ToUpper = "no value".ToUpper Or rightVariable.ToUpper = "incorrect".ToUpper Then
                                                    tmpString = chSep(iTemp) & ";"
                                                Else
                                                    ' CheckKeywords decides whether the answer matches
                                                    ' the keyword list; the match value in rightVariable
                                                    ' then gives the points.
                                                    If CheckKeywords(Keywords, chSep(iTemp)) = True Then

                                                        ' A numeric match value awards that number;
                                                        ' "correct" awards cvalue, or 100 without one; any
                                                        ' other text awards 0.
                                                        PutResps = IsNumeric(rightVariable)
                                                        If (PutResps) = False Then
                                                            If rightVariable.ToUpper = "correct".ToUpper Then
                                                                If tmpQuesPointInfo.CPoints Then
                                                                    lPoints = tmpQuesPointInfo.CVal
                                                                Else
                                                                    lPoints = 100
                                                                End If
                                                            End If
                                                        Else
                                                            If PutResps = True Then
                                                                lPoints = Val(rightVariable)
                                                            End If
                                                        End If
                                                        ' Speed scaling applies only to positive points for
                                                        ' an answer time at or after starttime. With
                                                        ' starttime 1000, endtime 11000 and an answer at
                                                        ' 3000: dEndTime is 8000, and 8000 / 10000 * 100
                                                        ' gives 80 points. Math.Round rounds exact halves to
                                                        ' the even number.
                                                        If dTempTimeEnd = True Then
                                                            If lStartTime <= CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp)) And lPoints > 0 Then
                                                                dEndTime = lEndTime - CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp))
                                                                If dTotalTime > 0 And dEndTime <= dTotalTime Then
                                                                    lPoints = Math.Round(dEndTime / dTotalTime * lPoints)
                                                                Else
                                                                    lPoints = 0
                                                                End If
                                                            End If

                                                        End If
                                                        ' A match is counted and marked " c" only on
                                                        ' gradable questions; otherwise it is stored without
                                                        ' a mark.
                                                        If UseKeywords = True Then
                                                            iNumCorrectAttempts = iNumCorrectAttempts + 1
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal + 1

                                                            tmpString = chSep(iTemp) & " c;"
                                                        Else
                                                            tmpString = chSep(iTemp) & " ;"

                                                        End If
                                                    Else

                                                        If UseKeywords = True Then
                                                            ' AndAlso binds tighter than OrElse, so this reads:
                                                            ' no list, or (position in range and present). A
                                                            ' non-match from a present participant takes ivalue
                                                            ' if given and the " i" mark.
                                                            If BlankAttendance Is Nothing OrElse iTeamIncorrect <= UBound(BlankAttendance) AndAlso BlankAttendance(iTeamIncorrect) = True Then
                                                                If tmpQuesPointInfo.IPoints Then
                                                                    lPoints = tmpQuesPointInfo.IVal
                                                                End If
                                                                tmpString = chSep(iTemp) & " i;"
                                                            Else
                                                                ' Absent participants get a blank placeholder
                                                                ' instead of their answer.
                                                                tmpString = ("- ;")
                                                            End If
                                                        Else


                                                            tmpString = chSep(iTemp) & ";"
                                                        End If

                                                    End If
                                                    ' Points reach PTotal only on the keyword-check
                                                    ' path; the "no value" and "incorrect" path adds
                                                    ' none.
                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + lPoints
                                                End If

                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & tmpString

                                            Else
                                                ' Ungraded answers are stored as typed.
                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & ";"

                                            End If

                                            ' Attempts count only on gradable questions and only
                                            ' for participants marked present, so the percentage
                                            ' ignores absentees.
                                            If UseKeywords = True Then
                                                If BlankAttendance Is Nothing OrElse iTeamIncorrect <= UBound(BlankAttendance) AndAlso BlankAttendance(iTeamIncorrect) = True Then
                                                    iNumTotalAttempts = iNumTotalAttempts + 1
                                                End If
                                            End If
                                        Case "M"
                                            ' An M question appends one blank token to every slot
                                            ' of every location at once. Exit For then leaves the
                                            ' key loop, so each processed child of an M question
                                            ' adds exactly one "-;" everywhere.
                                            For iChar = 0 To UBound(CurInfo)
                                                For iPart = 0 To UBound(CurInfo(iChar).PartResps)
                                                    CurInfo(iChar).PartResps(iPart).Responses = CurInfo(iChar).PartResps(iPart).Responses & "-;"
                                                    iTeamIncorrect = iTeamIncorrect + 1
                                                    iKeySTemp = iKeySTemp + 1
                                                Next
                                            Next
                                            Exit For
                                        Case "H"
                                            'Points that the teams are earning

                                            dLetterPoints = 0


                                            tmpString = ""


                                            ' Keywords that are empty, or hold only ";", leave the
                                            ' key with a "-;" token. Otherwise each digit of a
                                            ' numeric answer is compared with the keyword at the
                                            ' same position.
                                            If xmlQuestionNode.SelectSingleNode("keywords").InnerText.Replace(";", "") <> "" Then
                                                Keywords = Split(xmlQuestionNode.SelectSingleNode("keywords").InnerText, ";")

                                                If IsNumeric(chSep(iTemp)) = True Then
                                                    For iChar = 1 To Len(chSep(iTemp))
                                                        If Graded Then
                                                            ' Digit iChar of the answer is checked against
                                                            ' Keywords(iChar - 1). A match adds the numeric
                                                            ' answer token at that same position to
                                                            ' dLetterPoints. For example, keywords "2;5", answer
                                                            ' "25" and answers "10 20" give 30 points.
                                                            iNumVal = CInt(Val(chSep(iTemp).Substring(iChar - 1, 1)))

                                                            If iNumVal = Keywords(iChar - 1) Then

                                                                If IsNumeric(chAnswers(iChar - 1)) Then
                                                                    dLetterPoints = dLetterPoints + chAnswers(iChar - 1)
                                                                End If

                                                                ' With ShowPoints the digits are stored without
                                                                ' marks. No "c" then appears, so the correct count
                                                                ' below is never raised for such answers.
                                                                If ShowPoints = False Then
                                                                    tmpString = tmpString & iNumVal & " c"
                                                                Else
                                                                    tmpString = tmpString & iNumVal
                                                                End If


                                                            Else
                                                                If ShowPoints = False Then
                                                                    tmpString = tmpString & iNumVal & " i"
                                                                Else
                                                                    tmpString = tmpString & iNumVal
                                                                End If


                                                            End If


                                                            tmpString = tmpString & ","

                                                        Else
                                                            tmpString = tmpString & chSep(iTemp).Substring(iChar - 1, 1) & ","
                                                        End If

                                                    Next

                                                    ' If there is an Incorrect and a correct in a group of Hotspots Then not all were answered correctly

                                                    If Not tmpString.Contains("i") Then


                                                        ' A hotspot group is correct only when every digit
                                                        ' matched: no "i" anywhere and at least one "c". "2
                                                        ' c,5 c," counts, while "2 c,4 i," does not.
                                                        If tmpString.Contains("c") Then
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal + 1
                                                            iNumCorrectAttempts = iNumCorrectAttempts + 1
                                                        End If

                                                    End If


                                                ElseIf Graded Then
                                                    ' A graded non-numeric answer from a present
                                                    ' participant is recorded as incorrect without
                                                    ' points.
                                                    If iTeamIncorrect <= UBound(BlankAttendance) AndAlso BlankAttendance(iTeamIncorrect) = True Then
                                                        tmpString = tmpString & " i,"
                                                    End If

                                                End If
                                                ' CLng rounds the sum of the existing total and the
                                                ' hotspot points to a whole number before storing
                                                ' it.
                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CLng(CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + dLetterPoints)

                                            End If

                                            If tmpString <> "" Then
                                                ' The trailing comma is dropped before the ";"
                                                ' terminator, so "2 c,5 c," is stored as "2 c,5 c;".
                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & Left(tmpString, Len(tmpString) - 1) & ";"
                                            Else

                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & "-;"
                                            End If


                                            ' A hotspot attempt counts for any present participant
                                            ' on a gradable question, whether or not the answer
                                            ' was numeric.
                                            If UseKeywords = True Then
                                                If BlankAttendance Is Nothing OrElse iTeamIncorrect <= UBound(BlankAttendance) AndAlso BlankAttendance(iTeamIncorrect) = True Then
                                                    iNumTotalAttempts = iNumTotalAttempts + 1

                                                End If
                                            End If


                                        ' Numeric answers are graded against the answer tokens, a
                                        ' single digit as one choice and several digits as a
                                        ' multiple selection; non-numeric answers become "-".
                                        Case Else
                                            ' Format Correct or Incorrect after graded
                                            If iTemp <= UBound(chSep) AndAlso IsNumeric(chSep(iTemp)) Then

                                                If Len(chSep(iTemp)) = 1 Then

                                                    ' Maps the digit to a choice number. Without zero
                                                    ' basing, "3" gives choice 3 and "0" gives choice
                                                    ' 10; with it, "0" gives choice 1. The choice's
                                                    ' token is chAnswers(choice - 1).
                                                    iNumVal = chSep(iTemp)
                                                    If ZeroBasedMC = False Then
                                                        If iNumVal = 0 Then iNumVal = 10
                                                    Else
                                                        iNumVal = iNumVal + 1
                                                    End If
                                                    ' Ungraded answers show the digit as typed in
                                                    ' zero-based questions and the choice number
                                                    ' otherwise.
                                                    If Graded = False Then
                                                        If ZeroBasedMC = True Then
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & ";"
                                                        Else
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & ";"
                                                        End If

                                                    ElseIf iNumVal - 1 <= UBound(chAnswers) Then

                                                        Select Case chAnswers(iNumVal - 1)
                                                            Case "I"
                                                                If tmpQuesPointInfo.IPoints Then
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + tmpQuesPointInfo.IVal
                                                                End If
                                                                If ZeroBasedMC = True Then
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & " i;"
                                                                Else
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & " i;"
                                                                End If
                                                            ' The "0" token comes from answers whose value was
                                                            ' other non-numeric text; it is marked incorrect and
                                                            ' adds no points.
                                                            Case "0"
                                                                If ZeroBasedMC = True Then
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & " i;"
                                                                Else
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & " i;"
                                                                End If

                                                            ' N choices are stored with a blank mark and affect
                                                            ' neither counts nor points.
                                                            Case "N"
                                                                If ZeroBasedMC = True Then
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & " ;"
                                                                Else
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & " ;"
                                                                End If

                                                            ' A correct choice raises both the question's
                                                            ' correct count and the key's CTotal, and awards
                                                            ' cvalue or 100, scaled by speed the same way as for
                                                            ' F questions.
                                                            Case "C"
                                                                iNumCorrectAttempts = iNumCorrectAttempts + 1

                                                                If ZeroBasedMC = True Then
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & " c;"
                                                                Else
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & " c;"

                                                                End If

                                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal + 1
                                                                If tmpQuesPointInfo.CPoints Then
                                                                    lPoints = tmpQuesPointInfo.CVal
                                                                Else
                                                                    lPoints = 100
                                                                End If
                                                                If dTempTimeEnd = True Then
                                                                    If lStartTime <= CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp)) And lPoints > 0 Then
                                                                        dEndTime = lEndTime - CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp))
                                                                        If dTotalTime > 0 And dEndTime <= dTotalTime Then
                                                                            lPoints = Math.Round(dEndTime / dTotalTime * lPoints)
                                                                        Else
                                                                            lPoints = 0
                                                                        End If
                                                                    End If


                                                                End If
                                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + lPoints

                                                            ' Any weight token counts as a correct attempt, but
                                                            ' only a positive weight adds to CTotal and gets the
                                                            ' " c" mark; the weight itself, possibly
                                                            ' speed-scaled, goes to PTotal.
                                                            Case Else
                                                                iNumCorrectAttempts = iNumCorrectAttempts + 1

                                                                lPoints = Val(chAnswers(iNumVal - 1))
                                                                If lPoints > 0 Then
                                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal + 1
                                                                    If ZeroBasedMC = True Then
                                                                        CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & " c;"
                                                                    Else
                                                                        CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & " c;"
                                                                    End If

                                                                Else
                                                                    If ZeroBasedMC = True Then
                                                                        CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & (chSep(iTemp)) & " ;"
                                                                    Else
                                                                        CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & iNumVal & " ;"
                                                                    End If

                                                                End If
                                                                If dTempTimeEnd = True Then
                                                                    If lStartTime <= CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp)) And lPoints > 0 Then
                                                                        dEndTime = lEndTime - CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp))
                                                                        If dTotalTime > 0 And dEndTime <= dTotalTime Then
                                                                            lPoints = Math.Round(dEndTime / dTotalTime * lPoints)
                                                                        Else
                                                                            lPoints = 0
                                                                        End If
                                                                    End If


                                                                End If

                                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + lPoints

                                                        End Select
                                                    Else
                                                        If ZeroBasedMC = True Then
                                                            ' A choice beyond the answer list is kept visibly as
                                                            ' an invalid response, with no count or points.
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & "invalid response [" & chSep(iTemp) & "] ;"
                                                        Else
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & "invalid response [" & iNumVal & "] ;"
                                                        End If

                                                    End If

                                                Else
                                                    ' A multi-digit answer is graded digit by digit into
                                                    ' a comma-separated list, and the whole list becomes
                                                    ' one token.
                                                    tmpString = ""

                                                    'Initialize the array values to false
                                                    For iChar = 1 To 50
                                                        ' The duplicate flags are cleared for each answer,
                                                        ' so picks are compared only within one key's
                                                        ' answer.
                                                        MultiChar(iChar) = False
                                                    Next

                                                    For iChar = 1 To Len(chSep(iTemp))

                                                        iNumVal = CInt(Val(Mid(chSep(iTemp), iChar, 1)))

                                                        If ZeroBasedMC = True Then
                                                            ' tmpChar keeps the digit as typed for display in
                                                            ' zero-based questions; it is read only in the
                                                            ' zero-based branches.
                                                            tmpChar = Mid(chSep(iTemp), iChar, 1)
                                                            iNumVal = iNumVal + 1
                                                        Else
                                                            If iNumVal = 0 Then iNumVal = 10
                                                        End If

                                                        If Graded = False Then
                                                            If ZeroBasedMC = True Then
                                                                tmpString = tmpString & tmpChar & " ,"
                                                            Else
                                                                tmpString = tmpString & iNumVal & ","
                                                            End If

                                                        Else
                                                            ' A digit whose choice lies beyond the answer list
                                                            ' adds nothing to the list and sets no duplicate
                                                            ' flag.
                                                            If iNumVal - 1 <= UBound(chAnswers) Then
                                                                Select Case chAnswers(iNumVal - 1)
                                                                    Case "I"
                                                                        UseKeywords = True
                                                                        If ZeroBasedMC = True Then
                                                                            tmpString = tmpString & tmpChar & " i,"
                                                                        Else
                                                                            tmpString = tmpString & iNumVal & " i,"
                                                                        End If

                                                                        If tmpQuesPointInfo.IPoints Then
                                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + tmpQuesPointInfo.IVal
                                                                        End If
                                                                    Case "0"
                                                                        UseKeywords = True
                                                                        If ZeroBasedMC = True Then
                                                                            tmpString = tmpString & tmpChar & " i,"
                                                                        Else
                                                                            tmpString = tmpString & iNumVal & " i,"
                                                                        End If

                                                                    Case "N"
                                                                        If ZeroBasedMC = True Then
                                                                            tmpString = tmpString & tmpChar & " ,"
                                                                        Else
                                                                            tmpString = tmpString & iNumVal & " ,"
                                                                        End If

                                                                    Case "C"
                                                                        UseKeywords = True
                                                                        ' Only the first pick of a correct choice scores;
                                                                        ' repeating it, as in "22", is marked " i" and so
                                                                        ' spoils the whole answer below.
                                                                        If MultiChar(iNumVal) <> True Then

                                                                            If ZeroBasedMC = True Then
                                                                                tmpString = tmpString & tmpChar & " c,"
                                                                            Else
                                                                                tmpString = tmpString & iNumVal & " c,"
                                                                            End If

                                                                            If tmpQuesPointInfo.CPoints Then
                                                                                lPoints = tmpQuesPointInfo.CVal
                                                                            Else
                                                                                lPoints = 100
                                                                            End If
                                                                            If dTempTimeEnd = True Then
                                                                                If lStartTime <= CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp)) And lPoints > 0 Then
                                                                                    dEndTime = lEndTime - CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp))
                                                                                    If dTotalTime > 0 And dEndTime <= dTotalTime Then
                                                                                        lPoints = Math.Round(dEndTime / dTotalTime * lPoints)
                                                                                    Else
                                                                                        lPoints = 0
                                                                                    End If
                                                                                End If


                                                                            End If
                                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + lPoints
                                                                        Else
                                                                            If ZeroBasedMC = True Then
                                                                                tmpString = tmpString & tmpChar & " i,"
                                                                            Else
                                                                                tmpString = tmpString & iNumVal & " i,"
                                                                            End If

                                                                        End If
                                                                    ' A weight token is always marked " c" here, even
                                                                    ' when its value is 0, and adds its possibly
                                                                    ' speed-scaled value to PTotal.
                                                                    Case Else
                                                                        UseKeywords = True
                                                                        If ZeroBasedMC = True Then
                                                                            tmpString = tmpString & tmpChar & " c,"
                                                                        Else
                                                                            tmpString = tmpString & iNumVal & " c,"
                                                                        End If

                                                                        lPoints = Val(chAnswers(iNumVal - 1))
                                                                        If dTempTimeEnd = True Then
                                                                            If lStartTime <= CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp)) And lPoints > 0 Then
                                                                                dEndTime = lEndTime - CLng(arrResponseTimes(ResponseTimeIDX).Times(iTemp))
                                                                                If dTotalTime > 0 And dEndTime <= dTotalTime Then
                                                                                    lPoints = Math.Round(dEndTime / dTotalTime * lPoints)
                                                                                Else
                                                                                    lPoints = 0
                                                                                End If
                                                                            End If
                                                                        End If
                                                                        CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).PTotal + lPoints
                                                                End Select
                                                                ' Records the pick so that a repeat of the same
                                                                ' correct choice in this answer is treated as
                                                                ' incorrect.
                                                                MultiChar(iNumVal) = True
                                                            End If
                                                        End If
                                                    Next
                                                    ' The answer counts as correct only if no digit was
                                                    ' marked incorrect. For example, with tokens "I C N
                                                    ' C", "24" gives "2 c,4 c" and counts, while "14"
                                                    ' gives "1 i,4 c" and does not.
                                                    If Graded And UseKeywords Then
                                                        If InStr(tmpString, "i") = 0 And tmpString <> "" Then
                                                            iNumCorrectAttempts = iNumCorrectAttempts + 1
                                                            CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal = CurInfo(iKeyIDX).PartResps(iKeySTemp).CTotal + 1
                                                        End If

                                                    End If



                                                    ' Drops the trailing comma so that the list ends
                                                    ' cleanly before the ";" terminator.
                                                    If tmpString <> "" Then tmpString = Left(tmpString, Len(tmpString) - 1)

                                                    CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & tmpString & ";"

                                                End If

                                                ' Attempts for numeric answers count only when the
                                                ' question is gradable and the participant is
                                                ' present.
                                                If UseKeywords = True Then
                                                    If BlankAttendance Is Nothing OrElse iTeamIncorrect <= UBound(BlankAttendance) AndAlso BlankAttendance(iTeamIncorrect) = True Then

                                                        iNumTotalAttempts = iNumTotalAttempts + 1


                                                    End If
                                                End If
                                            Else
                                                ' A non-numeric answer, such as an empty key, still
                                                ' counts as an attempt for a present participant on
                                                ' a gradable question; it just cannot be correct.
                                                If UseKeywords = True Then
                                                    If BlankAttendance Is Nothing OrElse iTeamIncorrect <= UBound(BlankAttendance) AndAlso BlankAttendance(iTeamIncorrect) = True Then

                                                        iNumTotalAttempts = iNumTotalAttempts + 1


                                                    End If
                                                End If
                                                ' No numeric answer leaves a blank token, so the
                                                ' key's column count stays aligned.
                                                CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses = CurInfo(iKeyIDX).PartResps(iKeySTemp).Responses & "-;"

                                            End If

                                    End Select

                                    ' Both positions move together: the next key's participant
                                    ' index and its PartResps slot.
                                    iTeamIncorrect = iTeamIncorrect + 1
                                    iKeySTemp = iKeySTemp + 1
                                End If

                            Next
                        End If

                        If Not CurInfo Is Nothing Then
                            For iTemp = 0 To UBound(CurInfo)
                                If iTemp <> iKeyIDX Then
                                    If Not CurInfo(iTemp).QuesCount = NumOfQues Then

                                        iKeySTemp = CurInfo(iTemp).StartKey

                                        For iKeyEN As Integer = 0 To CurInfo(iTemp).EndKey - CurInfo(iTemp).StartKey

                                            iKeySTemp = iKeySTemp + 1


                                        Next


                                    End If
                                End If
                            Next
                        End If
                        ' Advances the times pairing, so the next processed response reads the
                        ' next times entry.
                        ResponseTimeIDX = ResponseTimeIDX + 1
                        ' Only column-adding types raise the location's QuesCount, which the
                        ' catch-up padding and the final width compare with NumOfQues.
                        If xmlQuestionNode.GetAttribute("type") <> "M" And xmlQuestionNode.GetAttribute("type") <> "E" Then
                            CurInfo(iKeyIDX).QuesCount = CurInfo(iKeyIDX).QuesCount + 1
                        End If
                    End If
                Next

                Try
                    ' The array grows to hold this question's position, so questions without
                    ' grading data also get an entry.
                    ReDim Preserve TPReportsOther.m_TotPercentCorrect(iPoints)
                    If iNumTotalAttempts > 0 And UseKeywords = True Then
                        ' Correct over total attempts, rounded to four places; 3 correct of 4
                        ' attempts gives 0.75.
                        TPReportsOther.m_TotPercentCorrect(iPoints) = Math.Round(iNumCorrectAttempts / iNumTotalAttempts, 4)
                    Else
                        ' -1 marks a question with no attempts or no gradable answers.
                        TPReportsOther.m_TotPercentCorrect(iPoints) = -1
                    End If
                Catch ex As Exception
                End Try
                If xmlQuestionNode.GetAttribute("type") <> "M" And xmlQuestionNode.GetAttribute("type") <> "E" Then
                    ' Only column-adding questions raise NumOfQues, matching the QuesCount rule
                    ' above.
                    NumOfQues = NumOfQues + 1
                End If

                ' Every question moves the percent index on and adds its attempts to the overall
                ' totals.
                iPoints = iPoints + 1
                iPCorrect = iPCorrect + iNumCorrectAttempts
                iPTotalAttempts = iPTotalAttempts + iNumTotalAttempts
            Next
        End If


        ' The final row width is the highest QuesCount reached by any location, not the running
        ' question count.
        NumOfQues = 0

        If Not CurInfo Is Nothing Then
            For iDDx As Integer = 0 To UBound(CurInfo)

                If CurInfo(iDDx).QuesCount > NumOfQues Then
                    NumOfQues = CurInfo(iDDx).QuesCount
                End If
            Next

            For iCurrentIDX As Integer = 0 To UBound(CurInfo)

                ' Every slot is padded, including slots outside any key range; an empty string
                ' splits into one element with UBound 0, so it receives NumOfQues blank tokens.
                For iLeftOver As Integer = 0 To UBound(CurInfo(iCurrentIDX).PartResps)
                    ''''''''''''''''''''''''''''''''''''''''''''''
                    '' FIX for the problem where different number of responses are printed out for different locations 
                    ''''''''''''''''''''''''''''''''''''''''''''''

                    arrTempString = Split(CurInfo(iCurrentIDX).PartResps(iLeftOver).Responses, ";")

                    ' Pads each string up to the final width. Split counts the empty element after
                    ' the last ";", which is why the check and the remainder use UBound. Example:
                    ' width 5 and "a;b;c;" give UBound 3, 3 < 5, and 5 - 3 = 2 blanks, for 5 tokens.
                    If (UBound(arrTempString) < NumOfQues) Then
                        MaxRemainder = NumOfQues - UBound(arrTempString)
                        For iPadCount = 1 To MaxRemainder
                            CurInfo(iCurrentIDX).PartResps(iLeftOver).Responses = CurInfo(iCurrentIDX).PartResps(iLeftOver).Responses + "-;"
                        Next
                    End If

                Next
            Next

        End If

        ' The M-question columns that arrived before any location existed are put in front of
        ' every slot. Two such children give each slot a leading "-;-;".
        If missing_resp_count > 0 Then

            If Not CurInfo Is Nothing Then

                For current_IDX As Integer = 0 To UBound(CurInfo)
                    For responseIDX As Integer = 0 To CurInfo(current_IDX).PartResps.Length - 1
                        For missingCount As Integer = 1 To missing_resp_count
                            CurInfo(current_IDX).PartResps(responseIDX).Responses = "-;" + CurInfo(current_IDX).PartResps(responseIDX).Responses
                        Next
                    Next
                Next

            End If

        End If

        ' Publishes the number of gradable questions counted during the pass.
        TPReportsOther.m_iCTotal = totalCount
        Try
            ' Both operands are Integers, so / divides in floating point; 45 correct of 60
            ' attempts gives 0.75.
            TPReportsOther.m_dAvgPerCorrect = Math.Round(iPCorrect / iPTotalAttempts, 4)
        Catch ex As Exception

        End Try

        ' Every run that reaches this point returns True; an exception thrown earlier in the body
        ' propagates to the caller instead.
        FillReportInfo = True

    End Function


#End Region

End Module
