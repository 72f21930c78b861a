' Starts the two stand-ins that replace the program's hosts on this machine: the SQL Server
' stand-in (SqlServerStandIn.vb) and the alert gateway stand-in (AlertGatewayStandIn.vb).
' Arguments: the schema file, the SQLite database file, the alert log.
Module Program
    Sub Main(args As String())
        If args.Length <> 3 Then
            Console.Error.WriteLine("usage: LorviZa.Stubs <schema.sql> <database file> <alert log>")
            Environment.Exit(2)
        End If
        Dim database As New SqlServerStandIn(args(0), args(1))
        database.Start()
        Dim gateway As New AlertGatewayStandIn(args(2))
        gateway.Start()
        Console.WriteLine("stand-ins ready: database on 127.0.0.1:1433, alert gateway on 127.0.0.1:5000")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
