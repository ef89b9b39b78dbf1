Option Strict Off
Option Explicit On

''' <summary>
''' Process-wide state shared by the participant list wizard forms. Values persist between forms
''' until code assigns them again.
''' </summary>
Module PListData

	'Shared Fields for the Participant List Wizard objects
	'
	Public m_sPListName As String 'Name of participant list
	Public m_PListFields As String 'String representation of Fields
	Public m_PListGroups As String 'String representation of Groups
	Public m_blnGroups As Boolean
    Public m_oSettings As New Settings
	Public blnIsTemplate As Boolean
    '
    'Clipboard Data
    Public m_Clip As New ArrayList
    'Flag set if have copied
    Public m_bOnHold As Boolean
    'Local, arrayList type Excel copy in FormInfoDLg
    Public m_iRows As Integer
    Public m_sImportText As String
    ' Clipboard text
    Public m_sText As String
End Module
