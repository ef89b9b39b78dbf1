' Example host of 011_TPResponseDeviceWizard: does the presenting program's part. It creates the
' device stand-in and the wizard (no Enterprise Manager), shows the setup, polls one standard
' slide, hands the keypad presses it reads from standard input ("keypadID key" lines) to the
' first receiver of the stand-in, ends polling at an empty line, prints GetResponses() and ends.
' An optional argument sets the vPad listening port (<localport> of responsedevices.xml).
Imports System.IO
Imports System.Windows.Forms
Imports ResponsiveInnovations
Imports TPResponseDeviceWizard

Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        If args.Length > 0 Then SetvPadPort(CInt(args(0)))
        Dim oDevice As New RIDevice()
        Dim oWizard As New TPRespDeviceWiz(oDevice, Nothing, False, "", True, "")
        AddHandler oWizard.NewResponse, Sub(sLoc, iNum, sResp, sID) Console.WriteLine("Response " & sLoc & " #" & iNum & ": " & sResp)
        Console.WriteLine("Capacity: " & oWizard.License)
        oWizard.ShowSetup()
        Console.WriteLine("Cancelled: " & oWizard.Cancelled)
        oWizard.StartPolling(TPRespDeviceWiz.SlideTypes.Standard)
        Dim sLine As String = Console.ReadLine()
        While Not String.IsNullOrEmpty(sLine)
            Dim a() As String = sLine.Split(" "c)
            oDevice.Press(0, a(0), a(1))
            Application.DoEvents()
            sLine = Console.ReadLine()
        End While
        oWizard.EndPolling()
        Console.WriteLine(String.Join(Environment.NewLine, oWizard.GetResponses()))
        oWizard.DisconnectVPads()
        ' The vPad host listens again after the disconnect and its threads keep the process alive:
        ' End it as a host program's End does.
        End
    End Sub

    Sub SetvPadPort(ByVal iPort As Integer)
        Dim sFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa")
        Dim sFile As String = Path.Combine(sFolder, "responsedevices.xml")
        Dim xDoc As New Xml.XmlDocument()
        If File.Exists(sFile) Then xDoc.Load(sFile) Else xDoc.LoadXml("<settings/>")
        Dim xPort As Xml.XmlNode = xDoc.DocumentElement.SelectSingleNode("localport")
        If xPort Is Nothing Then xPort = xDoc.DocumentElement.AppendChild(xDoc.CreateElement("localport"))
        xPort.InnerText = iPort.ToString()
        Directory.CreateDirectory(sFolder)
        xDoc.Save(sFile)
    End Sub
End Module
