Imports Excel = Microsoft.Office.Interop.Excel
Imports Chilkat

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each character is one Excel column letter in order, so position n gives the letter for
    ''' column n, for columns 1 through 26 only. For example, Mid(ExcelColumns, 3, 1) is "C". Column
    ''' 27 and above need two letters and cannot be read from this string alone.
    ''' </summary>
    Public Const ExcelColumns As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Win32 OpenIcon restores a minimized window to its previous size and position. The empty body
    ''' is required by VB syntax, and the DllImport attribute supplies the implementation at run
    ''' time. ExactSpelling makes the runtime look up exactly this export name without trying A or W
    ''' suffixes. Because SetLastError is set, the Win32 error after a failed call can be read with
    ''' Marshal.GetLastWin32Error, but only before another API call overwrites it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", _
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, _
    ExactSpelling:=True, EntryPoint:="OpenIcon")> _
    Public Shared Function OpenIcon(ByVal hwnd As IntPtr) As Integer

    End Function

    ''' <summary>
    ''' SetForegroundWindow activates a window but does not restore it from minimized; OpenIcon does
    ''' that. Windows may refuse to change the foreground window for a process that is not currently
    ''' in front, and the call then returns zero.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", _
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, _
    ExactSpelling:=True, EntryPoint:="SetForegroundWindow")> _
    Public Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As Integer

    End Function

    Private components As System.ComponentModel.IContainer

#End Region

    Private m_bGoToReports As Boolean

    ' flag to indicate that we are processing a Delete
    ' of the current record (Delete press by user)
    Private m_bInDelete As Boolean
    Private m_bTipClosed As Boolean
    Private m_bUnloaded As Boolean
    Private m_bExportLaunched As Boolean
    Private m_bHasCurrentSession As Boolean
    Private m_bHasText As Boolean
    Private m_bCheckedCmdLine As Boolean

    Private m_tRepSessions As SortInfo
    Private m_iLastRSortIndex As Integer
    Private m_iLastColClicked As Integer
    Private m_iRSortDirection As Integer
    Private m_iTipTime As Integer
    Private m_iSortOrder As Integer
    ''' <summary>
    ''' Until assigned this is Nothing, not an empty string. VB's = operator treats Nothing and ""
    ''' as equal, but calling a member such as .Length on it throws NullReferenceException.
    ''' </summary>
    Private m_sCurData As String

    ' keep track of variables of MergeSessions pnl
    Private m_tMergeSessions As SortInfo
    ''' <summary>
    ''' The same Nothing-until-assigned rule as m_sCurData applies to this name.
    ''' </summary>
    Private m_sMSaveName As String
    Private m_iLastMSortIndex As Integer
    Private m_iMSortDirection As Integer

    ' keep track of groups done correctly then reset

    ''' <summary>
    ''' Inside this class the name Keys refers to this field rather than to the enum type. VB still
    ''' resolves Keys.Enter and similar to the enum members, but writing System.Windows.Forms.Keys
    ''' in full removes any doubt about which one is meant.
    ''' </summary>
    Private Keys As System.Windows.Forms.Keys
    Public TabHold As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The array is Nothing until it is ReDim'd. UBound or a For Each over it throws before that.
    ''' </summary>
    Public m_tPWeights() As PartWeights


    Private m_iSelectedSessionIndex As Integer ' index of selected session in export session
    ''' <summary>
    ''' In VB.NET one As clause applies to every name before it in the declaration, so
    ''' m_bStopExportStep is Boolean as well as m_bExportSaved.
    ''' </summary>
    Private m_bStopExportStep, m_bExportSaved As Boolean
    Private m_bSessionEdited As Boolean
    ''' <summary>
    ''' Nothing until a New List is assigned. Add or Count before that throws
    ''' NullReferenceException.
    ''' </summary>
    Private ChkChangedIndex As List(Of Integer)
    Friend WithEvents Button1 As System.Windows.Forms.Button


    ''' <summary>
    ''' Nothing until assigned, like the other String fields. Compare it with = or
    ''' String.IsNullOrEmpty rather than calling members on it.
    ''' </summary>
    Private m_ExportVersion As String
    Private m_QType As String ' used as switch variable when exporting data
    Private m_bIsTPSession As Boolean
End Class
