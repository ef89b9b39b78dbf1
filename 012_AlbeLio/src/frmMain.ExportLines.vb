Imports System.IO
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' How scores are worked out: CI counts each graded question as correct or incorrect, PVALS
    ''' adds the point values of the answers given.
    ''' </summary>
    Public Enum CalculateScore
        CI = 1
        PVALS = 2
    End Enum

    ''' <summary>
    ''' One export field: the value between qualifiers, followed by the delimiter. After a join
    ''' column (m_bJoin) the field is still open, so the value follows the join delimiter.
    ''' </summary>
    Private Function ExportField(ByVal Value As String) As String
        If m_bJoin Then
            m_bJoin = False
            Return m_tExport.JoinDelimiter & Value & m_tExport.Qualifier & m_tExport.Delimiter
        End If
        Return m_tExport.Qualifier & Value & m_tExport.Qualifier & m_tExport.Delimiter
    End Function

    ''' <summary>
    ''' The response of participant PartIdx at location Loc to question Ques (1-based, as in
    ''' m_tQnA), "" when there is none.
    ''' </summary>
    Private Function GetPartResponse(ByVal Loc As Integer, ByVal PartIdx As Integer, ByVal Ques As Integer) As String
        If Not PartHasResponses(Loc, PartIdx) Then Return ""
        Dim sParts() As String = Split(m_tResponses(Loc).PartResps(Val(m_tCurPartList.Location(Loc).Participant(PartIdx).UnitID)).Responses, ";")
        If Ques - 1 > UBound(sParts) OrElse sParts(Ques - 1) = "-" Then Return ""
        Return sParts(Ques - 1)
    End Function

    ''' <summary>
    ''' Whether the participant has responses: only such participants get lines of their own in
    ''' the export, so only they get response fields on question lines too.
    ''' </summary>
    Private Function PartHasResponses(ByVal Loc As Integer, ByVal PartIdx As Integer) As Boolean
        Dim lUnit As Long = Val(m_tCurPartList.Location(Loc).Participant(PartIdx).UnitID)
        If m_tResponses(Loc).PartResps Is Nothing OrElse lUnit > UBound(m_tResponses(Loc).PartResps) Then Return False
        Return m_tResponses(Loc).PartResps(lUnit).Responses <> ""
    End Function

    ''' <summary>
    ''' One export cell (or several, for answers and responses) for the DataView column Tag. Index is
    ''' the question index (0-based) on question lines and the participant's position within
    ''' location m_iLocIndex on participant lines.
    ''' </summary>
    Private Function GetLine(ByVal Tag As String, ByVal Index As Integer) As String
        Dim sLine As String = ""
        Dim i, l, p As Integer
        Select Case Tag
            Case "Q"
                sLine = ExportField(m_tQnA(Index + 1).Question)
            Case "A"
                If m_tExport.ShowAnswers Then
                    For i = 1 To m_tQnA(Index + 1).AnswerCnt
                        If Not m_tExport.JustCorrect OrElse LCase(m_tQnA(Index + 1).Answers(i).AnswerVal) = "correct" Then
                            sLine &= ExportField(m_tQnA(Index + 1).Answers(i).AnswerTxt)
                        End If
                    Next
                End If
            Case "B"
                sLine = ExportField("")
            Case "R"
                If m_tExport.HorizontalResults Then
                    ' A question line holds the responses of every participant to that question.
                    For l = 0 To UBound(m_tCurPartList.Location)
                        For p = 0 To UBound(m_tCurPartList.Location(l).Participant)
                            If PartHasResponses(l, p) Then sLine &= ExportField(GetPartResponse(l, p, Index + 1))
                        Next
                    Next
                Else
                    ' A participant line holds the participant's response to each checked question.
                    For i = 1 To UBound(m_tQnA)
                        If QuestionView.Items(i - 1).Checked Then
                            sLine &= ExportField(GetPartResponse(m_iLocIndex, Index, i))
                        End If
                    Next
                End If
            Case "Sp", "Sl", "Sv"
                ' With horizontal responses GetLine serves question lines only; the scores stand on
                ' the participant lines, which BuildExport writes itself.
                If Not m_tExport.HorizontalResults Then
                    sLine = ExportField(GetScore(m_iLocIndex, Index, InStr("plv", Tag.Substring(1))))
                End If
            Case Else
                If IsNumeric(Tag) Then
                    Dim tPart As PartListFields = m_tCurPartList.Location(m_iLocIndex).Participant(Index)
                    Dim sHeader As String = m_tCurPartList.HeaderIndex(CInt(Tag))
                    Select Case sHeader
                        Case LanguageInitialization.DISPLAYTEXT.Item("Loc")
                            sLine = ExportField(m_tCurPartList.LocIndex(m_iLocIndex))
                        Case LanguageInitialization.DISPLAYTEXT.Item("Dev#")
                            sLine = ExportField(tPart.UnitID)
                        Case LanguageInitialization.DISPLAYTEXT.Item("DevID")
                            sLine = ExportField(tPart.ID)
                        Case Else
                            sLine = ExportField(tPart.Pfields(m_tCurPartList.HeaderNameHash(sHeader)))
                    End Select
                End If
        End Select
        Return sLine
    End Function

    ''' <summary>
    ''' The points an answer value stands for: a number as it is, Correct and Incorrect as the
    ''' question's default values, anything else nothing.
    ''' </summary>
    Private Function AnswerPoints(ByVal Ques As Integer, ByVal AnswerVal As String) As Double
        If IsNumeric(AnswerVal) Then Return Val(AnswerVal)
        Select Case LCase(AnswerVal)
            Case "correct" : Return m_tQnA(Ques).DefaultCorrect
            Case "incorrect" : Return m_tQnA(Ques).DefaultIncorrect
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' The score of participant PartIdx at location Loc over the checked, graded questions (those
    ''' with answer values). Kind 1 gives the percent, 2 the letter of m_tScale, 3 the points:
    ''' the points given under PVALS, or the percent of TotalPoints under CI. Questions checked in
    ''' Bonusview add what was earned but nothing to what could be earned.
    ''' </summary>
    Private Function GetScore(ByVal Loc As Integer, ByVal PartIdx As Integer, ByVal Kind As Integer) As String
        Dim dEarned, dPossible, dBest, dPercent As Double
        Dim i, j As Integer
        Dim bBonus As Boolean
        For i = 1 To UBound(m_tQnA)
            If Not QuestionView.Items(i - 1).Checked Then Continue For
            Dim bGraded As Boolean = False
            For j = 1 To m_tQnA(i).AnswerCnt
                If m_tQnA(i).Answers(j).AnswerVal <> "" Then bGraded = True
            Next
            If Not bGraded Then Continue For
            bBonus = False
            For Each oItem As ListViewItem In Bonusview.Items
                If oItem.Checked AndAlso CInt(oItem.Tag) = i Then bBonus = True
            Next

            Dim sResp As String = GetPartResponse(Loc, PartIdx, i)
            Dim bCorrect As Boolean = False
            Dim dPoints As Double = 0
            Select Case m_tQnA(i).SlideType
                Case "F"
                    For j = 1 To m_tQnA(i).AnswerCnt
                        If sResp <> "" AndAlso LCase(Trim(sResp)) = LCase(Trim(m_tQnA(i).Answers(j).AnswerTxt)) Then
                            bCorrect = LCase(m_tQnA(i).Answers(j).AnswerVal) <> "incorrect"
                            dPoints = AnswerPoints(i, m_tQnA(i).Answers(j).AnswerVal)
                        End If
                    Next
                    If Not bCorrect AndAlso m_tQnA(i).AnswerCnt > 0 Then dPoints = m_tQnA(i).DefaultIncorrect
                    dBest = AnswerPoints(i, m_tQnA(i).Answers(1).AnswerVal)
                Case "H"
                    bCorrect = sResp <> "" AndAlso Replace(sResp, ",", "") = Join(m_tQnA(i).MatchOrder, "")
                    dPoints = IIf(bCorrect, m_tQnA(i).DefaultCorrect, m_tQnA(i).DefaultIncorrect)
                    dBest = m_tQnA(i).DefaultCorrect
                Case Else
                    dBest = 0
                    For j = 1 To m_tQnA(i).AnswerCnt
                        dBest = Math.Max(dBest, AnswerPoints(i, m_tQnA(i).Answers(j).AnswerVal))
                    Next
                    If sResp <> "" Then
                        bCorrect = True
                        For Each sChoice As String In Split(sResp, ",")
                            j = CInt(Val(sChoice))
                            If m_tQnA(i).ZeroBased Then j += 1
                            If j < 1 OrElse j > m_tQnA(i).AnswerCnt Then
                                bCorrect = False
                            Else
                                If LCase(m_tQnA(i).Answers(j).AnswerVal) <> "correct" Then bCorrect = False
                                dPoints += AnswerPoints(i, m_tQnA(i).Answers(j).AnswerVal)
                            End If
                        Next
                    End If
            End Select

            If m_tExport.CalculateType = CalculateScore.PVALS Then
                dEarned += dPoints
                If Not bBonus Then dPossible += dBest
            Else
                If bCorrect Then dEarned += 1
                If Not bBonus Then dPossible += 1
            End If
        Next

        If dPossible > 0 Then dPercent = dEarned / dPossible * 100
        Select Case Kind
            Case 1
                Return Format(dPercent, "0.##")
            Case 2
                Dim dScaled As Double = dPercent * m_tScale.Max / 100
                If dScaled >= m_tScale.ALow Then Return "A"
                If dScaled >= m_tScale.BLow Then Return "B"
                If dScaled >= m_tScale.CLow Then Return "C"
                If dScaled >= m_tScale.DLow Then Return "D"
                Return "F"
            Case Else
                If m_tExport.CalculateType = CalculateScore.PVALS Then Return Format(dEarned, "0.##")
                Return Format(dPercent * m_tScale.TotalPoints / 100, "0.##")
        End Select
    End Function

    ''' <summary>
    ''' Fills ResultsView (Responses tab) with the responses as the export lays them out: with
    ''' optHorizontal one row per checked question and one column per participant, otherwise one
    ''' row per participant and one column per checked question.
    ''' </summary>
    Private Sub FillResults()
        Dim l, p, i As Integer
        If m_tQnA Is Nothing OrElse m_tResponses Is Nothing OrElse m_tCurPartList.Location Is Nothing OrElse QuestionView.Items.Count < UBound(m_tQnA) Then Exit Sub
        ResultsView.Clear()
        If optHorizontal.Checked Then
            ResultsView.Columns.Add(LanguageInitialization.DISPLAYTEXT("Ques"), 150)
            For l = 0 To UBound(m_tCurPartList.Location)
                For p = 0 To UBound(m_tCurPartList.Location(l).Participant)
                    If PartHasResponses(l, p) Then ResultsView.Columns.Add(m_tCurPartList.LocIndex(l) & " - " & m_tCurPartList.Location(l).Participant(p).UnitID, 80)
                Next
            Next
            For i = 1 To UBound(m_tQnA)
                If Not QuestionView.Items(i - 1).Checked Then Continue For
                Dim oItem As ListViewItem = ResultsView.Items.Add(m_tQnA(i).Question, 13)
                For l = 0 To UBound(m_tCurPartList.Location)
                    For p = 0 To UBound(m_tCurPartList.Location(l).Participant)
                        If PartHasResponses(l, p) Then oItem.SubItems.Add(GetPartResponse(l, p, i))
                    Next
                Next
            Next
        Else
            ResultsView.Columns.Add(LanguageInitialization.DISPLAYTEXT("FillResLocDev"), 120)
            For i = 1 To UBound(m_tQnA)
                If QuestionView.Items(i - 1).Checked Then ResultsView.Columns.Add(CStr(i), 60)
            Next
            For l = 0 To UBound(m_tCurPartList.Location)
                For p = 0 To UBound(m_tCurPartList.Location(l).Participant)
                    If Not PartHasResponses(l, p) Then Continue For
                    Dim oItem As ListViewItem = ResultsView.Items.Add(m_tCurPartList.LocIndex(l) & " - " & m_tCurPartList.Location(l).Participant(p).UnitID, 13)
                    For i = 1 To UBound(m_tQnA)
                        If QuestionView.Items(i - 1).Checked Then oItem.SubItems.Add(GetPartResponse(l, p, i))
                    Next
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves the export text of step 4 to the text file the user picks.
    ''' </summary>
    Private Sub SaveExport()
        SaveFileDialog1.Title = LanguageInitialization.DISPLAYTEXT("SvExpData")
        SaveFileDialog1.Filter = LanguageInitialization.DISPLAYTEXT("SvExpTxt") & " (*.txt)|*.txt|" & LanguageInitialization.DISPLAYTEXT("SvExpTPExp") & " (*.*)|*.*"
        SaveFileDialog1.FileName = ""
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        File.WriteAllText(SaveFileDialog1.FileName, txtExport.Text)
        m_bExportSaved = True
        MessageBox.Show(SaveFileDialog1.FileName & " " & LanguageInitialization.DISPLAYTEXT("SvExpComp"), LanguageInitialization.DISPLAYTEXT("SvExpCompTitle"))
    End Sub

    ''' <summary>
    ''' Merges the sessions selected in lv (the current session among them) into one session file,
    ''' SaveName. Each session is unzipped into Temp\1..n; the questions of all of them, with
    ''' their responses, go into Temp\Master\TPSession.xml in order. With bComplete the
    ''' participant lists are merged too (headers joined, each location's devices once), and with
    ''' ChkIncludePPT the presentations are copied beside it. SaveSession zips Temp\Master.
    ''' </summary>
    Private Sub MergeSessions(ByVal bComplete As Boolean, ByVal SaveName As String, ByVal lv As ListView)
        Dim sTemp As String = USERAPPDATA & "\Temp"
        Dim sFolder As String = IIf(lv Is BackupView, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")
        Dim n As Integer = 0
        Dim oMaster As XmlDocument = Nothing

        Me.Cursor = Cursors.WaitCursor
        If Directory.Exists(sTemp) Then Directory.Delete(sTemp, True)
        Directory.CreateDirectory(sTemp & "\Master")
        For Each oItem As ListViewItem In lv.SelectedItems
            n += 1
            Directory.CreateDirectory(sTemp & "\" & n)
            If CStr(oItem.Tag) = "Current Session" Then
                File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", sTemp & "\" & n & "\TPSession.xml")
            Else
                UnZipFile(sFolder & "\" & oItem.Text, sTemp & "\" & n)
                If tpzNeedsConverted(sTemp & "\" & n) Then tpzConvert(sTemp & "\" & n)
            End If
            ' A session that could not be converted (the converter has shown why) ends the merge.
            If Not File.Exists(sTemp & "\" & n & "\TPSession.xml") Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Dim oDoc As New XmlDocument
            oDoc.Load(sTemp & "\" & n & "\TPSession.xml")
            If oMaster Is Nothing Then
                oMaster = oDoc
                Continue For
            End If
            Dim oQuestions As XmlElement = oMaster.DocumentElement.SelectSingleNode("questions")
            For Each oQuestion As XmlElement In oDoc.DocumentElement.SelectNodes("questions/question")
                oQuestions.AppendChild(oMaster.ImportNode(oQuestion, True))
            Next
            If bComplete Then MergeParticipants(oMaster, oDoc)
        Next

        Dim iOrder As Integer = 0
        Dim oMasterQuestions As XmlElement = oMaster.DocumentElement.SelectSingleNode("questions")
        For Each oQuestion As XmlElement In oMasterQuestions.SelectNodes("question")
            iOrder += 1
            oQuestion.SetAttribute("order", CStr(iOrder))
        Next
        oMasterQuestions.SetAttribute("count", CStr(iOrder))
        oMaster.DocumentElement.SetAttribute("id", Guid.NewGuid().ToString("N").ToUpper())
        oMaster.DocumentElement.SetAttribute("name", DISPLAYTEXT("MrgSessCreatedOn") & " " & Now.ToString())
        oMaster.Save(sTemp & "\Master\TPSession.xml")
        If ChkIncludePPT.Checked Then MergePPTs(n, Nothing)

        m_sMSaveName = SaveName
        SaveSession(sTemp & "\Master")
        FillSessions(True)
        Me.Cursor = Cursors.Default
        MessageBox.Show(DISPLAYTEXT("MrgSessSucc"), DISPLAYTEXT("TP-Reps"))
    End Sub

    ''' <summary>
    ''' Adds the participant list of oDoc to that of oMaster: header items not yet there, and the
    ''' participants whose location and device number are not yet there.
    ''' </summary>
    Private Sub MergeParticipants(ByVal oMaster As XmlDocument, ByVal oDoc As XmlDocument)
        Dim oFrom As XmlElement = oDoc.DocumentElement.SelectSingleNode("participantlist")
        If oFrom Is Nothing Then Exit Sub
        Dim oTo As XmlElement = oMaster.DocumentElement.SelectSingleNode("participantlist")
        If oTo Is Nothing Then
            oMaster.DocumentElement.AppendChild(oMaster.ImportNode(oFrom, True))
            Exit Sub
        End If
        Dim oHeaders As XmlElement = oTo.SelectSingleNode("headeritems")
        For Each oHeader As XmlElement In oFrom.SelectNodes("headeritems/item")
            Dim bHave As Boolean = False
            For Each oHave As XmlElement In oHeaders.SelectNodes("item")
                If oHave.InnerText = oHeader.InnerText Then bHave = True
            Next
            If Not bHave Then oHeaders.AppendChild(oMaster.ImportNode(oHeader, True))
        Next
        oHeaders.SetAttribute("count", CStr(oHeaders.SelectNodes("item").Count))
        Dim oParts As XmlElement = oTo.SelectSingleNode("participants")
        For Each oPart As XmlElement In oFrom.SelectNodes("participants/participant")
            Dim bFound As Boolean = False
            For Each oHave As XmlElement In oParts.SelectNodes("participant")
                If oHave.GetAttribute("location") = oPart.GetAttribute("location") AndAlso oHave.GetAttribute("unitid") = oPart.GetAttribute("unitid") Then bFound = True
            Next
            If Not bFound Then oParts.AppendChild(oMaster.ImportNode(oPart, True))
        Next
        oParts.SetAttribute("count", CStr(oParts.SelectNodes("participant").Count))
    End Sub

    ''' <summary>
    ''' Deletes every backed-up session file, once the user confirms, and refreshes the list.
    ''' </summary>
    Private Sub BtnClearBkUpSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClearBkUpSession.Click
        If MessageBox.Show(DISPLAYTEXT("BtnClrBkUpPermanent"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        For Each sFile As String In Directory.GetFiles(m_sMyDocs & "\Sessions\Backup")
            File.Delete(sFile)
        Next
        FillSessions()
    End Sub

End Class
