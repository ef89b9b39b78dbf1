' A wizard form, declared in part here, for a WebCT export; it keeps a WebCT server address and
' port between runs and draws its own decorated background. The constructor sets paths and step
' state, builds and localizes the controls, then reads the server and port back from loginfo.xml.
' WriteToXML writes them to that same file, which is what the constructor reads on the next start.
' The Paint handler layers gradient ellipses and rounded regions from GetRoundedRect, which hands
' radii too large for the rectangle to GetCapsule.
Imports System.Drawing.Drawing2D
Imports System.Xml
Partial Public Class WebCTExp
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkUseSSL As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelAll As System.Windows.Forms.Button
    Friend WithEvents btnDSelAll As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents port As System.Windows.Forms.TextBox
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblInstSel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
    Friend WithEvents optSessions As System.Windows.Forms.RadioButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    Friend WithEvents lblWarning1 As System.Windows.Forms.Label
    Friend WithEvents lblWarning2 As System.Windows.Forms.Label
    Friend WithEvents lstCourses As System.Windows.Forms.ListBox
    Friend WithEvents lblStepChoice As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Per-user folder under application data: loginfo.xml is read from here and TempSession is
    ''' built on it. WriteToXML recomputes the same folder, with a trailing backslash.
    ''' </summary>
    Dim APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa"
    Public sHost As String
    Public sPort As String
    Public sSSL As String
    Public sUser As String
    Public sPass As String
    Public students() As Student
    Public plists(,) As Object
    Private GIDs() As Long
    Private sections() As String
    Private IDs() As Long
    Private ctxt As ContextWebService
    Private lcs() As LearningCtxtVO
    Private session As SessionVO
    Private subject As SubjectVO

    ''' <summary>
    ''' ANSI entry point of the shell file-operation API; the structure is passed by reference so
    ''' the call can write results back into it.
    ''' </summary>
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Int32

    ''' <summary>
    ''' curSession defaults to False when the caller omits it.
    ''' </summary>
    Public Sub New(Optional ByVal curSession As Boolean = False)
        ' Set before InitializeComponent, whose check of optSessions already lists the sessions.
        curSess = curSession
        ' Temp export location under the same application-data folder that the login file lives
        ' in.
        TempSession = APPDATA & "\Temp\TempExport"
        m_sMyDocs = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Language.InitLanguage()
        InitializeComponent()
        SetFormText()
        curStep = 1
        ' Both header tables start empty on every new form.
        m_oHeaderDefs = New Hashtable
        m_oHeaderFieldDefs = New Hashtable
        ' The server and port saved by WriteToXML; a missing or unreadable file keeps the designer's.
        Try
            Dim XmlDoc As New XmlDocument
            ' With no resolver, loading does not fetch external DTDs or entities that the file
            ' might reference.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.Load(APPDATA & "\loginfo.xml")
            ' WebCTAV is looked up only as a direct child of the root. If ip or port is absent,
            ' SelectSingleNode returns Nothing and reading InnerText throws; the Catch swallows
            ' it, so server may already hold the saved value while port keeps the designer's.
            Dim Elem As XmlNode = XmlDoc.DocumentElement.SelectSingleNode("WebCTAV")
            If Not Elem Is Nothing Then
                server.Text = Elem.SelectSingleNode("ip").InnerText
                port.Text = Elem.SelectSingleNode("port").InnerText
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose; the finalizer path leaves managed
        ' components alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Custom Paint Code for Border of Form"
    ''' <summary>
    ''' Runs on every repaint, painting in layers: two gradient ellipses, then a black and a white
    ''' rounded shape, then a black and a blue band. Each later fill covers the earlier ones where
    ''' they overlap.
    ''' </summary>
    Private Sub WebCTExp_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim MyColorArray(0) As Color
        Dim MyBrush As Brush
        Dim MyLargeRec As System.Drawing.RectangleF
        Dim objGraphicsPath As GraphicsPath = New GraphicsPath
        ' The ellipse is one form-height wide and 1.5 tall and starts half a height left of the
        ' right edge. For a 400x300 form it spans x 250–550 and y 75–525, so only its upper-left
        ' part shows, as a glow at the right edge.
        objGraphicsPath.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))
        ' The brush shades from CenterColor at the path centre to SurroundColors at the outline. A
        ' one-element array gives every boundary point the same colour.
        Dim objPathGradientBrush As New PathGradientBrush(objGraphicsPath)
        MyColorArray(0) = Color.FromArgb(251, 230, 148)
        objPathGradientBrush.SurroundColors = MyColorArray
        objPathGradientBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(objPathGradientBrush, objGraphicsPath)
        objPathGradientBrush.Dispose()
        objGraphicsPath.Dispose()

        objGraphicsPath = New GraphicsPath
        ' A circle a quarter of the height across, centred on the left edge at an eighth of the
        ' height above the bottom. With Height 320 the box is x -40, y 240, size 80.
        objGraphicsPath.AddEllipse(0 - CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))
        objPathGradientBrush = New PathGradientBrush(objGraphicsPath)
        MyColorArray(0) = Color.FromArgb(251, 230, 148)
        objPathGradientBrush.SurroundColors = MyColorArray
        objPathGradientBrush.CenterColor = Color.FromArgb(239, 150, 21)
        e.Graphics.FillPath(objPathGradientBrush, objGraphicsPath)

        ' Shifted up and left by (-18, -77), so only its rounded bottom-right corner falls inside
        ' the form, at (Width-18, Height-77).
        MyLargeRec = New System.Drawing.RectangleF(-18, -77, Me.Width, Me.Height)
        MyBrush = Brushes.Black
        Using objRegion As Region = GetRoundedRect(MyLargeRec, 12)
            e.Graphics.FillRegion(MyBrush, objRegion)
        End Using

        ' One pixel smaller than the black shape at the same origin, so the black shows as a
        ' one-pixel outline along its right and bottom edges.
        MyLargeRec = New System.Drawing.RectangleF(-18, -77, Me.Width - 1, Me.Height - 1)
        MyBrush = Brushes.White
        Using objRegion As Region = GetRoundedRect(MyLargeRec, 12)
            e.Graphics.FillRegion(MyBrush, objRegion)
        End Using


        ' The x works out to 12. The band starts 66 pixels above the bottom and runs past the
        ' right edge of the form, so only its left corners appear rounded.
        MyLargeRec = New System.Drawing.RectangleF(Me.Width - (Me.Width - 12), Me.Height - 66, Me.Width, Me.Height / 4)
        MyBrush = Brushes.Black
        Using objRegion As Region = GetRoundedRect(MyLargeRec, 7)
            e.Graphics.FillRegion(MyBrush, objRegion)
        End Using

        ' Offset one pixel right and down with the same size, so the black band underneath shows
        ' only along the top and left.
        MyLargeRec = New System.Drawing.RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - 66 + 1, Me.Width, (Me.Height / 4))
        ' The one brush in this method that it creates itself; Brushes.Black and Brushes.White are
        ' shared system brushes.
        MyBrush = New SolidBrush(Color.FromArgb(51, 153, 255))
        Using objRegion As Region = GetRoundedRect(MyLargeRec, 7)
            e.Graphics.FillRegion(MyBrush, objRegion)
        End Using

        ' These are the second path and brush; the first pair was disposed just after the first
        ' ellipse was filled.
        objGraphicsPath.Dispose()
        objPathGradientBrush.Dispose()
        ' MyBrush now refers to the SolidBrush from the blue band, not to a system brush.
        MyBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Outlines a rounded rectangle with four quarter-circle arcs of the given diameter, clockwise
    ''' from the top-left. Each straight line stops half a diameter short of the corners, where the
    ''' arcs meet it.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)
        Dim objRectangleF As RectangleF = New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        Dim arcRectF As RectangleF = New RectangleF(objRectangleF.Location, New SizeF(m_diameter, m_diameter))
        objGraphics.DrawArc(Pens.Black, arcRectF, 180, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis)
        arcRectF.X = objRectangleF.Right - m_diameter
        objGraphics.DrawArc(Pens.Black, arcRectF, 270, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2))
        arcRectF.Y = objRectangleF.Bottom - m_diameter
        objGraphics.DrawArc(Pens.Black, arcRectF, 0, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight)
        arcRectF.X = objRectangleF.Left
        objGraphics.DrawArc(Pens.Black, arcRectF, 90, 90)
        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + CInt(m_diameter / 2), m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2))
    End Sub
    ''' <summary>
    ''' Three cases. A radius of zero or less gives a plain rectangle. A radius of at least half the
    ''' shorter side would make corner arcs overlap, so a capsule is returned instead. Example: for
    ''' 100x40, radius 12 gives arcs, while radius 20 or more gives a capsule.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region

        If Radius <= 0.0F Then

            Return New Region(BaseRect)

        ElseIf Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then

            Return GetCapsule(BaseRect)

        End If

        Dim Diameter As Single = Radius * 2.0F

        Dim SizeF As New Drawing.SizeF(Diameter, Diameter)

        Dim ArcRectF As New RectangleF(BaseRect.Location, SizeF)

        Dim Path As New GraphicsPath

        ' A GraphicsPath joins each new arc to the end of the previous one with a straight
        ' segment, so the top, right and bottom edges need no explicit AddLine.
        With Path

            ' top left arc  
            .AddArc(ArcRectF, 180, 90)

            ' top right arc  
            ArcRectF.X = BaseRect.Right - Diameter
            .AddArc(ArcRectF, 270, 90)

            ' bottom right arc  
            ArcRectF.Y = BaseRect.Bottom - Diameter
            .AddArc(ArcRectF, 0, 90)

            ' bottom left arc 
            ArcRectF.X = BaseRect.Left
            .AddArc(ArcRectF, 90, 90)

            ' Closing the figure adds the left edge back to the start of the top-left arc.
            .CloseFigure()

        End With

        ' The path is disposed here once the region is built; the caller owns the returned region,
        ' and Paint releases it through Using.
        Dim objRegion As New Region(Path)
        Path.Dispose()
        Return objRegion

    End Function
    ''' <summary>
    ''' Rounds the shorter dimension fully, giving semicircular ends on the longer axis, or a circle
    ''' when width and height are equal.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region

        Dim Diameter As Single
        Dim ArcRect As RectangleF
        Dim Path As New GraphicsPath

        With Path

            Try
                If BaseRect.Width > BaseRect.Height Then

                    ' return horizontal capsule  
                    Diameter = BaseRect.Height
                    ArcRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    ' Left cap from bottom (90°) through left to top; the right cap then runs from
                    ' top (270°) to bottom. The path joins them with the top edge, and CloseFigure
                    ' adds the bottom edge.
                    .AddArc(ArcRect, 90, 180)
                    ArcRect.X = BaseRect.Right - Diameter
                    .AddArc(ArcRect, 270, 180)

                ElseIf BaseRect.Height > BaseRect.Width Then

                    ' return vertical capsule  
                    Diameter = BaseRect.Width
                    ArcRect = New RectangleF(BaseRect.Location, New SizeF(Diameter, Diameter))
                    ' Top cap from left (180°) over to right; the bottom cap runs from right (0°)
                    ' back to left.
                    .AddArc(ArcRect, 180, 180)
                    ArcRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(ArcRect, 0, 180)

                Else
                    ' return circle  
                    .AddEllipse(BaseRect)

                End If
            Catch ex As Exception
                ' If building the arcs throws, the whole rectangle becomes an ellipse.
                .AddEllipse(BaseRect)

            Finally
                ' Runs on both the normal and the fallback route, so the figure is always closed
                ' before the region is built.
                .CloseFigure()

            End Try


        End With

        Dim objRegion As New Region(Path)
        Path.Dispose()
        Return objRegion

    End Function
#End Region


    ''' <summary>
    ''' Must run after InitializeComponent, when the controls exist, and after
    ''' Language.InitLanguage, when DISPLAYTEXT can resolve keys. Each caption is looked up by key;
    ''' two column-header pairs reuse the same Name and Date keys.
    ''' </summary>
    Private Sub SetFormText()
        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnBack.Text = DISPLAYTEXT("Back")
        btnNext.Text = DISPLAYTEXT("Next")
        Label1.Text = DISPLAYTEXT("WebCTExp-NotUsingSignIn")
        Label4.Text = DISPLAYTEXT("WebCTExp-WebCTLogin")
        Label9.Text = DISPLAYTEXT("WebCTExp-Pwd")
        Label8.Text = DISPLAYTEXT("WebCTExp-User")
        Label7.Text = DISPLAYTEXT("WebCTExp-Port")
        Label5.Text = DISPLAYTEXT("WebCTExp-Server")
        lblInstSel.Text = DISPLAYTEXT("WebCTExp-SelInstitution")
        Label2.Text = DISPLAYTEXT("WebCTExp-WCTInstitution")
        lblCourse.Text = DISPLAYTEXT("WebCTExp-SelCourse")
        Label3.Text = DISPLAYTEXT("WebCTExp-WCTCourse")
        optBackup.Text = DISPLAYTEXT("WebCTExp-MyBackup")
        optSessions.Text = DISPLAYTEXT("WebCTExp-MySessions")
        Label6.Text = DISPLAYTEXT("WebCTExp-WCTSession")
        ColumnHeader1.Text = DISPLAYTEXT("WebCTExp-Name")
        ColumnHeader2.Text = DISPLAYTEXT("WebCTExp-Date")
        ColumnHeader3.Text = DISPLAYTEXT("WebCTExp-Name")
        ColumnHeader4.Text = DISPLAYTEXT("WebCTExp-Date")
        ToolBarButton11.ToolTipText = DISPLAYTEXT("WebCTExp-TTipImpSess")
        ToolBarButton12.ToolTipText = DISPLAYTEXT("WebCTExp-DelSess")
        chkReports.Text = DISPLAYTEXT("WebCTExp-EmailReports")
        chkAddGrade.Text = DISPLAYTEXT("WebCTExp-AddGrades")
        WebCTID.Text = DISPLAYTEXT("FieldWebCTID")
        Name1.Text = DISPLAYTEXT("WebCTExp-Name")
        Score.Text = DISPLAYTEXT("WebCTExp-Score")
        Label10.Text = DISPLAYTEXT("WebCTExp-WCTPreview")
        lblMax.Text = DISPLAYTEXT("WebCTExp-MaxVal")
        lblCol.Text = DISPLAYTEXT("WebCTExp-ColHeader")
        GroupBox1.Text = DISPLAYTEXT("WebCTExp-WhatToDo")
        rdExp.Text = DISPLAYTEXT("WebCTExp-ExportToGradebook")
        rdImp.Text = DISPLAYTEXT("WebCTExp-ImpPartList")
        lblHeader.Text = DISPLAYTEXT("WebCTExp-WCTWiz")
        lblImpSec.Text = DISPLAYTEXT("WebCTExp-SelCourseImp")
        lblCourseHead.Text = DISPLAYTEXT("WebCTExp-WCTCourse")
        ' Only the wizard name is localized; the product prefix is fixed.
        Me.Text = "DraleZa - " & DISPLAYTEXT("WebCTExp-WCTWiz")
        chkUseSSL.Text = DISPLAYTEXT("WebCTExp-UseSSL")
        btnSelAll.Text = DISPLAYTEXT("WebCTExp-SelAll")
        btnDSelAll.Text = DISPLAYTEXT("WebCTExp-DSelAll")
    End Sub

    ''' <summary>
    ''' Keeps any other children of the file's root and replaces only the WebCTAV entry. If the file
    ''' cannot be loaded or updated, it falls back to writing a fresh file.
    ''' </summary>
    Public Sub WriteToXML()
        'Writes the login info. out to an XML 
        Try
            Dim sFolderName As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\DraleZa\"
            ' CreateDirectory also creates any missing parent folders.
            If Not IO.Directory.Exists(sFolderName) Then
                IO.Directory.CreateDirectory(sFolderName)
            End If
            'create xml file
            Dim loginFile As String = sFolderName + "loginfo.xml"

            Dim verxmlTest As New XmlDocument
            verxmlTest.XmlResolver = Nothing
            Try
                verxmlTest.Load(loginFile)
                ' Removing the old entry first keeps a single WebCTAV node, so the constructor's
                ' SelectSingleNode reads the newest values.
                If Not verxmlTest.DocumentElement.SelectSingleNode("WebCTAV") Is Nothing Then
                    verxmlTest.DocumentElement.RemoveChild(verxmlTest.DocumentElement.SelectSingleNode("WebCTAV"))
                End If
                Dim xmlWCT As XmlNode = verxmlTest.CreateElement("WebCTAV")
                Dim xmlIP As XmlNode = verxmlTest.CreateElement("ip")
                xmlIP.InnerText = server.Text
                xmlWCT.AppendChild(xmlIP)
                Dim xmlPort As XmlNode = verxmlTest.CreateElement("port")
                xmlPort.InnerText = port.Text
                xmlWCT.AppendChild(xmlPort)
                ' The new entry is appended as the last child of the existing root.
                verxmlTest.DocumentElement.AppendChild(xmlWCT)
                verxmlTest.Save(loginFile)
            Catch ex As Exception
                'file did not exist - make a new one
                Dim sxml As String = ""
                ' Any failure above also lands here, including malformed XML or a save error, and
                ' the file is then rewritten with only this entry under a new tplogin root. Escape
                ' turns characters such as & and < into entities, so "a&b" is stored as "a&amp;b"
                ' and the markup stays well-formed.
                sxml = "<tplogin><WebCTAV><ip>" & System.Security.SecurityElement.Escape(server.Text) & "</ip><port>" & System.Security.SecurityElement.Escape(port.Text) & "</port></WebCTAV></tplogin>"


                verxmlTest.LoadXml(sxml)
                ' Formatting.None writes the document without indentation or line breaks.
                Dim xmlTextWriter As New XmlTextWriter(loginFile, Nothing)
                xmlTextWriter.Formatting = Formatting.None
                verxmlTest.Save(xmlTextWriter)
                xmlTextWriter.WriteEndDocument()
                xmlTextWriter.Close()
                xmlTextWriter = Nothing
            End Try
        Catch ex As Exception
            ' Reached when the folder cannot be created or the fallback write also fails; the user
            ' sees a localized message and nothing is rethrown.
            MsgBox(DISPLAYTEXT("WebCTExp-MsgErrSaving"), MsgBoxStyle.Exclamation, "DraleZa")
        End Try
    End Sub

    ''' <summary>
    ''' Closes without calling WriteToXML, so server and port edits made on this form are not saved
    ''' here.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
