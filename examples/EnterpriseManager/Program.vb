' Example host of 006_EMWiz: does the presenting program's part. It runs the Enterprise Manager
' wizard for the server given as first argument (for instance the SOAP stand-in host) and prints
' the rows it returns, then shows the stripped dialog and prints its list.
Imports EMWiz

Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        Dim sServer As String = If(args.Length > 0, args(0), "")
        Dim sRows(,) As String = New EMMainWiz().ShowWizard(Nothing, sServer)
        If sRows IsNot Nothing Then
            For i As Integer = 0 To sRows.GetLength(0) - 1
                Console.WriteLine(sRows(i, 0) & ": " & sRows(i, 1))
            Next
        End If
        Dim oStripped As New EMStrippedWiz()
        oStripped.ShowDialog()
        Console.WriteLine(oStripped.getList())
    End Sub
End Module
