Module Program
    ''' <summary>
    ''' Runs the tests. Given a toolbar button, "close" or "help" (帮助主题, then close), it runs the program instead and ends it
    ''' that way once the window is open, so that a test can watch End stop a process of its own.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length = 1 Then
            Dim timer As New Timer With {.Interval = 1000, .Enabled = True}
            AddHandler timer.Tick,
                Sub()
                    If args(0) = "help" Then Form1.DefInstance.MenuItem42.PerformClick() : args(0) = "close"
                    If args(0) = "close" Then Form1.DefInstance.Close() Else Click(CInt(args(0)))
                End Sub
            GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {args})
            Return 1
        End If
        Return Xunit.Runner.InProc.SystemConsole.ConsoleRunner.Run(args).GetAwaiter().GetResult()
    End Function
End Module
