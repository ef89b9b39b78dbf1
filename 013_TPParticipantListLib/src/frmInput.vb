' Modal input dialog that collects either one free-text value or a start/end number range, with
' all visible text looked up in Language.DISPLAYTEXT. The ShowInputBox overload the caller picks
' sets up the matching controls, starts tmrFocus and blocks in ShowDialog. Once the dialog closes,
' each overload reads what OK or Cancel left behind to decide its result.
#Region " Options, Imports"

Option Strict On
Option Explicit On
Imports TPParticipantListLib.globalVariables

#End Region

Friend Class frmInput
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        SetFormText()
    End Sub

#End Region

#Region " Variables "

    ''' <summary>
    ''' Selects which text box tmrFocus_Tick focuses; only the range overload changes it, setting it
    ''' to False.
    ''' </summary>
    Private m_bStandard As Boolean = True

    ''' <summary>
    ''' Set True only when the dialog is closed with OK.
    ''' </summary>
    Private m_bAccepted As Boolean = False

#End Region

#Region " Form Methods "

    Private Sub SetFormText()
        btnOK.Text = CStr(Language.DISPLAYTEXT.Item("OK"))
        btnCancel.Text = CStr(Language.DISPLAYTEXT.Item("Cancel"))
        Label1.Text = CStr(Language.DISPLAYTEXT.Item("Input-StartNum"))
        Label2.Text = CStr(Language.DISPLAYTEXT.Item("Input-EndNum"))
    End Sub

    Private Sub frmInput_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Invalidate()
    End Sub

    Public Function ShowInputBox(ByRef Owner As System.Windows.Forms.IWin32Window, ByVal Caption As String, ByVal DefaultText As String) As String
        lblCaption.Text = Caption
        Me.txtInput.Text = DefaultText
        pnlRange.Visible = False
        txtInput.Visible = True
        ' Focus is set from the timer tick rather than here, because ShowDialog blocks until the
        ' form closes.
        tmrFocus.Start()
        m_bAccepted = False
        Me.ShowDialog(Owner)
        ' Closing without OK clears txtInput, so an aborted dialog returns an empty string.
        If Not m_bAccepted Then txtInput.Text = ""
        Return txtInput.Text
    End Function

    ''' <summary>
    ''' Returns False only when both range boxes are empty, which Cancel ensures by clearing them.
    ''' Both inputs must convert with CInt before the dialog opens.
    ''' </summary>
    Public Function ShowInputBox(ByRef Owner As System.Windows.Forms.IWin32Window, ByVal Caption As String, ByRef StartingNumber As String, ByRef EndingNumber As String) As Boolean

        m_bStandard = False
        lblCaption.Text = Caption
        txtInput.Visible = False
        pnlRange.Visible = True
        txtStart.Text = StartingNumber.ToString
        txtEnd.Text = EndingNumber.ToString
        ' The originals are kept so they can be restored if AdjustKeypadNumbers rejects the edited
        ' range.
        Dim s As Integer = CInt(StartingNumber)
        Dim e As Integer = CInt(EndingNumber)
        tmrFocus.Start()
        Me.ShowDialog(Owner)
        If txtStart.Text = "" And txtEnd.Text = "" Then
            Return False
        Else
            ' Example: 5 and 10 pass and come back as "5" and "10"; 10 and 5 fail, a message is
            ' shown, and the caller gets its original numbers back while the method still returns
            ' True.
            If AdjustKeypadNumbers() Then
                StartingNumber = CStr(Val(txtStart.Text))
                EndingNumber = CStr(Val(txtEnd.Text))
            Else
                StartingNumber = CStr(s)
                EndingNumber = CStr(e)
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True only when no check fails; each failing check shows a localized message and
    ''' clears bOK.
    ''' </summary>
    Private Function AdjustKeypadNumbers() As Boolean
        Dim bOK As Boolean = True

        If Not IsNumeric(txtStart.Text) Or Not IsNumeric(txtEnd.Text) Then
            MessageBox.Show(CStr(Language.DISPLAYTEXT.Item("Input-MsgStartEndRange")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bOK = False
        End If

        If Val(txtStart.Text) > Val(txtEnd.Text) And bOK Then
            MessageBox.Show(CStr(Language.DISPLAYTEXT.Item("Input-MsgEndDevice")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bOK = False
        End If

        If Val(txtEnd.Text) > 0 And Val(txtStart.Text) > 0 Then
            ' The count includes both ends: 1 to 10000 gives 10000 numbers and is rejected, while
            ' 1 to 9999 passes.
            If Val(txtEnd.Text) - Val(txtStart.Text) + 1 > 9999 And bOK Then
                MessageBox.Show(CStr(Language.DISPLAYTEXT.Item("Input-MsgTotRange")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bOK = False
            End If
        Else
            ' Reached when either number is 0 or negative, so start 0 with end 10 is rejected
            ' here.
            If Val(txtStart.Text) < 1 And bOK Then
                MessageBox.Show(CStr(Language.DISPLAYTEXT.Item("Input-MsgStartValue")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bOK = False
            End If
        End If

        If Val(txtStart.Text) > 9999 Or Val(txtEnd.Text) > 9999 And bOK Then
            MessageBox.Show(CStr(Language.DISPLAYTEXT.Item("Input-MsgEndValue")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bOK = False
        End If
        Return bOK

    End Function

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Clearing txtStart and txtEnd is what makes the range overload return False.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' clear the input values if input is aborted
        txtInput.Text = ""
        txtStart.Text = ""
        txtEnd.Text = ""

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The standard overload reads this flag after ShowDialog returns to decide whether to keep
        ' txtInput.
        m_bAccepted = True
        Me.Close()
    End Sub

    Private Sub frmInput_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub tmrFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        ' Stopped first so focus is set only once per ShowInputBox call.
        tmrFocus.Stop()
        If m_bStandard Then
            txtInput.Focus()
            txtInput.SelectAll()
        Else
            txtStart.Focus()
            txtStart.SelectAll()
        End If
    End Sub

#End Region

End Class
