#Region " Imports "

Imports ZaltaRo2.LicenseManager

#End Region

Partial Friend Class frmSetup
	Inherits System.Windows.Forms.Form




#Region " Code "

#Region " Hardware Functions "

   Public Sub IdentifyHardware()
      m_bOnHold = True
      m_bInitialized = False
      UseView.Tag = "1"
      ' Next and Back stay disabled until the end of the search, because DoEvents keeps handling
      ' clicks during every wait.
      btnNext.Enabled = False
      btnBack.Enabled = False
      Refresh()

      m_bSkip = False

      '**************ClearLocations
      TPRDWOther.ClearLocations()

      Dim bFound As Boolean
      Dim i, j, m, n As Integer
      j = 0
      '*******ADD HighAnswerNum
      TPRDWOther.m_iHighAnswerNum = 10

      ' There is always at least one comma here, so the array has at least two elements. CID "A"
      ' with ExtraCIDs "B,C" gives A, B, C. An empty ExtraCIDs leaves a trailing empty element.
      m_sExtraIDs = Split(TPRDWOther.m_oSettings.CID & "," & TPRDWOther.m_oSettings.ExtraCIDs, ",")

      TPRDWOther.m_bSearching = True
      btnMoveOn.Visible = True
      ' BrandView item order is fixed: 0 vPad, 1 ResponseCard, 2 PRS, 3 H-ITT, 4 CPS, and 5 to 7
      ' Reply Standard, EZ and DL.
      If BrandView.Items(1).Checked Then 'search for fixed ResponseCard hardware

         lblHardware.Text = "ResponseCard " & _
               Language.DISPLAYTEXT("Setup-Prog") & " " & _
               Language.DISPLAYTEXT("Setup-or") & " " & _
               Language.DISPLAYTEXT("FixedID")
         lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-WaitSearchRC")
         lblCOM.Text = "USB"
         imgKeypad.Image = imgList32.Images(6)

         TPRDWOther.m_bMoveOn = False
         TPRDWOther.m_bFoundHardware = False

         'Turn on our search animation - we keep it running until the user finds their hardware
         SearchAnimation(True)

         lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
         Application.DoEvents()

         ' Existing polling is ended before Enumerate is called again, because a repeat search
         ' would otherwise enumerate while earlier receivers are still being polled.
         If RIAPI.Count > 0 Then
            RIAPI.EndPolling()
         End If

         'look for usb driver
         Dim nFound As Integer = RIAPI.Enumerate()
         'Turn search animation off
         SearchAnimation(False)

         'Did we find it:
         If nFound > 0 Then

            imgSearch.Image = imgListSearch.Images(9)
            lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
            Application.DoEvents()

            'Mark the hardware to the m_tLocInfo structure
            For i = 0 To nFound - 1

               'add the new location to the available locations
               ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
               ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
               ' The USB key has the form "USB[<serial>]", so serial 123 gives "USB[123]". The
               ' same string goes into m_sLocIndex, HashList.Location and Location, and these
               ' three must match.
               TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = "USB[" & RIAPI.SerialNumber(i) & "]"
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = "USB[" & RIAPI.SerialNumber(i) & "]"
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Description = RIAPI.Description(i)
               ' Channel is only assigned when the reported value is numeric; otherwise it keeps
               ' its previous value. For example, "12" becomes 12.
               If IsNumeric(RIAPI.Channel(i)) Then
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Channel = CInt(Val(RIAPI.Channel(i)))
               End If
               ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)
               'mark it as in use
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "ResponseCard " & Language.DISPLAYTEXT("FixedID")

               Application.DoEvents()

               'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = "USB[" & RIAPI.SerialNumber(i) & "]"
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "rcard"
               'Increment our counter to reflect the addition of this device
               TPRDWOther.m_iLocationCnt += 1

            Next
            ' USB receivers are recorded as in use straight from enumeration, with no key press.
            ' The bFound value set here is reset before it is ever read.
            bFound = True
            ' This Sleep blocks the UI thread for 2 seconds with the found status shown.
            System.Threading.Thread.Sleep(2000)
         End If
      End If
      For n = 0 To PortView.Items.Count - 1

         'Sure wish VB had more easily extensible for loops - would be cleaner this way
         bFound = False
         If PortView.Items(n).Checked Then

            lblCOM.Text = PortView.Items(n).Tag

            ' ResponseCard is tried first on each port and is not gated by bFound. Every later
            ' brand only runs if nothing was confirmed on this port yet.
            If BrandView.Items(1).Checked Then 'search for fixed ResponseCard hardware
               ' The port is closed first so the new brand's settings from SetCOMSettings are
               ' applied before it is reopened.
               If SCOM(0).PortOpen Then SCOM(0).PortOpen = False

               ' Every brand attempt on a port writes into the slot at index m_iLocationCnt, but
               ' the counter only advances once a device is confirmed. An unconfirmed slot is
               ' therefore reused and overwritten by the next brand or port. After the search both
               ' arrays can be one element longer than m_iLocationCnt. m_sLocIndex and m_tLocInfo
               ' are always grown together, so the same index refers to the same device in both.
               ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
               ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
               TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = PortView.Items(n).Tag
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = PortView.Items(n).Tag
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""
               ' ReDim without Preserve gives the reused slot a fresh one-element buffer, so bytes
               ' left from a previous unconfirmed attempt do not carry over.
               ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)

               lblHardware.Text = "ResponseCard " & _
                  Language.DISPLAYTEXT("Setup-Prog") & " " & _
                  Language.DISPLAYTEXT("Setup-or") & " " & _
                  Language.DISPLAYTEXT("FixedID")
               lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnRC")
               imgKeypad.Image = imgList32.Images(6)

               SetCOMSettings(0, "ResponseCard", PortView.Items(n).Tag)

               SCOM(0).PortOpen = True

               TPRDWOther.m_bMoveOn = False
               TPRDWOther.m_bFoundHardware = False

               'Turn on our search animation - we keep it running until the user finds their hardware
               SearchAnimation(True)

               lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
               ' This loop ends only when m_bMoveOn becomes True. Outside the Reply probe this
               ' method never sets it, so it must be set by a handler run from DoEvents. Otherwise
               ' the loop spins forever on the UI thread.
               Do
                  Application.DoEvents()
               Loop While Not TPRDWOther.m_bMoveOn
               SCOM(0).PortOpen = False

               'Turn search animation off
               SearchAnimation(False)

               'Did we find it:
               If TPRDWOther.m_bFoundHardware Then

                  imgSearch.Image = imgListSearch.Images(9)
                  lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
                  Application.DoEvents()

                  'Mark the hardware to the m_tLocInfo structure

                  'mark it as in use
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True

                  ' m_bIsFixed is not assigned in this branch, so the type label reflects whatever
                  ' value it holds when the wait ends.
                  If m_bIsFixed = True Then
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "ResponseCard " & Language.DISPLAYTEXT("FixedID")
                  Else
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "ResponseCard " & Language.DISPLAYTEXT("ProgID")
                  End If

                  'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = PortView.Items(n).Tag

                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "rcard"
                  'Increment our counter to reflect the addition of this device
                  TPRDWOther.m_iLocationCnt += 1

                  bFound = True
                  System.Threading.Thread.Sleep(2000)
               End If
            End If
            If BrandView.Items(2).Checked And Not bFound Then 'search for a PRS keypad

               If SCOM(0).PortOpen Then SCOM(0).PortOpen = False

               'add the new location to the available locations
               ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
               ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
               TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = PortView.Items(n).Tag
               ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = PortView.Items(n).Tag
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""

               ' The PRS ID is written to the slot and to the group location before the key press,
               ' whether or not the keypad is then confirmed.
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).ID = TPRDWOther.m_oSettings.CID
               TPRDWOther.m_tGroupLocInfo.ID = TPRDWOther.m_oSettings.CID

               lblHardware.Text = "PRS " & _
                                  Language.DISPLAYTEXT("Setup-Prog") & " " & _
                                  Language.DISPLAYTEXT("Setup-or") & " " & _
                                  Language.DISPLAYTEXT("FixedID")
               lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnPRS")
               imgKeypad.Image = imgList32.Images(5)

               SetCOMSettings(0, "PRS", PortView.Items(n).Tag)

               SCOM(0).PortOpen = True

               TPRDWOther.m_bMoveOn = False
               TPRDWOther.m_bFoundHardware = False

               'Turn on our search animation - we keep it running until the user finds their hardware
               SearchAnimation(True)

               lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
               Do
                  Application.DoEvents()
               Loop While Not TPRDWOther.m_bMoveOn
               SCOM(0).PortOpen = False

               'Turn search animation off
               SearchAnimation(False)

               'Did we find it:
               If TPRDWOther.m_bFoundHardware Then

                  imgSearch.Image = imgListSearch.Images(9)
                  lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
                  Application.DoEvents()

                  'Mark the hardware to the m_tLocInfo structure

                  'mark it as in use
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True

                  If m_bIsFixed = True Then
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "PRS " & Language.DISPLAYTEXT("FixedID")
                  Else
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "PRS " & Language.DISPLAYTEXT("ProgID")
                  End If

                  'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = PortView.Items(n).Tag

                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "prs"
                  'Increment our counter to reflect the addition of this device
                  TPRDWOther.m_iLocationCnt += 1

                  bFound = True
                  System.Threading.Thread.Sleep(2000)
               End If
            End If
            If BrandView.Items(3).Checked And Not bFound Then 'search for an H-ITT keypad

               If SCOM(0).PortOpen Then SCOM(0).PortOpen = False

               'add the new location to the available locations
               ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
               ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
               TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = PortView.Items(n).Tag
               ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = PortView.Items(n).Tag
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""

               lblHardware.Text = "H-ITT High Speed " & Language.DISPLAYTEXT("FixedID")
               lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnHITT")
               imgKeypad.Image = imgList32.Images(7)

               SetCOMSettings(0, "H-ITT High Speed " & Language.DISPLAYTEXT("FixedID"), PortView.Items(n).Tag)

               SCOM(0).PortOpen = True

               TPRDWOther.m_bMoveOn = False
               TPRDWOther.m_bFoundHardware = False

               'Turn on our search animation - we keep it running until the user finds their hardware
               SearchAnimation(True)

               lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
               Do
                  Application.DoEvents()
               Loop While Not TPRDWOther.m_bMoveOn
               SCOM(0).PortOpen = False

               'Turn search animation off
               SearchAnimation(False)

               'Did we find it:
               If TPRDWOther.m_bFoundHardware Then

                  imgSearch.Image = imgListSearch.Images(9)
                  lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
                  Application.DoEvents()

                  'Mark the hardware to the m_tLocInfo structure

                  'mark it as in use
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True

                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "H-ITT High Speed " & Language.DISPLAYTEXT("FixedID")

                  'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = PortView.Items(n).Tag

                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "hitt"
                  'Increment our counter to reflect the addition of this device
                  TPRDWOther.m_iLocationCnt += 1

                  bFound = True
                  System.Threading.Thread.Sleep(2000)
               End If
            End If
            If BrandView.Items(4).Checked And Not bFound Then 'search for a CPS keypad

               If SCOM(0).PortOpen Then SCOM(0).PortOpen = False

               'add the new location to the available locations
               ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
               ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
               TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = PortView.Items(n).Tag
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = PortView.Items(n).Tag
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
               TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""
               ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)

               lblHardware.Text = "CPS Standard " & _
                  Language.DISPLAYTEXT("Setup-or") & " " & _
                     Language.DISPLAYTEXT("FixedID")
               lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnCPS")
               imgKeypad.Image = imgList32.Images(2)

               SetCOMSettings(0, "CPS", PortView.Items(n).Tag)

               SCOM(0).PortOpen = True

               TPRDWOther.m_bMoveOn = False
               TPRDWOther.m_bFoundHardware = False

               'Turn on our search animation - we keep it running until the user finds their hardware
               SearchAnimation(True)
               lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
               Do
                  Application.DoEvents()
               Loop While Not TPRDWOther.m_bMoveOn
               SCOM(0).PortOpen = False

               'Turn search animation off
               SearchAnimation(False)

               'Did we find it:
               If TPRDWOther.m_bFoundHardware Then

                  imgSearch.Image = imgListSearch.Images(9)
                  lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
                  Application.DoEvents()

                  'Mark the hardware to the m_tLocInfo structure

                  'mark it as in use
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True
                  If m_bIsFixed = True Then
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "CPS " & Language.DISPLAYTEXT("FixedID")
                  Else
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "CPS Standard"
                  End If

                  'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = PortView.Items(n).Tag

                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "cps"
                  'Increment our counter to reflect the addition of this device
                  TPRDWOther.m_iLocationCnt += 1

                  bFound = True
                  System.Threading.Thread.Sleep(2000)
               End If
            End If
            ' Items 5, 6 and 7 are Reply Standard, EZ and DL. All three are opened with the "Reply
            ' Standard" port settings and differ only in the reply text they match. Because bFound
            ' is checked, the first model confirmed skips the rest.
            For m = 5 To 7
               If BrandView.Items(m).Checked And Not bFound Then 'search for a reply device of some type

                  If SCOM(0).PortOpen Then SCOM(0).PortOpen = False

                  'add the new location to the available locations
                  ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
                  ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
                  TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = PortView.Items(n).Tag
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = PortView.Items(n).Tag
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
                  TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""
                  ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)

                  If m = 5 Then
                     lblHardware.Text = "Reply Standard " & _
                                        Language.DISPLAYTEXT("Setup-or") & " " & _
                                        "UK/EU"
                     lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-SearchingStandard")
                     imgKeypad.Image = imgList32.Images(1)
                  ElseIf m = 6 Then
                     lblHardware.Text = "Reply EZ"
                     lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-SearchingEZ")
                     imgKeypad.Image = imgList32.Images(4)
                  Else
                     lblHardware.Text = "Reply DL"
                     lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-SearchingDL")
                     imgKeypad.Image = imgList32.Images(3)
                  End If
                  ' This forces a repaint before the blocking serial calls and Sleeps below, which
                  ' run on the UI thread and would otherwise leave the old labels showing.
                  Refresh()

                  SetCOMSettings(0, "Reply Standard", PortView.Items(n).Tag)

                  SCOM(0).PortOpen = True
                  ' The Reply probe writes "R" and reads the port once, which discards anything
                  ' already pending because stmp is overwritten below. It then holds a break for
                  ' 500 ms, reads again, sends "WV" and waits 500 ms. The final reply is the
                  ' post-break read plus whatever arrived after "WV".
                  SCOM(0).Output = "R"
                  Dim stmp As String
                  stmp = SCOM(0).Input
                  SCOM(0).Break = True
                  System.Threading.Thread.Sleep(500)
                  SCOM(0).Break = False
                  stmp = SCOM(0).Input
                  SCOM(0).Output = "WV"
                  System.Threading.Thread.Sleep(500)
                  stmp = stmp & SCOM(0).Input

                  TPRDWOther.m_bMoveOn = False
                  TPRDWOther.m_bFoundHardware = False

                  ' The order of tests matters here. A reply containing "Reply" counts as Standard
                  ' (not fixed) even if it also contains "EU". When a test matches, m_bMoveOn is
                  ' already True, so the wait below exits at once without a key press. Otherwise
                  ' the user is prompted to press a button.
                  If m = 5 Then
                     If InStr(stmp, "Reply") <> 0 Then
                        TPRDWOther.m_bMoveOn = True
                        TPRDWOther.m_bFoundHardware = True
                        m_bIsFixed = False
                     ElseIf InStr(stmp, "EU") <> 0 Or _
                         InStr(stmp, "YZZ") <> 0 Then
                        TPRDWOther.m_bMoveOn = True
                        TPRDWOther.m_bFoundHardware = True
                        m_bIsFixed = True
                     Else
                        System.Threading.Thread.Sleep(2000)
                        lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnReply")
                     End If
                  ElseIf m = 6 Then
                     If InStr(stmp, "EZ") <> 0 Or _
                     InStr(stmp, "P-") <> 0 Then
                        TPRDWOther.m_bMoveOn = True
                        TPRDWOther.m_bFoundHardware = True
                     Else
                        System.Threading.Thread.Sleep(2000)
                        lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnEZ")
                     End If
                  ElseIf InStr(stmp, "DL") <> 0 Then
                     TPRDWOther.m_bMoveOn = True
                     TPRDWOther.m_bFoundHardware = True
                  Else
                     System.Threading.Thread.Sleep(2000)
                     lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnOnDL")
                  End If

                  'Turn on our search animation - we keep it running until the user finds their hardware
                  SearchAnimation(True)

                  lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
                  Do
                     Application.DoEvents()
                  Loop While Not TPRDWOther.m_bMoveOn
                  SCOM(0).PortOpen = False

                  'Turn search animation off
                  SearchAnimation(False)

                  'Did we find it:
                  If TPRDWOther.m_bFoundHardware Then

                     imgSearch.Image = imgListSearch.Images(9)
                     lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
                     Application.DoEvents()

                     'Mark the hardware to the m_tLocInfo structure

                     'mark it as in use
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True
                     If m = 5 Then
                        If m_bIsFixed = True Then
                           TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "Reply UK/EU"
                        Else
                           TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "Reply Standard"
                        End If
                        TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "standard"
                     ElseIf m = 6 Then
                        TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "Reply EZ"
                        TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "ez"
                     Else
                        TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "Reply DL"
                        TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "dl"
                     End If

                     'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
                     TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = PortView.Items(n).Tag

                     'Increment our counter to reflect the addition of this device
                     TPRDWOther.m_iLocationCnt += 1

                     bFound = True
                     System.Threading.Thread.Sleep(2000)
                  End If
               End If
            Next
            j += 1
         End If
      Next n

      'PocketPC
      If BrandView.Items(0).Checked = True Then
         ReDim Preserve TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt)
         ReDim Preserve TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt)
         ' The index and hash key use "PORT" plus the port, while Location below stores the bare
         ' port. For example, port 5000 gives the key "PORT5000" and the Location "5000".
         TPRDWOther.m_sLocIndex(TPRDWOther.m_iLocationCnt) = "PORT" & TPRDWOther.m_oSettings.LocalvPadPort
         TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList = New TTHashList()
         TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.FromList = False
         TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.Location = "PORT" & TPRDWOther.m_oSettings.LocalvPadPort
         TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.StartKey = 1
         TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).HashList.EndKey = 5
         TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).SBuffer = ""
         ReDim TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).BBuffer(0)
         ' The vPad index is recorded before the wait, so it points at this slot whether or not
         ' the vPad is confirmed.
         TPRDWOther.m_ivPadLocationIndex = TPRDWOther.m_iLocationCnt

         lblHardware.Text = "Turning vPad"
         lblCOM.Text = Language.DISPLAYTEXT("Setup-Port") & " " & TPRDWOther.m_oSettings.LocalvPadPort

         ' Any running host and listener are stopped before the host name and IP are read and
         ' listening is restarted.
         vPadHost.Shutdown()
         StopListening()

         ' A failure reading the host name or IP is shown in a message box tagged [1] or [2]. The
         ' search then continues with that label unchanged.
         Try
            lblHost.Text = vPadHost.LocalHost
         Catch ex As Exception
            MessageBox.Show("[1] " & ex.ToString)
         End Try
         Try
            lblIP.Text = TPRDWOther.GetLocalIP(vPadHost.LocalHost)
         Catch ex As Exception
            MessageBox.Show("[2] " & ex.ToString)
         End Try
         lblPort.Text = TPRDWOther.m_oSettings.LocalvPadPort
         pnlvPad.Visible = True
         lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-PressBtnVPad")
         imgKeypad.Image = imgList32.Images(8)

         ' m_bPollingOpen is set before listening starts, and single poll mode is sent, so that a
         ' vPad press can be received during the wait.
         TPRDWOther.m_bPollingOpen = True
         StartListening()
         btnSkipVerification.Visible = True
         TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpSingle
         SendPollMode()


         TPRDWOther.m_bMoveOn = False
         TPRDWOther.m_bFoundHardware = False

         'Turn on our search animation - we keep it running until the user finds their hardware
         SearchAnimation(True)
         lblStatus.Text = Language.DISPLAYTEXT("Setup-Searching")
         Do
            Application.DoEvents()
         Loop While Not TPRDWOther.m_bMoveOn
         ' After the wait the mode is set to silent and polling is closed before the listener
         ' stops.
         btnSkipVerification.Visible = False
         TPRDWOther.m_eMode = TPRDWOther.vpPollMode.vpSilent
         TPRDWOther.m_bPollingOpen = False
         StopListening()
         pnlvPad.Visible = False

         'Turn search animation off
         SearchAnimation(False)

         'Did we find it:
         If TPRDWOther.m_bFoundHardware Then

            imgSearch.Image = imgListSearch.Images(9)
            lblStatus.Text = Language.DISPLAYTEXT("Setup-HardwareFnd")
            Application.DoEvents()

            'Mark the hardware to the m_tLocInfo structure

            'mark it as in use
            TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).InUse = True
            TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Type = "Turning vPad"
            'store the location to our object so with update we can indicate in the device dialog what port the key pad is associated with
            TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Location = TPRDWOther.m_oSettings.LocalvPadPort

            TPRDWOther.m_tLocInfo(TPRDWOther.m_iLocationCnt).Tag = "vpad"
            'Increment our counter to reflect the addition of this device
            TPRDWOther.m_iLocationCnt += 1
            bFound = True
            System.Threading.Thread.Sleep(2000)
         End If
      End If

      ClearObjects()

      lblStatus.Text = Language.DISPLAYTEXT("Setup-DoneSearching")
      lblPromptKeypad.Text = Language.DISPLAYTEXT("Setup-SearchComplete")
      imgKeypad.Image = imgList32.Images(0)
      imgSearch.Image = imgListSearch.Images(0)
      lblCOM.Text = ""
      lblHardware.Text = ""
      btnMoveOn.Visible = False

      'Clean up our object:
      TPRDWOther.m_bSearching = False

      'We just finished - enable the buttons:
      btnNext.Enabled = True
      btnBack.Enabled = True
      ' The hold is released only after every search has returned and the buttons are enabled
      ' again.
      m_bOnHold = False
      btnAgain.Visible = True

   End Sub

#End Region

#End Region

End Class
