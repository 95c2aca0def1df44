' Starts the WHMCS stand-in by hand:
'   WhmcsStandIn PORT USERNAME PASSWORD [DATAFILE] [HTTPUSERNAME HTTPPASSWORD]
Module Program

    Sub Main(args As String())
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: WhmcsStandIn PORT USERNAME PASSWORD [DATAFILE] [HTTPUSERNAME HTTPPASSWORD]")
            Environment.Exit(2)
        End If
        Dim server As New StandInServer(CInt(args(0)), args(1), args(2), If(args.Length > 3, args(3), ""),
                                        If(args.Length > 4, args(4), ""), If(args.Length > 5, args(5), ""))
        Dim stopped As New Threading.ManualResetEvent(False)
        AddHandler Console.CancelKeyPress, Sub(sender, e)
                                               e.Cancel = True
                                               stopped.Set()
                                           End Sub
        server.Start()
        Console.WriteLine("WHMCS stand-in listening on http://127.0.0.1:" & args(0) & "/ (Ctrl+C stops it)")
        stopped.WaitOne()
        server.Stop()
    End Sub

End Module
