Imports System.IO.Compression

''' <summary>Session files for the tests of the parts that read them (shared by the test projects).</summary>
Public Module SessionFile
    ''' <summary>Writes a session file (.tpz): a zip holding a test session (Data/TPSession.xml by default) as TPSession.xml.</summary>
    Public Function MakeSession(ByVal sFile As String, Optional ByVal sData As String = "TPSession.xml") As String
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        If File.Exists(sFile) Then File.Delete(sFile)
        Using z As ZipArchive = ZipFile.Open(sFile, ZipArchiveMode.Create)
            z.CreateEntryFromFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", sData), "TPSession.xml")
        End Using
        Return sFile
    End Function
End Module
