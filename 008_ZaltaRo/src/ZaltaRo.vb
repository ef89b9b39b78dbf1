Imports ResponsiveInnovations

''' <summary>
''' Works out the application's licence state by reading up to three sources in turn and folding
''' them into one set of fields: an encrypted file in the common application-data folder, a HASP
''' dongle, and the user areas of connected response receivers. Every constructor ends in
''' InitializeObj, which loads the display texts, makes sure the data folder exists and runs
''' CheckLicense once. CheckLicense resets the fields, then lets each source that is activated for
''' product "A" add capacity, tighten the device restriction and set trial dates, and finally fills
''' in defaults. Each Read routine can rewrite its source with refreshed dates, so checking the
''' licence has side effects. LicenseActivated repeats the whole check on every read.
''' </summary>
Public Class ZaltaRo

    ''' <summary>
    ''' This is the only constructor that assigns m_oRIAPI, and CheckLicense reads receivers only
    ''' when that device is set.
    ''' </summary>
    Public Sub New(ByRef ResponseDevice As RIDevice)
        m_oRIAPI = ResponseDevice
        InitializeObj()
    End Sub

    ''' <summary>
    ''' The owner becomes the parent window of the activation dialog in ActivateLicense.
    ''' </summary>
    Public Sub New(ByRef Owner As System.Windows.Forms.IWin32Window)
        m_oOwner = Owner
        InitializeObj()
    End Sub

    Public Sub New()
        InitializeObj()
    End Sub

    ''' <summary>
    ''' Shared setup for all constructors; its order matters because CheckLicense needs both the
    ''' display texts and the folder.
    ''' </summary>
    Private Sub InitializeObj()
        ' The texts (such as "NA" for no licence code) load on first use.
        If Language.DISPLAYTEXT.Count = 0 Then Language.InitLanguage()
        ' ReadComputer opens a StreamWriter on appdata.dat inside this folder, and that would fail
        ' if the folder did not exist.
        If Not IO.Directory.Exists(COMMONAPPDATA) Then
            IO.Directory.CreateDirectory(COMMONAPPDATA)
        End If

        ' The return value is ignored here; the call is made for the fields it fills.
        CheckLicense()
    End Sub


    Public Function ActivateLicense() As Boolean

        Dim frmAct As frmActivate = New frmActivate()
        ' Cleared before the dialog so a true left over from an earlier call is not returned.
        m_bSuccess = False

        Try
            If Not m_oOwner Is Nothing Then
                frmAct.ShowDialog(m_oOwner)
            Else
                frmAct.ShowDialog()
            End If
        Catch e As Exception
            ' A dialog error is only written to the console, and the recheck below still runs.
            Console.Write(e.ToString)
        End Try

        ' Rechecking picks up any code entered in the dialog, so the properties reflect it once
        ' this call returns.
        CheckLicense()
        frmAct = Nothing
        Return m_bSuccess
    End Function

    ''' <summary>
    ''' Returns true if any source is activated for product "A", even when that source is expired;
    ''' expiry only keeps the source from adding capacity, restrictions, specials or dates.
    ''' </summary>
    Private Function CheckLicense() As Boolean
        Dim bActivateApp As Boolean = False

        ' Every field is reset first, so repeated calls through LicenseActivated do not keep
        ' adding capacity or specials.
        m_iCapacity = 0
        m_sLicenseCode = ""
        m_iLicenseNumber = 0
        m_sProductCode = ""
        m_iDays = 0
        m_sDeviceRestriction = ""
        ' Starts as one empty slot that the first special code fills instead of growing the array.
        m_sSpecial = New String() {""}

        Dim tcCodeInfo As CodeInfo = ReadComputer()
        If tcCodeInfo.Activated And tcCodeInfo.ProductCode = "A" Then
            bActivateApp = True
            If Not tcCodeInfo.Expired Then
                ' The computer's capacity is assigned; the dongle and receivers add to it. For
                ' example, computer 10, dongle 20 and two receivers of 5 each give 40.
                m_iCapacity = tcCodeInfo.Capacity
                If tcCodeInfo.DeviceRestriction <> "" Then

                    ' the app will take the highest level of restriction
                    If m_sDeviceRestriction = "" Or Asc(tcCodeInfo.DeviceRestriction) < Asc(m_sDeviceRestriction) Then
                        ' if validating a receiver license code, don't allow a user to enter license code
                        If tcCodeInfo.LicenseCode <> "MUALMXWFLP0NABUB" And tcCodeInfo.LicenseCode <> "HAAKUUUASM0KAAZK" Then
                            ' A lower character code counts as the stricter level: "A" (65)
                            ' replaces "B" (66), but "B" never replaces "A". Either of the two
                            ' fixed licence codes leaves the computer's restriction unset.
                            m_sDeviceRestriction = tcCodeInfo.DeviceRestriction
                        End If
                    End If
                End If
                If tcCodeInfo.Special <> "" Then
                    ' Grows the array only when its last slot is already filled. {""} becomes
                    ' {"X"} on the first special, then {"X","Y"} on the second.
                    If m_sSpecial.Length = 0 OrElse m_sSpecial(m_sSpecial.Length - 1) <> "" Then ReDim Preserve m_sSpecial(m_sSpecial.Length)
                    m_sSpecial(m_sSpecial.Length - 1) = tcCodeInfo.Special
                End If
                If tcCodeInfo.TrialDays > 0 Then
                    m_iDays = tcCodeInfo.TrialDays
                    If tcCodeInfo.ExpDate <> "" Then m_sExpDate = tcCodeInfo.ExpDate
                Else
                    ' "-" marks a computer licence without a trial. The dongle branch below has no
                    ' matching else, so it leaves this value as it is.
                    m_sExpDate = "-"
                End If
            End If

            ' Licence and product codes are copied even from an expired licence.
            If tcCodeInfo.LicenseCode <> "" Then m_sLicenseCode = tcCodeInfo.LicenseCode
            If tcCodeInfo.ProductCode <> "" Then m_sProductCode = tcCodeInfo.ProductCode
        End If

        ' A dongle found here overwrites the computer's licence code, product code and trial days.
        If m_oHaspKey.CheckHasp() Then
            tcCodeInfo.Clear()
            tcCodeInfo = ReadDongle()
            If tcCodeInfo.Activated And tcCodeInfo.ProductCode = "A" Then
                bActivateApp = True
                If Not tcCodeInfo.Expired Then
                    m_iCapacity += tcCodeInfo.Capacity
                    If tcCodeInfo.DeviceRestriction <> "" Then

                        ' the app will take the highest level of restriction
                        If m_sDeviceRestriction = "" Or Asc(tcCodeInfo.DeviceRestriction) < Asc(m_sDeviceRestriction) Then
                            m_sDeviceRestriction = tcCodeInfo.DeviceRestriction
                        End If
                    End If
                    If tcCodeInfo.Special <> "" Then
                        If m_sSpecial.Length = 0 OrElse m_sSpecial(m_sSpecial.Length - 1) <> "" Then ReDim Preserve m_sSpecial(m_sSpecial.Length)
                        m_sSpecial(m_sSpecial.Length - 1) = tcCodeInfo.Special
                    End If
                    If tcCodeInfo.TrialDays > 0 Then
                        m_iDays = tcCodeInfo.TrialDays
                        If tcCodeInfo.ExpDate <> "" Then m_sExpDate = tcCodeInfo.ExpDate
                    End If
                End If

                If tcCodeInfo.LicenseCode <> "" Then m_sLicenseCode = tcCodeInfo.LicenseCode
                If tcCodeInfo.ProductCode <> "" Then m_sProductCode = tcCodeInfo.ProductCode
            End If
        End If

        ' Receivers are read only when a device was passed to the constructor and enumeration
        ' finds at least one.
        If Not m_oRIAPI Is Nothing Then
            If m_oRIAPI.Enumerate() > 0 Then
                For i As Integer = 0 To m_oRIAPI.Count - 1
                    tcCodeInfo.Clear()
                    tcCodeInfo = ReadReceiver(i)

                    If tcCodeInfo.Activated And tcCodeInfo.ProductCode = "A" Then
                        bActivateApp = True
                        If Not tcCodeInfo.Expired Then
                            m_iCapacity += tcCodeInfo.Capacity
                            If tcCodeInfo.DeviceRestriction <> "" Then

                                ' the app will take the highest level of restriction
                                If m_sDeviceRestriction = "" Or Asc(tcCodeInfo.DeviceRestriction) < Asc(m_sDeviceRestriction) Then
                                    m_sDeviceRestriction = tcCodeInfo.DeviceRestriction
                                End If
                            End If
                            ' A receiver contributes only capacity, restriction and expiry date;
                            ' it never sets the licence code, specials or trial days.
                            If tcCodeInfo.ExpDate <> "" Then m_sExpDate = tcCodeInfo.ExpDate
                        End If
                    End If
                Next
            End If
        End If

        ' Defaults when no source supplied a value. With nothing found, capacity is 5, restriction
        ' "A", product "A", and the licence code shows the "NA" display text.
        If m_sLicenseCode = "" Then m_sLicenseCode = Language.DISPLAYTEXT.Item("NA")
        If m_sProductCode = "" Then m_sProductCode = "A"
        ' Capacity never drops below 5, so a licensed total of 3 is reported as 5.
        If m_iCapacity < 5 Then m_iCapacity = 5
        If m_sDeviceRestriction = "" Then m_sDeviceRestriction = "A"

        Return bActivateApp
    End Function

    ''' <summary>
    ''' appdata.dat holds a DES-encrypted, comma-separated list of five fields: identifier, licence
    ''' code, download date, trial start and trial end.
    ''' </summary>
    Private Function ReadComputer() As CodeInfo
        Dim enusCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US", True)
        Dim myDate As DateTime
        Dim rCodeInfo As CodeInfo
        Dim sw As IO.StreamWriter

        Dim sr As IO.StreamReader
        Dim sDateDownloaded As String
        Dim sDownloadedCheck As String
        Dim sStartTrialDate As String
        Dim sEndTrialDate As String
        Dim sCurrentDate As String
        Dim sExpirationDate As String
        Dim sAppInfo As String()

        If IO.File.Exists(COMMONAPPDATA & "\appdata.dat") Then
            Try
                sr = New System.IO.StreamReader(COMMONAPPDATA & "\appdata.dat")
                ' If the read or decrypt fails, sAppInfo stays Nothing and the licence is treated
                ' as not activated.
                sAppInfo = Split(DES.Decrypt(sr.ReadToEnd), ",")
                sr.Close()
                sr = Nothing
            Catch e As Exception
                If Not sr Is Nothing Then
                    sr.Close()
                    sr = Nothing
                End If
                Console.WriteLine(e.ToString)
            End Try
        End If

        If Not sAppInfo Is Nothing Then
            If UBound(sAppInfo) = 4 Then
                ' The stored identifier must equal this computer's GetIdentifier(False), which
                ' ties the file to one machine.
                If sAppInfo(0) = GetIdentifier(False) Then
                    rCodeInfo = ReadLicenseCode(sAppInfo(1))
                    sDateDownloaded = sAppInfo(2)
                    sStartTrialDate = sAppInfo(3)
                    sEndTrialDate = sAppInfo(4)

                    If rCodeInfo.TrialDays > 0 Then
                        ' Stored dates are parsed as en-US month/day/year, turned into
                        ' current-culture short dates, and read back by Convert.ToDateTime in that
                        ' same culture.
                        myDate = DateTime.Parse(sStartTrialDate, enusCulture)
                        sCurrentDate = myDate.ToShortDateString()
                        myDate = DateTime.Parse(sEndTrialDate, enusCulture)
                        sExpirationDate = myDate.ToShortDateString()

                        Try
                            myDate = DateTime.Parse(sDateDownloaded, enusCulture)
                            sDownloadedCheck = myDate.ToShortDateString()
                        Catch
                            sDownloadedCheck = Now.ToShortDateString()
                        End Try

                        rCodeInfo.ExpDate = sEndTrialDate
                        ' compare the date downloaded against the computers date
                        If DateDiff(DateInterval.Day, Convert.ToDateTime(sCurrentDate), Now.Date) >= 0 And DateDiff(DateInterval.Day, Convert.ToDateTime(sDownloadedCheck), Now.Date) >= 0 And DateDiff(DateInterval.Day, Now.Date, Convert.ToDateTime(sExpirationDate)) >= 0 Then
                            ' Moving the stored start to today makes it a "last seen" date, so
                            ' rolling the clock back fails the check.
                            sStartTrialDate = Now.Month.ToString & "/" & Now.Day.ToString & "/" & Now.Year.ToString
                            rCodeInfo.Expired = False
                        Else
                            ' Setting the start to the day after the end means any later date that
                            ' passes the start test is past the end, so the trial stays expired.
                            myDate = DateAdd(DateInterval.Day, 1, Convert.ToDateTime(sExpirationDate))
                            sStartTrialDate = myDate.Month.ToString & "/" & myDate.Day.ToString & "/" & myDate.Year.ToString
                            rCodeInfo.Expired = True
                        End If
                    Else
                        rCodeInfo.Expired = False
                    End If
                    rCodeInfo.Activated = True
                ElseIf sAppInfo(1).ToUpper = "HAAKUUUASM0KAAZK" Then
                    sAppInfo(0) = GetIdentifier(False)
                    rCodeInfo.Activated = True
                End If
            End If
        End If

        ' .NET refuses to open a hidden file for writing, so the attribute is cleared first.
        If IO.File.Exists(COMMONAPPDATA & "\appdata.dat") Then
            IO.File.SetAttributes(COMMONAPPDATA & "\appdata.dat", IO.FileAttributes.Normal)
        End If

        ' Opening the writer truncates the file, so when the licence is not activated the file is
        ' left empty.
        sw = New System.IO.StreamWriter(COMMONAPPDATA & "\appdata.dat")
        If rCodeInfo.Activated Then
            sw.Write(DES.Encrypt(sAppInfo(0) & "," & sAppInfo(1) & "," & sDateDownloaded & "," & sStartTrialDate & "," & sEndTrialDate))
        ElseIf Not rCodeInfo.Expired Then
            sw.Write("")
        End If
        sw.Close()

        ' The file is hidden again after each write.
        IO.File.SetAttributes(COMMONAPPDATA & "\appdata.dat", IO.FileAttributes.Hidden)

        Return rCodeInfo
    End Function

    ''' <summary>
    ''' Works like ReadComputer on the dongle's stored text, with no encryption step here and
    ''' GetIdentifier(True) as the identifier.
    ''' </summary>
    Private Function ReadDongle() As CodeInfo
        Dim enusCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US", True)
        Dim myDate As DateTime
        Dim rCodeInfo As CodeInfo
        Dim sDateDownloaded As String
        Dim sDownloadedCheck As String
        Dim sStartTrialDate As String
        Dim sEndTrialDate As String
        Dim sCurrentDate As String
        Dim sExpirationDate As String

        ' Splitting empty text gives one element, so a blank dongle fails the five-field test
        ' below.
        Dim sAppInfo As String() = Split(m_oHaspKey.ReadLicense(), ",")
        If Not sAppInfo Is Nothing Then
            If UBound(sAppInfo) = 4 Then
                If sAppInfo(0) = GetIdentifier(True) Then
                    rCodeInfo = ReadLicenseCode(sAppInfo(1))
                    sDateDownloaded = sAppInfo(2)
                    sStartTrialDate = sAppInfo(3)
                    sEndTrialDate = sAppInfo(4)

                    If rCodeInfo.TrialDays > 0 Then
                        myDate = DateTime.Parse(sStartTrialDate, enusCulture)
                        sCurrentDate = myDate.ToShortDateString()
                        myDate = DateTime.Parse(sEndTrialDate, enusCulture)
                        sExpirationDate = myDate.ToShortDateString()

                        Try
                            myDate = DateTime.Parse(sDateDownloaded, enusCulture)
                            sDownloadedCheck = myDate.ToShortDateString()
                        Catch
                            sDownloadedCheck = Now.ToShortDateString()
                        End Try

                        rCodeInfo.ExpDate = sEndTrialDate
                        ' compare the date downloaded against the computers date
                        If DateDiff(DateInterval.Day, Convert.ToDateTime(sCurrentDate), Now.Date) >= 0 And DateDiff(DateInterval.Day, Convert.ToDateTime(sDownloadedCheck), Now.Date) >= 0 And DateDiff(DateInterval.Day, Now.Date, Convert.ToDateTime(sExpirationDate)) >= 0 Then
                            sStartTrialDate = Now.Month.ToString & "/" & Now.Day.ToString & "/" & Now.Year.ToString
                            rCodeInfo.Expired = False
                        Else
                            myDate = DateAdd(DateInterval.Day, 1, Convert.ToDateTime(sExpirationDate))
                            sStartTrialDate = myDate.Month.ToString & "/" & myDate.Day.ToString & "/" & myDate.Year.ToString
                            rCodeInfo.Expired = True
                        End If
                    Else
                        rCodeInfo.Expired = False
                    End If

                    rCodeInfo.Activated = True
                ElseIf sAppInfo(1).ToUpper = "HAAKUUUASM0KAAZK" Then
                    sAppInfo(0) = GetIdentifier(True)
                    rCodeInfo.Activated = True
                End If
            End If
        End If

        If rCodeInfo.Activated Then
            ' The written identifier always comes from GetIdentifier(True), so the fixed-code case
            ' binds the dongle to the current identifier.
            m_oHaspKey.WriteLicense(GetIdentifier(True) & "," & sAppInfo(1) & "," & sDateDownloaded & "," & sStartTrialDate & "," & sEndTrialDate)
        ElseIf Not rCodeInfo.Expired Then
            m_oHaspKey.WriteLicense("")
        End If

        Return rCodeInfo
    End Function

    ''' <summary>
    ''' The user area starts with six characters that are dropped and replaced by the serial number
    ''' on write-back. After them come five capacity characters, one product character and ten date
    ''' characters, where "0000000000" means no time limit.
    ''' </summary>
    Private Function ReadReceiver(ByVal Index As Integer) As CodeInfo
        Dim rCodeInfo As CodeInfo
        Dim sDateDownloaded As String
        Dim sExpirationDate As String
        Dim sDeviceCode As String = m_oRIAPI.SerialNumber(Index)
        Dim sNewCheck As String = "0000000000"
        ' Uppercasing first lets lowercase letters pass VerifyUserArea.
        Dim sUserArea As String = m_oRIAPI.UserArea(Index).ToUpper

        If sUserArea.Length > 21 Then
            If VerifyUserArea(sUserArea) Then
                sUserArea = sUserArea.Substring(6)

                rCodeInfo.Capacity = Val(GetValue(sUserArea.Substring(0, 5)))
                rCodeInfo.ProductCode = sUserArea.Substring(5, 1)
                ' Receiver licences always carry restriction "B", which is looser than "A" in
                ' CheckLicense.
                rCodeInfo.DeviceRestriction = "B"
                rCodeInfo.Activated = True
                If sUserArea.Substring(6, 10) <> "0000000000" Then
                    sDateDownloaded = ConvertReceiverDate(sUserArea.Substring(6, 5), True)
                    sExpirationDate = ConvertReceiverDate(sUserArea.Substring(11, 5), True)
                    rCodeInfo.ExpDate = sExpirationDate
                    ' compare the date downloaded against the computers date
                    If DateDiff(DateInterval.Day, Convert.ToDateTime(sDateDownloaded), Now.Date) >= 0 And DateDiff(DateInterval.Day, Now.Date, Convert.ToDateTime(sExpirationDate)) >= 0 Then
                        ' As with the file trial, the download date moves to today on success, or
                        ' to the day after expiry on failure, so rolling the clock back stays
                        ' detectable.
                        sDateDownloaded = Now.ToShortDateString
                    Else
                        sDateDownloaded = DateAdd(DateInterval.Day, 1, Convert.ToDateTime(sExpirationDate)).ToShortDateString
                        rCodeInfo.Expired = True
                    End If
                    sNewCheck = ConvertReceiverDate(sDateDownloaded, False) & ConvertReceiverDate(sExpirationDate, False)
                End If
                ' The user area is rebuilt from the serial, the original capacity characters, the
                ' product code and the refreshed dates, with a GenKey value computed over that
                ' same string.
                m_oRIAPI.SetUserArea(Index, sDeviceCode & sUserArea.Substring(0, 5) & rCodeInfo.ProductCode & sNewCheck, GenKey(sDeviceCode & sUserArea.Substring(0, 5) & rCodeInfo.ProductCode & sNewCheck))
            Else
                rCodeInfo.Activated = False
            End If
        Else
            rCodeInfo.Activated = False
        End If

        Return rCodeInfo
    End Function


    ''' <summary>
    ''' Accepts only when each of the first 22 characters (or fewer, if the string is shorter) is a
    ''' digit or an uppercase letter, ASCII 48–57 or 65–90. "AB-1…" fails at "-" (45); characters
    ''' after the 22nd are not checked.
    ''' </summary>
    Public Function VerifyUserArea(ByVal Value As String) As Boolean
        Dim iChecker As Integer
        Dim iLen As Integer = Value.Length - 1
        If iLen > 21 Then iLen = 21
        For i As Integer = 0 To iLen
            ' Asc of a substring reads only its first character, which is the character at
            ' position i.
            iChecker = Asc(Value.Substring(i))
            If iChecker < 48 Or (iChecker > 57 And iChecker < 65) Or iChecker > 90 Then
                Return False
            End If
        Next
        Return True
    End Function

    Public ReadOnly Property LicenseNumber() As Integer
        Get
            ' CheckLicense resets this to 0, and nothing in this class assigns another value.
            Return m_iLicenseNumber
        End Get
    End Property

    Public ReadOnly Property LicenseCode() As String
        Get
            Return m_sLicenseCode
        End Get
    End Property

    Public ReadOnly Property ProductCode() As String
        Get
            Return m_sProductCode
        End Get
    End Property

    Public ReadOnly Property Capacity() As Integer
        Get
            Return m_iCapacity
        End Get
    End Property

    Public ReadOnly Property DeviceRestriction() As String
        Get
            Return m_sDeviceRestriction
        End Get
    End Property

    Public ReadOnly Property [Special]() As String()
        Get
            ' Returns the field's own array, so a caller's changes show up here until the next
            ' check rebuilds it.
            Return m_sSpecial
        End Get
    End Property


    Public ReadOnly Property ActivationDate() As String
        Get
            Return m_sActDate
        End Get
    End Property

    Public ReadOnly Property ExpirationDate() As String
        Get
            Return m_sExpDate
        End Get
    End Property

    Public ReadOnly Property LicenseExpired() As Boolean
        Get
            Return m_bHasExpired
        End Get
    End Property

    Public ReadOnly Property LicenseActivated() As Boolean
        Get
            ' Each read repeats the whole check, including rewriting appdata.dat and the dongle,
            ' re-enumerating receivers and resetting every field.
            Return CheckLicense()
        End Get
    End Property

    Public ReadOnly Property HasDongle() As Boolean
        Get
            ' Queries the dongle on every read instead of reusing the result from the last check.
            Return m_oHaspKey.CheckHasp
        End Get
    End Property

End Class
