' Stand-in for Outlook (Microsoft.Office.Interop.Outlook), a host program that can't be had here.
' A mail item keeps its recipients, attachments and subject. Send sends it through System.Net.Mail into a
' pickup folder, as a mail server would take it: the folder named by the environment variable
' OUTLOOK_PICKUP_FOLDER, else "Outlook stand-in" under the temp folder. Display writes it there too.
Imports System.Net.Mail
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
        Public Sub Send()
            Deliver()
        End Sub
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            Deliver()
        End Sub

        Private Sub Deliver()
            Dim sFolder As String = Environment.GetEnvironmentVariable("OUTLOOK_PICKUP_FOLDER")
            If String.IsNullOrEmpty(sFolder) Then sFolder = IO.Path.Combine(IO.Path.GetTempPath(), "Outlook stand-in")
            IO.Directory.CreateDirectory(sFolder)
            Using msg As New MailMessage()
                msg.From = New MailAddress(Environment.UserName & "@localhost")
                For Each r As Recipient In Recipients
                    msg.To.Add(r.Name)
                Next
                msg.Subject = Subject
                msg.Body = If(Body, "")
                For Each sFile As String In Attachments
                    msg.Attachments.Add(New Attachment(sFile))
                Next
                Using client As New SmtpClient("localhost") With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = sFolder}
                    client.Send(msg)
                End Using
            End Using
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
