Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs AlbeLio's main window in the test process as its start does, on the UI thread of Ui.
''' </summary>
Public Module Host
    Public ReadOnly Property Docs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa")
    Public ReadOnly Property AppData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa")
    Public ReadOnly Property Sessions As String = Path.Combine(Docs, "Sessions")
    Public ReadOnly Property Backup As String = Path.Combine(Sessions, "Backup")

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

    ''' <summary>Clicks a toolbar button as the user would.</summary>
    Public Sub ClickToolBar(ByVal oForm As Object, ByVal oBar As ToolBar, ByVal iButton As Integer, ByVal sHandler As String)
        CallPrivate(oForm, sHandler, oBar, New ToolBarButtonClickEventArgs(oBar.Buttons(iButton)))
    End Sub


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
End Module
