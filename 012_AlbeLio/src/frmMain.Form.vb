Option Strict Off
Option Explicit On

Imports System
Imports System.Threading
Imports Microsoft.Office.Interop
Imports AlbeLio.modMain
Imports AlbeLio.modDraleza
Imports AlbeLio.modNetwork
Imports AlbeLio.ThisAddIn
Imports AlbeLio.modSessionStructures

Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

End Class
