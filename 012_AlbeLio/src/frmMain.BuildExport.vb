' Builds delimited export text and a one-line preview from the grid of chosen columns, and paints
' the form's custom background. BuildExport walks the DataView columns, whose tags pick the kind
' of field, across every participant of every location and every checked question. Each finished
' line goes through WriteLine into m_sFullExport, which is shown in txtExport at the end. In
' preview mode the first finished line goes to BuildExample instead and the method stops. The
' Paint handler fills shapes through GetRoundedRect and GetCapsule, and Resize repaints because
' all of that geometry depends on the form's size.
Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When Example is True only the first line built is produced, for the preview box.
    ''' m_sFullExport is still cleared at the start, so a preview run empties any earlier full
    ''' export. Numeric column tags mark participant fields. "B" is a blank field, "J" joins the
    ''' next field onto the previous one, "Sp", "Sl" and "Sv" are scores, and "Q" and "A" are
    ''' question and answer parts.
    ''' </summary>
    Private Sub BuildExport(ByVal Example As Boolean)
        Dim bAddJoin, bFirstFrameLine As Boolean
        Dim tScore As String
        Dim tstr As String
        Dim result As Boolean
        Dim d, i, l As Integer
        Dim l2 As Int64
        Dim CurLine As String
        Dim tcal As String
        Dim LocCount, LocRespCount As Integer

        ' Both fields are reset so each run starts from empty output. m_bJoin is only ever set
        ' True further down, never back to False.
        m_sFullExport = ""
        m_bJoin = False

        ' A numeric delimiter such as "4" means that many spaces, so it becomes four spaces. This
        ' overwrites m_tExport.Delimiter itself, so later runs see the spaces and not the number.
        If (m_tExport.DelimiterFormat = False) Then
            If IsNumeric(m_tExport.Delimiter) Then
                m_tExport.Delimiter = Space(Val(m_tExport.Delimiter))
            End If
        End If

        ' Every loop below sets PBar.Value to a column index below the item count, so that count
        ' is the maximum. The value 100 is only a fallback for an empty grid.
        PBar.Visible = True
        If (DataView.Items.Count > 0) Then
            PBar.Maximum = DataView.Items.Count
        Else
            PBar.Maximum = 100
        End If

        If (m_tExport.Responses = True) Then
            If (m_tExport.HorizontalResults) Then
                If (m_tExport.Participants = True) Then
                    ' l is the location index and l2 is the participant's UnitID. Responses are
                    ' looked up by unit ID inside the location's PartResps, not by the
                    ' participant's position in the list.
                    For LocCount = 0 To UBound(m_tCurPartList.Location)
                        For LocRespCount = 0 To UBound(m_tCurPartList.Location(LocCount).Participant)
                            l = LocCount
                            l2 = m_tCurPartList.Location(LocCount).Participant(LocRespCount).UnitID
                            If Not m_tResponses(l).PartResps Is Nothing Then
                                ' A row is written only when the unit ID lies inside PartResps and
                                ' that unit has non-empty Responses. AndAlso stops the array read
                                ' when the ID is out of range.
                                If ((Not l2 > UBound(m_tResponses(l).PartResps)) AndAlso (Not m_tResponses(l).PartResps(l2).Responses = "")) Then
                                    tcal = ""
                                    For i = 0 To DataView.Items.Count - 1 'Col

                                        PBar.Value = i

                                        If IsNumeric(DataView.Items(i).Tag) Then

                                            CurLine = ""
                                            tstr = DataView.Items(i).Text
                                            ' The column's shown text is matched against the
                                            ' localized labels, so headings are recognised in the
                                            ' current language. Any other numeric column reads
                                            ' Pfields at the position that HeaderNameHash maps to
                                            ' that header text.
                                            Select Case tstr
                                                Case LanguageInitialization.DISPLAYTEXT.Item("Loc")
                                                    CurLine = m_tCurPartList.LocIndex(l)
                                                Case LanguageInitialization.DISPLAYTEXT.Item("Dev#")
                                                    CurLine = l2
                                                Case LanguageInitialization.DISPLAYTEXT.Item("DevID")
                                                    CurLine = m_tCurPartList.Location(l).Participant(LocRespCount).ID
                                                Case Else
                                                    CurLine = m_tCurPartList.Location(l).Participant(LocRespCount).Pfields(m_tCurPartList.HeaderNameHash(DataView.Items(i).Text))
                                            End Select

                                            ' After a "J" column the previous field's closing
                                            ' qualifier has been cut off, so this field is
                                            ' appended with the join delimiter in front and no
                                            ' opening qualifier.
                                            If (bAddJoin) Then
                                                tcal &= m_tExport.JoinDelimiter & CurLine & m_tExport.Qualifier & m_tExport.Delimiter
                                            Else
                                                tcal &= m_tExport.Qualifier & CurLine & m_tExport.Qualifier & m_tExport.Delimiter
                                            End If
                                            bAddJoin = False
                                        Else
                                            If (DataView.Items(i).Tag = "B") Then
                                                If (bAddJoin) Then
                                                    tcal &= m_tExport.JoinDelimiter & m_tExport.Qualifier & m_tExport.Delimiter
                                                Else
                                                    tcal &= m_tExport.Qualifier & m_tExport.Qualifier & m_tExport.Delimiter
                                                End If
                                                bAddJoin = False
                                            ElseIf (DataView.Items(i).Tag = "J") Then
                                                ' Worked example with qualifier ", delimiter "," and
                                                ' join delimiter "+". After field X, tcal is "X",
                                                ' and this step cuts off the last two characters,
                                                ' leaving "X with no closing quote or comma. The
                                                ' next field then appends +Y", which gives the
                                                ' single field "X+Y",
                                                bAddJoin = True
                                                ' When "J" is the first column there is nothing to
                                                ' cut, so the field is opened with the qualifier and
                                                ' the join delimiter.
                                                If (Len(tcal) = 0) Then
                                                    tcal = m_tExport.Qualifier & m_tExport.JoinDelimiter
                                                Else
                                                    tcal = tcal.Substring(0, tcal.Length - Len(m_tExport.Qualifier & m_tExport.Delimiter))
                                                End If
                                            ElseIf (DataView.Items(i).Tag = "Sp" Or DataView.Items(i).Tag = "Sl" Or DataView.Items(i).Tag = "Sv") Then
                                                ' The last character of the tag selects the score
                                                ' kind passed to GetScore. For example "Sl" gives
                                                ' "l", which maps to kind 2.
                                                tstr = DataView.Items(i).Tag.substring(DataView.Items(i).Tag.length - 1)
                                                If tstr = "p" Then
                                                    tScore = GetScore(l, LocRespCount, 1)
                                                ElseIf tstr = "l" Then
                                                    tScore = GetScore(l, LocRespCount, 2)
                                                ElseIf tstr = "v" Then
                                                    tScore = GetScore(l, LocRespCount, 3)
                                                End If
                                                If (bAddJoin) Then
                                                    tcal &= m_tExport.JoinDelimiter & tScore & m_tExport.Qualifier & m_tExport.Delimiter
                                                Else
                                                    tcal &= m_tExport.Qualifier & tScore & m_tExport.Qualifier & m_tExport.Delimiter
                                                End If
                                                bAddJoin = False
                                            End If
                                        End If
                                    Next
                                    ' A preview stops at the first participant row: it shows that
                                    ' row, hides and resets the bar, and leaves txtExport
                                    ' untouched.
                                    If (Example) Then
                                        Call BuildExample(tcal)
                                        PBar.Visible = False
                                        PBar.Value = 0
                                        Exit Sub
                                    End If
                                    result = WriteLine(tcal)
                                End If
                            End If
                        Next
                    Next
                End If
                ' In the horizontal layout the question rows come after the participant rows, and
                ' they are written even when Participants is off. m_tQnA is read from index 1
                ' while QuestionView is zero-based, so question i is list item i-1 and GetLine
                ' receives i-1.
                For i = 1 To UBound(m_tQnA)
                    If QuestionView.Items.Item(i - 1).Checked Then 'If export column - Then
                        CurLine = ""
                        For l = 0 To DataView.Items.Count - 1 'Col
                            PBar.Value = l
                            If (IsNumeric(DataView.Items(l).Tag) = False) Then
                                ' Numeric columns and tags ending in "S" are left out of question
                                ' rows. Every other tag is handed to GetLine with the question's
                                ' index.
                                If (DataView.Items(l).Tag.substring(DataView.Items(l).Tag.length - 1) <> "S") Then
                                    CurLine &= GetLine(DataView.Items(l).Tag, i - 1)
                                End If
                            End If
                        Next
                        If (Example) Then
                            Call BuildExample(CurLine)
                            PBar.Visible = False
                            PBar.Value = 0
                            Exit Sub
                        End If
                        result = WriteLine(CurLine)
                    End If
                Next
            Else
                ' In the vertical layout the question block comes first and holds only the Q and A
                ' columns. An unchecked question leaves CurLine empty, and the empty-line test
                ' below skips it.
                If (m_tExport.Questions = True) Then
                    For i = 1 To UBound(m_tQnA)
                        CurLine = ""
                        If QuestionView.Items.Item(i - 1).Checked Then 'If export column - Then
                            For l = 0 To DataView.Items.Count - 1 'Col
                                If (IsNumeric(DataView.Items(l).Tag) = False) Then
                                    tstr = CStr(DataView.Items(l).Tag)
                                    If (tstr = "Q") Then
                                        CurLine &= GetLine("Q", i - 1)
                                    ElseIf (tstr = "A") Then
                                        CurLine &= GetLine("A", i - 1)
                                    End If
                                End If
                            Next
                        End If
                        If (Not CurLine = "") Then
                            If (Example) Then
                                BuildExample(CurLine)
                                PBar.Visible = False
                                PBar.Value = 0
                                Exit Sub
                            End If
                            result = WriteLine(CurLine)
                        End If
                    Next
                End If
                For LocCount = 0 To UBound(m_tCurPartList.Location)
                    ' The current location is kept in m_iLocIndex while that location's
                    ' participants are written.
                    m_iLocIndex = LocCount
                    For LocRespCount = 0 To UBound(m_tCurPartList.Location(LocCount).Participant)
                        l = LocCount
                        l2 = m_tCurPartList.Location(LocCount).Participant(LocRespCount).UnitID
                        If Not m_tResponses(l).PartResps Is Nothing Then
                            If ((Not l2 > UBound(m_tResponses(l).PartResps)) AndAlso (Not m_tResponses(l).PartResps(l2).Responses = "")) Then
                                tcal = ""
                                For i = 0 To DataView.Items.Count - 1 'Col
                                    PBar.Value = i
                                    ' A participant line takes the numeric columns and every text
                                    ' tag except Q and A. Because of OrElse, a numeric tag is
                                    ' never compared with "Q" or "A".
                                    If IsNumeric(DataView.Items(i).Tag) OrElse ((DataView.Items(i).Tag <> "Q") AndAlso (DataView.Items(i).Tag <> "A")) Then
                                        If (Not IsNumeric(DataView.Items(i).Tag)) AndAlso (DataView.Items(i).Tag = "J") Then
                                            ' m_bJoin stays True for the rest of this export once
                                            ' any join column is met.
                                            m_bJoin = True
                                            If (Len(tcal) = 0) Then
                                                tcal = m_tExport.Qualifier & m_tExport.JoinDelimiter
                                            Else
                                                tcal = tcal.Substring(0, tcal.Length - Len(m_tExport.Qualifier & m_tExport.Delimiter))
                                            End If
                                        Else
                                            tcal &= GetLine(CStr(DataView.Items(i).Tag), LocRespCount)
                                        End If
                                    End If
                                Next
                                If (Example) Then
                                    BuildExample(tcal)
                                    PBar.Visible = False
                                    PBar.Value = 0
                                    Exit Sub
                                End If
                                result = WriteLine(tcal)
                            End If
                        End If
                    Next
                Next
            End If
        Else
            ' Without responses the columns are walked in order. The question block is written
            ' where a "Ques" column stands, and the participant block at the first numeric column.
            ' Column order therefore decides which block comes first, and each column showing the
            ' "Ques" label writes the question block again.
            For d = 1 To DataView.Items.Count
                PBar.Value = d
                If DataView.Items.Item(d - 1).Text = LanguageInitialization.DISPLAYTEXT.Item("Ques") Then 'If export column - Then
                    For i = 1 To UBound(m_tQnA)
                        If QuestionView.Items.Item(i - 1).Checked Then 'If export column - Then
                            CurLine = ""
                            For l = 0 To DataView.Items.Count - 1 'Col
                                If (Not IsNumeric(DataView.Items(l).Tag)) Then
                                    If DataView.Items(l).Tag.substring(DataView.Items(l).Tag.length - 1) <> "S" Then
                                        CurLine &= GetLine(DataView.Items(l).Tag, i - 1)
                                    End If
                                End If
                            Next
                            If (Example) Then
                                Call BuildExample(CurLine)
                                PBar.Visible = False
                                PBar.Value = 0
                                Exit Sub
                            End If
                            result = WriteLine(CurLine)
                        End If
                    Next
                End If
                ' bFirstFrameLine makes the participant block run only once, at the first numeric
                ' column, however many numeric columns follow.
                If (IsNumeric(DataView.Items(d - 1).Tag)) And (bFirstFrameLine = False) Then
                    bFirstFrameLine = True
                    For LocCount = 0 To UBound(m_tCurPartList.Location)
                        m_iLocIndex = LocCount
                        For LocRespCount = 0 To UBound(m_tCurPartList.Location(LocCount).Participant)
                            l = LocCount
                            l2 = m_tCurPartList.Location(LocCount).Participant(LocRespCount).UnitID
                            ' AndAlso keeps PartResps from being read when HasResponses is False or
                            ' the unit ID lies past the array.
                            If (m_tResponses(l).HasResponses = True) AndAlso (Not l2 > UBound(m_tResponses(l).PartResps)) AndAlso Not m_tResponses(l).PartResps(l2).Responses = "" Then
                                CurLine = ""
                                For i = 1 To DataView.Items.Count 'Col
                                    PBar.Value = i - 1
                                    ' Here a text tag is kept only if it is "B", "J" or starts
                                    ' with "S"; any other text tag is skipped. "B" falls through
                                    ' to GetLine below.
                                    If (Not IsNumeric(DataView.Items(i - 1).Tag)) Then
                                        If DataView.Items(i - 1).Tag = "B" Then 'add blank
                                        ElseIf DataView.Items(i - 1).Tag = "J" Then
                                        ElseIf Not DataView.Items(i - 1).Tag.substring(0, 1) = "S" Then
                                            Continue For
                                        End If
                                    End If
                                    If (Not IsNumeric(DataView.Items(i - 1).Tag)) AndAlso DataView.Items(i - 1).Tag = "J" Then
                                        m_bJoin = True
                                        If (Len(CurLine) = 0) Then
                                            CurLine = m_tExport.Qualifier & m_tExport.JoinDelimiter
                                        Else
                                            CurLine = CurLine.Substring(0, CurLine.Length - Len(m_tExport.Qualifier & m_tExport.Delimiter))
                                        End If
                                    Else
                                        CurLine &= GetLine(DataView.Items(i - 1).Tag, LocRespCount)
                                    End If
                                Next
                                If (Example) Then
                                    BuildExample(CurLine)
                                    PBar.Visible = False
                                    PBar.Value = 0
                                    Exit Sub
                                End If
                                result = WriteLine(CurLine)
                            End If
                        Next
                    Next
                End If
            Next
        End If
        'Finally, Display it
        If Not Example Then
            ' Only a full export reaches txtExport. A preview run that built no line also leaves
            ' it unchanged.
            txtExport.Text = m_sFullExport
        End If
        PBar.Visible = False
        PBar.Value = 0
    End Sub

    ''' <summary>
    ''' Strips one trailing delimiter from the line and appends it to m_sFullExport. The result is
    ''' True on success. On an exception nothing is appended and the function returns its default,
    ''' False.
    ''' </summary>
    Private Function WriteLine(ByVal CurString As String) As Boolean
        Dim tstr As String
        Try
            ' The start index is the line length minus the delimiter length. For a line shorter
            ' than the delimiter, such as "" with ",", the index is negative, Substring throws,
            ' and the line is dropped. For "ab," with "," the line becomes "ab".
            tstr = CurString.Substring((CurString.Length) - m_tExport.Delimiter.Length)

            If tstr = m_tExport.Delimiter Then
                CurString = CurString.Substring(0, (CurString.Length - CStr(m_tExport.Delimiter).Length))
            End If

            ' The first line is stored without a leading newline, and each later one is prefixed
            ' with vbNewLine. A line that ends up empty leaves m_sFullExport at "", so the next
            ' line also gets no newline.
            If m_sFullExport = "" Then
                m_sFullExport = CurString
            Else
                m_sFullExport &= vbNewLine & CurString
            End If
            Return True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Applies the same trailing-delimiter trim as WriteLine, then shows the line in txtExample. If
    ''' the string is shorter than the delimiter the exception is swallowed and the preview box
    ''' keeps its old text.
    ''' </summary>
    Private Sub BuildExample(ByVal CurString As String)
        Dim tstr As String
        Try
            tstr = CurString.Substring((CurString.Length - m_tExport.Delimiter.Length))
            If tstr = m_tExport.Delimiter Then
                CurString = CurString.Substring(0, (CurString.Length - m_tExport.Delimiter.Length))
            End If
            txtExample.Text = CurString
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the scheme list acts as a click on Next, with btnNext passed as the sender.
    ''' </summary>
    Private Sub SchemeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchemeView.DoubleClick
        Call btnNext_Click(btnNext, e)
    End Sub

    'custom background
    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        '239 150 21
        '251 230 148
        Dim SurroundColor(0) As Color
        Dim NewBrush As Brush
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        ' The ellipse is centred on the right edge and runs past it. For example, with Width 600
        ' and Height 400 it spans x 400 to 800 and y 100 to 700, so only its left half can show.
        gp.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))
        Dim b As System.Drawing.Drawing2D.PathGradientBrush = New System.Drawing.Drawing2D.PathGradientBrush(gp)
        SurroundColor(0) = Color.FromArgb(251, 230, 148)
        b.SurroundColors = SurroundColor
        ' The gradient runs from orange at the ellipse centre to the pale colour at its rim.
        b.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(b, gp)

        ' The first path and brush are disposed before the same variables take the second shape.
        gp.Dispose()
        b.Dispose()
        gp = New System.Drawing.Drawing2D.GraphicsPath
        ' A small circle, a quarter of the height across, is centred on the left edge near the
        ' bottom. With Height 400 it is 100 by 100 with its centre at (0, 350).
        gp.AddEllipse(0 - CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        b = New System.Drawing.Drawing2D.PathGradientBrush(gp)
        SurroundColor(0) = Color.FromArgb(251, 230, 148)
        b.SurroundColors = SurroundColor
        b.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(b, gp)

        ' A black rounded panel is drawn, then a white one on the same origin but one pixel
        ' smaller, so a one-pixel black edge shows along the right and bottom. The shift of 18
        ' left and 77 up puts the top and left corners outside the form. The white panel covers
        ' the gradients except in the right and bottom strips it leaves uncovered.
        Dim newrect As New RectangleF(0 - 18, 0 - 77, Me.Width, Me.Height)
        NewBrush = Brushes.Black
        Using rgn As Region = GetRoundedRect(newrect, 12.0)
            e.Graphics.FillRegion(NewBrush, rgn)
        End Using

        newrect = New RectangleF(0 - 18, 0 - 77, Me.Width - 1, Me.Height - 1)
        NewBrush = Brushes.White
        Using rgn As Region = GetRoundedRect(newrect, 12.0)
            e.Graphics.FillRegion(NewBrush, rgn)
        End Using

        ' The bar starts at x = 12, since Width - (Width - 12) is 12, and sits 66 above the
        ' bottom. It is as wide as the form, so it runs off the right edge. The blue copy is
        ' shifted one pixel right and down, leaving a black line along the top and left.
        newrect = New RectangleF(Me.Width - (Me.Width - 12), Me.Height - 66, Me.Width, Me.Height / 4)
        NewBrush = Brushes.Black
        Using rgn As Region = GetRoundedRect(newrect, 7.0)
            e.Graphics.FillRegion(NewBrush, rgn)
        End Using

        newrect = New RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - 66 + 1, Me.Width, Me.Height / 4)
        NewBrush = New SolidBrush(Color.FromArgb(51, 153, 255))
        Using rgn As Region = GetRoundedRect(newrect, 7.0)
            e.Graphics.FillRegion(NewBrush, rgn)
        End Using

        ' The first path and gradient brush were disposed above; these are the second ones.
        gp.Dispose()
        b.Dispose()
        ' At this point NewBrush is the SolidBrush created for the blue bar. The earlier stock
        ' Brushes.Black and Brushes.White were only referenced, not created here.
        NewBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Outlines a rounded rectangle in black, going clockwise from the top-left corner. Each corner
    ''' gets a quarter arc in a square box of the given diameter, and straight lines join the arcs
    ''' half a diameter in from the corners. For example, with x 10, y 10, width 100, height 50 and
    ''' diameter 20, the top line runs from x 20 to x 100 at y 10. CInt rounds half-diameters, so an
    ''' odd diameter such as 5 gives 2, not 2.5.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)
        Dim rect As New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        Dim CornerRectangle As New RectangleF(rect.Location, New SizeF(m_diameter, m_diameter)) 'Top-Left corner

        objGraphics.DrawArc(Pens.Black, CornerRectangle, 180, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis) 'Top Line

        ' The same corner box is moved clockwise, only one coordinate per corner.
        CornerRectangle.X = rect.Right - m_diameter        'Top-Right corner
        objGraphics.DrawArc(Pens.Black, CornerRectangle, 270, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2)) 'Right Line

        CornerRectangle.Y = rect.Bottom - m_diameter        'Bottom-Right corner
        objGraphics.DrawArc(Pens.Black, CornerRectangle, 0, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight) 'Bottom Line

        CornerRectangle.X = rect.Left                     'Bottom-Left corner
        objGraphics.DrawArc(Pens.Black, CornerRectangle, 90, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + CInt(m_diameter / 2), m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2)) 'Left Line
    End Sub

    ''' <summary>
    ''' Returns a region that the caller owns and disposes; the Paint handler does this with Using.
    ''' Worked example: radius 12 on a rectangle 100 high stays rounded because 12 &lt; 50. Radius 7
    ''' on a bar 10 high becomes a capsule because 7 &gt;= 5.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region
        If Radius <= 0 Then Return New Region(BaseRect)                                   'zero radius means no roundedRectangle...
        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then Return GetCapsule(BaseRect) 'radius too large, make into capsule...

        ' The corner arcs are drawn in square boxes of twice the radius, moved clockwise from
        ' corner to corner.
        Dim Diameter As Single = Radius * 2.0
        Dim CornerRectangle As New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter)) 'Top-Left corner
        Dim GraphPath As New GraphicsPath
        With GraphPath
            .AddArc(CornerRectangle, 180, 90)                                    'Top-Left corner

            CornerRectangle.X = BaseRect.Right - Diameter                        'Top-Right corner
            .AddArc(CornerRectangle, 270, 90)

            CornerRectangle.Y = BaseRect.Bottom - Diameter                       'Bottom-Right corner
            .AddArc(CornerRectangle, 0, 90)

            CornerRectangle.X = BaseRect.Left                                    'Bottom-Left corner
            .AddArc(CornerRectangle, 90, 90)

            ' Successive arcs in one open figure are joined by straight lines, giving the top,
            ' right and bottom edges. CloseFigure adds the left edge back to the start.
            .CloseFigure()
        End With

        Dim rgn As New Region(GraphPath)
        ' The path is disposed here, after the region has been built from it.
        GraphPath.Dispose()
        Return rgn
    End Function

    ''' <summary>
    ''' Makes a capsule whose round ends are semicircles as wide as the shorter side, or a plain
    ''' circle when both sides are equal.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region
        Dim Diameter As Single
        Dim GraphPath As New GraphicsPath
        Dim CornerRect As RectangleF

        With GraphPath
            Try
                If BaseRect.Width > BaseRect.Height Then                          'Horizontal capsule
                    Diameter = BaseRect.Height
                    CornerRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    ' For a width of 100 and a height of 20, the left box sits at x 0 and the arc
                    ' from 90 through 270 degrees draws the left half circle. The right box at x
                    ' 80 draws the right half from 270 degrees.
                    .AddArc(CornerRect, 90, 180)
                    CornerRect.X = BaseRect.Right - Diameter
                    .AddArc(CornerRect, 270, 180)
                ElseIf BaseRect.Height > BaseRect.Width Then                      'Vertical capsule
                    Diameter = BaseRect.Width
                    CornerRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    ' A vertical capsule uses the top half from 180 degrees and, after the box
                    ' moves down, the bottom half from 0 degrees.
                    .AddArc(CornerRect, 180, 180)
                    CornerRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(CornerRect, 0, 180)
                Else                                                              'Circle
                    .AddEllipse(BaseRect)
                End If
            Catch Exc As Exception                                                'Should never happen  :)
                ' On any exception the shape falls back to the ellipse inside the rectangle.
                .AddEllipse(BaseRect)
            Finally
                ' Finally closes the figure on both the normal path and the fallback path.
                .CloseFigure()
            End Try
        End With

        Dim rgn As New Region(GraphPath)
        GraphPath.Dispose()
        Return rgn
    End Function

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The whole background is derived from Width and Height, so every resize forces a full
        ' repaint.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Toggles the item's index in ChkChangedIndex, so each index is held at most once. An item
    ''' checked and then unchecked again drops out, leaving only items whose state changed an odd
    ''' number of times.
    ''' </summary>
    Private Sub EditQuesView_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles EditQuesView.ItemChecked
        If ChkChangedIndex.Contains(e.Item.Index) Then
            ChkChangedIndex.Remove(e.Item.Index)
        Else
            ChkChangedIndex.Add(e.Item.Index)
        End If
    End Sub

End Class
