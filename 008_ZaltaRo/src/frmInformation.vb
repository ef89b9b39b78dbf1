''' <summary>
''' An information dialog of the activation wizard: a title, its paragraphs (DISPLAYTEXT keys,
''' a heading key before each text key) and an OK button.
''' </summary>
Public Class frmInformation
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal TitleKey As String, ParamArray Keys() As String)
        Dim txtInfo As New TextBox
        Dim btnOK As New Button
        Dim i As Integer
        txtInfo.Multiline = True
        txtInfo.ReadOnly = True
        txtInfo.ScrollBars = ScrollBars.Vertical
        txtInfo.Dock = DockStyle.Fill
        ' DISPLAYTEXT may yield an empty string for "OK"; the line below then falls back to the
        ' literal caption.
        btnOK.Text = CStr(DISPLAYTEXT("OK"))
        btnOK.DialogResult = DialogResult.OK
        btnOK.Dock = DockStyle.Bottom
        If btnOK.Text = "" Then btnOK.Text = "OK"
        Text = CStr(DISPLAYTEXT(TitleKey))
        ' Keys are joined with one blank line between them. For frmDongle the text is the
        ' "Dongle-Whatis" text, a blank line, then the "Dongle-Define" text. With no keys, the box
        ' stays empty.
        For i = 0 To Keys.Length - 1
            If i > 0 Then txtInfo.Text = txtInfo.Text & vbCrLf & vbCrLf
            txtInfo.Text = txtInfo.Text & CStr(DISPLAYTEXT(Keys(i)))
        Next
        ClientSize = New Size(420, 260)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ' The Fill text box is added before the Bottom button. Because of this z-order, the button
        ' claims its strip first and the text box fills the rest rather than covering it.
        Controls.Add(txtInfo)
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub
End Class

Public Class frmDongle
    Inherits frmInformation
    Public Sub New()
        MyBase.New("Dongle-Whatis", "Dongle-Define")
    End Sub
End Class

Public Class frmPrivacy
    Inherits frmInformation
    Public Sub New()
        MyBase.New("Privacy", "Privacy-SharingUsage", "Privacy-PrivacyStatement", "Privacy-StopEmail", "Privacy-EmailStatement")
    End Sub
End Class

Public Class frmEvaluate
    Inherits frmInformation
    Public Sub New()
        MyBase.New("Evaluate-Whatis", "Evaluate-Define")
    End Sub
End Class
