' Turns raw serial input from response receivers into NewData events, one event per decoded keypad
' press. SCOM_Receive finds the location record for the port and sets its response type. It then
' passes that record, or the shared group record, by reference to SCOMReceive. SCOMReceive picks a
' parser from the port's Tag: some formats are text lines split on CRLF, others are fixed-size
' byte blocks. Each parser keeps any unfinished data in the record's SBuffer or BBuffer/HasBytes
' and joins it to the next read. While TPRDWOther.m_bSearching is set, the parsers also rewrite
' the port Tag and m_bIsFixed to match the variant they detect.
Imports System.Runtime.InteropServices
Imports RIDevice

Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form

#Region "Variables and Objects"
#End Region
#Region "Receive Data Functions"
    ''' <summary>
    ''' Decodes one read from SCOM(Index).Input using LocInfo, which is passed ByRef, so buffer
    ''' leftovers, RType changes and the detected ID persist in the caller's record. Keypad numbers
    ''' are mapped through LocInfo.HashList.GetNumber where a list is used. Where the format decodes
    ''' a digit, an answer of 0 counts as slot 10 unless m_bZeroBased is set, and only slots up to
    ''' m_iHighAnswerNum are raised. For example, with m_iHighAnswerNum = 9, answer 0 (not
    ''' zero-based) gives slot 10 and is dropped. The event still carries the raw answer, not the
    ''' slot.
    ''' </summary>
    Private Overloads Sub SCOMReceive(ByRef LocInfo As TPRDWOther.LocationInfo, ByVal Index As Integer)
        Dim iAnswer As Integer
        Dim iSlot As Integer
        Dim iOffset As Integer
        Dim iValue As Integer
        Dim iCount As Integer
        Dim sSerNum As String = ""
        Dim sBinary As String
        Dim Buffer() As Byte
        Dim aBuff() As Byte
        Dim aTemp() As Byte
        Dim i As Integer
        Dim l As Integer
        Dim j As Long
        Dim sString() As String
        Dim bFound As Boolean

        ' Outside search mode the port Tag is forced to the record's Type, so the Select below
        ' uses the configured format. During a search the Tag is left alone so detection code can
        ' change it.
        If Not TPRDWOther.m_bSearching Then
            If Not LocInfo.Type = SCOM(Index).Tag Then SCOM(Index).Tag = LocInfo.Type
        End If

        Select Case SCOM(Index).Tag 'Get Clicker Type

            Case "ResponseCard", "ResponseCard " & Language.DISPLAYTEXT("FixedID").ToString, "ResponseCard " & Language.DISPLAYTEXT("ProgID").ToString
                'Message Formats:
                '   "#CRLF" (New Send)
                '   "s#############"

                If LocInfo.SBuffer <> "" Then 'Get any data left in the buffer
                    sSerNum = LocInfo.SBuffer
                    LocInfo.SBuffer = ""
                Else
                    sSerNum = ""
                End If

                ' Leftover text from the previous read goes in front of the new input before NUL
                ' characters are removed, so a line split across two reads is rebuilt whole.
                sSerNum = Replace(sSerNum & SCOM(Index).Input, Chr(0), "") 'Get input
                sSerNum = Replace(sSerNum, Chr(254), "") 'This code must be included to filter out serial port announcements - Do Not Touch 

                If sSerNum Is Nothing Then sSerNum = ""
                ' Every piece but the last ends in CRLF and is complete. When the input ends
                ' exactly in CRLF, the last piece is empty. The loop below stops at UBound - 1, so
                ' the last piece is never decoded in this call.
                sString = Split(sSerNum, vbCrLf) 'Split data by line

                If sSerNum.Length > 1 AndAlso sSerNum.Substring(sSerNum.Length - 2) <> vbCrLf Then 'Only save what's after the last vbCrLf
                    ' The last split piece is held in SBuffer and put in front of the next read; it is not decoded now.
                    LocInfo.SBuffer = sString(UBound(sString))
                End If

                For i = 0 To UBound(sString) - 1 'Check each line of data
                    ' A valid line is six characters of keypad ID plus one answer character. For
                    ' example, "0012345" is ID "001234" with answer "5".
                    If Len(sString(i)) = 7 Then 'Does the Length equal 7?
                        iAnswer = -1
                        ' Search-mode detection: a non-numeric ID, or a numeric one above 999,
                        ' marks the port as the fixed-ID variant. For example, "001234" gives Val
                        ' = 1234, so fixed. "000123" gives 123, so m_bIsFixed is cleared and the
                        ' Tag is left unchanged.
                        If TPRDWOther.m_bSearching Then
                            If IsNumeric(sString(i).Substring(0, 6)) Then
                                If Val(sString(i).Substring(0, 6)) > 999 Then
                                    m_bIsFixed = True
                                    SCOM(Index).Tag = "ResponseCard " & Language.DISPLAYTEXT("FixedID")
                                Else
                                    m_bIsFixed = False
                                End If
                            Else
                                m_bIsFixed = True
                                SCOM(Index).Tag = "ResponseCard " & Language.DISPLAYTEXT("FixedID")
                            End If
                        End If

                        ' Fixed IDs, list-based numbering and m_bUseEntMgr all look up the
                        ' zero-trimmed ID in HashList. Otherwise the six characters are used
                        ' directly as the keypad number and the serial shown is "-".
                        If (SCOM(Index).Tag = "ResponseCard " & Language.DISPLAYTEXT("FixedID") Or LocInfo.HashList.FromList Or TPRDWOther.m_bUseEntMgr) Then
                            sSerNum = TPRDWOther.LTrimZeros(sString(i).Substring(0, 6))
                            iCount = LocInfo.HashList.GetNumber(sSerNum, "")
                        ElseIf Not TPRDWOther.m_bUseEntMgr Then
                            sSerNum = "-"
                            iCount = Val(sString(i).Substring(0, 6))
                        End If

                        ' A keypad number of 0 means the ID did not map to a number, so the line
                        ' is ignored.
                        If iCount Then
                            If LocInfo.RType = TPRDWOther.ResponseType.SingleDigit Then
                                ' In single-digit mode, only a numeric last character is treated
                                ' as an answer. The "?" and "*" cases change LocInfo.RType on the
                                ' caller's record. SCOM_Receive resets RType before each later
                                ' call.
                                If IsNumeric(sString(i).Substring(sString(i).Length - 1)) Then
                                    iAnswer = Val(sString(i).Substring(sString(i).Length - 1))

                                    If (iAnswer = 0 And Not TPRDWOther.m_bZeroBased) Then 'Zero Based Flag
                                        iSlot = 10
                                    Else
                                        iSlot = iAnswer
                                    End If

                                    If iSlot <= TPRDWOther.m_iHighAnswerNum Then 'Veriy the answer is 0(10) - 9 
                                        RaiseEvent NewData(LocInfo, iCount, sSerNum, iAnswer)
                                    End If
                                Else
                                    Select Case sString(i).Substring(sString(i).Length - 1)
                                        Case "?"
                                            If TPRDWOther.m_bAllowFeedback Then
                                                LocInfo.RType = TPRDWOther.ResponseType.QuestionComment
                                                ' The question/comment message is built from
                                                ' localized text pieces around the keypad number and
                                                ' location name. It is only sent when feedback is
                                                ' allowed.
                                                RaiseEvent NewData(LocInfo, iCount, sSerNum, Language.DISPLAYTEXT("Setup-QuesComment1") & " " & iCount & " " & Language.DISPLAYTEXT("Setup-QuesComment2") & " " & LocInfo.Location & " " & Language.DISPLAYTEXT("Setup-QuesComment3"))
                                            End If
                                        Case "*"
                                            LocInfo.RType = TPRDWOther.ResponseType.Other
                                            RaiseEvent NewData(LocInfo, iCount, sSerNum, "*")
                                    End Select
                                End If
                            Else 'Not Single Digit
                                If sString(i).Substring(sString(i).Length - 1) = "?" Then
                                    If TPRDWOther.m_bAllowFeedback Then
                                        LocInfo.RType = TPRDWOther.ResponseType.QuestionComment
                                        RaiseEvent NewData(LocInfo, iCount, sSerNum, Language.DISPLAYTEXT("Setup-QuesComment1") & " " & iCount & " " & Language.DISPLAYTEXT("Setup-QuesComment2") & " " & LocInfo.Location & " " & Language.DISPLAYTEXT("Setup-QuesComment3"))
                                    End If
                                Else 'Text Input
                                    ' In text mode the last character is passed on as the typed
                                    ' text, with "*" turned into ".".
                                    RaiseEvent NewData(LocInfo, iCount, sSerNum, sString(i).Substring(sString(i).Length - 1).Replace("*", "."))
                                End If
                            End If
                        End If
                    End If
                Next i

            ' Byte-stream format. Each byte is handed in turn to hitt_inspect. A return of 0 means
            ' iCount and iAnswer now hold a decoded press.
            Case "H-ITT High Speed " & Language.DISPLAYTEXT("FixedID").ToString
                'Message Format: (Warning message 20 bytes Below)
                '   (8 Byte Header)(2 Byte Serial Number)(1 Byte Answer)
                '20 Byte Header: FF FF FF 44 00 00 00 00 04 2C AE EF FF FF FF F5 FF 00 FF x2

                If LocInfo.HasBytes Then 'Get any data left in the buffer
                    Buffer = LocInfo.BBuffer
                    aTemp = SCOM(Index).Input
                    ' Leftover and new bytes are merged into one array. For example, 3 leftover
                    ' bytes (UBound 2) plus 10 new bytes (UBound 9) give UBound 2 + 9 + 1 = 12,
                    ' with the new bytes copied into indices 3 to 12.
                    ReDim Preserve Buffer(UBound(LocInfo.BBuffer) + UBound(aTemp) + 1)
                    j = 0
                    For i = UBound(LocInfo.BBuffer) + 1 To UBound(Buffer)
                        Buffer(i) = aTemp(j)
                        j += 1
                    Next i
                    ' The leftover is cleared back to a one-element array, and HasBytes is reset
                    ' so the same bytes are not merged twice.
                    LocInfo.BBuffer = New Byte(0) {}
                    LocInfo.HasBytes = False
                Else
                    Buffer = SCOM(Index).Input
                End If

                For i = 0 To UBound(Buffer)
                    If hitt_inspect(Buffer(i), iCount, iAnswer) = 0 Then
                        iCount = LocInfo.HashList.GetNumber(iCount, "")
                        ' The decoded answer must be non-zero and within m_iHighAnswerNum, and the
                        ' ID must map to a keypad number.
                        If iCount <> 0 And iAnswer <> 0 And iAnswer <= TPRDWOther.m_iHighAnswerNum Then 'Also tests for ZeroBased flags, etc (done in the DLL)
                            RaiseEvent NewData(LocInfo, iCount, "-", iAnswer)
                        End If
                        ' After a decoded press, the skip plus the loop's own step moves i forward
                        ' ten bytes.
                        i += 9 'Jump to the next block of code
                    End If

                    ' Once at most nine bytes remain after position i, they are copied into
                    ' BBuffer for the next read and the scan stops. The check on i <> UBound makes
                    ' sure at least one byte is saved.
                    If i <> UBound(Buffer) AndAlso UBound(Buffer) <= i + 9 Then 'Save end of Buffer in LocInfo for Next Call
                        ReDim LocInfo.BBuffer(UBound(Buffer) - i - 1)
                        For l = 0 To UBound(LocInfo.BBuffer)
                            LocInfo.BBuffer(l) = Buffer(l + i + 1)
                        Next l

                        LocInfo.HasBytes = True
                        Exit For
                    End If
                Next i

            Case "PRS", "PRS " & Language.DISPLAYTEXT("FixedID").ToString, "PRS " & Language.DISPLAYTEXT("ProgID").ToString
                'Message Format: (7 Byte Block)
                '   0: Header (for every block)
                '   1-5: SN
                '   6: Answer
                '
                'Returns:
                '  4  6  6  1  0 = #, 6th bit is for the value, the last 4 bits of the 1st byte indicates if it is an answer.
                '  0001 = 1 ... 1001 = 9, 0000 = 0 (if bit 6 = 0, then it is an answer)
                '  2nd bit is the only bit set.

                If LocInfo.HasBytes Then 'Get any data left in the buffer
                    Buffer = LocInfo.BBuffer
                    aTemp = SCOM(Index).Input
                    ReDim Preserve Buffer(UBound(LocInfo.BBuffer) + UBound(aTemp) + 1)
                    j = 0
                    For i = UBound(LocInfo.BBuffer) + 1 To UBound(Buffer)
                        Buffer(i) = aTemp(j)
                        j += 1
                    Next i
                    LocInfo.BBuffer = New Byte(0) {}
                    LocInfo.HasBytes = False
                Else
                    Buffer = SCOM(Index).Input
                End If

                ' This format is always treated as fixed during decoding. In search mode the flag
                ' is cleared again below unless the fixed variant is detected.
                m_bIsFixed = True
                For i = 0 To UBound(Buffer) 'Find the start of the block
                    ' A read shorter than one block is kept whole and joined to the next read.
                    If UBound(Buffer) < i + 6 Then LocInfo.BBuffer = Buffer : LocInfo.HasBytes = True : Exit For
                    ' Takes the seven bytes starting at i as a candidate block. A block is only
                    ' accepted when the low four binary digits of its last byte are "0000";
                    ' otherwise the window slides forward by one byte.
                    ReDim aBuff(6)
                    For l = 0 To 6
                        aBuff(l) = Buffer(i + l)
                    Next l

                    sBinary = TPRDWOther.ByteToBinary(aBuff(6))
                    If sBinary.Substring(sBinary.Length - 4) = "0000" Then
                        If TPRDWOther.m_bSearching Then
                            ' Tries each entry in m_sExtraIDs, first with the final
                            ' GetPRSKeypadInfo argument False and then True. A True-only match
                            ' selects the fixed Tag. A False match picks the fixed or programmable
                            ' Tag from whether the ID ends in "F". The first match stores the ID
                            ' in LocInfo.ID and ends the loop.
                            For l = 0 To UBound(m_sExtraIDs)
                                If Not GetPRSKeypadInfo(m_sExtraIDs(l), aBuff, iCount, iAnswer, iValue, False) Then
                                    If GetPRSKeypadInfo(m_sExtraIDs(l), aBuff, iCount, iAnswer, iValue, True) Then
                                        SCOM(Index).Tag = "PRS " & Language.DISPLAYTEXT("FixedID")
                                        bFound = True
                                        LocInfo.ID = m_sExtraIDs(l) : Exit For
                                    Else
                                        ' When the last entry fails too, the user may type a new
                                        ' value into that entry. Stepping l back makes the loop
                                        ' try the new value again. Answering No leaves bFound
                                        ' unset and the block is skipped.
                                        If l = UBound(m_sExtraIDs) Then
                                            If MsgBox(Language.DISPLAYTEXT("Setup-MsgCustomerIDInval"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "DraleZa") = MsgBoxResult.Yes Then
                                                m_sExtraIDs(l) = InputBox(Language.DISPLAYTEXT("Setup-EnterCustomerID"), "DraleZa")
                                                l -= 1 'Redo current pass
                                            End If
                                        End If
                                    End If
                                Else
                                    LocInfo.ID = m_sExtraIDs(l)
                                    SCOM(Index).Tag = IIf(LocInfo.ID.Substring(LocInfo.ID.Length - 1) = "F", "PRS " & Language.DISPLAYTEXT("FixedID"), "PRS " & Language.DISPLAYTEXT("ProgID"))
                                    bFound = True : Exit For
                                End If
                            Next l
                            If SCOM(Index).Tag <> "PRS " & Language.DISPLAYTEXT("FixedID") Then m_bIsFixed = False
                        Else
                            ' Outside a search, the ID found earlier in LocInfo.ID is used. The
                            ' Tag chooses the fixed or programmable decoding.
                            If SCOM(Index).Tag = "PRS " & Language.DISPLAYTEXT("FixedID") Then
                                bFound = GetPRSKeypadInfo(LocInfo.ID, aBuff, iCount, iAnswer, iValue, True)
                            Else
                                bFound = GetPRSKeypadInfo(LocInfo.ID, aBuff, iCount, iAnswer, iValue, False)
                            End If
                        End If

                        If bFound Then
                            ' For the fixed variant, list numbering or m_bUseEntMgr, the decoded
                            ' number is mapped through HashList and shown as the serial. Otherwise
                            ' the serial is "-" and the decoded number is kept as it is.
                            If SCOM(Index).Tag = "PRS " & Language.DISPLAYTEXT("FixedID") Or LocInfo.HashList.FromList Or TPRDWOther.m_bUseEntMgr Then
                                iCount = LocInfo.HashList.GetNumber(iCount, "")
                                sSerNum = iCount.ToString
                            ElseIf Not TPRDWOther.m_bUseEntMgr Then
                                sSerNum = "-"
                            End If

                            If iAnswer = 0 And Not TPRDWOther.m_bZeroBased Then 'Zero Based Flag
                                iSlot = 10
                            Else
                                iSlot = iAnswer
                            End If

                            If iSlot <= TPRDWOther.m_iHighAnswerNum Then
                                RaiseEvent NewData(LocInfo, iCount, sSerNum, iAnswer)
                            End If
                        End If

                        ' Skips the rest of the accepted block, so with the loop step the scan
                        ' moves seven bytes.
                        i = i + 6
                    End If
                    ' Once at most six bytes follow position i, they are saved as the leftover for
                    ' the next read and the scan stops.
                    If i <> UBound(Buffer) AndAlso UBound(Buffer) <= i + 6 Then
                        ReDim LocInfo.BBuffer(UBound(Buffer) - i - 1)
                        For l = 0 To UBound(LocInfo.BBuffer)
                            LocInfo.BBuffer(l) = Buffer(l + i + 1)
                        Next l

                        LocInfo.HasBytes = True
                        Exit For
                    End If
                Next i

            ' Line-based format where the line length picks the keypad kind. No NUL filtering is
            ' done here, unlike the first branch.
            Case "CPS", "CPS Standard", "CPS " & Language.DISPLAYTEXT("FixedID").ToString
                'Message Format: (15 Byte Block)
                '   7-14: Mesage
                '
                'Returns:
                '  4  6  6  1  0 = #, 6th bit is for the value, the last 4 bits of the 1st byte indicates if it is an answer.
                '  0001 = 1 ... 1001 = 9, 0000 = 0 (if bit 6 = 0, then it is an answer)
                '  2nd bit is the only bit set.

                If LocInfo.SBuffer <> "" Then 'Get any data left in the buffer
                    sSerNum = LocInfo.SBuffer
                    LocInfo.SBuffer = ""
                End If

                sSerNum &= SCOM(Index).Input
                sString = Split(sSerNum, vbCrLf)
                ' As above, the text after the last CRLF is held back in SBuffer and not decoded
                ' in this call.
                If sSerNum.Length > 1 AndAlso sSerNum.Substring(sSerNum.Length - 2) <> vbCrLf Then 'Only save what's after the last vbCrLf
                    LocInfo.SBuffer = sString(UBound(sString))
                End If

                For i = 0 To UBound(sString) - 1
                    Select Case Len(sString(i))
                        ' Six-character lines are decoded by GetEIKeypadInfo. Because "And" does
                        ' not short-circuit, the decode runs even when m_bUseEntMgr suppresses the
                        ' event.
                        Case 6 'Electronic ID
                            m_bIsFixed = False
                            If Me.GetEIKeypadInfo(sString(i), iCount, iAnswer) And Not TPRDWOther.m_bUseEntMgr Then
                                If LocInfo.HashList.FromList Then iCount = LocInfo.HashList.GetNumber(iCount.ToString, "")
                                RaiseEvent NewData(LocInfo, iCount, "-", iAnswer.ToString)
                            End If
                        ' Eight-character lines are six ID characters, one more character, and a
                        ' final answer digit. The zero-trimmed ID must map to a keypad number, and
                        ' GetEIFixedButton must accept the answer.
                        Case 8 'Keypad Fixed ID
                            m_bIsFixed = True
                            If IsNumeric(sString(i).Substring(sString(i).Length - 1)) Then
                                iAnswer = Val(sString(i).Substring(sString(i).Length - 1))
                                If GetEIFixedButton(iAnswer) Then
                                    sSerNum = TPRDWOther.LTrimZeros(sString(i).Substring(0, 6))
                                    iCount = LocInfo.HashList.GetNumber(sSerNum, "")
                                    If iCount <> 0 And iAnswer <> -1 Then
                                        If iAnswer <= TPRDWOther.m_iHighAnswerNum Then
                                            RaiseEvent NewData(LocInfo, iCount, sSerNum, iAnswer.ToString)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                Next i


            ' Each 51-character line is a row of 50 keypad positions after a leading letter. A
            ' digit at position j is the answer of keypad offset + j.
            Case "Reply Standard", "Reply UK/EU", "Reply EZ", "Reply DL"
                'Message Format: (51 Byte Block)
                '   1: ?  'Start of message
                '   2-51: Message
                '   Message is sent in blocks of 200 bytes
                '
                'Returns:
                '  2-51: A = 1 ... Z = 26, @ = 0
                '  'Value Sent \ 50' = Slot Offset, 'Value Sent Mod 50' = Button that was just pressed. 
                '   Multiply offset by 50 and add the value of the button.

                If LocInfo.SBuffer <> "" Then 'Get any data left in the buffer
                    sSerNum = LocInfo.SBuffer
                    LocInfo.SBuffer = ""
                Else
                    sSerNum = ""
                End If

                sSerNum &= SCOM(Index).Input
                ' "YZZ" sequences are removed before splitting, so they never count toward the
                ' 51-character length.
                sString = Split(sSerNum.Replace("YZZ", ""), vbCrLf)
                If sSerNum.Length > 1 AndAlso sSerNum.Substring(sSerNum.Length - 2) <> vbCrLf Then 'Only save what's after the last vbCrLf
                    LocInfo.SBuffer = sString(UBound(sString))
                End If

                For i = 0 To UBound(sString) - 1 'Check each line of data
                    If sString(i).Length = 51 Then
                        If SCOM(Index).Tag = "Reply EZ" Then
                            iOffset = 0
                        Else
                            ' The leading letter picks a bank of 50 keypads: "A" gives offset 0
                            ' and "C" gives 100. For example, in a "B" line, digit "5" at position
                            ' 3 gives keypad 53 with answer 5. The EZ tag always uses offset 0.
                            iOffset = (Asc(sString(i).Substring(0, 1)) - Asc("A")) * 50
                        End If

                        If Not TPRDWOther.m_bUseEntMgr Then
                            For j = 1 To 50
                                If IsNumeric(sString(i).Substring(j, 1)) Then
                                    iAnswer = -1 'Answer is -1, Press
                                    iAnswer = Val(sString(i).Substring(j, 1))
                                    'EZ Reply doesn't look right
                                    If SCOM(Index).Tag = "Reply EZ" Then
                                        ' EZ answer remap: digits above 3 are lowered by 3, and 0
                                        ' becomes 7. For example, "5" becomes 2 and "0" becomes 7.
                                        If iAnswer > 3 Then
                                            iAnswer -= 3
                                        ElseIf iAnswer = 0 Then
                                            iAnswer = 7
                                        End If
                                    End If
                                    iCount = iOffset + j
                                    If (iCount <> 0 And iAnswer <> -1) Then
                                        If (iAnswer = 0 And Not TPRDWOther.m_bZeroBased) Then 'Zero Based Flag
                                            iSlot = 10
                                        Else
                                            iSlot = iAnswer
                                        End If

                                        If iSlot <= TPRDWOther.m_iHighAnswerNum Then
                                            RaiseEvent NewData(LocInfo, iCount, "-", iAnswer)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Pending window messages are processed between lines, which keeps the form
                    ' responsive during long reads. Other handlers may run before the loop
                    ' continues.
                    Application.DoEvents()
                Next i
        End Select
    End Sub
#End Region
#Region "Closed Command: Auto Start and Stop Receiving from Locations"
    ''' <summary>
    ''' Entry point for a receive on a port: finds the location record and passes it to SCOMReceive.
    ''' </summary>
    Private Sub SCOM_Receive(ByVal Location As String, ByVal Index As Integer)
        Dim x As Integer

        'Assign Location number to x
        x = Array.IndexOf(TPRDWOther.m_sLocIndex, Location)
        If x > -1 Then

            ' The poll mode sets RType on both records before every decode. This undoes any
            ' QuestionComment or Other value a previous read left in the record.
            If TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpText Then 'Assign Type of Input
                TPRDWOther.m_tLocInfo(x).RType = TPRDWOther.ResponseType.TextInput
                TPRDWOther.m_tGroupLocInfo.RType = TPRDWOther.ResponseType.TextInput
            Else
                TPRDWOther.m_tLocInfo(x).RType = TPRDWOther.ResponseType.SingleDigit
                TPRDWOther.m_tGroupLocInfo.RType = TPRDWOther.ResponseType.SingleDigit
            End If

            ' Tag, Type and ID are copied into the group record so it decodes with this location's
            ' format and detected ID.
            TPRDWOther.m_tGroupLocInfo.Tag = TPRDWOther.m_tLocInfo(x).Tag
            TPRDWOther.m_tGroupLocInfo.Type = TPRDWOther.m_tLocInfo(x).Type
            TPRDWOther.m_tGroupLocInfo.ID = TPRDWOther.m_tLocInfo(x).ID
            ' With grouped locations (and not searching), every location shares one group record,
            ' so its leftover buffers and RType are shared across ports. Otherwise the
            ' per-location array element is passed ByRef and receives the changes directly.
            If TPRDWOther.m_oSettings.GroupLocations And Not TPRDWOther.m_bSearching Then
                SCOMReceive(TPRDWOther.m_tGroupLocInfo, Index)
            Else
                SCOMReceive(TPRDWOther.m_tLocInfo(x), Index)
            End If

        End If
    End Sub
#End Region
End Class
