' Stand-in for the dongle library (Aladdin.Hasp). A dongle is a device that can't be had here:
' the stand-in reports that none is attached, and every other service answers "no key".
Namespace Aladdin.Hasp
    Public Enum HaspService
        HASP_GET_NUMBER_OF_HASPS = 32
        HASP_GET_ROM_CODE_ID = 5
        HASP_READ = 50
        HASP_WRITE = 51
    End Enum

    Public Enum HaspStatus
        HASP_STATUS_OK = 0
        HASP_NO_KEY = -1
    End Enum

    Public Class HaspKey
        Public Shared Sub Hasp(ByVal Service As HaspService, ByVal SeedCode As Integer, ByVal LptNum As Integer, ByVal Password1 As Integer, ByVal Password2 As Integer, ByRef Par1 As Integer, ByRef Par2 As Integer, ByRef Par3 As Integer, ByRef Buffer As Object)
            If Service = HaspService.HASP_GET_NUMBER_OF_HASPS Then
                Par1 = 0
            Else
                Par3 = HaspStatus.HASP_NO_KEY
            End If
        End Sub
    End Class
End Namespace
