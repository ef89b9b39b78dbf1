Imports System.Globalization
Imports Microsoft.Win32
Imports System.Security.Cryptography
Module BravaZo
    Public m_oOwner As IWin32Window
    Public m_sSpecial() As String
    Public m_oRIAPI As SelreTec.RIDevice
    ''' <summary>
    ''' Declared against the ANSI entry point, so the volume-name and file-system-name buffers are
    ''' space-filled strings allocated up front and passed with their lengths; GetIdentifier uses
    ''' only the serial number output.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32.dll" Alias "GetVolumeInformationA" (ByVal PathName As String, ByVal VolumeNameBuffer As String, ByVal VolumeNameSize As Integer, ByRef VolumeSerialNumber As Integer, ByRef MaximumComponentLength As Integer, ByRef FileSystemFlags As Integer, ByVal FileSystemNameBuffer As String, ByVal FileSystemNameSize As Integer) As Integer

    Public m_iLicenseNumber As Integer = 0
    Public m_sLicenseCode As String = "0"
    Public m_sProductCode As String = "A"
    Public m_iCapacity As Integer = 5
    Public m_iDays As Integer = 0
    Public m_sDeviceRestriction As String = "A"

    Public m_sActDate As String = "-"
    Public m_sExpDate As String = "-"
    Public m_sCheckDate As String = "-"

    Public m_oHaspKey As New TPHasp
    Public m_bHasExpired As Boolean = False
    Public m_bSuccess As Boolean = False
    Public m_bHasDongle As Boolean = False


    Private ReadOnly bKey() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}
    Private ReadOnly bIV() As Byte = {7, 4, 4, 3, 2, 6, 4, 0}
    Public DES As New DESEncryption(bKey, bIV)
    ''' <summary>
    ''' This path ends in an extra Common subfolder, unlike the folder of the same name in Language.
    ''' </summary>
    Public COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\AlvaTra\DraleZa" + "\Common"

    ''' <summary>
    ''' ReadLicenseCode fills only the fields it can take from the code, so ExpDate, Activated and
    ''' Expired keep their defaults there; Clear resets every field to an empty string, zero or
    ''' False.
    ''' </summary>
    Public Structure CodeInfo
        Dim LicenseCode As String
        Dim ProductCode As String
        Dim DeviceRestriction As String
        Dim Special As String
        Dim ExpDate As String
        Dim LicenseNumber As Integer
        Dim Capacity As Integer
        Dim TrialDays As Integer
        Dim Activated As Boolean
        Dim Expired As Boolean
        Public Sub Clear()
            LicenseCode = ""
            ProductCode = ""
            DeviceRestriction = ""
            Special = ""
            ExpDate = ""
            LicenseNumber = 0
            Capacity = 0
            TrialDays = 0
            Activated = False
            Expired = False
        End Sub
    End Structure


    Public Structure ProxyInfo
        Dim gAutodetect As String
        Dim gPort As String
        Dim gAddress As String
        Dim gAuth As String
    End Structure
    Public m_ProxyInfo As ProxyInfo
    Public m_oProxySettings As New System.Net.WebProxy

    ''' <summary>
    ''' When Dongle is False, returns the system drive's volume serial as eight uppercase hex
    ''' digits, left-padded with zeros, so 0x1A2B becomes 00001A2B; when it is True, returns the
    ''' HASP ROM ID, which is an empty string if the key call fails. The drive root is cut from the
    ''' system directory at its first backslash; with no backslash, Substring throws and C: is used
    ''' instead.
    ''' </summary>
    Public Function GetIdentifier(ByVal Dongle As Boolean) As String
        Dim i As Integer
        Dim nLen As Integer
        Dim nMax As Integer
        Dim lVolSerial As Integer
        Dim lFlags As Integer
        Dim sVol As String
        Dim sSerial As String
        Dim sRoot As String

        If Dongle = False Then
            ' Get drive letter
            Try
                sRoot = Environment.SystemDirectory.Substring(0, Environment.SystemDirectory.IndexOf("\")) + "\\"
            Catch
                sRoot = "C:\\"
            End Try

            sVol = Space(256)
            nLen = Len(sVol)
            sSerial = Space(10)
            GetVolumeInformation(sRoot, sVol, nLen, lVolSerial, nMax, lFlags, sSerial, Len(sSerial))
            GetIdentifier = Hex(lVolSerial)
            If GetIdentifier.Length < 8 Then
                For i = 1 To (8 - GetIdentifier.Length)
                    GetIdentifier = "0" & GetIdentifier
                Next
            End If
            If GetIdentifier = "" Then
                GetIdentifier = Environment.MachineName
            End If
        Else
            GetIdentifier = m_oHaspKey.GetID()
        End If
    End Function


    ''' <summary>
    ''' Packs a date into a five-character code, or unpacks one when Read is True. Packing writes
    ''' the month as one hex digit, the day as two digits and the year's last two digits, so month
    ''' 11 and day 5 give B05 followed by the year digits. Unpacking reverses this, assumes a year
    ''' in the 2000s, parses the result as en-US month/day/year and returns it in the current
    ''' culture's short date form.
    ''' </summary>
    Public Function ConvertReceiverDate(ByVal DateString As String, Optional ByVal Read As Boolean = False) As String
        Dim sDate As String
        Dim sTDM() As String
        Dim dDate As Date
        Dim lMonth As Integer
        Dim lDay As Integer
        Dim lYear As Integer
        Dim ci As CultureInfo

        ConvertReceiverDate = "00000"
        sDate = DateString
        ci = New CultureInfo("en-US", True)
        If Read = False Then
            ' CDate reads DateString with the current culture, so the packing direction depends on
            ' the machine's date settings.
            dDate = CDate(DateString)
            lMonth = dDate.Month
            lDay = dDate.Day
            lYear = dDate.Year
            DateString = lMonth.ToString + "/" + _
                         lDay.ToString + "/" + _
                         lYear.ToString
            sTDM = Split(DateString, "/")
            If UBound(sTDM) = 2 Then
                ConvertReceiverDate = Hex(Val(sTDM(0)))
                If (sTDM(1).Length = 1) Then
                    ConvertReceiverDate += "0"
                End If
                ConvertReceiverDate += sTDM(1)
                ConvertReceiverDate += sTDM(2).Substring(2, 2)
            End If
        Else
            sDate = Convert.ToInt32(DateString.Substring(0, 1), 16).ToString() + _
                    "/" + Val(DateString.Substring(1, 2)).ToString + _
                    "/20" + DateString.Substring(3, 2)
            dDate = Date.Parse(sDate, ci)
            ConvertReceiverDate = dDate.ToShortDateString
        End If
    End Function

    ''' <summary>
    ''' Skips characters until the first one in A-J. After that, odd positions map A-J to 0-9 and
    ''' even positions are copied as they are: for XB3C7, X is skipped, then B, 3, C and 7 give
    ''' 1327. Val turns the result into a number and back, so an empty result gives 0.
    ''' </summary>
    Function GetValue(ByVal Code As String) As String
        Dim L As Integer
        Dim C As Integer
        Dim Reply As String
        Dim Alphabet As String = "ABCDEFGHIJ"
        Dim Numeric As Boolean
        Numeric = False
        C = 1
        For L = 1 To Code.Length
            If InStr(Alphabet, Code.Substring(L - 1, 1)) <> 0 Or Numeric Then
                Numeric = True
                If C Mod 2 Then
                    Reply &= (Alphabet.IndexOf(Code.Substring(L - 1, 1)))
                Else
                    Reply &= (Code.Substring(L - 1, 1))
                End If
                C = C + 1
            End If
        Next L
        Return Val(Reply).ToString
    End Function

    ''' <summary>
    ''' Drops leading characters up to the first uppercase hex digit and returns the rest, or
    ''' returns the whole code when there is none; ZX1F gives 1F.
    ''' </summary>
    Function TrimRndChars(ByVal Code As String) As String
        Dim Hex As String
        Dim L As Integer
        Hex = "ABCDEF0123456789"
        For L = 1 To Code.Length
            If InStr(Hex, Code.Substring(L - 1, 1)) <> 0 Then
                Return Mid(Code, L)
            End If
        Next L
        Return Code
    End Function

    ''' <summary>
    ''' Removes dashes, then reads fields from fixed positions: index 2 is the product code, 3-7 the
    ''' capacity through GetValue, 8-10 the trial days as hex after TrimRndChars, 12 the device
    ''' restriction and 13 the special value. At least 14 characters must remain, or Substring
    ''' throws.
    ''' </summary>
    Public Function ReadLicenseCode(ByVal Code As String) As CodeInfo
        Dim sLicArray(6) As String
        Dim tCodeInfo As CodeInfo
        Code = Code.Replace("-", "")
        tCodeInfo.LicenseCode = Code
        tCodeInfo.LicenseNumber = 0 ' Round/License Number currently is not used
        tCodeInfo.ProductCode = Code.Substring(2, 1)
        tCodeInfo.Capacity = CInt(Val(GetValue(Code.Substring(3, 5))))
        tCodeInfo.TrialDays = Convert.ToInt32(TrimRndChars(Code.Substring(8, 3)), 16)
        tCodeInfo.DeviceRestriction = Code.Substring(12, 1)
        tCodeInfo.Special = Code.Substring(13, 1)
        Return tCodeInfo
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes with MD5 into 32 uppercase hex digits, then rotates them right by one
    ''' character so the last digit moves to the front: hex starting 01 and ending EF comes back as
    ''' F01...E.
    ''' </summary>
    Public Function GenKey(ByVal NewValue As String) As String
        Dim bTemp() As Byte
        Dim MyMD5 As New MD5CryptoServiceProvider
        Dim en As New System.Text.UTF8Encoding
        bTemp = MyMD5.ComputeHash(en.GetBytes(NewValue))
        Dim sbTemp As New System.Text.StringBuilder(32)
        For i As Integer = 0 To bTemp.Length - 1
            sbTemp.AppendFormat("{0,2:X2}", bTemp(i))
        Next
        Return (sbTemp.ToString.Substring(sbTemp.ToString.Length - 1, 1) + sbTemp.ToString.Substring(0, sbTemp.ToString.Length - 1))
    End Function

End Module
