''' <summary>
''' The tests' entry point, in place of the one that xunit.v3 generates. The runner queues a
''' watchdog that starts a timer just as it returns, and Mono crashed in about one full run in
''' thirty when it shut down while that timer was being made, so the watchdog gets a moment first.
''' </summary>
Friend Module EntryPoint
    Function Main(ByVal args() As String) As Integer
        Dim result As Integer = Runner.InProc.SystemConsole.ConsoleRunner.Run(args).GetAwaiter().GetResult()
        Threading.Thread.Sleep(200)
        Return result
    End Function
End Module
