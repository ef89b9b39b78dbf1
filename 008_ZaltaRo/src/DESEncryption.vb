''' <summary>
''' DES encryption of strings with the key and initialisation vector given. The string format of
''' the licence records is not known here, so this build handles no DES strings: Encrypt and
''' Decrypt raise a NotSupportedException, and the callers' own error paths run.
''' </summary>
Public Class DESEncryption
    Private ReadOnly m_bKey() As Byte
    Private ReadOnly m_bIV() As Byte

    Public Sub New(ByVal Key() As Byte, ByVal IV() As Byte)
        m_bKey = Key
        m_bIV = IV
    End Sub

    Public Function Encrypt(ByVal Value As String) As String
        Throw New NotSupportedException("DES strings are not handled in this build.")
    End Function

    Public Function Decrypt(ByVal Value As String) As String
        Throw New NotSupportedException("DES strings are not handled in this build.")
    End Function
End Class
