Option Strict Off
Option Explicit On

Imports System.IO.Ports
Imports LicenseManager                      'MM_LIC
Imports ZaltaRo                   'CK_LIC
Imports System.Reflection.Assembly

Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the MYCOM settings based on the hardware type and number passed in.  These are the correct settings
    ''' for the known hardware devices.
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <param name="HardwareType"></param>
    ''' <param name="PortNumber"></param>
    ''' <remarks></remarks>
    Private Sub SetCOMSettings(ByVal Index As Integer, ByVal HardwareType As String, ByVal PortNumber As String)

        ' SCOM(Index) must already exist; only its settings are changed here.
        SCOM(Index).CommPort = PortNumber
        SCOM(Index).Tag = HardwareType
        SCOM(Index).DataBits = 8
        SCOM(Index).Parity = Parity.None
        SCOM(Index).StopBits = StopBits.One

        Select Case HardwareType
            ' Cases must match the stored hardware type exactly, including the translated suffix.
            ' A type matching no case keeps its earlier baud rate, input mode, flow and threshold.
            Case "ResponseCard", "ResponseCard " & Language.DISPLAYTEXT("FixedID").ToString, "ResponseCard " & Language.DISPLAYTEXT("ProgID").ToString
                SCOM(Index).BaudRate = 19200
                SCOM(Index).InputMode = MyComm.MyInputMode.InputMode_Text
                SCOM(Index).Flow = Handshake.RequestToSend
                SCOM(Index).Threshold = 1
            Case "H-ITT High Speed " & Language.DISPLAYTEXT("FixedID").ToString
                SCOM(Index).BaudRate = 19200
                SCOM(Index).InputMode = MyComm.MyInputMode.InputMode_Binary
                SCOM(Index).Flow = Handshake.None
                SCOM(Index).Threshold = 10
            Case "PRS", "PRS " & Language.DISPLAYTEXT("FixedID").ToString, "PRS " & Language.DISPLAYTEXT("ProgID").ToString
                SCOM(Index).BaudRate = 19200
                SCOM(Index).InputMode = MyComm.MyInputMode.InputMode_Binary
                SCOM(Index).Flow = Handshake.None
                SCOM(Index).Threshold = 7
            Case "CPS", "CPS Standard", "CPS " & Language.DISPLAYTEXT("FixedID").ToString           'Corrected spelling error in last case, which had to match flag in TPRDWOther.bas
                SCOM(Index).BaudRate = 9600
                SCOM(Index).InputMode = MyComm.MyInputMode.InputMode_Text
                SCOM(Index).Flow = Handshake.RequestToSendXOnXOff
                SCOM(Index).Threshold = 8
            Case "Reply Standard", "Reply UK/EU", "Reply EZ", "Reply DL"
                SCOM(Index).BaudRate = 9600
                SCOM(Index).InputMode = MyComm.MyInputMode.InputMode_Text
                SCOM(Index).Flow = Handshake.RequestToSend
                SCOM(Index).Threshold = 56
        End Select

    End Sub

    ''' <summary>
    ''' The central response handler for Hi-ITT. It sends all responses to the RIAPIReceive subroutine, which in turn
    ''' fires the proper event based on the type of response.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RIAPI_Response(ByVal sender As Object, ByVal e As ResponseEventArgs) Handles RIAPI.Response

        Dim iLocIndex As Integer
        ' Receivers are looked up as "USB[serial]". A response from a serial not in the list
        ' returns -1 and is ignored.
        iLocIndex = Array.IndexOf(TPRDWOther.m_sLocIndex, "USB[" & e.SerialNumber & "]")

        If iLocIndex > -1 Then
            'DEFECT 646 - SET RESPONSE TYPE
            If TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpText Then
                ' RType is set again on every response because RIAPIReceive may switch it to
                ' QuestionComment or Other on the record passed to it.
                TPRDWOther.m_tLocInfo(iLocIndex).RType = TPRDWOther.ResponseType.TextInput
                TPRDWOther.m_tGroupLocInfo.RType = TPRDWOther.ResponseType.TextInput
            Else
                TPRDWOther.m_tLocInfo(iLocIndex).RType = TPRDWOther.ResponseType.SingleDigit
                TPRDWOther.m_tGroupLocInfo.RType = TPRDWOther.ResponseType.SingleDigit
            End If
            ' Tag and Type are copied into the shared group record first, so the ID conversion in
            ' RIAPIReceive sees the type of the receiver that sent this response.
            TPRDWOther.m_tGroupLocInfo.Tag = TPRDWOther.m_tLocInfo(iLocIndex).Tag
            TPRDWOther.m_tGroupLocInfo.Type = TPRDWOther.m_tLocInfo(iLocIndex).Type

            If TPRDWOther.m_oSettings.GroupLocations = True And Not TPRDWOther.m_bSearching Then
                RIAPIReceive(TPRDWOther.m_tGroupLocInfo, e)
            Else
                RIAPIReceive(TPRDWOther.m_tLocInfo(iLocIndex), e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' This sub rocks. It basically builds the RIAPI events but uses a lot of stuff from the old responses like
    ''' the old receive function did. Also handles conversions for the students in this function.
    ''' </summary>
    ''' <param name="LocInfo"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RIAPIReceive(ByRef LocInfo As TPRDWOther.LocationInfo, ByRef e As ResponseEventArgs)

        Dim iResponse As Integer
        Dim iMatrixID As Integer
        Dim iMatrixNumb As Integer
        Dim sMatrixSerial As String

        iResponse = -1                '-1 indicates no response, and is now the value compared against (rather than previous 0), because a 0 response is a valid 5th answer
        iMatrixID = 0

        sMatrixSerial = TPRDWOther.LTrimZeros(e.DeviceId)

        'NOTE: HighSpeed has to be here, because not using Entellect Manager but still need to do the ID to Port number conversion
        If LocInfo.Type = "ResponseCard " & Language.DISPLAYTEXT("FixedID") Or LocInfo.HashList.FromList Or TPRDWOther.m_bUseEntMgr = True Then
            'CONVERT ACTIVE ID NUMBER TO MATRIX NUMBER
            'Defect 128 fix
            iMatrixID = LocInfo.HashList.GetNumber(TPRDWOther.LTrimZeros(e.DeviceId), "")
        ElseIf TPRDWOther.m_bUseEntMgr = False Then
            iMatrixID = Val(e.DeviceId)
            ' Without the manager the device ID is used as the matrix number directly, and no
            ' serial is reported.
            sMatrixSerial = "-"
        End If

        ' With Option Strict Off any nonzero ID counts as True. A response whose ID converts to 0,
        ' such as a non-numeric device ID through Val, is dropped without an event.
        If iMatrixID Then
            If LocInfo.RType = TPRDWOther.ResponseType.SingleDigit Then
                'NOTE: Email corrections have been done throughout rather than well-placed HACK (UK#3591)
                If IsNumeric(e.Response) Then
                    iResponse = Val(e.Response)                                         'Convert to number
                    ' Only iMatrixNumb is checked against the high answer number. For example,
                    ' with m_iHighAnswerNum = 5 a "0" is dropped when 1-based (10 > 5) but
                    ' accepted when zero-based (0 <= 5).
                    If iResponse = 0 And Not TPRDWOther.m_bZeroBased Then iMatrixNumb = 10 Else iMatrixNumb = iResponse 'Remap 0 response to 10, if 1-based.
                    If iMatrixNumb <= TPRDWOther.m_iHighAnswerNum Then                  'Valid response:
                        RaiseEvent NewData(LocInfo, iMatrixID, sMatrixSerial, CStr(iResponse)) 'Return original
                    End If
                Else    'Non-numeric
                    Select Case e.Response
                        Case "?"
                            'DEFECT 959
                            If TPRDWOther.m_bAllowFeedback Then
                                LocInfo.RType = TPRDWOther.ResponseType.QuestionComment
                                ' The key is location plus serial, so each keypad raises only one
                                ' feedback event while its key stays in the list. Where the serial
                                ' was set to "-" above, every keypad at that location shares one
                                ' key, so only the first "?" there is reported.
                                If m_aFeedBack.Contains(LocInfo.Location & ":" & sMatrixSerial) = False Then
                                    m_aFeedBack.Add(LocInfo.Location & ":" & sMatrixSerial)
                                    RaiseEvent NewData(LocInfo, iMatrixID, sMatrixSerial, Language.DISPLAYTEXT("Setup-QuesComment1") & " " & CStr(iMatrixID) & " " & Language.DISPLAYTEXT("Setup-QuesComment2") & " " & LocInfo.Location & " " & Language.DISPLAYTEXT("Setup-QuesComment3"))
                                End If
                            End If
                        Case "*"
                            'DEFECT 1005 - ? for comment & * for other
                            LocInfo.RType = TPRDWOther.ResponseType.Other
                            RaiseEvent NewData(LocInfo, iMatrixID, sMatrixSerial, e.Response)
                        Case Else   'Do nothing
                    End Select
                End If
            Else    'TEXT INPUT
                If e.Response = "?" Then
                    'DEFECT 959
                    If TPRDWOther.m_bAllowFeedback Then
                        LocInfo.RType = TPRDWOther.ResponseType.QuestionComment
                        If m_aFeedBack.Contains(LocInfo.Location & ":" & sMatrixSerial) = False Then
                            m_aFeedBack.Add(LocInfo.Location & ":" & sMatrixSerial)
                            RaiseEvent NewData(LocInfo, iMatrixID, sMatrixSerial, Language.DISPLAYTEXT("Setup-QuesComment1") & " " & CStr(iMatrixID) & " " & Language.DISPLAYTEXT("Setup-QuesComment2") & " " & LocInfo.Location & " " & Language.DISPLAYTEXT("Setup-QuesComment3"))
                        End If
                    End If
                Else    'TEXT INPUT
                    ' In text mode "*" is kept in the text as "." and not treated as the Other
                    ' response used in single-digit mode.
                    RaiseEvent NewData(LocInfo, iMatrixID, sMatrixSerial, e.Response.Replace("*", "."))
                End If
            End If
        End If

    End Sub

End Class
