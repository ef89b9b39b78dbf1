''' <summary>
''' An information dialog of the activation wizard: a title, its paragraphs (DISPLAYTEXT keys,
''' a heading key before each text key) and an OK button.
''' </summary>
Public Class frmInformation
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal TitleKey As String, ParamArray Keys() As String)
        Dim txtInfo As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Dim btnOK As New Button With {.Text = CStr(DISPLAYTEXT("OK")), .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        If btnOK.Text = "" Then btnOK.Text = "OK"
        Text = CStr(DISPLAYTEXT(TitleKey))
        txtInfo.Text = String.Join(vbCrLf & vbCrLf, Keys.Select(Function(k) CStr(DISPLAYTEXT(k))))
        ClientSize = New Size(420, 260)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False : MinimizeBox = False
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
