' Loads a saved export scheme from the Export Schemes folder under m_sMyDocs and copies its
' settings into the export, grouping and scale structures and into the matching option buttons,
' check boxes and text boxes of the form. The scheme is first read as XML; any exception raised
' anywhere in that attempt sends control to the Catch block, which reopens the same file as
' pipe-separated text read one line per settings group. Either path collects validation failures
' in bBreak, and a failed scheme is reported and the current scheme name is reset to "none". The
' wait cursor is shown for the whole load and restored on every exit.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports System.IO
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' SchemeName is a file name relative to the Export Schemes folder; it is stored as the current
	''' scheme before loading, so a rejected file must overwrite it with "none" afterwards.
	''' </summary>
	Private Sub ApplyScheme(ByVal SchemeName As String)
		Dim i As Integer
		Dim strValue As String
		Dim sLine() As String
		Dim oRead As StreamReader
		Dim bBreak As Boolean
		Dim bDelimiter, bJoin As Boolean
		Dim bFirstLine As Boolean
		Dim iStep As Integer
		Dim XMLDoc As New System.Xml.XmlDocument
		'UPGRADE_WARNING: Couldn't resolve default property of object bFirstLine. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		bFirstLine = False
		m_sCurScheme = SchemeName
		
		'UPGRADE_WARNING: Couldn't resolve default property of object m_bChanged. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		m_bChanged = True
		' DoEvents lets the form repaint with the wait cursor before the file is parsed.
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		System.Windows.Forms.Application.DoEvents()
		' m_bInScheme stays True while controls are being set from the file, and is cleared on
		' both exit paths once loading ends.
		m_bInScheme = True
		iStep = 1
		
		Try
			' If the load fails, or any later step in this Try throws (a missing node, an empty
			' attribute given to CBool or CInt), the settings applied so far remain and the text
			' reader in the Catch block takes over.
			XMLDoc.Load(m_sMyDocs & "\Export Schemes\" & SchemeName)
			bFirstLine = True
			' Entries 1 to 19 are cleared so only participants named by the loaded scheme can end
			' up flagged.
			For i = 1 To 19
				'UPGRADE_WARNING: Couldn't resolve default property of object m_bPartChecked(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				m_bPartChecked(i) = False
			Next i
			Dim cnode As System.Xml.XmlElement
			Dim xnode As System.Xml.XmlElement
			Dim xnodeparts As System.Xml.XmlElement
			
			' The four group flags and most export options are attributes of the root exportscheme
			' element.
			xnode = XMLDoc.SelectSingleNode("exportscheme")
			
			m_tGoups.QnAInfo = CBool(xnode.GetAttribute("questions"))
			m_tGoups.ParInfo = CBool(xnode.GetAttribute("participants"))
			m_tGoups.ResInfo = CBool(xnode.GetAttribute("responses"))
			m_tGoups.Scores = CBool(xnode.GetAttribute("scores"))
			
			'// show answers
			
			strValue = xnode.GetAttribute("showanswers")
			' showanswers 0 shows all answers, 1 shows only correct ones, 2 hides answers; any
			' other value marks the scheme invalid but parsing continues.
			Select Case strValue
				Case 0
					m_tExport.ShowAnswers = True
					m_tExport.JustCorrect = False
					optAnsAll.Checked = True
				Case 1
					m_tExport.ShowAnswers = True
					m_tExport.JustCorrect = True
					optAnsCor.Checked = True
				Case 2
					m_tExport.ShowAnswers = False
					optAnsNone.Checked = True
				Case Else
					bBreak = True
			End Select
			m_tExport.HorizontalResults = CBool(xnode.GetAttribute("horizontal"))
			If m_tExport.HorizontalResults Then
				optHorizontal.Checked = True
			Else
				optVertical.Checked = True
			End If
			
			' Both attributes are tested at once by joining them, e.g. calctype "1" and totpoints
			' "250" give "1250", which is numeric; an empty totpoints gives "1", which passes here
			' but then fails the range test below.
			If Not IsNumeric(xnode.GetAttribute("calctype") & xnode.GetAttribute("totpoints")) Then
				bBreak = True
			Else
				Select Case Val(xnode.GetAttribute("calctype"))
					Case 1
						optCI.Checked = True
					Case 2
						optPVALS.Checked = True
					Case Else
						bBreak = True
				End Select
				m_tExport.CalculateType = CInt(xnode.GetAttribute("calctype"))
				' TotalPoints must lie strictly between 0 and 1,000,000; 0 or 1000000 marks the
				' scheme invalid.
				If Val(xnode.GetAttribute("totpoints")) > 0 And Val(xnode.GetAttribute("totpoints")) < 1000000 Then
					m_tScale.TotalPoints = CDbl(xnode.GetAttribute("totpoints"))
					txtTotpoints.Text = xnode.GetAttribute("totpoints")
				Else
					bBreak = True
				End If
			End If
			
			' Each child of participantinfo adds one entry, translated through m_oHeaderDefs when
			' its text is a known key and kept as written otherwise.
			ReDim m_bPartCheckedFields(0)
			Dim j As Integer
			j = 0
			
			xnodeparts = XMLDoc.DocumentElement.SelectSingleNode("participantinfo")
			
			For Each cnode In xnodeparts
				
				strValue = cnode.InnerText
				If m_oHeaderDefs.Contains(strValue) Then
					strValue = m_oHeaderDefs.Item(strValue)
				End If
				
				ReDim Preserve m_bPartCheckedFields(j)
				m_bPartCheckedFields(j) = strValue
				
				j = j + 1
			Next
			' m_bUseOrder is reset first so a scheme without export order entries does not keep an
			' order from an earlier scheme.
			ReDim m_sItemOrder(0)
			m_bUseOrder = False
			j = 0
			xnodeparts = XMLDoc.DocumentElement.SelectSingleNode("exportorder")
			For Each cnode In xnodeparts
				
				strValue = cnode.InnerText
				ReDim Preserve m_sItemOrder(j)
				m_sItemOrder(j).Name = strValue
				' In the XML format the column position comes from each child's index attribute,
				' not from its position in the list.
				m_sItemOrder(j).Index = CInt(cnode.GetAttribute("index"))
				j = j + 1
				' m_bUseOrder is set only when at least one child exists. An empty list leaves it
				' False.
				m_bUseOrder = True
			Next
			xnodeparts = XMLDoc.DocumentElement.SelectSingleNode("qualifier")
			m_tExport.Qualifier = xnodeparts.InnerText
			' A double quote selects optText0, a single quote optText1, and any other text,
			' including an empty one, selects optText2.
			Select Case m_tExport.Qualifier
				Case """"
					optText0.Checked = True
				Case "'"
					optText1.Checked = True
				Case Else
					optText2.Checked = True
			End Select
			xnodeparts = XMLDoc.DocumentElement.SelectSingleNode("delimiter-fixed")
			' The delimiterformat attribute chooses between the delimited and fixed-width option
			' groups; the element text picks one of five buttons, 0 to 4, in the chosen group.
			m_tExport.DelimiterFormat = CBool(xnodeparts.GetAttribute("delimiterformat"))
			
			If m_tExport.DelimiterFormat Then
				optDelFor.Checked = True
			Else
				optFixWid.Checked = True
			End If
			strValue = xnodeparts.InnerText
			' Choice 4 means the custom value from the delimiter attribute is shown in a text box;
			' for other choices the attribute is stored but not displayed.
			If strValue = "4" Then
				'UPGRADE_WARNING: Couldn't resolve default property of object bDelimiter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				bDelimiter = True
			End If
			
			If m_tExport.DelimiterFormat Then
				Select Case strValue
					Case "0"
						optDelimiter0.Checked = True
					Case "1"
						optDelimiter1.Checked = True
					Case "2"
						optDelimiter2.Checked = True
					Case "3"
						optDelimiter3.Checked = True
					Case "4"
						optDelimiter4.Checked = True
				End Select
			Else
				Select Case strValue
					Case "0"
						optFixed0.Checked = True
					Case "1"
						optFixed1.Checked = True
					Case "2"
						optFixed2.Checked = True
					Case "3"
						optFixed3.Checked = True
					Case "4"
						optFixed4.Checked = True
				End Select
			End If
			strValue = xnodeparts.GetAttribute("delimiter")
			m_tExport.Delimiter = strValue
			If bDelimiter Then
				If m_tExport.DelimiterFormat Then
					txtDelimiter.Text = m_tExport.Delimiter
				Else
					' In fixed-width mode the stored delimiter is shown by its length, so a
					' delimiter of five spaces puts "5" in txtFixed.
					txtFixed.Text = CStr(Len(m_tExport.Delimiter))
				End If
			End If
			
			xnodeparts = XMLDoc.DocumentElement.SelectSingleNode("join")
			strValue = xnodeparts.InnerText
			' As with the delimiter, only join choice 4 copies the custom joindelimiter into
			' txtJoin.
			If strValue = "4" Then
				'UPGRADE_WARNING: Couldn't resolve default property of object bJoin. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				bJoin = True
			End If
			
			Select Case strValue
				Case "0"
					optJoin0.Checked = True
				Case "1"
					optJoin1.Checked = True
				Case "2"
					optJoin2.Checked = True
				Case "3"
					optJoin3.Checked = True
				Case "4"
					optJoin4.Checked = True
			End Select
			
			strValue = xnodeparts.GetAttribute("joindelimiter")
			m_tExport.JoinDelimiter = strValue
			If bJoin Then
				txtJoin.Text = m_tExport.JoinDelimiter
			End If
			xnodeparts = XMLDoc.DocumentElement.SelectSingleNode("scoreformat")
			strValue = xnodeparts.InnerText
			
			' All three boxes are cleared first so the switch below only needs to set the ones
			' that apply.
			chkScoreFormat0.Checked = False
			chkScoreFormat1.Checked = False
			chkScoreFormat2.Checked = False
			
			' Score format encodes a combination of the three boxes: 1, 2 and 3 select one box
			' each, 4 selects all three, 5 selects boxes 0 and 1, 6 boxes 1 and 2, 7 boxes 0 and
			' 2.
			Select Case Val(strValue)
				Case 1
					chkScoreFormat0.Checked = True
				Case 2
					chkScoreFormat1.Checked = True
				Case 3
					chkScoreFormat2.Checked = True
				Case 4
					chkScoreFormat0.Checked = True
					chkScoreFormat1.Checked = True
					chkScoreFormat2.Checked = True
				Case 5
					chkScoreFormat0.Checked = True
					chkScoreFormat1.Checked = True
				Case 6
					chkScoreFormat1.Checked = True
					chkScoreFormat2.Checked = True
				Case 7
					chkScoreFormat0.Checked = True
					chkScoreFormat2.Checked = True
				Case Else
					bBreak = True
					
			End Select
			
			m_tExport.ScoreFormat = Val(strValue)
			Dim arrdiv(4) As String
			arrdiv(0) = xnodeparts.GetAttribute("alow")
			arrdiv(1) = xnodeparts.GetAttribute("blow")
			arrdiv(2) = xnodeparts.GetAttribute("clow")
			arrdiv(3) = xnodeparts.GetAttribute("dlow")
			arrdiv(4) = xnodeparts.GetAttribute("max")
			
			' The five scale bounds are checked together by concatenation, e.g. 90, 80, 70, 60 and
			' 100 give "90807060100"; the text boxes are filled in reverse, alow into txtScale4
			' down to dlow into txtScale1, with max in txtScale5.
			If Not IsNumeric(Join(arrdiv, "")) Then
				bBreak = True
			Else
				m_tScale.ALow = CInt(xnodeparts.GetAttribute("alow"))
				txtScale4.Text = xnodeparts.GetAttribute("alow")
				m_tScale.BLow = CInt(xnodeparts.GetAttribute("blow"))
				txtScale3.Text = xnodeparts.GetAttribute("blow")
				m_tScale.CLow = CInt(xnodeparts.GetAttribute("clow"))
				txtScale2.Text = xnodeparts.GetAttribute("clow")
				m_tScale.DLow = CInt(xnodeparts.GetAttribute("dlow"))
				txtScale1.Text = xnodeparts.GetAttribute("dlow")
				m_tScale.Max = CInt(xnodeparts.GetAttribute("max"))
				txtScale5.Text = xnodeparts.GetAttribute("max")
			End If
			
			System.Windows.Forms.Application.DoEvents()
			' In the XML path an invalid value does not stop parsing, so every section is applied
			' before the single message is shown.
			If bBreak Then
				
				MsgBox(DISPLAYTEXT("ApSchemesInval"), MsgBoxStyle.Information, DISPLAYTEXT("TP-Reps"))
				
				m_sCurScheme = "none"
				lblCurScheme.Text = DISPLAYTEXT("ApSchemesNone")
				lblCurScheme2.Text = DISPLAYTEXT("ApSchemesNone")
				
			Else
				' Only the XML path refreshes Partview, checking each item whose Tag indexes a
				' True entry in m_bPartChecked.
				If m_tExport.Participants Then
					
					Dim iCount As Integer
					For iCount = 0 To Partview.Items.Count - 1
						
						If m_bPartChecked(Partview.Items.Item(iCount).Tag) Then
							Partview.Items.Item(iCount).Checked = True
						Else
							Partview.Items.Item(iCount).Checked = False
						End If
					Next
					
				End If
			End If
			
		Catch ex As Exception
			
			oRead = File.OpenText(m_sMyDocs & "\Export Schemes\" & SchemeName)
			' Reading this format records the export version as "2003".
			m_ExportVersion = "2003"
			For i = 1 To 19
				'UPGRADE_WARNING: Couldn't resolve default property of object m_bPartChecked(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				m_bPartChecked(i) = False
			Next i
			
			Do
				' reads a line of text from the input file
				strValue = oRead.ReadLine
				
				' When the file runs out of lines, the loop ends here. Settings from the lines
				' already read stay applied.
				If strValue Is Nothing Then
					
					Me.Cursor = System.Windows.Forms.Cursors.Default
					Exit Do
				End If
				sLine = Split(strValue, "|")
				System.Windows.Forms.Application.DoEvents()
				Select Case iStep
						
					Case 1
						If UBound(sLine) = 5 Then
							If IsNumeric(sLine(0)) And IsNumeric(sLine(1)) And IsNumeric(sLine(2)) And IsNumeric(sLine(3)) And IsNumeric(sLine(4)) Then
								m_tGoups.QnAInfo = CBool(sLine(0))
								m_tGoups.ParInfo = CBool(sLine(1))
								m_tGoups.ResInfo = CBool(sLine(2))
								m_tGoups.Scores = CBool(sLine(3))
								
							Else
								bBreak = True
								Exit Do
							End If
							
							Select Case sLine(4)
								Case 0
									m_tExport.ShowAnswers = True
									m_tExport.JustCorrect = False
									optAnsAll.Checked = True
								Case 1
									m_tExport.ShowAnswers = True
									m_tExport.JustCorrect = True
									optAnsCor.Checked = True
								Case 2
									m_tExport.ShowAnswers = False
									optAnsNone.Checked = True
								Case Else
									bBreak = True
									Exit Do
							End Select
							m_tExport.HorizontalResults = CBool(sLine(5))
							If m_tExport.HorizontalResults Then
								optHorizontal.Checked = True
							Else
								optVertical.Checked = True
							End If
						Else
							bBreak = True
							Exit Do
						End If
					Case 2
						Dim j As Integer
						For j = 0 To UBound(sLine)
							If IsNumeric(sLine(j)) Then
								m_bPartChecked(sLine(j)) = True
							Else
								bBreak = True
								Exit Do
							End If
						Next j
						
					Case 3
						
						' Get export participant column order
						
						m_bUseOrder = False
						ReDim m_sItemOrder(UBound(sLine))
						Dim j As Integer
						For j = 0 To UBound(sLine)
							If IsNumeric(sLine(j)) Or sLine(j) = "Q" Or sLine(j) = "A" Or sLine(j) = "R" Or sLine(j) = "B" Or sLine(j) = "J" Or sLine(j) = "Sp" Or sLine(j) = "Sl" Or sLine(j) = "Sv" Then
								m_sItemOrder(j).Name = sLine(j)
								m_sItemOrder(j).Index = j
							Else
								bBreak = True
								Exit Do
							End If
						Next j
						m_bUseOrder = True
						
					Case 4
						If UBound(sLine) = 3 Then
							If IsNumeric(sLine(0)) Then
								m_tExport.DelimiterFormat = CBool(sLine(0))
								System.Windows.Forms.Application.DoEvents()
							Else
								bBreak = True
								Exit Do
							End If
							m_tExport.Qualifier = sLine(1)
							
							Select Case m_tExport.Qualifier
								Case """"
									optText0.Checked = True
								Case "'"
									optText1.Checked = True
								Case Else
									optText2.Checked = True
							End Select
							
							If m_tExport.DelimiterFormat Then
								optDelFor.Checked = True
							Else
								optFixWid.Checked = True
							End If
							System.Windows.Forms.Application.DoEvents()
							If IsNumeric(sLine(2)) Then
								If CDbl(sLine(2)) = 4 Then
									'UPGRADE_WARNING: Couldn't resolve default property of object bDelimiter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
									bDelimiter = True
								End If
								
								If m_tExport.DelimiterFormat Then
									Select Case sLine(2)
										Case 0
											optDelimiter0.Checked = True
										Case 1
											optDelimiter1.Checked = True
										Case 2
											optDelimiter2.Checked = True
										Case 3
											optDelimiter3.Checked = True
										Case 4
											optDelimiter4.Checked = True
									End Select
								Else
									Select Case sLine(2)
										Case 0
											optFixed0.Checked = True
										Case 1
											optFixed1.Checked = True
										Case 2
											optFixed2.Checked = True
										Case 3
											optFixed3.Checked = True
										Case 4
											optFixed4.Checked = True
									End Select
								End If
							Else
								bBreak = True
								Exit Do
							End If
							'UPGRADE_WARNING: Applying a default property on IsNumeric() has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
							If IsNumeric(sLine(3)) Then
								If CDbl(sLine(3)) = 4 Then
									'UPGRADE_WARNING: Couldn't resolve default property of object bJoin. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
									bJoin = True
								End If
								
								Select Case sLine(3)
									Case 0
										optJoin0.Checked = True
									Case 1
										optJoin1.Checked = True
									Case 2
										optJoin2.Checked = True
									Case 3
										optJoin3.Checked = True
									Case 4
										optJoin4.Checked = True
								End Select
							Else
								bBreak = True
								Exit Do
							End If
						Else
							bBreak = True
							Exit Do
						End If
					Case 5
						' Get delimiters for delimited work-book.
						m_tExport.Delimiter = strValue
						If bDelimiter Then
							If m_tExport.DelimiterFormat Then
								txtDelimiter.Text = m_tExport.Delimiter
							Else
								txtFixed.Text = CStr(Len(m_tExport.Delimiter))
							End If
						End If
					Case 6
						' Get join delimiter.
						m_tExport.JoinDelimiter = strValue
						If bJoin Then
							txtJoin.Text = m_tExport.JoinDelimiter
						End If
					Case 7
						
						' Get scoreformat.
						If IsNumeric(strValue) Then
							chkScoreFormat0.Checked = False
							chkScoreFormat1.Checked = False
							chkScoreFormat2.Checked = False
							
							Select Case Val(strValue)
								Case 1
									chkScoreFormat0.Checked = True
								Case 2
									chkScoreFormat1.Checked = True
								Case 3
									chkScoreFormat2.Checked = True
								Case 4
									chkScoreFormat0.Checked = True
									chkScoreFormat1.Checked = True
									chkScoreFormat2.Checked = True
								Case 5
									chkScoreFormat0.Checked = True
									chkScoreFormat1.Checked = True
								Case 6
									chkScoreFormat1.Checked = True
									chkScoreFormat2.Checked = True
								Case 7
									chkScoreFormat0.Checked = True
									chkScoreFormat2.Checked = True
								Case Else
									bBreak = True
									Exit Do
							End Select
							m_tExport.ScoreFormat = Val(strValue)
						Else
							bBreak = True
							Exit Do
						End If
					Case 8
						If UBound(sLine) = 4 Then
							
							Dim arrdiv(4) As String
							arrdiv(0) = sLine(0)
							arrdiv(1) = sLine(1)
							arrdiv(2) = sLine(2)
							arrdiv(3) = sLine(3)
							arrdiv(4) = sLine(4)
							
							If Not IsNumeric(Join(arrdiv, "")) Then
								
								bBreak = True
								Exit Do
							Else
								m_tScale.ALow = CInt(sLine(0))
								txtScale4.Text = sLine(0)
								
								m_tScale.BLow = CInt(sLine(1))
								txtScale3.Text = sLine(1)
								
								m_tScale.CLow = CInt(sLine(2))
								txtScale2.Text = sLine(2)
								
								m_tScale.DLow = CInt(sLine(3))
								txtScale1.Text = sLine(3)
								
								m_tScale.Max = CInt(sLine(4))
								txtScale5.Text = sLine(4)
							End If
						Else
							bBreak = True
							Exit Do
						End If
					Case 9
						
						If IsNumeric(sLine(0) & sLine(1)) Then
							Select Case Val(sLine(0))
								Case 1
									optCI.Checked = True
								Case 2
									optPVALS.Checked = True
								Case Else
									
									bBreak = True
									Exit Do
							End Select
							
							m_tExport.CalculateType = CInt(sLine(0))
							If Val(sLine(1)) > 0 And Val(sLine(1)) < 1000000 Then
								m_tScale.TotalPoints = CDbl(sLine(1))
								txtTotpoints.Text = sLine(1)
								
							Else
								bBreak = True
								Exit Do
							End If
							
						Else
							bBreak = True
							Exit Do
						End If
						
				End Select
				' Lines after the ninth advance iStep past every case and are read but ignored.
				iStep = iStep + 1
			Loop Until strValue Is Nothing
			' close read file
			oRead.Close()
			oRead = Nothing
			m_bInScheme = False
			' In the text path Exit Do stops at the first bad line, so groups on later lines keep
			' whatever values they had before this call.
			If bBreak Then
				MsgBox(DISPLAYTEXT("ApSchemesInval"), MsgBoxStyle.Information, DISPLAYTEXT("TP-Reps"))
				m_sCurScheme = "none"
				lblCurScheme.Text = DISPLAYTEXT("ApSchemesNone")
				lblCurScheme2.Text = DISPLAYTEXT("ApSchemesNone")
			End If
			Me.Cursor = System.Windows.Forms.Cursors.Default
			System.Windows.Forms.Application.DoEvents()
			Exit Sub
		End Try
		' Reached only after the XML path finishes without an exception; the Catch block restores
		' the cursor and exits on its own.
		m_bInScheme = False
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
End Class
