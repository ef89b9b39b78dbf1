' Matches an answer value against a keyword list after restoring escaped separators, and counts
' the distinct response locations in a survey XML document. The two functions share no state and
' can be called in any order.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Windows.Forms


Partial Public Module ReportingMethods


#Region "Locations"

#Region "Keywords"
    Public Function CheckKeywords(ByRef Keywords() As String, ByVal Value As String) As Boolean
        ' Both the single-character markers and the pipe-wrapped tokens become semicolon, comma or
        ' slash, so "A|cma|B" can match keyword "A,B".
        Value = Replace(Value, "¤", ";")
        Value = Replace(Value, "§", ",")
        Value = Replace(Value, "¬", "/")
        Value = Replace(Value, "|smicln|", ";")
        Value = Replace(Value, "|cma|", ",")
        Value = Replace(Value, "|slsh|", "/")

        ' An empty Keywords array gives UBound -1, so the loop is skipped and the result is False.
        For tCount As Integer = 0 To UBound(Keywords)
            ' Case, inner spaces and outer whitespace are ignored, so " new york" equals
            ' "NEWYORK"; an empty or Nothing Value never matches.
            If Value <> Nothing AndAlso Value.Trim.ToUpper.Replace(" ", "") = Keywords(tCount).Trim.ToUpper.Replace(" ", "") Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Private core functions"
    ''' <summary>
    ''' Return the number of locations recorded in selected answers
    ''' </summary>
    Private Function ReturnNumOfLocs(ByRef XMLdoc As XmlDocument) As Integer
        Dim questions As XmlElement = XMLdoc.DocumentElement.SelectSingleNode("questions")
        Dim locNodeList As List(Of String) = New List(Of String)
        For Each question As XmlElement In questions.ChildNodes
            If question.Name = "question" Then
                For Each Children As XmlElement In question.ChildNodes
                    If Children.Name = "responses" Then
                        For Each locnode As XmlElement In Children.ChildNodes
                            ' Responses A, B, A count as 2; a response without a location
                            ' attribute contributes one empty-string entry.
                            If locnode.Name = "response" AndAlso Not locNodeList.Contains(locnode.GetAttribute("location")) Then locNodeList.Add(locnode.GetAttribute("location"))
                        Next
                    End If
                Next
            End If
        Next
        Return locNodeList.Count
    End Function
#End Region

#End Region

End Module
