Imports System.Reflection
Imports System.Threading

''' <summary>
''' One UI thread for the tests of a part, and the answers to the modal dialogs that its forms
''' show (shared by the test projects).
''' </summary>
Public Module Ui
    Private m_oWork As Concurrent.BlockingCollection(Of Action)
    Private m_oThread As Thread

    ''' <summary>
    ''' Runs work on the UI thread and waits for it; its exception is thrown here. Work that hangs
    ''' is stopped where it hangs after two minutes and run once more, so that it does not hold up
    ''' the tests after it; hanging again, it fails with the place where it hung.
    ''' </summary>
    Public Sub OnUi(ByVal work As Action)
        Dim oError As Exception = Nothing
        If Not RunOnUi(work, oError) AndAlso Not RunOnUi(work, oError) Then Throw New TimeoutException("UI work did not end", oError)
        If oError IsNot Nothing Then Throw New Exception("UI work failed", oError)
    End Sub

    ''' <summary>Runs work on the UI thread; False when it is stopped after two minutes (oError then tells where it was).</summary>
    Private Function RunOnUi(ByVal work As Action, ByRef oError As Exception) As Boolean
        If m_oThread Is Nothing Then
            ' Mono's file dialogs open on the Desktop when the folder they last used is gone (the
            ' tests delete theirs); the test HOME has one, as a user's home does.
            IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
            Dim oWork As New Concurrent.BlockingCollection(Of Action)
            m_oWork = oWork
            m_oThread = New Thread(Sub()
                                       For Each a As Action In oWork.GetConsumingEnumerable()
                                           a()
                                       Next
                                   End Sub)
            m_oThread.SetApartmentState(ApartmentState.STA)
            m_oThread.IsBackground = True
            m_oThread.Start()
        End If
        Dim oCaught As Exception = Nothing
        Dim oDone As New ManualResetEventSlim()
        m_oWork.Add(Sub()
                        Try
                            work()
                        Catch ex As Exception
                            oCaught = ex
                            ' Stopped work: the thread goes on with the work after it.
                            If TypeOf ex Is ThreadAbortException Then Thread.ResetAbort()
                        Finally
                            oDone.Set()
                        End Try
                    End Sub)
        Dim bEnded As Boolean = oDone.Wait(TimeSpan.FromSeconds(120))
        If Not bEnded Then
            m_oThread.Abort()
            ' A thread that cannot be stopped (in native code) is left, and the work after it gets a new one.
            If Not oDone.Wait(TimeSpan.FromSeconds(30)) Then m_oThread = Nothing
        End If
        oError = oCaught
        Return bEnded
    End Function

    Public Sub Pump(ByVal ms As Integer)
        Dim tEnd As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(20)
        Loop While Now < tEnd
    End Sub

    ''' <summary>
    ''' Answers the next modal dialogs in turn while work runs: a message box by the caption of
    ''' the button to click, a file dialog by the path to type, an input box by the text to type. Returns the texts of the dialogs met.
    ''' </summary>
    Public Function Answering(ByVal work As Action, ParamArray answers() As String) As List(Of String)
        Dim lSeen As New List(Of String)
        Dim iNext As Integer = 0
        ' Dialogs already shown before the work (the caller's own modal wizard) are not answered.
        Dim lBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToList()
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler oTimer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If Not f.Modal OrElse iNext >= answers.Length OrElse lBefore.Contains(f) Then Continue For
                                        Dim lButtons As List(Of Button) = AllControls(f).OfType(Of Button).ToList()
                                        Dim oCombo As ComboBox = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.Name = "fileNameComboBox" OrElse c.DropDownStyle = ComboBoxStyle.DropDown)
                                        If f.GetType().Name.Contains("MessageBox") Then
                                            lSeen.Add(String.Join(" ", AllControls(f).Select(Function(c) c.Text)) & " " & f.Text & " " & MessageText(f))
                                            Dim oButton As Button = lButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = answers(iNext))
                                            iNext += 1
                                            If oButton IsNot Nothing Then oButton.PerformClick()
                                        ElseIf oCombo IsNot Nothing Then
                                            lSeen.Add(f.Text)
                                            oCombo.Text = answers(iNext)
                                            iNext += 1
                                            Dim oButton As Button = lButtons.FirstOrDefault(Function(b) {"Open", "Save", "OK"}.Contains(b.Text.Replace("&", "")))
                                            If oButton IsNot Nothing Then oButton.PerformClick()
                                        ElseIf AllControls(f).OfType(Of TextBox).Any() Then
                                            ' An input box: the answer is typed, then OK.
                                            lSeen.Add(f.Text)
                                            AllControls(f).OfType(Of TextBox).First().Text = answers(iNext)
                                            iNext += 1
                                            Dim oButton As Button = lButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK")
                                            If oButton IsNot Nothing Then oButton.PerformClick()
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Try
            work()
            Pump(300)
        Finally
            oTimer.Stop()
            oTimer.Dispose()
        End Try
        Return lSeen
    End Function

    ''' <summary>
    ''' Runs show (which shows the form modally) on the UI thread and, once the form is shown, the
    ''' steps on it; a failing step closes the form and is thrown here.
    ''' </summary>
    Public Sub WhenShown(ByVal f As Form, ByVal show As Action, ByVal steps As Action)
        Dim oError As Exception = Nothing
        OnUi(Sub()
                 Dim bStarted As Boolean
                 Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 150}
                 AddHandler oTimer.Tick, Sub()
                                             If Not f.Visible OrElse bStarted Then Return
                                             bStarted = True
                                             f.BeginInvoke(New Action(Sub()
                                                                          Try
                                                                              steps()
                                                                          Catch ex As Exception
                                                                              oError = ex
                                                                              f.Close()
                                                                          End Try
                                                                      End Sub))
                                         End Sub
                 oTimer.Start()
                 show()
                 oTimer.Dispose()
             End Sub)
        If oError IsNot Nothing Then Throw New Exception("Step failed", oError)
    End Sub

    ''' <summary>The text of a message box (Mono's form keeps it in a private field).</summary>
    Public Function MessageText(ByVal f As Form) As String
        Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(fld Is Nothing, "", CStr(fld.GetValue(f)))
    End Function

    ''' <summary>Calls a private member of a form, as its event would.</summary>
    Public Function CallPrivate(ByVal oForm As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return oForm.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(oForm, args)
    End Function

    ''' <summary>An XML file as a document.</summary>
    Public Function LoadXml(ByVal sFile As String) As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument()
        doc.Load(sFile)
        Return doc
    End Function

    Public Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Dim l As New List(Of Control)
        For Each child As Control In c.Controls
            l.Add(child)
            l.AddRange(AllControls(child))
        Next
        Return l
    End Function
End Module
