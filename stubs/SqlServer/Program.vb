' SqlServerStandIn: the project's stand-in for SQL Server (a test/dev replacement, not the real server).
' Program: the command line, the database set-up and the TCP listener on 127.0.0.1.
'
'   mono stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe PORT DATABASEFILE SCHEMAFILE
'
' When DATABASEFILE does not exist it is created and SCHEMAFILE is run in it. Then the line
' "listening on 127.0.0.1:PORT" is printed and connections are served, one thread each, until the
' process is killed.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length <> 3 OrElse Not Integer.TryParse(args(0), port) OrElse port < 1 OrElse port > 65535 Then
            Console.Error.WriteLine("usage: mono SqlServerStandIn.exe PORT DATABASEFILE SCHEMAFILE")
            Return 2
        End If

        Dim db As StandInDatabase
        Try
            db = New StandInDatabase(args(1), args(2))
        Catch ex As Exception
            Console.Error.WriteLine("SqlServerStandIn: cannot open the database: " & ex.Message)
            Return 1
        End Try

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()

        Dim spid As Integer = 51
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, db, spid)
            spid = If(spid >= 32000, 51, spid + 1)
            Dim worker As New Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function

End Module
