' Stand-in for Microsoft SQL Server (not available here): a TDS server on 127.0.0.1 that keeps each
' database in a SQLite file of the data folder, so that System.Data.SqlClient runs unchanged.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    ''' <summary>
    ''' SqlServerStandIn &lt;data folder&gt; [TCP port, 1433]: answers the SQL Server Browser on UDP
    ''' 1434 and TDS on the TCP port, both on 127.0.0.1.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: SqlServerStandIn <data folder> [tcp port]")
            Return 2
        End If
        Dim folder = IO.Path.GetFullPath(args(0))
        IO.Directory.CreateDirectory(folder)
        Dim port = If(args.Length > 1, Integer.Parse(args(1)), 1433)

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim browser As New UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
        Dim browserThread As New Thread(Sub() AnswerBrowser(browser, port)) With {.IsBackground = True}
        browserThread.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", data in " & folder)

        Do
            Dim session As New TdsSession(listener.AcceptTcpClient(), folder)
            Dim sessionThread As New Thread(AddressOf session.Run) With {.IsBackground = True}
            sessionThread.Start()
        Loop
    End Function

    ''' <summary>
    ''' SQL Server Resolution Protocol: a client asks (0x04, instance name, 0) on which TCP port a
    ''' named instance listens; the answer is 0x05, its length and the instance's description.
    ''' </summary>
    Private Sub AnswerBrowser(browser As UdpClient, port As Integer)
        Do
            Dim client As New IPEndPoint(IPAddress.Any, 0)
            Dim request = browser.Receive(client)
            If request.Length < 2 OrElse request(0) <> 4 Then Continue Do
            Dim instance = Encoding.ASCII.GetString(request, 1, request.Length - 1).TrimEnd(ChrW(0)).ToUpperInvariant()
            Dim text = Encoding.ASCII.GetBytes("ServerName;" & Dns.GetHostName() & ";InstanceName;" & instance &
                                               ";IsClustered;No;Version;15.0.2000.5;tcp;" & port & ";;")
            Dim answer(text.Length + 2) As Byte
            answer(0) = 5
            BitConverter.GetBytes(CUShort(text.Length)).CopyTo(answer, 1)
            text.CopyTo(answer, 3)
            browser.Send(answer, answer.Length, client)
        Loop
    End Sub

End Module
