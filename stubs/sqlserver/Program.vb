' Stand-in for SQL Server, for the tests and the example only: a TDS listener on 127.0.0.1 that
' speaks the part of TDS 7.2-7.4 that Mono's SqlClient uses for LINQ to SQL, rewrites each T-SQL
' statement into PostgreSQL (TSql.vb) and runs it through Npgsql in the database and with the
' login that the client names.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Sub Main(args As String())
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"listening on 127.0.0.1:{port}")
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub
End Module
