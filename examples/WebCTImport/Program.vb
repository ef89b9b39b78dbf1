' Example host of 007_WebCTImports: does the presenting program's part. It shows the WebCT roster
' dialog and prints the "Last,First,KeyPadID," list of the course imported.
Module Program
    <STAThread>
    Sub Main()
        Dim oDialog As New WebCTImports.ImportWebCT()
        oDialog.ShowDialog()
        Console.WriteLine(oDialog.getList())
    End Sub
End Module
