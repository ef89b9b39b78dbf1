' Runs a five-step wizard (steps 0 to 4) that collects a participant list name, locations, a field
' template, fields and groups, then saves the list and optionally a template. ChangeStep is the
' single path for moving between steps: it validates the step being left, hides that step's
' picture, updates m_iCurStep, derives summary values for the step entered and shows the new
' picture. btnNext_Click and btnBack_Click call it. m_bOnHold blocks re-entry while it pumps
' messages, and m_bRefill, set by the template radio handlers, makes the next move from step 1
' reload the field list. The form also paints its own background and rounded panels through the
' region helpers.
Imports System.IO
Imports DataObjects
Imports System.xml
Partial Friend Class frmPList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stops the timer so that no tick runs after the form has closed.
    ''' </summary>
    Private Sub frmPList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Painting order matters: each fill covers part of the one before, so the gradients go first,
    ''' then the black outline, the white body, and finally the blue panel on top.
    ''' </summary>
    Private Sub frmPList_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim oColors(0) As Color
        Dim oRegion As RectangleF
        Dim oBrush As Brush
        Dim mPath As New Drawing2D.GraphicsPath

        'Draw the top ellipse
        mPath.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))
        ' The ellipse starts half a height left of the right edge and a quarter height down, and
        ' is Height wide by 1.5 Height tall, so only its upper-left part falls inside the form;
        ' with Height 400 and Width 600 it spans x 400 to 800 and y 100 to 700.
        Dim pthGrBrush As New Drawing2D.PathGradientBrush(mPath)
        oColors(0) = Color.FromArgb(251, 230, 148)
        pthGrBrush.SurroundColors = oColors
        pthGrBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(pthGrBrush, mPath)

        'Draw the bottom ellipse
        mPath.Dispose()
        pthGrBrush.Dispose()
        mPath = New Drawing2D.GraphicsPath
        ' Circle of diameter Height/4 centred on the left edge, with its bottom at the bottom
        ' edge; with Height 400 it spans x -50 to 50 and y 300 to 400, so only its right half is
        ' visible.
        mPath.AddEllipse(0 - CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        pthGrBrush = New Drawing2D.PathGradientBrush(mPath)
        oColors(0) = Color.FromArgb(251, 230, 148)
        pthGrBrush.SurroundColors = oColors
        pthGrBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(pthGrBrush, mPath)

        'Draw the outer bounds of the form
        oRegion = New RectangleF(-18, -77, Me.Width, Me.Height)
        ' The black region is painted first and the white one, one unit narrower and shorter from
        ' the same origin, goes over it, leaving a thin black outline along the right and bottom
        ' edges.
        oBrush = Brushes.Black
        Using oRgn As Region = GetRoundedRect(oRegion, 12)
            e.Graphics.FillRegion(oBrush, oRgn)
        End Using
        'Fill the form with white
        oRegion = New RectangleF(-18, -77, Me.Width - 1, Me.Height - 1)
        oBrush = Brushes.White
        Using oRgn As Region = GetRoundedRect(oRegion, 12)
            e.Graphics.FillRegion(oBrush, oRgn)
        End Using

        'Draw the custom added picture box
        oRegion = New RectangleF(Me.Width - (Me.Width - 12), Me.Height - (66), Me.Width, Me.Height / 4)
        ' The panel starts 12 units in from the left and 66 up from the bottom, and is the full
        ' form width wide, so it runs past the right edge; with radius 7 it becomes a capsule
        ' whenever Height/4 is 14 or less.
        oBrush = Brushes.Black
        Using oRgn As Region = GetRoundedRect(oRegion, 7)
            e.Graphics.FillRegion(oBrush, oRgn)
        End Using

        'Fill that picture box with blue
        oRegion = New RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - (66) + 1, Me.Width, Me.Height / 4)
        ' The blue fill is shifted one unit right and down from the black one, so the black shows
        ' as a line along the top and left edges of the panel.
        oBrush = New SolidBrush(Color.FromArgb(51, 153, 255))
        Using oRgn As Region = GetRoundedRect(oRegion, 7)
            e.Graphics.FillRegion(oBrush, oRgn)
        End Using

        mPath.Dispose()
        pthGrBrush.Dispose()
        ' At this point oBrush holds the SolidBrush created for the blue fill, not one of the
        ' shared stock brushes.
        oBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Strokes the outline straight onto the given Graphics with a black pen, going clockwise from
    ''' the top-left corner; each corner arc sits in a square m_diameter wide, so each straight side
    ''' starts and ends half a diameter in from the corners, where the arcs end.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)
        '--- Create rectangle based on location provided and size of the figure for which the control is drawn
        Dim objBaseRect As RectangleF = New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)

        '--- Arc rectangle starts at the location of the base rect
        Dim objArc As RectangleF = New RectangleF(objBaseRect.Location, New SizeF(m_diameter, m_diameter))

        '--- Figure begin at top left going clockwise
        '--- Draw arc for top left corner from 180 to 270
        objGraphics.DrawArc(System.Drawing.Pens.Black, objArc, 180, 90)

        '--- Draw line for top most side
        objGraphics.DrawLine(System.Drawing.Pens.Black, New Point(m_intxAxis + CInt(m_diameter / 2), m_intyAxis), New Point(m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis))

        '--- Draw arc for top right corner
        objArc.X = objBaseRect.Right - m_diameter

        '--- Start angle = 270, sweep angle = 90
        objGraphics.DrawArc(System.Drawing.Pens.Black, objArc, 270, 90)

        '--- Draw for right most vertical line
        objGraphics.DrawLine(System.Drawing.Pens.Black, New Point(m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2)), New Point(m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2)))


        '--- Draw arc for bottom right corner
        objArc.Y = objBaseRect.Bottom - m_diameter

        '--- Start angle = 0, sweep angle = 90
        objGraphics.DrawArc(System.Drawing.Pens.Black, objArc, 0, 90)

        '--- Draw Line for last side
        objGraphics.DrawLine(System.Drawing.Pens.Black, New Point(m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight), New Point(m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight))


        '--- Draw arc for bottom left corner
        objArc.X = objBaseRect.Left
        '--- Start angle = 90, sweep angle = 90
        objGraphics.DrawArc(System.Drawing.Pens.Black, objArc, 90, 90)
        '--- Draw line for left most vertical side
        objGraphics.DrawLine(System.Drawing.Pens.Black, New Point(m_intxAxis, m_intyAxis + CInt(m_diameter / 2)), New Point(m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2)))

    End Sub

    ''' <summary>
    ''' Builds a rounded-rectangle region from four quarter arcs; consecutive arcs in one
    ''' GraphicsPath figure are joined by straight lines, and CloseFigure adds the last side.
    ''' Example: a 100 by 20 rectangle with radius 12 gives 12 &gt;= 20/2, so it is handed to
    ''' GetCapsule instead.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region
        ' * If corner radius is less than or equal to zero,
        ' * return the original rectangle
        If Radius <= 0.0F Then
            Return New Region(BaseRect)
        End If

        ' * If the corner radius exceeds half the height or width,
        ' * then return a capsule
        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then
            Return GetCapsule(BaseRect)
        End If

        ' * Create the arc for the rectangle sides and declare
        ' * a graphics path object for the drawing
        Dim Diameter As Single = Radius * 2.0F
        Dim ArcRectangle As New RectangleF(BaseRect.Location, _
            New SizeF(Diameter, Diameter))
        Dim path As New Drawing2D.GraphicsPath

        With path
            ' * top left arc
            .AddArc(ArcRectangle, 180, 90)

            ' * top right arc
            ArcRectangle.X = BaseRect.Right - Diameter
            .AddArc(ArcRectangle, 270, 90)

            ' * bottom right arc
            ArcRectangle.Y = BaseRect.Bottom - Diameter
            .AddArc(ArcRectangle, 0, 90)

            ' * bottom left arc
            ArcRectangle.X = BaseRect.Left
            .AddArc(ArcRectangle, 90, 90)

            .CloseFigure()
        End With

        Dim rgn As New Region(path)
        path.Dispose()
        Return rgn

    End Function

    ''' <summary>
    ''' Returns a stadium shape. When wider than tall, two half circles of diameter Height cap the
    ''' left (90 to 270 degrees) and right (270 to 90 degrees) ends. When taller than wide, the caps
    ''' are at the top and bottom. A square becomes a circle.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region
        Dim Diameter As Single
        Dim ArcRectangle As RectangleF
        Dim path As New Drawing2D.GraphicsPath

        With path
            Try
                If BaseRect.Width > BaseRect.Height Then
                    ' * return horizontal capsule
                    Diameter = BaseRect.Height
                    ArcRectangle = New RectangleF(BaseRect.Location, _
                        New SizeF(Diameter, Diameter))
                    .AddArc(ArcRectangle, 90, 180)
                    ArcRectangle.X = BaseRect.Right - Diameter
                    .AddArc(ArcRectangle, 270, 180)
                ElseIf BaseRect.Height > BaseRect.Width Then
                    ' * return vertical capsule
                    Diameter = BaseRect.Width
                    ArcRectangle = New RectangleF(BaseRect.Location, _
                        New SizeF(Diameter, Diameter))
                    .AddArc(ArcRectangle, 180, 180)
                    ArcRectangle.Y = BaseRect.Bottom - Diameter
                    .AddArc(ArcRectangle, 0, 180)
                Else
                    ' * return circle
                    .AddEllipse(BaseRect)
                End If
            Catch ex As Exception
                ' On any exception an ellipse over the whole rectangle is added, and Finally
                ' always closes the figure before the region is built.
                .AddEllipse(BaseRect)
            Finally
                .CloseFigure()
            End Try
        End With
        Dim rgn As New Region(path)
        path.Dispose()
        Return rgn

    End Function

    ''' <summary>
    ''' Checks the nine characters / \ : * ? &lt; &gt; | and the double quote one at a time with
    ''' 1-based Mid and InStr; on the first one found it shows the message itself and returns True,
    ''' so callers only need to react to the result. An empty string finds nothing and returns
    ''' False.
    ''' </summary>
    Private Function HasInvalidChars(ByVal CurString As String) As Boolean
        Dim lCtr As Short
        For lCtr = 1 To Len("/\:*?<>|""")
            If InStr(CurString, Mid("/\:*?<>|""", lCtr, 1)) <> 0 Then
                MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgInvalidChars") & _
                ControlChars.NewLine & ControlChars.Tab & ControlChars.Tab & "/\:*?<>|""", "DraleZa", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Step indexes run from 0 to 4; the first two checks stop moves past either end. Any
    ''' validation failure below exits before m_iCurStep changes, so the current step stays on
    ''' screen.
    ''' </summary>
    Private Sub ChangeStep(ByVal MoveNext As Boolean)
        If m_iCurStep = 4 And MoveNext = True Then Exit Sub
        If m_iCurStep = 0 And MoveNext = False Then Exit Sub

        If (MoveNext = True) OrElse (pnlStep1.Visible = False AndAlso MoveNext = False) Then
            btnBack.Enabled = True
        Else
            btnBack.Enabled = False
        End If

        If m_iCurStep = 0 And MoveNext = True Then
            If txtNamePlist.Text = "" Then
                MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgEnterPLName"), "DraleZa", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Check for invalid characters in the file name
            If HasInvalidChars(txtNamePlist.Text) = True Then
                txtNamePlist.SelectAll()
                txtNamePlist.Focus()
                Exit Sub
            Else
                'The Participant List Name
                Dim lCtr As Integer = 2
                ' Finds a free file name by adding a counter: if List.tpp and List(2).tpp both
                ' exist, the loop settles on List(3).tpp.
                Dim sNewName As String = m_oSettings.PARTPATH & "\" & txtNamePlist.Text & ".tpp"
                Do While File.Exists(sNewName) = True
                    sNewName = m_oSettings.PARTPATH & "\" & txtNamePlist.Text & "(" & lCtr.ToString & ").tpp"
                    lCtr += 1
                Loop
                m_sPListName = sNewName
            End If

            If ConfigView.Items.Count = 0 Then
                MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgIncludeLoc"), "DraleZa", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        If m_iCurStep = 1 And MoveNext = True Then
            If m_bRefill = True Then
                ChangeItems()
                FillListFields()
                m_bRefill = False
            End If

            ' For a custom template, choosing the first row (the create-new entry) prompts once
            ' for a name. After that m_sCustomName holds the full unique .tpc path, so the prompt
            ' is not repeated on later passes.
            If btnCustom.Checked = True Then
                m_bAllowEdit = True
                If TempView.Items(0).Selected = True And m_sCustomName = "" Then
                    ' The suggested default replaces "/" and ":" in the date and time with "."
                    ' because both are in the character set HasInvalidChars rejects. Cancelling
                    ' returns an empty string and leaves the wizard on step 1.
                    m_sCustomName = InputBox(Language.DISPLAYTEXT("plwiz-MsgEntCustTempName"), _
                                            "DraleZa", _
                                            IIf(m_sCustomName = "", _
                                                    "New Template " & Now.ToShortDateString.Replace("/", ".") & " " & Now().ToShortTimeString.Replace(":", "."), _
                                                    m_sCustomName))
                    If m_sCustomName = "" Then Exit Sub
                    If HasInvalidChars(m_sCustomName) = True Then
                        m_sCustomName = ""
                        Exit Sub
                    End If
                    Dim lCtrNewTemp As Integer = 2
                    Dim sNewTempName As String = m_oSettings.TEMPLATEPATH & "\" & m_sCustomName & ".tpc"
                    Do While File.Exists(sNewTempName) = True
                        sNewTempName = m_oSettings.TEMPLATEPATH & "\" & m_sCustomName & "(" & lCtrNewTemp.ToString & ").tpc"
                        lCtrNewTemp += 1
                    Loop
                    m_sCustomName = sNewTempName
                End If
            End If
        End If
        If MoveNext = False Then btnNext.Text = Language.DISPLAYTEXT("Next")

        ' m_bOnHold makes both button handlers ignore clicks while Application.DoEvents below
        ' processes pending messages, so a second click cannot start a nested step change.
        m_bOnHold = True
        btnNext.Cursor = Cursors.WaitCursor
        btnBack.Cursor = Cursors.WaitCursor
        Cursor.Current = Cursors.WaitCursor
        picStep(m_iCurStep).Visible = False
        Application.DoEvents()

        If MoveNext = True Then
            m_iCurStep = m_iCurStep + 1
        Else
            m_iCurStep = m_iCurStep - 1
        End If
        Select Case m_iCurStep
            ' Entering step 1 totals the participant rows from the second column of each location.
            ' "[25]" becomes "25]", and Val reads 25. A range "5-12" gives 12 - 5 + 1 = 8.
            Case 1
                m_iRows = 0
                Dim lCtr As Integer
                For lCtr = 0 To ConfigView.Items.Count - 1
                    Dim sNumbers As String = ConfigView.Items(lCtr).SubItems(1).Text.Replace(" ", "")
                    If sNumbers.IndexOf("[") > -1 Then
                        m_iRows = m_iRows + Val(sNumbers.Replace("[", ""))
                    Else
                        m_iRows = m_iRows + (Val(sNumbers.Substring(sNumbers.IndexOf("-") + 1)) - Val(sNumbers.Substring(0, sNumbers.IndexOf("-"))) + 1)
                    End If
                Next
            Case 2
                If lstFieldsAdded.Items.Count > 0 Then lstFieldsAdded.ContextMenu = CmnuListBox
            ' Step 3 is entered both forward from step 2 and back from step 4; each time it
            ' rebuilds m_PListFields from the field list, joined with DEL1.
            Case 3
                m_PListFields = ""
                If lstFieldsAdded.Items.Count > 0 Then
                    lstFieldsAdded.ContextMenu = CmnuListBox
                    Dim lCtr As Integer
                    For lCtr = 0 To lstFieldsAdded.Items.Count - 1
                        m_PListFields = m_PListFields & DEL1 & lstFieldsAdded.Items(lCtr).ToString
                    Next
                    ' Removes the first character, which the first pass of the loop put in front
                    ' of the first field.
                    If lCtr > 0 Then m_PListFields = m_PListFields.Remove(0, 1)
                    If GroupsView.Items.Count > 0 Then GroupsView.ContextMenu = CmnuListBox
                Else
                    MsgBox(Language.DISPLAYTEXT("plwiz-MsgMustHaveField1") & ControlChars.NewLine & _
                                    Language.DISPLAYTEXT("plwiz-MsgMustHaveField2"), MsgBoxStyle.OkOnly, "DraleZa - " & Language.DISPLAYTEXT("plwiz-PListWiz"))
                    ' With no fields the index is moved back to 2, so the code below shows the
                    ' step 2 picture again instead of step 3.
                    m_iCurStep = m_iCurStep - 1
                    Exit Select
                End If
            Case 4
                pnlStep4.Enabled = True
                m_PListGroups = ""
                Dim lCtr As Integer
                For lCtr = 0 To GroupsView.Items.Count - 1
                    m_PListGroups = m_PListGroups & DEL1 & GroupsView.Items(lCtr).ToString
                Next
                If lCtr > 0 Then
                    m_PListGroups = m_PListGroups.Remove(0, 1)
                    GroupsView.ContextMenu = CmnuListBox
                End If
                ' Shows only the file name part of the full path, cutting after the last backslash
                ' or slash.
                lblCName.Text = m_sPListName.Substring(m_sPListName.LastIndexOfAny({"\"c, "/"c}) + 1)
                lblCPartNum.Text = m_iRows
                lblCFieldNum.Text = lstFieldsAdded.Items.Count
                lblCGroupNum.Text = GroupsView.Items.Count
                btnNext.Text = Language.DISPLAYTEXT("Finish")
        End Select

        btnNext.Cursor = Cursors.Hand
        btnBack.Cursor = Cursors.Hand
        Cursor.Current = Cursors.Default
        picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True
        Application.DoEvents()
        If m_iCurStep = 3 Then txtGroup.Focus()
        m_bOnHold = False
    End Sub
    ''' <summary>
    ''' Resets the field and group lists and refills fields from the selected source. A built-in
    ''' template is a "|"-separated list of keys, and empty entries are skipped. A saved custom
    ''' template is loaded from TEMPLATEPATH by its shown name plus ".tpc". With the create-new row
    ''' selected nothing is loaded, and sTempContent stays Nothing.
    ''' </summary>
    Private Sub ChangeItems()
        lstFieldsAdded.Items.Clear()
        GroupsView.Items.Clear()
        Dim lCtr As Integer
        Dim sTempContent() As String
        If btnEdu.Checked = True Then
            sTempContent = Split(TEMPEDU, "|")
        ElseIf btnCorp.Checked = True Then
            sTempContent = Split(TEMPCORP, "|")
        ElseIf btnAllFields.Checked = True Then
            sTempContent = Split(TEMPALL, "|")
        ElseIf btnCustom.Checked = True Then
            If TempView.SelectedIndices.Count > 0 Then
                If TempView.Items(0).Selected = False Then
                    m_sCustomName = ""
                    LoadTemplate(m_oSettings.TEMPLATEPATH & "\" & TempView.SelectedItems(0).Text & ".tpc")
                End If
            End If
        End If
        If Not sTempContent Is Nothing Then
            For lCtr = 0 To sTempContent.Length - 1
                If sTempContent(lCtr) <> "" Then
                    lstFieldsAdded.Items.Add(Language.DISPLAYTEXT(sTempContent(lCtr)))
                End If
            Next
        End If
        ' Clearing the flag means the Finish step offers to save a template only for changes made
        ' after this load.
        m_bModified = False
    End Sub
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If m_bOnHold = True Then Exit Sub
        If btnNext.Text <> Language.DISPLAYTEXT("Finish") Then
            ChangeStep(True)
        Else
            ' Makes sure the saved name ends in ".tpp", appending it when the last four characters
            ' differ.
            If m_sPListName.Substring(m_sPListName.Length - 4, 4) = ".tpp" Then
                SaveParticipantList(m_sPListName)
            Else
                m_sPListName = m_sPListName & ".tpp"
                SaveParticipantList(m_sPListName)
            End If

            'Will only ask to save template if the template is a custom template and was modified
            If m_bModified = True And m_sCustomName = "" Then
                If MessageBox.Show(Language.DISPLAYTEXT("plwiz-MsgCurTempMod"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    Dim lCtr As Integer
                    Dim sNewName As String

                    ' Repeats the prompt while the name contains rejected characters, offering the
                    ' rejected name back as the default so the user can correct it; cancelling
                    ' leaves an empty name and skips saving.
                    Do
                        m_sCustomName = InputBox(Language.DISPLAYTEXT("plwiz-EntCustomTempName"), _
                                        "DraleZa", _
                                        IIf(m_sCustomName = "", Language.DISPLAYTEXT("plwiz-NewTemp") & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now().ToShortTimeString.Replace(":", "."), m_sCustomName))
                        'if user hits cancel on inputbox
                        If m_sCustomName = "" Then Exit Do
                    Loop While HasInvalidChars(m_sCustomName) = True

                    If m_sCustomName <> "" Then
                        lCtr = 2
                        sNewName = m_oSettings.TEMPLATEPATH & "\" & m_sCustomName & ".tpc"
                        Do While File.Exists(sNewName) = True
                            sNewName = m_oSettings.TEMPLATEPATH & "\" & m_sCustomName & "(" & lCtr.ToString & ").tpc"
                            lCtr += 1
                        Loop
                        m_sCustomName = sNewName
                    End If
                End If
            End If
            If m_sCustomName <> "" Then
                SaveTemplate()
            End If
            ' Set before Close so the flag is already in place when the closing events run.
            m_bFinished = True
            ' As the last page says, the new list opens in the Participant Information Dialog.
            m_fmDataGrid.ShowPartInfoDialog(m_sPListName)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Backward moves share ChangeStep with forward ones; the m_bOnHold check drops clicks made
    ''' while a step change is still pumping messages.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If m_bOnHold = True Then Exit Sub
        ChangeStep(False)
        btnBack.ForeColor = Color.White
    End Sub
    Private Sub frmPList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any exception here is ignored so the form still loads.
            FormatFormButtons(Me)
        Catch

        End Try
        ' The constructor checked the saved template's button, which ran Generic_CheckedChanged
        ' and set m_bRefill. The first move to step 2 then fills the fields.
        Timer1.Enabled = True
        m_bAllowEdit = False

        FillValidFieldsHash()

        ' Same date and time substitution as the template names, so the default list name passes
        ' HasInvalidChars.
        txtNamePlist.Text = Language.DISPLAYTEXT("plwiz-NewList") & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".")

        FillDefaultAutoLocations()

        picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True
    End Sub
    ''' <summary>
    ''' CheckedChanged fires for the radio being cleared as well as the one being set, so only the
    ''' newly checked button acts. Its Tag, read late-bound, becomes the template index. Clearing
    ''' TempView and its "Filled" tag makes the next switch to custom rebuild the template list from
    ''' disk.
    ''' </summary>
    Private Sub Generic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdu.CheckedChanged, btnCorp.CheckedChanged, btnAllFields.CheckedChanged
        If sender.checked = True Then
            m_sCustomName = ""
            TempView.Enabled = False
            btnDelete.Enabled = False
            EnableEditingControls(False)
            m_oSettings.TemplateIndex = Val(sender.tag)
            If TempView.Tag = "Filled" Then
                TempView.Items.Clear()
                TempView.Tag = ""
            End If
            m_bRefill = True
        End If
    End Sub

    ''' <summary>
    ''' The template list is filled once per switch to custom: row 0 is always the create-new entry,
    ''' followed by the saved templates. Selecting row 0 means moving on from step 1 starts a new
    ''' template unless another row is picked; index 3 is stored for the custom choice.
    ''' </summary>
    Private Sub btnCustom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustom.CheckedChanged
        If btnCustom.Checked = True Then
            'fill the template view if it is not filled
            If TempView.Tag <> "Filled" Then
                TempView.Items.Add(Language.DISPLAYTEXT("plwiz-CreateNewTemp"), 11)
                FillTemplates()
                TempView.Tag = "Filled"
            End If
            TempView.Enabled = True
            btnDelete.Enabled = True
            TempView.Items(0).Selected = True
            TempView.Focus()
            EnableEditingControls(True)
            m_oSettings.TemplateIndex = 3
            m_bRefill = True
        End If
    End Sub
    ''' <summary>
    ''' btnModify is shown exactly when the other editing controls are disabled.
    ''' </summary>
    Private Sub EnableEditingControls(ByVal [Value] As Boolean)

        txtMyField.Enabled = [Value]
        btnModify.Visible = IIf([Value] = True, False, True)
        tbrAddRemove.Visible = [Value]
        btnAddField.Enabled = [Value]
        lstFields.Enabled = [Value]

    End Sub

    ''' <summary>
    ''' Lists every file in TEMPLATEPATH whose extension is ".tpc" and shows its bare name, so
    ''' "C:\T\Sales.tpc" appears as "Sales"; ChangeItems rebuilds the path by adding ".tpc" back.
    ''' </summary>
    Private Sub FillTemplates()
        Dim lCtr As Integer
        Dim sHeader As String
        Dim arrFiles() As String
        arrFiles = Directory.GetFiles(m_oSettings.TEMPLATEPATH)

        For lCtr = 0 To arrFiles.Length - 1
            If arrFiles(lCtr).Substring(arrFiles(lCtr).LastIndexOf(".")) = ".tpc" Then
                sHeader = arrFiles(lCtr).Substring(arrFiles(lCtr).LastIndexOfAny({"\"c, "/"c}) + 1)
                TempView.Items.Add(sHeader.Substring(0, sHeader.Length - 4), 11)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares group names without regard to case by upper-casing both sides; an empty list
    ''' returns False.
    ''' </summary>
    Private Function ContainsGroup(ByVal Value As String) As Boolean
        Dim lvi As ListViewItem
        If GroupsView.Items.Count > 0 Then
            For Each lvi In GroupsView.Items
                If lvi.Text.ToUpper = Value.ToUpper Then
                    lvi = Nothing
                    Return True
                End If
            Next
        End If

        lvi = Nothing
        Return False
    End Function

End Class
