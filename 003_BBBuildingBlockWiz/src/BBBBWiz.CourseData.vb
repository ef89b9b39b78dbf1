' Draws the form's custom background, turns XML exports into institution lists, instructor courses
' and student records, and holds helpers for hashing, localized captions, saving the server
' address and login checks. The paint handler builds its rounded shapes through GetRoundedRect,
' which passes too-large radii to GetCapsule. Parsing walks the XML tree recursively. extractData
' joins the text of matching nodes with "|^|" and, for courses, fills course_list as a side
' effect. parseUsers resets pStuds and StudCnt before extractUserData appends users, and
' getStudentsForCourse reads those shared values, so parseUsers must run first.
Imports System.Drawing.Drawing2D
Imports BlackboardWiz
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Security.Cryptography

Partial Public Class BBBBWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints two radial-gradient ellipses, then layered rounded shapes. Each fill covers the
    ''' earlier ones, so the order of the steps decides what stays visible. All sizes come from the
    ''' current Width and Height, so the drawing rescales on every repaint.
    ''' </summary>
    Private Sub BBBBWiz_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint


        'create the colors
        Dim fillColors(0) As System.Drawing.Color


        'top'''''''''''''''''''''''''''''''''''''''''''''''''''

        'create a GraphicsPath object
        Dim fillPath As New System.Drawing.Drawing2D.GraphicsPath()

        'add an ellipse to that object
        fillPath.AddEllipse(Me.Width - CInt(Me.Height / 2), CInt(Me.Height / 4), Me.Height, CInt(Me.Height * 1.5))

        'add the path to a path gradient brush
        Dim gradientBrush As New System.Drawing.Drawing2D.PathGradientBrush(fillPath)

        'set the surround color
        fillColors(0) = Color.FromArgb(251, 230, 148)
        ' A one-element SurroundColors array gives every boundary point the same color, so the
        ' fill fades evenly from the center color outward. The ellipse above starts at x = Width -
        ' Height/2 and is Height wide and 1.5*Height tall. On a 600x400 form it spans x 400..800
        ' and y 100..700, so only its upper-left part shows.
        gradientBrush.SurroundColors = fillColors

        'change the CenterColor of the gradientBrush
        gradientBrush.CenterColor = Color.FromArgb(239, 150, 21)

        'fill the path into e.graphics
        e.Graphics.FillPath(gradientBrush, fillPath)

        'bottom'''''''''''''''''''''''''''''''''''''''''''''''''''

        fillPath.Dispose()
        ' The first path and brush are released here because the variables are reassigned just
        ' below.
        gradientBrush.Dispose()

        'create a GraphicsPath object
        fillPath = New System.Drawing.Drawing2D.GraphicsPath()
        'add an ellipse to that object
        fillPath.AddEllipse(-CInt(Me.Height / 8), Me.Height - CInt(Me.Height / 4), CInt(Me.Height / 4), CInt(Me.Height / 4))

        'add the path to a path gradient brush
        gradientBrush = New System.Drawing.Drawing2D.PathGradientBrush(fillPath)

        'set the surround color
        fillColors(0) = Color.FromArgb(251, 230, 148)
        ' This ellipse starts at x = -Height/8 and y = Height - Height/4 and is Height/4 square.
        ' On a 400-tall form that is a 100x100 box at (-50,300) centered on (0,350), so only its
        ' right half shows. CInt rounds halves to even, so 401/2 gives 200.
        gradientBrush.SurroundColors = fillColors

        'change the CenterColor of the gradientBrush
        gradientBrush.CenterColor = Color.FromArgb(239, 150, 21)

        'fill the path into e.graphics
        e.Graphics.FillPath(gradientBrush, fillPath)

        ' The box starts at (-18,-77) and has the full form size, so its top and left corners lie
        ' off the form and only the bottom-right rounded corner shows.
        Dim rect As New RectangleF(-18, -77, Me.Width, Me.Height)
        Dim fillBrush As Brush = Brushes.Black

        ' Using disposes each Region as soon as it has been filled.
        Using rgn As Region = GetRoundedRect(rect, 12)
            e.Graphics.FillRegion(fillBrush, rgn)
        End Using

        ' The white shape shares the black one's origin but is one pixel narrower and shorter,
        ' which leaves a 1-pixel black edge along the right and bottom curve.
        rect = New RectangleF(-18, -77, Me.Width - 1, Me.Height - 1)
        fillBrush = Brushes.White

        Using rgn As Region = GetRoundedRect(rect, 12)
            e.Graphics.FillRegion(fillBrush, rgn)
        End Using

        ' Me.Width - (Me.Width - 12) is just 12. The band is as wide as the form but starts at
        ' x=12, so it runs past the right edge and only its left corners show rounded. It starts
        ' 66 pixels above the bottom and is Height/4 tall, so on a 400-tall form it covers y
        ' 334..434.
        rect = New RectangleF(Me.Width - (Me.Width - 12), Me.Height - 66, Me.Width, Me.Height / 4)
        fillBrush = Brushes.Black

        Using rgn As Region = GetRoundedRect(rect, 7)
            e.Graphics.FillRegion(fillBrush, rgn)
        End Using

        ' The blue band is offset one pixel right and down from the black one, which leaves a
        ' 1-pixel black line along the band's top and left.
        rect = New RectangleF(Me.Width - (Me.Width - 12) + 1, Me.Height - 66 + 1, Me.Width, Me.Height / 4)
        ' fillBrush still holds this brush when the final Dispose runs, so that call releases this
        ' SolidBrush and not a stock brush from Brushes.
        fillBrush = New SolidBrush(Color.FromArgb(51, 153, 255))

        Using rgn As Region = GetRoundedRect(rect, 7)
            e.Graphics.FillRegion(fillBrush, rgn)
        End Using


        'dispose the objects created
        fillPath.Dispose()
        gradientBrush.Dispose()
        fillBrush.Dispose()
    End Sub


#Region "Points"

    ''' <summary>
    ''' Outlines a rounded rectangle with four 90-degree arcs joined by four lines, using the
    ''' 1-pixel black pen. Each line stops m_diameter/2 short of the corner, where the arc in its
    ''' m_diameter-square box ends. Example (10,10,100,50,20): the arc boxes sit at (10,10),
    ''' (90,10), (90,40) and (10,40), and the top line runs from x 20 to x 100.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal objGraphics As System.Drawing.Graphics, ByVal m_intxAxis As Integer, ByVal m_intyAxis As Integer, ByVal m_intWidth As Integer, ByVal m_intHeight As Integer, ByVal m_diameter As Integer)
        Dim rectfBounds As RectangleF
        Dim rectfArc As RectangleF
        rectfBounds = New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        rectfArc = New RectangleF(rectfBounds.Location, New SizeF(m_diameter, m_diameter))

        'top-left arc
        objGraphics.DrawArc(Pens.Black, rectfArc, 180, 90)
        'top line
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis)

        'top-right arc
        rectfArc.X = rectfBounds.Right - m_diameter
        ' The arc box moves one corner at a time (X, then Y, then X back), so these reassignments
        ' only work in this order. Start angles 180, 270, 0 and 90, measured clockwise, trace the
        ' corners in turn.
        objGraphics.DrawArc(Pens.Black, rectfArc, 270, 90)
        'right line
        objGraphics.DrawLine(Pens.Black, m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2))

        'bottom-right arc
        rectfArc.Y = rectfBounds.Bottom - m_diameter
        objGraphics.DrawArc(Pens.Black, rectfArc, 0, 90)
        'bottom line
        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight)

        'bottom-left arc
        rectfArc.X = rectfBounds.Left
        objGraphics.DrawArc(Pens.Black, rectfArc, 90, 90)
        'left line
        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + CInt(m_diameter / 2), m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2))

    End Sub

    ''' <summary>
    ''' Returns a closed region with rounded corners of the given Radius. Example: a 200x30 box with
    ''' Radius 12 gets arcs in 24x24 boxes, since 12 &lt; 15. With Radius 15 or more it becomes a
    ''' capsule, and with 0 or less it stays a plain rectangle. The caller owns the region and must
    ''' dispose it, as the paint handler does with Using.
    ''' </summary>
    Private Function GetRoundedRect(ByVal BaseRect As RectangleF, ByVal Radius As Single) As Region
        ' if corner radius is less than or equal to zero, 
        ' return the original rectangle 
        If Radius <= 0.0F Then
            Return New Region(BaseRect)
        End If

        ' if the corner radius is greater than or equal to 
        ' half the width, or height (whichever is shorter) 
        ' then return a capsule instead of a lozenge 
        If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then
            Return GetCapsule(BaseRect)
        End If


        ' create the arc for the rectangle sides and declare 
        ' a graphics path object for the drawing 
        Dim diameter As Single = Radius * 2.0F
        Dim arcSize As New SizeF(diameter, diameter)
        Dim arc As New RectangleF(BaseRect.Location, arcSize)
        Dim shapePath As New GraphicsPath()


        ' top left arc   
        shapePath.AddArc(arc, 180, 90)

        ' top right arc  
        arc.X = BaseRect.Right - diameter
        ' AddArc joins each new arc to the end of the previous one with a straight line, which
        ' draws the top, right and bottom sides.
        shapePath.AddArc(arc, 270, 90)

        ' bottom right arc 
        arc.Y = BaseRect.Bottom - diameter
        shapePath.AddArc(arc, 0, 90)

        ' bottom left arc
        arc.X = BaseRect.Left
        shapePath.AddArc(arc, 90, 90)

        ' CloseFigure adds the left side by joining the last arc's end back to the first arc's
        ' start.
        shapePath.CloseFigure()
        Dim rgn As New Region(shapePath)
        shapePath.Dispose()
        Return rgn

    End Function


    ''' <summary>
    ''' Builds a region of two half-circles joined along the longer side, or a circle for a square.
    ''' Example 100x30: the diameter is 30. The left box at x sweeps 180 degrees from 90, giving the
    ''' left half, and the right box at x+70 sweeps from 270, giving the right half.
    ''' </summary>
    Private Function GetCapsule(ByVal BaseRect As RectangleF) As Region
        Dim diameter As Single
        Dim arc As RectangleF
        Dim shapePath As New GraphicsPath()
        Try
            If (BaseRect.Width > BaseRect.Height) Then

                ' horizontal capsule 
                diameter = BaseRect.Height
                Dim arcSize As New SizeF(diameter, diameter)
                arc = New RectangleF(BaseRect.Location, arcSize)
                shapePath.AddArc(arc, 90, 180)
                arc.X = BaseRect.Right - diameter
                shapePath.AddArc(arc, 270, 180)

            ElseIf (BaseRect.Width < BaseRect.Height) Then
                ' vertical capsule 
                diameter = BaseRect.Width
                Dim arcSize As New SizeF(diameter, diameter)
                arc = New RectangleF(BaseRect.Location, arcSize)
                shapePath.AddArc(arc, 180, 180)
                arc.Y = BaseRect.Bottom - diameter
                shapePath.AddArc(arc, 0, 180)

            Else

                ' circle 
                shapePath.AddEllipse(BaseRect)

            End If

        Catch ex As Exception
            ' If adding the arcs throws, a plain ellipse in the same box is used instead.
            shapePath.AddEllipse(BaseRect)
        Finally

            ' Finally runs on both paths, so the figure is closed whether arcs or the fallback
            ' ellipse were added.
            shapePath.CloseFigure()
        End Try
        Dim rgn As New Region(shapePath)
        shapePath.Dispose()
        Return rgn
    End Function
#End Region

#Region "Generic User Data Parsing"


    ''' <summary>
    ''' Splits the joined Institution texts back into an array. With no match, extractData returns
    ''' "" and VB Split yields one empty string, so the caller gets a one-element array rather than
    ''' an empty one.
    ''' </summary>
    Public Function breakdownInstList(oXMLData As XmlDocument) As String()
        Dim myInstListStr As String = extractData(oXMLData, "Institution")
        Dim splitStr As String = "|^|"
        Dim myInstList() As String = Split(myInstListStr, splitStr)
        Return myInstList
    End Function

    'returns "" for a branch of the tree with no appropriate leaves
    'whittles down nodelists as it goes to avoid wasted effort
    Private Function extractData(oNode As XmlNode, nodeName As String, Optional isCourse As Boolean = False, Optional attName As String = "") As String

        ' Names compare case-insensitively. A matching node returns its whole InnerText, and its
        ' children are not searched, so matches nested inside it are not reported separately.
        If UCase(oNode.Name) = UCase(nodeName) Then
            If isCourse Then
                Dim attString As String = ""
                Dim isInstructor As Boolean = False
                For Each oAtt As XmlAttribute In oNode.Attributes
                    If UCase(oAtt.Name) = UCase(attName) Then
                        attString = oAtt.Value
                    End If
                    ' If several ROLE attributes occur, the last one decides. Without any,
                    ' isInstructor stays False and the course is not recorded.
                    If UCase(oAtt.Name) = "ROLE" Then
                        If UCase(oAtt.Value) = "INSTRUCTOR" Then
                            isInstructor = True
                        Else
                            isInstructor = False
                        End If
                    End If
                Next

                If isInstructor Then

                    ' Only instructor courses go into the shared course_list. attString stays ""
                    ' when the named attribute is absent. The text is returned whatever the role.
                    course_list.Add(New Course(oNode.InnerText, attString))
                End If


            End If

            Return oNode.InnerText

        End If


        If (oNode.HasChildNodes) Then
            Dim tmpStr As String = ""

            For Each nd As XmlNode In oNode.ChildNodes

                Dim tStr As String = extractData(nd, nodeName, isCourse, attName)
                If tStr <> "" Then
                    ' Empty results are skipped, so there is no leading or doubled separator.
                    ' Example:
                    ' <r><Institution>A</Institution><x><Institution>B</Institution></x></r> gives
                    ' "A|^|B".
                    If tmpStr = "" Then tmpStr = tStr Else tmpStr = tmpStr + "|^|" + tStr
                End If
            Next
            Return tmpStr
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Clears course_list, then scans from the root element for Course elements keyed by batch_uid.
    ''' The joined text that extractData returns is discarded; only the course_list side effect is
    ''' used.
    ''' </summary>
    Public Sub breakdownCourseList(oXMLData As XmlDocument)
        course_list = New ArrayList
        extractData(oXMLData.DocumentElement, "Course", True, "batch_uid")


    End Sub

    Public Sub parseUsers(oXMLData As XmlDocument)

        'setup data
        StudCnt = 0
        ' This leaves pStuds with one empty slot. After parsing, its length matches StudCnt only
        ' if a user was found, so readers must loop to StudCnt - 1.
        ReDim pStuds(StudCnt)
        extractUserData(oXMLData.DocumentElement)

    End Sub

    Public Sub extractUserData(oNode As XmlNode)

        ' This element name is matched with exact case, unlike the child names below. A matched
        ' user's children are not searched for further users.
        If oNode.Name = "BB_User" Then

            Dim tmpStu As New Student
            For Each nd As XmlNode In oNode.ChildNodes

                Select Case UCase(nd.Name)
                    Case "FIRST_NAME"
                        tmpStu.fName = nd.InnerText
                    Case "LAST_NAME"
                        tmpStu.lName = nd.InnerText

                    Case "DEVICE_ID"
                        ' "N/A" leaves KPID unset; other values are stored upper-cased.
                        If nd.InnerText <> "N/A" Then tmpStu.KPID = UCase(nd.InnerText)
                    Case "BB_USER_ID"
                        tmpStu.BBUID = nd.InnerText
                    Case "BB_COURSE"
                        Dim tmpBatchId As String = ""
                        ' A course with no role attribute counts as "student". Roles are always
                        ' stored in lower case.
                        Dim tmpRole As String = "student"
                        For Each att As XmlAttribute In nd.Attributes
                            Select Case UCase(att.Name)
                                Case "ROLE"
                                    tmpRole = LCase(att.Value)
                                Case "BATCH_UID"
                                    tmpBatchId = (att.Value)
                            End Select
                        Next
                        ' One Course is added per BB_COURSE child, so a user can hold many courses
                        ' or none.
                        tmpStu.courses.Add(New Course(nd.InnerText, tmpBatchId, tmpRole))

                End Select
            Next

            ' Each user grows the array by one slot and keeps earlier entries. StudCnt is raised
            ' afterwards, so it stays equal to the number of users stored.
            ReDim Preserve pStuds(StudCnt)
            pStuds(StudCnt) = tmpStu
            StudCnt = StudCnt + 1


        ElseIf oNode.HasChildNodes Then

            For Each nd As XmlNode In oNode.ChildNodes
                extractUserData(nd)
            Next


        End If


    End Sub

    ''' <summary>
    ''' Scans every parsed student and compares batch UIDs case-insensitively. Exit For adds a
    ''' student at most once, even if they list the same course twice. Results keep pStuds order.
    ''' </summary>
    Function getStudentsForCourse(crsBatchUID As String) As Student()
        Dim idx As Integer = 0
        ' With no matching student, the returned array is empty.
        Dim tmpStus() As Student = {}
        For i As Integer = 0 To StudCnt - 1

            For j As Integer = 0 To pStuds(i).courses.Count - 1
                Dim tmpCrs As Course = pStuds(i).courses(j)
                If UCase(tmpCrs.crsBatchUID) = UCase(crsBatchUID) Then
                    ReDim Preserve tmpStus(idx)
                    tmpStus(idx) = pStuds(i)
                    idx = idx + 1
                    Exit For
                End If
            Next
        Next

        Return tmpStus


    End Function

    ''' <summary>
    ''' Hashes the UTF-16LE bytes of NewValue (Encoding.Unicode) with MD5. The 16-byte digest
    ''' becomes 32 upper-case hex characters, two per byte, so byte 10 gives "0A" and 255 gives
    ''' "FF".
    ''' </summary>
    Function GenPass(ByVal NewValue As String) As String

        Dim HashBytes() As Byte
        Dim objMD5 As New MD5CryptoServiceProvider
        HashBytes = objMD5.ComputeHash(System.Text.Encoding.Unicode.GetBytes(NewValue))
        Dim strMD5 As New StringBuilder(32)
        Dim intCounter As Integer

        For intCounter = 0 To HashBytes.Length - 1
            ' Both the width 2 and X2 pad each byte to exactly two digits.
            strMD5.AppendFormat("{0,2:X2}", HashBytes(intCounter))
        Next

        Return strMD5.ToString()

    End Function
#End Region

    ''' <summary>
    ''' Looks up every visible caption by key through Language.DISPLAYTEXT. Some keys serve several
    ''' controls; the name key, for instance, labels three headers.
    ''' </summary>
    Private Sub SetFormText()
        btnCancel.Text = Language.DISPLAYTEXT("Cancel")
        btnBack.Text = Language.DISPLAYTEXT("Back")
        btnNext.Text = Language.DISPLAYTEXT("Next")
        Label4.Text = Language.DISPLAYTEXT("WebCTExp-WebCTLogin")
        Label9.Text = Language.DISPLAYTEXT("WebCTExp-Pwd")
        Label8.Text = Language.DISPLAYTEXT("WebCTExp-User")
        Label5.Text = Language.DISPLAYTEXT("WebCTExp-Server")
        lblInstSel.Text = Language.DISPLAYTEXT("WebCTExp-SelInstitution")
        Label2.Text = Language.DISPLAYTEXT("WebCTExp-WCTInstitution")
        lblCourse.Text = Language.DISPLAYTEXT("WebCTExp-SelCourse")
        Label3.Text = Language.DISPLAYTEXT("WebCTExp-WCTCourse")
        optBackup.Text = Language.DISPLAYTEXT("WebCTExp-MyBackup")
        optSessions.Text = Language.DISPLAYTEXT("WebCTExp-MySessions")
        Label6.Text = Language.DISPLAYTEXT("WebCTExp-WCTSession")
        ColumnHeader1.Text = Language.DISPLAYTEXT("WebCTExp-Name")
        ColumnHeader2.Text = Language.DISPLAYTEXT("WebCTExp-Date")
        ColumnHeader3.Text = Language.DISPLAYTEXT("WebCTExp-Name")
        ColumnHeader4.Text = Language.DISPLAYTEXT("WebCTExp-Date")
        ToolBarButton11.ToolTipText = Language.DISPLAYTEXT("WebCTExp-TTipImpSess")
        ToolBarButton12.ToolTipText = Language.DISPLAYTEXT("WebCTExp-DelSess")
        chkReports.Text = Language.DISPLAYTEXT("WebCTExp-EmailReports")
        chkAddGrade.Text = Language.DISPLAYTEXT("WebCTExp-AddGrades")
        WebCTID.Text = Language.DISPLAYTEXT("FieldWebCTID")
        Name1.Text = Language.DISPLAYTEXT("WebCTExp-Name")
        Score.Text = Language.DISPLAYTEXT("WebCTExp-Score")
        Label10.Text = Language.DISPLAYTEXT("WebCTExp-WCTPreview")
        lblMax.Text = Language.DISPLAYTEXT("WebCTExp-MaxVal")
        lblCol.Text = Language.DISPLAYTEXT("WebCTExp-ColHeader")
        GroupBox1.Text = Language.DISPLAYTEXT("WebCTExp-WhatToDo")
        rdExp.Text = Language.DISPLAYTEXT("WebCTExp-ExportToGradebook")
        rdImp.Text = Language.DISPLAYTEXT("WebCTExp-ImpPartList")
        lblHeader.Text = Language.DISPLAYTEXT("WebCTExp-WCTWiz")
        lblImpSec.Text = Language.DISPLAYTEXT("WebCTExp-SelCourseImp")
        lblCourseHead.Text = Language.DISPLAYTEXT("WebCTExp-WCTCourse")
        ' The "DraleZa - " prefix is fixed, and only the part after it is localized.
        Me.Text = "DraleZa - " & Language.DISPLAYTEXT("WebCTExp-WCTWiz")
        chkUseSSL.Text = Language.DISPLAYTEXT("WebCTExp-UseSSL")
        chkCmnMsg.Text = Language.DISPLAYTEXT("WebCTExp-IncludeCM")
        rdBottom.Text = Language.DISPLAYTEXT("WebCTExp-Bottom")
        rdTop.Text = Language.DISPLAYTEXT("WebCTExp-Top")
        gbExpOpts.Text = Language.DISPLAYTEXT("WebCTExp-ExpOpts")
        lblYourEmail.Text = Language.DISPLAYTEXT("WebCTExp-EmAdd")
        btnSelAll.Text = Language.DISPLAYTEXT("WebCTExp-SelAll")
        btnDSelAll.Text = Language.DISPLAYTEXT("WebCTExp-DSelAll")
    End Sub
    ''' <summary>
    ''' Saves the server address to loginfo.xml in a fixed subfolder of the roaming application-data
    ''' folder, creating the folder first. If the file loads, only the ip node is updated and other
    ''' content is kept. If anything in that step fails, the file is rewritten with just the root,
    ''' container and ip.
    ''' </summary>
    Public Sub WriteToXML()
        Try
            Dim fName As String
            Dim xmlStr As String

            fName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\"
            If Not Directory.Exists(fName) Then Directory.CreateDirectory(fName)

            fName &= "loginfo.xml"

            Dim XMLDoc As New System.Xml.XmlDocument
            ' With no resolver, no external resources are fetched while loading.
            XMLDoc.XmlResolver = Nothing
            Dim mySMTP As Xml.XmlNode
            Dim myServer As Xml.XmlNode
            Try
                'load current file
                XMLDoc.Load(fName)
                'keep the Blackboard node, whose course list and field 004 writes, and set its ip
                mySMTP = XMLDoc.DocumentElement.SelectSingleNode("Blackboard")
                ' Missing container or ip nodes are created, so a partial file is completed
                ' instead of replaced.
                If mySMTP Is Nothing Then mySMTP = XMLDoc.DocumentElement.AppendChild(XMLDoc.CreateElement("Blackboard"))
                myServer = mySMTP.SelectSingleNode("ip")
                If myServer Is Nothing Then myServer = mySMTP.AppendChild(XMLDoc.CreateElement("ip"))
                myServer.InnerText = server.Text
                XMLDoc.Save(fName)
            Catch ex As Exception
                xmlStr = ""
                xmlStr &= "<tplogin>"
                ' Escape turns characters such as < and & into entities, so the address cannot
                ' break the markup.
                xmlStr &= "<Blackboard><ip>" & System.Security.SecurityElement.Escape(server.Text) & "</ip>"
                xmlStr &= "</Blackboard>"
                xmlStr &= "</tplogin>"
                XMLDoc.LoadXml(xmlStr)
                ' With Nothing as the encoding, XmlTextWriter writes UTF-8.
                Dim mWriter As New XmlTextWriter(fName, Nothing)
                mWriter.Formatting = Formatting.None
                XMLDoc.Save(mWriter)
                mWriter.WriteEndDocument()
                mWriter.Close()
                mWriter = Nothing
            End Try

        Catch ex As Exception
            ' Failures in folder creation or the fallback write end here; they are reported by
            ' message only and not rethrown.
            MsgBox(Language.DISPLAYTEXT("WebCTExp-MsgErrSaving"), MsgBoxStyle.Exclamation, "DraleZa")
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A non-empty ShibbolethUser returns True without showing the dialog or using the arguments.
    ''' Otherwise frmValidUser opens modally with a reference back to this form. Its IsValid is read
    ''' after it closes, and it is disposed on both branches.
    ''' </summary>
    Private Function ValidateUser(ByVal sURL As String, ByVal sUser As String, ByVal spassword As String) As Boolean
        If ShibbolethUser.Length > 0 Then
            Return True
        Else
            Dim fValid As New frmValidUser(sUser, spassword, sURL)
            fValid.oWiz = Me
            fValid.ShowDialog()
            If fValid.IsValid Then
                fValid.Dispose()
                fValid = Nothing
                Return True
            Else
                fValid.Dispose()
                fValid = Nothing
                Return False
            End If
        End If
    End Function

End Class
