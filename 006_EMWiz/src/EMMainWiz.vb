' Runs a three-page modal wizard that signs in to a roster web service, lists the user's classes
' and imports the rosters of the checked ones. ShowWizard seeds the server, user name and
' password, lets a server saved in loginfo.xml override the given one, shows the form and returns
' sOutPrep once it closes. btnNext_Click and btnBack_Click move between pages by iStep. Step 2
' fills sClasses and the class list, and step 3 reads each checked class's roster XML into
' sOutPrep and saves the server through WriteToXML. The Paint handler draws the gradient blobs,
' rounded panels and button bar behind the pages, using GetRoundedRect and GetCapsule.
Imports System.ComponentModel

Public Class EMMainWiz

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Appearance Code"
    ''' <summary>
    ''' Paints the form background in layers, so later fills cover earlier ones: two gradient
    ''' ellipses, a black rounded rectangle, a white one over it, then a black and a blue button
    ''' bar.
    ''' </summary>
    Private Sub EMMainWiz_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'draw background gradient
        Dim Colors As Color() = New Color(0) {}
        Dim Path As System.Drawing.Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        ' The ellipse is sized from the form height and pushed past the right and bottom edges, so
        ' only part of it shows. For a 400x300 form it sits at (250,75) and is 300 by 450.
        Path.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))

        Dim PathGradientBrush As System.Drawing.Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(Path)
        Colors(0) = Color.FromArgb(251, 230, 148)
        ' SurroundColors gets a one-element array, so the whole outline fades to the same pale
        ' color from the orange centre.
        PathGradientBrush.SurroundColors = Colors
        PathGradientBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(PathGradientBrush, Path)

        ' The first path and brush are released before their variables are reused for the second
        ' ellipse.
        Path.Dispose()
        PathGradientBrush.Dispose()
        Path = New System.Drawing.Drawing2D.GraphicsPath
        ' For a height of 300 this is a 75x75 circle at (-38,225). Its centre lies on the left
        ' edge near the bottom, so about half of it shows.
        Path.AddEllipse(0 - CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        PathGradientBrush = New System.Drawing.Drawing2D.PathGradientBrush(Path)
        Colors(0) = Color.FromArgb(251, 230, 148)
        PathGradientBrush.SurroundColors = Colors
        PathGradientBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(PathGradientBrush, Path)

        'Create an instance of Rectangle F
        Dim pathRect As Drawing.RectangleF = New RectangleF(-18, -77, Me.Width, Me.Height)
        'Set its color
        Dim fillColor As Brush = System.Drawing.Brushes.Black

        ' The offset (-18,-77) puts the top-left corner outside the form, so mainly the
        ' bottom-right rounded corner is visible.
        Using rgn As Region = GetRoundedRect(pathRect, 12)
            e.Graphics.FillRegion(fillColor, rgn)
        End Using

        'REGION 2 - 3D effect
        pathRect = New RectangleF(-18, -77, Me.Width - 1, Me.Height - 1)
        ' The white layer is one pixel narrower and shorter, so a one-pixel black line is left
        ' along its right and bottom edges.
        fillColor = System.Drawing.Brushes.White


        Using rgn As Region = GetRoundedRect(pathRect, 12)
            e.Graphics.FillRegion(fillColor, rgn)
        End Using

        'REGION 3 - Button bar
        pathRect = New RectangleF(Me.Width - (Me.Width - 12), Me.Height - 66, Me.Width, Me.Height / 4)
        ' The bar starts 12 pixels from the left and 66 above the bottom. It is as wide as the
        ' form, so it runs off the right edge, and its height is a quarter of the form height.
        fillColor = System.Drawing.Brushes.Black

        Using rgn As Region = GetRoundedRect(pathRect, 7)
            e.Graphics.FillRegion(fillColor, rgn)
        End Using

        'REGION 4 - 3D Effect

        pathRect = New RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - 66 + 1, Me.Width, Me.Height / 4)
        ' Shifting the blue bar one pixel right and down leaves a black line on its top and left.
        ' This brush is created here, unlike the shared stock brushes, so it is the one disposed
        ' at the end.
        fillColor = New SolidBrush(Color.FromArgb(51, 153, 255))

        Using rgn As Region = GetRoundedRect(pathRect, 7)
            e.Graphics.FillRegion(fillColor, rgn)
        End Using


        ' Releases the second ellipse's path and brush, plus the SolidBrush now held in fillColor.
        Path.Dispose()
        PathGradientBrush.Dispose()
        fillColor.Dispose()

    End Sub

    ''' <summary>
    ''' Draws only an outline in black: four corner arcs of the given diameter joined by four
    ''' straight lines. Each line is inset by diameter \ 2 so it meets the arc ends; with diameter
    ''' 10 the top line runs from x+5 to x+width-5.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, _
                                    ByVal m_intxAxis As Integer, _
                                    ByVal m_intyAxis As Integer, _
                                    ByVal m_intWidth As Integer, _
                                    ByVal m_intHeight As Integer, _
                                    ByVal m_diameter As Integer)
        'method to draw a rounded-corner rectangle
        Dim objRectangle As New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        ' One diameter-sized square is moved to each corner in turn, top-left, top-right,
        ' bottom-right, bottom-left, matching the start angles 180, 270, 0 and 90.
        Dim objBounds As New RectangleF(objRectangle.Location, _
                                                New SizeF(m_diameter, m_diameter))
        'arc 1
        objGraphics.DrawArc(Pens.Black, objBounds, 180, 90)
        'line 1
        objGraphics.DrawLine(Pens.Black, m_intxAxis + (m_diameter \ 2), _
                                             m_intyAxis, _
                                             m_intxAxis + m_intWidth - (m_diameter \ 2), _
                                             m_intyAxis)
        'arc 2
        objBounds.X = objRectangle.Right - m_diameter
        objGraphics.DrawArc(Pens.Black, objBounds, 270, 90)
        'line 2
        objGraphics.DrawLine(Pens.Black, m_intxAxis + m_intWidth, _
                                             m_intyAxis + (m_diameter \ 2), _
                                             m_intxAxis + m_intWidth, _
                                             m_intyAxis + m_intHeight - (m_diameter \ 2))
        'arc 3
        objBounds.Y = objRectangle.Bottom - m_diameter
        objGraphics.DrawArc(Pens.Black, objBounds, 0, 90)
        'line 3
        objGraphics.DrawLine(Pens.Black, m_intxAxis + (m_diameter \ 2), _
                                             m_intyAxis + m_intHeight, _
                                             m_intxAxis + m_intWidth - _
                                             (m_diameter \ 2), m_intyAxis + _
                                             m_intHeight)
        'arc 4
        objBounds.X = objRectangle.Left
        objGraphics.DrawArc(Pens.Black, objBounds, 90, 90)
        'line 4
        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + _
                                             (m_diameter \ 2), m_intxAxis, _
                                             m_intyAxis + m_intHeight - _
                                             (m_diameter \ 2))
    End Sub


    ''' <summary>
    ''' Builds a filled region with rounded corners. Radius 0 or less gives a plain rectangle, and a
    ''' radius of at least half the shorter side gives a capsule. Otherwise the result is four
    ''' 90-degree arcs joined into one closed figure.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region
        'draw rounded rectangle, modified to work with the .net framework

        'if corner radius is less than or equal to zero, return the original rectangle 
        If Radius <= 0.0F Then
            Return New Region(BaseRect)
        End If

        'if the corner radius is greater than or equal to half the width, or height (whichever is shorter) then return a capsule instead of a lozenge 

        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then
            ' For example, a 100x20 rectangle with radius 10 or more becomes a capsule, because 10
            ' >= min(100,20)/2.
            Return GetCapsule(BaseRect)
        End If

        'create the arc for the rectangle sides and declare a graphics path object for the drawing 
        Dim Diameter As Single = Radius * 2.0F
        Dim SizeF As New SizeF(Diameter, Diameter)
        ' The arc square starts at the top-left corner and is moved around clockwise. GraphicsPath
        ' joins each new arc to the end of the previous one with a straight line, which forms the
        ' straight sides.
        Dim ArcRect As New RectangleF(BaseRect.Location, SizeF)
        Dim RoundedRect As New Drawing2D.GraphicsPath

        With RoundedRect
            'top left arc 
            .AddArc(ArcRect, 180, 90)

            'top right arc 
            ArcRect.X = BaseRect.Right - Diameter
            .AddArc(ArcRect, 270, 90)

            'bottom right arc 
            ArcRect.Y = BaseRect.Bottom - Diameter
            .AddArc(ArcRect, 0, 90)

            'bottom left arc
            ArcRect.X = BaseRect.Left
            .AddArc(ArcRect, 90, 90)

            ' CloseFigure adds the last side, from the bottom-left arc back up to the top-left
            ' arc.
            .CloseFigure()

        End With

        Dim rgn As New Region(RoundedRect)
        ' The Region holds its own copy of the shape, so the path can be disposed before the
        ' region is returned.
        RoundedRect.Dispose()
        Return rgn

    End Function


    ''' <summary>
    ''' Builds a capsule whose round ends have the diameter of the shorter side. A square input
    ''' gives a circle, and if any path call throws, the catch falls back to the ellipse of the
    ''' rectangle.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region

        'declare a new graphics path 
        Dim RoundedRect As New Drawing2D.GraphicsPath
        Dim Diameter As Single
        Dim ArcRect As RectangleF

        With RoundedRect

            Try

                'if the width is more than the height 
                If BaseRect.Width > BaseRect.Height Then

                    'set the diameter to the height 
                    Diameter = BaseRect.Height
                    ' Wide case: the left half-circle sweeps from the bottom (90) to the top, and
                    ' the right one from the top (270) to the bottom. The path's automatic joining
                    ' lines become the straight top and bottom edges.
                    ArcRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))

                    'define the left arc 
                    .AddArc(ArcRect, 90, 180)

                    'define the right arc 
                    ArcRect.X = BaseRect.Right - Diameter
                    .AddArc(ArcRect, 270, 180)

                    'if the height is more than the width
                ElseIf BaseRect.Height > BaseRect.Width Then

                    'set the diameter to the width 
                    Diameter = BaseRect.Width
                    ' Tall case: the top half-circle sweeps from 180, and the bottom one starts at
                    ' 0 once the square is moved down.
                    ArcRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))

                    'define the top arc 
                    .AddArc(ArcRect, 180, 180)

                    'define the bottom arc 
                    ArcRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(ArcRect, 0, 180)

                Else

                    'if the height and width are equal (ie. a square or circle) then add an ellipse 
                    .AddEllipse(BaseRect)

                End If

                'catch any exceptions and add an ellipse to ensure there is something to be returned 
            Catch exp As Exception

                'if the height and width are equal (ie. a square or circle) then add an ellipse 
                .AddEllipse(BaseRect)

            Finally
                ' The figure is closed in Finally, so whichever branch ran, the shape ends up
                ' closed.
                .CloseFigure()
            End Try

        End With

        Dim rgn As New Region(RoundedRect)
        RoundedRect.Dispose()
        Return rgn

    End Function

#End Region

    ''' <summary>
    ''' One row per checked class: column 0 is the class list text and column 1 is the roster as
    ''' repeated "Last,First,Device," triples. In the shown code only step 3 assigns it, so it stays
    ''' Nothing if the wizard is cancelled earlier.
    ''' </summary>
    Public sOutPrep(,) As String
    Public sServer As String, sUname As String, sPW As String
    Dim m_oEMI As LicenseManager.LMWebService
    ''' <summary>
    ''' Current page, 1 to 3. It chooses what Next and Back do.
    ''' </summary>
    Dim iStep As Integer = 1
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
    ''' <summary>
    ''' Filled in step 2. Step 3 indexes it by classList positions, so the list must keep the same
    ''' order as this array.
    ''' </summary>
    Dim sClasses() As LicenseManager.FacultyClass
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' Form.ActiveForm is Nothing when no form of the application is active, so every
            ' cursor change is wrapped to ignore that exception.
            Form.ActiveForm.Cursor = Cursors.WaitCursor
        Catch ex As Exception
        End Try
        ' Both buttons act only while the import option is selected; otherwise Next just resets
        ' the cursor.
        If rdImp.Checked = True Then 'import
            Select Case iStep
                Case 1
                    btnBack.Enabled = True
                    pnlPage1.SendToBack()
                    pnlPage2.BringToFront()
                    ' Page 2 starts with the values passed to ShowWizard, or with the saved server
                    ' if one was read.
                    server.Text = sServer
                    uname.Text = sUname
                    pass.Text = sPW
                    iStep = 2
                Case 2
                    Dim i, a As Integer
                    lblBad.Text = ""
                    ' Empty fields are checked one at a time, and only the first missing one is
                    ' reported.
                    If server.Text = "" Then
                        lblBad.Text = "You must enter a server name."
                        Try
                            Form.ActiveForm.Cursor = Cursors.Default
                        Catch exp As Exception
                        End Try
                        Exit Sub
                    End If
                    If uname.Text = "" Then
                        lblBad.Text = "You must enter a user name."
                        Try
                            Form.ActiveForm.Cursor = Cursors.Default
                        Catch exp As Exception
                        End Try
                        Exit Sub
                    End If
                    If pass.Text = "" Then
                        lblBad.Text = "You must enter a password."
                        Try
                            Form.ActiveForm.Cursor = Cursors.Default
                        Catch exp As Exception
                        End Try
                        Exit Sub
                    End If
                    ' Client credentials stay off while ConnectionSettings runs and are switched
                    ' on only after it returns True. The service URL is the server text with the
                    ' .asmx name appended.
                    m_oEMI.UseClientCredentials = False
                    If m_oEMI.ConnectionSettings(uname.Text, pass.Text, server.Text & "/tplicman.asmx") = True Then
                        m_oEMI.UseClientCredentials = True
                        Try
                            ' If this call throws, sClasses is set to Nothing, so the loop
                            ' below throws and shows the log-in message.
                            sClasses = m_oEMI.GetFacultyClasses
                        Catch exp As Exception
                            MsgBox(exp.ToString)
                            sClasses = Nothing
                        End Try

                        Try
                            i = 0
                            classList.Clear()
                            classList.BeginUpdate()
                            ' A failure while filling the list, including a Nothing sClasses, is
                            ' reported as a log-in error, and the wizard stays on page 2.
                            For a = 0 To sClasses.Length - 1
                                classList.Items.Add(sClasses(a).m_ClassCode & " " & sClasses(a).m_ClassName)
                            Next
                            classList.EndUpdate()
                        Catch exp As Exception
                            lblBad.Text = "Your log-in information is incorrect."
                            Try
                                Form.ActiveForm.Cursor = Cursors.Default
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End Try
                    Else
                        lblBad.Text = "Either the server could not be found or your log-in information is incorrect."
                        Try
                            Form.ActiveForm.Cursor = Cursors.Default
                        Catch exp As Exception
                        End Try
                        Exit Sub
                    End If
                    ' The page changes to 3 only after classes were listed, and Next now reads
                    ' "Finish".
                    btnNext.Text = "Finish"
                    pnlPage2.SendToBack()
                    pnlPage3.BringToFront()

                    iStep = 3
                Case 3
                    Try
                        If classList.CheckedItems.Count > 0 Then 'this will only check at least one item is selected
                            ' The row count equals the number of checked classes. Each class's row
                            ' index i follows the order of CheckedItems.
                            ReDim sOutPrep(classList.CheckedItems.Count - 1, 1)
                            Dim i As Integer, a As Integer, b As Integer, sFirst() As String, sLast() As String, sRole() As String
                            Dim oXMLdoc As System.Xml.XmlDocument, oXMLnde As System.Xml.XmlNode, sOutPut As String
                            Dim sVar As String
                            For i = 0 To classList.CheckedItems.Count - 1 'Loop through classes
                                sOutPut = "" 'reset string
                                ' The field arrays are cleared between classes, and only the
                                ' first a entries are read below.
                                a = 0 'participant count
                                Erase sFirst, sLast, sRole
                                oXMLdoc = New System.Xml.XmlDocument() 'reset xml doc
                                oXMLdoc.XmlResolver = Nothing
                                ' CheckedIndices maps the i-th checked item back to its index in
                                ' classList, and so in sClasses. After this line b is free again
                                ' and is reused as the output loop counter.
                                b = classList.CheckedIndices(i)
                                ' GetRoster returns XML text. Each child of its root element is
                                ' one participant, and that participant's own children carry the
                                ' fields.
                                oXMLdoc.LoadXml(m_oEMI.GetRoster(sClasses(b).m_ClassCode))
                                oXMLnde = oXMLdoc.DocumentElement
                                If oXMLnde.HasChildNodes Then
                                    Dim oXMLpart As System.Xml.XmlNode
                                    Dim oXMLvars As System.Xml.XmlNode
                                    For Each oXMLpart In oXMLnde.ChildNodes
                                        If oXMLpart.HasChildNodes Then
                                            ' The arrays grow by one slot only for participants
                                            ' that have child nodes. A field missing from a
                                            ' participant stays Nothing, which joins as an empty
                                            ' string.
                                            ReDim Preserve sLast(a), sFirst(a), sRole(a)
                                            For Each oXMLvars In oXMLpart.ChildNodes
                                                sVar = oXMLvars.Name
                                                If sVar = "Device" Then
                                                    sRole(a) = oXMLvars.InnerText
                                                ElseIf sVar = "LastName" Then
                                                    sLast(a) = oXMLvars.InnerText
                                                ElseIf sVar = "FirstName" Then
                                                    sFirst(a) = oXMLvars.InnerText
                                                End If
                                            Next
                                            a += 1
                                        End If
                                    Next

                                End If

                                'now to output all vars read from this file
                                For b = 0 To a - 1
                                    ' With two participants this gives "L1,F1,D1,L2,F2,D2,",
                                    ' always ending with a comma. No participants gives an empty
                                    ' string.
                                    sOutPut &= sLast(b) & "," & sFirst(b) & "," & sRole(b) & ","
                                Next
                                sOutPrep(i, 0) = classList.CheckedItems(i).Text
                                sOutPrep(i, 1) = sOutPut
                            Next
                        Else
                            MsgBox("You must check at least one class to continue.", MsgBoxStyle.Information, "DraleZa")
                            Try
                                Form.ActiveForm.Cursor = Cursors.Default
                            Catch exp As Exception
                            End Try
                            Exit Sub
                        End If

                        Label1.Text = "Import Successfully Completed"
                        ' DoEvents lets the success text paint before the settings file is written
                        ' and the form closes.
                        Application.DoEvents()

                        WriteToXML()

                        ' A short pause keeps the success message visible before Close, after
                        ' which ShowWizard returns sOutPrep.
                        Threading.Thread.Sleep(200)
                        Close()
                    Catch exp As Exception
                        Try
                            Form.ActiveForm.Cursor = Cursors.Default
                        Catch ex As Exception
                        End Try
                        ' A roster that cannot be loaded or parsed aborts the whole import. Rows
                        ' already filled stay in sOutPrep, and the wizard stays on page 3.
                        MsgBox("The class rosters could not be imported: " & exp.Message, MsgBoxStyle.Exclamation, "DraleZa")
                    End Try
            End Select
        End If
        ' Paths that reach the end of the handler reset the cursor here. Paths that exit early
        ' reset it before leaving.
        Try
            Form.ActiveForm.Cursor = Cursors.Default
        Catch exp As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the service object each time the form loads and starts on page 1.
    ''' </summary>
    Private Sub EMMainWiz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oEMI = New LicenseManager.LMWebService
        iStep = 1
        pnlPage1.BringToFront()
    End Sub
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If rdImp.Checked = True Then
            Select Case iStep
                Case 2
                    ' Page 2 goes back to page 1, which has no earlier page, so Back is disabled
                    ' and any error text is cleared.
                    btnBack.Enabled = False
                    pnlPage2.SendToBack()
                    pnlPage1.BringToFront()
                    iStep = 1
                    lblBad.Text = ""
                Case 3
                    ' Page 3 goes back to page 2 and restores the "Next" caption. The class list
                    ' keeps its contents until step 2 runs again.
                    btnNext.Text = "Next"
                    pnlPage3.SendToBack()
                    pnlPage2.BringToFront()
                    iStep = 2
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Blocks until the wizard closes and returns sOutPrep, whatever it holds at that point. The
    ''' optional owner is passed on to ShowDialog.
    ''' </summary>
    Public Function ShowWizard(Optional ByRef owner As System.Windows.Forms.IWin32Window = Nothing, Optional ByVal sServe As String = "", Optional ByVal sUN As String = "", Optional ByVal sPass As String = "") As String(,)
        sServer = sServe
        sUname = sUN
        sPW = sPass
        Try
            ' The settings file lives in a subfolder of the user's application-data folder. The
            ' folder is created if needed, so a later save in WriteToXML has somewhere to go.
            Dim sSetUp As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            Dim sSetUpFile As String, readXMLdoc As System.Xml.XmlDocument, oXMLnde As System.Xml.XmlNode, oXMLpart As System.Xml.XmlNode, oXMLvars As System.Xml.XmlNode
            If System.IO.Directory.Exists(sSetUp) = False Then System.IO.Directory.CreateDirectory(sSetUp)
            sSetUpFile = sSetUp & "loginfo.xml"
            readXMLdoc = New System.Xml.XmlDocument()
            readXMLdoc.XmlResolver = Nothing
            ' A missing or malformed file, or any other read error, is swallowed, and the argument
            ' values are kept.
            readXMLdoc.Load(sSetUpFile)
            oXMLnde = readXMLdoc.DocumentElement
            ' Only a root named tplogin is read. Within it, only the ip element under a TPEM child
            ' is used, and it replaces the server passed in.
            If oXMLnde.Name = "tplogin" Then
                If oXMLnde.HasChildNodes Then
                    For Each oXMLpart In oXMLnde.ChildNodes
                        If oXMLpart.Name = "TPEM" Then
                            If oXMLpart.HasChildNodes Then
                                For Each oXMLvars In oXMLpart.ChildNodes
                                    Select Case oXMLvars.Name
                                        Case "ip"
                                            sServer = oXMLvars.InnerText
                                    End Select
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Catch exp As Exception
        End Try

        If owner Is Nothing Then
            ShowDialog()
        Else
            ShowDialog(owner)
        End If
        ' If Cancel or the title bar closed the form, this is Nothing unless step 3 had already
        ' filled it.
        Return sOutPrep
    End Function

    ''' <summary>
    ''' Saves the current server text as tplogin/TPEM/ip in loginfo.xml. It is declared without a
    ''' return type and returns no value.
    ''' </summary>
    Public Function WriteToXML()
        Try
            Dim sSetUp As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            Dim sSetUpFile As String
            If System.IO.Directory.Exists(sSetUp) = False Then System.IO.Directory.CreateDirectory(sSetUp)
            sSetUpFile = sSetUp & "loginfo.xml"
            'write info to external xml; if does not exist; then will create it; read it and add more settings to it and save it.
            Dim readXMLdoc As New System.Xml.XmlDocument(), oXMLelmt As System.Xml.XmlElement, oXMLnde As System.Xml.XmlNode
            readXMLdoc.XmlResolver = Nothing
            Try
                ' When the file loads, only its TPEM element is replaced and every other child of
                ' the root is kept. SelectSingleNode finds only the first TPEM, so only that one
                ' is removed.
                readXMLdoc.Load(sSetUpFile)
                oXMLelmt = readXMLdoc.DocumentElement
                If oXMLelmt.SelectSingleNode("TPEM") IsNot Nothing Then
                    oXMLelmt.RemoveChild(oXMLelmt.SelectSingleNode("TPEM"))
                End If
                oXMLnde = readXMLdoc.CreateElement("TPEM")
                Dim x As System.Xml.XmlNode = readXMLdoc.CreateElement("ip")
                x.InnerText = server.Text
                oXMLnde.AppendChild(x)
                oXMLelmt.AppendChild(oXMLnde)
                'save data
                readXMLdoc.Save(sSetUpFile)
            Catch exp As Exception
                ' Any failure in the update path, such as a missing or unreadable file, falls back
                ' to writing a new file that holds only the server. This discards whatever the old
                ' file contained.
                Dim sMake As String = ""
                ' The server text is escaped, so a "<" or "&" in it is kept as text.
                sMake = "<tplogin>" & _
                            "<TPEM>" & _
                                "<ip>" & System.Security.SecurityElement.Escape(server.Text) & "</ip>" & _
                            "</TPEM>" & _
                        "</tplogin>"
                readXMLdoc.LoadXml(sMake)
                ' A Nothing encoding makes XmlTextWriter write UTF-8, and Formatting.None writes
                ' the XML without indentation.
                Dim tw As New System.Xml.XmlTextWriter(sSetUpFile, Nothing)
                tw.Formatting = Xml.Formatting.None
                readXMLdoc.Save(tw)
                tw.WriteEndDocument()
                tw.Close()
                tw = Nothing
            End Try
        Catch exp As Exception
            ' This is reached only if the fallback write itself fails, for example when the folder
            ' cannot be created or written.
            MsgBox("Error Writing Settings File; your settings may have not been saved.", MsgBoxStyle.Exclamation, "DraleZa")
        End Try
    End Function

End Class
