' Builds the demographic-question list and the group table for a report from one session XML
' document. FillDemoInfo first registers header groups and adds each participant's
' "location:unitid" to the groups it belongs to. It then copies every demographic question's text,
' answers and raw responses into NewDemos. It also creates one group per answer and adds the
' devices that chose that answer. Groups.Groups and Groups.GroupIndex are grown together, so a
' name's position in GroupIndex is its slot in Groups.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core
Imports Chilkat
Imports System.Net.Mail
Imports System.Text.RegularExpressions

Partial Public Module ReportingMethods

    ''Demo info - used for filling the info - along with group type info.
    Public Function FillDemoInfo(ByRef NewDemos() As DemoInfo, ByRef XMLDoc As Xml.XmlDocument, ByRef Groups As GroupsStruct) As Boolean
        ' Set per question from its zerobased attribute; it decides whether answer digits start at
        ' 0 or at 1.
        Dim Zero As Boolean
        Dim SplitArray() As String
        Dim StringArray() As String
        Dim DoesTeamGroup As Boolean = False
        Dim TeamHash As New Hashtable

        ''Get Team Groups
        Dim ParticipantsNode As Xml.XmlElement = XMLDoc.DocumentElement.SelectSingleNode("participantlist")
        Dim tempNode As Xml.XmlElement = ParticipantsNode.SelectSingleNode("headeritems")
        Dim xmlNode As Xml.XmlElement
        Dim AnswerNode As Xml.XmlElement
        Dim tempString As String
        Dim LocationString As String
        If tempNode IsNot Nothing Then
            For Each xmlNode In tempNode.ChildNodes
                ' Only header items whose type attribute is exactly "group" become groups; their
                ' text is the name later matched against participants' group name attributes.
                If Not xmlNode.GetAttribute("type") <> "group" Then
                    DoesTeamGroup = True
                    ' Groups and GroupIndex are always resized together so that both arrays share
                    ' one index per group.
                    If Groups.Groups Is Nothing Then
                        ReDim Groups.Groups(0)
                        ReDim Groups.GroupIndex(0)
                        Groups.GroupIndex(0) = xmlNode.InnerText
                    Else
                        ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                        ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                        Groups.GroupIndex(UBound(Groups.GroupIndex)) = xmlNode.InnerText
                    End If
                End If
            Next
        End If

        Dim ParticipantCount As Integer

        tempNode = ParticipantsNode.SelectSingleNode("participants")
        ' The upper bound equals the participant count, so the array has one spare slot beyond the
        ' last participant.
        If tempNode IsNot Nothing Then ReDim Groups.Attended(tempNode.ChildNodes.Count)
        ParticipantCount = 0
        Dim count As Integer
        Dim count2 As Integer
        Dim testGroups As Integer
        If tempNode IsNot Nothing Then
            For Each xmlNode In tempNode.ChildNodes
                For Each SubNode As Xml.XmlElement In xmlNode.ChildNodes
                    If SubNode.Name = "group" Then
                        ' Under Option Strict Off the element text is converted to Boolean, so
                        ' only a membership flag such as "True" or a non-zero number continues.
                        If SubNode.InnerText Then
                            ' Returns -1 when no header groups exist, so membership is then
                            ' ignored instead of searching a Nothing array.
                            testGroups = If(Groups.GroupIndex Is Nothing, -1, Array.IndexOf(Groups.GroupIndex, SubNode.GetAttribute("name")))
                            Try
                                ' Attended holds one slot per participant, in document order.
                                If xmlNode.HasAttribute("attendance") Then
                                    Groups.Attended(ParticipantCount) = xmlNode.GetAttribute("attendance")
                                End If
                            Catch

                            End Try
                            If testGroups <> -1 Then
                                If Groups.Groups(testGroups).LocDevice Is Nothing Then
                                    ReDim Preserve Groups.Groups(testGroups).LocDevice(0)
                                    ' Line breaks are stripped from the location so the stored
                                    ' "location:unitid" key stays on one line.
                                    Groups.Groups(testGroups).LocDevice(0) = xmlNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "") & ":" & xmlNode.GetAttribute("unitid")
                                Else
                                    ReDim Preserve Groups.Groups(testGroups).LocDevice(UBound(Groups.Groups(testGroups).LocDevice) + 1)
                                    Groups.Groups(testGroups).LocDevice(UBound(Groups.Groups(testGroups).LocDevice)) = xmlNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "") & ":" & xmlNode.GetAttribute("unitid")
                                End If
                            End If

                        End If
                    End If
                Next
                ' Counted for every participant, whatever its groups, so ParticipantCount stays
                ' aligned with the Attended slots.
                ParticipantCount += 1
            Next
        End If
        ''Done with Team Checks
        ParticipantsNode = XMLDoc.DocumentElement.SelectSingleNode("questions")
        If ParticipantsNode IsNot Nothing Then
            Dim DemoCount As Integer

            DemoCount = 0
            For Each xmlNode In ParticipantsNode.ChildNodes
                ' A missing or empty attribute means one-based; any other value is converted to
                ' Boolean.
                If xmlNode.HasAttribute("zerobased") Then
                    If xmlNode.GetAttribute("zerobased") <> "" Then
                        Zero = xmlNode.GetAttribute("zerobased")
                    Else
                        Zero = False
                    End If
                Else
                    Zero = False
                End If
                ' A question counts as demographic by type "D" or a demo attribute of "true" in
                ' any case; either one makes the function return True.
                If xmlNode.GetAttribute("type") = "D" OrElse xmlNode.GetAttribute("demo").ToUpper = "TRUE" Then
                    FillDemoInfo = True
                    ReDim Preserve NewDemos(DemoCount)
                    NewDemos(DemoCount).Question = xmlNode.SelectSingleNode("text").InnerText
                    Dim AnswerCount As Integer
                    Dim ResponseNode As Xml.XmlElement
                    Dim ResponsesNode As Xml.XmlElement

                    AnswerCount = 0
                    tempNode = xmlNode.SelectSingleNode("answers")
                    For Each AnswerNode In tempNode
                        ReDim Preserve NewDemos(DemoCount).Answers(AnswerCount)
                        NewDemos(DemoCount).Answers(AnswerCount) = AnswerNode.SelectSingleNode("text").InnerText
                        tempString = AnswerNode.SelectSingleNode("text").InnerText
                        ' For one-based questions the count is raised before the responses are
                        ' scanned. The first answer is stored at index 0 but matched as digit 1,
                        ' and the tenth wraps to digit 0. Zero-based questions raise it only after
                        ' the scan.
                        If Not Zero Then
                            AnswerCount += 1
                        End If
                        If Zero = False AndAlso AnswerCount = 10 Then
                            AnswerCount = 0
                        End If
                        ' Every answer becomes a group named by its text, so respondents can be
                        ' reported by their demographic choice.
                        If Groups.Groups Is Nothing Then
                            ReDim Groups.Groups(0)
                            ReDim Groups.GroupIndex(0)
                            Groups.GroupIndex(0) = AnswerNode.SelectSingleNode("text").InnerText
                        Else
                            testGroups = Array.IndexOf(Groups.GroupIndex, AnswerNode.SelectSingleNode("text").InnerText)
                            If testGroups = -1 Then
                                ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                                ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                                Groups.GroupIndex(UBound(Groups.GroupIndex)) = AnswerNode.SelectSingleNode("text").InnerText
                            Else
                                ' A name clash gets a numeric suffix starting at the question's
                                ' one-based position. For example, "Yes" already taken while
                                ' DemoCount is 0 tries "Yes1", then "Yes2", until the name is
                                ' unused. tempString keeps the suffixed name for the device lookup
                                ' below.
                                Dim x As Integer = DemoCount + 1
                                Do Until testGroups = -1

                                    testGroups = Array.IndexOf(Groups.GroupIndex, AnswerNode.SelectSingleNode("text").InnerText & x)
                                    If testGroups <> -1 Then
                                        x = x + 1
                                    End If
                                Loop
                                ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                                ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                                Groups.GroupIndex(UBound(Groups.GroupIndex)) = AnswerNode.SelectSingleNode("text").InnerText & x
                                tempString = tempString & x
                            End If
                        End If
                        ResponsesNode = xmlNode.SelectSingleNode("responses")
                        If ResponsesNode IsNot Nothing Then
                            For Each ResponseNode In ResponsesNode.ChildNodes
                                If ResponseNode.Name = "response" Then

                                    ' The start attribute is the unit id of the first device in
                                    ' this response record.
                                    count2 = ResponseNode.GetAttribute("start")
                                    LocationString = ResponseNode.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                                    SplitArray = Split(ResponseNode.InnerText, ",")
                                    ' The fourth comma-separated field holds one
                                    ' semicolon-separated entry per device, in unit order from the
                                    ' start id.
                                    StringArray = Split(SplitArray(3), ";")

                                    For count = 0 To UBound(StringArray)
                                        For count0 As Integer = 0 To Len(StringArray(count)) - 1
                                            ' Each character of a device's entry is compared with
                                            ' the current answer digit. Every matching digit
                                            ' appends that device once more to the answer's group.
                                            If IsNumeric(StringArray(count).Substring(count0, 1)) AndAlso StringArray(count).Substring(count0, 1) = AnswerCount Then
                                                testGroups = Array.IndexOf(Groups.GroupIndex, tempString)
                                                If testGroups <> -1 Then
                                                    If Groups.Groups(testGroups).LocDevice Is Nothing Then
                                                        ReDim Preserve Groups.Groups(testGroups).LocDevice(0)
                                                        ' Addition binds tighter than concatenation, so
                                                        ' start 100 with entry index 2 gives "location:102",
                                                        ' which matches the participant key format.
                                                        Groups.Groups(testGroups).LocDevice(0) = LocationString & ":" & count2 + count
                                                    Else
                                                        ReDim Preserve Groups.Groups(testGroups).LocDevice(UBound(Groups.Groups(testGroups).LocDevice) + 1)
                                                        Groups.Groups(testGroups).LocDevice(UBound(Groups.Groups(testGroups).LocDevice)) = LocationString & ":" & count2 + count
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next
                                End If
                            Next
                        End If
                        If Zero Then
                            AnswerCount += 1
                        End If
                    Next

                    ' The counter is reused as the index for the raw response strings, which are
                    ' kept in document order.
                    AnswerCount = 0
                    ''Responses
                    tempNode = xmlNode.SelectSingleNode("responses")
                    If tempNode IsNot Nothing Then
                        For Each AnswerNode In tempNode
                            If AnswerNode.Name = "response" Then
                                ReDim Preserve NewDemos(DemoCount).Responses(AnswerCount)
                                NewDemos(DemoCount).Responses(AnswerCount) = AnswerNode.InnerText
                                AnswerCount += 1
                            End If
                        Next
                    End If
                    DemoCount += 1
                End If
            Next
        End If
        ' Header groups alone also make the result True; with neither groups nor demographic
        ' questions the function keeps its default of False.
        If DoesTeamGroup Then FillDemoInfo = True
        ParticipantsNode = Nothing
        tempNode = Nothing
        xmlNode = Nothing
        AnswerNode = Nothing
    End Function

End Module
