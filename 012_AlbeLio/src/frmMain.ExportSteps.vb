Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Export Data Code "

    Private Sub ChangeExportStep(ByVal stepto As Integer)
        Dim lCnt As Integer
        m_ExportVersion = "2006"
        ' Cleared on every step so a stop set during an earlier step does not end this one.
        m_bStopExportStep = False
        Select Case stepto
            Case 1
                'Export Selection Between Answers or Reports
            Case 2
                'Set the default values
                InitValues()

                'Set the views for participant info, responses, and scores based on the group selection
                If ChkUseSchemes.Checked = False Then
                    ' The first four QnAView items map, in order, to questions, participants,
                    ' responses and scores. The view must hold at least four items.
                    For lCnt = 0 To 3
                        Select Case lCnt
                            Case 0
                                If QnAView.Items(lCnt).Checked = True Then
                                    m_tGoups.QnAInfo = True
                                Else
                                    m_tGoups.QnAInfo = False
                                End If
                            Case 1
                                If QnAView.Items(lCnt).Checked = True Then
                                    m_tGoups.ParInfo = True
                                Else
                                    m_tGoups.ParInfo = False
                                End If
                            Case 2
                                If QnAView.Items(lCnt).Checked = True Then
                                    m_tGoups.ResInfo = True
                                Else
                                    m_tGoups.ResInfo = False
                                End If
                            Case 3
                                If QnAView.Items(lCnt).Checked = True Then
                                    m_tGoups.Scores = True
                                Else
                                    m_tGoups.Scores = False
                                End If
                        End Select
                    Next
                Else
                    ' With schemes on, a selected scheme is required. Otherwise the step ends with
                    ' step 1 still shown, although InitValues has already run.
                    If SchemeView.Items.Count = 0 Or SchemeView.SelectedItems.Count = 0 Then
                        MessageBox.Show(LanguageInitialization.DISPLAYTEXT("ChgExStepNoScheme"), LanguageInitialization.DISPLAYTEXT("TP-Reps"))
                        Exit Sub
                    Else
                        ApplyScheme(SchemeView.SelectedItems(0).Text)
                    End If
                End If

                'Do not display the original two panels anymore
                pnlExportStep1.Visible = False
                pnlExportStep2.Visible = True

                'Set and enable/disable the question view
                If m_tGoups.QnAInfo = True Then
                    System.Windows.Forms.Application.DoEvents()
                    QuestionView.Enabled = True
                Else
                    QuestionView.Enabled = False
                End If
                ' The loaders run whether or not their group is checked; only the views' Enabled
                ' state follows the selection.
                LoadQuestion()

                'Set and enable/disable the participant view
                If m_tGoups.ParInfo = True Then
                    System.Windows.Forms.Application.DoEvents()
                    Partview.Enabled = True
                Else
                    Partview.Enabled = False
                End If
                LoadPartInfo()

                'Set and enable/disable the response view
                If m_tGoups.ResInfo = True Then
                    System.Windows.Forms.Application.DoEvents()
                    pnlResults.Enabled = True
                Else
                    pnlResults.Enabled = False
                End If
                LoadResponses()

                'Set and enable/disable the score view as well as the scale frame
                If m_tGoups.Scores = True Then
                    System.Windows.Forms.Application.DoEvents()
                    Bonusview.Enabled = True
                    Panel3.Enabled = True
                    Panel4.Enabled = True
                    pnlScore.Enabled = True
                    ' Scores are loaded only once, so unchecking and rechecking the group does not
                    ' reload them.
                    If m_tExInfo.ScoresLoaded = False Then
                        LoadBonusView()
                    End If
                Else
                    Bonusview.Enabled = False
                    Panel3.Enabled = False
                    Panel4.Enabled = False
                    pnlScore.Enabled = False
                End If

                'Set the data loaded flag to true so that if the data group checkboxes are
                '  unchecked then check the next checkbox manually the data will not reload
                '  unnecessarily
                m_bDataLoaded = True
                'Fill the results page in with the installed version of excel
                FillResults()

                'Do not allow the user to continue if no groups are checked
                If m_tGoups.ParInfo = False AndAlso m_tGoups.QnAInfo = False AndAlso m_tGoups.ResInfo = False Then
                    TabData.Enabled = False
                Else
                    TabData.Enabled = True
                    System.Windows.Forms.Application.DoEvents()
                End If

                System.Windows.Forms.Application.DoEvents()

                'Set the options used next time when scheme information is loaded
                m_bQSelected = False
                For lCnt = 0 To QuestionView.Items.Count - 1
                    If QuestionView.Items(lCnt).Checked = True Then
                        m_bQSelected = True
                    End If
                Next
                m_bASelected = Me.optAnsNone.Checked
                m_bPSelected = False
                m_bHSelected = Me.optHorizontal.Checked

                'Change the score values and visible available based on the vote types
                ChangeScoreValues()

                'Set the responses all option by default
                optAnsAll.Checked = True
                Cursor.Current = Cursors.Default

            Case 3
                'Set and enable/disable the question view
                '  This code insures that if the data group is selected before
                '  moving to the next step that if all the questions are unchecked
                '  that the data values will be loaded before the user can export
                Dim blnChecked As Boolean = False
                For lCnt = 0 To QuestionView.Items.Count - 1
                    If QuestionView.Items(lCnt).Checked = True Then
                        blnChecked = True
                    End If
                Next

                'Clear the scheme values if key changes have been made
                If m_bQSelected <> blnChecked Then
                    m_bChanged = True
                    Call CloseScheme()
                End If
                If m_bASelected <> Me.optAnsNone.Checked Then
                    m_bChanged = True
                    Call CloseScheme()
                End If
                If m_bPSelected <> False Then
                    m_bChanged = True
                    m_bPSelected = False
                    Call CloseScheme()
                End If
                If Me.optHorizontal.Checked <> m_bHSelected Then
                    m_bChanged = True
                    Call CloseScheme()
                End If

                ' These settings must be filled before CollectData below, which reads ScoreFormat
                ' and HorizontalResults to decide which columns to add.
                m_tExport.Questions = m_tGoups.QnAInfo
                m_tExport.Participants = m_tGoups.ParInfo
                m_tExport.Responses = m_tGoups.ResInfo
                m_tExport.Scores = m_tGoups.Scores

                UpdateScale(1, txtScale1.Text)
                UpdateScale(2, txtScale2.Text)
                UpdateScale(3, txtScale3.Text)
                UpdateScale(4, txtScale4.Text)
                UpdateScale(5, txtScale5.Text)

                'Check to see which score types were selected in the final panel of the second screen
                Dim bSp As Boolean = chkScoreFormat0.Checked
                Dim bSl As Boolean = chkScoreFormat1.Checked
                Dim bSv As Boolean = chkScoreFormat2.Checked

                ' Each of the eight combinations of the three score boxes maps to a code, and
                ' CollectData reads the code back to pick columns: 0 none, 1 percent, 2 letter, 3
                ' point value, 4 all three, 5 percent and letter, 6 letter and point value, 7
                ' percent and point value. For example, percent plus point value gives 7, which
                ' produces the Sp and Sv columns.
                If bSp = False And bSl = False And bSv = False Then
                    m_tExport.ScoreFormat = 0
                ElseIf bSp = True And bSl = False And bSv = False Then
                    m_tExport.ScoreFormat = 1
                ElseIf bSp = False And bSl = True And bSv = False Then
                    m_tExport.ScoreFormat = 2
                ElseIf bSp = False And bSl = False And bSv = True Then
                    m_tExport.ScoreFormat = 3
                ElseIf bSp = True And bSl = True And bSv = True Then
                    m_tExport.ScoreFormat = 4
                ElseIf bSp = True And bSl = True And bSv = False Then
                    m_tExport.ScoreFormat = 5
                ElseIf bSp = False And bSl = True And bSv = True Then
                    m_tExport.ScoreFormat = 6
                ElseIf bSp = True And bSl = False And bSv = True Then
                    m_tExport.ScoreFormat = 7
                End If

                If Me.optHorizontal.Checked = True Then
                    m_tExport.HorizontalResults = True
                Else
                    m_tExport.HorizontalResults = False
                End If

                ' Columns are only rebuilt when something changed. If CollectData sets
                ' m_bStopExportStep, the step ends with panel 2 still shown and m_bChanged still
                ' True, so the next attempt collects again.
                If m_bChanged Then
                    CollectData()
                    If m_bStopExportStep = True Then Exit Sub
                    m_bChanged = False
                End If

                ' Val reads the leading number and gives 0 for empty or non-numeric text; for
                ' example, "12 pts" gives 12.
                m_tScale.TotalPoints = Val(txtTotpoints.Text)

                If m_bDataLoaded = True Then
                    BuildExport(True)
                    System.Windows.Forms.Application.DoEvents()
                End If

                'Do not display the second panel
                pnlExportStep2.Visible = False
                pnlExportStep3.Visible = True
                DataView.Focus()
                ' Selecting the first item throws when DataView is empty, and that exception is
                ' ignored.
                Try
                    DataView.Items(0).Selected = True
                Catch
                End Try

                'Display Data
                If m_bDataLoaded = True Then
                    BuildExport(True)
                    System.Windows.Forms.Application.DoEvents()
                End If

            Case 4
                'Compile data before changing screens to increase performance on slide screen
                PBar.Value = 0
                System.Windows.Forms.Application.DoEvents()
                ' The export is built while panel 3 is still shown, with the progress bar reset
                ' first, so panel 4 appears with the data already compiled.
                BuildExport(False)
                System.Windows.Forms.Application.DoEvents()
                pnlExportStep3.Visible = False
                pnlExportStep4.Visible = True
        End Select
    End Sub

    Public Sub CloseScheme()
        'Clear the scheme field and combobox if changes are made to the
        '  export information
        If m_sCurScheme <> "none" Then
            MsgBox(LanguageInitialization.DISPLAYTEXT("ClSchemeMod") & vbCrLf & LanguageInitialization.DISPLAYTEXT("ClSchemeMustSv"), MsgBoxStyle.Information, LanguageInitialization.DISPLAYTEXT("TP-Reps"))
            ChkUseSchemes.Checked = False
        End If
    End Sub

    Private Sub CollectData()
        'This data collector gets the list of all data in the order
        'defined by the user then adds in the Responses and Scores for
        'Participant names and maintains the identity columns for Participants
        'If the user chooses, the answers for questions are displayed like
        'Answer1:Response1
        Dim X As Integer
        Dim A As Integer
        Dim B As Integer
        Dim iCurPos As Integer
        Dim iNewPos As Integer
        Dim lCnt As Long
        Dim liToFIndex As ListViewItem
        Dim sHeader As String

        iCurPos = 0
        DataView.Items.Clear()

        'Do Questions
        If m_tGoups.QnAInfo Then
            ' Only one Question column is added however many questions are checked, followed by an
            ' Answer column when ShowAnswers is set. If no question is checked, no question column
            ' appears.
            For A = 0 To QuestionView.Items.Count - 1
                If QuestionView.Items(A).Checked = True Then
                    liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("Ques"), 14)
                    liToFIndex.Tag = "Q"
                    liToFIndex.ForeColor = System.Drawing.Color.Blue
                    If m_tExport.ShowAnswers = True Then
                        liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("ColDataAns"), 14)
                        liToFIndex.Tag = "A"
                        liToFIndex.ForeColor = System.Drawing.Color.Blue
                    End If
                    Exit For
                End If
            Next
        End If

        'Do Participants
        If m_tGoups.ParInfo Then
            'Collect all the selected Items with their tags
            For A = 0 To Partview.Items.Count - 1
                If Partview.Items(A).Checked = True Then
                    liToFIndex = DataView.Items.Add(Partview.Items(A).Text, 14)
                    liToFIndex.Tag = Partview.Items(A).Tag
                End If
            Next
        End If

        'Do Scores (any combination of the 3 can be checked though NONE should have been caught by now)
        If m_tGoups.Scores Then
            'Write the 3 headers
            If m_tExport.ScoreFormat = 1 Or m_tExport.ScoreFormat = 4 Or m_tExport.ScoreFormat = 5 Or m_tExport.ScoreFormat = 7 Then
                liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("ColDataScore%"), 14)
                liToFIndex.Tag = "Sp"
            End If
            If m_tExport.ScoreFormat = 2 Or m_tExport.ScoreFormat = 4 Or m_tExport.ScoreFormat = 5 Or m_tExport.ScoreFormat = 6 Then
                liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("ColDataScoreLtr"), 14)
                liToFIndex.Tag = "Sl"
            End If
            If m_tExport.ScoreFormat = 3 Or m_tExport.ScoreFormat = 4 Or m_tExport.ScoreFormat = 6 Or m_tExport.ScoreFormat = 7 Then
                liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("ColDataScorePtVal"), 14)
                liToFIndex.Tag = "Sv"
            End If
        End If

        'The responses column
        If m_tGoups.ResInfo Then
            liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("Resps"), 14)
            liToFIndex.Tag = "R"
            If m_tExport.HorizontalResults = True Then
                liToFIndex.ForeColor = System.Drawing.Color.Blue
            End If
        End If

        'If specific order is used (not this one)
        'add questions, answers, responses and scores by index number
        If m_bUseOrder Then
            ' Cleared at once so the saved order applies to this collection only.
            m_bUseOrder = False
            'Insert Blank Columns
            For A = 0 To UBound(m_sItemOrder)
                If m_sItemOrder(A).Name = "B" Or m_sItemOrder(A).Name = "J" Then
                    lCnt = lCnt + 1
                End If
            Next
            ' One blank or join column is added for each B or J entry before positions are
            ' applied, so the position pass can move them too. A join goes first: MoveItem drops a
            ' join that is the last row, and the columns placed above it push it down into place.
            For A = 0 To UBound(m_sItemOrder)
                If m_sItemOrder(A).Name = "B" Then
                    liToFIndex = DataView.Items.Add(LanguageInitialization.DISPLAYTEXT("ColDataBlank"), 14)
                    liToFIndex.ForeColor = System.Drawing.Color.Red
                    liToFIndex.Tag = "B"
                ElseIf m_sItemOrder(A).Name = "J" Then
                    liToFIndex = DataView.Items.Insert(0, "  +", 14)
                    liToFIndex.Tag = "J"
                    liToFIndex.ForeColor = System.Drawing.Color.Gray
                End If
            Next
            'Now Place columns
            For A = 0 To UBound(m_sItemOrder)
                Select Case m_sItemOrder(A).Name
                    Case "Q"
                        sHeader = LanguageInitialization.DISPLAYTEXT("Ques")
                    Case "A"
                        sHeader = LanguageInitialization.DISPLAYTEXT("ColDataAns")
                    Case "R"
                        sHeader = LanguageInitialization.DISPLAYTEXT("Resps")
                    Case "B"
                        sHeader = LanguageInitialization.DISPLAYTEXT("ColDataBlank")
                    Case "J"
                        ' The join column is looked up by the text it was added with above.
                        sHeader = "  +"
                    Case "Sp"
                        sHeader = LanguageInitialization.DISPLAYTEXT("ColDataScore%")
                    Case "Sl"
                        sHeader = LanguageInitialization.DISPLAYTEXT("ColDataScoreLtr")
                    Case "Sv"
                        sHeader = LanguageInitialization.DISPLAYTEXT("ColDataScorePtVal")
                    Case Else
                        ' Other names are looked up in m_oHeaderDefs, and a name without an entry
                        ' is used as the header text itself.
                        If m_oHeaderDefs.Contains(m_sItemOrder(A).Name) Then
                            sHeader = m_oHeaderDefs.Item(m_sItemOrder(A).Name)
                        Else
                            sHeader = m_sItemOrder(A).Name
                        End If
                End Select
                ' Index is the target position in DataView. A target past the end is clamped to
                ' the last item, so a saved order with more columns than now exist puts the extra
                ' ones at the end.
                iNewPos = m_sItemOrder(A).Index
                If iNewPos > DataView.Items.Count - 1 Then iNewPos = DataView.Items.Count - 1
                B = 0
                ' Matching is by displayed text, so the first item whose text equals the header is
                ' the one moved. When several blank columns share the same text, each B entry
                ' finds the first of them. If no item matches, B stays 0 and nothing moves.
                For X = 0 To DataView.Items.Count - 1
                    If DataView.Items(X).Text = sHeader Then
                        B = iNewPos - X
                        Exit For
                    End If
                Next X
                ' B is the signed distance to travel. A header found at 5 with a target of 2 gives
                ' B = -3, so the item is stepped three times toward the front, one MoveItem call
                ' per step. The bounds checks stop the walk at either end of the list.
                If B <> 0 Then
                    'B = stepsize
                    If B < 0 Then
                        B = B * (-1)
                        iCurPos = X
                        For lCnt = 1 To B
                            'Move item backwards in column
                            If iCurPos > 0 Then
                                MoveItem(0, iCurPos)
                            End If
                            iCurPos = iCurPos - 1
                        Next
                    Else
                        iCurPos = X
                        For lCnt = 1 To B
                            'Move item forwards in column
                            If iCurPos < DataView.Items.Count - 1 Then
                                MoveItem(1, iCurPos)
                            End If
                            iCurPos = iCurPos + 1
                        Next
                    End If
                End If
            Next A
        End If

        'Update the view
        DataView.Refresh()

    End Sub

    Private Function LoadQuestion() As Boolean
        Dim lCnt As Integer
        Dim lRow As Integer
        Dim sPath As String = USERAPPDATA & "\Current Report"
        Dim xmlQuestions As New XmlDocument
        Dim sFilePath As String = USERAPPDATA & "\Current Report"
        Dim lSubCnt As Integer = 0
        Dim xmlNode As XmlElement
        Dim xmlNode2 As XmlElement
        Dim xmlAnswer As XmlElement
        Dim values() As String
        Dim Svalue As String

        Dim strResponses As String 'string to gather the responses (for bubbles)

        'open doc
        Try
            xmlQuestions.Load(sFilePath & "\TPSession.xml")
        Catch excep As Exception
            MessageBox.Show(excep.ToString)
            Exit Function
        End Try

        ' The session file is read on every call, but parsing happens only the first time. Later
        ' calls leave m_tQnA and QuestionView as they are.
        If m_tExInfo.QnALoaded = True Then Exit Function
        m_tExInfo.QnALoaded = True

        Dim questionsnode As XmlElement = xmlQuestions.DocumentElement.SelectSingleNode("questions")
        ' Without a questions element, the list keeps whatever items it already had.
        If questionsnode Is Nothing = False Then
            Dim q As Integer = 1
            For Each xmlNode In questionsnode.ChildNodes  'for each question
                If xmlNode.GetAttribute("type") = "M" Then
                    'do not add master questions

                Else
                    ' q starts at 1 and advances only for non-master questions, so m_tQnA(0) is
                    ' never filled and entries 1 to n match the numbers shown in QuestionView.
                    ReDim Preserve m_tQnA(q)
                    ' Vertical tab characters are stripped from the question text.
                    m_tQnA(q).Question = Replace(xmlNode.SelectSingleNode("text").InnerText, Chr(11), "")
                    m_tQnA(q).SlideType = xmlNode.GetAttribute("type")
                    If xmlNode.HasAttribute("zerobased") Then
                        ' CBool accepts "True", "False" or numeric text. Anything else throws
                        ' InvalidCastException.
                        m_tQnA(q).ZeroBased = CBool(xmlNode.GetAttribute("zerobased"))
                    Else
                        m_tQnA(q).ZeroBased = False
                    End If
                    If xmlNode.GetAttribute("type") = "F" Then

                        xmlNode2 = xmlNode.SelectSingleNode("keywords")
                        values = Split(xmlNode2.InnerText, ";")
                        Svalue = xmlNode2.GetAttribute("value")

                        If xmlNode.HasAttribute("cvalue") Then
                            ' CInt throws on non-numeric text here, while the other question types
                            ' read the same attributes with Val, which yields 0 instead.
                            m_tQnA(q).DefaultCorrect = CInt(xmlNode.GetAttribute("cvalue"))
                        End If
                        If xmlNode.HasAttribute("ivalue") Then
                            m_tQnA(q).DefaultIncorrect = CInt(xmlNode.GetAttribute("ivalue"))
                        End If

                        strResponses = ""
                        ' The response elements (one per location) are joined with "/", as for
                        ' the other types.
                        For Each xmlNode2 In xmlNode.SelectSingleNode("responses").SelectNodes("response")
                            If strResponses = "" Then
                                strResponses = xmlNode2.InnerText
                            Else
                                strResponses = strResponses & "/" & xmlNode2.InnerText
                            End If
                        Next

                        ' Each keyword becomes one answer, and all of them share the keywords
                        ' value. "red;blue" gives AnswerCnt 2 stored in Answers(1) and Answers(2).
                        ' Empty keyword text still yields one empty answer, and a trailing
                        ' semicolon adds an empty last answer.
                        m_tQnA(q).AnswerCnt = values.Length
                        ReDim Preserve m_tQnA(q).Answers(0 To m_tQnA(q).AnswerCnt)

                    Else
                        If xmlNode.GetAttribute("type") = "H" Then 'for the matching questions, the order they are in matters regarding the outcome, not the order the answers are in.
                            m_tQnA(q).MatchOrder = Split(xmlNode.SelectSingleNode("keywords").InnerText, ";")
                        End If
                        xmlNode2 = xmlNode.SelectSingleNode("answers")
                        m_tQnA(q).AnswerCnt = CLng(xmlNode2.GetAttribute("count"))

                        ' The count attribute sizes the array to indices 0 to count+1, with
                        ' answers stored from 1. The answers element must not hold more than
                        ' count+1 children, or the fill loop below runs past the end.
                        ReDim Preserve m_tQnA(q).Answers(0 To m_tQnA(q).AnswerCnt + 1)
                        lSubCnt = m_tQnA(q).AnswerCnt
                        If xmlNode.HasAttribute("cvalue") Then
                            m_tQnA(q).DefaultCorrect = Val(xmlNode.GetAttribute("cvalue"))
                        End If
                        If xmlNode.HasAttribute("ivalue") Then
                            m_tQnA(q).DefaultIncorrect = Val(xmlNode.GetAttribute("ivalue"))
                        End If
                        strResponses = ""
                        ' Multiple responses are joined with "/": responses "A" and "C" give
                        ' "A/C". Child elements with other names are skipped.
                        For Each xmlNode2 In xmlNode.SelectSingleNode("responses")
                            If xmlNode2.Name = "response" Then
                                If strResponses = "" Then
                                    strResponses = xmlNode2.InnerText
                                Else
                                    strResponses = strResponses & "/" & xmlNode2.InnerText
                                End If
                            End If
                        Next
                    End If
                    m_tQnA(q).Responses = strResponses
                    lRow = 1
                    If xmlNode.GetAttribute("type") = "F" Then
                        For lCnt = 0 To UBound(values)
                            m_tQnA(q).Answers(lRow).AnswerTxt = values(lCnt)
                            m_tQnA(q).Answers(lRow).AnswerVal = Svalue
                            lRow = lRow + 1
                        Next
                    Else
                        For Each xmlAnswer In xmlNode.SelectSingleNode("answers")
                            m_tQnA(q).Answers(lRow).AnswerTxt = xmlAnswer.SelectSingleNode("text").InnerText
                            m_tQnA(q).Answers(lRow).AnswerVal = xmlAnswer.GetAttribute("value")
                            lRow = lRow + 1
                        Next
                    End If

                    q = q + 1
                End If

            Next

            QuestionView.Items.Clear()
            QuestionView.Visible = False
            For lCnt = 1 To UBound(m_tQnA)
                QuestionView.Items.Add(lCnt & ".  " & m_tQnA(lCnt).Question)
                ' Tag holds the m_tQnA index, so list item i-1 refers to m_tQnA(i). Every question
                ' starts out checked.
                QuestionView.Items(lCnt - 1).Tag = lCnt
                QuestionView.Items(lCnt - 1).Checked = True
            Next lCnt

            QuestionView.Refresh()
            QuestionView.Visible = True
        End If

    End Function

#End Region

End Class
