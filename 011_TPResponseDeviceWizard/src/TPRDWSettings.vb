' Keeps the response-device wizard's settings in memory and reads and writes them as an XML file
' named responsedevices.xml. The constructor creates the per-user folder, seeds the shared
' location array with one placeholder entry and the group entry, gets the license capacity, then
' calls GetSettings. GetSettings overwrites the field defaults and rebuilds m_tLocInfo from the
' file, trimming device ranges to the licensed capacity. UpdateSettings writes the same elements
' back to the per-user file, in the order GetSettings expects, keeping only locations marked in
' use.
Imports System.Xml

Friend Class TPRDWSettings
    ''' <summary>
    ''' Holds the text of either an "extraids" or an "extracids" element on load, and is always
    ''' saved under "extracids".
    ''' </summary>
    Private m_sExtraIDs As String = ""
    ''' <summary>
    ''' Default CID, used until a "cid" element is loaded; location entries with an empty id
    ''' attribute fall back to it.
    ''' </summary>
    Private m_sCID As String = "5y8XJ"
    Private m_bCheckvPad As Boolean = True
    Private m_bCheckRC As Boolean = True
    Private m_bCheckPRS As Boolean = False
    Private m_bCheckHITT As Boolean = False
    Private m_bCheckCPS As Boolean = False
    Private m_bCheckReply As Boolean = False
    Private m_bCheckEZ As Boolean = False
    Private m_bCheckDL As Boolean = False
    ''' <summary>
    ''' Default port, also restored whenever a loaded "localport" value falls outside 1 to 65535.
    ''' </summary>
    Private m_iLocalPort As Integer = 1001
    Private m_bLargeIcons As Boolean = True
    Private m_bCheckSerial As Boolean = False
    Private _GroupLocations As Boolean = True
    ''' <summary>
    ''' Per-user settings folder under roaming application data; GetSettings tries it first, and
    ''' UpdateSettings only ever writes here.
    ''' </summary>
    Private USERAPPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' Machine-wide settings folder, read only when the per-user file does not exist.
    ''' </summary>
    Private ALLUSERAPPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"

    Public Property GroupLocations() As Boolean
        Get
            GroupLocations = _GroupLocations
        End Get
        Set(ByVal Value As Boolean)
            _GroupLocations = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the per-user folder, not the machine-wide one.
    ''' </summary>
    Public ReadOnly Property CommonTPAppDataPath() As String
        Get
            CommonTPAppDataPath = USERAPPDATA
        End Get
    End Property

    Public Property LocalvPadPort() As Integer
        Get
            LocalvPadPort = m_iLocalPort
        End Get
        Set(ByVal Value As Integer)
            m_iLocalPort = Value
        End Set
    End Property

    Public Property CID() As String
        Get
            CID = m_sCID
        End Get
        Set(ByVal Value As String)
            m_sCID = Value
        End Set
    End Property

    Public Property ExtraCIDs() As String
        Get
            ExtraCIDs = m_sExtraIDs
        End Get
        Set(ByVal Value As String)
            m_sExtraIDs = Value
        End Set
    End Property

    Public Property CheckvPad() As Boolean
        Get
            CheckvPad = m_bCheckvPad
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckvPad = Value
        End Set
    End Property

    Public Property CheckRC() As Boolean
        Get
            CheckRC = m_bCheckRC
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckRC = Value
        End Set
    End Property

    Public Property CheckPRS() As Boolean
        Get
            CheckPRS = m_bCheckPRS
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckPRS = Value
        End Set
    End Property

    Public Property CheckHITT() As Boolean
        Get
            CheckHITT = m_bCheckHITT
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckHITT = Value
        End Set
    End Property

    Public Property CheckCPS() As Boolean
        Get
            CheckCPS = m_bCheckCPS
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckCPS = Value
        End Set
    End Property

    Public Property CheckReply() As Boolean
        Get
            CheckReply = m_bCheckReply
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckReply = Value
        End Set
    End Property

    Public Property CheckEZ() As Boolean
        Get
            CheckEZ = m_bCheckEZ
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckEZ = Value
        End Set
    End Property

    Public Property CheckDL() As Boolean
        Get
            CheckDL = m_bCheckDL
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckDL = Value
        End Set
    End Property

    Public Property UseLargeIcons() As Boolean
        Get
            UseLargeIcons = m_bLargeIcons
        End Get
        Set(ByVal Value As Boolean)
            m_bLargeIcons = Value
        End Set
    End Property

    Public Property CheckSerial() As Boolean
        Get
            CheckSerial = m_bCheckSerial
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckSerial = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads settings from the first responsedevices.xml found; if neither folder has one, every
    ''' field keeps its default and m_tLocInfo keeps whatever it already holds.
    ''' </summary>
    Public Sub GetSettings()
        Dim xConfigDoc As New XmlDocument
        Dim xChildEle, xGrandEle As XmlElement
        Dim xAttr As XmlAttribute
        Dim sSettingsLoc As String = ""
        Dim iRemaining As Integer
        ' Device restriction code from the license object; it decides below how each location's
        ' "use" attribute is applied.
        Dim sLicense As String = TPRDWOther.m_oLicenseObj.DeviceRestriction

        If System.IO.File.Exists(USERAPPDATA & "\responsedevices.xml") = True Then
            sSettingsLoc = USERAPPDATA & "\responsedevices.xml"
        ElseIf System.IO.File.Exists(ALLUSERAPPDATA & "\responsedevices.xml") = True Then
            sSettingsLoc = ALLUSERAPPDATA & "\responsedevices.xml"
        End If

        If sSettingsLoc <> "" Then
            ' Device budget for all loaded locations; each location takes its EndNum - StartNum +
            ' 1 devices from it, in file order.
            iRemaining = TPRDWOther.m_iCurCap

            ' Any failure in here, such as a flag element whose text CBool cannot convert, shows
            ' the exception text and stops loading, so elements before the failure stay applied
            ' and later ones keep their old values.
            Try
                xConfigDoc.Load(sSettingsLoc)

                For Each xChildEle In xConfigDoc.DocumentElement.ChildNodes
                    Select Case xChildEle.Name
                        Case "vpad"
                            m_bCheckvPad = CBool(xChildEle.InnerText)
                        Case "responsecard"
                            m_bCheckRC = CBool(xChildEle.InnerText)
                        Case "prs"
                            m_bCheckPRS = CBool(xChildEle.InnerText)
                        Case "hitt"
                            m_bCheckHITT = CBool(xChildEle.InnerText)
                        Case "cps"
                            m_bCheckCPS = CBool(xChildEle.InnerText)
                        Case "reply"
                            m_bCheckReply = CBool(xChildEle.InnerText)
                        Case "ez"
                            m_bCheckEZ = CBool(xChildEle.InnerText)
                        Case "dl"
                            m_bCheckDL = CBool(xChildEle.InnerText)
                        Case "largeicons"
                            m_bLargeIcons = CBool(xChildEle.InnerText)
                        Case "checkserial"
                            m_bCheckSerial = CBool(xChildEle.InnerText)
                        Case "localport"
                            ' Val reads the leading number and ignores the rest, so "2000x" gives
                            ' 2000 and "abc" gives 0, which the range check then turns back into
                            ' 1001.
                            m_iLocalPort = CInt(Val(xChildEle.InnerText))
                            If m_iLocalPort < 1 Or m_iLocalPort > 65535 Then
                                m_iLocalPort = 1001
                            End If
                        Case "cid"
                            m_sCID = xChildEle.InnerText
                        Case "extraids", "extracids"
                            m_sExtraIDs = xChildEle.InnerText
                        Case "grouplocations"
                            ' The text is converted implicitly from String to Boolean, so it needs
                            ' to read as True or False like the other flags.
                            _GroupLocations = xChildEle.InnerText

                        Case "locations"
                            ' Restarting the count means a "locations" element replaces all
                            ' earlier entries instead of adding to them.
                            m_iLocationCnt = 0

                            For Each xGrandEle In xChildEle.ChildNodes
                                ' Grows the shared array by one slot per child node and keeps
                                ' entries already filled in.
                                ReDim Preserve m_tLocInfo(m_iLocationCnt)

                                If xGrandEle.HasAttributes Then
                                    For Each xAttr In xGrandEle.Attributes
                                        Select Case xAttr.Name
                                            Case "type"
                                                m_tLocInfo(m_iLocationCnt).Type = xAttr.Value
                                            Case "start"
                                                m_tLocInfo(m_iLocationCnt).StartNum = CLng(Val(xAttr.Value))
                                            Case "end"
                                                m_tLocInfo(m_iLocationCnt).EndNum = CLng(Val(xAttr.Value))
                                            Case "use"
                                                ' The code matters only for "B": there, types other
                                                ' than "Turning vPad" or ones containing
                                                ' "ResponseCard" are forced out of use. The check
                                                ' reads Type, so it sees the value only if the
                                                ' "type" attribute comes before "use", which is the
                                                ' order UpdateSettings writes them in.
                                                Select Case sLicense
                                                    Case "A"
                                                        m_tLocInfo(m_iLocationCnt).InUse = CBool(xAttr.Value)
                                                    Case "B"
                                                        If m_tLocInfo(m_iLocationCnt).Type <> "Turning vPad" AndAlso m_tLocInfo(m_iLocationCnt).Type.IndexOf("ResponseCard") = -1 Then
                                                            m_tLocInfo(m_iLocationCnt).InUse = False
                                                        Else
                                                            m_tLocInfo(m_iLocationCnt).InUse = CBool(xAttr.Value)
                                                        End If
                                                    Case Else
                                                        m_tLocInfo(m_iLocationCnt).InUse = CBool(xAttr.Value)
                                                End Select
                                            Case "id"
                                                ' An empty id inherits m_sCID as loaded so far;
                                                ' UpdateSettings writes "cid" before "locations", so
                                                ' a saved file gives the loaded CID here.
                                                If xAttr.Value = "" Then
                                                    m_tLocInfo(m_iLocationCnt).ID = m_sCID
                                                Else
                                                    m_tLocInfo(m_iLocationCnt).ID = xAttr.Value
                                                End If
                                            Case "description"
                                                m_tLocInfo(m_iLocationCnt).Description = xAttr.Value
                                            Case "channel"
                                                m_tLocInfo(m_iLocationCnt).Channel = CInt(Val(xAttr.Value))
                                        End Select
                                    Next
                                End If

                                m_tLocInfo(m_iLocationCnt).Location = xGrandEle.InnerText

                                ' Trims ranges to the budget. With 100 remaining, 1–60 takes 60
                                ' and leaves 40; 61–120 needs 60, so EndNum becomes 61 + 40 - 1 =
                                ' 100 and the budget drops to 0; any later location is set to 0–0.
                                If (m_tLocInfo(m_iLocationCnt).EndNum - m_tLocInfo(m_iLocationCnt).StartNum) + 1 <= iRemaining Then
                                    iRemaining = CInt(iRemaining - ((m_tLocInfo(m_iLocationCnt).EndNum - m_tLocInfo(m_iLocationCnt).StartNum) + 1))
                                ElseIf iRemaining > 0 Then
                                    m_tLocInfo(m_iLocationCnt).EndNum = m_tLocInfo(m_iLocationCnt).StartNum + iRemaining - 1
                                    iRemaining = 0
                                Else
                                    m_tLocInfo(m_iLocationCnt).StartNum = 0
                                    m_tLocInfo(m_iLocationCnt).EndNum = 0
                                End If

                                ' Sizes the response array with upper bound EndNum - StartNum, one
                                ' slot per device number; a 0–0 location still gets a single slot.
                                ReDim m_tLocInfo(m_iLocationCnt).Responses(CInt(m_tLocInfo(m_iLocationCnt).EndNum - m_tLocInfo(m_iLocationCnt).StartNum))

                                m_iLocationCnt += 1
                            Next
                    End Select
                Next xChildEle

                ' Runs only after every element has loaded without error, so it sees the final
                ' flag and location values.
                SetGroupLocationRange(False)

            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

        End If

        xConfigDoc = Nothing
        xChildEle = Nothing
        xGrandEle = Nothing
        xAttr = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the whole file from current field values instead of editing the existing one, so
    ''' elements unknown to this code are lost on save.
    ''' </summary>
    Public Sub UpdateSettings()
        Dim xConfigDoc As New XmlDocument
        xConfigDoc.PreserveWhitespace = False

        Dim i As Integer
        ' Root name is not checked by GetSettings, which reads whatever the document element
        ' holds.
        Dim zParentEle As XmlElement = xConfigDoc.CreateElement("settings")
        Dim zChildEle, zGrandEle As XmlElement
        Dim zTW As XmlTextWriter

        xConfigDoc.AppendChild(zParentEle)

        zChildEle = xConfigDoc.CreateElement("vpad")
        zChildEle.InnerText = m_bCheckvPad.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("responsecard")
        zChildEle.InnerText = m_bCheckRC.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("prs")
        zChildEle.InnerText = m_bCheckPRS.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("hitt")
        zChildEle.InnerText = m_bCheckHITT.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("cps")
        zChildEle.InnerText = m_bCheckCPS.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("reply")
        zChildEle.InnerText = m_bCheckReply.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("ez")
        zChildEle.InnerText = m_bCheckEZ.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("dl")
        zChildEle.InnerText = m_bCheckDL.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("largeicons")
        zChildEle.InnerText = m_bLargeIcons.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("checkserial")
        zChildEle.InnerText = m_bCheckSerial.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("localport")
        zChildEle.InnerText = m_iLocalPort.ToString
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("cid")
        zChildEle.InnerText = m_sCID
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("extracids")
        zChildEle.InnerText = m_sExtraIDs
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("grouplocations")
        ' Boolean is converted implicitly to the text True or False, matching what GetSettings
        ' converts back.
        zChildEle.InnerText = _GroupLocations
        zParentEle.AppendChild(zChildEle)

        zChildEle = xConfigDoc.CreateElement("locations")
        zParentEle.AppendChild(zChildEle)

        ' If m_tLocInfo is Nothing, UBound throws and the error is swallowed, so the file is still
        ' written with an empty "locations" element.
        Try

            For i = 0 To UBound(m_tLocInfo)
                ' Entries not in use are dropped, so a later GetSettings does not rebuild them and
                ' their ranges are not taken from the capacity budget.
                If m_tLocInfo(i).InUse = True Then
                    zGrandEle = xConfigDoc.CreateElement("location")

                    zChildEle.AppendChild(zGrandEle)

                    zGrandEle.SetAttribute("type", m_tLocInfo(i).Type)
                    zGrandEle.SetAttribute("start", m_tLocInfo(i).StartNum.ToString)
                    zGrandEle.SetAttribute("end", m_tLocInfo(i).EndNum.ToString)
                    zGrandEle.SetAttribute("use", m_tLocInfo(i).InUse.ToString)
                    zGrandEle.SetAttribute("id", m_tLocInfo(i).ID)
                    zGrandEle.SetAttribute("description", m_tLocInfo(i).Description)
                    zGrandEle.SetAttribute("channel", m_tLocInfo(i).Channel.ToString)
                    zGrandEle.InnerText = m_tLocInfo(i).Location
                End If
            Next

        Catch ex As Exception
        End Try

        ' A Nothing encoding lets the writer use its default UTF-8 output; the file is always
        ' written to the per-user folder.
        zTW = New XmlTextWriter(USERAPPDATA & "\responsedevices.xml", Nothing)
        ' Writes the whole document on one line with no indentation.
        zTW.Formatting = Formatting.None

        xConfigDoc.Save(zTW)

        zTW.WriteEndDocument()
        zTW.Close()

        zTW = Nothing
        zParentEle = Nothing
        zChildEle = Nothing
        zGrandEle = Nothing
    End Sub

    Public Sub New()
        ' The folder must exist before UpdateSettings opens its writer there.
        If IO.Directory.Exists(USERAPPDATA) = False Then
            IO.Directory.CreateDirectory(USERAPPDATA)
        End If

        ' Gives m_tLocInfo one placeholder entry (1–5, not in use), so the array is never empty
        ' when no settings file exists.
        ReDim m_tLocInfo(0)
        m_tLocInfo(0).Type = ""
        m_tLocInfo(0).Tag = ""
        m_tLocInfo(0).StartNum = 1
        m_tLocInfo(0).SBuffer = ""
        m_tLocInfo(0).RType = ResponseType.SingleDigit
        m_tLocInfo(0).Location = ""
        ' m_sCID still holds its field default here, since GetSettings runs later in the
        ' constructor.
        m_tLocInfo(0).ID = m_sCID
        m_tLocInfo(0).EndNum = 5
        m_tLocInfo(0).Description = ""
        m_tLocInfo(0).Channel = 0
        m_tLocInfo(0).InUse = False
        m_tLocInfo(0).HashList = New TTHashList()

        ' Entry with Location "ALL", set up before GetSettings so that SetGroupLocationRange has
        ' an entry to work on.
        m_tGroupLocInfo = New LocationInfo
        m_tGroupLocInfo.Type = ""
        m_tGroupLocInfo.Tag = ""
        m_tGroupLocInfo.StartNum = 1
        m_tGroupLocInfo.SBuffer = ""
        m_tGroupLocInfo.RType = ResponseType.SingleDigit
        m_tGroupLocInfo.Location = "ALL"
        m_tGroupLocInfo.ID = m_sCID
        m_tGroupLocInfo.EndNum = 5
        m_tGroupLocInfo.Description = ""
        m_tGroupLocInfo.Channel = 0
        m_tGroupLocInfo.InUse = False
        m_tGroupLocInfo.HashList = New TTHashList()

        ' Must come before GetSettings, which reads m_iCurCap and the license object's device
        ' restriction.
        TPRDWOther.GetLicenseCapacity()
        GetSettings()
    End Sub
End Class
