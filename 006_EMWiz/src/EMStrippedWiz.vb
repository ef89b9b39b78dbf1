' Logs a user into a license-manager web service, lists the faculty classes it returns, and turns
' the chosen class's roster into one comma-separated string that callers read through getList. The
' constructor reads the last server address from loginfo.xml in the application-data folder. The
' Load handler creates the web-service client that both button handlers share. LogIn_Click fills
' sClasses and the list box, and Import_Click indexes sClasses by the list box's selected index,
' so the two must stay in the same order. After an import, WriteToXML saves the server address
' back to loginfo.xml for the next run.
Imports System.IO
Imports System.Xml

Public Class EMStrippedWiz

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Try
            Dim sTPFolder As String
            sTPFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"

            If Not Directory.Exists(sTPFolder) Then
                Directory.CreateDirectory(sTPFolder)
            End If

            Dim logfile As String = sTPFolder & "loginfo.xml"

            Dim xmlDoc As New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            ' Load throws if the file is missing or malformed; the empty Catch then leaves sServer
            ' empty, so the Server box starts blank.
            xmlDoc.Load(logfile)

            Dim xRoot As XmlNode = xmlDoc.DocumentElement
            ' Only ip elements under a TPEM child of a tplogin root are read; if there are
            ' several, the last one wins.
            If xRoot.Name = "tplogin" Then
                If xRoot.HasChildNodes Then
                    For Each xmlElements As XmlNode In xRoot.ChildNodes
                        If xmlElements.Name = "TPEM" Then
                            If xmlElements.HasChildNodes Then
                                For Each xmlItem As XmlNode In xmlElements.ChildNodes
                                    Select Case xmlItem.Name
                                        Case "ip"
                                            sServer = xmlItem.InnerText
                                    End Select
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Catch readEx As Exception

        End Try

        ' This sits outside the Try, so the box is set even when reading failed.
        Server.Text = sServer

    End Sub

    Private m_oEMI As LicenseManager.LMWebService
    ''' <summary>
    ''' Stays empty until an import builds a list; getList returns it as is.
    ''' </summary>
    Private particList As String = ""
    Public sServer As String = ""

    Private Sub LogIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogIn.Click
        Try
            ' ActiveForm is the application's currently active form and can be Nothing, so each
            ' cursor change is wrapped in an empty Try.
            Me.ActiveForm.Cursor = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        Dim iCounter As Integer
        Dim connected As Boolean

        'Dont use default credentials in case this exe runs on a different machine
        m_oEMI.UseClientCredentials = False
        ' The service address is the Server text with "/tplicman.asmx" appended, so the box should
        ' hold the base path without a trailing slash.
        connected = m_oEMI.ConnectionSettings(TextUName.Text, TextPass.Text, Server.Text & "/tplicman.asmx")
        If (connected) Then
            m_oEMI.UseClientCredentials = True
            Try
                ' Any exception from here on, including a failed class fetch, is reported to the
                ' user as a bad log-in.
                sClasses = m_oEMI.GetFacultyClasses()
                iCounter = 0
                classList.Items.Clear()
                ' EndUpdate sits in Finally so the list redraws even if adding an item throws.
                classList.BeginUpdate()
                Try
                    For iCounter = 0 To sClasses.Length - 1
                        ' Item i shows the class code and name joined by a space and matches
                        ' sClasses(i), which Import_Click relies on.
                        classList.Items.Add(sClasses(iCounter).m_ClassCode & " " & sClasses(iCounter).m_ClassName)
                    Next
                Finally
                    classList.EndUpdate()
                End Try

            Catch ex As Exception
                MsgBox("Your log-in information is incorrect.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "DraleZa")
                Try
                    Me.ActiveForm.Cursor = Cursors.Default
                Catch exy As Exception

                End Try
                Exit Sub
            End Try
        Else
            MsgBox("Your log-in information is incorrect.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "DraleZa")
            Try
                Me.ActiveForm.Cursor = Cursors.Default
            Catch ex As Exception

            End Try
            Exit Sub
        End If
        Try
            ' Import is enabled only on this success path.
            Import.Enabled = True
            Me.ActiveForm.Cursor = Cursors.Default
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Import.Click

        Try
            Me.ActiveForm.Cursor = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        If classList.SelectedItem <> Nothing Then
            Dim hasChild As Boolean

            Dim xmlDoc As New XmlDocument
            Dim xRoot As XmlNode
            Dim xkid As XmlNode
            Dim iCounter As Integer

            Dim fnList() As String
            Dim snList() As String
            Dim intList() As String

            Dim sList As String
            sList = ""

            iCounter = 0

            xmlDoc.XmlResolver = Nothing
            ' Each child of the roster root that has children of its own becomes one entry.
            xmlDoc.LoadXml(m_oEMI.GetRoster(sClasses(classList.SelectedIndex).m_ClassCode))
            xRoot = xmlDoc.DocumentElement
            hasChild = xRoot.HasChildNodes
            If (hasChild = True) Then
                Dim grandKid As XmlNode
                For Each xkid In xRoot.ChildNodes
                    hasChild = xkid.HasChildNodes
                    If (hasChild = True) Then
                        ' The three arrays grow together by one per entry; a field missing from an
                        ' entry stays Nothing and is concatenated as an empty string.
                        ReDim Preserve snList(iCounter)
                        ReDim Preserve fnList(iCounter)
                        ReDim Preserve intList(iCounter)
                        For Each grandKid In xkid.ChildNodes
                            Select Case grandKid.Name
                                Case "Device"
                                    intList(iCounter) = grandKid.InnerText
                                Case "LastName"
                                    snList(iCounter) = grandKid.InnerText
                                Case "FirstName"
                                    fnList(iCounter) = grandKid.InnerText
                            End Select
                        Next
                        iCounter += 1
                    End If
                Next
            End If

            'Here's where the list gets built
            Dim counter As Integer
            counter = 0

            For counter = 0 To iCounter - 1
                ' Each entry adds last name, first name and device, each followed by a comma, e.g.
                ' entries (Smith, Ann, 12) and (Lee, Bo, 7) give "Smith,Ann,12,Lee,Bo,7,".
                sList &= snList(counter) & "," & fnList(counter) & "," & intList(counter) & ","
            Next
            particList = sList
        Else
            MsgBox("You must check at least one class to continue.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "DraleZa")
        End If

        Try
            Me.ActiveForm.Cursor = Cursors.Default
        Catch ex As Exception

        End Try
        ' This runs even when no class was selected, so the form closes after the warning and
        ' particList keeps its previous value.
        WriteToXML()

        Close()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub EMStrippedWiz_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oEMI = New LicenseManager.LMWebService
    End Sub

    Private sClasses() As LicenseManager.FacultyClass
    Public Function getList() As String
        Return particList
    End Function

    ''' <summary>
    ''' Saves the current Server text as the ip under TPEM in loginfo.xml, rebuilding the file if it
    ''' cannot be loaded.
    ''' </summary>
    Public Function WriteToXML()

        Try
            Dim sTPFolder As String
            sTPFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"

            If Not Directory.Exists(sTPFolder) Then
                Directory.CreateDirectory(sTPFolder)
            End If

            Dim logfile As String = sTPFolder & "loginfo.xml"

            Dim xmlDoc As New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            Try
                xmlDoc.Load(logfile)
                'append to loginfo.xml
                If Not (xmlDoc.DocumentElement.SelectSingleNode("TPEM") Is Nothing) Then
                    xmlDoc.DocumentElement.RemoveChild(xmlDoc.DocumentElement.SelectSingleNode("TPEM"))
                End If

                Dim relNode As XmlNode
                relNode = xmlDoc.CreateElement("TPEM")

                Dim relIP As XmlNode
                relIP = xmlDoc.CreateElement("ip")
                relIP.InnerText = Server.Text
                relNode.AppendChild(relIP)

                xmlDoc.DocumentElement.AppendChild(relNode)

                xmlDoc.Save(logfile)

            Catch fileex As Exception
                'create a new logfile.
                Dim xml As String = ""
                ' Escape turns characters such as & and < in the server text into entities so the
                ' new document parses.
                xml = "<tplogin><TPEM><ip>" & System.Security.SecurityElement.Escape(Server.Text) & "</ip></TPEM></tplogin>"
                xmlDoc.LoadXml(xml)

                ' With no encoding given, XmlTextWriter writes UTF-8.
                Dim writer As XmlTextWriter = New XmlTextWriter(logfile, Nothing)
                writer.Formatting = Formatting.None

                xmlDoc.Save(writer)
                writer.WriteEndDocument()
                writer.Close()
                writer = Nothing

            End Try


        Catch ex As Exception
            ' Reached only if the fallback write fails too, for example when the folder cannot be
            ' created.
            MsgBox("Error Writing Settings File; your settings may have not been saved.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "DraleZa")
        End Try

    End Function

End Class
