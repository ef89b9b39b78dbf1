' Hosts the keypad-device link for the setup form and paints the form's background. Incoming text
' from each connection is kept in a buffer per connection index. It is cut into packets that end
' in "_]" and split into "_|" fields, then handled by field count and leading tag. Handling means
' replying through vPadHost.Send and raising NewData or NewCommand. StartListening must run before
' data arrives, because it sizes m_svPadBuffer to the allocated connection count, and the send
' helpers loop over connection indexes 1 to that same count. The paint handler builds its shapes
' with GetRoundedRect and GetCapsule from the form's size, which is why Resize repaints; the
' remaining handlers switch list views, swap device ID labels and end a running test before
' ChangeStep.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports LicenseManager
Imports PRSDOTNET.PRSAPI

Partial Friend Class frmSetup
    Inherits System.Windows.Forms.Form

#Region "vPad Host"

    ''' <summary>
    ''' Called once per received chunk for one connection. LocInfo is ByRef, so the per-packet RType
    ''' changes are what the NewData handlers see, and the caller gets the entry value back once
    ''' packets have been processed.
    ''' </summary>
    Public Sub vPadReceive(ByRef LocInfo As TPRDWOther.LocationInfo, ByVal Data As TPRDWOther.vPadData)
        ' Locking on vPadHost keeps two calls of this method from interleaving, so the
        ' per-connection buffer and m_ovPads are updated one chunk at a time.
        SyncLock vPadHost
            ' Chunks for a connection that vPadHost.Item reports as false are ignored, and that
            ' connection's buffered remainder is left untouched.
            If (vPadHost.Item(Data.Index)) Then
                Dim lAnswer As Integer
                Dim i As Integer
                Dim j As Integer
                Dim lItemNumber As Integer
                Dim sPadID As String
                Dim HighAlert As Boolean = False
                ' Saved so that every packet starts from the caller's response type, even after
                ' vp2QUES or vp2FLAG changed it.
                Dim eRType As TPRDWOther.ResponseType = LocInfo.RType
                Dim data_parse As String = ""
                Dim padindex As Integer = Data.Index

                ' Any unterminated remainder from the previous chunk on this connection is put in
                ' front, so a packet split across reads is joined again; a buffered "vp2CM" plus
                ' "D_|X_]" gives one complete vp2CMD packet.
                If m_svPadBuffer(padindex) <> "" Then
                    data_parse = m_svPadBuffer(padindex)
                    m_svPadBuffer(padindex) = ""
                End If
                Try
                    data_parse = data_parse & Data.Data
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                End Try

                ' Empty or one-character input is not parsed; it is stored whole and waits for
                ' more data.
                If Len(data_parse) > 1 Then
                    Dim paketanzahl() As String
                    ' Splitting on the terminator always leaves one element after the last "_]":
                    ' it is empty when the input ends with "_]", otherwise it is the partial
                    ' packet. That element is buffered and the loop stops before it;
                    ' "vp2CMD_|X_]vp2CM" gives {"vp2CMD_|X", "vp2CM"}, buffers "vp2CM" and handles
                    ' only the command.
                    paketanzahl = Split(data_parse, "_]")
                    If data_parse.Substring(data_parse.Length - 2) <> "_]" Then
                        m_svPadBuffer(padindex) = paketanzahl(UBound(paketanzahl))
                        paketanzahl(UBound(paketanzahl)) = ""
                    End If

                    For i = 0 To UBound(paketanzahl) - 1
                        ' Reset for each packet, so an alert or response type from an earlier
                        ' packet in the same chunk does not carry over.
                        HighAlert = False
                        LocInfo.RType = eRType
                        Dim paket() As String
                        ' Field 0 is the tag and field 1 is normally the pad ID.
                        paket = Split(paketanzahl(i), "_|")

                        ' A packet without a second field gets the ID "-" instead of stopping the
                        ' loop.
                        Try
                            sPadID = paket(1)
                            sPadID = StripLeadingZero(sPadID)
                        Catch ex As Exception
                            Debug.WriteLine(ex.Message)
                            sPadID = "-"
                        End Try

                        ' UBound is the field count minus one. Case 3 is four fields (tag, ID,
                        ' number, payload), Case 1,2 is two or three, Case 4 is five and Case 5 is
                        ' six; other shapes and unknown tags are dropped with no reply.
                        Select Case UBound(paket)
                            Case 3
                                Select Case (Trim(paket(0)))
                                    Case "vp2DATA"
                                        ' While polling is closed, answers get no reply and are
                                        ' not reported.
                                        If Not TPRDWOther.m_bPollingOpen Then
                                            Continue For
                                        End If
                                        If TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpSingle Or TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpMulti Then
                                            ' Every digit of the payload is tested and the first
                                            ' out-of-range digit sets HighAlert; non-digits are
                                            ' skipped. Without a zero base a "0" key means 10.
                                            ' Example: high answer 4, one-based: "3" passes, while
                                            ' "5" or "0" (10) fails and the reply says "(1 - 4
                                            ' only)"; zero-based with 4: 0 to 3 pass, "4" fails,
                                            ' "(0 - 3 only)".
                                            If TPRDWOther.m_iHighAnswerNum < 10 Then        'answers are numeric, but not multiple response
                                                For j = 1 To Len(paket(3))
                                                    If IsNumeric(Mid(paket(3), j, 1)) Then
                                                        lAnswer = Val(Mid(paket(3), j, 1))
                                                        If lAnswer = 0 And TPRDWOther.m_bZeroBased = False Then
                                                            lAnswer = 10
                                                        End If
                                                        If (lAnswer > TPRDWOther.m_iHighAnswerNum And TPRDWOther.m_bZeroBased = False) _
                                                          Or (lAnswer > (TPRDWOther.m_iHighAnswerNum - 1) And TPRDWOther.m_bZeroBased = True) Then
                                                            'exceeding multiple choice max
                                                            HighAlert = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next j
                                            End If
                                            ' The answer is reported even when it is out of range,
                                            ' with the payload reversed in this branch; the device
                                            ' then gets either the invalid-response message or
                                            ' vp2OK.
                                            RaiseEvent NewData(LocInfo, Val(paket(2)), sPadID, StrReverse(paket(3)))
                                            If HighAlert Then
                                                If TPRDWOther.m_bZeroBased Then
                                                    vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2MSG_|Invalid Response" + vbCrLf + "(0 - " & (TPRDWOther.m_iHighAnswerNum - 1) & " only)_]"))
                                                Else
                                                    vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2MSG_|Invalid Response" + vbCrLf + "(1 - " & (TPRDWOther.m_iHighAnswerNum) & " only)_]"))
                                                End If
                                            Else
                                                vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2OK_]"))
                                            End If
                                        Else
                                            ' In other poll modes no range check is made; the
                                            ' payload is acknowledged first and reported as
                                            ' received.
                                            vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2OK_]"))
                                            RaiseEvent NewData(LocInfo, Val(paket(2)), sPadID, paket(3))
                                        End If
                                    Case "vp2TEXT"
                                        If Not TPRDWOther.m_bPollingOpen Then
                                            Continue For
                                        End If
                                        vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2OK_]"))
                                        RaiseEvent NewData(LocInfo, Val(paket(2)), sPadID, paket(3))
                                    Case "vp2QUES"
                                        ' Questions and comments are taken only while feedback is
                                        ' allowed; otherwise they get no reply.
                                        If Not TPRDWOther.m_bAllowFeedback Then
                                            Continue For
                                        End If
                                        vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2OK_]"))
                                        ' This type applies to this packet only; it is put back
                                        ' before the next packet and when the receive ends.
                                        LocInfo.RType = TPRDWOther.ResponseType.QuestionComment
                                        If paket(3).Length = 0 Then
                                            paket(3) = "?"  'no text is not ok
                                        End If
                                        RaiseEvent NewData(LocInfo, Val(paket(2)), sPadID, paket(3))
                                    ' Flags are acknowledged and reported whatever the polling or
                                    ' feedback state, tagged as Other.
                                    Case "vp2FLAG"
                                        vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2OK_]"))
                                        LocInfo.RType = TPRDWOther.ResponseType.Other
                                        RaiseEvent NewData(LocInfo, Val(paket(2)), sPadID, paket(3))
                                End Select
                            Case 1, 2
                                Select Case (Trim(paket(0)))
                                    ' Passes on the raw second field, not the stripped sPadID.
                                    Case "vp2CMD"
                                        vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2OK_]"))
                                        RaiseEvent NewCommand(paket(1))
                                    ' ID requests and checks answer with the item number for the
                                    ' uppercased ID with its leading zero stripped. HighAlert is
                                    ' reused here as the flag that decides whether that item
                                    ' number is sent.
                                    Case "vp2RQID", "vp2RQIDNA", "vp2CKID", "vp2CKIDNA"
                                        HighAlert = True
                                        Try
                                            paket(1) = paket(1).ToUpper
                                            paket(1) = StripLeadingZero(paket(1))
                                        Catch ex As Exception
                                        End Try
                                        ' The NA variants first get a vp2NA reply; the item number
                                        ' follows only when the license's Special list contains
                                        ' "V".
                                        If Trim(paket(0)) = "vp2RQIDNA" Or Trim(paket(0)) = "vp2CKIDNA" Then
                                            If Array.IndexOf(TPRDWOther.m_oLicenseObj.Special, "V") <> -1 Then
                                                vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2NA_|True_]"))
                                            Else
                                                vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2NA_|False_]"))
                                                HighAlert = False
                                            End If
                                        End If
                                        If HighAlert Then
                                            ' While searching, item number 0 is sent instead of a
                                            ' HashList lookup; the same reply text is also handed
                                            ' to SetPingText for this connection.
                                            If Not TPRDWOther.m_bSearching Then
                                                lItemNumber = LocInfo.HashList.GetNumber(paket(1), "")
                                            Else
                                                lItemNumber = 0
                                            End If
                                            vPadHost.SetPingText(padindex, "vp2ARQPI_|" & lItemNumber & "_]")
                                            vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2ARQPI_|" & lItemNumber & "_]"))
                                        End If
                                End Select
                            Case 4
                                Dim e As Exception
                                Select Case (Trim(paket(0)))
                                    ' Pad identification: field 4 is the ID, normalized as for ID
                                    ' requests. Nothing is done while searching.
                                    Case "vp2PI"
                                        Try
                                            paket(4) = paket(4).ToUpper
                                            paket(4) = StripLeadingZero(paket(4))
                                        Catch e
                                        End Try
                                        If Not TPRDWOther.m_bSearching Then
                                            ' With FromList or m_bUseEntMgr set, the ID must
                                            ' already be in HashList, else vp2VERFAIL; otherwise
                                            ' any ID is taken. In both paths an ID already in
                                            ' m_ovPads gets vp2VERUSE, so one ID is held by one
                                            ' connection.
                                            If LocInfo.HashList.FromList Or TPRDWOther.m_bUseEntMgr Then
                                                If LocInfo.HashList.Contains(paket(4)) Then
                                                    If TPRDWOther.m_ovPads.Contains(paket(4)) Then
                                                        'duplicate ID
                                                        vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2VERUSE_]"))
                                                    Else
                                                        'already in list, add to online pad collection
                                                        TPRDWOther.m_ovPads.Add(paket(4), Data.Index)
                                                        ' Accepted IDs are stored with their connection
                                                        ' index, and the participant info is fields 3, 2 and
                                                        ' the ID joined by tabs; no reply is sent on this
                                                        ' path.
                                                        LocInfo.HashList.AddParticipantInfo(paket(4), paket(3) & vbTab & paket(2) & vbTab & paket(4))
                                                    End If
                                                Else
                                                    'not contained
                                                    vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2VERFAIL_]"))
                                                End If
                                            Else
                                                'auto add it to list if ok
                                                If TPRDWOther.m_ovPads.Contains(paket(4)) Then
                                                    'duplicate ID
                                                    vPadHost.Send(padindex, System.Text.Encoding.UTF8.GetBytes("vp2VERUSE_]"))
                                                Else
                                                    'add to online pad collection
                                                    TPRDWOther.m_ovPads.Add(paket(4), Data.Index)
                                                    LocInfo.HashList.AddParticipantInfo(paket(4), paket(3) & vbTab & paket(2) & vbTab & paket(4))
                                                End If
                                            End If
                                        End If
                                End Select
                            Case 5
                                Select Case (Trim(paket(0)))
                                    ' vp2GETQ is matched but has no action.
                                    Case "vp2GETQ"
                                End Select
                        End Select
                    Next i
                    LocInfo.RType = eRType
                Else
                    m_svPadBuffer(padindex) = data_parse
                End If

            End If
        End SyncLock
    End Sub
    '------------------------------------------------------------------------------------
    '   TP KEYPAD VPADHOST
    '------------------------------------------------------------------------------------

    Private Function FindElement(ByVal AList As ArrayList, ByVal Value As Integer) As Integer
        Dim Index As Integer

        ' BinarySearch needs AList sorted ascending with Integer elements. Its negative complement
        ' for a missing value is flattened to -1, so callers get only a found index or -1.
        Index = AList.BinarySearch(Value)
        If Index < 0 Then
            Return -1
        Else
            Return Index
        End If
    End Function

    ''' <summary>
    ''' An empty DeviceID broadcasts to every active connection from 1 to the allocated count.
    ''' Otherwise only the connection registered for that ID in m_ovPads is sent to; unknown IDs and
    ''' send errors are ignored. Text is framed as "vp2MSG_|text_]".
    ''' </summary>
    Public Sub SendMessage(ByVal Message As String, ByVal DeviceID As String)
        Dim i As Integer

        If DeviceID = "" Then
            For i = 1 To TPRDWOther.m_iConnectionsAllocated
                If vPadHost.Item(i) Then
                    vPadHost.Send(i, System.Text.Encoding.UTF8.GetBytes("vp2MSG_|" & Message & "_]"))
                End If
            Next i
        Else
            If TPRDWOther.m_ovPads.Contains(DeviceID) Then
                Try
                    If vPadHost.Item(TPRDWOther.m_ovPads.Item(DeviceID).Socket) Then
                        vPadHost.Send(TPRDWOther.m_ovPads.Item(DeviceID).Socket, System.Text.Encoding.UTF8.GetBytes("vp2MSG_|" & Message & "_]"))
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stops listening and the update timer; the connection buffers keep their contents.
    ''' </summary>
    Public Sub StopListening()
        vPadHost.Listening = False
        tmrUpdate.Stop()
    End Sub

    Public Sub StartListening()
        Try
            ' ReDim without Preserve drops all partial packets and sizes the array 0 to the
            ' allocated count, so connection indexes 1 to that count are valid in vPadReceive.
            ReDim m_svPadBuffer(TPRDWOther.m_iConnectionsAllocated)
            ' Listening is switched off before LocalPort is set and then on again, so a running
            ' host restarts on the configured port.
            If vPadHost.Listening Then vPadHost.Listening = False
            vPadHost.LocalPort = TPRDWOther.m_oSettings.LocalvPadPort
            vPadHost.Listening = True
            m_aDataIn.Clear()
            tmrUpdate.Start()
        Catch e As Exception
            ' Any failure in the sequence shows the localized error, and the update timer is then
            ' not started.
            MessageBox.Show(Language.DISPLAYTEXT("Setup-ErrVPServerConnect"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The mode goes out as the enum's numeric value. Only multi-response mode adds a third field
    ''' with the responses allowed per device, e.g. "vp2SETMODE_|&lt;mode&gt;_|3_]".
    ''' </summary>
    Public Sub SendPollMode()
        Dim lItem As Integer

        For lItem = 1 To TPRDWOther.m_iConnectionsAllocated
            If vPadHost.Item(lItem) Then
                If (TPRDWOther.m_eMode <> TPRDWOther.vpPollMode.vpMulti) Then
                    vPadHost.Send(lItem, System.Text.Encoding.UTF8.GetBytes("vp2SETMODE_|" & TPRDWOther.m_eMode & "_]"))
                Else
                    vPadHost.Send(lItem, System.Text.Encoding.UTF8.GetBytes("vp2SETMODE_|" & TPRDWOther.m_eMode & "_|" & TPRDWOther.m_lRespAllowedPerDevice.ToString & "_]"))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Broadcasts "vp2SPECIAL_|command_]" to active connections only.
    ''' </summary>
    Public Sub SendSpecial(ByVal NewCommand As String)
        Dim i As Integer

        For i = 1 To TPRDWOther.m_iConnectionsAllocated
            If vPadHost.Item(i) Then
                vPadHost.Send(i, System.Text.Encoding.UTF8.GetBytes("vp2SPECIAL_|" & NewCommand & "_]"))
            End If
        Next i

    End Sub
#End Region

    ''' <summary>
    ''' Paints decoration sized from Width and Height: a gradient ellipse hanging off the right
    ''' edge, a small one at the lower left, a white panel with a black edge and a blue bar near the
    ''' bottom. Each bordered shape is filled black, then filled again one pixel smaller or shifted.
    ''' Any drawing exception is swallowed.
    ''' </summary>
    Private Sub frmSetup_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim va As Color() = New Color(0) {}
        Try
            'draw ellipses
            Dim path2 As New Drawing2D.GraphicsPath()
            ' For a 600x400 form this ellipse starts at x 400, y 100 and is 400 wide by 600 tall,
            ' so its right part and bottom lie outside the form.
            path2.AddEllipse(Width - CInt(Height / 2), CInt(Height / 4), Height, CInt(Height * 3 / 2))

            'center orange, surround light yellow
            Dim ellipse2 As New Drawing2D.PathGradientBrush(path2)
            ' The gradient runs from CenterColor in the middle to the single surround color at the
            ' edge; the one-element va array serves both ellipses.
            va(0) = Color.FromArgb(251, 230, 148)   'lt yellow
            ellipse2.SurroundColors = va
            ellipse2.CenterColor = Color.FromArgb(239, 150, 21) ' orange
            e.Graphics.FillPath(ellipse2, path2)
            'LOWER LEFT
            ellipse2.Dispose()
            path2.Dispose()
            path2 = New Drawing2D.GraphicsPath()
            ' An ellipse Height/4 across, centred on the left edge; with Height 400 it spans x -50
            ' to 50 and y 300 to 400.
            path2.AddEllipse(0 - CInt(Height / 8), Height - CInt(Height / 4), CInt(Height / 4), CInt(Height / 4))

            'center orange, surround light yellow
            ellipse2 = New Drawing2D.PathGradientBrush(path2)
            va(0) = Color.FromArgb(251, 230, 148)   'lt yellow
            ellipse2.SurroundColors = va
            ellipse2.CenterColor = Color.FromArgb(239, 150, 21) ' orange
            e.Graphics.FillPath(ellipse2, path2)
            Dim br As Brush
            ' The offset puts the panel's top edge above the form and its left edge beyond it. The
            ' black fill is one pixel larger than the white fill, which leaves a black line along
            ' the right and bottom edges.
            Dim y As RectangleF = New RectangleF(-18, -77, Width, Height)
            br = Brushes.Black
            Using rgn As Region = GetRoundedRect(y, 12)
                e.Graphics.FillRegion(br, rgn)
            End Using
            y = New RectangleF(-18, -77, Width - 1, Height - 1)
            br = Brushes.White
            Using rgn As Region = GetRoundedRect(y, 12)
                e.Graphics.FillRegion(br, rgn)
            End Using
            'ADD Blue box
            y = New RectangleF(Width - (Width - 12), Height - 66, Width, (Height / 4))
            br = Brushes.Black
            Using rgn As Region = GetRoundedRect(y, 7)
                e.Graphics.FillRegion(br, rgn)
            End Using
            'Fill it with blue
            y = New RectangleF(Width - (Width - 12) + 1, Height - 66 + 1, Width, (Height / 4))
            ' The only brush made here; br.Dispose at the end releases this one, while the
            ' Brushes.Black and Brushes.White used before are shared system brushes.
            br = New SolidBrush(Color.FromArgb(51, 153, 255))
            Using rgn As Region = GetRoundedRect(y, 7)
                e.Graphics.FillRegion(br, rgn)
            End Using
            path2.Dispose()
            ellipse2.Dispose()
            br.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Outlines a rounded rectangle in black with four 90-degree arcs of the given diameter at the
    ''' corners, drawn from top-left clockwise. They are joined by straight sides inset by half the
    ''' diameter.
    ''' </summary>
    Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)
        'Drawing The Arc In Top Left
        Dim objRect As New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        Dim objArcRect = New RectangleF(objRect.Location, New SizeF(m_diameter, m_diameter))
        objGraphics.DrawArc(Pens.Black, objArcRect, 180, 90)

        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis)

        'Drawing The Arc In Top Right
        objArcRect.X = objRect.Right - m_diameter
        objGraphics.DrawArc(Pens.Black, objArcRect, 270, 90)

        objGraphics.DrawLine(Pens.Black, m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2))

        'Drawing The Arc In Bottom Right
        objArcRect.Y = objRect.Bottom - m_diameter
        objGraphics.DrawArc(Pens.Black, objArcRect, 0, 90)

        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight)

        'Drawing The Arc In Bottom Left
        objArcRect.X = objRect.Left
        objGraphics.DrawArc(Pens.Black, objArcRect, 90, 90)

        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + CInt(m_diameter / 2), m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2))

    End Sub

    ''' <summary>
    ''' For a 100x50 rectangle with radius 12, a 24x24 square is moved through the four corners and
    ''' GraphicsPath joins the consecutive arcs with straight lines. Radius 25 or more on that
    ''' rectangle (half the shorter side) returns a capsule instead.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region

        ' if corner radius is less than or equal to zero, 
        ' return the original rectangle 
        If Radius <= 0.0F Then
            Return New Region(BaseRect)
        End If

        ' if the corner radius is greater than or equal to 
        ' half the width, or height (whichever is shorter) 
        ' then return a capsule instead of a lozenge
        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then
            Return GetCapsule(BaseRect)
        End If

        ' create the arc for the rectangle sides and declare 
        ' a graphics path object for the drawing 
        Dim Diameter As Single = Radius * 2.0F
        ' SideRect is moved from corner to corner in the order top-left, top-right, bottom-right,
        ' bottom-left, so the path runs clockwise.
        Dim SideRect As RectangleF = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
        Dim path As GraphicsPath = New GraphicsPath

        With path
            ' top left arc 
            .AddArc(SideRect, 180, 90)

            ' top right arc 
            SideRect.X = BaseRect.Right - Diameter
            .AddArc(SideRect, 270, 90)

            ' bottom right arc 
            SideRect.Y = BaseRect.Bottom - Diameter
            .AddArc(SideRect, 0, 90)

            ' bottom left arc
            SideRect.X = BaseRect.Left
            .AddArc(SideRect, 90, 90)

            .CloseFigure()
        End With

        'return the path 
        Dim rgn As New Region(path)
        ' The path can be disposed once the Region is built; the caller owns the Region, which
        ' Paint releases through Using.
        path.Dispose()
        Return rgn
    End Function

    ''' <summary>
    ''' Puts semicircles on the shorter sides. For 100x20 a 20x20 square at each end gives a left
    ''' arc from 90 degrees sweeping 180 and a right arc from 270 sweeping 180. Equal sides give a
    ''' circle; any exception falls back to an ellipse, and Finally still closes the figure.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region

        Dim Diameter As Single
        Dim SideRect As RectangleF
        Dim path As GraphicsPath = New GraphicsPath

        With path
            Try
                If BaseRect.Width > BaseRect.Height Then
                    ' return horizontal capsule
                    Diameter = BaseRect.Height
                    SideRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    .AddArc(SideRect, 90, 180)
                    SideRect.X = BaseRect.Right - Diameter
                    .AddArc(SideRect, 270, 180)
                ElseIf BaseRect.Width < BaseRect.Height Then
                    ' return vertical capsule
                    Diameter = BaseRect.Width
                    SideRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    .AddArc(SideRect, 180, 180)
                    SideRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(SideRect, 0, 180)
                Else
                    ' return circle
                    .AddEllipse(BaseRect)
                End If
            Catch
                .AddEllipse(BaseRect)
            Finally
                .CloseFigure()
            End Try
        End With

        Dim rgn As New Region(path)
        path.Dispose()
        Return rgn

    End Function

    Private Sub frmSetup_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The paint geometry depends on the form size, so the whole form is invalidated.
        Me.Invalidate()
    End Sub

    Private Sub frmSetup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    End Sub


    Private Sub optLarge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLarge.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked, so only the newly checked one
        ' acts; the choice is saved in settings.
        If (optLarge.Checked = True) Then
            BrandView.View = View.LargeIcon
            TPRDWOther.m_oSettings.UseLargeIcons = True
        End If
    End Sub

    Private Sub optSmall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSmall.CheckedChanged
        If (optSmall.Checked = True) Then
            BrandView.View = View.Details
            TPRDWOther.m_oSettings.UseLargeIcons = False
        End If
    End Sub

    ''' <summary>
    ''' A right click selects the item under the pointer. mnuID is attached only when the item text
    ''' names ResponseCard, PRS or CPS, and its second entry is labelled ProgID or "Standard" to
    ''' match. The checked entry follows whether the text contains the FixedID label; other items
    ''' and empty space clear the menu.
    ''' </summary>
    Private Sub UseView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UseView.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If UseView.GetItemAt(e.X, e.Y) IsNot Nothing Then
                UseView.GetItemAt(e.X, e.Y).Selected = True

                Dim r As Boolean

                'If we right click on a device, we do this part
                Dim devtype As String = UseView.SelectedItems(0).Text
                r = False
                If devtype.IndexOf("ResponseCard") > -1 Or devtype.IndexOf("PRS") > -1 Then
                    r = True
                    mnuProgrammable.Text = Language.DISPLAYTEXT("ProgID")
                End If
                If devtype.IndexOf("CPS") > -1 And Not r Then
                    r = True
                    mnuProgrammable.Text = "Standard"
                End If

                If r Then
                    If devtype.IndexOf(Language.DISPLAYTEXT("FixedID")) > -1 Then
                        mnuFixed.Checked = True
                        mnuProgrammable.Checked = False
                    Else
                        mnuFixed.Checked = False
                        mnuProgrammable.Checked = True
                    End If
                    UseView.ContextMenu = mnuID
                Else
                    UseView.ContextMenu = Nothing
                End If
            Else
                UseView.ContextMenu = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Both menu entries come here, and the sender's text tells which one was chosen. The other
    ''' label in the item text is replaced by the chosen one; "CPS Standard" with Fixed chosen
    ''' becomes "CPS " plus the FixedID label. The new text is then copied to m_tLocInfo at the
    ''' index in the item's Tag.
    ''' </summary>
    Private Sub mnuFixed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFixed.Click, mnuProgrammable.Click
        Dim ending As String
        Dim replacer As String
        Dim devtype As String

        devtype = UseView.SelectedItems(0).Text
        If sender.text = Language.DISPLAYTEXT("FixedID") Then
            If devtype.IndexOf("CPS") > -1 Then
                ending = "Standard"
            Else
                ending = Language.DISPLAYTEXT("ProgID")
            End If
            replacer = Language.DISPLAYTEXT("FixedID")
        Else
            If devtype.IndexOf("CPS") > -1 Then
                replacer = "Standard"
            Else
                replacer = Language.DISPLAYTEXT("ProgID")
            End If
            ending = Language.DISPLAYTEXT("FixedID")
        End If
        UseView.SelectedItems(0).Text = devtype.Replace(ending, replacer)
        TPRDWOther.m_tLocInfo(Val(UseView.SelectedItems(0).Tag)).Type = UseView.SelectedItems(0).Text
        ' Detached so that the next right click builds the menu again for the item under the
        ' pointer.
        UseView.ContextMenu = Nothing

    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Clicks are ignored while m_bOnHold is set.
        If m_bOnHold Then
            Exit Sub
        End If

        ' A test counts as running whenever btnTest does not show the start label. It is ended
        ' before ChangeStep is called with False: the magnifier is closed, the mode is set to
        ' silent, polling ends, the timer stops and the button is reset.
        If Not (btnTest.Text = Language.DISPLAYTEXT("Setup-StartTest")) Then
            'if we are testing, then let's stop.
            If Not (m_frmMag Is Nothing) Then
                m_frmMag.Close()
                m_frmMag = Nothing
            End If
            TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpSilent
            EndPolling()
            tmrNewPollItem.Stop()
            btnTest.Text = Language.DISPLAYTEXT("Setup-StartTest")
        End If

        ChangeStep(False)
    End Sub

End Class
