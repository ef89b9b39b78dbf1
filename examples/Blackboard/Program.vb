' Example host of 004_BlackboardWiz: does the presenting program's part. It shows the course-roster
' wizard for the server given as the first argument (e.g. http://127.0.0.1:8088, the SOAP stand-in
' host) and prints the course ID and the "Last,First,Field," list it returns.
Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        Dim sRoster(,) As String = New BlackboardWiz.BlkBrdWiz().ShowWizard(Nothing, If(args.Length > 0, args(0), ""))
        If sRoster Is Nothing Then
            Console.WriteLine("Cancelled")
        Else
            Console.WriteLine(sRoster(0, 0))
            Console.WriteLine(sRoster(0, 1))
        End If
    End Sub
End Module
