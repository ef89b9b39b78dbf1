Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The SOAP stand-in host (stubs/SoapHost) on a free loopback port, for the tests of the parts that
''' call it. The host reads and writes a copy of its data files in a folder of the run (Data), never
''' the site's own.
''' </summary>
Public Class HostFixture
    Implements IDisposable
    Private ReadOnly m_oHost As Process
    Private ReadOnly m_sSite As String
    Public ReadOnly Property Server As String
    ''' <summary>The run's copy of the stand-ins' data files, and the folder of the building block's exports.</summary>
    Public ReadOnly Property Data As String = Path.Combine(Path.GetTempPath(), "soaphost-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim oSocket As New TcpListener(IPAddress.Loopback, 0)
        oSocket.Start()
        Dim iPort As Integer = CType(oSocket.LocalEndpoint, IPEndPoint).Port
        oSocket.Stop()
        Dim sExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "SoapHost", "bin", "Debug", "net48", "SoapHost.exe"))
        m_sSite = Path.Combine(Path.GetDirectoryName(sExe), "web")
        NewData()
        Dim psi As New ProcessStartInfo("mono", """" & sExe & """ " & iPort) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        For Each s As String() In {({"EM_DATA_FILE", "em-data.xml"}), ({"BB_DATA_FILE", "bb-data.xml"}), ({"BBTP_DATA_FILE", "bbtp-data.xml"}), ({"WEBCT_DATA_FILE", "webct-data.xml"}), ({"BBTP_EXPORT_DIR", "exports"})}
            psi.EnvironmentVariables(s(0)) = Path.Combine(Data, s(1))
        Next
        m_oHost = Process.Start(psi)
        m_oHost.StandardOutput.ReadLine()
        Server = "http://127.0.0.1:" & iPort
    End Sub

    ''' <summary>Copies the site's data files into Data afresh, for a test that starts from them.</summary>
    Public Sub NewData()
        Directory.CreateDirectory(Data)
        For Each sFile As String In Directory.GetFiles(m_sSite, "*.xml")
            File.Copy(sFile, Path.Combine(Data, Path.GetFileName(sFile)), True)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_oHost.HasExited Then m_oHost.Kill()
        Directory.Delete(Data, True)
    End Sub
End Class
