''' <summary>
''' Shows the latest polled device item in a one-row grid across the full screen width, adding 38
''' pixels of height when language.xml names Czech-CZ, Portuguese-BR or French-EU. AddNewItem only
''' queues items; a 100 ms timer drains the queue on the UI thread, writing each item over row 0, so
''' only the newest stays visible, and forces the form topmost. Moving the mouse onto the form drops
''' TopMost, and clicking the grid closes it. The constructor must build LANGUAGEFILE before Load
''' reads it.
''' </summary>
Public Class frmMagnify

    Private WithEvents m_tmrAddItem As Timer
    Private m_aItems As New ArrayList
    Private LANGUAGEFILE As String = ""

    Public Sub AddNewItem(ByVal Item As Object)
        m_aItems.Add(Item)
    End Sub

    Private Sub frmMagnify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If StretchFormForLanguages() = False Then
            'need to set the bounds here...
            Me.SetBounds(0, 0, Screen.PrimaryScreen.Bounds.Width, Me.Height)
        Else
            Me.SetBounds(0, 0, Screen.PrimaryScreen.Bounds.Width, Me.Height + 38)
        End If

        m_tmrAddItem = New Timer
        m_tmrAddItem.Interval = 100
        m_tmrAddItem.Start()
        ' Creates the single row that every timer tick overwrites.
        lstView.RowCount = 1
        lstView.Columns(0).HeaderCell.Value = Language.DISPLAYTEXT.item("FieldDevnum")
        lstView.Columns(1).HeaderCell.Value = Language.DISPLAYTEXT.item("FieldDevID")
        lstView.Columns(2).HeaderCell.Value = Language.DISPLAYTEXT.item("FieldLoc")
        lstView.Columns(3).HeaderCell.Value = Language.DISPLAYTEXT.item("Setup-Response")
        lstView.Refresh()
    End Sub

    Private Sub lstView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstView.Click
        Me.Close()
    End Sub

    Private Sub frmMagnify_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.TopMost = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub m_tmrAddItem_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmrAddItem.Tick

        Dim tItm As TPRDWOther.NewPollItem
        ' Items leave the queue front first, so after a burst the last-added item is the one left
        ' showing.
        Do While m_aItems.Count > 0
            ' AddNewItem accepts any Object, but each entry is cast to NewPollItem here, outside
            ' the Try.
            tItm = CType(m_aItems(0), TPRDWOther.NewPollItem)
            m_aItems.RemoveAt(0)
            Try
                If Not lstView Is Nothing AndAlso lstView.RowCount > 0 AndAlso lstView.ColumnCount > 0 Then
                    lstView.Rows(0).Cells(0).Value = tItm.DeviceNumber
                    lstView.Rows(0).Cells(1).Value = tItm.DeviceID
                    lstView.Rows(0).Cells(2).Value = tItm.Location
                    lstView.Rows(0).Cells(3).Value = (tItm.Response)
                    lstView.Refresh()
                End If
            Catch ex As Exception
            End Try

            ' Set per item, so new data raises the form again even after MouseEnter cleared
            ' TopMost.
            Me.TopMost = True
        Loop
    End Sub

    Private Function StretchFormForLanguages() As Boolean
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        ' A missing file skips the Select and falls through, so the function returns its default
        ' False.
        If System.IO.File.Exists(LANGUAGEFILE) Then
            xmlDoc.Load(LANGUAGEFILE)
            ' The root element "Language" carries a "Type" attribute; the three listed values need
            ' the taller form.
            Select Case xmlDoc.SelectSingleNode("Language").Attributes.GetNamedItem("Type").Value
                Case "Czech-CZ", "Portuguese-BR", "French-EU"
                    Return True
                Case Else
                    Return False
            End Select
        End If
        xmlDoc = Nothing
    End Function

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        LANGUAGEFILE = TPRDWOther.m_oSettings.CommonTPAppDataPath
        ' A trailing backslash is ensured before the file name, e.g. "C:\Data" becomes
        ' "C:\Data\language.xml".
        If LANGUAGEFILE.Substring(LANGUAGEFILE.Length - 1, 1) <> "\" Then
            LANGUAGEFILE = LANGUAGEFILE & "\"
        End If
        LANGUAGEFILE = LANGUAGEFILE & "language.xml"
    End Sub

End Class
