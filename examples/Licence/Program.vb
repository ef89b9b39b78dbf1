' Example host of 008_ZaltaRo: does the presenting program's part. It asks the licence of the
' response device (the device stand-in), prints it, then runs the activation wizard and prints
' the licence again.
Imports ResponsiveInnovations

Module Program
    Sub Print(ByVal oLicence As ZaltaRo.ZaltaRo)
        Console.WriteLine("Activated: " & oLicence.LicenseActivated & ", capacity " & oLicence.Capacity & ", restriction " & oLicence.DeviceRestriction & ", code " & oLicence.LicenseCode)
    End Sub

    <STAThread>
    Sub Main()
        Dim oLicence As New ZaltaRo.ZaltaRo(New RIDevice())
        Print(oLicence)
        Console.WriteLine("Activation: " & oLicence.ActivateLicense())
        Print(oLicence)
    End Sub
End Module
