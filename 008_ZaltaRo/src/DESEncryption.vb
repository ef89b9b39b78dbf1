''' <summary>
''' DES encryption of strings with the key and initialisation vector given. This build decodes
''' nothing: it holds no DES, no decoder and no key, and no plain text of the strings the code
''' hides. Encrypt and Decrypt answer an empty string, so that the callers' own code runs,
''' unchanged: web activation goes on to GetPage with no address, whose Try ends in the code's
''' own messages (Activate-MsgServerConnectFailed, then Activate-MsgActFailed) and no licence;
''' Done in the proxy settings keeps the proxy's address and port and stores no credentials; a
''' licence record reads as none (evaluation) and is written empty.
''' </summary>
Public Class DESEncryption
    Public Sub New(ByVal Key() As Byte, ByVal IV() As Byte)
    End Sub

    Public Function Encrypt(ByVal Value As String) As String
        Return ""
    End Function

    Public Function Decrypt(ByVal Value As String) As String
        Return ""
    End Function
End Class
