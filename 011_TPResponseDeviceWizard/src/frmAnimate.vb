''' <summary>
''' Shows one device's row in a borderless-style grid form and grows it over ten timer ticks, by
''' linear interpolation, from the caller's start position, width and font size toward a
''' full-screen-width strip at top 46, then closes itself. The constructor fills the grid's single
''' row and stores the start geometry. start() must be called after construction: it draws step 0
''' and enables tmrShrink. Each tick raises iCount and calls setFormStuff, which derives every bound
''' from iCount alone, so steps never accumulate error.
''' </summary>
Public Class frmAnimate
    Public startT As Integer
    Public startL As Integer
    Public startW As Integer
    Public startF As Double
    Public iCount As Integer = 0
    Public curT As Integer
    Public curL As Integer
    Public curW As Integer
    Public curF As Double
    Public SW As Integer = Screen.PrimaryScreen.Bounds.Width
    Public SH As Integer = Screen.PrimaryScreen.Bounds.Height
    Public t_bdone As Boolean


    Public Sub start()
        Try
            curT = 46 ' 22 + (6 * 2) + 10 + 2 - just some extra space
            curL = 0
            curW = SW
            curF = lst.Font.Size
            t_bdone = False
            setFormStuff()
            tmrShrink.Enabled = True
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub setFormStuff()
        Dim newFont As System.Drawing.Font
        Dim fsize As Double

        ' VB "/" divides as floating point and the result is rounded into the Integer; e.g. startW
        ' 400, SW 1920, iCount 5 gives 400 + 152*5 = 1160, and at iCount 10 the width equals SW.
        Dim w As Integer = startW + ((SW - startW) / 10 * iCount)
        Dim t As Integer = startT + ((46 - startT) / 10 * iCount)
        ' Left moves linearly to 0, e.g. startL 300 gives 150 at iCount 5 and 0 at iCount 10.
        Dim y As Integer = startL - ((startL / 10) * iCount)
        ' Height grows from 22 to 44 (22 + 2.2*10), independent of any start value.
        Dim h As Integer = 22 + (2.2 * iCount)
        ' The font size interpolates toward 21.75 points by the same tenths as the bounds.
        fsize = startF + ((21.75 - startF) / 10 * iCount)

        Me.SetBounds(y, t, w, h)
        newFont = New System.Drawing.Font( _
            lst.Font.FontFamily, _
            Single.Parse(fsize), _
            Drawing.FontStyle.Regular)
        lst.Font = newFont
        curT = t
        curL = y
        curW = w
        curF = fsize
        ' Signals tmrShrink_Tick that this step has been applied so its wait loop can return.
        t_bdone = True
    End Sub

    Private Sub tmrShrink_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrShrink.Tick
        Try
            ' Ten growth steps run (iCount 1..10); the eleventh tick closes the form.
            If iCount > 9 Then
                tmrShrink.Enabled = False
                Me.Close()
                Exit Sub
            End If

            iCount = iCount + 1

            t_bdone = False
            Me.Invoke(New MethodInvoker(AddressOf setFormStuff))

            ' Pumps messages until setFormStuff has set t_bdone, so a tick never ends before its
            ' step is drawn.
            While t_bdone = False
                Application.DoEvents()
            End While

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub New(ByVal startTop As Integer, ByVal startWidth As Integer, ByVal startLeft As Integer, ByVal startFont As Double, ByVal deviceNum As Integer, ByVal deviceIdent As String, ByVal loc As String, ByVal resp As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The designer grid may start empty; exactly one row is ensured so cells (column, 0)
        ' exist.
        If lst.RowCount < 1 Then lst.Rows.Add()
        lst.Item(0, 0).Value = deviceNum
        lst.Item(1, 0).Value = deviceIdent
        lst.Item(2, 0).Value = loc
        lst.Item(3, 0).Value = resp
        ' Add any initialization after the InitializeComponent() call.
        startT = startTop
        startL = startLeft
        startW = startWidth
        startF = startFont
    End Sub
End Class
