' Stand-ins for the two servers that ClosePriceUpdater talks to, so that it runs on one machine:
' a SQL Server on 127.0.0.1:1433 whose statements run in SQLite (SqlServer.vb), and the price site
' prices.example, reached as the program's HTTP proxy on 127.0.0.1:8080 (PriceSite.vb).
' Use: mono StandIns.exe <data folder> [<Database>=<script.sql> ...] [<prices>.csv]
' A Database=script.sql pair creates <data folder>/<Database>.db from the script when that file
' does not exist yet. The price site starts when a CSV file of daily prices is named.
Module Program

    Sub Main(ByVal args As String())
        Dim dataFolder As String = args(0)
        Directory.CreateDirectory(dataFolder)
        Dim server As New SqlServer(dataFolder)
        For Each arg As String In args.Skip(1)
            If arg.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
                PriceSite.Start(arg)
            Else
                Dim pair As String() = arg.Split({"="c}, 2)
                server.CreateDatabase(pair(0), pair(1))
            End If
        Next
        server.Start()
        Console.WriteLine("ready")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Listens on 127.0.0.1 at the port and serves each client on a thread of its own.
    ''' </summary>
    Sub Listen(ByVal port As Integer, ByVal serve As Action(Of TcpClient))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Dim accept As New Thread(Sub()
                                     Do
                                         Dim client As TcpClient = listener.AcceptTcpClient()
                                         Dim worker As New Thread(Sub() serve(client))
                                         worker.IsBackground = True
                                         worker.Start()
                                     Loop
                                 End Sub)
        accept.IsBackground = True
        accept.Start()
    End Sub

End Module
