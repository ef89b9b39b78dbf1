' Turns an XML results export into report data for this form: FillReportInfo walks every
' question's responses and builds, for each location, one semicolon-delimited answer string per
' device key plus point and correct-answer totals, while FillPartInfo fills a participant list
' grouped by location. FillPartInfo translates participant field elements through m_oHeaderDefs,
' so both hashtables must already exist and InitValues must have run before it. FillReportInfo
' leaves in m_iCTotal the count of questions whose answer key uses correct/incorrect markings.
' Each location's strings stay aligned so that token n of every device string belongs to question
' n.
Imports System.Windows
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Collections
Imports System.Xml
Imports WebCTAVWiz.avwCommon


Partial Public Class WebCTExp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps participant XML element names such as "unitid" to display labels such as "Device #";
    ''' FillPartInfo reads it to find which header column a field belongs to.
    ''' </summary>
    Public m_oHeaderDefs As Hashtable
    ''' <summary>
    ''' Reverse of m_oHeaderDefs, mapping each display label back to its element name; InitValues
    ''' fills both tables with the same pairs.
    ''' </summary>
    Public m_oHeaderFieldDefs As Hashtable
    ''' <summary>
    ''' Set at the end of FillReportInfo to the number of non-"M" questions whose answer key ended
    ''' in a correct/incorrect marking rather than a numeric value.
    ''' </summary>
    Public m_iCTotal As Integer

    ''' <summary>
    ''' Builds or extends CurInfo, one entry per distinct response location, from the "questions"
    ''' element; each entry's PartResps holds, per device key, a string of "token;" items in
    ''' question order, and when Graded is set also adds to PTotal (points) and CTotal (correct
    ''' count). Always returns True.
    ''' </summary>
    Private Function FillReportInfo(ByRef CurInfo() As Structures.ReportInfo, ByRef XMLDoc As Xml.XmlDocument, ByVal Graded As Boolean) As Boolean

        Dim GetCorrect As Boolean
        Dim prevIndex As Integer
        Dim CurGrade() As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim IsMicro As Boolean
        Dim Ival As Integer
        Dim Cval As Integer
        Dim Resp As Integer
        Dim oCurNode As Xml.XmlElement
        Dim oQuesNode As Xml.XmlElement
        Dim oCorrNode As Xml.XmlElement
        Dim sLoc() As String
        ' Row n, column 1 holds the largest "end"+1 seen so far for location index n; it decides
        ' when a location's key range and PartResps must grow, and allows location indexes 0 to
        ' 32.
        Dim lMaxSize(32, 1) As Integer
        Dim Start As Integer
        Dim LocIndex As Integer
        Dim Corr() As String
        Dim AnswerValues() As Integer
        Dim DQCount As Integer
        Dim Secs As String
        Dim RSplits() As String
        Dim TotalSecs As Double
        Dim CurSecs As Double
        Dim CResps As Integer
        Dim Resp2 As Integer
        Dim tempCorr As String
        Dim Times() As String
        Dim StartTime As Long
        Dim EndTime As Long
        Dim QuesCount As Integer
        Dim tempstr As String
        Dim tempstr2 As String
        Dim BlankResps As Integer
        'we need to adjust the #'s that we get back based on
        'whether or not it is zerobased
        Dim ZeroBased As Boolean

        ' Defaults: wrong answers score 0 and right answers 100 unless a question's ivalue/cvalue
        ' attribute says otherwise; an empty attribute keeps whatever the previous question set.
        Ival = 0
        Cval = 100
        ZeroBased = False
        ' Per-digit flags for multi-digit answers, indexed 1 to 10 by answer number; reset before
        ' each multi-digit response.
        ReDim CurGrade(50)

        ' Row 0 is left at 0 rather than -1, which still lets any end key of 0 or more pass the
        ' first size check for that location.
        Start = 1
        While (Start <= 32)
            lMaxSize(Start, 1) = -1
            Start += 1
        End While
        i = 1

        ' QuesCount numbers the question children from 1 and advances for every child, including
        ' "M" questions that are skipped, so later padding inserts blanks for them.
        oCurNode = XMLDoc.DocumentElement.SelectSingleNode("questions")
        If (Not oCurNode Is Nothing) Then

            Dim ChildNode As xml.XmlElement
            QuesCount = 1
            For Each oQuesNode In oCurNode.ChildNodes
                IsMicro = False
                ' When zero-based, a single-digit response of "0" means answer 1, "1" means answer
                ' 2, and so on; otherwise "0" stands for answer 10.
                If (oQuesNode.GetAttribute("zerobased") = "True") Then
                    ZeroBased = True
                Else
                    ZeroBased = False
                End If

                'first let's get the current ivalue and cvalues
                If oQuesNode.GetAttribute("ivalue") <> "" Then
                    ' A non-numeric ivalue falls back to 0 and a non-numeric cvalue to 100.
                    Try
                        Ival = Integer.Parse(oQuesNode.GetAttribute("ivalue"))
                    Catch ex As Exception
                        Ival = 0
                    End Try
                End If
                If oQuesNode.GetAttribute("cvalue") <> "" Then
                    Try
                        Cval = Integer.Parse(oQuesNode.GetAttribute("cvalue"))
                    Catch ex As Exception
                        Cval = 100
                    End Try
                End If
                ' Only questions whose type is not "M" are read; everything down to the QuesCount
                ' increment belongs to this branch.
                If oQuesNode.GetAttribute("type") <> "M" Then
                    Try
                        ' The "speed" attribute turns on time-scaled scoring; a value that will
                        ' not convert to Boolean leaves it off.
                        IsMicro = oQuesNode.GetAttribute("speed")
                    Catch ex As Exception
                        IsMicro = 0
                    End Try
                    ' The answer list is turned into Corr, where Corr(n-1) is the key for answer
                    ' n: "I" for incorrect, "C" for correct, the numeric value itself, or "0" for
                    ' anything else.
                    oCorrNode = oQuesNode.SelectSingleNode("answers")
                    ReDim AnswerValues(Val(oCorrNode.GetAttribute("count")) - 1)
                    tempCorr = ""
                    ' GetCorrect ends up reflecting only the last answer child, so a key whose
                    ' final entry is correct/incorrect counts toward CResps.
                    For Each ChildNode In oCorrNode
                        tempstr2 = LCase(ChildNode.GetAttribute("value"))
                        If (tempstr2 = "incorrect") Then
                            tempCorr &= "I "
                            GetCorrect = True
                        ElseIf (tempstr2 = "correct") Then
                            tempCorr &= "C "
                            GetCorrect = True
                        Else
                            If (IsNumeric(ChildNode.GetAttribute("value"))) Then
                                tempCorr = tempCorr & ChildNode.GetAttribute("value") & " "
                            Else
                                tempCorr &= "0 "
                            End If
                            GetCorrect = False
                        End If
                    Next
                    ' The trailing space is trimmed so Split yields exactly one token per answer,
                    ' e.g. "C I 5 " becomes C, I, 5.
                    Corr = Split(RTrim(tempCorr), " ")

                    ' Example: a key "C I I" adds one to CResps, while "C I 5" does not, because 5
                    ' was the last answer read.
                    If (GetCorrect = True) Then
                        'Uses I and C.
                        CResps += 1
                    End If
                    ReDim RSplits(0)
                    ' Times in starttime/endtime are used as plain numbers; a value that will not
                    ' convert becomes 0.
                    ChildNode = oQuesNode.SelectSingleNode("responses")
                    Try
                        StartTime = ChildNode.GetAttribute("starttime")
                    Catch
                        StartTime = 0
                    End Try
                    Try
                        EndTime = ChildNode.GetAttribute("endtime")
                    Catch
                        EndTime = 0
                    End Try

                    ' TotalSecs is the full answer window used to scale points; it is only set for
                    ' timed questions and otherwise keeps its earlier value.
                    If (IsMicro = True) Then
                        TotalSecs = (EndTime - StartTime)
                    End If
                    ' The "times" child's text after its last comma is split on ";" into per-key
                    ' response times, indexed the same way as the response tokens.
                    For Each ChildNode In oQuesNode.SelectSingleNode("responses")
                        If (ChildNode.Name = "times") Then
                            RSplits = Split(ChildNode.InnerText.Substring(ChildNode.InnerText.LastIndexOf(",") + 1), ";")
                        End If
                    Next

                    ' Each "response" child holds one location's answers, keyed from its start to
                    ' end attribute, with the answer list after the last comma.
                    For Each ChildNode In oQuesNode.SelectSingleNode("responses")
                        If (ChildNode.Name = "response") Then
                            'ok if we don't already have one then lets'
                            'give it a try

                            If (CurInfo Is Nothing) Then

                                ' sLoc runs parallel to CurInfo, so the position of a location
                                ' string in sLoc is that location's index in CurInfo.
                                ReDim CurInfo(0)
                                ReDim sLoc(0)
                                LocIndex = 0

                                CurInfo(LocIndex).QuesCount += 1
                                sLoc(LocIndex) = ChildNode.GetAttribute("location")
                                CurInfo(LocIndex).Location = sLoc(LocIndex)
                            Else

                                ' An unknown location gets a new CurInfo entry at the end; each
                                ' response then adds one to that location's question count.
                                LocIndex = Array.IndexOf(sLoc, ChildNode.GetAttribute("location"))
                                If (LocIndex = -1) Then

                                    ReDim Preserve CurInfo(UBound(CurInfo) + 1)
                                    LocIndex = UBound(CurInfo)
                                    ReDim Preserve sLoc(LocIndex)
                                    sLoc(LocIndex) = ChildNode.GetAttribute("location")
                                    CurInfo(LocIndex).Location = sLoc(LocIndex)
                                End If
                                CurInfo(LocIndex).QuesCount += 1
                            End If

                            ' Times(i) is the answer from key StartKey+i; for "a,b,3;0;12" this
                            ' gives "3", "0" and "12".
                            Secs = ChildNode.InnerText.Substring(ChildNode.InnerText.LastIndexOf(",") + 1)
                            Times = Split(Secs, ";")

                            ' The key range and PartResps only grow when this response reaches a
                            ' higher end key than before, e.g. end 40 sizes PartResps to 0..41 and
                            ' stores 41; a later end of 40 leaves both alone.
                            If (Val(ChildNode.GetAttribute("end")) + 1 > lMaxSize(LocIndex, 1)) Then
                                CurInfo(LocIndex).Location = ChildNode.GetAttribute("location")
                                CurInfo(LocIndex).StartKey = Val(ChildNode.GetAttribute("start"))
                                CurInfo(LocIndex).EndKey = Val(ChildNode.GetAttribute("end"))
                                CurInfo(LocIndex).HasResponses = True
                                ' ReDim Preserve keeps the strings already built for lower keys.
                                ReDim Preserve CurInfo(LocIndex).PartResps(Val(ChildNode.GetAttribute("end")) + 1)
                                lMaxSize(LocIndex, 1) = Val(ChildNode.GetAttribute("end")) + 1
                            End If
                            ' If this location skipped earlier questions, its existing keys get
                            ' one "-;" per missed question first. Example: first seen at question
                            ' 3, its count is 1, so "-;-;" is added and the count becomes 3.
                            If (CurInfo(LocIndex).QuesCount <> QuesCount) Then
                                Start = CurInfo(LocIndex).StartKey
                                For i = 0 To CurInfo(LocIndex).EndKey - CurInfo(LocIndex).StartKey
                                    CurInfo(LocIndex).PartResps(Start).Responses &= GetBlankResponses(QuesCount - CurInfo(LocIndex).QuesCount)
                                    Start += 1
                                Next
                                CurInfo(LocIndex).QuesCount = QuesCount
                            End If
                            ' Start walks the keys from StartKey to EndKey while i indexes the
                            ' matching token in the response list.
                            Start = CurInfo(LocIndex).StartKey
                            For i = 0 To CurInfo(LocIndex).EndKey - CurInfo(LocIndex).StartKey
                                Select Case oQuesNode.GetAttribute("type")
                                    ' Types "E" and "F" copy the raw token unscored; a key past
                                    ' the end of the list gets "-;".
                                    Case "E", "F"
                                        If i <= UBound(Times) Then
                                            CurInfo(LocIndex).PartResps(Start).Responses &= Times(i) & ";"
                                        Else
                                            CurInfo(LocIndex).PartResps(Start).Responses &= "-;"
                                        End If
                                    Case "M"
                                        CurInfo(LocIndex).PartResps(Start).Responses &= "-;"
                                    Case Else
                                        ' Any other type is scored: a numeric token is one digit
                                        ' for a single answer or several digits for a multi-answer
                                        ' response; a non-numeric or missing token records "-;".
                                        If (i <= UBound(Split(Secs, ";")) AndAlso IsNumeric(Split(Secs, ";")(i))) Then
                                            tempstr = Split(Secs, ";")(i)
                                            ' Single digit: Resp becomes the 1-based answer
                                            ' number, e.g. "0" gives 10 when not zero-based, and
                                            ' "2" gives 3 when zero-based.
                                            If (Len(tempstr) = 1) Then
                                                Resp = CLng(tempstr)
                                                If (Resp = 0) And ZeroBased = False Then
                                                    Resp = 10
                                                ElseIf (ZeroBased = True) Then
                                                    Resp += 1
                                                End If
                                                If (Not Graded) Then
                                                    CurInfo(LocIndex).PartResps(Start).Responses &= Resp & ";"
                                                Else
                                                    ' An answer number beyond the key is recorded as
                                                    ' "-;". Incorrect adds " i" and Ival points; correct
                                                    ' adds " c", one to CTotal and Cval points; a
                                                    ' numeric key adds " c" and that value as points
                                                    ' without touching CTotal.
                                                    If (Resp - 1 <= UBound(Corr)) Then
                                                        tempstr2 = Corr(Resp - 1)
                                                        If (tempstr2 = "I") Then

                                                            CurInfo(LocIndex).PartResps(Start).Responses &= Resp & " i;"

                                                            prevIndex = Ival
                                                            ' Timed scoring: when the response came at or after
                                                            ' StartTime and the points are positive, they are
                                                            ' scaled by the time left. Example: window 1000 to
                                                            ' 1100, response at 1025, 100 points gives
                                                            ' 75/100*100 = 75; a response after EndTime gets 0.
                                                            If ((IsMicro = True) AndAlso (StartTime <= CLng(RSplits(i)) And prevIndex > 0)) Then
                                                                CurSecs = EndTime - CLng(RSplits(i))
                                                                If ((TotalSecs > 0) And CurSecs <= TotalSecs) Then
                                                                    prevIndex = Math.Round(((CurSecs / TotalSecs) * prevIndex), MidpointRounding.AwayFromZero)
                                                                Else
                                                                    prevIndex = 0
                                                                End If
                                                            End If
                                                            CurInfo(LocIndex).PartResps(Start).PTotal += prevIndex
                                                        ElseIf (tempstr2 = "C") Then
                                                            CurInfo(LocIndex).PartResps(Start).Responses &= Resp & " c;"
                                                            CurInfo(LocIndex).PartResps(Start).CTotal += 1
                                                            prevIndex = Cval
                                                            If ((IsMicro = True) AndAlso (StartTime <= CLng(RSplits(i)) And prevIndex > 0)) Then
                                                                CurSecs = EndTime - CLng(RSplits(i))
                                                                If ((TotalSecs > 0) And CurSecs <= TotalSecs) Then
                                                                    prevIndex = Math.Round((CurSecs / TotalSecs) * prevIndex, MidpointRounding.AwayFromZero)
                                                                Else
                                                                    prevIndex = 0
                                                                End If
                                                            End If
                                                            CurInfo(LocIndex).PartResps(Start).PTotal += prevIndex
                                                        Else

                                                            ' For numeric keys the answer's own value is the
                                                            ' points; a value of 0 skips scaling and adds
                                                            ' nothing.
                                                            prevIndex = Val(Corr(Resp - 1))
                                                            CurInfo(LocIndex).PartResps(Start).Responses &= Resp & " c;"

                                                            If ((IsMicro = True) AndAlso (StartTime <= CLng(RSplits(i)) And prevIndex > 0)) Then
                                                                CurSecs = (EndTime - CLng(RSplits(i)))
                                                                If ((TotalSecs > 0) And CurSecs <= TotalSecs) Then
                                                                    prevIndex = Math.Round(((CurSecs / TotalSecs) * prevIndex), MidpointRounding.AwayFromZero)
                                                                Else
                                                                    prevIndex = 0
                                                                End If
                                                            End If
                                                            CurInfo(LocIndex).PartResps(Start).PTotal += prevIndex

                                                        End If
                                                    Else
                                                        ' The answer number has no entry in Corr.
                                                        CurInfo(LocIndex).PartResps(Start).Responses &= "-;"
                                                    End If
                                                End If
                                            Else
                                                ' Multi-digit response: tempCorr collects "digit
                                                ' mark," items for each digit, later closed with
                                                ' ";". Digits here map "0" to 10 with no zero-based
                                                ' shift.
                                                tempCorr = ""
                                                For Resp = 1 To 50
                                                    CurGrade(Resp) = False
                                                Next
                                                ' Each character is taken as its own answer number;
                                                ' Val of a single digit gives 0 to 9.
                                                For Resp = 1 To Len(Split(Secs, ";")(i))
                                                    tempstr = Split(Secs, ";")(i)
                                                    Resp2 = Val(VB.Mid(tempstr, Resp, 1))
                                                    ' Only "0" maps to 10 here, so answer numbers range
                                                    ' from 1 to 10 and CurGrade(1..50) is large enough.
                                                    If (Resp2 = 0) Then Resp2 = 10
                                                    If (Not Graded) Then
                                                        tempCorr = tempCorr & Resp2 & ","
                                                    Else
                                                        If (Resp2 - 1) <= UBound(Corr) Then
                                                            Select Case Corr(Resp2 - 1)
                                                                Case "I"
                                                                    GetCorrect = True
                                                                    tempCorr &= Resp2 & " i,"
                                                                    prevIndex = Ival
                                                                    If ((IsMicro = True) AndAlso (StartTime <= CLng(RSplits(i)) And prevIndex > 0)) Then
                                                                        CurSecs = (EndTime - CLng(RSplits(i)))
                                                                        If ((TotalSecs > 0) And CurSecs <= TotalSecs) Then
                                                                            prevIndex = Math.Round((CurSecs / TotalSecs) * prevIndex, MidpointRounding.AwayFromZero)
                                                                        Else
                                                                            prevIndex = 0
                                                                        End If
                                                                    End If
                                                                    CurInfo(LocIndex).PartResps(Start).PTotal += prevIndex
                                                                Case "C"
                                                                    GetCorrect = True
                                                                    ' The first time a correct digit appears it scores
                                                                    ' Cval; a repeat of the same digit is marked " i"
                                                                    ' and scores nothing, which also stops the response
                                                                    ' from counting as correct.
                                                                    If (CurGrade(Resp2) = False) Then
                                                                        tempCorr &= Resp2 & " c,"

                                                                        prevIndex = Cval
                                                                        If ((IsMicro = True) AndAlso (StartTime <= CLng(RSplits(i)) And prevIndex > 0)) Then
                                                                            CurSecs = (EndTime - CLng(RSplits(i)))
                                                                            If ((TotalSecs > 0) And CurSecs <= TotalSecs) Then
                                                                                prevIndex = Math.Round((CurSecs / TotalSecs) * prevIndex, MidpointRounding.AwayFromZero)
                                                                            Else
                                                                                prevIndex = 0
                                                                            End If
                                                                        End If
                                                                        CurInfo(LocIndex).PartResps(Start).PTotal += prevIndex
                                                                    Else
                                                                        tempCorr &= Resp2 & " i,"
                                                                    End If
                                                                ' Numeric keys leave the digit unmarked and add its
                                                                ' value as points; GetCorrect turns False, so a
                                                                ' response ending on such a digit is not counted in
                                                                ' CTotal.
                                                                Case Else
                                                                    GetCorrect = False
                                                                    tempCorr &= Resp2 & ","
                                                                    prevIndex = Val(Corr(Resp2 - 1))

                                                                    If ((IsMicro = True) AndAlso (StartTime <= CLng(RSplits(i)) And prevIndex > 0)) Then
                                                                        CurSecs = (EndTime - CLng(RSplits(i)))
                                                                        If ((TotalSecs > 0) And CurSecs <= TotalSecs) Then
                                                                            prevIndex = Math.Round((CurSecs / TotalSecs) * prevIndex, MidpointRounding.AwayFromZero)
                                                                        Else
                                                                            prevIndex = 0
                                                                        End If
                                                                    End If
                                                                    CurInfo(LocIndex).PartResps(Start).PTotal += prevIndex
                                                            End Select
                                                            CurGrade(Resp2) = True
                                                        End If
                                                    End If
                                                Next
                                                ' A multi-digit response adds to CTotal only when
                                                ' the last digit was a correct/incorrect key and no
                                                ' digit is marked "i". Example: key C,I,C with "13"
                                                ' gives "1 c,3 c" and counts; "12" gives "1 c,2 i"
                                                ' and does not.
                                                If (Graded = True) And (GetCorrect = True) Then
                                                    If (InStr(tempCorr, "i") = 0) Then
                                                        CurInfo(LocIndex).PartResps(Start).CTotal += 1
                                                    End If
                                                End If
                                                ' Drops the trailing comma so "1 c,3 c," becomes "1
                                                ' c,3 c" before the ";" separator.
                                                If (Len(tempCorr) > 0) Then tempCorr = VB.Left(tempCorr, Len(tempCorr) - 1)
                                                CurInfo(LocIndex).PartResps(Start).Responses &= tempCorr & ";"
                                            End If
                                        Else
                                            ' Non-numeric or missing token for this key.
                                            CurInfo(LocIndex).PartResps(Start).Responses &= "-;"
                                        End If
                                End Select
                                Start += 1
                            Next
                            For i = 0 To UBound(CurInfo)
                                If (i <> LocIndex) Then
                                    If (CurInfo(i).QuesCount <> QuesCount) Then
                                        Start = CurInfo(i).StartKey
                                        For j = 0 To CurInfo(i).EndKey - CurInfo(i).StartKey
                                            Start += 1
                                        Next
                                    End If
                                End If
                            Next

                        End If
                    Next
                End If
                QuesCount += 1
            Next
        End If

        'here's where I add onto the end of the string
        'so we keep everyone up to speed

        QuesCount = 0
        ' Padding pass: every device string in every location is extended with "-;" up to the
        ' highest question count seen, including keys that never answered, so all strings have the
        ' same number of tokens.
        If (Not CurInfo Is Nothing) Then
            For i = 0 To UBound(CurInfo)
                If (CurInfo(i).QuesCount > QuesCount) Then
                    QuesCount = CurInfo(i).QuesCount
                End If
            Next
            'now that we know the slide count
            'we just look thru the curinfo array for blank
            'responses and add them when necessary
            For i = 0 To UBound(CurInfo)
                For j = 0 To UBound(CurInfo(i).PartResps)
                    ' Responses always ends in ";", so the upper bound of its split is the token
                    ' count, e.g. "3;-;" gives 2; with a maximum of 5 it gets three more "-;".
                    DQCount = UBound(Split(CurInfo(i).PartResps(j).Responses, ";"))
                    If (DQCount < QuesCount) Then
                        BlankResps = QuesCount - DQCount
                        For Resp = 1 To BlankResps
                            CurInfo(i).PartResps(j).Responses &= "-;"
                        Next
                    End If
                Next
            Next
        End If
        ' Publishes the correct/incorrect question count for other members of the form.
        m_iCTotal = CResps
        Return True

    End Function

    '-------------------------------------------------------------------------
    Public Function GetBlankResponses(ByVal NumResponses As Integer) As String
        ' Returns "-;" repeated NumResponses times, e.g. 2 gives "-;-;"; for zero or a negative
        ' count Temp is never assigned and the result is Nothing, which &= treats as an empty
        ' string.
        Dim k As Integer
        Dim Temp As String
        For k = 1 To NumResponses
            Temp &= "-;"
        Next
        Return Temp
    End Function

    '---------------------------------------------------------------------------------
    Private Function FillPartInfo(ByRef PartList As Structures.ParticipantList, ByRef XMLDoc As Xml.XmlDocument) As Boolean

        ' Fills PartList from the "participantlist" element after calling PartList.Init: headers
        ' come from "headeritems", participants are grouped by location, and each participant's
        ' fields are stored by header position. Returns whether any participants were found; a
        ' missing or empty participant list gives False.
        Dim oCurNode As Xml.XmlElement
        Dim oRootNode As Xml.XmlElement
        Dim oPartNode As Xml.XmlElement
        Dim ChildNode As Xml.XmlElement
        Dim i As Integer
        Dim LocIndex As Integer
        Dim Index As Integer
        Dim HeaderIndex As Integer
        Dim tempHdr As String
        Dim HasParts As Boolean

        HasParts = True
        'gets populated in args
        PartList.Init()

        oCurNode = XMLDoc.DocumentElement.SelectSingleNode("participantlist")
        If (Not oCurNode Is Nothing) Then

            If (oCurNode.HasChildNodes = True) Then

                'ok get the headers
                'let's redim here as well
                'First going to go header-header
                'and populate headerindex and Pfields
                i = 0
                Dim oHeader As Xml.XmlElement

                ' Headers are read in order, so the position i stored in HeaderNameHash matches
                ' the field slot in each participant's Pfields; a repeated header text makes
                ' Hashtable.Add throw.
                oRootNode = oCurNode.SelectSingleNode("headeritems")
                For Each oHeader In oRootNode
                    PartList.HeaderIndex.Add(oHeader.InnerText)
                    PartList.HeaderTypes.Add(oHeader.GetAttribute("type"))
                    PartList.HeaderNameHash.Add(oHeader.InnerText, i)
                    i += 1
                Next

                'now we go participant-participant
                'first thing we do is check to see if the location
                'exists, if not we add it as a key to the hash
                'table and set all of the values
                oRootNode = oCurNode.SelectSingleNode("participants")
                ' PartList.LocIndex holds location names parallel to PartList.Location, so the
                ' index of a name is the index of its location record.
                For Each oPartNode In oRootNode

                    'ok see if we have the location
                    If (PartList.LocIndex Is Nothing) Then
                        ReDim Preserve PartList.LocIndex(0)
                        ReDim Preserve PartList.Location(0)
                        PartList.LocIndex(0) = oPartNode.GetAttribute("location")
                        LocIndex = 0
                    Else
                        LocIndex = Array.IndexOf(PartList.LocIndex, oPartNode.GetAttribute("location"))
                        If (LocIndex = -1) Then

                            LocIndex = UBound(PartList.LocIndex) + 1
                            ReDim Preserve PartList.LocIndex(LocIndex)
                            ReDim Preserve PartList.Location(LocIndex)
                            PartList.LocIndex(LocIndex) = oPartNode.GetAttribute("location")
                        End If
                    End If
                    'increment the participant
                    If (PartList.Location(LocIndex).Participant Is Nothing) Then
                        ' Each new participant gets a Pfields slot for every header, and
                        ' UnitIDIndex grows alongside Participant so that both arrays share the
                        ' same index.
                        ReDim Preserve PartList.Location(LocIndex).Participant(0)
                        ReDim Preserve PartList.Location(LocIndex).UnitIDIndex(0)
                        ReDim Preserve PartList.Location(LocIndex).Participant(0).Pfields(PartList.HeaderNameHash.Count() - 1)
                        Index = 0

                    Else
                        'increment the index to get our next participant
                        Index = UBound(PartList.Location(LocIndex).Participant) + 1
                        ReDim Preserve PartList.Location(LocIndex).Participant(Index)
                        ReDim Preserve PartList.Location(LocIndex).UnitIDIndex(Index)
                        ReDim Preserve PartList.Location(LocIndex).Participant(Index).Pfields(PartList.HeaderNameHash.Count() - 1)

                    End If
                    PartList.Location(LocIndex).Participant(Index).ID = oPartNode.GetAttribute("id")
                    ' Val turns a missing or non-numeric unitid into 0.
                    PartList.Location(LocIndex).Participant(Index).UnitID = Val(oPartNode.GetAttribute("unitid"))
                    PartList.Location(LocIndex).UnitIDIndex(Index) = PartList.Location(LocIndex).Participant(Index).UnitID
                    For Each ChildNode In oPartNode
                        'now we just iterate thru next
                        'go thru header and populate pfields

                        If (m_oHeaderDefs.Contains(ChildNode.Name)) Then
                            tempHdr = m_oHeaderDefs(ChildNode.Name)
                        Else
                            tempHdr = ChildNode.GetAttribute("name")
                        End If

                        HeaderIndex = PartList.HeaderNameHash(tempHdr)
                        PartList.Location(LocIndex).Participant(Index).Pfields(HeaderIndex) = ChildNode.InnerText
                    Next

                Next
            Else
                HasParts = False
            End If
        Else
            HasParts = False
        End If

        ' Setting the references to Nothing does not affect the result; the return value is the
        ' same flag just stored.
        PartList.HasParticipants = HasParts
        'release our reference to our document
        'properly. .too much to remember in
        'vb.net to think this wasn't necssary
        oCurNode = Nothing
        oPartNode = Nothing
        ChildNode = Nothing
        oRootNode = Nothing
        Return PartList.HasParticipants

    End Function

    '----------------------------------------------------------------------------------
    Public Sub InitValues()
        ' Fills both label tables once; because each is only filled when empty, repeated calls do
        ' not hit duplicate-key errors from Hashtable.Add. Both hashtables must already be created
        ' before this runs.
        If (m_oHeaderDefs.Count = 0) Then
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

        ' Each pair here is the reverse of a pair above, so a label can be turned back into its
        ' element name.
        If (m_oHeaderFieldDefs.Count = 0) Then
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
