' Stand-in for Microsoft SQL Server: a small TDS server on 127.0.0.1 that keeps each database as a
' SQLite file in a data folder, translates the T-SQL it receives and runs it there, so that the
' project's unchanged System.Data.SqlClient code has a server to talk to.
' Start: dotnet SqlServer.dll PORT DATAFOLDER USER PASSWORD [DATABASE SCRIPT]
' (with DATABASE and SCRIPT, a database that does not exist yet is created and the script run on it)
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public DataFolder As String
    Public LoginUser As String
    Public LoginPassword As String
    Public ReadOnly Sessions As New List(Of Session)
    Private nextSpid As Integer = 51

    Sub Main(ByVal args As String())
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: SqlServer PORT DATAFOLDER USER PASSWORD")
            Environment.Exit(2)
        End If
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        DataFolder = Path.GetFullPath(args(1))
        Directory.CreateDirectory(DataFolder)
        LoginUser = args(2)
        LoginPassword = args(3)
        SQLitePCL.Batteries_V2.Init()
        Engine.OpenDatabase("master").Close()
        If args.Length >= 6 AndAlso Not Engine.DatabaseExists(args(4)) Then Engine.LoadScript(args(4), args(5))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            client.NoDelay = True   ' replies go out at once, as SQL Server sends them
            Dim s As Session
            SyncLock Sessions
                s = New Session(client, nextSpid)
                nextSpid += 1
                Sessions.Add(s)
            End SyncLock
            Dim t As New Thread(AddressOf s.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module
