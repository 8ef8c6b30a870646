''' <summary>
''' Runs the tests through xunit's net48 console runner, loaded into this process. The main window
''' opens the project named on the program's command line (Command()), so the process that runs it
''' must have none: the runner's own arguments come from QUATALOR_TEST_ARGS instead.
''' </summary>
Public Module TestMain
    Public Function Main() As Integer
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim runner As Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(dir, "xunit.console.exe"))
        Dim args As New List(Of String)({GetType(TestMain).Assembly.Location, "-noshadow", "-noappdomain", "-parallel", "none"})
        Dim extra As String = Environment.GetEnvironmentVariable("QUATALOR_TEST_ARGS")
        If extra <> "" Then args.AddRange(extra.Split(" "c))
        Dim rc As Integer = CInt(runner.EntryPoint.Invoke(Nothing, New Object() {args.ToArray}))
        ' Leave at once: forms that the tests made and never closed must not be finalized at exit,
        ' where Mono's Form.Dispose fails off the UI thread and would turn the exit code into a crash.
        Console.Out.Flush()
        _exit(rc)
        Return rc
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Sub _exit(ByVal status As Integer)
    End Sub
End Module
