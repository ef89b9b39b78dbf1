' The loopback host of the SOAP stand-in servers (ASMX services in web/): an HttpListener on
' 127.0.0.1 that hands each request to Mono's ASP.NET runtime. Its port is the first argument or
' the environment variable SOAPHOST_PORT (default 8088).
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Web.Hosting

Namespace SoapHost
    Module Program
        Sub Main(ByVal args() As String)
            Dim sPort As String = If(args.Length > 0, args(0), Environment.GetEnvironmentVariable("SOAPHOST_PORT"))
            If String.IsNullOrEmpty(sPort) Then sPort = "8088"
            Dim sWeb As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "web")
            ' The runtime loads the host and the services from the bin folder of the site.
            Directory.CreateDirectory(Path.Combine(sWeb, "bin"))
            For Each sFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
                File.Copy(sFile, Path.Combine(sWeb, "bin", Path.GetFileName(sFile)), True)
            Next
            ' The runtime looks for the services among the .dll files of bin.
            File.Copy(GetType(AsmxHost).Assembly.Location, Path.Combine(sWeb, "bin", "SoapHost.dll"), True)
            Dim oHost As AsmxHost = CType(ApplicationHost.CreateApplicationHost(GetType(AsmxHost), "/", sWeb), AsmxHost)
            Dim oListener As New HttpListener()
            oListener.Prefixes.Add("http://127.0.0.1:" & sPort & "/")
            oListener.Start()
            Console.WriteLine("Listening on http://127.0.0.1:" & sPort & "/")
            Do
                Dim ctx As HttpListenerContext = oListener.GetContext()
                Try
                    Dim oBody As New MemoryStream()
                    ctx.Request.InputStream.CopyTo(oBody)
                    Dim iStatus As Integer = 200, sType As String = ""
                    ' The building-block service is reached at any path that ends in /bbtp.
                    Dim sPath As String = If(ctx.Request.Url.AbsolutePath.EndsWith("/bbtp"), "/bbtp.asmx", ctx.Request.Url.AbsolutePath)
                    ' The course server's services have no extension either.
                    If sPath.StartsWith("/webct/axis/") AndAlso Not sPath.EndsWith(".asmx") Then sPath &= ".asmx"
                    Dim bOut() As Byte = oHost.Process(sPath, ctx.Request.Url.Query.TrimStart("?"c), ctx.Request.HttpMethod, ctx.Request.ContentType, ctx.Request.Headers("SOAPAction"), oBody.ToArray(), iStatus, sType)
                    ctx.Response.StatusCode = iStatus
                    If sType <> "" Then ctx.Response.ContentType = sType
                    ctx.Response.OutputStream.Write(bOut, 0, bOut.Length)
                Catch ex As Exception
                    Console.WriteLine(ex)
                    ctx.Response.StatusCode = 500
                End Try
                ctx.Response.Close()
            Loop
        End Sub
    End Module

    ''' <summary>The stand-ins' data: the file or folder a setting names, else the one of that name in the site.</summary>
    Friend Module SiteData
        Function SitePath(ByVal sVariable As String, ByVal sName As String) As String
            Dim sPath As String = Environment.GetEnvironmentVariable(sVariable)
            Return If(String.IsNullOrEmpty(sPath), HttpContext.Current.Server.MapPath("~/" & sName), sPath)
        End Function

        Function SiteXml(ByVal sVariable As String, ByVal sName As String) As Xml.XmlDocument
            Dim doc As New Xml.XmlDocument()
            doc.Load(SitePath(sVariable, sName))
            Return doc
        End Function
    End Module

    ''' <summary>Runs one request in the site's application domain.</summary>
    Public Class AsmxHost
        Inherits MarshalByRefObject

        Public Function Process(ByVal sPath As String, ByVal sQuery As String, ByVal sVerb As String, ByVal sContentType As String, ByVal sSoapAction As String, ByVal bBody() As Byte, ByRef iStatus As Integer, ByRef sResponseType As String) As Byte()
            Dim wr As New Request(sPath, sQuery, sVerb, sContentType, sSoapAction, bBody)
            HttpRuntime.ProcessRequest(wr)
            wr.Done.WaitOne(30000)
            iStatus = wr.Status
            sResponseType = wr.ResponseType
            Return wr.Output.ToArray()
        End Function

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

    ''' <summary>A request as the runtime reads it, and its response.</summary>
    Friend Class Request
        Inherits SimpleWorkerRequest
        Private ReadOnly m_sVerb, m_sContentType, m_sSoapAction, m_sPath As String
        Private ReadOnly m_bBody() As Byte
        Public ReadOnly Output As New MemoryStream()
        Public ReadOnly Done As New Threading.ManualResetEvent(False)
        Public Status As Integer = 200
        Public ResponseType As String = ""

        Public Sub New(ByVal sPath As String, ByVal sQuery As String, ByVal sVerb As String, ByVal sContentType As String, ByVal sSoapAction As String, ByVal bBody() As Byte)
            MyBase.New(sPath.TrimStart("/"c), sQuery, TextWriter.Null)
            m_sPath = sPath : m_sVerb = sVerb : m_sContentType = sContentType : m_sSoapAction = sSoapAction : m_bBody = bBody
        End Sub

        ''' <summary>
        ''' SimpleWorkerRequest always answers GET; this returns the listener's verb, so a SOAP POST
        ''' reaches the runtime as a POST.
        ''' </summary>
        Public Overrides Function GetHttpVerbName() As String
            Return m_sVerb
        End Function
        Public Overrides Function GetUriPath() As String
            Return m_sPath
        End Function
        Public Overrides Function GetFilePath() As String
            Return m_sPath
        End Function
        ' No path info, or the runtime takes the HttpPost protocol instead of SOAP.
        Public Overrides Function GetPathInfo() As String
            Return ""
        End Function
        ''' <summary>
        ''' SimpleWorkerRequest preloads no body; here the whole body the listener read is handed
        ''' over at once and declared complete.
        ''' </summary>
        Public Overrides Function GetPreloadedEntityBody() As Byte()
            Return m_bBody
        End Function
        Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
            Return True
        End Function
        Public Overrides Function GetTotalEntityBodyLength() As Integer
            Return m_bBody.Length
        End Function
        Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
            If index = HeaderContentType Then Return m_sContentType
            If index = HeaderContentLength Then Return m_bBody.Length.ToString()
            Return MyBase.GetKnownRequestHeader(index)
        End Function
        Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
            If String.Equals(name, "SOAPAction", StringComparison.OrdinalIgnoreCase) Then Return m_sSoapAction
            Return Nothing
        End Function
        Public Overrides Function GetUnknownRequestHeaders() As String()()
            If m_sSoapAction Is Nothing Then Return New String()() {}
            Return New String()() {New String() {"SOAPAction", m_sSoapAction}}
        End Function
        ''' <summary>
        ''' SimpleWorkerRequest drops the status and response headers; here the status and content
        ''' type are kept so that Process can copy them to the listener's response.
        ''' </summary>
        Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
            Status = statusCode
        End Sub
        Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
            If index = HeaderContentType Then ResponseType = value
        End Sub
        ''' <summary>
        ''' SimpleWorkerRequest writes the response as characters to its TextWriter; here the bytes
        ''' go unchanged into Output, which Process returns.
        ''' </summary>
        Public Overrides Sub SendResponseFromMemory(ByVal data() As Byte, ByVal length As Integer)
            Output.Write(data, 0, length)
        End Sub
        ''' <summary>
        ''' SimpleWorkerRequest does nothing at the end of a request; here setting Done releases
        ''' Process, which waits on it for at most 30 seconds.
        ''' </summary>
        Public Overrides Sub EndOfRequest()
            Done.Set()
        End Sub
    End Class
End Namespace
