' Stand-in for Outlook (Microsoft.Office.Interop.Outlook), a host program that can't be had here.
' A mail item keeps its recipients, attachments and subject; Send and Display record that they were asked for.
Namespace Microsoft.Office.Interop.Outlook
    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Class Application
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New MailItem()
        End Function
    End Class

    Public Class MailItem
        Public ReadOnly Property Recipients As New Recipients()
        Public ReadOnly Property Attachments As New Attachments()
        Public Property Subject As String
        Public Property Body As String
        Public Property Sent As Boolean
        Public Property Displayed As Boolean
        Public Sub Send()
            Sent = True
        End Sub
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            Displayed = True
        End Sub
    End Class

    Public Class Recipients
        Inherits List(Of Recipient)
        Public Overloads Function Add(ByVal Name As String) As Recipient
            Dim r As New Recipient With {.Name = Name.Trim()}
            MyBase.Add(r)
            Return r
        End Function
        ' A recipient resolves when it reads as a mail address.
        Public Function ResolveAll() As Boolean
            Return Me.TrueForAll(Function(r) r.Resolve())
        End Function
    End Class

    Public Class Recipient
        Public Property Name As String
        Public Property Resolved As Boolean
        Public Function Resolve() As Boolean
            Resolved = System.Text.RegularExpressions.Regex.IsMatch(Name, "^[^@\s]+@[^@\s]+$")
            Return Resolved
        End Function
    End Class

    Public Class Attachments
        Inherits List(Of String)
        Public Overloads Function Add(ByVal Source As Object) As String
            MyBase.Add(CStr(Source))
            Return CStr(Source)
        End Function
    End Class
End Namespace
