' Lists one auto entry in ConfigView whose bracketed count totals the inclusive ranges stored in
' m_sLocations, and frees the form's components on disposal.
#Region " Imports "

#End Region

Partial Friend Class frmPList
    Inherits System.Windows.Forms.Form

    Private Sub FillDefaultAutoLocations()
        ConfigView.Items.Clear()
        Dim nNumToFill As Integer, iCntr As Integer
        Try
            If Not m_sLocations Is Nothing Then
                For iCntr = 0 To m_sLocations.GetUpperBound(0)
                    ' Each row adds the inclusive span from column 1 to column 2; for example, 3
                    ' to 7 adds 5.
                    nNumToFill = CInt(nNumToFill + (Val(m_sLocations(iCntr, 2)) - Val(m_sLocations(iCntr, 1)) + 1))
                Next
            End If
            ConfigView.Items.Add(CStr(Language.DISPLAYTEXT("plwiz-Auto")), 12).SubItems.Add("[" & CStr(nNumToFill) & "]")
        Catch ex As Exception
        End Try
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
