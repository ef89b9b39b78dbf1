' Example host of 013_TPParticipantListLib: does the presenting program's part. It runs the
' participant-list wizard for two locations, prints the path of the list written, and opens that
' list in the Participant Information Dialog.
Imports TPParticipantListLib

Module Program
    <STAThread>
    Sub Main()
        ' One row per location: name (or "" for auto), first and last device number.
        Dim Locations(1, 2) As String
        Locations(0, 0) = "COM3" : Locations(0, 1) = "1" : Locations(0, 2) = "3"
        Locations(1, 0) = "" : Locations(1, 1) = "1" : Locations(1, 2) = "2"
        Dim sPath As String = New TPParticipantListWizard().ShowWizard(Locations)
        Console.WriteLine(sPath)
        If sPath <> "" Then Call New TPPartInfoDialog().ShowPartInfoDialog(sPath)
    End Sub
End Module
