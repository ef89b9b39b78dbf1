''' <summary>
''' These are Structures, so assigning one copies the fields, but array, ArrayList and Hashtable
''' members stay shared between the copies.
''' </summary>
Module Structures

    ''' <summary>
    ''' Each delimiter is a multi-character token, and text split on it must not contain the same
    ''' token.
    ''' </summary>
    Public DEL1 As String = "|smicln|"
    Public DEL2 As String = "|cma|"
    Public DEL3 As String = "|slsh|" 'For questions with "/<Space>" That will screw up forward slash popup

    Public Structure SortInfo
        Dim Total As Long
        Dim Data As String() 'holds Name Responses
    End Structure

    Public Structure DemoInfo
        Dim Question As String
        Dim AnswerCnt As Long
        Dim Answers As String()
        Dim Responses As String ' holds combined name and responses
    End Structure

    Public Structure RankingInfo
        Dim RankID As String 'Format: <ProjectID><QuestionID>
        Dim AxisTitles As String()
        Dim AxisScale As Double
        Dim RankItemsCount As Long 'Number of ranking axes
        Dim RankItems() As RankItemInfo
        Dim Used As Boolean

    End Structure

    Public Structure RankItemInfo
        Dim Title As String 'This is the title of the Rank
        Dim AxisInfo() As Double
    End Structure

    Public Structure QuesInfo
        Dim Title As String
        Dim CorrectAnswers As String
        Dim RowNumber As Long
    End Structure

    Public Structure CrossInfo
        Dim Responses() As Long
        Dim DemoTotals() As Long
        Dim DemoAnsCount As Long
        Dim QuesAnsCount As Long
    End Structure

    Public Structure PartInfo
        Dim CTotal As Integer ' Keep track of number answered correct/incorrect
        Dim PTotal As Long ' Keep track of number answered/percentage answered
        Dim Responses As String

    End Structure

    Public Structure PartListFields
        Dim Pfields As String()
        Dim UnitID As String
        Dim FirstName As String
        Dim LastName As String
        Dim ID As String
        Dim PID As String
    End Structure

    Public Structure Location
        Dim Participant() As PartListFields
        Dim UnitIDIndex() As Integer 'This ties the UnitID to the Participant Index
    End Structure

    Public Structure ParticipantList
        Dim HasParticipants As Boolean
        Dim LocIndex() As String
        Dim Location() As Location
        Dim HeaderIndex As ArrayList
        Dim HeaderNameHash As Hashtable
        Dim HeaderTypes As ArrayList

        ''' <summary>
        ''' Clear and Init change only the variable they are called on. Calling them on a copy, such
        ''' as an element read out of a collection, leaves the original untouched.
        ''' </summary>
        Public Sub Clear()
            HasParticipants = False
            LocIndex = Nothing
            Location = Nothing
            ' After Clear the header collections are Nothing, so Init must run before headers are
            ' added again.
            HeaderIndex = Nothing
            HeaderNameHash = Nothing
            HeaderTypes = Nothing
        End Sub

        ''' <summary>
        ''' Init creates only the header collections. LocIndex and Location stay Nothing until
        ''' arrays are assigned, and HasParticipants stays False.
        ''' </summary>
        Public Sub Init()
            HeaderIndex = New ArrayList
            HeaderNameHash = New Hashtable
            HeaderTypes = New ArrayList
        End Sub
    End Structure

    Public Structure PartWeights
        Dim Count As Long
        Dim Weight() As Long
    End Structure

    Public Structure ReportInfo
        ' This is used to store Location information within the reporting
        Dim QuesCount As Integer
        Dim StartKey As Integer  'This is the start key for Keypad response tracking
        Dim EndKey As Integer 'This is end key for keypad response tracking
        Dim Location As String
        Dim HasResponses As Boolean
        Dim PartResps() As PartInfo
    End Structure
End Module
