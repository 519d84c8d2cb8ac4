' The test program's entry point. It runs xunit's in-process console runner as the generated one
' would, but without the runner's exit watchdog: under Mono, that thread-pool item can start while
' the runtime shuts down and abort the process after every test has passed.
Friend Module Programa
    Function Main(ByVal args As String()) As Integer
        Using corredor As New Xunit.Runner.InProc.SystemConsole.ConsoleRunner(args)
            Return corredor.EntryPoint().GetAwaiter().GetResult()
        End Using
    End Function
End Module
