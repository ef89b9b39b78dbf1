''' <summary>
''' Holds the module-wide delimiter strings and plain data structures, with no logic beyond
''' ParticipantList's Clear and Init methods. Some structures nest others: ParticipantList holds
''' Location entries, each holding PartListFields records; ReportInfo holds PartInfo records;
''' RankingInfo holds RankItemInfo records.
''' </summary>
Module Structures
    'Includes All Structures Used With the Assessment Wiz Program
    Public DEL1 As String = "|smicln|"
    Public DEL2 As String = "|cma|"
    Public DEL3 As String = "|slsh|"

    'Report Questions DataType
    Structure QuesInfo
        Dim Title As String
        Dim CorrectAnswers As String
        Dim RowNumber As Long
    End Structure

    'Participant List DataType
    Structure ParticipantList
        Dim HasParticipants As Boolean
        Dim LocIndex() As String
        Dim Location() As Location
        Dim HeaderIndex As ArrayList
        Dim HeaderNameHash As Hashtable
        Dim HeaderTypes As ArrayList

        ''' <summary>
        ''' Sets every member, including the three header collections, to Nothing, so Init must run
        ''' again before anything is added to HeaderIndex, HeaderNameHash or HeaderTypes. Otherwise
        ''' those calls fail with a NullReferenceException.
        ''' </summary>
        Public Sub Clear()
            Me.HasParticipants = False
            Me.LocIndex = Nothing
            Me.Location = Nothing
            Me.HeaderIndex = Nothing
            Me.HeaderNameHash = Nothing
            Me.HeaderTypes = Nothing
        End Sub

        ''' <summary>
        ''' Creates only the three header collections. HasParticipants and the LocIndex and Location
        ''' arrays keep their current values, so those arrays must be sized separately before use.
        ''' </summary>
        Public Sub Init()
            Me.HeaderIndex = New ArrayList
            Me.HeaderNameHash = New Hashtable
            Me.HeaderTypes = New ArrayList
        End Sub

    End Structure

    Structure Location
        Dim Participant() As PartListFields
        Dim UnitIDIndex() As Integer
    End Structure

    Structure PartListFields
        Dim Pfields() As String
        Dim UnitID As String
        Dim FirstName As String
        Dim LastName As String
        Dim ID As String
        Dim PID As String
    End Structure

    Structure SortInfo
        Dim Total As Long
        Dim Data() As String
    End Structure

    'Report Questions DataType
    Structure DemoInfo
        Dim Question As String
        Dim AnswerCnt As Long
        Dim Answers() As String
        Dim Responses As String
    End Structure

    'CrossTabulatuion Info
    Structure CrossInfo
        Dim Responses() As Long
        Dim DemoTotals() As Long
        Dim DemoAnsCount As Long
        Dim QuesAnsCount As Long
    End Structure

    Structure PartWeights
        Dim Count As Long
        Dim Weight() As Long
    End Structure

    'Response Group Info
    Structure RankingInfo
        Dim RankID As String
        Dim AxisTitles() As String
        Dim AxisScale As Double
        Dim RankItemsCount As Long
        Dim RankItems() As RankItemInfo
        Dim Used As Boolean
    End Structure

    Structure RankItemInfo
        Dim Title As String
        Dim AxisInfo() As Double
    End Structure

    Structure ReportInfo
        Dim QuesCount As Integer
        Dim StartKey As Integer
        Dim EndKey As Integer
        Dim Location As String
        Dim HasResponses As Boolean
        Dim PartResps() As PartInfo
    End Structure

    Structure PartInfo
        Dim CTotal As Integer
        Dim PTotal As Long
        Dim Responses As String
    End Structure
End Module
