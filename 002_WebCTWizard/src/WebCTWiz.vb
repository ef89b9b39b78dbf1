' Runs a three-page wizard that exchanges class data with a course server: the user picks a task,
' logs in, then checks classes and finishes. The task is importing participants for the checked
' classes, exporting scores from a saved session file, or uploading a text file of students.
' counter records the visible page, and btnNext_Click dispatches on it and on the selected radio
' button. For export, the session zip is extracted to a temp folder, and BreakdownData uses
' FillPartInfo and FillReportInfo to turn it into Student records, which are flattened into the
' backslash-separated list sent to the server. Server and port are read from loginfo.xml when the
' form is built and saved by WriteToXML after ShowWizard's dialog closes.
Imports WCTLink
Imports System.IO
Imports System.Xml
Imports System.Threading
Public Class WebCTWiz

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One exported participant, built by BreakdownData from session fields; all members are
    ''' strings, so a score travels exactly as the session stored it.
    ''' </summary>
    Public Class Student
        Public fName As String
        Public lName As String
        Public PiD As String
        Public WCTiD As String
        Public KPID As String
        ''' <summary>
        ''' "-" marks a participant with no usable score. Both constructors start with it, and
        ''' BreakdownData falls back to it when the total is missing or every response was blank.
        ''' </summary>
        Public Score As String

        ''' <summary>
        ''' Example: lName "Lee", fName "Ann", WCTiD "a12" and KPID "7" give "Lee, Ann (a12) : 7".
        ''' </summary>
        Public Function toWords() As String
            Return lName & ", " & fName & " (" & WCTiD & ") : " & KPID

        End Function

        Sub New()
            MyBase.new()
            fName = ""
            lName = ""
            PiD = ""
            WCTiD = ""
            KPID = ""
            Score = "-"
        End Sub

        ''' <summary>
        ''' The last name comes first in the parameter list, ahead of the first name; RIID is stored
        ''' as KPID and SID as PiD.
        ''' </summary>
        Sub New(ByVal LN As String, ByVal FN As String, ByVal SID As String, ByVal WCID As String, ByVal RIID As String)
            MyBase.new()
            fName = FN
            lName = LN
            PiD = SID
            WCTiD = WCID
            KPID = RIID
            Score = "-"
        End Sub
    End Class

    ''' <summary>
    ''' Set at the end of FillReportInfo to multqs, the count of non-"M" questions whose last answer
    ''' element had the value correct or incorrect.
    ''' </summary>
    Public m_iCTotal As Integer
    ''' <summary>
    ''' pStuds grows by one slot per accepted participant, and StudCnt is the number filled; the
    ''' export list is built from indexes 0 to StudCnt - 1.
    ''' </summary>
    Private pStuds() As Student
    Private StudCnt As Integer
    ''' <summary>
    ''' Page state: 1 is the task page (Panel1), 2 the login page (Panel2) and 3 the class page
    ''' (panel3); -1 means a failed step was cancelled and the form is about to close.
    ''' </summary>
    Private counter As Integer
    Private wct As WCTImports
    Private wctEx As WCTExports
    Private particList As String
    ''' <summary>
    ''' Returned by every ShowWizard overload. Each row is a class name in column 0 and the text
    ''' ImportData returned for it in column 1; only a finished import fills it.
    ''' </summary>
    Private outText(,) As String
    ''' <summary>
    ''' s and p hold the server and port read from loginfo.xml; they are copied, with u and w, into
    ''' the login text boxes when page 2 opens. list holds the backslash-separated rows sent by
    ''' export or upload.
    ''' </summary>
    Private s As String, p As String, u As String, w As String, list As String
    ''' <summary>
    ''' The constructor and WriteToXML declare their own local APPDATA with a trailing backslash, so
    ''' this field is only used to build TempSession.
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    ''' <summary>
    ''' The session zip is extracted here, and BreakdownData reads TPSession.xml from this folder.
    ''' </summary>
    Private TempSession As String = APPDATA & "\Temp\TempExport"

    ''' <summary>
    ''' m_oHeaderDefs maps session XML element names to localized header names, and
    ''' m_oHeaderFieldDefs maps them back; InitValues fills both once.
    ''' </summary>
    Public m_oHeaderDefs As New Hashtable
    Public m_oHeaderFieldDefs As New Hashtable

    ''' <summary>
    ''' Language.InitLanguage runs before InitializeComponent and SetFormText because SetFormText
    ''' reads every control caption from the language dictionary it builds.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Multilingual
        'Initalizes the language dictonary which contains the text object of each language
        'Calls setformtext() to change form controls to the language
        Language.InitLanguage()


        InitializeComponent()
        SetFormText()
        Dim APPDATA As String
        Dim loginfo As String

        ' Any failure (a missing or malformed loginfo.xml, or no document element) is swallowed,
        ' so s and p keep their current values and the server and port boxes come up empty on
        ' first use.
        Try

            APPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            If Not Directory.Exists(APPDATA) Then
                Directory.CreateDirectory(APPDATA)
            End If
            loginfo = APPDATA + "loginfo.xml"

            Dim toc As New XmlDocument()
            ' With no resolver, Load does not fetch external DTDs or entities referenced by the
            ' file.
            toc.XmlResolver = Nothing
            toc.Load(loginfo)
            Dim optionItem As XmlNode
            optionItem = toc.DocumentElement

            ' The file is expected to have root tplogin holding a login element whose ip and port
            ' children give the server and port; other roots and elements are ignored. WriteToXML
            ' writes the same shape.
            If optionItem.Name = "tplogin" Then
                If optionItem.HasChildNodes Then
                    For Each tcNode As XmlNode In optionItem.ChildNodes
                        If tcNode.Name = "WebCT" Then
                            If tcNode.HasChildNodes Then
                                For Each item As XmlNode In tcNode.ChildNodes
                                    Select Case item.Name
                                        Case "ip"
                                            s = item.InnerText
                                        Case "port"
                                            p = item.InnerText

                                    End Select
                                Next
                            End If
                        End If

                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        server.Text = s
        port.Text = p
    End Sub

    ''' <summary>
    ''' Each caption is looked up by a fixed key in the language dictionary. Called once from the
    ''' constructor, after InitializeComponent has created the controls.
    ''' </summary>
    Private Sub SetFormText()
        'Multilingual
        'Get text for all form controls from Language dictionary
        GroupBox1.Text = Language.DISPLAYTEXT.Item("wctwiz-SelectTask")
        RadioButton2.Text = Language.DISPLAYTEXT.Item("wctwiz-ExpGradeData")
        RadioButton1.Text = Language.DISPLAYTEXT.Item("wctwiz-ImpPartList")
        RadioButton3.Text = Language.DISPLAYTEXT.Item("wctwiz-UploadStudList")
        Label6.Text = Language.DISPLAYTEXT.Item("wctwiz-WCTInterface")
        checkSSL.Text = Language.DISPLAYTEXT.Item("wctwiz-UseSSL")
        Label4.Text = Language.DISPLAYTEXT.Item("wctwiz-Login")
        Label9.Text = Language.DISPLAYTEXT.Item("wctwiz-Pwd")
        Label8.Text = Language.DISPLAYTEXT.Item("wctwiz-User")
        Label7.Text = Language.DISPLAYTEXT.Item("wctwiz-Port")
        Label5.Text = Language.DISPLAYTEXT.Item("wctwiz-Server")
        lblFN.Text = Language.DISPLAYTEXT.Item("wctwiz-SelectUpload")
        Label12.Text = Language.DISPLAYTEXT.Item("wctwiz-MaxValCol")
        Label14.Text = Language.DISPLAYTEXT.Item("wctwiz-SelectClass")
        classD.Text = Language.DISPLAYTEXT.Item("wctwiz-ChkClassImport")
        Label10.Text = Language.DISPLAYTEXT.Item("wctwiz-ColName")
        btnNext.Text = Language.DISPLAYTEXT.Item("Next")
        btnBack.Text = Language.DISPLAYTEXT.Item("Back")
        btnCancel.Text = Language.DISPLAYTEXT.Item("Cancel")
        Me.Text = Language.DISPLAYTEXT.Item("wctwiz")

    End Sub

    ''' <summary>
    ''' Draws the background decoration on every repaint: two orange radial blobs, a black rounded
    ''' rectangle covered by a white one one pixel smaller, then a black rounded bar under a blue
    ''' one near the bottom. Later fills paint over earlier ones, so the order of steps decides what
    ''' shows.
    ''' </summary>
    Private Sub WebCTWiz_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim GradientColor(0) As Color
        Dim GDBrush As Drawing.Drawing2D.PathGradientBrush
        Dim GDPath As Drawing.Drawing2D.GraphicsPath

        'brush top right
        GDPath = New Drawing.Drawing2D.GraphicsPath
        ' Top-right blob, sized from the form height. Example: a 400 by 300 form gives an ellipse
        ' at (250, 75) of 300 by 450 that runs past the right and bottom edges, so only its
        ' upper-left part is visible.
        GDPath.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))
        GDBrush = New Drawing.Drawing2D.PathGradientBrush(GDPath)
        GradientColor(0) = Color.FromArgb(251, 230, 148)
        GDBrush.SurroundColors = GradientColor
        GDBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(GDBrush, GDPath)

        GDPath.Dispose()
        GDBrush.Dispose()
        'brush bottom left
        GDPath = New Drawing.Drawing2D.GraphicsPath
        ' Bottom-left blob, a circle a quarter of the height across. Example: height 300 gives a
        ' 75 by 75 circle at (-38, 225), half cut off by the left edge.
        GDPath.AddEllipse(-CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        GDBrush = New Drawing.Drawing2D.PathGradientBrush(GDPath)
        GradientColor(0) = Color.FromArgb(251, 230, 148)
        GDBrush.SurroundColors = GradientColor
        GDBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(GDBrush, GDPath)


        'Black Outline
        Dim RectF As New RectangleF(-18, -77, Me.Width, Me.Height)
        ' The rectangle starts at (-18, -77), so its rounded top and left corners fall outside the
        ' form. Only the right and bottom edges show as a black line once the white fill below
        ' covers all but one pixel.
        Dim ThisBrush As Brush = Brushes.Black
        Using rgn As Region = GetRoundedRect(RectF, 12)
            e.Graphics.FillRegion(ThisBrush, rgn)
        End Using


        'Inside Color
        RectF = New RectangleF(-18, -77, Me.Width - 1, Me.Height - 1)
        ' Same origin, one pixel narrower and shorter than the black fill, which leaves a
        ' one-pixel black border on the right and bottom.
        ThisBrush = Brushes.White
        Using rgn As Region = GetRoundedRect(RectF, 12)
            e.Graphics.FillRegion(ThisBrush, rgn)
        End Using

        'Black Shadow
        RectF = New RectangleF(Me.Width - (Me.Width - 12), Me.Height - (66), Me.Width, Me.Height / 4)
        ' Bar from x 12 and y Height - 66, a quarter of the height tall and the full width wide,
        ' so it runs off the right edge; the blue fill below sits one pixel right and down,
        ' leaving a black line on its top and left.
        ThisBrush = Brushes.Black
        Using rgn As Region = GetRoundedRect(RectF, 7)
            e.Graphics.FillRegion(ThisBrush, rgn)
        End Using


        'Fill Shadow
        RectF = New RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - (66 - 1), Me.Width, Me.Height / 4)
        ' This is the only brush created here; the earlier ones are stock Brushes members.
        ' ThisBrush must still hold it when Dispose is called at the end of the method.
        ThisBrush = New SolidBrush(Color.FromArgb(51, 153, 255))
        Using rgn As Region = GetRoundedRect(RectF, 7)
            e.Graphics.FillRegion(ThisBrush, rgn)
        End Using




        ' These dispose the second gradient path and brush; the first pair was already released
        ' after the top-right fill.
        GDPath.Dispose()
        GDBrush.Dispose()
        ThisBrush.Dispose()

    End Sub
    ''' <summary>
    ''' Draws an outline, not a fill, with Pens.Black: a quarter arc in each corner inside a
    ''' diameter-sized box, and straight edges that start and stop half a diameter in from each
    ''' corner.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)

        '**********************************************************************************************
        'code to draw a rounded rectangle based on the type of pen object used.
        '**********************************************************************************************

        Dim m_BaseRectangle As New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        ' cornerBox is moved in place for each corner: X to the right edge for the top-right, Y to
        ' the bottom for the bottom-right, then X back to the left for the bottom-left. Each step
        ' reuses the coordinate set before it, so the order matters.
        Dim cornerBox As New RectangleF(m_BaseRectangle.Location, New SizeF(m_diameter, m_diameter))

        'TopLeft
        objGraphics.DrawArc(Pens.Black, cornerBox, 180, 90)
        ' Example: x 0, width 100 and diameter 20 draw the top edge from x 10 to x 90, meeting the
        ' ends of the corner arcs.
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis)

        'TopRight
        cornerBox.X = m_BaseRectangle.Right - m_diameter
        ' GDI+ angles are measured clockwise from the positive x axis, so 270 to 360 is the
        ' top-right quarter; the corners use 180, 270, 0 and 90 in turn.
        objGraphics.DrawArc(Pens.Black, cornerBox, 270, 90)

        objGraphics.DrawLine(Pens.Black, m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2))
        'BottomRight
        cornerBox.Y = m_BaseRectangle.Bottom - m_diameter
        objGraphics.DrawArc(Pens.Black, cornerBox, 0, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight)

        'BottomLeft
        cornerBox.X = m_BaseRectangle.Left
        objGraphics.DrawArc(Pens.Black, cornerBox, 90, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + CInt(m_diameter / 2), m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2))


    End Sub

    ''' <summary>
    ''' Returns a new Region that the caller owns; the Paint handler disposes it through Using. A
    ''' radius of zero or less gives a plain rectangle, and a radius of at least half the shorter
    ''' side gives a capsule.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) _
    As Region
        ' if corner radius is less than or equal to zero, 
        ' return the original rectangle 
        If Radius <= 0.0F Then Return New Region(BaseRect)

        ' if the corner radius is greater than or equal to 
        ' half the base rectangle width or height (whichever is 
        ' shorter) then return a capsule instead of a  
        ' lozenge 
        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2 _
        Then Return GetCapsule(BaseRect)

        ' create the arc for the rectangle sides and declare 
        ' a graphics path object for the drawing 
        Dim Diameter As Single = Radius * 2.0F
        ' The arc box is one diameter square, and it is moved from corner to corner the same way
        ' as in DrawRoundedRectangle.
        Dim ArcRect As New RectangleF(BaseRect.Location, _
        New SizeF(Diameter, Diameter))
        Dim Path As New  _
        System.Drawing.Drawing2D.GraphicsPath()

        ' The arcs are added clockwise from the top-left. GraphicsPath joins each arc to the next
        ' with a straight segment, and CloseFigure joins the last arc back to the first, which
        ' draws the four sides. Example: base (0, 0, 100, 50) with radius 12 uses 24 by 24 boxes
        ' at (0, 0), (76, 0), (76, 26) and (0, 26).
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
        ' return the rounded rectangle region 
        Dim rgn As New Region(Path)
        ' The Region holds its own geometry, so the path can be disposed before the Region is
        ' returned.
        Path.Dispose()
        Return rgn
    End Function

    ''' <summary>
    ''' Builds a rectangle whose short ends are full semicircles, or a circle for a square. Example:
    ''' a 100 by 40 rectangle takes 40 by 40 arc boxes at x 0 and x 60, sweeping the left half from
    ''' 90 degrees and the right half from 270 degrees.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region
        Dim Diameter As Single
        Dim ArcRect As RectangleF
        Dim Path As New System.Drawing.Drawing2D.GraphicsPath()

        With Path
            Try

                ' A wider rectangle gives left and right semicircles, a taller one top and bottom
                ' semicircles, and equal sides an ellipse that is a circle.
                If BaseRect.Width > BaseRect.Height Then
                    '  horizontal capsule
                    Diameter = BaseRect.Height
                    ArcRect = New RectangleF(BaseRect.Location, _
                    New SizeF(Diameter, Diameter))
                    .AddArc(ArcRect, 90, 180)
                    ArcRect.X = BaseRect.Right - Diameter
                    .AddArc(ArcRect, 270, 180)
                ElseIf BaseRect.Height > BaseRect.Width Then
                    ' Vertical Capsule
                    Diameter = BaseRect.Width
                    ArcRect = New RectangleF(BaseRect.Location, _
                    New SizeF(Diameter, Diameter))
                    .AddArc(ArcRect, 180, 180)
                    ArcRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(ArcRect, 0, 180)
                Else
                    ' circle 
                    .AddEllipse(BaseRect)
                End If
            Catch
                ' shouldn't occur, but if an exception is thrown 
                ' default to using an ellipse 
                .AddEllipse(BaseRect)
            Finally
                ' In Finally, so the figure is closed whichever shape was added, including the
                ' fallback ellipse.
                .CloseFigure()
            End Try
        End With
        Dim rgn As New Region(Path)
        Path.Dispose()
        Return rgn
    End Function

    ''' <summary>
    ''' Moves the wizard forward according to counter. Page 1 goes to the login page, page 2 logs in
    ''' and fills the class list, and page 3 runs the selected task on the checked classes and
    ''' closes the form when it succeeds.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Moving from the task page to the login page reloads the login boxes from the fields,
        ' which also undoes any edits made before a Back.
        If counter = 1 Then
            Panel1.SendToBack()
            Panel2.BringToFront()
            Panel2.Visible = True
            Panel1.Visible = False
            btnBack.Enabled = True
            server.Text = s
            port.Text = p
            uname.Text = u
            pass.Text = w
            counter = 2

        ElseIf counter = 2 Then
            'log in
            Dim loginReturn As String
            ' Label11 shows the login error key's text; it is cleared so an old error does not
            ' stay up after a new attempt.
            Label11.Text = ""
            Me.Cursor = Cursors.WaitCursor
            ' Import logs in through wct, while export and upload both use wctEx. Each branch also
            ' sets which class-page controls are shown: the column name and maximum value only for
            ' export, the file picker only for upload.
            If RadioButton1.Checked = True Then
                loginReturn = wct.LogIn(checkSSL.Checked, server.Text, port.Text, uname.Text, pass.Text)
                classD.Text = Language.DISPLAYTEXT.Item("wctwiz-ChkClassImport")
                Label10.Visible = False
                Label12.Visible = False
                mValue.Visible = False
                colName.Visible = False
                btnFN.Visible = False
                txtFN.Visible = False
                lblFN.Visible = False
            ElseIf RadioButton2.Checked = True Then
                ' Export logs in first and then asks for the session file. Cancelling the file
                ' dialog closes the form, but the rest of this handler still runs to its end.
                loginReturn = wctEx.LogIn(checkSSL.Checked, server.Text, port.Text, uname.Text, pass.Text)
                'Loads session file
                Dim sess As New OpenFileDialog()
                sess.Multiselect = False
                sess.Filter = "DraleZa " & Language.DISPLAYTEXT.Item("wctwiz-SessFileFilter") & " (*.tpz)|*.tpz"
                sess.Title = Language.DISPLAYTEXT.Item("wctwiz-SelectSession")

                Dim Documents As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                If Directory.Exists(Documents & "\DraleZa\Sessions") Then
                    sess.InitialDirectory = Documents & "\DraleZa\Sessions"
                Else
                    sess.InitialDirectory = Documents
                End If

                ' A chosen file is extracted into TempSession and parsed by BreakdownData before
                ' the export list is built.
                Dim resp As DialogResult = sess.ShowDialog()
                If resp = DialogResult.OK Then
                    Dim unzip As New Chilkat.Zip
                    Dim listing As New Chilkat.StringArray
                    unzip.UnlockComponent("CHILKAT_UNLOCK_CODE")
                    ' The session file is a zip. Its contents go to TempSession, where
                    ' BreakdownData reads TPSession.xml. An earlier TPSession.xml goes first, so a
                    ' zip that cannot be opened or extracted is not read as the earlier session.
                    If File.Exists(TempSession & "\TPSession.xml") Then File.Delete(TempSession & "\TPSession.xml")
                    unzip.OpenZip(sess.FileName)

                    unzip.Extract(TempSession)

                    'Breakdown session file to receive participant and grades data
                    BreakdownData()
                    ' One row per student as "first,last,score" followed by a backslash. Example:
                    ' Ann Lee scoring 80 and Bo Kim with no score give "Ann,Lee,80\Bo,Kim,-\",
                    ' which keeps the trailing separator.
                    list = "" 'setting string to empty (just in case)
                    For i As Integer = 0 To StudCnt - 1
                        list &= pStuds(i).fName & "," & pStuds(i).lName & "," & pStuds(i).Score & "\"
                    Next
                Else
                    MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgNoSessSelected"), MsgBoxStyle.Exclamation, "DraleZa")
                    Me.Close()
                End If
                ' The caption and visibility changes run even when the file dialog was cancelled.
                classD.Text = Language.DISPLAYTEXT.Item("wctwiz-ChkClassExport")
                Label10.Visible = True
                Label12.Visible = True
                mValue.Visible = True
                colName.Visible = True
                btnFN.Visible = False
                txtFN.Visible = False
                lblFN.Visible = False
            ElseIf RadioButton3.Checked = True Then
                loginReturn = wctEx.LogIn(checkSSL.Checked, server.Text, port.Text, uname.Text, pass.Text)
                classD.Text = Language.DISPLAYTEXT.Item("wctwiz-SelClassUpload")
                Label10.Visible = False
                Label12.Visible = False
                mValue.Visible = False
                colName.Visible = False
                btnFN.Visible = True
                txtFN.Visible = True
                lblFN.Visible = True
            End If

            ' A reply starting with "@&%" is an error whose remaining text is a language key shown
            ' in Label11. Any other reply is a list of class names, each followed by ";".
            If Not loginReturn.StartsWith("@&%") Then
                Try
                    Dim tempClass As String
                    ' Example: "BIO1;CHEM2;" adds BIO1 and then CHEM2. A last name without a
                    ' closing ";" makes IndexOf return -1, Substring then throws, and the Catch
                    ' below reports a failed login.
                    While Not loginReturn.Equals("")
                        tempClass = loginReturn.Substring(0, loginReturn.IndexOf(";", 0))
                        loginReturn = loginReturn.Substring(loginReturn.IndexOf(";", 0) + 1)
                        classList.Items.Add(tempClass)
                    End While
                    btnNext.Text = Language.DISPLAYTEXT.Item("Finish")
                    Panel2.SendToBack()
                    panel3.BringToFront()
                    panel3.Visible = True
                    Panel2.Visible = False
                    counter = 3

                Catch ex As Exception
                    ' counter stays 2 here, so the user can correct the login details and press
                    ' Next again.
                    MsgBox(ex.ToString, , Nothing)
                    MessageBox.Show(Language.DISPLAYTEXT.Item("wctwiz-MsgLoginFailed"), "DraleZa", MessageBoxButtons.OK)
                End Try
            Else
                ' Example: the reply "@&%BadPwd" shows the dictionary text for the key "BadPwd".
                Label11.Text = Language.DISPLAYTEXT.Item(loginReturn.Substring(3))
            End If

            ' The cursor reset is wrapped so that a failure here cannot escape the click handler.
            Try
                Me.Cursor = Cursors.Default
            Catch ex As Exception

            End Try
        ElseIf counter = 3 Then

            ' Import makes one ImportData call per checked class, in checked order. Example:
            ' checked classes A and B give outText rows ("A", data for A) and ("B", data for B).
            If RadioButton1.Checked = True Then
                Try
                    Try
                        ' get participants from selected class
                        Me.Cursor = Cursors.WaitCursor
                    Catch ex As Exception

                    End Try
                    ' The array is sized to the number of checked classes with two columns; with
                    ' nothing checked a message is shown and outText keeps its old value.
                    If classList.CheckedItems.Count > 0 Then
                        ReDim outText(classList.CheckedItems.Count - 1, 1)
                        For nxt As Integer = 0 To classList.CheckedItems.Count - 1
                            outText(nxt, 0) = classList.CheckedItems(nxt).Text
                            outText(nxt, 1) = wct.ImportData(classList.CheckedItems(nxt).Text)
                        Next
                    Else
                        ' The form stays on page 3 because counter is unchanged and no class is
                        ' checked.
                        MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgMustCheckClass"), MsgBoxStyle.Information, "DraleZa")
                    End If
                    Try
                        Form.ActiveForm.Cursor = Cursors.Default
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Retry clears the class list and returns to page 1, and the next login
                    ' refills it. Cancel sets counter to -1 so the form closes below.
                    MsgBox(ex.ToString, , Nothing)
                    If MessageBox.Show(Language.DISPLAYTEXT.Item("wctwiz-MsgWizardImpFailed"), "DraleZa", MessageBoxButtons.RetryCancel) = System.Windows.Forms.DialogResult.Retry Then
                        classList.Items.Clear()
                        panel3.SendToBack()
                        Panel1.BringToFront()
                        Panel1.Visible = True
                        panel3.Visible = False
                        Me.Cursor = Cursors.Default
                        btnNext.Text = Language.DISPLAYTEXT.Item("Next")
                        btnBack.Enabled = False
                        counter = 1

                    Else
                        counter = -1
                    End If

                End Try
                ' The form closes only after an import that ran with at least one checked class.
                ' DoEvents processes pending window messages and the thread pauses 200 ms before
                ' closing.
                If counter = 3 And classList.CheckedItems.Count > 0 Then
                    Application.DoEvents()
                    Thread.Sleep(200)
                    Me.Close()
                ElseIf counter = -1 Then
                    Me.Close()
                End If
            ElseIf RadioButton2.Checked = True Then
                Dim summaryStatus As String
                Try
                    Me.Cursor = Cursors.WaitCursor
                    Dim asss As String
                    ' Export needs exactly one checked class; with none or several a message is
                    ' shown and the page stays open.
                    If classList.CheckedItems.Count > 1 Then
                        MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgTooManyExportItems"), MsgBoxStyle.Information, "DraleZa")
                    ElseIf classList.CheckedItems.Count < 1 Then
                        MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgSelOneExportItem"), MsgBoxStyle.Information, "DraleZa")
                    Else
                        asss = classList.CheckedItems(0).Text

                        ' Convert.ToInt32 throws on an empty or non-numeric maximum value, and
                        ' that exception reaches the same retry prompt as a server error.
                        summaryStatus = wctEx.ExportData(list, asss, colName.Text, Convert.ToInt32(mValue.Text))
                        ' The export reply uses the same "@&%" key prefix as login; it is turned
                        ' into an exception carrying the localized text so the Catch handles both
                        ' kinds of failure.
                        If summaryStatus.StartsWith("@&%") Then Throw New Exception(Language.DISPLAYTEXT.Item(summaryStatus.Substring(3)))
                    End If
                    Me.Cursor = Cursors.Default
                Catch ex As Exception
                    MsgBox(ex.ToString, , Nothing)
                    If MessageBox.Show(Language.DISPLAYTEXT.Item("wctwiz-MsgWizardExpFailed"), "DraleZa", MessageBoxButtons.RetryCancel) = System.Windows.Forms.DialogResult.Retry Then
                        classList.Items.Clear()
                        panel3.SendToBack()
                        Panel1.BringToFront()
                        Panel1.Visible = True
                        panel3.Visible = False
                        Me.Cursor = Cursors.Default
                        btnNext.Text = Language.DISPLAYTEXT.Item("Next")
                        btnBack.Enabled = False
                        counter = 1

                    Else
                        counter = -1
                    End If

                End Try

                ' The success text is shown only when exactly one class was checked and counter is
                ' still 3; otherwise the page stays open for another try.
                If counter = 3 And classList.CheckedItems.Count = 1 Then
                    ls10.Text = Language.DISPLAYTEXT.Item("wctwiz-ExpSuccess")
                    Application.DoEvents()
                    Thread.Sleep(200)
                    Me.Close()
                ElseIf counter = -1 Then
                    Me.Close()
                End If
            ElseIf RadioButton3.Checked = True Then
                Try
                    ' The upload reads the chosen text file one line per row and joins the rows
                    ' with backslashes. Example: lines "a,b" and "c,d" give "a,b\c,d".
                    If txtFN.Text <> "" Then

                        list = ""

                        Dim input As StreamReader = File.OpenText(txtFN.Text)
                        Dim lineIn As String = input.ReadLine

                        Do While Not lineIn Is Nothing

                            list &= lineIn & "\"
                            lineIn = input.ReadLine
                        Loop

                        input.Close()
                        ' Removes the trailing separator. An empty file leaves list as "" and
                        ' Substring(0, -1) throws, which goes to the retry prompt.
                        list = list.Substring(0, list.Length - 1)

                        Me.Cursor = Cursors.WaitCursor
                        Dim summaryStatus As String
                        Dim UploadClass As String
                        ' As with export, exactly one class must be checked.
                        If classList.CheckedItems.Count > 1 Then
                            MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgTooManyUploadItems"), MsgBoxStyle.Information, "DraleZa")
                        ElseIf classList.CheckedItems.Count < 1 Then
                            MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgSelOneUploadItem"), MsgBoxStyle.Information, "DraleZa")
                        Else
                            UploadClass = classList.CheckedItems(0).Text
                            ' The reply uses the same "@&%" error prefix as export and is
                            ' converted to an exception the same way.
                            summaryStatus = wctEx.UploadList(list, UploadClass)
                            If summaryStatus.StartsWith("@&%") Then Throw New Exception(Language.DISPLAYTEXT.Item(summaryStatus.Substring(3)))
                        End If
                        Me.Cursor = Cursors.Default
                    Else
                        MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgSelFileUpload"), MsgBoxStyle.Information, "DraleZa")
                    End If
                Catch ex As Exception
                    'If the Upload fails a message will be displayed asking if user wants to retry
                    'If yes, the wizard goes back to the first page,
                    'If no, the Wizard closes
                    MsgBox(ex.ToString, , Nothing)
                    If MessageBox.Show(Language.DISPLAYTEXT.Item("wctwiz-MsgWizardUploadFailed"), "DraleZa", MessageBoxButtons.RetryCancel) = System.Windows.Forms.DialogResult.Retry Then
                        classList.Items.Clear()
                        panel3.SendToBack()
                        Panel1.BringToFront()
                        Panel1.Visible = True
                        panel3.Visible = False
                        Me.Cursor = Cursors.Default
                        btnNext.Text = Language.DISPLAYTEXT.Item("Next")
                        btnBack.Enabled = False
                        counter = 1
                    Else
                        counter = -1
                    End If
                End Try
                ' Success needs one checked class and a chosen file name.
                If (counter = 3 And classList.CheckedItems.Count = 1 And txtFN.Text <> "") Then
                    ls10.Text = Language.DISPLAYTEXT.Item("wctwiz-UploadSuccess")
                    Application.DoEvents()
                    Thread.Sleep(200)
                    Me.Close()
                ElseIf counter = -1 Then
                    Me.Close()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Load runs when ShowDialog first shows the form, so both link objects exist and counter is 1
    ''' before any Next click.
    ''' </summary>
    Private Sub WebCTWiz_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Panel1.BringToFront()
        wct = New WCTImports
        wctEx = New WCTExports
        counter = 1
    End Sub

    ''' <summary>
    ''' Each overload blocks in ShowDialog until the wizard closes, then saves the server and port
    ''' through WriteToXML and returns outText. outText holds rows only after an import has
    ''' finished.
    ''' </summary>
    Public Function ShowWizard(ByRef owner As System.Windows.Forms.IWin32Window, ByVal serve As String, ByVal por As String, ByVal unam As String, ByVal password As String, Optional ByVal lst As String = "") As String(,)
        list = lst
        ShowDialog(owner)
        WriteToXML()
        Return outText

    End Function

    ''' <summary>
    ''' Here list is set after ShowDialog returns, so lst is not in list while the dialog is open.
    ''' </summary>
    Public Function ShowWizard(ByRef owner As System.Windows.Forms.IWin32Window, Optional ByVal lst As String = "") As String(,)
        ShowDialog(owner)
        list = lst
        WriteToXML()
        Return outText
    End Function

    ''' <summary>
    ''' Me.Owner is whatever owner the form already has and can be Nothing, which shows the dialog
    ''' without an owner.
    ''' </summary>
    Public Function ShowWizard(ByVal serve As String, ByVal por As String, ByVal unam As String, ByVal password As String, Optional ByVal lst As String = "") As String(,)
        list = lst
        ShowDialog(Me.Owner)
        WriteToXML()
        Return outText

    End Function

    ''' <summary>
    ''' Owner-less form; lst seeds list before the dialog opens.
    ''' </summary>
    Public Function ShowWizard(Optional ByVal lst As String = "") As String(,)
        list = lst
        ShowDialog()
        WriteToXML()
        Return outText
    End Function

    ''' <summary>
    ''' Closing here still returns to ShowWizard, which calls WriteToXML, so the server and port
    ''' typed so far are saved even on Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Going back from page 2 clears the login error. Going back from page 3 clears the class
        ' list, because the next login adds every class name again.
        If counter = 2 Then
            Label11.Text = ""
            Panel2.SendToBack()
            Panel1.BringToFront()
            Panel1.Visible = True
            Panel2.Visible = False
            btnBack.Enabled = False
            counter = 1
        ElseIf counter = 3 Then
            classList.Items.Clear()
            panel3.SendToBack()
            Panel2.BringToFront()
            Panel2.Visible = True
            panel3.Visible = False
            btnNext.Text = Language.DISPLAYTEXT.Item("Next")
            counter = 2
            Label10.Visible = False
            Label12.Visible = False
            mValue.Visible = False
            colName.Visible = False
        End If
    End Sub
    'Save webct details into the xml file
    Public Sub WriteToXML()
        Dim APPDATA As String
        Dim loginfo As String

        ' The inner Try updates an existing loginfo.xml by replacing its login element and keeping
        ' the rest. If loading or editing fails for any reason, the Catch rewrites the file with
        ' only this element. The outer Catch shows a save error.
        Try

            APPDATA = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            If Not Directory.Exists(APPDATA) Then
                Directory.CreateDirectory(APPDATA)
            End If
            loginfo = APPDATA + "loginfo.xml"

            Dim toc As New XmlDocument()
            toc.XmlResolver = Nothing
            ' Load fails on a missing or malformed file, and that sends control to the rebuild in
            ' the Catch.
            Try
                toc.Load(loginfo)
                ' Any earlier login element is removed first, so the file keeps exactly one.
                If (toc.DocumentElement.SelectSingleNode("WebCT")) IsNot Nothing Then
                    toc.DocumentElement.RemoveChild(toc.DocumentElement.SelectSingleNode("WebCT"))
                End If
                Dim topNode As XmlNode = toc.CreateElement("WebCT")
                Dim itemNode As XmlNode = toc.CreateElement("ip")
                itemNode.InnerText = server.Text
                topNode.AppendChild(itemNode)
                itemNode = toc.CreateElement("port")
                itemNode.InnerText = port.Text
                topNode.AppendChild(itemNode)

                toc.DocumentElement.AppendChild(topNode)
                toc.Save(loginfo)
            Catch ex As Exception
                ' The server and port text is concatenated into the markup without escaping, so a
                ' value containing "<" or "&" makes LoadXml throw, and the outer Catch then shows
                ' the save error.
                Dim beginXml As String
                beginXml = ""
                beginXml = "<tplogin>" + "<WebCT>" + "<ip>" + server.Text + "</ip>" + "<port>" + port.Text + "</port>" + "</WebCT>" + "</tplogin>"

                toc.LoadXml(beginXml)

                ' A Nothing encoding makes XmlTextWriter write UTF-8.
                Dim tw As New XmlTextWriter(loginfo, Nothing)
                tw.Formatting = Formatting.None
                toc.Save(tw)
                tw.WriteEndDocument()
                tw.Close()
                tw = Nothing
            End Try

        Catch ex As Exception
            MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgErrSave"), MsgBoxStyle.Exclamation, "DraleZa")
        End Try

    End Sub

    ''' <summary>
    ''' Picks an existing text file for upload. CheckFileExists rejects names that do not exist, and
    ''' the chosen path is only stored in txtFN until Finish reads it.
    ''' </summary>
    Private Sub btnFN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFN.Click
        Dim SaveFileDialog As New OpenFileDialog
        SaveFileDialog.Title = "DraleZa - " & Language.DISPLAYTEXT.Item("wctwiz-SaveTitle")
        SaveFileDialog.DefaultExt = ".txt"
        SaveFileDialog.Filter = Language.DISPLAYTEXT.Item("wctwiz-TxtFile") & " (*.txt)|*.txt"
        SaveFileDialog.RestoreDirectory = True
        SaveFileDialog.CheckFileExists = True
        SaveFileDialog.Multiselect = False
        SaveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        If SaveFileDialog.ShowDialog(Me) = DialogResult.OK Then

            txtFN.Text = SaveFileDialog.FileName
        End If


    End Sub

    'Breakdown session file to receive participant and grades data
    Public Sub BreakdownData()
        ' Each session read starts a new list of students.
        pStuds = Nothing
        ' StudCnt is reset together with pStuds so that the export loop never indexes past the new
        ' array.
        StudCnt = 0
        ' With no TPSession.xml, for example after a failed extraction, an error is shown and the
        ' form closes.
        If File.Exists(TempSession & "\TPSession.xml") Then

            Dim CurParts As New Structures.ParticipantList
            Dim CurInfo() As Structures.ReportInfo
            Dim XMLDoc As New XmlDocument
            XMLDoc.XmlResolver = Nothing
            ' A load failure shows the exception and sets XMLDoc to Nothing, so no students are
            ' added and the export list ends up empty.
            Try
                XMLDoc.Load(TempSession & "\TPSession.xml")
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                XMLDoc = Nothing
            End Try

            If Not XMLDoc Is Nothing Then
                Dim locs() As String
                ' InitValues has to run before FillPartInfo, which maps participant element names
                ' to header names through m_oHeaderDefs.
                InitValues()
                FillPartInfo(CurParts, XMLDoc)
                ' Report data is only parsed when the session has participants; otherwise pStuds
                ' stays empty.
                If CurParts.HasParticipants = True Then
                    FillReportInfo(CurInfo, XMLDoc, True)
                    Dim index, i, ii As Integer

                    Dim multkeyVal As String
                    ' locs lists the location of each CurInfo entry in the same order, so a
                    ' participant's location can be turned into a report index with Array.IndexOf.
                    If Not CurInfo Is Nothing Then
                        ReDim locs(UBound(CurInfo))
                        For i = 0 To UBound(CurInfo)
                            locs(i) = CurInfo(i).Location
                        Next i
                    End If
                    ' Walks every participant in every location. Each one becomes a Student only
                    ' if its location has a report with responses, its UnitID is positive and
                    ' within PartResps, and its response string is not empty; anyone else is
                    ' skipped.
                    For ii = 0 To UBound(CurParts.Location)
                        For i = 0 To UBound(CurParts.Location(ii).Participant)
                            Application.DoEvents()
                            If locs Is Nothing Then
                                index = -1
                            Else
                                ' Example: locs {"R1", "R2"} and a participant in location "R2"
                                ' give index 1, while a location with no report gives -1, and that
                                ' participant is skipped.
                                index = Array.IndexOf(locs, CurParts.LocIndex(ii))
                            End If
                            Dim CAns As Boolean
                            If index <> -1 Then
                                If CurParts.Location(ii).Participant(i).UnitID > 0 And CurInfo(index).HasResponses = True Then
                                    If CurParts.Location(ii).Participant(i).UnitID <= UBound(CurInfo(index).PartResps) Then
                                        If CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses <> "" Then
                                            CAns = True
                                            ' Answers are stored with ";" between questions.
                                            ' Turning ";" into tabs first lets the DEL1, DEL2 and
                                            ' DEL3 placeholders be turned back into ";", "," and
                                            ' "/" without being split again; with the order
                                            ' reversed, the restored semicolons would also become
                                            ' tabs. The result is written back into CurInfo.
                                            CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses = Replace(CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses, ";", vbTab)
                                            CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses = Replace(CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses, Structures.DEL1, ";")
                                            CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses = Replace(CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses, Structures.DEL2, ",")
                                            CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses = Replace(CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses, Structures.DEL3, "/")
                                            Dim curResp() As String = Split(CurInfo(index).PartResps(CurParts.Location(ii).Participant(i).UnitID).Responses, vbTab)
                                            Dim curPartName As String = ""
                                            If (CurParts.HeaderNameHash.Contains(Language.DISPLAYTEXT.Item("FieldFName"))) Then
                                                If (CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldFName"))) IsNot Nothing) Then
                                                    If (CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldFName"))) <> "") Then
                                                        curPartName = curPartName + " " + CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldFName")))
                                                    End If
                                                End If
                                            End If
                                            If (CurParts.HeaderNameHash.Contains(Language.DISPLAYTEXT.Item("FieldLName"))) Then
                                                If (CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldLName"))) IsNot Nothing) Then
                                                    If (CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldLName"))) <> "") Then
                                                        curPartName = curPartName + " " + CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldLName")))
                                                    End If
                                                End If
                                            End If
                                            If (Replace(curPartName, " ", "") = "") Then
                                                curPartName = Language.DISPLAYTEXT.Item("wctwiz-Participant") & " " & CurParts.Location(ii).Participant(i).UnitID
                                            End If
                                            ' Grows the array by one slot and keeps the students
                                            ' already added.
                                            ReDim Preserve pStuds(StudCnt)
                                            pStuds(StudCnt) = New Student
                                            ' Each value is read from Pfields at the column that
                                            ' the localized header name maps to in HeaderNameHash.
                                            pStuds(StudCnt).fName = CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldFName")))
                                            pStuds(StudCnt).lName = CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldLName")))
                                            pStuds(StudCnt).PiD = CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldWCTPerson")))
                                            pStuds(StudCnt).WCTiD = CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldWebCTID")))
                                            pStuds(StudCnt).KPID = CurParts.Location(ii).Participant(i).Pfields(CurParts.HeaderNameHash(Language.DISPLAYTEXT.Item("FieldDevID")))
                                            Try
                                                ' UnitIDIndex(i) was set by FillPartInfo to the same
                                                ' UnitID as this participant, so this reads the same
                                                ' keypad entry that was checked above.
                                                pStuds(StudCnt).Score = CurInfo(index).PartResps(CurParts.Location(ii).UnitIDIndex(i)).PTotal
                                                ' A total of "0" becomes "-" when the response
                                                ' string holds nothing but dashes, tabs and spaces.
                                                ' Example: "-\t-\t" strips to "", so the participant
                                                ' shows as not answering rather than scoring zero.
                                                ' Any exception also gives "-".
                                                If pStuds(StudCnt).Score = "0" Then
                                                    multkeyVal = CurInfo(index).PartResps(CurParts.Location(ii).UnitIDIndex(i)).Responses
                                                    multkeyVal = multkeyVal.Replace("-", "")
                                                    multkeyVal = multkeyVal.Replace(vbTab, "")
                                                    multkeyVal = multkeyVal.Replace(" ", "")
                                                    If multkeyVal = "" Then
                                                        pStuds(StudCnt).Score = "-"
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                pStuds(StudCnt).Score = "-"
                                            End Try
                                            StudCnt += 1
                                        End If
                                    End If
                                End If
                            End If

                        Next
                    Next

                End If

            End If
            ' Drops the document and asks for a collection, since a session file can be large.
            XMLDoc = Nothing
            System.GC.Collect()
        Else
            ' The form closes, but the export code in btnNext_Click still runs to its end.
            MsgBox(Language.DISPLAYTEXT.Item("wctwiz-MsgErrLoad"), MsgBoxStyle.Exclamation, "DraleZa")
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Builds one ReportInfo per response location from the questions element. Each keypad number
    ''' has a PartResps entry whose Responses string gets one ";"-terminated token per question.
    ''' When Graded is True, tokens are marked i or c and the entry gains points (PTotal) and fully
    ''' correct answers (CTotal). It always returns True.
    ''' </summary>
    Private Function FillReportInfo(ByRef CurInfo() As Structures.ReportInfo, ByRef XMLDoc As XmlDocument, ByVal Graded As Boolean) As Boolean
        Dim multans As Boolean, CAns(50) As Boolean, strans As String, txtAns As Double, sans As Integer
        Dim blanks As Double, QStart As Integer, ind As Integer, ii As Integer
        Dim locs() As String


        ' iW(loc, 1) is the PartResps size reached for location index loc. Entries 1 to 32 start
        ' at -1 and entry 0 at 0, so the first response for any location resizes its array.
        Dim iW(32, 1) As Integer, pts As Integer
        For i As Integer = 1 To 32
            iW(i, 1) = -1
        Next
        Dim startTime As Long, endTime As Long
        ' With no questions element nothing is parsed, CurInfo stays Nothing and m_iCTotal becomes
        ' 0.
        Dim quesElement As XmlElement = CType(XMLDoc.DocumentElement.SelectSingleNode("questions"), XmlElement)
        Dim qnum As Integer, nCans As Integer, multqs As Integer
        If Not quesElement Is Nothing Then
            qnum = 1
            For Each item As XmlElement In quesElement.ChildNodes
                Dim speedAdjust As Boolean = False
                ' Questions of type "M" get no tokens here. qnum still advances for them further
                ' down, so the next question's alignment check pads one "-;" in their place.
                If Not item.GetAttribute("type") = "M" Then
                    Try
                        speedAdjust = CBool(item.GetAttribute("speed"))
                    Catch ex As Exception
                        speedAdjust = False
                    End Try
                    Dim ansElement As XmlElement = item.SelectSingleNode("answers")
                    Dim answers(Val(ansElement.GetAttribute("count")) - 1) As Integer
                    Dim sChoices As String = ""
                    For Each ans As XmlElement In ansElement
                        ' Each answer element adds a token to sChoices: correct gives C, incorrect
                        ' gives I, a numeric value gives that value as points, and anything else
                        ' gives 0. Example: correct, incorrect, incorrect give "C I I". multans
                        ' ends up holding the flag of the last answer.
                        Select Case LCase(ans.GetAttribute("value"))
                            Case "incorrect"
                                sChoices &= "I "
                                multans = True
                            Case "correct"
                                sChoices &= "C "
                                multans = True
                            Case Else
                                If IsNumeric(ans.GetAttribute("value")) Then
                                    sChoices &= ans.GetAttribute("value") & " "
                                Else
                                    sChoices &= "0 "
                                End If
                                multans = False

                        End Select
                    Next
                    ' sChoice(k) is the token for keypad key k + 1, so key 1 maps to index 0.
                    Dim sChoice() As String = Split(RTrim(sChoices), " ")
                    ' Questions whose last answer was correct or incorrect are counted; the count
                    ' ends up in m_iCTotal.
                    If multans Then
                        multqs += 1
                    End If
                    Dim times(0) As String
                    ansElement = item.SelectSingleNode("responses")
                    ' A missing or non-numeric start or end time becomes 0.
                    Try
                        startTime = CLng(ansElement.GetAttribute("starttime"))
                    Catch ex As Exception
                        startTime = 0
                    End Try
                    Try
                        endTime = CLng(ansElement.GetAttribute("endtime"))
                    Catch ex As Exception
                        endTime = 0
                    End Try
                    ' With speed scoring, txtAns is the length of the answer window; it is only
                    ' set when speedAdjust is on.
                    If speedAdjust Then
                        txtAns = endTime - startTime
                    End If
                    ' The times child holds one press time per keypad, in the same order as the
                    ' responses, after the last comma of its text and separated by ";".
                    For Each respTimes As XmlElement In item.SelectSingleNode("responses")
                        If respTimes.Name = "times" Then
                            times = Split(respTimes.InnerText.Substring(respTimes.InnerText.LastIndexOf(",") + 1), ";")
                        End If
                    Next
                    ' Each response element covers one location: keys from its start to its end
                    ' attribute, with one ";"-separated response per key after the last comma of
                    ' its text.
                    For Each respElement As XmlElement In item.SelectSingleNode("responses")
                        If respElement.Name = "response" Then
                            ' The first response creates entry 0. Later ones reuse the entry whose
                            ' location matches or append a new one. Either way QuesCount goes up
                            ' by one for each response element in that location.
                            If CurInfo Is Nothing Then
                                ReDim CurInfo(0)
                                ReDim locs(0)
                                ind = 0
                                CurInfo(ind).QuesCount += 1
                                locs(ind) = respElement.GetAttribute("location")
                                CurInfo(ind).Location = locs(ind)
                            Else
                                ind = Array.IndexOf(locs, respElement.GetAttribute("location"))
                                If ind = -1 Then
                                    ReDim Preserve CurInfo(UBound(CurInfo) + 1)
                                    ind = UBound(CurInfo)
                                    ReDim Preserve locs(ind)
                                    locs(ind) = respElement.GetAttribute("location")
                                    CurInfo(ind).Location = locs(ind)
                                End If
                                CurInfo(ind).QuesCount += 1
                            End If
                            ' resp(i) is the raw response of keypad StartKey + i; a missing
                            ' position is recorded as "-".
                            Dim resp() As String = Split(respElement.InnerText.Substring(respElement.InnerText.LastIndexOf(",") + 1), ";")
                            ' PartResps grows when this element ends past the current size, and
                            ' ReDim Preserve keeps earlier keypads' strings. StartKey and EndKey
                            ' are only replaced at that point. Example: end 24 with iW -1 sizes
                            ' PartResps to indexes 0 to 25 and sets iW to 25.
                            If Val(respElement.GetAttribute("end")) + 1 > iW(ind, 1) Then
                                CurInfo(ind).Location = respElement.GetAttribute("location")
                                CurInfo(ind).StartKey = Val(respElement.GetAttribute("start"))
                                CurInfo(ind).EndKey = Val(respElement.GetAttribute("end"))
                                CurInfo(ind).HasResponses = True
                                ReDim Preserve CurInfo(ind).PartResps(Val(respElement.GetAttribute("end")) + 1)
                                iW(ind, 1) = Val(respElement.GetAttribute("end")) + 1
                            End If
                            ' Example: at qnum 4 a location that just got its second response
                            ' (QuesCount 2) missed two questions, so every keypad gets "-;-;"
                            ' appended and QuesCount becomes 4, which keeps token positions lined
                            ' up with question numbers.
                            If CurInfo(ind).QuesCount <> qnum Then 'need to fill in blank responses to make sure the questions line up correctly
                                qStart = CurInfo(ind).StartKey
                                For i As Integer = 0 To CurInfo(ind).EndKey - CurInfo(ind).StartKey
                                    CurInfo(ind).PartResps(qStart).Responses &= GetBlankResponses(qnum - CurInfo(ind).QuesCount)
                                    qStart += 1
                                Next i
                                CurInfo(ind).QuesCount = qnum
                            End If
                            ' qStart walks PartResps from StartKey to EndKey, one keypad per
                            ' response position i.
                            qStart = CurInfo(ind).StartKey

                            For i As Integer = 0 To CurInfo(ind).EndKey - CurInfo(ind).StartKey
                                Select Case item.GetAttribute("type")
                                    ' Types E and F store the raw response text as their token,
                                    ' without scoring.
                                    Case "E", "F"
                                        If i <= UBound(resp) Then
                                            CurInfo(ind).PartResps(qStart).Responses &= resp(i) & ";"
                                        Else
                                            CurInfo(ind).PartResps(qStart).Responses &= "-;"
                                        End If
                                    Case "M"
                                        CurInfo(ind).PartResps(qStart).Responses &= "-;"
                                    Case Else
                                        ' Numeric responses of one digit are a single key. Longer
                                        ' numbers are treated as several keys pressed, and
                                        ' non-numeric text becomes "-".
                                        If i <= UBound(resp) Then
                                            If IsNumeric(resp(i)) Then
                                                ' Key 0 stands for choice 10, so sChoice(9) is used
                                                ' for it.
                                                If Len(resp(i)) = 1 Then
                                                    sans = CLng(resp(i))
                                                    If sans = 0 Then
                                                        sans = 10
                                                    End If
                                                    ' Ungraded sessions store only the key number, for
                                                    ' example "3;".
                                                    If Not Graded Then
                                                        CurInfo(ind).PartResps(qStart).Responses &= CStr(sans) & ";"
                                                    Else
                                                        ' Key presses beyond the defined choices are
                                                        ' stored as they are, without a marker.
                                                        If sans - 1 <= UBound(sChoice) Then
                                                            ' Example: sChoice {"C", "I", "I"} with key 1 stores
                                                            ' "1 c;", adds 1 to CTotal and 100 points; key 2
                                                            ' stores "2 i;" and nothing is scored.
                                                            strans = sChoice(sans - 1)
                                                            Select Case strans
                                                                Case "I"
                                                                    CurInfo(ind).PartResps(qStart).Responses &= (CStr(sans) & " i;")
                                                                Case "C"
                                                                    CurInfo(ind).PartResps(qStart).Responses &= (CStr(sans) & " c;")
                                                                    CurInfo(ind).PartResps(qStart).CTotal += 1
                                                                    pts = 100
                                                                    ' Speed scoring scales the points by the time left
                                                                    ' in the window when the key was pressed. Example:
                                                                    ' window 1000 to 11000 (txtAns 10000) and a press at
                                                                    ' 3500 leave 7500, so 100 becomes 75. A press before
                                                                    ' the start keeps full points, and a zero window or
                                                                    ' a press after the end scores 0.
                                                                    If speedAdjust Then
                                                                        If startTime <= CLng(times(i)) And pts > 0 Then
                                                                            blanks = endTime - CLng(times(i))
                                                                            If txtAns > 0 And blanks <= txtAns Then
                                                                                pts = Math.Round(blanks / txtAns * pts, MidpointRounding.AwayFromZero)
                                                                            Else
                                                                                pts = 0
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    CurInfo(ind).PartResps(qStart).PTotal += pts
                                                                Case Else
                                                                    ' A numeric answer value is the points for that key.
                                                                    ' Its token is marked c whatever the value, and
                                                                    ' CTotal is not changed.
                                                                    pts = Val(sChoice(sans - 1))
                                                                    CurInfo(ind).PartResps(qStart).Responses &= (CStr(sans) & " c;")
                                                                    If speedAdjust Then
                                                                        If startTime <= CLng(times(i)) And pts > 0 Then
                                                                            blanks = endTime - CLng(times(i))
                                                                            If txtAns > 0 And blanks <= txtAns Then
                                                                                pts = Math.Round(blanks / txtAns * pts, MidpointRounding.AwayFromZero)
                                                                            Else
                                                                                pts = 0
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    CurInfo(ind).PartResps(qStart).PTotal += pts
                                                            End Select
                                                        Else
                                                            ' Example: sChoice of 3 entries and key 5 stores
                                                            ' "5;" with no points.
                                                            CurInfo(ind).PartResps(qStart).Responses &= CStr(sans) & ";"
                                                        End If
                                                    End If
                                                Else
                                                    ' Each digit of a multi-key response is scored on
                                                    ' its own, and the results are joined with ",". CAns
                                                    ' remembers correct keys already counted, so a
                                                    ' repeated correct key is marked i and scores once.
                                                    ' Example: {"C", "I", "C"} with "13" gives "1 c,3 c"
                                                    ' and 200 points; "11" gives "1 c,1 i" and 100.
                                                    Dim respchar As String
                                                    respchar = ""
                                                    For ii = 1 To 50
                                                        CAns(ii) = False
                                                    Next
                                                    ' Each character is read as its own key, and "0"
                                                    ' becomes key 10.
                                                    For ii = 1 To Len(resp(i))
                                                        sans = Val(Mid(resp(i), ii, 1))
                                                        If sans = 0 Then
                                                            sans = 10
                                                        End If
                                                        If Not Graded Then
                                                            respchar = respchar & CStr(sans) & ","
                                                        Else
                                                            If sans - 1 <= UBound(sChoice) Then
                                                                strans = sChoice(sans - 1)
                                                                Select Case strans
                                                                    Case "I"
                                                                        multans = True
                                                                        respchar = respchar & CStr(sans) & " i,"
                                                                    Case "C"
                                                                        multans = True
                                                                        ' Only the first press of a correct key earns
                                                                        ' points.
                                                                        If CAns(sans) = False Then
                                                                            respchar = respchar & CStr(sans) & " c,"
                                                                            pts = 100
                                                                            If speedAdjust Then
                                                                                If startTime <= CLng(times(i)) And pts > 0 Then
                                                                                    blanks = endTime - CLng(times(i))
                                                                                    If txtAns > 0 And blanks <= txtAns Then
                                                                                        pts = Math.Round(blanks / txtAns * pts, MidpointRounding.AwayFromZero)
                                                                                    Else
                                                                                        pts = 0
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                            CurInfo(ind).PartResps(qStart).PTotal += pts
                                                                        Else
                                                                            respchar = respchar & CStr(sans) & " i,"
                                                                        End If
                                                                    Case Else
                                                                        multans = False
                                                                        respchar = respchar & CStr(sans) & ","
                                                                        pts = Val(sChoice(sans - 1))
                                                                        If speedAdjust Then
                                                                            If startTime <= CLng(times(i)) And pts > 0 Then
                                                                                blanks = endTime - CLng(times(i))
                                                                                If txtAns > 0 And blanks <= txtAns Then
                                                                                    pts = Math.Round(blanks / txtAns * pts, MidpointRounding.AwayFromZero)
                                                                                Else
                                                                                    pts = 0
                                                                                End If
                                                                            End If
                                                                        End If
                                                                        CurInfo(ind).PartResps(qStart).PTotal += pts
                                                                End Select
                                                                CAns(sans) = True
                                                            End If
                                                        End If

                                                    Next
                                                    ' A multi-key answer counts as fully correct only
                                                    ' when multans, left by the last digit scored, is
                                                    ' set and no token is marked i. Example: "1 c,3 c"
                                                    ' adds 1 to CTotal, while "1 c,2 i" does not.
                                                    If Graded = True Then
                                                        If multans = True Then
                                                            If InStr(respchar, "i") = 0 Then
                                                                CurInfo(ind).PartResps(qStart).CTotal += 1
                                                            End If
                                                        End If
                                                    End If

                                                    ' Removes the trailing comma before the question's
                                                    ' ";" is added.
                                                    If Len(respchar) > 0 Then respchar = Strings.Left(respchar, Len(respchar) - 1)
                                                    CurInfo(ind).PartResps(qStart).Responses &= respchar & ";"
                                                End If
                                            Else
                                                ' Non-numeric text and positions past the end of
                                                ' resp both record "-" for this keypad.
                                                CurInfo(ind).PartResps(qStart).Responses &= "-;"
                                            End If
                                        Else
                                            CurInfo(ind).PartResps(qStart).Responses &= "-;"
                                        End If
                                End Select
                                qStart += 1
                            Next i
                            For i As Integer = 0 To UBound(CurInfo)
                                If i <> ind Then
                                    If CurInfo(i).QuesCount <> qnum Then
                                        qStart = CurInfo(i).StartKey
                                        For ii = 0 To CurInfo(i).EndKey - CurInfo(i).StartKey
                                            qStart += 1
                                        Next
                                    End If
                                End If
                            Next i
                        End If
                    Next
                End If
                ' Advances for every question element, including skipped "M" ones, so qnum is
                ' always the next question's number.
                qnum += 1
            Next
        End If
        ' Final pass: qnum becomes the highest QuesCount of any location, and every keypad string
        ' is padded with "-;" until splitting on ";" yields more than qnum parts. Example: qnum 3
        ' and "1 c;-;" split into 3 parts (UBound 2), so one "-;" is added.
        qnum = 0
        If Not CurInfo Is Nothing Then
            For i As Integer = 0 To UBound(CurInfo)
                If CurInfo(i).QuesCount > qnum Then qnum = CurInfo(i).QuesCount
            Next
            For i As Integer = 0 To UBound(CurInfo)
                For ii = 0 To UBound(CurInfo(i).PartResps)
                    Dim resparray() As String = Split(CurInfo(i).PartResps(ii).Responses, ";")
                    If UBound(resparray) < qnum Then
                        nCans = qnum - UBound(resparray)
                        For j As Integer = 1 To nCans
                            CurInfo(i).PartResps(ii).Responses &= "-;"
                        Next
                    End If

                Next
            Next
        End If
        ' Reported through the public field, since the return value is always True.
        m_iCTotal = multqs
        Return True
    End Function
    ''' <summary>
    ''' Reads the participantlist element into PartList. headeritems fixes the column order and maps
    ''' each header name to its index. Participants are grouped by location in the parallel arrays
    ''' LocIndex and Location, and each participant's Pfields has one slot per header. Returns
    ''' False, and sets HasParticipants False, when the element is missing or empty.
    ''' </summary>
    Private Function FillPartInfo(ByRef PartList As Structures.ParticipantList, ByRef XMLDoc As XmlDocument) As Boolean
        Dim bReturn As Boolean = True
        PartList.Init()

        ' Without a participantlist element the result is False, and BreakdownData adds no
        ' students.
        Dim partElement As XmlElement = CType(XMLDoc.DocumentElement.SelectSingleNode("participantlist"), XmlElement)
        Dim item As XmlElement, data As XmlElement, headerelement As XmlElement
        If Not partElement Is Nothing Then

            If partElement.HasChildNodes Then
                Dim i As Integer = 0
                ' Header item i holds the text of column i, so Pfields(i) of every participant
                ' belongs to that header.
                headerelement = CType(partElement.SelectSingleNode("headeritems"), XmlElement)
                For Each item In headerelement
                    PartList.HeaderIndex.Add(item.InnerText)
                    PartList.HeaderTypes.Add(item.GetAttribute("type"))
                    PartList.HeaderNameHash.Add(item.InnerText, i)
                    i += 1
                Next

                Dim loc As Integer, part As Integer, partHash As Integer
                headerelement = CType(partElement.SelectSingleNode("participants"), XmlElement)
                ' Example: participants in locations "A", "B", "A" give LocIndex {"A", "B"}, with
                ' two participants under Location(0) and one under Location(1).
                For Each item In headerelement
                    If PartList.LocIndex Is Nothing Then
                        ReDim Preserve PartList.LocIndex(0), PartList.Location(0)
                        PartList.LocIndex(0) = item.GetAttribute("location")
                        loc = 0
                    Else
                        loc = Array.IndexOf(PartList.LocIndex, item.GetAttribute("location"))
                        If loc = -1 Then
                            loc = UBound(PartList.LocIndex) + 1
                            ReDim Preserve PartList.LocIndex(loc), PartList.Location(loc)
                            PartList.LocIndex(loc) = item.GetAttribute("location")
                        End If
                    End If
                    ' Each new participant gets a Pfields array sized to the number of headers,
                    ' plus a matching UnitIDIndex slot.
                    If PartList.Location(loc).Participant Is Nothing Then
                        ReDim Preserve PartList.Location(loc).Participant(0), PartList.Location(loc).UnitIDIndex(0)
                        ReDim Preserve PartList.Location(loc).Participant(0).Pfields(PartList.HeaderNameHash.Count - 1)
                        part = 0
                    Else
                        part = UBound(PartList.Location(loc).Participant) + 1
                        ReDim Preserve PartList.Location(loc).Participant(part), PartList.Location(loc).UnitIDIndex(part)
                        ReDim Preserve PartList.Location(loc).Participant(part).Pfields(PartList.HeaderNameHash.Count - 1)
                    End If
                    PartList.Location(loc).Participant(part).ID = item.GetAttribute("id")
                    ' Val turns a missing or non-numeric unitid into 0, and BreakdownData skips
                    ' participants whose UnitID is not positive.
                    PartList.Location(loc).Participant(part).UnitID = Val(item.GetAttribute("unitid"))
                    PartList.Location(loc).UnitIDIndex(part) = PartList.Location(loc).Participant(part).UnitID
                    ' A child's column comes from m_oHeaderDefs when its element name is known
                    ' there; otherwise from its name attribute, or from the element name when that
                    ' attribute is empty. The value is then stored in the matching Pfields slot.
                    For Each data In item
                        Dim key As String
                        If m_oHeaderDefs.Contains(data.Name) Then
                            key = m_oHeaderDefs.Item(data.Name)
                        Else
                            key = data.GetAttribute("name")
                            If key = "" Then key = data.Name
                        End If
                        partHash = PartList.HeaderNameHash(key)
                        PartList.Location(loc).Participant(part).Pfields(partHash) = data.InnerText
                    Next
                Next

            Else
                bReturn = False
            End If
        Else
            bReturn = False
        End If
        ' BreakdownData checks this flag before it parses any report data.
        PartList.HasParticipants = bReturn

        partElement = Nothing : item = Nothing : data = Nothing : headerelement = Nothing
        Return bReturn
    End Function

    ''' <summary>
    ''' Returns NumResponses copies of "-;"; for example 3 gives "-;-;-;". For zero or a negative
    ''' count the loop never runs and strReturn stays Nothing, which concatenates as an empty
    ''' string.
    ''' </summary>
    Public Function GetBlankResponses(ByVal NumResponses As Integer) As String
        Dim i As Integer
        Dim strReturn As String
        For i = 1 To NumResponses
            strReturn &= "-;"
        Next i
        Return strReturn
    End Function

    '********************************************************************************************************************
    ' Purpose: Fills in the list of About Session header definitions and their field values
    '********************************************************************************************************************
    Public Sub InitValues()
        ' Filled only while empty, because BreakdownData calls this on every session and
        ' Hashtable.Add throws on a key that already exists. The localized names are read once, on
        ' the first call.
        If m_oHeaderDefs.Count = 0 Then
            m_oHeaderDefs.Add("location", Language.DISPLAYTEXT.Item("FieldLoc"))
            m_oHeaderDefs.Add("unitid", Language.DISPLAYTEXT.Item("FieldDevnum"))
            m_oHeaderDefs.Add("firstname", Language.DISPLAYTEXT.Item("FieldFName"))
            m_oHeaderDefs.Add("lastname", Language.DISPLAYTEXT.Item("FieldLName"))
            m_oHeaderDefs.Add("weight", Language.DISPLAYTEXT.Item("FieldVote"))
            m_oHeaderDefs.Add("company", Language.DISPLAYTEXT.Item("FieldCompany"))
            m_oHeaderDefs.Add("title", Language.DISPLAYTEXT.Item("FieldTitle"))
            m_oHeaderDefs.Add("address1", Language.DISPLAYTEXT.Item("FieldAdd1"))
            m_oHeaderDefs.Add("address2", Language.DISPLAYTEXT.Item("FieldAdd2"))
            m_oHeaderDefs.Add("city", Language.DISPLAYTEXT.Item("FieldCity"))
            m_oHeaderDefs.Add("stateprovince", Language.DISPLAYTEXT.Item("FieldState"))
            m_oHeaderDefs.Add("zippostalcode", Language.DISPLAYTEXT.Item("FieldPostal"))
            m_oHeaderDefs.Add("country", Language.DISPLAYTEXT.Item("FieldCountry"))
            m_oHeaderDefs.Add("phone1", Language.DISPLAYTEXT.Item("FieldPhone"))
            m_oHeaderDefs.Add("mobile", Language.DISPLAYTEXT.Item("FieldMobile"))
            m_oHeaderDefs.Add("fax", Language.DISPLAYTEXT.Item("FieldFax"))
            m_oHeaderDefs.Add("email", Language.DISPLAYTEXT.Item("FieldEmail"))
            m_oHeaderDefs.Add("department", Language.DISPLAYTEXT.Item("FieldDept"))
            m_oHeaderDefs.Add("id", Language.DISPLAYTEXT.Item("FieldStudID"))
        End If

        ' The reverse table, keyed by localized name. Two keys that localized to the same text
        ' would make Add throw.
        If m_oHeaderFieldDefs.Count = 0 Then
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldLoc"), "location")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldDevnum"), "unitid")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldFName"), "firstname")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldLName"), "lastname")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldVote"), "weight")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldCompany"), "company")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldTitle"), "title")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldAdd1"), "address1")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldAdd2"), "address2")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldCity"), "city")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldState"), "stateprovince")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldPostal"), "zippostalcode")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldCountry"), "country")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldPhone"), "phone1")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldMobile"), "mobile")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldFax"), "fax")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldEmail"), "email")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldDept"), "department")
            m_oHeaderFieldDefs.Add(Language.DISPLAYTEXT.Item("FieldStudID"), "id")
        End If
    End Sub


End Class
