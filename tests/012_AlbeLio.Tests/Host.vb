Imports System.IO.Compression
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs AlbeLio's main window in the test process as its start does, on one UI thread, and
''' answers its modal dialogs.
''' </summary>
Public Module Host
    Private ReadOnly m_oWork As New Concurrent.BlockingCollection(Of Action)
    Private m_oThread As Thread

    Public ReadOnly Property Docs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa")
    Public ReadOnly Property AppData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa")
    Public ReadOnly Property Sessions As String = Path.Combine(Docs, "Sessions")
    Public ReadOnly Property Backup As String = Path.Combine(Sessions, "Backup")

    ''' <summary>Runs work on the UI thread and waits for it; its exception is thrown here.</summary>
    Public Sub OnUi(ByVal work As Action)
        If m_oThread Is Nothing Then
            m_oThread = New Thread(Sub()
                                       For Each a As Action In m_oWork.GetConsumingEnumerable()
                                           a()
                                       Next
                                   End Sub)
            m_oThread.SetApartmentState(ApartmentState.STA)
            m_oThread.IsBackground = True
            m_oThread.Start()
        End If
        Dim oError As Exception = Nothing
        Dim oDone As New ManualResetEventSlim()
        m_oWork.Add(Sub()
                        Try
                            work()
                        Catch ex As Exception
                            oError = ex
                        Finally
                            oDone.Set()
                        End Try
                    End Sub)
        If Not oDone.Wait(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("UI work did not end")
        If oError IsNot Nothing Then Throw New Exception("UI work failed", oError)
    End Sub

    ''' <summary>
    ''' Runs a test on the UI thread against the main window, started from empty folders as the
    ''' program starts, and disposes the window afterwards.
    ''' </summary>
    Public Sub WithMain(ByVal test As Action(Of frmMain))
        OnUi(Sub()
                 Dim f As frmMain = StartMain()
                 Try
                     test(f)
                 Finally
                     ' Disposed, not closed: closing the window ends the program.
                     f.Dispose()
                 End Try
             End Sub)
    End Sub

    ''' <summary>Clicks Next and lets the window settle.</summary>
    Public Sub GoNext(ByVal f As frmMain)
        f.btnNext.PerformClick()
        Pump(300)
    End Sub

    ''' <summary>Starts from empty folders: fills the language table, then shows the default instance of frmMain.</summary>
    Private Function StartMain() As frmMain
        For Each sDir As String In {Docs, AppData}
            If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        Next
        LanguageInitialization.InitLanguage()
        Dim oForms As Object = GetType(frmMain).Assembly.GetType("AlbeLio.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Dim oForm As frmMain = CType(oForms.GetType().GetProperty("frmMain").GetValue(oForms), frmMain)
        oForm.Show()
        Pump(400)
        Return oForm
    End Function

    Public Sub Pump(ByVal ms As Integer)
        Dim tEnd As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(20)
        Loop While Now < tEnd
    End Sub

    ''' <summary>Calls a private member of the form, as its event would.</summary>
    Public Function CallPrivate(ByVal oForm As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return oForm.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(oForm, args)
    End Function

    ''' <summary>Clicks a toolbar button as the user would.</summary>
    Public Sub ClickToolBar(ByVal oForm As Object, ByVal oBar As ToolBar, ByVal iButton As Integer, ByVal sHandler As String)
        CallPrivate(oForm, sHandler, oBar, New ToolBarButtonClickEventArgs(oBar.Buttons(iButton)))
    End Sub

    ''' <summary>
    ''' Answers the next modal dialogs in turn while work runs: a message box by the caption of
    ''' the button to click, a file dialog by the path to type, an input box by the text to type. Returns the texts of the dialogs met.
    ''' </summary>
    Public Function Answering(ByVal work As Action, ParamArray answers() As String) As List(Of String)
        Dim lSeen As New List(Of String)
        Dim iNext As Integer = 0
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler oTimer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If Not f.Modal OrElse iNext >= answers.Length Then Continue For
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

    Private Function MessageText(ByVal f As Form) As String
        Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(fld Is Nothing, "", CStr(fld.GetValue(f)))
    End Function

    Private Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Dim l As New List(Of Control)
        For Each child As Control In c.Controls
            l.Add(child)
            l.AddRange(AllControls(child))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Starts AlbeLio.exe under Mono as the README's start command does, with HOME in a new
    ''' temporary folder, waits (30 s at most) until the path under that HOME that the job
    ''' should make exists, ends the program and returns that HOME.
    ''' </summary>
    Public Function RunProgram(ByVal sUntil As String, ParamArray args() As String) As String
        Dim sHome As String = Path.Combine(Path.GetTempPath(), "draleza-run-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sHome)
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AlbeLio.exe") & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False}
        psi.EnvironmentVariables("HOME") = sHome
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Dim tEnd As Date = Now.AddSeconds(30)
            Do Until File.Exists(Path.Combine(sHome, sUntil)) OrElse Directory.Exists(Path.Combine(sHome, sUntil)) OrElse Now > tEnd OrElse p.HasExited
                Thread.Sleep(200)
            Loop
            Thread.Sleep(500)
            If Not p.HasExited Then p.Kill()
        End Using
        Return sHome
    End Function

    ''' <summary>Writes a session file (.tpz): a zip holding a test session (Data/TPSession.xml by default) as TPSession.xml.</summary>
    Public Function MakeSession(ByVal sFile As String, Optional ByVal sData As String = "TPSession.xml") As String
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        If File.Exists(sFile) Then File.Delete(sFile)
        Using z As ZipArchive = ZipFile.Open(sFile, ZipArchiveMode.Create)
            z.CreateEntryFromFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", sData), "TPSession.xml")
        End Using
        Return sFile
    End Function
End Module
