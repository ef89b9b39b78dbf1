' Example host of 013_TPParticipantListLib: does the presenting program's part. With no argument
' it runs the participant-list wizard for two locations (the wizard opens the new list in the
' Participant Information Dialog) and prints the path of the list written; given the path of a
' .tpp list, it opens that list in the Participant Information Dialog.
Imports TPParticipantListLib

Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        If args.Length > 0 Then
            Call New TPPartInfoDialog().ShowPartInfoDialog(args(0))
            Exit Sub
        End If
        ' One row per location: name (or "" for auto), first and last device number.
        Dim Locations(1, 2) As String
        Locations(0, 0) = "COM3" : Locations(0, 1) = "1" : Locations(0, 2) = "3"
        Locations(1, 0) = "" : Locations(1, 1) = "1" : Locations(1, 2) = "2"
        Console.WriteLine(New TPParticipantListWizard().ShowWizard(Locations))
    End Sub
End Module
