Imports Aladdin.Hasp
''' <summary>
''' Wraps calls made through the static HaspKey.Hasp entry point. Every call passes the same seed
''' and port values, and the ID, read and write calls also pass the two password fields.
''' </summary>
Public Class TPHasp
    Private oHaspKey As New HaspKey
    Private passw1 As Integer = 15777
    Private passw2 As Integer = 6977
    Private seedCode As Integer = 0
    Private lptNum As Integer = 0
    ''' <summary>
    ''' Returns True when the key service reports at least one attached key; any exception, such as
    ''' the library being unavailable, gives False.
    ''' </summary>
    Public Function CheckHasp() As Boolean
        Dim numOfKeys As Integer = 0
        Dim voidVal As Integer = 0
        Try
            HaspKey.Hasp(HaspService.HASP_GET_NUMBER_OF_HASPS, seedCode, lptNum, 0, 0, numOfKeys, Nothing, _
                 voidVal, Nothing)
            Return (0 < numOfKeys)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Combines the two values returned by the key into one decimal ID. sid is sign-extended from
    ''' 16 bits and shifted up 16 bits before fid is added, so sid 1 and fid 5 give 65541. A non-OK
    ''' status or an exception gives an empty string.
    ''' </summary>
    Public Function GetID() As String
        Dim fid As Integer = 0
        Dim sid As Integer = 0
        Dim retCode As Integer = 0
        Try
            HaspKey.Hasp(HaspService.HASP_GET_ROM_CODE_ID, seedCode, lptNum, passw1, passw2, fid, sid, retCode, _
                 Nothing)
            If (HaspStatus.HASP_STATUS_OK <> retCode) Then
                Return ("")
            End If
            If (32767 < sid) Then
                sid -= 65536
            End If
            sid = sid * 65536
            Return ((fid + sid).ToString("D"))
        Catch ex As Exception
            Return ("")
        End Try
    End Function
    ''' <summary>
    ''' Requests 55 two-byte units from offset 0 into a 110-byte buffer, decodes them as ASCII and
    ''' trims the space padding that WriteLicense adds; any error gives an empty string.
    ''' </summary>
    Public Function ReadLicense() As String
        Dim start As Integer = 0
        Dim cnt As Integer = 55
        Try
            Dim retCode As Integer = 0
            Dim Value(cnt * 2 - 1) As Byte
            HaspKey.Hasp(HaspService.HASP_READ, seedCode, lptNum, passw1, passw2, start, cnt, retCode, _
                 Value)
            If (HaspStatus.HASP_STATUS_OK <> retCode) Then
                Return ""
            End If
            Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(Value))
        Catch ex As Exception
            Console.WriteLine((ex.ToString))
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Writes over the same block that ReadLicense reads. A value longer than 110 characters makes
    ''' the padding count negative, so New String throws before the Try is reached. A non-OK status
    ''' or a caught exception returns False.
    ''' </summary>
    Public Function WriteLicense(ByVal Value As String) As Boolean
        Dim start As Integer = 0
        Dim cnt As Integer = 55

        ' Space-pad the value to 110 characters so it fills the whole block.
        Value += New String(" "c, 110 - Value.Length)
        If cnt > (Value.Length \ 2) Then
            cnt = Value.Length \ 2
        End If
        Try
            Dim retCode As Integer = 0
            Dim Buf(cnt * 2 - 1) As Byte
            System.Text.ASCIIEncoding.ASCII.GetBytes(Value, 0, cnt * 2, Buf, 0)
            HaspKey.Hasp(HaspService.HASP_WRITE, seedCode, lptNum, passw1, passw2, start, cnt, retCode, _
                Buf)
            If (HaspStatus.HASP_STATUS_OK <> retCode) Then
                Return False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            Return False
        End Try
        Return True
    End Function
End Class
