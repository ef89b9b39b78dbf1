' Keeps a single template index in an XML file under the user's application data folder, and
' provides the entry point that runs the participant list wizard. Settings creates its folders and
' loads the saved index as soon as it is constructed, so the property reflects the file from the
' start. Changes reach the file only when UpdateSettings is called. The wizard class shows a form
' modally, then returns the list name held in PListData after the form closes.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.IO
Class Settings
    Public APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\DraleZa\Participants"
    Public TEMPLATEPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\DraleZa\Participants\Templates"
    Public PARTPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\DraleZa\Participants"
    Private m_iTemplateIndex As Int16 = 0
    Public Property TemplateIndex() As Int16
        Get
            Return m_iTemplateIndex
        End Get
        Set(ByVal value As Int16)
            m_iTemplateIndex = value
        End Set
    End Property
    Public Sub New()
        ' CreateDirectory also creates any missing parent folders, so this call creates the
        ' PARTPATH folder as well.
        If Not Directory.Exists(TEMPLATEPATH) Then
            Directory.CreateDirectory(TEMPLATEPATH)
        End If
        If Not Directory.Exists(APPDATA) Then
            Directory.CreateDirectory(APPDATA)
        End If
        GetSettings()
    End Sub
    Public Sub GetSettings()
        Dim oXML As New XmlDocument, oRoot As XmlElement, oItem As XmlElement
        ' With no resolver, the loader does not fetch external DTDs or entities.
        oXML.XmlResolver = Nothing
        If File.Exists(APPDATA + "\settings.xml") Then
            Try
                oXML.Load(APPDATA + "\settings.xml")
                For Each oItem In oXML.DocumentElement.ChildNodes
                    ' Only the templateindex element is read, and any other element is ignored.
                    Select Case oItem.Name
                        Case "templateindex"
                            ' Val yields 0 for non-numeric text. A number outside the Int16 range,
                            ' such as 40000, throws here, goes to the Catch, and leaves the
                            ' previous index unchanged.
                            m_iTemplateIndex = Val(oItem.InnerText)
                    End Select
                Next
            Catch oEx As Exception 'Continue like nothing happened
                MessageBox.Show(oEx.ToString)
            End Try
        End If
        oXML = Nothing
        oItem = Nothing
        oRoot = Nothing
    End Sub
    Public Sub UpdateSettings()
        Dim oXML As New XmlDocument(), oRoot As XmlElement, oNode As XmlElement, oTopRoot As XmlElement, oWriter As XmlTextWriter
        oXML.PreserveWhitespace = False
        oTopRoot = oXML.CreateElement("settings")
        oXML.AppendChild(oTopRoot)
        oNode = oXML.CreateElement("templateindex")
        oNode.InnerText = CStr(m_iTemplateIndex)
        oTopRoot.AppendChild(oNode)

        ' The file is overwritten on each save, and a Nothing encoding makes the writer emit
        ' UTF-8.
        oWriter = New XmlTextWriter(APPDATA + "\settings.xml", Nothing)
        oWriter.Formatting = Formatting.None
        oXML.Save(oWriter)
        oWriter.WriteEndDocument()
        oWriter.Close()

        oWriter = Nothing
        oTopRoot = Nothing
        oNode = Nothing
        oRoot = Nothing
    End Sub

End Class

Public Class TPParticipantListWizard
    Function ShowWizard(ByVal Locations As String(,)) As String
        Dim oFrm As New frmPList(Locations)
        oFrm.ShowDialog()
        oFrm.Dispose()
        oFrm = Nothing
        Return PListData.m_sPListName
    End Function

    Function GetKeyFromValueShared(ByVal Key As String) As String
        ' Loads the language table on first use so that the key lookup has text to search.
        If Language.DISPLAYTEXT.Count <= 0 Then Language.InitLanguage()
        Return DataMethods.getKeyFromValue(Key)
    End Function
End Class
