' Example host of 002_WebCTWizard: does the presenting program's part. It shows the WebCT wizard
' (roster import, grade export or device ID upload) and prints the rows it returns: for an
' import, each class with its "Last,First,KeyPadID," roster.
Module Program
    <STAThread>
    Sub Main()
        Dim sRows(,) As String = New WebCT_Wizard.WebCTWiz().ShowWizard()
        If sRows Is Nothing Then Return
        For i As Integer = 0 To sRows.GetLength(0) - 1
            Console.WriteLine(sRows(i, 0) & ": " & sRows(i, 1))
        Next
    End Sub
End Module
