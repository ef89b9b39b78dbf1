' Example host of 003_BBBuildingBlockWiz: does the presenting program's part. It makes the session
' folders the program keeps in Documents, then shows the building-block wizard once without and
' once with a current session. Its results are the .tpp files it saves and the server calls.
Imports System.IO

Module Program
    <STAThread>
    Sub Main()
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa", "Sessions", "Backup"))
        Dim oWizard As New BBBuildingBlockWiz.BBBBWiz(False)
        oWizard.showWizard()
        oWizard = New BBBuildingBlockWiz.BBBBWiz(True)
        oWizard.showWizard()
    End Sub
End Module
