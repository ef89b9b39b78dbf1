' Shows a text or Excel-derived file in a preview grid and lets the user choose a delimiter, a
' text qualifier, and a start row and column before handing the grid content on as tab-separated
' text. The constructor normalises line breaks and sizes the grid. ChangeFormat rebuilds the
' grid's text with tabs between fields and puts it on the clipboard, and paste2grid reads it back
' from there, so the clipboard carries state between them. btnImport_Click copies the grid out
' through the clipboard again into PListData.m_sText.
Imports VB = Microsoft.VisualBasic


Friend Class frmTxtImport

    Dim m_sInput, m_sRowNums As String
    Dim m_bInitialized As Boolean = False

    ''' <summary>
    ''' FileType is used as a path: an ".xls" ending locks the delimiter choice, and the text after
    ''' the last backslash goes into the caption.
    ''' </summary>
    Public Sub New(ByRef FileText As String, FileType As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call SetFormText()

        Dim i As Integer
        Dim sSubstr() As String

        If FileType.Substring(FileType.Length - 4) = ".xls" Then
            radTab.Enabled = False
            radComma.Enabled = False
            radOther.Enabled = False
            sSubstr = Split(FileType, "\")
            Me.Text = CStr(Language.DISPLAYTEXT("txtimport-ExcelImp") & " - " & sSubstr(sSubstr.Length - 1))
        Else
            sSubstr = Split(FileType, "\")
            Me.Text = CStr(Language.DISPLAYTEXT("txtimport-TxtImp") & " - " & sSubstr(sSubstr.Length - 1))
        End If

        m_sInput = FileText
        ' When the text has no CR at all, bare LF line ends become CrLf, so the split on vbCr
        ' below still finds the lines.
        If m_sInput.IndexOf(vbCr) = -1 Then
            m_sInput = m_sInput.Replace(vbLf, vbCrLf)
        End If
        If Not m_sInput.EndsWith(vbCr) And Not m_sInput.EndsWith(vbLf) And Not m_sInput.EndsWith(vbCrLf) Then
            m_sInput = CStr(m_sInput & vbCrLf)
        End If
        Dim sArray() As String
        ' Splitting on CR after a trailing break gives one more piece than there are lines. For
        ' example, "a" CrLf "b" CrLf gives three pieces, the last one empty, so the grid below
        ' gets two rows.
        sArray = Split(m_sInput, vbCr)
        If sArray.Length <= 1 Then
            sArray = Split(m_sInput, vbVerticalTab)
            If sArray.Length > 1 Then
                MessageBox.Show(CStr((CStr(Language.DISPLAYTEXT("txtimport-MsgReadErr1") & vbCrLf) & Language.DISPLAYTEXT("txtimport-MsgReadErr2"))), "Import Text File", MessageBoxButtons.OK)
            End If
        End If

        PVGridView.ColumnCount = 50
        PVGridView.RowCount = sArray.Length - 1
        For i = 1 To sArray.Length - 1
            cbxRow.Items.Add(i)
            m_sRowNums = CStr(m_sRowNums & i & vbCr)
        Next i


        ReDim sArray(0)

        For i = 1 To 50
            cbxCol.Items.Add(i)
        Next

        ' This must be set before the radio buttons change: their CheckedChanged handler reaches
        ' ChangeFormat, which does nothing until this is True.
        m_bInitialized = True

        radTab.Checked = True
        radComma.Checked = False
        radOther.Checked = False

        ChangeFormat()

        cbxRow.SelectedIndex = 0
        cbxCol.SelectedIndex = 0

        Application.DoEvents()
        ReDim sSubstr(0)
    End Sub

    Private Sub SetFormText()
        Me.radTab.Text = Language.DISPLAYTEXT("txtimport-TabDel")
        Me.radComma.Text = Language.DISPLAYTEXT("txtimport-CommaDel")
        Me.GroupBox1.Text = Language.DISPLAYTEXT("txtimport-Options")
        Me.lblCol.Text = Language.DISPLAYTEXT("txtimport-StartCol")
        Me.lblRow.Text = Language.DISPLAYTEXT("txtimport-StartRow")
        Me.Label4.Text = Language.DISPLAYTEXT("txtimport-TxtQual")
        Me.cboTQ.Text = Language.DISPLAYTEXT("txtimport-None")
        Me.radOther.Text = Language.DISPLAYTEXT("txtimport-Other")
        Me.btnImport.Text = Language.DISPLAYTEXT("txtimport-Import")

    End Sub

    ''' <summary>
    ''' Hides every row before the chosen start row. Selecting item 3 (index 2) hides rows 0 to 2,
    ''' then shows rows 2 onward, so rows 0 and 1 stay hidden and row 2 is scrolled to the top.
    ''' Hiding the whole grid during the loops keeps it from redrawing row by row.
    ''' </summary>
    Private Sub cbxRow_change(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxRow.SelectedIndexChanged
        Dim newint As Integer
        Dim NewRow As Integer
        newint = CInt(Val(cbxRow.SelectedIndex))

        Me.PVGridView.Visible = False

        For NewRow = 0 To newint
            PVGridView.Rows(NewRow).Visible = False
        Next NewRow

        For NewRow = newint To PVGridView.Rows.Count - 1
            PVGridView.Rows(NewRow).Visible = True
        Next NewRow

        PVGridView.FirstDisplayedScrollingRowIndex = newint
        PVGridView.Visible = True
    End Sub

    ''' <summary>
    ''' Works like the row handler, but on columns.
    ''' </summary>
    Private Sub cbxCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxCol.SelectedIndexChanged
        Dim newint As Integer
        Dim NewCol As Integer
        newint = CInt(Val(cbxCol.SelectedIndex))

        Me.PVGridView.Visible = False

        For NewCol = 0 To newint
            PVGridView.Columns(NewCol).Visible = False
        Next NewCol
        For NewCol = newint To PVGridView.Columns.Count - 1
            PVGridView.Columns(NewCol).Visible = True
        Next NewCol
        PVGridView.FirstDisplayedScrollingColumnIndex = newint
        PVGridView.Visible = True
    End Sub

    Private Sub GenericCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radOther.CheckedChanged, radComma.CheckedChanged, radTab.CheckedChanged
        ' Unchecking one radio button also raises this event, so only the button that became
        ' checked reformats the grid.
        If sender.checked Then
            ' When "Other" has no text yet, the grid keeps its format until txtOther_TextChanged
            ' receives a non-empty delimiter.
            If txtOther.Text = "" And radOther.Checked Then
                txtOther.Enabled = True
                txtOther.Focus()
            Else
                ChangeFormat()
            End If
        End If
    End Sub

    Private Sub ChangeFormat()
        Me.Cursor = Cursors.WaitCursor
        Dim iNewRowS As Integer
        Dim sDelimiter, sOutput, sTQ As String
        If m_bInitialized Then
            If radTab.Checked = True Then
                sDelimiter = vbTab
            ElseIf radComma.Checked = True Then
                sDelimiter = ","
            Else
                sDelimiter = txtOther.Text
            End If

            ' With no item selected, sTQ stays Nothing, and VB string comparison treats Nothing as
            ' equal to "", so no qualifier is applied.
            Select Case cboTQ.SelectedIndex
                Case 0
                    sTQ = Chr(34)
                Case 1
                    sTQ = Chr(39)
                Case 2
                    sTQ = ""
            End Select

            ' The grid is rebuilt with the row count from the constructor and 50 columns, so
            ' columns widened by an earlier paste are reset.
            iNewRowS = PVGridView.RowCount
            PVGridView.Rows.Clear()
            PVGridView.Columns.Clear()
            PVGridView.ColumnCount = 50
            PVGridView.RowCount = iNewRowS

            ' With a qualifier, each delimiter outside qualifiers is turned into a tab and the
            ' qualifiers are removed. For example, "a",2,"b" becomes a, tab, 2, tab, b.
            If sTQ <> "" AndAlso sDelimiter <> "" Then
                sOutput = QualifiedToTabs(m_sInput, sDelimiter, sTQ)
            ElseIf sTQ & sDelimiter & sTQ <> "" AndAlso m_sInput.IndexOf(sTQ & sDelimiter & sTQ) > -1 Then
                sOutput = CStr(m_sInput.Replace(CStr(sTQ & sDelimiter & sTQ), vbTab))
            Else
                sOutput = m_sInput
            End If
            If sTQ <> "" Then
                sOutput = CStr(sOutput.Replace(sTQ, ""))
            End If

            ' paste2grid reads its input from the clipboard, so this must come first. It replaces
            ' whatever the clipboard held before.
            Clipboard.SetDataObject(sOutput, False)

            paste2grid()
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If
    End Sub

    Private Sub txtOther_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOther.TextChanged
        If txtOther.Text.Length > 0 Then
            ChangeFormat()
        End If
    End Sub

    Private Sub cboTQ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTQ.SelectedIndexChanged
        ChangeFormat()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each row and each cell become one line and one tab-separated field in PListData.m_sText.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim iRow, iCol As Integer

        iRow = CInt(Val(cbxRow.SelectedItem))
        iCol = CInt(Val(cbxCol.SelectedItem))

        Me.PVGridView.Visible = False

        PVGridView.SelectAll()
        ' The grid content reaches PListData as text, by way of the clipboard. Only its text goes
        ' there (Mono's clipboard blocks on the grid's other formats), its rows ended by CrLf as
        ' the paste splits them (Mono's grid ends them by Lf).
        Clipboard.SetDataObject(PVGridView.GetClipboardContent().GetText().Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf), False)

        PListData.m_sText = CStr(Clipboard.GetDataObject.GetData(System.Type.GetType("System.String")))

        Me.Close()
    End Sub

    ''' <summary>
    ''' A scan from left to right. Each qualifier toggles the quoted state and is dropped, and a
    ''' delimiter outside quotes becomes a tab. Other characters are copied. For example, "a,b",c
    ''' with a comma and a double quote gives a,b, tab, c. Line breaks inside qualifiers are copied
    ''' too, so paste2grid still splits a row there.
    ''' </summary>
    Private Function QualifiedToTabs(ByVal sText As String, ByVal sDelim As String, ByVal sQual As String) As String
        Dim sb As New System.Text.StringBuilder()
        Dim bQuoted As Boolean = False
        Dim i As Integer = 0
        Do While i < sText.Length
            ' CompareOrdinal matches the whole qualifier or delimiter at position i, so both can
            ' be longer than one character.
            If String.CompareOrdinal(sText, i, sQual, 0, sQual.Length) = 0 Then
                bQuoted = Not bQuoted
                i = i + sQual.Length
            ElseIf Not bQuoted AndAlso String.CompareOrdinal(sText, i, sDelim, 0, sDelim.Length) = 0 Then
                sb.Append(vbTab)
                i = i + sDelim.Length
            Else
                sb.Append(sText(i))
                i = i + 1
            End If
        Loop
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Fills the grid from the clipboard text, one line per row and one tab-separated field per
    ''' cell. iRow always equals iNewRow.
    ''' </summary>
    Private Sub paste2grid()
        '----- copy text to the grid

        Dim icb As IDataObject
        icb = Clipboard.GetDataObject()

        Dim s As String
        If icb.GetDataPresent(System.Type.GetType("System.String")) Then
            s = CStr(icb.GetData(System.Type.GetType("System.String")))
        End If

        '----- split the string into rows
        Dim sArray() As String
        ' Only CrLf ends a row here. Any CR or LF left over is stripped from the cell values
        ' below.
        sArray = Split(s, vbCrLf)

        Dim sValues() As String
        Dim iNewRowS, iNewRow, i, iRow, iCol As Integer

        iRow = 0
        iNewRowS = 0

        For iNewRow = iNewRowS To sArray.Length - 1
            ' Lines beyond the row count set in the constructor are skipped, including the empty
            ' piece after the final line break.
            If iNewRow <= PVGridView.Rows.Count - 1 Then
                iCol = 0
                sValues = Split(sArray(iNewRow), vbTab)
                ' A line with more fields than the 50 columns widens the grid, so no field is
                ' lost.
                If sValues.Length > PVGridView.ColumnCount Then
                    PVGridView.ColumnCount = sValues.Length
                End If
                For i = 0 To sValues.Length - 1
                    PVGridView.Rows(iRow).Cells(iCol).Value = VB.Replace(VB.Replace(sValues(i), vbCr, ""), vbLf, "")
                    iCol = iCol + 1
                Next i
            End If
            iRow = iRow + 1
        Next iNewRow
    End Sub

    ''' <summary>
    ''' Exceptions from the button formatting are swallowed, so the form still loads without it.
    ''' </summary>
    Private Sub frmTxtImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            DataMethods.FormatFormButtons(Me)
        Catch
        End Try
    End Sub

End Class
