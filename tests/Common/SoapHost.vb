Imports System.Net
Imports System.Net.Sockets

''' <summary>The SOAP stand-in host (stubs/SoapHost) on a free loopback port, for the tests of the parts that call it.</summary>
Public Class HostFixture
    Implements IDisposable
    Private ReadOnly m_oHost As Process
    Public ReadOnly Property Server As String

    Public Sub New()
        Dim oSocket As New TcpListener(IPAddress.Loopback, 0)
        oSocket.Start()
        Dim iPort As Integer = CType(oSocket.LocalEndpoint, IPEndPoint).Port
        oSocket.Stop()
        Dim sExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "SoapHost", "bin", "Debug", "net48", "SoapHost.exe"))
        m_oHost = Process.Start(New ProcessStartInfo("mono", """" & sExe & """ " & iPort) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        m_oHost.StandardOutput.ReadLine()
        Server = "http://127.0.0.1:" & iPort
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_oHost.HasExited Then m_oHost.Kill()
    End Sub
End Class
