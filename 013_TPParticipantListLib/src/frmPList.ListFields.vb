Imports TPParticipantListLib.Language
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Partial Friend Class frmPList
	Inherits System.Windows.Forms.Form
	
	Private Sub FillListFields()

        ' Clearing first lets F5 refill the list without duplicating entries. If no option is
        ' checked, the list stays empty.
        lstFields.Items.Clear()

        'if we are selecting education customers then fill the full set of fields
		If btnEdu.Checked Then
            ' The education and corporate lists are fixed and still offer fields already added.
            lstFields.Items.Add(DISPLAYTEXT("Voting Weight"))
            lstFields.Items.Add(DISPLAYTEXT("Address 1"))
            lstFields.Items.Add(DISPLAYTEXT("Address 2"))
            lstFields.Items.Add(DISPLAYTEXT("City"))
            lstFields.Items.Add(DISPLAYTEXT("State/Province"))
            lstFields.Items.Add(DISPLAYTEXT("Zip/Postal Code"))
            lstFields.Items.Add(DISPLAYTEXT("Country"))
            lstFields.Items.Add(DISPLAYTEXT("Phone"))
            lstFields.Items.Add(DISPLAYTEXT("Mobile"))
            lstFields.Items.Add(DISPLAYTEXT("Fax"))
            lstFields.Items.Add(DISPLAYTEXT("Company"))
            lstFields.Items.Add(DISPLAYTEXT("Title"))
            lstFields.Items.Add(DISPLAYTEXT("Email"))
            lstFields.Items.Add(DISPLAYTEXT("Department"))
		End If
		
		' if we are doing a corporate vote fill the list with corporate fields
		If btnCorp.Checked Then
            lstFields.Items.Add(DISPLAYTEXT("Voting Weight"))
            lstFields.Items.Add(DISPLAYTEXT("Student ID"))
            lstFields.Items.Add(DISPLAYTEXT("Country"))
		End If
		' if we are doing a custom vote fill the list with any fields which have not yet been added
		If btnCustom.Checked Then
            For Each field As Object In ValidFields.Keys
                'see if the field has already been added if not add it to the list of possible fields
                If Not lstFieldsAdded.Items.Contains(ValidFields(field)) Then
                    lstFields.Items.Add(ValidFields(field))
                End If
            Next
		End If
		
	End Sub
	
	''' <summary>
	''' The form gets key presses while a child control has focus only if KeyPreview is set.
	''' </summary>
	Private Sub frmPList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If pnlStep2.Visible AndAlso e.KeyCode = Keys.F5 Then
            FillListFields()
            ChangeItems()
        End If
    End Sub

	' handles the visible changed event of the first step panel
	Private Sub pnlStep0_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlStep0.VisibleChanged
        ' Hiding the panel leaves the back button as it is.
        If pnlStep0.Visible Then
            btnBack.Enabled = False
        End If
	End Sub

	Private Enum TPLocType As Integer
		vPad = 0
		Comport = 1
		AutoDetect = 2
		USB = 3
	End Enum

	Private Enum TPRangeType As Integer
		StartNum = 0
		EndNum = 1
		Count = 2
	End Enum
End Class
