' Builds a Word outline of a session's questions and answers from the TPSession.xml file in the
' given folder, writing a bold header and then each numbered question with its keywords or answers
' while the main form's progress bar tracks it. After the text, it sets up page numbering in the
' footer and tags the document with a custom report-type property. A bundled run saves the
' document into the bundle folder and quits Word; otherwise Word is simply shown to the user.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Xml

Partial Public Module ReportingMethods

    Public Sub WordOutline(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim wdApp As Word.Application = New Word.Application
        Dim wdDoc As Word.Document
        Dim oListView As System.Windows.Forms.ListView
        Dim oXMLDoc As XmlDocument
        Dim oQuestNodes As XmlElement
        Dim iCount As Integer = 0
        Dim nasty As Long = 1
        Dim keywords() As String
        Dim ansdisp As String
        Dim j As Integer

        If m_frmMain.optSessions.Checked Then
            oListView = m_frmMain.SessionView
        Else
            oListView = m_frmMain.BackupView
        End If

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' Pumping messages lets the wait cursor and form repaint before the long Word and XML work
        ' starts.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        oXMLDoc = New XmlDocument

        ' The document exists before the XML load, so a failed load has to close it unsaved, quit
        ' Word and release both COM objects before leaving.
        wdDoc = wdApp.Documents.Add
        Try
            oXMLDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            wdDoc.Close(False)
            wdApp.Quit()
            ReleaseCOMObjects(wdDoc)
            ReleaseCOMObjects(wdApp)
            Exit Sub
        End Try
        ' Paragraphs come from the newline breaks: title, empty line, session name, created line,
        ' then a further empty line before the questions.
        With wdDoc.Content
            .InsertAfter(DISPLAYTEXT("WdOutOLine") & vbNewLine & vbNewLine)
            .InsertAfter(DISPLAYTEXT("SessName") & ": " & m_sSessionName & vbNewLine)
            .InsertAfter(DISPLAYTEXT("Created") & ": " & Now.ToShortDateString() & " " & Now.ToShortTimeString() & vbNewLine & vbNewLine)
            ' Without a questions element under the root, only the header is written.
            oQuestNodes = oXMLDoc.DocumentElement.SelectSingleNode("questions")
            If Not oQuestNodes Is Nothing Then
                ' The count attribute sets the progress bar maximum, and nasty is the 1-based
                ' question number shown both on the bar and before each question.
                iCount = Val(oQuestNodes.GetAttribute("count"))
                m_frmMain.PBar.Visible = True
                m_frmMain.PBar.Maximum = iCount
                For Each oQuestion As XmlElement In oQuestNodes.ChildNodes ' For each question/response.
                    m_frmMain.PBar.Value = nasty
                    Windows.Forms.Application.DoEvents()
                    .InsertAfter(nasty & ") " & Trim(oQuestion.SelectSingleNode("text").InnerText) & vbNewLine)
                    If oQuestion.GetAttribute("type") = "F" Then ' Free Response
                        ' Keywords split on ";" and each is trimmed onto its own tabbed line, so
                        ' "red; blue" gives two lines, "red" and "blue".
                        keywords = Split(oQuestion.SelectSingleNode("keywords").InnerText, ";")
                        If Not keywords Is Nothing Then
                            For j = 0 To UBound(keywords)
                                .InsertAfter(vbTab & keywords(j).Trim + vbNewLine)
                            Next
                        End If
                    Else
                        ' Only child elements named answer are written, each on a tabbed line.
                        For Each oResponse As XmlElement In oQuestion.SelectSingleNode("answers") ' For each answer.
                            If oResponse.Name = "answer" Then
                                'Prefix answer with "Incorrect" or "Correct" if this a participation response
                                If oResponse.GetAttribute("value") = Nothing Then
                                    ansdisp = ""
                                Else
                                    If Trim(oResponse.GetAttribute("value")) = "Incorrect" Then
                                        ' "Incorrect" and "Correct" become localized prefixes, and
                                        ' any other value is used as it stands: value "B" with
                                        ' text "Paris" writes "B - Paris".
                                        ansdisp = DISPLAYTEXT("RespByPartResInc")
                                    ElseIf Trim(oResponse.GetAttribute("value")) = "Correct" Then
                                        ansdisp = DISPLAYTEXT("SelfAssCor")
                                    Else
                                        ansdisp = Trim(oResponse.GetAttribute("value"))
                                    End If
                                End If

                                If ansdisp <> "" Then
                                    .InsertAfter(vbTab & ansdisp & " - " & Trim(oResponse.SelectSingleNode("text").InnerText) & vbNewLine)
                                Else
                                    .InsertAfter(vbTab & Trim(oResponse.SelectSingleNode("text").InnerText) & vbNewLine)
                                End If
                            End If
                        Next
                    End If
                    nasty = nasty + 1
                    .InsertAfter(vbNewLine)
                Next
            End If
        End With

        ' These four paragraphs are the title, the empty line, the session name and the created
        ' line.
        wdDoc.Content.Paragraphs.Item(1).Range.Bold = True
        wdDoc.Content.Paragraphs.Item(2).Range.Bold = True
        wdDoc.Content.Paragraphs.Item(3).Range.Bold = True
        wdDoc.Content.Paragraphs.Item(4).Range.Bold = True

        With wdDoc.Sections(1).Headers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).PageNumbers
            'Define style and rules for numbering page characters
            .NumberStyle = Word.WdPageNumberStyle.wdPageNumberStyleArabic
            .HeadingLevelForChapter = 0
            .IncludeChapterNumber = False
            .ChapterPageSeparator = Word.WdSeparatorType.wdSeparatorHyphen
            .RestartNumberingAtSection = False
            .StartingNumber = 0
        End With

        'Insert page number in primary footer
        wdDoc.Sections(1).Footers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).PageNumbers.Add(OfficeConst.xlDelimited, True)

        ' The newly added document is the active one, so the report-type property lands on the
        ' outline.
        With wdApp.ActiveDocument.CustomDocumentProperties
            .Add(DISPLAYTEXT("TurnRepType"), False, OfficeConst.msoPropertyTypeString, DISPLAYTEXT("Outline"))
        End With

        If Bundled = True Then
            Try
                ' The bundle file is named by the current bundle number under the user's app-data
                ' Bundle folder; marking it saved lets Close run without a save prompt.
                wdApp.ActiveDocument.SaveAs(TPReportsOther.USERAPPDATA & "\Bundle\" & TPReportsOther.m_iReportBundNum & ".doc")
                wdApp.ActiveDocument.Saved = True
                wdApp.ActiveDocument.Close()
                wdApp.Quit()
            Catch ex As Exception
                ' If saving fails, Word is left visible with the document so the user can deal
                ' with it, and a message explains this.
                wdApp.Visible = True
                MsgBox(DISPLAYTEXT("WdOutOLineMsg"), MsgBoxStyle.Information, DISPLAYTEXT("WdOutOLineTitle"))
            End Try
        Else
            wdApp.Visible = True
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The progress bar is reset and hidden whichever branch ran.
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        System.Windows.Forms.Application.DoEvents()

        'Tidy up
        ReleaseCOMObjects(wdApp)
        ' Both COM references are released and cleared so this method holds no hold on Word once
        ' it returns.
        ReleaseCOMObjects(wdDoc)
        wdApp = Nothing
        wdDoc = Nothing
        oXMLDoc = Nothing
    End Sub
End Module
