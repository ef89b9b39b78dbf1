' Converts a session folder from legacy database tables into one TPSession.xml document, and holds
' the module-wide structures, flags and helpers that report and export code shares.
' tpzNeedsConverted decides whether a folder still holds legacy files. tpzConvert then reads the
' question, answer, ranking, rankitems and partques tables over OLE DB and builds the document
' through CreateSessionDocument and CXMLStr. It adds a participant list through
' CreateConvertPartList, taken either from an Excel sheet or from the first question's response
' ranges, saves the XML and only then deletes the legacy files. FillEditSessionInfo later loads
' that XML into the main form's question and answer lists and keeps the question elements in
' m_oNode.
#Region " Imports "

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Chilkat

#End Region

''' <summary>
''' As a Module, every member here exists once for the whole application and is reachable
''' unqualified from forms and other modules, so the m_ fields below act as shared global state.
''' </summary>
Public Module TPReportsOther

#Region " Global Declares "
    ''' <summary>
    ''' Main form whose progress bar, list views and save dialog are used by tpzConvert,
    ''' FillEditSessionInfo and SaveEditedSession; it must be assigned before they run, or they hit
    ''' a null reference, which is caught only inside tpzConvert.
    ''' </summary>
    Friend m_frmMain As frmMain

    ''' <summary>
    ''' Question elements of the loaded TPSession.xml in document order, rebuilt by
    ''' FillEditSessionInfo so that m_oNode(k) belongs to row k of the question list view; each fill
    ''' first resets it to a single empty slot.
    ''' </summary>
    Public m_oNode() As Xml.XmlElement
    Public m_oHeaderDefs As New Hashtable
    Public m_oHeaderFieldDefs As New Hashtable

    Public m_bReportGenerated As Boolean
    ''' <summary>
    ''' Documents folder path, read once when the module is first used.
    ''' </summary>
    Public m_sMyDocs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

    Public m_tCurPartList As ParticipantList

    ' Declare the structures for the participant list
    ' of members of a DraleZa Service
    Public Structure ParticipantList
        Public HasParticipants As Boolean
        Public TotalParticipants As Integer
        Public LocIndex() As String
        Public Location() As Location
        Public HeaderIndex As ArrayList
        Public HeaderNameHash As Hashtable
        Public HeaderTypes As ArrayList

        ''' <summary>
        ''' Drops the arrays and header collections and clears HasParticipants, but leaves
        ''' TotalParticipants as it was; a full reset is therefore Clear followed by Init, and the
        ''' three header collections are Nothing between those two calls.
        ''' </summary>
        Public Sub Clear()
            HasParticipants = False
            LocIndex = Nothing
            Location = Nothing
            HeaderIndex = Nothing
            HeaderNameHash = Nothing
            HeaderTypes = Nothing
        End Sub

        ''' <summary>
        ''' Starts a list with zero participants and new, empty header collections; LocIndex,
        ''' Location and HasParticipants are left untouched, which is why Clear normally runs first.
        ''' </summary>
        Public Sub Init()
            TotalParticipants = 0
            HeaderIndex = New ArrayList
            HeaderNameHash = New Hashtable
            HeaderTypes = New ArrayList
        End Sub
    End Structure

    Public Structure GroupsStruct
        Public Groups() As GroupLocs
        Public GroupIndex() As String
        Public Attended() As String
    End Structure

    Public Structure GroupLocs
        Public LocDevice() As String
    End Structure

    Public Structure Location
        Public Participant() As PartListFields
        Public UnitIDIndex() As Integer
    End Structure

    Public Structure PartListFields
        Public Pfields() As String
        Public UnitID As String
        Public FirstName As String
        Public LastName As String
        Public ID As String
        Public PID As String
        Public Attended As String
    End Structure

    ' **************************************************************

    Public m_iCTotal As Integer
    Public m_bOnHold As Boolean
    Public m_sCurView As String
    Public m_sTPDir As String

    ' This is the scoring scale/grading information
    ' *********************************************
    Public Structure GradingScale
        Public Max As Integer
        Public ALow As Integer
        Public BLow As Integer
        Public CLow As Integer
        Public DLow As Integer
        Public TotalPoints As Double
    End Structure

    ' These declares contain information about individual
    ' comments in session for use with the feedback report
    ' *********************************************

    Public Structure QuesComment
        Public Question As String
        Public Time As String
    End Structure


    ' **************************************************************

    Public Structure FeedBack
        Public Loc As String
        Public UnitID As String
        Public Time As String
        Public Feedback As String
    End Structure

    ' These declares contain the export information
    ' for the Reports
    ' *********************************************

    Public m_sSessionName As String
    Public Structure ExportOrderInfo
        Public Name As String
        Public Index As Integer
    End Structure
    Public m_sItemOrder() As ExportOrderInfo
    Public m_iReportBundNum As Integer
    Public m_bReLoadTotal As Boolean
    Public m_dTotal As Double

    Public m_tScale As GradingScale
    Public m_bUseOrder As Boolean
    Public m_bPartCheckedFields() As String
    Public m_sCurSession As String = ""
    Public m_dAvgPerCorrect As Double = 0

    ' **************************************************************

    Public m_tGoups As DataGroups

    Public Structure PartInfo
        Public CTotal As Integer
        Public PTotal As Long
        Public Responses As String
        Public Times As String
    End Structure

    Public Structure ReportInfo
        Public QuesCount As Integer
        Public StartKey As Integer
        Public EndKey As Integer
        Public Location As String
        Public HasResponses As Boolean
        Public PartResps() As PartInfo
    End Structure

    ''' <summary>
    ''' Shell file-operation values used by Recycle: FO_DELETE selects a delete, FOF_ALLOWUNDO sends
    ''' the file to the Recycle Bin instead of removing it outright, and FOF_NOCONFIRMATION
    ''' suppresses the shell's confirmation prompt.
    ''' </summary>
    Private Const FO_DELETE As Short = &H3
    Private Const FOF_ALLOWUNDO As Short = &H40
    Private Const FOF_NOCONFIRMATION As Short = &H10

    Public Const DELIM1 As String = "|smicln|"
    Public Const DELIM2 As String = "|cma|"
    Public Const DELIM3 As String = "|slsh|"

    Public USERAPPDATA As String = ""
    Public bFromXL As Boolean = False

    ''' <summary>
    ''' Matches the shell's file-operation structure field by field in declaration order, for the
    ''' ANSI SHFileOperationA import below; it is passed ByRef so the shell can write
    ''' fAnyOperationsAborted back.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT
        Public hwnd As Integer
        Public wFunc As Integer
        Public pFrom As String
        Public pTo As String
        Public fFlags As Short
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As Integer
        Public lpszProgressTitle As String
    End Structure

    Public Structure ExportFormat
        Public Questions As Boolean
        Public JustCorrect As Boolean
        Public ShowAnswers As Boolean
        Public Participants As Boolean
        Public Responses As Boolean
        Public Scores As Boolean
        Public HorizontalResults As Boolean
        Public DelimiterFormat As Boolean
        Public Delimiter As String
        Public Qualifier As String
        Public JoinDelimiter As String
        Public ScoreFormat As Integer
        Public CalculateType As Integer
    End Structure

    Public Structure AnswerInfo
        Public AnswerTxt As String
        Public AnswerVal As String
    End Structure

    Public Structure QnAInfo
        Public MatchOrder() As String
        Public Question As String
        Public ZeroBased As Boolean
        Public SlideType As String
        Public AnswerCnt As Long
        Public Answers() As AnswerInfo
        Public Responses As String
        Public DefaultCorrect As Integer
        Public DefaultIncorrect As Integer
    End Structure

    Public Structure ParticipantInfo
        Public IndInfo() As String
    End Structure

    Public Structure ExportInfo
        Public QnALoaded As Boolean
        Public PartLoaded As Boolean
        Public ScoresLoaded As Boolean
    End Structure

    Public Structure SortInfo
        Public Total As Long
        Public Data As System.Array
    End Structure

    ''' <summary>
    ''' Bounds of 19 give 20 entries, indexes 0 to 19; m_sParticipantInfo and m_bParticipantInfo
    ''' below use the same bounds.
    ''' </summary>
    Public m_bPartChecked(19) As Boolean
    ''' <summary>
    ''' Six entries, indexes 0 to 5.
    ''' </summary>
    Public m_iStepText(5) As String
    Public m_bChanged As Boolean
    Public m_bQSelected As Boolean
    Public m_bPSelected As Boolean
    Public m_bHSelected As Boolean
    Public m_bASelected As Boolean
    Public m_bJoin As Boolean
    Public m_sParticipantInfo(19) As String
    Public m_bParticipantInfo(19) As Boolean
    Public m_iCurStep As Long
    Public m_bInScheme As Boolean
    Public m_bStarted As Boolean
    Public m_sCurScheme As String

    Public m_tExport As ExportFormat
    Public m_tExInfo As ExportInfo
    Public m_tQnA() As QnAInfo
    Public m_tPList() As ParticipantInfo

    Public m_tResponses() As ReportInfo

    Public m_lPartNum As Long
    Public m_bDataLoaded As Boolean

    Public m_sFullExport As String
    Public m_iMergePListFieldCnt As Integer

    Public m_DontFillEditAnswers As Boolean = False
    Public m_iLocIndex As Integer
    Public m_DataviewText As String

    Public m_bCancelReport As Boolean

    Public m_TotPercentCorrect() As Double

#End Region

    Public m_bBundleCancel As Boolean
    ' *********************************************
    ' *********************************************

    ' Function to delete files created when a session
    ' is not saved...
    ' *********************************************

    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    ''' <summary>
    ''' Sends one existing file to the Recycle Bin without a prompt and returns 0, or shows a
    ''' message and returns -1 when the file is missing. The shell call's return code and
    ''' fAnyOperationsAborted are not read, so 0 only means the attempt ran; other exceptions are
    ''' shown in a message box and still end in 0.
    ''' </summary>
    Function Recycle(ByRef sPath As String) As Integer

        ' Make sure that the file exists before we
        ' try to send it to the Recycle Bin.
        If Not System.IO.File.Exists(sPath) Then
            MsgBox(DISPLAYTEXT("RecNoPath") & " " & sPath & "." & vbNewLine & DISPLAYTEXT("RecVerPath"))
            Return -1
        End If

        Dim FileInfo As SHFILEOPSTRUCT

        ' Fill the SHFILEOPSTRUCT
        '*******************************************************************************
        '* SOURCE FILE CANNOT USE A WILDCARD (*.*). CAN ONLY DELETE ONE FILE FROM A SPEC
        '* SOURCE AND TARGET FILES MUST BE NULL TERMINATED. ADD AN EXTRA "\0" TO THE END
        '* OF SOURCE AND TARGET FILES OR YOU MAY GET AN RUNTIME ERROR
        '********************************************************************************
        FileInfo.wFunc = FO_DELETE
        ' Together with the terminator added by marshaling, this appended null forms the double
        ' null that ends the shell's name list, so the list holds exactly this one path; pTo gets
        ' the same and plays no part in a delete.
        FileInfo.pFrom = sPath & vbNullChar
        FileInfo.pTo = vbNullChar
        FileInfo.fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION

        ' Delete the file (or put them in the recycle bin)
        FileInfo.lpszProgressTitle = DISPLAYTEXT("RecSnd") & " " & sPath & " " & DISPLAYTEXT("RecBin")
        Try
            SHFileOperation(FileInfo)
        Catch eX As DllNotFoundException
            ' When shell32 cannot be loaded, the framework's FileSystem.DeleteFile performs the
            ' same recycle, showing only error dialogs.
            FileIO.FileSystem.DeleteFile(sPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch eX As System.Exception
            MsgBox(eX.Message)
        End Try
        Return 0

    End Function

    ' *******************************************************************'

    ' Begin TPZ/XML Conversion

    ' *******************************************************************


    Public Function GetProgressBarCount(ByVal IncNum As Integer, ByVal TotCount As Integer) As Integer

        ' IncNum as a whole percentage of TotCount: 25 of 200 gives 12.5, which Math.Round's
        ' default half-to-even rule makes 12, while 75 of 200 gives 37.5 and then 38. A TotCount
        ' of 0 makes the quotient infinite or NaN, and storing that in the Integer throws an
        ' OverflowException.
        Dim iTimeChange As Integer

        ' Round the number
        iTimeChange = System.Math.Round(IncNum / TotCount * 100)

        Return iTimeChange

    End Function

    ''' <summary>
    ''' Deletes every file directly inside Path and leaves subfolders and their contents alone; the
    ''' first failure, such as a missing folder or a locked or read-only file, returns False, and
    ''' files deleted before it stay deleted.
    ''' </summary>
    Function DeleteFiles(ByVal Path As String) As Boolean

        Dim FilePaths() As String
        Dim i As Integer

        Try
            FilePaths = System.IO.Directory.GetFiles(Path)
            For i = 0 To FilePaths.Length - 1
                System.IO.File.Delete(FilePaths(i))
            Next i

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Extracts the zip at ZipPath into ExtractPath with the Chilkat Zip component. True only means
    ''' no exception was raised, since the Booleans returned by UnlockComponent, OpenZip and Unzip
    ''' are not read.
    ''' </summary>
    Function UnZipFile(ByVal ZipPath As String, ByVal ExtractPath As String) As Boolean

        Try
            Dim oZ As Chilkat.Zip
            oZ = New Chilkat.Zip()

            ' The UnlockComponent method must be called prior to any other method call.
            ' It enables full functionality of the component.
            oZ.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")

            oZ.OpenZip(ZipPath)
            oZ.Unzip(ExtractPath)
            oZ.CloseZip()

            oZ = Nothing

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reports whether a folder still holds legacy database files by comparing the last three
    ''' characters of each path, case-insensitively, with the extension list, and returns True at
    ''' the first match: TP.DBC or question.fpt match, TPSession.xml does not. A missing folder
    ''' makes GetFiles throw out of this function, as it has no handler.
    ''' </summary>
    Function tpzNeedsConverted(ByVal Path As String) As Boolean

        Dim i As Integer
        Dim FilePaths() As String

        FilePaths = System.IO.Directory.GetFiles(Path)

        For i = 0 To FilePaths.Length - 1

            If FilePaths(i).Length > 2 Then
                Select Case LCase(Microsoft.VisualBasic.Right(FilePaths(i), 3))

                    Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"

                        Return True

                End Select
            End If

        Next i

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds TPSession.xml in Path from the legacy tables. It returns False on any exception,
    ''' which is shown in a message box, and when the question table is empty. Two connections to
    ''' the same database are used because an OLE DB reader occupies its connection: VFPRead walks
    ''' question, ranking and partques on VFPCnt, while VFPCmd runs the nested answer and rankitems
    ''' lookups on VFPCnt2.
    ''' </summary>
    Function tpzConvert(ByVal Path As String) As Boolean

        ' Points the OLE DB provider at the TP.dbc file inside Path; both connections use this
        ' same string.
        Dim sConString As String = "Provider=vfpoledb.1" _
                & ";Data Source=" & Path & "\TP.dbc;Password=MyPassWord;Collating Sequence=machine"
        Dim VFPCnt As System.Data.OleDb.OleDbConnection
        Dim VFPCnt2 As System.Data.OleDb.OleDbConnection
        Dim VFPCmd As System.Data.OleDb.OleDbCommand
        Dim CMD As System.Data.OleDb.OleDbCommand
        Dim VFPRead As System.Data.OleDb.OleDbDataReader
        Dim AnsRead As System.Data.OleDb.OleDbDataReader
        Dim FilePaths() As String = System.IO.Directory.GetFiles(Path)
        Dim strSQL As String
        Dim RowCount As Integer
        Dim MainRow As Integer
        Dim i As Integer
        Dim Count As Integer
        Dim FragDoc As System.Xml.XmlDocumentFragment
        Dim oDoc As System.Xml.XmlDocument
        Dim QElement As System.Xml.XmlElement
        Dim SessElement As System.Xml.XmlElement
        Dim ReadElement As System.Xml.XmlElement
        Dim ReadAtt As System.Xml.XmlAttribute
        Dim AnsElement As System.Xml.XmlElement
        Dim AnsChild As System.Xml.XmlElement
        Dim Responses() As String
        Dim ResponsePart() As String
        ' Rows of (location, first unit, last unit) taken from the first question's responses,
        ' handed to CreateConvertPartList when no spreadsheet text supplies participants.
        Dim Resp(,) As String

        ' False until the first question row is processed, so only that row's responses fill Resp.
        Dim Bundle As Boolean
        Dim XLSPath As String = ""
        Dim XL As Microsoft.Office.Interop.Excel.Application
        Dim WS As Microsoft.Office.Interop.Excel.Worksheet
        Dim myClip As System.Windows.Forms.DataObject
        Dim XLSText As String
        Dim XMLTxtWr As System.Xml.XmlTextWriter
        ' Paths of legacy files to delete after the XML has been saved.
        Dim LegacyFiles As New ArrayList


        Try
            ' Made inside the Try. Mono has no OLE DB: no object is made there (a connection throws,
            ' and again when it is finalized), and the Catch shows why.
            If Not Type.GetType("Mono.Runtime") Is Nothing Then Throw New PlatformNotSupportedException()
            VFPCnt = New System.Data.OleDb.OleDbConnection(sConString)
            VFPCnt2 = New System.Data.OleDb.OleDbConnection(sConString)
            VFPCmd = New System.Data.OleDb.OleDbCommand

            ' The old XML is removed so the existence test below passes and the document is always
            ' rebuilt from the tables; a locked file makes Delete throw, and the whole conversion
            ' falls to the Catch.
            If System.IO.File.Exists(Path & "\TPSession.xml") Then System.IO.File.Delete(Path & "\TPSession.xml")

            If Not System.IO.File.Exists(Path & "\TPSession.xml") Then

                ' Generate the XML file here...
                '************************************************

                strSQL = "SELECT count(*) as cnt FROM question"
                ' The row count is read in a separate query so the progress bar maximum is known
                ' before the main pass; the connection is closed again and reopened for the full
                ' query.
                CMD = New System.Data.OleDb.OleDbCommand _
                           (strSQL, VFPCnt)
                VFPCnt.Open()
                VFPRead = CMD.ExecuteReader
                RowCount = 0
                MainRow = 0

                If VFPRead.Read Then
                    RowCount = Val(VFPRead("cnt"))
                End If
                VFPCnt.Close()

                m_frmMain.PBar.Maximum = RowCount
                m_frmMain.PBar.Value = 0
                m_frmMain.PBar.Visible = True

                strSQL = "SELECT * FROM question"
                CMD = New System.Data.OleDb.OleDbCommand _
                           (strSQL, VFPCnt)

                VFPCnt.Open()
                ' VFPCnt2 serves only VFPCmd, so the answer and rankitems readers can run while
                ' VFPRead still holds VFPCnt.
                VFPCnt2.Open()
                VFPCmd.Connection = VFPCnt2
                VFPRead = CMD.ExecuteReader

                ' With no question rows the document is never created and the result is False.
                If VFPRead.Read Then
                    m_frmMain.PBar.Maximum = RowCount
                    Call CreateSessionDocument(oDoc)
                    Do
                        MainRow = MainRow + 1

                        ' MainRow counts processed rows, so the bar reaches RowCount provided the
                        ' table has not changed since the count query.
                        m_frmMain.PBar.Value = MainRow

                        'demo="True/False" id="" order="" slideid="" type="Q/H" value="">

                        FragDoc = oDoc.CreateDocumentFragment()

                        QElement = oDoc.CreateElement("question")

                        ' slideid comes from uniqueid; type falls back to Q when slidetype is
                        ' null, and demo is written only for a non-null slidetype, True when it
                        ' equals D.
                        QElement.SetAttribute("slideid", Trim(VFPRead("uniqueid")))
                        QElement.SetAttribute("id", "")
                        QElement.SetAttribute("order", VFPRead("order"))
                        QElement.SetAttribute("value", "")
                        QElement.SetAttribute("type", IIf(IsDBNull(VFPRead("slidetype")) = True, "Q", Trim(VFPRead("slidetype").ToString)))
                        If IsDBNull(VFPRead("slidetype")) = False Then QElement.SetAttribute("demo", IIf(VFPRead("slidetype") = "D", "True", "False"))

                        ReadElement = oDoc.CreateElement("topic")
                        QElement.AppendChild(ReadElement)
                        ReadElement.SetAttribute("id", "")
                        ReadElement.InnerText = ""

                        ReadElement = oDoc.CreateElement("ppt")
                        QElement.AppendChild(ReadElement)
                        ReadElement.SetAttribute("id", Trim(VFPRead("presuniqueid")))
                        ' IIf evaluates both branches, so ToString also runs on a DBNull value;
                        ' DBNull.ToString returns an empty string, which keeps that call from
                        ' throwing.
                        ReadElement.InnerText = IIf(IsDBNull(VFPRead("pptpresnam")) = True, "", CXMLStr(VFPRead("pptpresnam").ToString))

                        ReadElement = oDoc.CreateElement("text")
                        QElement.AppendChild(ReadElement)
                        ReadElement.InnerText = IIf(IsDBNull(VFPRead("question")) = True, "", CXMLStr(VFPRead("question").ToString))

                        ReadElement = oDoc.CreateElement("alias")
                        QElement.AppendChild(ReadElement)
                        ReadElement.InnerText = IIf(IsDBNull(VFPRead("title")) = True, "", CXMLStr(VFPRead("title").ToString))

                        ReadElement = oDoc.CreateElement("date")
                        QElement.AppendChild(ReadElement)
                        ' A null datetime falls back to the current moment; the date and time text
                        ' follow the current culture's short-date and long-time patterns.
                        ReadElement.InnerText = System.Convert.ToDateTime(IIf(IsDBNull(VFPRead("datetime")) = True, Now, VFPRead("datetime"))).ToShortDateString

                        ReadElement = oDoc.CreateElement("time")
                        QElement.AppendChild(ReadElement)
                        ReadElement.InnerText = System.Convert.ToDateTime(IIf(IsDBNull(VFPRead("datetime")) = True, Now, VFPRead("datetime"))).ToLongTimeString

                        ReadElement = oDoc.CreateElement("answers")
                        QElement.AppendChild(ReadElement)
                        ' The count comes from the numanswers column, not from the number of
                        ' answer rows read below.
                        ReadElement.SetAttribute("count", VFPRead("numanswers"))

                        strSQL = "SELECT * FROM answer WHERE answergrp = ?"
                        ' A connection allows only one open reader, so a reader left over from the
                        ' previous question is closed before VFPCmd runs again.
                        If Not AnsRead Is Nothing Then
                            If Not AnsRead.IsClosed Then AnsRead.Close()
                        End If
                        VFPCmd.CommandText = strSQL
                        VFPCmd.Parameters.Clear()
                        ' OLE DB binds parameters by position to the ? marker, so the name given
                        ' here is only a label.
                        VFPCmd.Parameters.AddWithValue("answergrp", VFPRead("answergrp"))
                        AnsRead = VFPCmd.ExecuteReader

                        If AnsRead.Read Then
                            Do
                                AnsElement = oDoc.CreateElement("answer")
                                ReadElement.AppendChild(AnsElement)
                                ' IIf evaluates both arguments, so Trim still runs on a DBNull
                                ' value and the conversion throws; the Catch turns that case into
                                ' an empty value attribute.
                                Try
                                    AnsElement.SetAttribute("value", CStr(IIf(IsDBNull(AnsRead("answervalu")) = True, "", Trim(AnsRead("answervalu")))))
                                Catch
                                    AnsElement.SetAttribute("value", "")
                                End Try
                                AnsChild = oDoc.CreateElement("text")
                                AnsElement.AppendChild(AnsChild)
                                ' Same pattern for the answer text and, below, the chartlabel: a
                                ' DBNull makes CStr throw inside IIf, and the Catch writes empty
                                ' text.
                                Try
                                    AnsChild.InnerText = CStr(IIf(IsDBNull(AnsRead("answer")) = True, "", CXMLStr(CStr(AnsRead("answer")))))
                                Catch
                                    AnsChild.InnerText = ""
                                End Try
                                AnsChild = oDoc.CreateElement("alias")
                                AnsElement.AppendChild(AnsChild)
                                Try
                                    AnsChild.InnerText = CStr(IIf(IsDBNull(AnsRead("chartlabel")) = True, "", CXMLStr(CStr(AnsRead("chartlabel")))))
                                Catch
                                    AnsChild.InnerText = ""
                                End Try

                            Loop Until AnsRead.Read = False
                            AnsRead.Close()
                        End If

                        ReadElement = oDoc.CreateElement("responses")
                        QElement.AppendChild(ReadElement)

                        ' Entries are separated by '/', and each entry is location,start,end
                        ' separated by ','. For example, Room1,1,30/Room2,31,60 gives two response
                        ' elements and, for the first question, the Resp rows (Room1,1,30) and
                        ' (Room2,31,60).
                        Responses = Split(VFPRead("responses"), "/")
                        If Bundle = False Then
                            ' Resp is still Nothing at this point, so the ReDim simply sizes it to
                            ' one row per entry with three columns.
                            i = UBound(Responses)
                            ReDim Preserve Resp(i, 2)
                        End If

                        For i = 0 To UBound(Responses)
                            AnsElement = oDoc.CreateElement("response")
                            ReadElement.AppendChild(AnsElement)
                            ResponsePart = Split(Responses(i), ",")
                            AnsElement.SetAttribute("location", ResponsePart(0))
                            ' An entry with fewer than three parts loses its missing start or end
                            ' here, because the index error is swallowed; its Resp row keeps
                            ' Nothing in columns 1 and 2.
                            Try
                                AnsElement.SetAttribute("start", ResponsePart(1))
                                AnsElement.SetAttribute("end", ResponsePart(2))
                            Catch
                            End Try
                            AnsElement.InnerText = CXMLStr(Responses(i))

                            If Bundle = False Then
                                Resp(i, 0) = ResponsePart(0)
                                If UBound(ResponsePart) >= 2 Then
                                    Resp(i, 1) = ResponsePart(1)
                                    Resp(i, 2) = ResponsePart(2)
                                End If
                            End If
                        Next
                        Bundle = True

                        FragDoc.AppendChild(QElement)
                        SessElement = oDoc.DocumentElement.SelectSingleNode("questions")
                        If Not SessElement Is Nothing Then
                            ReadAtt = SessElement.GetAttributeNode("count")
                            ' questions starts at count 0 from CreateSessionDocument, and each
                            ' question adds 1, so three rows leave 3; Val turns the stored text
                            ' back into a number.
                            SessElement.SetAttribute("count", Val(ReadAtt.Value) + 1)
                            SessElement.AppendChild(FragDoc)
                        End If

                    Loop Until VFPRead.Read = False
                    ' Closing VFPRead frees VFPCnt, so CMD can run the ranking query on it.
                    VFPRead.Close()

                    strSQL = "SELECT * FROM ranking"
                    CMD.CommandText = strSQL
                    VFPRead = CMD.ExecuteReader
                    If VFPRead.Read = True Then
                        Do
                            FragDoc = oDoc.CreateDocumentFragment()
                            QElement = oDoc.CreateElement("group")
                            ' Each ranking row becomes a group element keyed by rankid, and its
                            ' items are fetched on the second connection.
                            QElement.SetAttribute("id", VFPRead("rankid"))
                            QElement.SetAttribute("scale", VFPRead("maxscale"))
                            ReadElement = oDoc.CreateElement("xtitle")
                            QElement.AppendChild(ReadElement)
                            ReadElement.InnerText = CXMLStr(VFPRead("xtitle"))

                            ReadElement = oDoc.CreateElement("ytitle")
                            QElement.AppendChild(ReadElement)
                            ReadElement.InnerText = CXMLStr(VFPRead("ytitle"))

                            ReadElement = oDoc.CreateElement("ztitle")
                            QElement.AppendChild(ReadElement)
                            ReadElement.InnerText = IIf(IsDBNull(VFPRead("ztitle")) = True, "", CXMLStr(VFPRead("ztitle").ToString))

                            ReadElement = oDoc.CreateElement("items")
                            QElement.AppendChild(ReadElement)

                            strSQL = "SELECT * FROM rankitems WHERE rankid = ?"
                            VFPCmd.CommandText = strSQL
                            VFPCmd.Parameters.Clear()
                            VFPCmd.Parameters.AddWithValue("rankid", VFPRead("rankid"))
                            AnsRead = VFPCmd.ExecuteReader
                            Count = 0
                            If AnsRead.Read Then
                                Do
                                    Count = Count + 1
                                    AnsElement = oDoc.CreateElement("item")
                                    ReadElement.AppendChild(AnsElement)

                                    AnsElement.SetAttribute("x", AnsRead("x"))
                                    AnsElement.SetAttribute("y", AnsRead("y"))
                                    AnsElement.SetAttribute("z", AnsRead("z"))
                                    AnsElement.InnerText = CXMLStr(AnsRead("itemtitle"))

                                Loop Until AnsRead.Read = False
                                AnsRead.Close()
                            End If

                            ' Count holds the number of rankitems rows actually read, or 0 when
                            ' the ranking has none.
                            ReadElement.SetAttribute("count", Count.ToString)
                            FragDoc.AppendChild(QElement)
                            SessElement = oDoc.DocumentElement.SelectSingleNode("ranking")
                            If Not SessElement Is Nothing Then
                                SessElement.AppendChild(FragDoc)
                            End If

                        Loop Until VFPRead.Read = False

                    End If
                    VFPRead.Close()

                    strSQL = "SELECT * FROM partques"
                    CMD.CommandText = strSQL
                    VFPRead = CMD.ExecuteReader

                    If VFPRead.Read = True Then
                        Do
                            FragDoc = oDoc.CreateDocumentFragment()
                            ' Each partques row becomes a feedback element that carries only
                            ' unitid and the input text; location and time are written empty.
                            QElement = oDoc.CreateElement("feedback")
                            QElement.SetAttribute("location", "")
                            QElement.SetAttribute("unitid", CStr(VFPRead("unitid")))
                            QElement.SetAttribute("time", "")
                            QElement.InnerText = CStr(VFPRead("input"))
                            FragDoc.AppendChild(QElement)
                            SessElement = oDoc.DocumentElement.SelectSingleNode("userfeedback")
                            If Not SessElement Is Nothing Then
                                SessElement.AppendChild(FragDoc)
                            End If
                        Loop Until VFPRead.Read = False

                    End If

                    ' The result is True once the question pass finishes. A later exception goes
                    ' to the Catch, which sets the result to False.
                    tpzConvert = True
                Else
                    tpzConvert = False
                End If
                m_frmMain.PBar.Value = 0
                m_frmMain.PBar.Visible = False

            End If

            ' Closing the connections before the files are listed and later deleted keeps them
            ' from holding the database files open.
            VFPCnt.Close()
            VFPCnt2.Close()

            ' Legacy database files are listed here and deleted once the session document is saved.
            ' This extension list must match the one in tpzNeedsConverted. If several .xls files
            ' exist, the last one listed wins.
            For i = 0 To UBound(FilePaths)

                If FilePaths(i).Length > 2 Then
                    Select Case LCase(Microsoft.VisualBasic.Right(FilePaths(i), 3))

                        Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"

                            LegacyFiles.Add(FilePaths(i))

                        Case "xls"
                            XLSPath = FilePaths(i)

                        Case "tpg"

                            ' Do Nothing

                    End Select
                End If

            Next i

            ' A spreadsheet in the folder supplies the participant list. Its first sheet is
            ' unprotected, and columns A to T are copied from row 2 down to the used row count,
            ' skipping the heading row. The copy is read back from the clipboard as text, with
            ' tabs between cells and CRLF between rows.
            If XLSPath <> "" Then
                XL = New Excel.ApplicationClass
                XL.Workbooks.Open(XLSPath)
                WS = XL.ActiveWorkbook.Sheets(1)
                WS.Unprotect()
                WS.Columns.Range("A2:T" & WS.UsedRange.Rows.Count).Copy()
                myClip = System.Windows.Forms.Clipboard.GetDataObject()
                XLSText = myClip.GetData("System.String", True)

                ' Just in case, let's see if there
                ' actually is stuff there
                ' ****************************************
                If XLSText.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "") = "" Then
                    System.Windows.Forms.Clipboard.SetDataObject("")
                    ' Clears Excel's pending copy before the workbooks close; Close(False)
                    ' discards changes, the unprotect included.
                    XL.CutCopyMode = False
                    For i = 1 To XL.Workbooks.Count
                        XL.Workbooks(i).Close(False)
                    Next
                    XL.Quit()
                    ReleaseCOMObjects(WS)
                    ReleaseCOMObjects(XL)


                    ' No question row supplied ranges, so one range at location Auto covering
                    ' units 1 to 5 is used, and CreateConvertPartList lists five participants.
                    If Resp Is Nothing Then
                        ReDim Preserve Resp(0, 2)
                        Resp(0, 0) = "Auto"
                        Resp(0, 1) = "1"
                        Resp(0, 2) = "5"
                    End If

                    Call CreateConvertPartList(Resp, oDoc)
                Else
                    System.Windows.Forms.Clipboard.SetDataObject("")
                    XL.CutCopyMode = False
                    For i = 1 To XL.Workbooks.Count
                        XL.Workbooks(i).Close(False)
                    Next
                    XL.Quit()


                    ' With Convert set to True, CreateConvertPartList ignores Resp and parses the
                    ' clipboard text instead.
                    Call CreateConvertPartList(Nothing, oDoc, True, XLSText)
                    ReleaseCOMObjects(WS)
                    ReleaseCOMObjects(XL)
                End If

            Else

                ' Same default range as in the empty-spreadsheet case above.
                If Resp Is Nothing Then
                    ReDim Preserve Resp(0, 2)
                    Resp(0, 0) = "Auto"
                    Resp(0, 1) = "1"
                    Resp(0, 2) = "5"
                End If

                Call CreateConvertPartList(Resp, oDoc)
            End If

            If XLSPath <> "" Then
                ' The spreadsheet is removed once its rows are in the document; it is not part of
                ' LegacyFiles.
                System.IO.File.Delete(XLSPath)
            End If

            ' A Nothing encoding makes the writer use UTF-8, and Formatting.None writes the
            ' document without added indentation.
            XMLTxtWr = New System.Xml.XmlTextWriter(Path & "\TPSession.xml", Nothing)
            XMLTxtWr.Formatting = System.Xml.Formatting.None
            oDoc.Save(XMLTxtWr)
            XMLTxtWr.WriteEndDocument()
            XMLTxtWr.Close()
            XMLTxtWr = Nothing

            ' Deleting only after a successful save means a failed run leaves the legacy files in
            ' place, so tpzNeedsConverted still reports the folder next time.
            For i = 0 To LegacyFiles.Count - 1
                System.IO.File.Delete(LegacyFiles(i))
            Next i

        Catch eX As System.Exception
            tpzConvert = False
            MessageBox.Show(eX.ToString)
        End Try
        ' Cleanup for both outcomes. ReleaseCOMObjects sets its ByRef argument to Nothing, so XL
        ' is still set here only when the Excel steps did not reach their release calls.
        If Not XMLTxtWr Is Nothing Then XMLTxtWr.Close()
        If Not VFPCnt Is Nothing Then VFPCnt.Close()
        If Not VFPCnt2 Is Nothing Then VFPCnt2.Close()
        If Not XL Is Nothing Then
            Try
                ' Alerts are turned off so Quit does not wait on a save prompt, and errors are
                ' ignored in case Excel has already gone.
                XL.DisplayAlerts = False
                XL.Quit()
            Catch
            End Try
            ReleaseCOMObjects(WS)
            ReleaseCOMObjects(XL)
        End If
        VFPCnt = Nothing
        VFPCnt2 = Nothing
        VFPRead = Nothing
        AnsRead = Nothing
        CMD = Nothing
        VFPCmd = Nothing

        oDoc = Nothing
        SessElement = Nothing
        QElement = Nothing
        ReadElement = Nothing
        AnsChild = Nothing
        AnsElement = Nothing
        FragDoc = Nothing
        ReadAtt = Nothing

    End Function

    ''' <summary>
    ''' Appends a participantlist element to the session root and returns True, or returns False
    ''' after showing the exception. Without Convert, each Locations row (location, first unit, last
    ''' unit) yields one participant per unit number; with Convert, each XLSText row yields one
    ''' participant with named child fields. oDoc must already exist, because the fragment is
    ''' created from it before the Try.
    ''' </summary>
    Function CreateConvertPartList(ByVal Locations(,) As String, ByRef oDoc As System.Xml.XmlDocument, Optional ByVal Convert As Boolean = False, Optional ByRef XLSText As String = "") As Boolean

        Dim ReadElement As System.Xml.XmlElement
        Dim ReadElement2 As System.Xml.XmlElement
        Dim PartElement As System.Xml.XmlElement
        Dim ChildElement As System.Xml.XmlElement
        Dim FragDoc As System.Xml.XmlDocumentFragment = oDoc.CreateDocumentFragment

        Dim PVal As Integer
        Dim Start As Integer
        Dim Inc As Integer
        Dim Fields() As String
        Dim PartFields() As String
        Dim Locs() As String
        Dim PartItems() As String
        Dim i As Integer
        Dim bError As Boolean = False
        Dim FieldNameMatch() As String
        Dim iTotal As Integer

        CreateConvertPartList = True

        Try

            ' Create a Participant List node in the XML document
            ' for the current database file...
            ' ****************************************************
            ReadElement = oDoc.CreateElement("participantlist")
            FragDoc.AppendChild(ReadElement)

            ' Do Constants first
            ' ************************************************

            ' Do Header items here...
            ReadElement2 = oDoc.CreateElement("headeritems")
            ' Location and Device # are always the first two header items; the count is raised to
            ' 20 below when the 18 spreadsheet field names are added.
            ReadElement2.SetAttribute("count", 2)

            ChildElement = oDoc.CreateElement("item")
            ChildElement.InnerText = "Location"
            ChildElement.SetAttribute("type", "field")
            ReadElement2.AppendChild(ChildElement)

            ChildElement = oDoc.CreateElement("item")
            ChildElement.InnerText = "Device #"
            ChildElement.SetAttribute("type", "field")
            ReadElement2.AppendChild(ChildElement)

            If Convert = True Then
                Fields = Split("First Name,Last Name,Device ID,Voting Weight,Address 1,Address 2,City,State/Province,Zip/Postal Code,Country," & _
                         "Phone,Mobile,Fax,Company,Title,Email,Department,Student ID", ",")

                For i = 0 To UBound(Fields)

                    ChildElement = oDoc.CreateElement("item")
                    ChildElement.InnerText = Fields(i)
                    ChildElement.SetAttribute("type", "field")
                    ReadElement2.AppendChild(ChildElement)

                Next
                ' After the loop, i is one past the last index, 18, so this writes 20: the two
                ' fixed items plus the 18 names.
                ReadElement2.SetAttribute("count", i + 2)


            End If
            ReadElement.AppendChild(ReadElement2)

            ' Header items are done, now do the
            ' Actual participant list
            ' *************************************************

            ReadElement2 = oDoc.CreateElement("participants")

            If Convert = False Then
                ' UBound gives the last row of the first dimension, one row per location range.
                For i = 0 To UBound(Locations)

                    Start = Val(Locations(i, 1))
                    Inc = Val(Locations(i, 2))

                    ' The range is inclusive: (Auto,1,5) yields unit ids 1 to 5, five
                    ' participants. A last unit below the first yields none, and Val turns
                    ' non-numeric bounds into 0.
                    For PVal = Start To Inc

                        ChildElement = oDoc.CreateElement("participant")
                        ChildElement.SetAttribute("location", Locations(i, 0))
                        ChildElement.SetAttribute("unitid", PVal.ToString)
                        ChildElement.SetAttribute("id", "")
                        ReadElement2.AppendChild(ChildElement)
                        iTotal = iTotal + 1
                    Next

                Next
            Else
                ' Element names for slots 0 to 18; slots 0 and 1 are never written, because the
                ' unit id and location go into attributes.
                PartFields = Split("location,unitid,firstname,lastname,id,team,weight,company,title,address1,address2,city,stateprovince," & _
                               "zippostalcode,country,phone,mobile,fax,email", ",")

                ' Maps a spreadsheet column index to a slot: index 2 (column C) goes to slot 3,
                ' lastname; index 3 goes to slot 2, firstname; index 7 goes to slot 9, address1.
                ' Entries 0 and 1 are unused, since mapping starts at column index 2.
                FieldNameMatch = Split("1,0,3,2,4,5,6,9,10,11,12,13,8,7,15,16,17,18,14", ",")

                ' Rows split on CRLF; the heading row is already excluded by the A2 copy start.
                Locs = Split(XLSText, vbCrLf)
                For i = 0 To UBound(Locs)

                    ' Just in case, let's see if there
                    ' actually is stuff there
                    ' ****************************************
                    If Locs(i).Replace(vbCrLf, "").Replace(vbTab, "") <> "" Then

                        iTotal = iTotal + 1

                        PartItems = Split(Locs(i), vbTab)

                        ' A row needs at least two cells, the unit id in column A and the location
                        ' in column B, to become a participant.
                        If UBound(PartItems) >= 1 Then
                            Dim r As Integer
                            ' Declared inside the loop, so a fresh 19-slot array is made for each
                            ' row and no value carries over from the row before.
                            Dim NewPartItems(18) As String

                            For r = 2 To UBound(PartItems)
                                ' Cells past column index 18 (column S) are ignored, so column T
                                ' from the copied range never reaches a slot.
                                If r < 19 Then NewPartItems(Val(FieldNameMatch(r))) = PartItems(r)
                            Next

                            ChildElement = oDoc.CreateElement("participant")
                            ChildElement.SetAttribute("location", PartItems(1))
                            ChildElement.SetAttribute("unitid", PartItems(0))
                            ChildElement.SetAttribute("id", "")
                            ReadElement2.AppendChild(ChildElement)


                            For r = 2 To 18
                                ' Unfilled slots are Nothing, which VB treats as equal to an empty
                                ' string, so they add no element.
                                If NewPartItems(r) <> "" Then
                                    Select Case r
                                        Case 4
                                            ' ID value goes into the id attribute
                                            ChildElement.SetAttribute("id", NewPartItems(r))
                                        Case 5
                                            ' The ID group is not exported
                                        Case Else
                                            ' Any other slot becomes a child element named from
                                            ' PartFields; for example, a value in column index 14
                                            ' lands in slot 15 and becomes a phone element.
                                            PartElement = oDoc.CreateElement(PartFields(r))
                                            PartElement.InnerText = NewPartItems(r)
                                            ChildElement.AppendChild(PartElement)

                                    End Select
                                End If

                            Next

                        End If

                    End If

                Next

            End If

            ' For spreadsheet input, this count includes every non-blank row read.
            ReadElement2.SetAttribute("count", iTotal.ToString)

            ReadElement.AppendChild(ReadElement2)
            FragDoc.AppendChild(ReadElement)
            ' The list is appended after questions, ranking and userfeedback on the session root;
            ' an exception before this line appends nothing.
            oDoc.DocumentElement.AppendChild(FragDoc)

        Catch eX As System.Exception
            CreateConvertPartList = False
            MessageBox.Show(eX.ToString)
        End Try

        FragDoc = Nothing
        ReadElement = Nothing
        ReadElement2 = Nothing
        ChildElement = Nothing
        PartElement = Nothing

    End Function

    ''' <summary>
    ''' Replaces the caller's document with a new one whose session root has a fresh id, the
    ''' uppercased GUID without hyphens (32 hex characters), plus an empty name and an application
    ''' attribute. The root holds empty questions (count 0), ranking and userfeedback children.
    ''' tpzConvert finds these children by name with SelectSingleNode, so renaming one of them stops
    ''' questions, groups or feedback from being added.
    ''' </summary>
    Sub CreateSessionDocument(ByRef XMLDoc As System.Xml.XmlDocument)

        ' Set up the XML Document...
        ' ************************************************
        XMLDoc = New System.Xml.XmlDocument
        XMLDoc.PreserveWhitespace = False
        Dim SessElem As Xml.XmlElement
        SessElem = XMLDoc.CreateElement("session")


        SessElem.SetAttribute("id", (System.Guid.NewGuid.ToString().Replace("-", "")).ToUpper)
        SessElem.SetAttribute("name", "")
        SessElem.SetAttribute("application", "DraleZa")
        XMLDoc.AppendChild(SessElem)

        Dim QuesElem As Xml.XmlElement
        QuesElem = XMLDoc.CreateElement("questions")
        QuesElem.SetAttribute("count", "0")
        SessElem.AppendChild(QuesElem)

        SessElem.AppendChild(XMLDoc.CreateElement("ranking"))
        SessElem.AppendChild(XMLDoc.CreateElement("userfeedback"))

        QuesElem = XMLDoc.CreateElement("questions")

        SessElem = Nothing
        QuesElem = Nothing

    End Sub

    ' End of Conversion calls
    ' *******************************************************************

    Function CXMLStr(ByVal CurString As String) As String

        ' Vertical tab (Chr 11) is not a legal XML 1.0 character, so it and tabs become spaces
        ' before the ends are trimmed: two spaces, A, Tab, B, Chr(11) gives "A B". A Nothing
        ' argument would throw on Replace.
        CurString = Trim(CurString.Replace(Chr(11), " ").Replace(vbTab, " "))
        Return CurString

    End Function

    ' Begin of XLS Functions
    ' ***************************************

    Public Sub ReleaseCOMObjects(ByRef o As Object)
        Try
            ' Decrements the runtime wrapper's reference count for a COM object; for any other
            ' object, or Nothing, ReleaseComObject throws and the error is ignored. Either way,
            ' Finally clears the caller's variable through the ByRef parameter, which is how
            ' tpzConvert's cleanup can tell whether Excel was already released.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
        Finally
            o = Nothing
        End Try
    End Sub

    Function GetBlankResponses(ByVal NumResponses As Integer) As String

        Dim i As Integer

        ' One "-;" per response, so 3 gives "-;-;-;". The result starts as Nothing, which
        ' concatenation treats as empty; with 0 or fewer responses the loop never runs and Nothing
        ' is returned.
        For i = 1 To NumResponses
            GetBlankResponses = GetBlankResponses & "-;"
        Next

    End Function

    ''' <summary>
    ''' Loads Path\TPSession.xml and lists every question as a checked row numbered from 1, with its
    ''' text and with its type in Tag. It also lists every answer of every question, in document
    ''' order, in the answer list. A load failure shows the exception and returns with both lists
    ''' and m_oNode already cleared.
    ''' </summary>
    Public Sub FillEditSessionInfo(ByVal Path As String)

        Dim Trying As Boolean = False
        Dim Node As System.Xml.XmlElement
        Dim ChildNode As System.Xml.XmlElement
        Dim QnANode As System.Xml.XmlElement
        Dim AnsNode As System.Xml.XmlElement
        Dim oDoc As New System.Xml.XmlDocument
        Dim Ele As System.Xml.XmlElement
        Dim i As Integer

        ' Reset to one empty slot; if the document has no questions, it stays that way.
        ReDim m_oNode(0)
        i = 0
        m_frmMain.EditQuesView.Items.Clear()
        m_frmMain.EditAnsView.Items.Clear()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try
            oDoc.Load(Path & "\TPSession.xml")
        Catch eX As System.Exception
            MessageBox.Show(eX.ToString)
            Exit Sub
        End Try

        ' Held True for the duration of the fill below.
        m_DontFillEditAnswers = True

        Dim LI As System.Windows.Forms.ListViewItem

        Node = oDoc.DocumentElement.SelectSingleNode("questions")

        If Not Node Is Nothing Then

            For Each Ele In Node.ChildNodes

                ReDim Preserve m_oNode(i)
                m_oNode(UBound(m_oNode)) = Ele
                i = i + 1
                ' i is incremented before it is shown, so rows are numbered from 1, while m_oNode
                ' indexes start at 0.
                LI = m_frmMain.EditQuesView.Items.Add(i & ") " & Ele.SelectSingleNode("text").InnerText)
                LI.Checked = True
                LI.Tag = Ele.GetAttribute("type")

                QnANode = Ele.SelectSingleNode("answers")
                ' Answers of all questions go into one flat list, with nothing recording which
                ' question each belongs to.
                For Each AnsNode In QnANode.ChildNodes
                    m_frmMain.EditAnsView.Items.Add(AnsNode.SelectSingleNode("text").InnerText)
                Next

            Next

        End If
        m_DontFillEditAnswers = False

        ' These are XML and list objects, not COM objects, so ReleaseCOMObjects only clears the
        ' local references.
        ReleaseCOMObjects(Node)
        ReleaseCOMObjects(ChildNode)
        ReleaseCOMObjects(Ele)
        ReleaseCOMObjects(QnANode)
        ReleaseCOMObjects(AnsNode)
        ReleaseCOMObjects(oDoc)
        ReleaseCOMObjects(LI)

    End Sub

    ''' <summary>
    ''' Asks for a .tpx file name in the Export Schemes folder under Documents, creating that folder
    ''' when it is missing, and returns at once if the dialog is cancelled. An existing file of the
    ''' chosen name is deleted; DoEvents runs before the second existence check, which warns and
    ''' returns if the file is still there.
    ''' </summary>
    Public Sub SaveEditedSession()

        Dim SavePath As String

        ' Make sure that there is a place to save the
        ' export schemes...
        ' ***************************************************
        m_frmMain.SaveFileDialog1.Title = DISPLAYTEXT("SaveEdSessSaveScheme")
        m_frmMain.SaveFileDialog1.DefaultExt = ".tpx"
        m_frmMain.SaveFileDialog1.Filter = "XML File (*.tpx)|*.tpx"
        m_frmMain.SaveFileDialog1.FilterIndex = 0
        m_frmMain.SaveFileDialog1.FileName = ""

        If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\DraleZa\Export Schemes") Then _
                    System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\DraleZa\Export Schemes")

        m_frmMain.SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Export Schemes"

        If m_frmMain.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        SavePath = m_frmMain.SaveFileDialog1.FileName

        If System.IO.File.Exists(SavePath) Then
            System.IO.File.Delete(SavePath)
            System.Windows.Forms.Application.DoEvents()
            If System.IO.File.Exists(SavePath) Then
                MessageBox.Show(DISPLAYTEXT("SaveEdSessMsg"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns without reading LogString, so calls produce no output and no error.
    ''' </summary>
    Public Sub LogNewEvent(ByVal LogString As String)

        ' This function is intentionally left blank.
        '************************************************
        On Error Resume Next

    End Sub

    Public Structure GroupPartTots
        Dim TotCorrect As Integer
        Dim Total As Integer
    End Structure

    Public Structure DataGroups
        Dim QnAInfo As Boolean
        Dim ParInfo As Boolean
        Dim ResInfo As Boolean
        Dim Scores As Boolean
    End Structure

    Public Structure MergeLocations
        Dim Session As Integer
        Dim OldLoc As String
        Dim NewLoc As String
    End Structure


    ' ************************************************************************

    Public Function ReturnWholeNumber(ByVal Number As Double) As Integer

        Dim NumString() As String

        ' Drops the fraction by splitting the number's text at '.', so it truncates toward zero
        ' instead of rounding: 7.9 gives 7 and -2.5 gives -2. This relies on '.' being the decimal
        ' separator in the number's string form.
        NumString = Split(Number, ".")

        Number = CInt(NumString(0))
        ReturnWholeNumber = Number

    End Function

End Module
