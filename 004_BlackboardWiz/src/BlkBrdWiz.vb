Imports System.IO
Imports System.Threading
Imports System.Xml

Public Class BlkBrdWiz
    Public sOutPrep(,) As String
    Public sServer As String
    Public sUname As String
    Public sPW As String
    ''' <summary>
    ''' The wizard starts on the login page (2). Load brings pnlPage2 to the front, and Back is
    ''' enabled only after reaching page 3.
    ''' </summary>
    Public iCount As Integer = 2
    Public bImp As Boolean = True 'default to import
    Public bExist As Boolean = False 'is there Blackboard info saved from before?
    Public iField As Integer = 0
    ''' <summary>
    ''' These are course IDs remembered across runs. The list can be Nothing when no settings file
    ''' exists.
    ''' </summary>
    Public sCList() As String
    Public bCList As Boolean = False


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' SetFormText reads Language.DISPLAYTEXT, so it must run after InitLanguage.
        Language.InitLanguage()
        SetFormText()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub SetFormText()
        'This sub sets the text strings for the form to the specified language.
        btnCancel.Text = CStr(Language.DISPLAYTEXT("Cancel"))
        btnBack.Text = CStr(Language.DISPLAYTEXT("Back"))
        btnNext.Text = CStr(Language.DISPLAYTEXT("Next"))
        gbxTask.Text = CStr(Language.DISPLAYTEXT("SelectTask"))
        rdExp.Text = CStr(Language.DISPLAYTEXT("ExportGrade"))
        rdImp.Text = CStr(Language.DISPLAYTEXT("ImportList"))
        lblInter.Text = CStr("Blackboard " & Language.DISPLAYTEXT("Interface"))
        lblLogIn.Text = CStr(Language.DISPLAYTEXT("Login"))
        lblPass.Text = CStr(Language.DISPLAYTEXT("Pwd"))
        lblUName.Text = CStr(Language.DISPLAYTEXT("User"))
        lblServer.Text = CStr(Language.DISPLAYTEXT("Server"))
        lblClass.Text = CStr(Language.DISPLAYTEXT("ClassSelect"))
        'Clear field values
        cbxFields.Items.Clear()
        'reload with new language strings
        cbxFields.Items.AddRange(New Object() {Language.DISPLAYTEXT("FieldCompany"), Language.DISPLAYTEXT("FieldTitle"), Language.DISPLAYTEXT("FieldDept"), Language.DISPLAYTEXT("FieldCountry"), Language.DISPLAYTEXT("FieldWeb"), Language.DISPLAYTEXT("FieldHome"), Language.DISPLAYTEXT("FieldWork"), Language.DISPLAYTEXT("FieldFax"), Language.DISPLAYTEXT("FieldMobile")})
        lblFields.Text = CStr(Language.DISPLAYTEXT("SelectField"))
        classD.Text = CStr(Language.DISPLAYTEXT("SelectCourseID"))
        lblMax.Text = CStr(Language.DISPLAYTEXT("MaxValCol"))
        lblCol.Text = CStr(Language.DISPLAYTEXT("ColName"))
        Me.Text = CStr("Blackboard " & Language.DISPLAYTEXT("Wizard"))
    End Sub

    Private Sub BlkBrdWiz_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'Draw the background form gradients
        Dim myColors(0) As System.Drawing.Color
        Dim myBrush As System.Drawing.Brush
        Dim myRect As System.Drawing.RectangleF
        'First, gradient from right side
        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
        ' The ellipse is centered on the right edge. With Height 280 it starts at x = Width-140, y
        ' = 70, and is 280 wide by 420 tall.
        myPath.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), CInt(Me.Height), CInt(Me.Height * 1.5))
        Dim myGradient As New System.Drawing.Drawing2D.PathGradientBrush(myPath)
        myColors(0) = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        myGradient.SurroundColors = myColors
        myGradient.CenterColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        e.Graphics.FillPath(myGradient, myPath)
        myPath.Dispose()
        myGradient.Dispose()
        'Second, gradent from bottom left corner
        myPath = New System.Drawing.Drawing2D.GraphicsPath
        ' This is a small ellipse centered on the left edge near the bottom, spanning x -H/8..H/8
        ' and y 3H/4..H.
        myPath.AddEllipse(0 - CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        myGradient = New System.Drawing.Drawing2D.PathGradientBrush(myPath)
        myColors(0) = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(148, Byte), Integer))
        myGradient.SurroundColors = myColors
        myGradient.CenterColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        e.Graphics.FillPath(myGradient, myPath)
        'Draw shadow for lower right corner
        myRect = New System.Drawing.RectangleF(CInt(-18), CInt(-77), CInt(Me.Width), CInt(Me.Height))
        myBrush = System.Drawing.Brushes.Black
        Using rgn As Region = GetRoundedRect(myRect, 12)
            e.Graphics.FillRegion(myBrush, rgn)
        End Using
        myRect = New System.Drawing.RectangleF(CInt(-18), CInt(-77), CInt(Me.Width - 1), CInt(Me.Height - 1))
        myBrush = System.Drawing.Brushes.White
        Using rgn As Region = GetRoundedRect(myRect, 12)
            e.Graphics.FillRegion(myBrush, rgn)
        End Using
        'Draw shadow for header
        myRect = New System.Drawing.RectangleF(CInt(Me.Width - (Me.Width - 12)), CInt(Me.Height - 66), CInt(Me.Width), CSng(Me.Height / 4))
        myBrush = System.Drawing.Brushes.Black
        Using rgn As Region = GetRoundedRect(myRect, 7)
            e.Graphics.FillRegion(myBrush, rgn)
        End Using
        myRect = New System.Drawing.RectangleF(CInt(Me.Width - (Me.Width - 12) + 1), CInt(Me.Height - 66 + 1), CInt(Me.Width), CSng(Me.Height / 4))
        myBrush = New SolidBrush(Color.FromArgb(51, 153, 255))
        Using rgn As Region = GetRoundedRect(myRect, 7)
            e.Graphics.FillRegion(myBrush, rgn)
        End Using
        myPath.Dispose()
        myGradient.Dispose()
        myBrush.Dispose()

    End Sub

    ''' <summary>
    ''' This draws the outline only, with four quarter arcs joined by lines. m_diameter is the full
    ''' corner diameter.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, _
                                    ByVal m_intxAxis As Integer, _
                                    ByVal m_intyAxis As Integer, _
                                    ByVal m_intWidth As Integer, _
                                    ByVal m_intHeight As Integer, _
                                    ByVal m_diameter As Integer)
        Dim objRectangleF As RectangleF
        Dim objRectangle As RectangleF
        objRectangle = New RectangleF(m_intxAxis, _
                                      m_intyAxis, _
                                      m_intWidth, _
                                      m_intHeight)
        objRectangleF = New RectangleF(objRectangle.Location, _
                                       New SizeF(m_diameter, m_diameter))
        objGraphics.DrawArc(Pens.Black, objRectangleF, 180, 90)
        ' CInt uses banker's rounding, so a diameter of 5 gives an offset of 2, and a diameter of
        ' 7 gives 4.
        objGraphics.DrawLine(Pens.Black, _
                             m_intxAxis + CInt(m_diameter / 2), _
                             m_intyAxis, _
                             m_intxAxis + m_intWidth _
                             - CInt(m_diameter / 2), _
                             m_intyAxis)
        objRectangleF.X = objRectangle.Right - m_diameter
        objGraphics.DrawArc(Pens.Black, objRectangleF, 270, _
                            90)
        objGraphics.DrawLine(Pens.Black, _
                             m_intxAxis + m_intWidth, _
                             m_intyAxis + CInt(m_diameter / 2), _
                             m_intxAxis + m_intWidth, _
                             (m_intyAxis + m_intHeight) _
                             - CInt(m_diameter / 2))
        objRectangleF.Y = objRectangle.Bottom - m_diameter
        objGraphics.DrawArc(Pens.Black, objRectangleF, _
                            0, 90)
        objGraphics.DrawLine(Pens.Black, _
                             m_intxAxis + CInt(m_diameter / 2), _
                             m_intyAxis + m_intHeight, _
                             m_intxAxis + m_intWidth _
                             - CInt(m_diameter / 2), _
                             m_intyAxis + m_intHeight)
        objRectangleF.X = objRectangle.Left
        objGraphics.DrawArc(Pens.Black, objRectangleF, _
                            90, 90)
        objGraphics.DrawLine(Pens.Black, _
                             m_intxAxis, _
                             m_intyAxis + _
                             CInt(m_diameter / 2), m_intxAxis, _
                             (m_intyAxis + m_intHeight) - _
                             CInt(m_diameter / 2))
    End Sub

    ''' <summary>
    ''' Radius 0 or less returns a plain rectangle. A radius of at least half the shorter side
    ''' returns a capsule. For example, radius 12 on a rectangle with a 24px side gives a capsule.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region
        ' if corner radius is less than or equal to zero, 
        ' return the original rectangle 
        If Radius <= 0.0F Then Return New Region(BaseRect)

        ' if the corner radius is greater than or equal to 
        ' half the width, or height (whichever is shorter) 
        ' then return a capsule instead of a lozenge 
        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then Return GetCapsule(BaseRect)

        ' create the arc for the rectangle sides and declare 
        ' a graphics path object for the drawing 
        Dim Diameter As Single = Radius * 2.0F
        Dim SizeF As New SizeF(Diameter, Diameter)
        Dim ArcRect As New RectangleF(BaseRect.Location, SizeF)
        Dim Path As New Drawing2D.GraphicsPath

        ' The arcs go clockwise from the top left. CloseFigure joins them with straight edges.
        With Path
            ' top left arc 
            .AddArc(ArcRect, 180, 90)

            ' top right arc 
            ArcRect.X = BaseRect.Right - Diameter
            .AddArc(ArcRect, 270, 90)

            ' bottom right arc 
            ArcRect.Y = BaseRect.Bottom - Diameter
            .AddArc(ArcRect, 0, 90)

            ' bottom left arc
            ArcRect.X = BaseRect.Left
            .AddArc(ArcRect, 90, 90)

            .CloseFigure()
        End With

        Dim rgn As New Region(Path)
        Path.Dispose()
        Return rgn
    End Function
    ''' <summary>
    ''' A wide rectangle gets half-circle ends on the left and right, and a tall one gets them on
    ''' the top and bottom. A square becomes a circle. On any error the ellipse of the rectangle is
    ''' used instead.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region
        Dim Diameter As Single
        Dim ArcRect As RectangleF
        Dim Path As New Drawing2D.GraphicsPath

        Try
            With Path
                If BaseRect.Width > BaseRect.Height Then
                    ' return horizontal capsule 
                    Diameter = BaseRect.Height
                    ArcRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    .AddArc(ArcRect, 90, 180)
                    ArcRect.X = BaseRect.Right - Diameter
                    .AddArc(ArcRect, 270, 180)
                ElseIf BaseRect.Height > BaseRect.Width Then
                    ' return vertical capsule 
                    Diameter = BaseRect.Width
                    ArcRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    .AddArc(ArcRect, 180, 180)
                    ArcRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(ArcRect, 0, 180)
                Else
                    ' return circle 
                    .AddEllipse(BaseRect)
                End If
            End With
        Catch Excpt As Exception
            Path.AddEllipse(BaseRect)
        Finally
            Path.CloseFigure()
        End Try

        Dim rgn As New Region(Path)
        Path.Dispose()
        Return rgn
    End Function

    ''' <summary>
    ''' owner is optional. Without it the dialog is shown unowned.
    ''' </summary>
    Public Function ShowWizard(Optional ByRef owner As System.Windows.Forms.IWin32Window = Nothing, Optional ByVal sServe As String = "", Optional ByVal sUN As String = "", Optional ByVal sPass As String = "") As String(,)
        'This function should be used to show the wizard.  An optional owner of type IWin32Window can be passed in.
        'Optional parameters are IP and User info.
        Dim strSetPath As String 'path to the settings file data folder
        Dim xmlSettings As XmlDocument 'XML file that holds settings
        Dim vNode As XmlNode 'holds value of all the nodes
        Dim nSearch As XmlNode 'temp node for searching
        Dim nValue As XmlNode 'holds value of just sub nodes

        ' The caller's server value is only a default. A saved "ip" in the settings file overrides
        ' it.
        sServer = sServe 'populate default server IP into class-scoped variable
        sUname = sUN
        sPW = sPass

        ' A missing file, unreadable XML or unexpected layout leaves the defaults in place. bExist
        ' becomes True only when a Blackboard node is found under a tplogin root.
        Try
            'Get the path to the settings file
            strSetPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\DraleZa\"
            If Not Directory.Exists(strSetPath) Then Directory.CreateDirectory(strSetPath)
            Dim strFile As String = strSetPath & "loginfo.xml"
            xmlSettings = New XmlDocument()
            xmlSettings.Load(strFile)
            vNode = xmlSettings.DocumentElement
            'Assume root node is "tplogin" and look for "Blackboard" 1st-level sub nodes
            If vNode.Name = "tplogin" AndAlso vNode.HasChildNodes Then
                For Each nSearch In vNode.ChildNodes
                    If nSearch.Name = "Blackboard" Then
                        'LMS info found!
                        bExist = True
                        'Now, traverse the 2nd-level nodes to find what we need
                        If nSearch.HasChildNodes Then
                            For Each nValue In nSearch.ChildNodes
                                Select Case nValue.Name
                                    Case "ip"
                                        sServer = nValue.InnerText
                                    Case "fieldID"
                                        Try
                                            iField = Integer.Parse(nValue.InnerText)
                                        Catch ex As Exception
                                            iField = 0 'default value, if anything goes wrong
                                        End Try
                                    Case "courselist"
                                        If nValue.InnerText <> "" Then
                                            ' Course IDs are stored ';'-separated, so an ID that
                                            ' contains ';' reloads as two entries.
                                            sCList = nValue.InnerText.Split(CChar(";"))
                                            bCList = True
                                        Else
                                            bCList = False
                                        End If
                                End Select
                            Next
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            'Do nothing--continue on with logging in/form display.
        End Try


        If owner Is Nothing Then
            Me.ShowDialog()
        Else
            Me.ShowDialog(owner)
        End If

        ' The return value is Nothing if the user cancels or closes the dialog before an import
        ' succeeds.
        Return sOutPrep
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        'Movement between "pages" of the wizard is done by setting one page to visible
        'and hiding the other page.  In the end, that's just a fancier panel.
        Me.Cursor = Cursors.WaitCursor 'waiting type cursor
        Select Case iCount
            Case 1
                'show page 2
                server.Text = sServer
                uname.Text = sUname
                pass.Text = sPW
                pnlPage1.SendToBack()
                pnlPage2.BringToFront()
                pnlPage2.Visible = True
                pnlPage1.Visible = False
                iCount = 2
            Case 2
                ' The task is read when leaving the login page. rdExp is disabled in the designer,
                ' so import is the only selectable task.
                bImp = rdImp.Checked
                ' The fields are checked in order: server, user, then password. Only the first
                ' empty one is reported.
                If server.Text = "" Then
                    lblBad.Text = CStr(Language.DISPLAYTEXT("EntServer"))
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If uname.Text = "" Then
                    lblBad.Text = CStr(Language.DISPLAYTEXT("EntUser"))
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If pass.Text = "" Then
                    lblBad.Text = CStr(Language.DISPLAYTEXT("EntPwd"))
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' The button reads Finish while on page 3. Back restores Next.
                btnNext.Text = CStr(Language.DISPLAYTEXT("Finish"))
                If bCList = True Then
                    'load combo box list of courses to import/export from previous saves
                    txtCourse.BeginUpdate()
                    Dim i As Integer = 0
                    For i = 0 To sCList.Length - 1
                        If Not txtCourse.Items.Contains(sCList(i)) Then txtCourse.Items.Add(sCList(i))
                    Next
                    txtCourse.EndUpdate()
                End If
                'Show page 3
                pnlPage2.SendToBack()
                pnlPage3.BringToFront()
                pnlPage3.Visible = True
                pnlPage2.Visible = False
                'Vary panel visibility by task
                mValue.Visible = Not (bImp)
                colName.Visible = Not (bImp)
                lblMax.Visible = Not (bImp)
                lblCol.Visible = Not (bImp)
                cbxFields.Visible = bImp
                lblFields.Visible = bImp
                If bImp = True Then
                    cbxFields.SelectedIndex = iField
                End If
                If bImp = True Then
                    classD.Text = CStr(Language.DISPLAYTEXT("EntCourseImp"))
                Else
                    classD.Text = CStr(Language.DISPLAYTEXT("EntCourseExp"))
                End If
                iCount = 3
                btnBack.Enabled = True
            Case 3
                If txtCourse.Text = "" Then
                    'No course specified
                    ls10.Text = CStr(Language.DISPLAYTEXT("MustEntCourse"))
                    Try
                        Form.ActiveForm.Cursor = Cursors.Default
                    Catch ex As Exception
                        'don't know why this doesn't work sometimes
                    End Try
                    Exit Sub
                Else
                    'store the course ID for next time
                    Try
                        ' Array.IndexOf uses an exact, case-sensitive match, so "ABC101" and
                        ' "abc101" are stored as separate entries. When sCList is Nothing, IndexOf
                        ' throws and the catch below starts a new one-entry list.
                        If Array.IndexOf(sCList, txtCourse.Text) > -1 Then
                            'exists already
                        Else
                            'add to list
                            ReDim Preserve sCList(sCList.Length)
                            sCList(sCList.Length - 1) = txtCourse.Text
                        End If
                    Catch ex As Exception
                        'Error--maybe no crash save file or no elements in the list
                        ReDim Preserve sCList(0)
                        sCList(0) = txtCourse.Text
                    End Try
                    Dim bGood As Boolean = False
                    If bImp = True Then
                        bGood = Import()
                        ls10.Text = CStr(Language.DISPLAYTEXT("Import") & " ")
                    Else
                        'Need a column name
                        If colName.Text = "" Then
                            'Need a column name
                            ls10.Text = CStr(Language.DISPLAYTEXT("MustEntCol"))
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                        If mValue.Text = "" Then
                            'Need a max value
                            ls10.Text = CStr(Language.DISPLAYTEXT("MustEntMaxVal"))
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                        Try
                            'make sure it's actually having a number
                            Dim iTest As Integer = Convert.ToInt32(mValue.Text)
                            'Now that we know it's good
                        Catch ex As Exception
                            'keep dialog open and flag a message
                            ls10.Text = CStr(Language.DISPLAYTEXT("MustEntMaxVal"))
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End Try
                        bGood = Export()
                        ls10.Text = CStr(Language.DISPLAYTEXT("Export") & " ")
                    End If
                    ' The order matters. DoEvents lets the success text paint before Thread.Sleep
                    ' blocks the UI thread for one second. The settings are written only after a
                    ' successful run, and then the dialog closes.
                    If bGood Then
                        ls10.Text = CStr(ls10.Text & Language.DISPLAYTEXT("Success"))
                        Application.DoEvents()
                        iCount = 4
                        Me.Cursor = Cursors.Default
                        'Save the info to the XML file
                        WriteToXML()
                        Thread.Sleep(1000)
                        Me.Close()
                    Else
                        ls10.Text = CStr(Language.DISPLAYTEXT("Failed"))
                    End If
                End If
        End Select
        ' Form.ActiveForm is Nothing when another application has focus, so setting Cursor on it
        ' can throw. The try blocks absorb that.
        Try
            Form.ActiveForm.Cursor = Cursors.Default
        Catch ex As Exception
            'don't know why this doesn't work sometimes
        End Try
    End Sub

    Public Sub WriteToXML()
        Dim strSetPath As String 'path to the settings file data folder
        Dim xmlSettings As XmlDocument 'XML file that holds settings
        Try
            'Get the path to the settings file
            strSetPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\DraleZa\"
            If Not Directory.Exists(strSetPath) Then Directory.CreateDirectory(strSetPath)
            Dim strFile As String = strSetPath & "loginfo.xml"
            xmlSettings = New XmlDocument()
            Dim nBlkBrd As XmlNode
            Dim nCData As XmlNode 'data/side node
            ' If the existing file cannot be loaded, the catch replaces the whole file with a
            ' document holding only the Blackboard node.
            Try
                'The file exists!
                xmlSettings.Load(strFile)
                'we're going to overwrite the single Blackboard node that is here!
                'Remove any existing Blackboard node first
                If xmlSettings.DocumentElement.SelectSingleNode("Blackboard") IsNot Nothing Then xmlSettings.DocumentElement.RemoveChild(xmlSettings.DocumentElement.SelectSingleNode("Blackboard"))
                'Add the info
                nBlkBrd = xmlSettings.CreateElement("Blackboard")
                'Add the required data/side elements
                nCData = xmlSettings.CreateElement("ip")
                nCData.InnerText = server.Text
                nBlkBrd.AppendChild(nCData)
                'concatenate the course list info
                Dim data As String = ""
                Dim i As Integer = 0
                For i = 0 To sCList.Length - 1
                    data &= sCList(i) & ";"
                Next
                ' This drops the final ';'. sCList must hold at least one entry here, which
                ' btnNext guarantees by adding the current course before Import runs. An empty
                ' list would make Substring throw.
                data = data.Substring(0, data.Length - 1)
                nCData = xmlSettings.CreateElement("courselist")
                nCData.InnerText = data
                nBlkBrd.AppendChild(nCData)
                nCData = xmlSettings.CreateElement("fieldID")
                nCData.InnerText = CStr(iField)
                nBlkBrd.AppendChild(nCData)
                xmlSettings.DocumentElement.AppendChild(nBlkBrd)
                'Save the document
                xmlSettings.Save(CStr(strFile))
            Catch ex As Exception
                'File not found, so we'll create it
                Dim data As String = ""
                Dim xmlWriter As XmlTextWriter
                Dim v As String = ""
                Dim i As Integer = 0
                For i = 0 To sCList.Length - 1
                    v &= sCList(i) & ";"
                Next
                v = v.Substring(0, v.Length - 1)
                ' This path builds the document from scratch, with the same element names that
                ' ShowWizard reads back.
                data = "<tplogin><Blackboard><ip>" & System.Security.SecurityElement.Escape(server.Text) & "</ip><courselist>" & System.Security.SecurityElement.Escape(v) & "</courselist><fieldID>" & CStr(iField) & "</fieldID></Blackboard></tplogin>"
                xmlSettings.LoadXml(data)

                ' A Nothing encoding makes XmlTextWriter write UTF-8. Formatting.None writes the
                ' file as a single line.
                xmlWriter = New XmlTextWriter(CStr(strFile), Nothing)
                xmlWriter.Formatting = Formatting.None
                xmlSettings.Save(xmlWriter)
                xmlWriter.WriteEndDocument()
                xmlWriter.Close()
                xmlWriter = Nothing
            End Try
        Catch ex As Exception
            ' Save errors are reported, but the wizard still closes after a successful import.
            MsgBox(Language.DISPLAYTEXT("MsgErrSave"), MsgBoxStyle.Exclamation, "DraleZa")
        End Try
    End Sub

    Public Function Import() As Boolean
        Dim bGood As Boolean = False
        Dim strBlk As String
        Dim BbSvc As BlackboardWiz.UserWS2.BbUserWS 'BB User Web Service
        Dim BbSvcC As BlackboardWiz.CourseWS1.BbCourseWS 'BB Course Web Service
        Dim BbSvcMS As BlackboardWiz.CourseMembershipWS1.BbCourseMembershipWS 'BB Course Membership Web Service
        Dim Auth As BlackboardWiz.UserWS2.BbAuthentication 'BB Authentication credentials
        Dim AuthC As BlackboardWiz.CourseWS1.BbAuthentication
        Dim AuthMS As BlackboardWiz.CourseMembershipWS1.BbAuthentication
        Dim myUser As BlackboardWiz.UserWS2.User 'BB object for user info
        Dim uPass As String 'password
        Dim uname As String 'username
        Dim strCourse As String
        Dim crs() As BlackboardWiz.CourseWS1.Course
        Dim courseId As BlackboardWiz.CourseMembershipWS1.BbId
        Dim courseide As BlackboardWiz.CourseMembershipWS1.BbId
        Dim cMember() As BlackboardWiz.CourseMembershipWS1.CourseMembership
        Dim course As BlackboardWiz.CourseWS1.Course
        Dim con As BlackboardWiz.CourseMembershipWS1.Membership

        Try
            strBlk = server.Text
            If server.Text.IndexOf("http://", StringComparison.OrdinalIgnoreCase) < 0 AndAlso server.Text.IndexOf("https://", StringComparison.OrdinalIgnoreCase) < 0 Then
                strBlk = "https://" & strBlk
            End If
            'Create an instance of the web services
            BbSvcC = New BlackboardWiz.CourseWS1.BbCourseWS
            BbSvcC.Url = strBlk & "/BlackboardWebServices/CourseWebService.asmx"
            BbSvc = New BlackboardWiz.UserWS2.BbUserWS
            BbSvc.Url = strBlk & "/BlackboardWebServices/UserWebService.asmx"
            BbSvcMS = New BlackboardWiz.CourseMembershipWS1.BbCourseMembershipWS
            BbSvcMS.Url = strBlk & "/BlackboardWebServices/CourseMembershipWebService.asmx"
            'Log in to the web service with the entered Bb account.
            Auth = New BlackboardWiz.UserWS2.BbAuthentication 'initialize instance of authentication class
            'log in to read the course roles
            uname = Me.uname.Text
            uPass = Me.pass.Text
            strCourse = Me.txtCourse.Text
            Auth.bbUser = uname
            Auth.bbAuthenticationType = BlackboardWiz.UserWS2.BbAuthenticationType.BbAuthentication
            ' The user service computes the password hash, and the same hash is sent to all three
            ' services. Each proxy has its own BbAuthentication type, so the credentials are built
            ' three times.
            Auth.bbPassword = BbSvc.GetMD5Hash(uPass)
            BbSvc.BbAuthenticationValue = Auth
            myUser = BbSvc.LoadByExternalUserKey(uname)
            'Establish the Course Authentication
            AuthC = New BlackboardWiz.CourseWS1.BbAuthentication
            AuthC.bbUser = uname
            AuthC.bbAuthenticationType = BlackboardWiz.CourseWS1.BbAuthenticationType.BbAuthentication
            AuthC.bbPassword = BbSvc.GetMD5Hash(uPass)
            BbSvcC.BbAuthenticationValue = AuthC
            Dim coursesV As New BlackboardWiz.CourseWS1.AdminCourse
            coursesV.CourseServiceLevel = BlackboardWiz.CourseWS1.CourseServiceLevel.Full 'retrieve max info
            coursesV.BatchUid = strCourse
            crs = BbSvcC.LoadByCourseTemplate(coursesV)
            'make sure there's only one course
            If crs.Length <> 1 Then
                'Error!  You should only send one course!
                bGood = False
            Else
                course = crs(0)
                'Check course members
                con = New BlackboardWiz.CourseMembershipWS1.Membership
                'Make an id class of type courseid
                courseId = New BlackboardWiz.CourseMembershipWS1.BbId
                'Set values in courseid class
                courseide = New BlackboardWiz.CourseMembershipWS1.BbId
                courseide.Key = crs(0).Id.Key
                courseide.DataTypeString = crs(0).Id.DataTypeString
                courseide.ContainerString = crs(0).Id.ContainerString
                'Establish the Course Membership WS Authentication
                AuthMS = New BlackboardWiz.CourseMembershipWS1.BbAuthentication
                AuthMS.bbUser = uname
                AuthMS.bbAuthenticationType = BlackboardWiz.CourseMembershipWS1.BbAuthenticationType.BbAuthentication
                AuthMS.bbPassword = BbSvc.GetMD5Hash(uPass)
                BbSvcMS.BbAuthenticationValue = AuthMS
                ' The membership template is filtered by both the course batch UID and the course
                ' key from the course lookup. Only Key is copied into the id.
                con.CourseBatchUid = strCourse
                Dim id As BlackboardWiz.CourseMembershipWS1.BbId
                id = New BlackboardWiz.CourseMembershipWS1.BbId
                id.Key = courseide.Key
                con.CourseId = id
                'Load the members info
                cMember = BbSvcMS.LoadByTemplate(con)
                ' Arrays are declared with an upper bound of cMember.Length, so they hold one more
                ' slot than there are members. n counts only non-faculty members and never exceeds
                ' cMember.Length. For example, 3 members with 1 faculty gives arrays of length 4
                ' and n = 2.
                Dim studFirst(cMember.Length) As String
                Dim studLast(cMember.Length) As String
                Dim studField(cMember.Length) As String
                Dim fieldname As String = ""
                Dim n As Integer = 0
                Dim i As Integer
                For i = 0 To cMember.Length - 1
                    'Get the user's information
                    Dim uinfo As BlackboardWiz.UserWS2.User = BbSvc.LoadById(cMember(i).UserId.Key)
                    'This is a bit convoluted as we need control over this.
                    If uinfo.InstitutionalRole.ToString.Equals("Faculty") = False Then 'only add students
                        studFirst(n) = uinfo.GivenName
                        studLast(n) = uinfo.FamilyName
                        ' iField is only updated when at least one non-faculty member exists.
                        ' WriteToXML persists this value.
                        iField = cbxFields.SelectedIndex
                        fieldname = cbxFields.SelectedItem.ToString 'translated field name
                        ' The field is chosen by comparing translated text, not by index. These
                        ' keys must match the ones SetFormText loads into cbxFields. If none
                        ' matches, studField(n) stays Nothing and concatenates as an empty field.
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldCompany")) Then studField(n) = uinfo.Company
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldTitle")) Then studField(n) = uinfo.JobTitle
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldDept")) Then studField(n) = uinfo.Department
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldCountry")) Then studField(n) = uinfo.Country
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldWeb")) Then studField(n) = uinfo.WebPage
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldHome")) Then studField(n) = uinfo.HomePhone1
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldWork")) Then studField(n) = uinfo.BusinessPhone1
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldFax")) Then studField(n) = uinfo.BusinessFax
                        If fieldname.Equals(Language.DISPLAYTEXT("FieldMobile")) Then studField(n) = uinfo.MobilePhone
                        n += 1
                    End If
                Next
                'Universal array that holds the course (0,0) and the last name, first name and field of each student (0,1)
                ReDim Preserve sOutPrep(0, 1)
                sOutPrep(0, 0) = txtCourse.Text 'save the course name in array as a resource
                sOutPrep(0, 1) = "" 'prep that string!
                For i = 0 To n - 1
                    'Save the student name and the selected field
                    sOutPrep(0, 1) &= studLast(i) & "," & studFirst(i) & "," & studField(i) & ","
                Next
                'end the search for bb info
                bGood = True
            End If
        Catch ex As Exception
            bGood = False
        End Try
        Return bGood
    End Function

    Public Function Export() As Boolean
        Return True
    End Function

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        'Movement between "pages" of the wizard is done by setting one page to visible
        'and hiding the other page.  In the end, that's just a fancier panel.
        Select Case iCount
            Case 2
                'Show page 1
                pnlPage2.SendToBack()
                pnlPage1.BringToFront()
                pnlPage1.Visible = True
                pnlPage2.Visible = False
                iCount = 1
            Case 3
                ' Going back from page 3 disables Back again, so page 2 is the earliest page
                ' reachable.
                btnBack.Enabled = False
                btnNext.Text = CStr(Language.DISPLAYTEXT("Next"))
                'Show page 2
                pnlPage3.SendToBack()
                pnlPage2.BringToFront()
                pnlPage2.Visible = True
                pnlPage3.Visible = False
                iCount = 2
        End Select
    End Sub

    ''' <summary>
    ''' The login fields are filled from the class variables, which ShowWizard sets before showing
    ''' the dialog.
    ''' </summary>
    Private Sub BlkBrdWiz_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pnlPage2.BringToFront()
        server.Text = sServer
        uname.Text = sUname
        pass.Text = sPW
    End Sub

End Class
