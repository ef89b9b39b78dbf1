#Region " Imports "

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Office
Imports XL = Microsoft.Office.Interop.Excel
Imports System.Threading
Imports System.Xml
Imports security = System.Security.Cryptography
Imports System.Security.Permissions

Imports System.Net.Mail
Imports ChilkatDotNet

Imports Excel = Microsoft.Office.Interop.Excel


#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Global Variables "

    'strings
    
    'False
    
#End Region


#Region " Merge Button Click Event "

    ''' <summary>
    ''' Merges the sessions selected in the active list into one new .tpz file chosen by the user.
    ''' At least two selected items are required.
    ''' </summary>
    Private Sub BtnMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMerge.Click

        Dim sTempName As String, nCount As Short, lvTempView As ListView

        ' m_bOnHold is True while btnNext runs ChangeStep, so clicks that arrive during a step
        ' change are ignored here.
        If m_bOnHold = True Then Exit Sub

        ' Pending window messages are processed and the thread pauses 200 ms before the selection
        ' below is read.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(200)

        ' The radio button decides which list supplies the selection; anything other than
        ' optSessions uses the backup list.
        If optSessions.Checked = True Then
            lvTempView = SessionView
        Else
            lvTempView = BackupView
        End If

        'Exit if Not at least two sessions selected for merging
        If lvTempView.SelectedItems.Count < 2 Then
            MessageBox.Show(CStr(DISPLAYTEXT.Item("BtnMrg2Fil")), CStr(DISPLAYTEXT.Item("Turning")), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        sTempName = CreateSessionName(CStr(DISPLAYTEXT.Item("BtnMerge")))
        SaveFileDialog1.Title = CStr(DISPLAYTEXT.Item("BtnMrgTitle"))
        SaveFileDialog1.FileName = sTempName
        SaveFileDialog1.DefaultExt = ".tpz"
        SaveFileDialog1.Filter = CStr(DISPLAYTEXT.Item("BtnMrgFilter")) + " (*.tpz)|*.tpz"
        SaveFileDialog1.FilterIndex = 0
        SaveFileDialog1.InitialDirectory = m_sMyDocs + "\Sessions"
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        m_sMSaveName = Trim(SaveFileDialog1.FileName)
        'Make sure extension exists
        If Not (m_sMSaveName.Substring(m_sMSaveName.Length - 4, 4) = ".tpz") Then m_sMSaveName += ".tpz"
        'Initialize Variables
        InitValues()
        ' The merge reads the selected items of the same list that passed the two-item check
        ' above.
        MergeSessions(True, m_sMSaveName, lvTempView)

    End Sub

#End Region

#Region " Extract PowerPoint Button Click Event "

    ''' <summary>
    ''' Exports the sessions selected in the active list; at least one selected item is required.
    ''' </summary>
    Private Sub BtnExtractPPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExtractPPP.Click

        Dim lvTempView As ListView

        If m_bOnHold = True Then Exit Sub

        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(200)

        If optSessions.Checked = True Then
            lvTempView = SessionView
        Else
            lvTempView = BackupView
        End If

        'Exit if Not at least one Session Selected for Exporting
        If lvTempView.SelectedItems.Count = 0 Then
            MessageBox.Show(CStr(DISPLAYTEXT.Item("BtnExtSel2Cont")), CStr(DISPLAYTEXT.Item("TP-Reps")), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ExportPowerPoint()

    End Sub

#End Region

#Region " NEXT Button Click Event "

    ''' <summary>
    ''' Advances the wizard one step or, once the button shows the finish text, leaves the program.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Dim nCount As Integer, bCheckExists As Boolean = False

        If m_bOnHold = True Then Exit Sub

        'Check Data before moving to the next Step

        If pnlExportStep2.Visible = True Then

            ' When the participant list shows no checkboxes it never counts as a choice, so one of
            ' the three score formats must be ticked instead.
            If Partview.CheckBoxes = True Then
                For nCount = 0 To Partview.Items.Count - 1
                    If Partview.Items(nCount).Checked = True Then
                        bCheckExists = True
                        Exit For
                    End If
                Next
            End If
            
            If bCheckExists = False Then
                If chkScoreFormat0.Checked = True Then
                    bCheckExists = True
                ElseIf chkScoreFormat1.Checked = True Then
                    bCheckExists = True
                ElseIf chkScoreFormat2.Checked = True Then
                    bCheckExists = True
                End If
            End If
            
            If bCheckExists = False Then
                MsgBox(CStr(DISPLAYTEXT.Item("BtnNextChkABox")), MsgBoxStyle.Information, CStr(DISPLAYTEXT.Item("TP-Reps")))
                Exit Sub
            End If
        End If

        ' The button text doubles as the mode flag: only when it equals the localized "btnFinish"
        ' text does a click exit instead of advancing.
        If Not btnNext.Text = CStr(DISPLAYTEXT.Item("btnFinish")) Then
            ' The hold flag and disabled button stay in place for the whole ChangeStep call, so a
            ' second click cannot start another step change.
            m_bOnHold = True
            btnNext.Enabled = False
            ChangeStep(True)
            ' After the step change, Next is enabled again only if the finish button did not
            ' become visible.
            If btnFinish.Visible = False Then
                btnNext.Enabled = True
            End If
            m_bOnHold = False
        Else
            ' Leaving from the report panel before any report was generated needs a Yes answer; No
            ' keeps the wizard open.
            If (pnlGenReports.Visible = True) And m_bReportGenerated = False Then
                If MessageBox.Show(CStr(DISPLAYTEXT.Item("BtnNextExit")), CStr(DISPLAYTEXT.Item("BtnNextExit")), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then Exit Sub
            End If

            'exit the program
            ExitReports()
        End If

    End Sub

#End Region

#Region " BACK Button Click Event "

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        'Move back to the Last Viewed Step
        If m_bOnHold = True Then Exit Sub

        ChangeStep(False)

    End Sub

#End Region

#Region " CANCEL Button Click Event "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        If m_bOnHold = True Then Exit Sub

        'Exit the Reporting Application
        ExitReports()

    End Sub

#End Region

#Region " Edit Questions View Selected Index Changed Sub "

    ''' <summary>
    ''' Refills the answer list for the selected question. The row index is used directly as an
    ''' index into m_oNode, so the question list must keep the same order as m_oNode.
    ''' </summary>
    Private Sub EditQuesView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditQuesView.SelectedIndexChanged

        Dim nCount As Integer, nSelectedQNum As Integer
        Dim xCorrectAnswer As XmlElement = Nothing, xCorrAnsText As XmlElement = Nothing
        Dim xKeywordText As XmlElement = Nothing, xQuestionNode1 As XmlElement = Nothing
        Dim sKeywords As String

        ' SelectedIndexChanged also fires when the selection is cleared; SelectedItems(0) then
        ' throws, the Catch swallows it, and the answer list stays empty.
        Try
            'Exit sub if form is still being loaded
            If m_DontFillEditAnswers = True Then Exit Sub

            m_frmMain.EditAnsView.Items.Clear()

            'get the selected index
            nSelectedQNum = EditQuesView.SelectedItems(0).Index

            xCorrectAnswer = m_oNode(nSelectedQNum).SelectSingleNode("answers")
            xQuestionNode1 = m_oNode(nSelectedQNum)
            m_QType = CStr(EditQuesView.SelectedItems(0).Tag)

            'Find out if the current question is preliminary
            If Not m_oNode(nSelectedQNum).GetAttribute("demo") = "" Then
                ' The attribute text is converted to Boolean for this comparison. MenuItem1 and
                ' MenuItem2 write "False" and "True"; text that cannot convert throws and is
                ' swallowed, so the label keeps its old text.
                If m_oNode(nSelectedQNum).GetAttribute("demo") = True Then
                    lblEditQuesInfo.Text = CStr(DISPLAYTEXT.Item("EQViewDemo"))
                Else
                    lblEditQuesInfo.Text = CStr(DISPLAYTEXT.Item("EQViewStd"))
                End If
            Else
                ' A question with no demo attribute counts as standard.
                lblEditQuesInfo.Text = CStr(DISPLAYTEXT.Item("EQViewStd"))
            End If

            'Determine if current question is free response and if so, display its keywords
            If xQuestionNode1.GetAttribute("type") = "F" Then

                ' Keywords are stored separated by ";" and shown as one list row with commas, e.g.
                ' "cat;dog" becomes "cat,dog". A free-response question therefore always fills
                ' exactly one row.
                sKeywords = xQuestionNode1.SelectSingleNode("keywords").InnerText.Replace(";", ",")
                xKeywordText = xQuestionNode1.SelectSingleNode("keywords")

                'Unfortunately, no Correct / Incorrect choices are given when the question has been asked
                'and answers are PENDING (Discussion method). Thus, we must add something telling the user that
                'it's possible for the current Free Response Voting to be pending.

                m_frmMain.EditAnsView.Items.Add(sKeywords)
                'If no correct / incorrect keywords exist, ( either none OR pending ), mention this as well

                If xKeywordText.GetAttribute("value") = "" Or xKeywordText.GetAttribute("value") = "No Value" Then
                    ' Both an empty value and the text "No Value" count as no keyword value here.
                    lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EQViewNoKVal"))
                Else
                    lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EQViewKVal"))
                End If


            ElseIf Not xCorrectAnswer Is Nothing Then

                ' nCount only makes sure the label is set once, on the first answer; a question
                ' with no answer children leaves the label unchanged.
                nCount = 1

                For Each xCorrAnsText In xCorrectAnswer.ChildNodes

                    ' The answer text is the key used by the other handlers to find this node
                    ' again, so answers with identical text cannot be told apart.
                    m_frmMain.EditAnsView.Items.Add(xCorrAnsText.SelectSingleNode("text").InnerText)

                    If nCount = 1 Then
                        lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EQViewAVal"))
                    End If
                    nCount += 1

                Next

            End If

            'now make sure the current View is are in synch with selected item
            FillCorIncDefaultLabels(xQuestionNode1)

        Catch
        End Try

        ReleaseCOMObjects(xCorrectAnswer)
        ReleaseCOMObjects(xCorrAnsText)

    End Sub

#End Region

#Region " Edit Answers View Selected Index Changed Sub "

    ''' <summary>
    ''' Shows the stored value of the selected answer, or of the keyword set for a free-response
    ''' question.
    ''' </summary>
    Private Sub EditAnsView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAnsView.SelectedIndexChanged

        Dim nSelectedQNum As Integer
        Dim xKeywords As XmlElement, xQuestionNode As XmlElement
        Dim xSelectedAnswered As XmlElement = Nothing
        Dim xCorrectAnswer As XmlElement = Nothing, xCorrAnsText As XmlElement = Nothing
        Dim sCorrectAnswerText As String = ""
        Dim sSelAnswerValue As String

        'Exit Sub if form is still being loaded
        If m_DontFillEditAnswers = True Then Exit Sub

        Try

            'get the selected index
            nSelectedQNum = EditQuesView.SelectedItems(0).Index

            xCorrectAnswer = m_oNode(nSelectedQNum).SelectSingleNode("answers")
            xQuestionNode = m_oNode(nSelectedQNum)

            'Determine if current question is free response and if so, display its keywords
            If xQuestionNode.GetAttribute("type") = "F" Then

                xKeywords = xQuestionNode.SelectSingleNode("keywords")

                'Unfortunately, no Correct / Incorrect choices are given when the question has been asked
                'and answers are PENDING (Discussion method). Thus, we must add something telling the user that
                'it's possible for the current Free Response Voting to be pending.

                'If no correct / incorrect keywords exist, ( either none OR pending ), mention this as well
                If xKeywords.GetAttribute("value") = "" Or xKeywords.GetAttribute("value") = "No Value" Then
                    lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EQViewNoKVal"))
                Else
                    ' The value is compared upper-cased, so "correct" and "Correct" read the same;
                    ' any other value, such as a point value, is shown as stored.
                    Select Case xKeywords.GetAttribute("value").ToUpper()
                        Case "CORRECT"
                            sCorrectAnswerText = CStr(DISPLAYTEXT.Item("SelfAssCor"))
                        Case "INCORRECT"
                            sCorrectAnswerText = CStr(DISPLAYTEXT.Item("RespByPartResInc"))
                        Case Else
                            sCorrectAnswerText = xKeywords.GetAttribute("value")
                    End Select
                    lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EQViewKVal")) + sCorrectAnswerText
                End If

            ElseIf Not xCorrectAnswer Is Nothing Then

                'get ALL children of the parent node CORRECTANSWER
                'and get the text
                For Each xCorrAnsText In xCorrectAnswer.ChildNodes

                    'get the text for this child
                    If EditAnsView.SelectedItems(0).Text = xCorrAnsText.SelectSingleNode("text").InnerText Then

                        ' Only the first answer whose text equals the first selected row is shown;
                        ' further selected rows are ignored here.
                        If xCorrAnsText.GetAttribute("value") = "" Then
                            lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EAViewNoAVal"))
                        Else
                            sSelAnswerValue = xCorrAnsText.GetAttribute("value").ToUpper
                            Select Case sSelAnswerValue
                                Case "CORRECT"
                                    sCorrectAnswerText = CStr(DISPLAYTEXT.Item("SelfAssCor"))
                                Case "INCORRECT"
                                    sCorrectAnswerText = CStr(DISPLAYTEXT.Item("RespByPartResInc"))
                                Case Else
                                    sCorrectAnswerText = xCorrAnsText.GetAttribute("value")
                            End Select
                            lblEditAnsInfo.Text = CStr(DISPLAYTEXT.Item("EAViewAVal")) + sCorrectAnswerText
                        End If

                        ' With duplicate answer texts this stops at the first match, so a later
                        ' duplicate's value is never shown.
                        Exit For

                    End If

                Next

            End If

            'now make sure the current View is are in synch with selected item
            FillCorIncDefaultLabels(xQuestionNode)

        Catch
        End Try

        sCorrectAnswerText = ""

        ReleaseCOMObjects(xCorrectAnswer)
        ReleaseCOMObjects(xCorrAnsText)

    End Sub

#End Region

#Region " Question Menu - Uncheck Selected "

    ''' <summary>
    ''' Unchecks every selected question and flags the session as edited even if none of them was
    ''' checked.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        Dim nCount As Integer

        'Uncheck the selected questions
        For nCount = 0 To EditQuesView.SelectedItems.Count - 1
            EditQuesView.SelectedItems(nCount).Checked = False
        Next

        'Resave the changes
        m_bSessionEdited = True

    End Sub

#End Region

#Region " Question Menu - Set as Standard Type "

    ''' <summary>
    ''' Marks only the first selected question as standard. A question must be selected, or
    ''' SelectedItems(0) throws.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Dim nSelItem As Integer

        'First set the question as standard
        nSelItem = EditQuesView.SelectedItems(0).Index
        ' These exact strings are what the question selection handler converts back to Boolean.
        m_oNode(nSelItem).SetAttribute("demo", "False")

        'Now update the Current View
        EditQuesView_SelectedIndexChanged(EditQuesView, e)

        'Resave the changes
        m_bSessionEdited = True

    End Sub

#End Region

#Region " Question Menu - Set as Prelim Type "

    ''' <summary>
    ''' Marks only the first selected question as preliminary; the same selection rule as MenuItem1
    ''' applies.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Dim nSelItem As Integer

        'First set the question as prelim
        nSelItem = EditQuesView.SelectedItems(0).Index
        m_oNode(nSelItem).SetAttribute("demo", "True")

        'Now update the Current View
        EditQuesView_SelectedIndexChanged(EditQuesView, e)

        'Resave the changes
        m_bSessionEdited = True

    End Sub

#End Region

#Region " Answer Menu - Mark as Correct "

    ''' <summary>
    ''' Marks the selected answers as correct. For a free-response question the whole keyword set is
    ''' marked, whatever row is selected.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        Dim nSelItem As Integer, nCount As Integer, xCorrectAnswer As XmlElement = Nothing, xTrueFalse As XmlElement = Nothing
        Dim xQuestionNode As XmlElement = Nothing, xCorrAnsText As XmlElement = Nothing

        If EditAnsView.SelectedItems.Count = 0 Then
            MessageBox.Show(CStr(DISPLAYTEXT.Item("MnuNoItem")), CStr(DISPLAYTEXT.Item("TP-Reps")))
            Exit Sub
        End If

        'get the selected index
        nSelItem = EditQuesView.SelectedItems(0).Index

        'get the correct answer node
        xCorrectAnswer = m_oNode(nSelItem).SelectSingleNode("answers")

        'Now let's set the Attribute in the main XML doc to correct (or the keywords)
        xQuestionNode = m_oNode(nSelItem)
        If xQuestionNode.GetAttribute("type") = "F" Then
            'Set value of Keywords
            xTrueFalse = xQuestionNode.SelectSingleNode("keywords")
            If Not xTrueFalse.GetAttribute("value") = "Correct" Then m_bSessionEdited = True
            xTrueFalse.SetAttribute("value", "Correct")
        ElseIf Not xCorrectAnswer Is Nothing Then
            ' Every answer node whose text equals any selected row is updated; Exit For only
            ' leaves the inner loop, so duplicate texts are all marked.
            For Each xCorrAnsText In xCorrectAnswer.ChildNodes
                'Go thru the selected items
                For nCount = 0 To EditAnsView.SelectedIndices.Count - 1
                    'get the text for this child
                    If xCorrAnsText.SelectSingleNode("text").InnerText = EditAnsView.SelectedItems(nCount).Text Then
                        'Mark the session as edited if value is not already correct
                        If Not xCorrAnsText.GetAttribute("value") = "Correct" Then m_bSessionEdited = True
                        ' The test above is case-sensitive, so a stored "correct" is rewritten as
                        ' "Correct" and counts as an edit.
                        xCorrAnsText.SetAttribute("value", "Correct")
                        Exit For
                    End If
                Next
            Next
        End If

        'now make sure the current View is are in synch with selected item
        EditAnsView_SelectedIndexChanged(EditAnsView, e)

        xCorrectAnswer = Nothing
        xCorrAnsText = Nothing

    End Sub

#End Region

#Region " Answer Menu - Mark as Incorrect "

    ''' <summary>
    ''' Marks the selected answers as incorrect; matching follows the same rules as MenuItem5.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click

        Dim nSelItem As Integer, nCount As Integer, xCorrectAnswer As XmlElement = Nothing, xTrueFalse As XmlElement = Nothing
        Dim xQuestionNode As XmlElement = Nothing, xCorrAnsText As XmlElement = Nothing

        If EditAnsView.SelectedItems.Count = 0 Then
            MessageBox.Show(CStr(DISPLAYTEXT.Item("MnuNoItem")), CStr(DISPLAYTEXT.Item("TP-Reps")))
            Exit Sub
        End If

        'get the selected index
        nSelItem = EditQuesView.SelectedItems(0).Index

        'get the correct answer node
        xCorrectAnswer = m_oNode(nSelItem).SelectSingleNode("answers")

        'Now let's set the Attribute in the main XML doc to incorrect (or the keywords)
        xQuestionNode = m_oNode(nSelItem)
        If xQuestionNode.GetAttribute("type") = "F" Then
            'Set value of Keywords
            xTrueFalse = xQuestionNode.SelectSingleNode("keywords")
            If Not xTrueFalse.GetAttribute("value") = "Incorrect" Then m_bSessionEdited = True
            xTrueFalse.SetAttribute("value", "Incorrect")
        ElseIf Not xCorrectAnswer Is Nothing Then
            For Each xCorrAnsText In xCorrectAnswer.ChildNodes
                'Go thru the selected items
                For nCount = 0 To EditAnsView.SelectedIndices.Count - 1
                    'get the text for this child
                    If xCorrAnsText.SelectSingleNode("text").InnerText = EditAnsView.SelectedItems(nCount).Text Then
                        'Mark the session as edited if value is not already incorrect
                        If Not xCorrAnsText.GetAttribute("value") = "Incorrect" Then m_bSessionEdited = True
                        xCorrAnsText.SetAttribute("value", "Incorrect")
                        Exit For
                    End If
                Next
            Next
        End If

        'now make sure the current View is are in synch with selected item
        EditAnsView_SelectedIndexChanged(EditAnsView, e)

        xCorrectAnswer = Nothing
        xCorrAnsText = Nothing

    End Sub

#End Region

#Region " Answer Menu - Input Value "

    ''' <summary>
    ''' Sets a point value on the selected answers, or on the keyword set for a free-response
    ''' question.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        Dim nCount As Integer, nCount2 As Integer, nSelItem As Integer, xQuestionNode As XmlElement = Nothing, xCorrAnsText As XmlElement = Nothing, xTrueFalse As XmlElement = Nothing, xCorrectAnswer As XmlElement = Nothing, sInputVal As String, dValue As Double

        If EditAnsView.SelectedItems.Count = 0 Then
            MessageBox.Show(CStr(DISPLAYTEXT.Item("MnuNoItem")), CStr(DISPLAYTEXT.Item("TP-Reps")))
            Exit Sub
        End If

        'Ask user for number of pts
        Try
            ' Any exception raised while reading or converting the input exits without changing
            ' anything.
            sInputVal = InputBox(CStr(DISPLAYTEXT.Item("MnuItPts")), CStr(DISPLAYTEXT.Item("TP-Reps")))
            If VerifyPointValue(sInputVal, False) = True Then
                ' Stored values are rounded to two decimals, e.g. input "1.237" becomes 1.24. The
                ' session counts as edited once a value passes, before any node is written.
                dValue = Math.Round(CDbl(sInputVal), 2)
                m_bSessionEdited = True
            Else
                Exit Sub
            End If
        Catch
            Exit Sub
        End Try

        'get the selected index
        nSelItem = EditQuesView.SelectedItems(0).Index

        'get the correct answer node
        xCorrectAnswer = m_oNode(nSelItem).SelectSingleNode("answers")

        'Now let's set the Attribute in the main XML doc to the input value (or the keywords)
        xQuestionNode = m_oNode(nSelItem)
        If xQuestionNode.GetAttribute("type") = "F" Then
            'Set value of Keywords
            xTrueFalse = xQuestionNode.SelectSingleNode("keywords")
            ' CStr formats with the current culture, so the stored decimal separator follows the
            ' user's locale. Such a value is later shown as-is by the answer selection handler.
            xTrueFalse.SetAttribute("value", CStr(dValue))
        ElseIf Not xCorrectAnswer Is Nothing Then
            For Each xCorrAnsText In xCorrectAnswer.ChildNodes
                'Go thru the selected items
                For nCount2 = 0 To EditAnsView.SelectedIndices.Count - 1
                    'get the text for this child
                    If xCorrAnsText.SelectSingleNode("text").InnerText = EditAnsView.SelectedItems(nCount2).Text Then
                        xCorrAnsText.SetAttribute("value", CStr(dValue))
                        Exit For
                    End If
                Next
            Next
        End If

        'now make sure the current View is are in synch with selected item
        EditAnsView_SelectedIndexChanged(EditAnsView, e)

        xCorrectAnswer = Nothing
        xCorrAnsText = Nothing

    End Sub

#End Region

#Region " Answer Menu - Remove Answers "

    ''' <summary>
    ''' Clears the value of the selected answers, or of the keyword set for a free-response
    ''' question. An empty value is what both selection handlers treat as "no value".
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click

        Dim nCount As Integer, nCount2 As Integer, nSelItem As Integer, xQuestionNode As XmlElement = Nothing, xCorrAnsText As XmlElement = Nothing, xKeywords As XmlElement = Nothing, xCorrectAnswer As XmlElement = Nothing

        If EditAnsView.SelectedItems.Count = 0 Then
            MessageBox.Show(CStr(DISPLAYTEXT.Item("MnuNoItem")), CStr(DISPLAYTEXT.Item("TP-Reps")))
            Exit Sub
        End If

        'get the selected index
        nSelItem = EditQuesView.SelectedItems(0).Index

        'Now let's clear the Attribute in the main XML doc (or the keywords)
        xQuestionNode = m_oNode(nSelItem)
        If xQuestionNode.GetAttribute("type") = "F" Then
            'Set value of Keywords
            xKeywords = xQuestionNode.SelectSingleNode("keywords")
            ' For free-response questions the whole keyword value is cleared, whatever row is
            ' selected.
            xKeywords.SetAttribute("value", "")
        Else
            'get the correct answer node
            xCorrectAnswer = m_oNode(nSelItem).SelectSingleNode("answers")
            'Make sure that the correct answer exists
            If Not xCorrectAnswer Is Nothing Then

                'clear the value of the selected answers
                For Each xCorrAnsText In xCorrectAnswer.ChildNodes
                    'Go thru the selected items
                    For nCount2 = 0 To EditAnsView.SelectedIndices.Count - 1
                        'get the text for this child
                        If xCorrAnsText.SelectSingleNode("text").InnerText = EditAnsView.SelectedItems(nCount2).Text Then
                            ' Every answer whose text matches a selected row is cleared,
                            ' duplicates included.
                            xCorrAnsText.SetAttribute("value", "")
                            Exit For
                        End If
                    Next
                Next
            End If

        End If

        'update the Current View
        EditAnsView_SelectedIndexChanged(EditAnsView, e)

        xKeywords = Nothing
        xCorrAnsText = Nothing

        'Save the current status of the SessionFile is Edited
        m_bSessionEdited = True

    End Sub

#End Region

End Class
