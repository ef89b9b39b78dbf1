' Stand-in for the PRS serial brand's decoder library (PRS.API). It decodes one 7-byte block of
' the receiver's stream as the wizard reads it (frmSetup.SerialReceive.vb): byte 0 the header, bytes 1-5 the
' keypad serial, byte 6 the button in its high four bits. The serial is the keypad number of a
' fixed-ID keypad (customer ID ending in "F"); programmable keypads number 1 to 9999.
' Without a customer ID nothing is decoded: "0,0,0".
Namespace PRS
    Public Class API
        Public Function sDecode(ByVal CustomerID As String, ByVal Block() As Byte) As String
            If CustomerID = "" OrElse Block Is Nothing OrElse Block.Length < 7 Then Return "0,0,0"
            Dim lSerial As Long = 0
            For i As Integer = 1 To 5
                lSerial = lSerial * 256 + Block(i)
            Next
            If Not CustomerID.EndsWith("F") Then lSerial = lSerial Mod 10000
            Return lSerial & "," & (Block(6) >> 4) & "," & Block(0)
        End Function
    End Class
End Namespace
