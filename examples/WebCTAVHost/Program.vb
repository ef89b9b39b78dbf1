' Example host of 001_WebCTAVWiz: does the presenting program's part. It makes the session folders
' the program keeps in Documents, then shows the wizard once without and once with a current
' session. Its results are the .tpp files it saves, the gradebook column and the mails it sends.
Imports System.IO

Module Program
    <STAThread>
    Sub Main()
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa", "Sessions", "Backup"))
        Dim oWizard As New WebCTAVWiz.WebCTExp(False)
        oWizard.showWizard()
        oWizard = New WebCTAVWiz.WebCTExp(True)
        oWizard.showWizard()
    End Sub
End Module
