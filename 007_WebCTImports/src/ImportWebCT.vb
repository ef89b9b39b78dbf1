' A settings form that loads a saved server name and port from loginfo.xml in the user's
' application data folder, logs in through the WCTLink.WCTImports object and lists the returned
' class names. Importing the selected class stores the returned text for getList, saves the server
' and port back to the same file, and closes the form. Login must succeed before Import is
' enabled.
Imports System
Imports System.Windows.Forms
Imports WCTLink
Imports System.Xml
Imports System.IO

Public Class ImportWebCT

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim strAppPath As String
        Dim strCfgPath As String
        Dim oXMLDoc As XmlDocument
        Dim oRoot As XmlNode
        Dim oServiceNode As XmlNode
        Dim oDetailNode As XmlNode
        ' Any failure here, such as a missing file or bad XML, is swallowed. The text boxes then
        ' start empty.
        Try
            strAppPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            If IO.Directory.Exists(strAppPath) = False Then IO.Directory.CreateDirectory(strAppPath)
            strCfgPath = strAppPath & "loginfo.xml"
            oXMLDoc = New XmlDocument
            oXMLDoc.Load(strCfgPath)
            oRoot = oXMLDoc.DocumentElement
            ' The root must be named tplogin, and only ip and port under the service element are
            ' read. If either appears twice, the last one wins.
            If oRoot.Name = "tplogin" Then
                If oRoot.HasChildNodes = True Then
                    For Each oServiceNode In oRoot.ChildNodes
                        If oServiceNode.Name = "WebCT" Then
                            If oServiceNode.HasChildNodes Then
                                For Each oDetailNode In oServiceNode.ChildNodes
                                    Select Case oDetailNode.Name
                                        Case "ip"
                                            s = oDetailNode.InnerText
                                        Case "port"
                                            p = oDetailNode.InnerText
                                    End Select
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        ' These lines run after the Try so they apply even when loading fails. Unset fields give
        ' empty text boxes.
        Server.Text = s
        PNumber.Text = p
    End Sub

    ''' <summary>
    ''' Holds the text returned by ImportData. It stays empty until Import is clicked, and getList
    ''' exposes it to the caller after the form closes.
    ''' </summary>
    Private particList As String = ""
    Private iDevice As New WCTLink.WCTImports
    ''' <summary>
    ''' These only carry the loaded values from the settings file to the text boxes.
    ''' </summary>
    Private s As String
    Private p As String
    Private Sub LogIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogIn.Click
        ' The button is disabled while the call runs and is re-enabled only for a retryable error.
        LogIn.Enabled = False

        ' Changes with 18311: remove the related error messages from the list by searching for the string
        classList.Items.Remove("Invalid Username and/or Password")
        ' Remove does nothing when the entry is absent. Class names from an earlier successful
        ' login are not removed.
        classList.Items.Remove("Invalid Server Name")

        ' An empty port defaults to 8900.
        Dim pnum As String = PNumber.Text
        If (pnum.Equals("")) Then
            pnum = "8900"
        End If

        Dim line As String

        line = iDevice.LogIn(False, Server.Text, pnum, TextUName.Text, TextPass.Text)

        ' A reply starting with "@&%" is an error. The rest of it is a key into the language
        ' table.
        If (line.Substring(0, 3).Equals("@&%")) Then
            ' The key is shown in the words of the WebCT wizard's language table.
            WebCT_Wizard.Language.InitLanguage()
            line = CStr(WebCT_Wizard.Language.DISPLAYTEXT.Item(line.Substring(3)))
            classList.Items.Add(line)

            ' If the login failed, we don't want to allow the user to try to import.

            ' Changes with 16894: change the check for whether to display the Close button
            If (Not line.Equals("You must be the Designer of at least one course to import data.")) Then
                LogIn.Enabled = True
            End If

        Else

            Dim temp As String
            ' On success the reply is a list of names, each ending in ";". For example, "A;B;"
            ' adds "A", then "B", and leaves an empty string, which ends the loop.
            Do Until line.Equals("")
                temp = line.Substring(0, line.IndexOf(";", 0))
                line = line.Substring(line.IndexOf(";", 0) + 1)
                classList.Items.Add(temp)
            Loop

            Import.Enabled = True
        End If
    End Sub

    Private Sub Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Import.Click
        ' With no selection, the click does nothing.
        If classList.SelectedItem Is Nothing Then Exit Sub
        particList = ""
        particList = iDevice.ImportData(classList.SelectedItem.ToString)
        ' Settings are saved only on import, not on login or close.
        Call WriteToXML()
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Public Function getList() As String
        Return particList
    End Function

    ''' <summary>
    ''' This updates the existing file in place and keeps any other service elements. If loading or
    ''' editing fails, it writes a new file holding only this service.
    ''' </summary>
    Public Sub WriteToXML()
        Dim strAppPath As String
        Dim strCfgPath As String
        Try
            strAppPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            If IO.Directory.Exists(strAppPath) = False Then IO.Directory.CreateDirectory(strAppPath)
            strCfgPath = strAppPath & "loginfo.xml"

            Dim oXMLDoc As New XmlDocument
            Try
                oXMLDoc.Load(strCfgPath)
                ' The old element is removed first so the file keeps a single copy.
                If oXMLDoc.DocumentElement.SelectSingleNode("WebCT") IsNot Nothing Then oXMLDoc.DocumentElement.RemoveChild(oXMLDoc.DocumentElement.SelectSingleNode("WebCT"))
                Dim oServiceNode As XmlNode = oXMLDoc.CreateElement("WebCT")
                Dim oDetailNode As XmlNode = oXMLDoc.CreateElement("ip")
                oDetailNode.InnerText = Server.Text
                oServiceNode.AppendChild(oDetailNode)
                oDetailNode = oXMLDoc.CreateElement("port")
                oDetailNode.InnerText = PNumber.Text
                oServiceNode.AppendChild(oDetailNode)
                oXMLDoc.DocumentElement.AppendChild(oServiceNode)
                oXMLDoc.Save(strCfgPath)
            Catch ex As Exception
                ' Escape keeps characters such as < or & in the text boxes from breaking the XML.
                Dim sXMLSchema As String = ""
                sXMLSchema = "<tplogin>" & _
                "<WebCT>" & _
                "<ip>" & System.Security.SecurityElement.Escape(Server.Text) & "</ip>" & _
                "<port>" & System.Security.SecurityElement.Escape(PNumber.Text) & "</port>" & _
                "</WebCT>" & _
                "</tplogin>"
                oXMLDoc.LoadXml(sXMLSchema)
                Dim xmlWri As New XmlTextWriter(strCfgPath, Nothing)
                xmlWri.Formatting = Formatting.None
                oXMLDoc.Save(xmlWri)
                xmlWri.WriteEndDocument()
                xmlWri.Close()
                xmlWri = Nothing
            End Try
        Catch ex As Exception
            ' This also reports a failure in the fallback write.
            MsgBox("Error Writing Settings File; your settings may have not been saved.", MsgBoxStyle.Exclamation, "DraleZa")
        End Try
    End Sub
End Class
