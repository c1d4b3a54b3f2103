' Part of the SQL Server stand-in: one client connection (login, batches, RPC calls, attention).
Imports System.Net.Sockets
Imports Microsoft.Data.Sqlite

Public Class Session
    Public ReadOnly Spid As Integer
    Public Database As String = "master"
    Public LoginName As String = ""
    Public HostName As String = ""
    Public Conn As SqliteConnection
    Public Status As String = "sleeping"
    Private ReadOnly client As TcpClient
    Private stream As NetworkStream
    Private ReadOnly w As New TdsWriter

    Public Sub New(ByVal c As TcpClient, ByVal id As Integer)
        client = c
        Spid = id
    End Sub

    ''' <summary>False once the client has closed its end, even before this session has read that.</summary>
    Public ReadOnly Property Connected() As Boolean
        Get
            Try
                Return Not (client.Client.Poll(0, SelectMode.SelectRead) AndAlso client.Client.Available = 0)
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public Sub Kill()
        Try
            client.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Run()
        Try
            stream = client.GetStream()
            Do
                Dim type As Integer
                Dim msg As Byte() = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(New TdsReader(msg)) Then Exit Do
                    Case &H1 : Batch(New TdsReader(msg))
                    Case &H3 : Rpc(New TdsReader(msg))
                    Case &H6 : w.Done(&HFD, &H20, 0, 0)
                    Case &HE : Transaction(New TdsReader(msg))
                    Case Else : Exit Do
                End Select
                w.Send(stream)
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine("session " & Spid & ": " & ex.ToString())
        Finally
            If Conn IsNot Nothing Then Conn.Close()
            SyncLock Program.Sessions
                Program.Sessions.Remove(Me)
            End SyncLock
            client.Close()
        End Try
    End Sub

    Private Function ReadExact(ByVal n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got As Integer = 0
        While got < n
            Dim r As Integer = stream.Read(buf, got, n - got)
            If r = 0 Then Return Nothing
            got += r
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim h As Byte() = ReadExact(8)
            If h Is Nothing Then Return Nothing
            type = h(0)
            Dim body As Byte() = ReadExact(((CInt(h(2)) << 8) Or h(3)) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
        Dim opts As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = opts.Length * 5 + 1
        For i As Integer = 0 To opts.Length - 1
            w.B(i) : w.B(offset >> 8) : w.B(offset) : w.B(0) : w.B(opts(i).Length)
            offset += opts(i).Length
        Next
        w.B(&HFF)
        For Each o In opts
            w.Bytes(o)
        Next
    End Sub

    Private Function Login(ByVal r As TdsReader) As Boolean
        Dim d As Byte() = r.Data
        Dim field = Function(at As Integer) As String
                        Dim off As Integer = BitConverter.ToUInt16(d, at)
                        Dim len As Integer = BitConverter.ToUInt16(d, at + 2)
                        Return Encoding.Unicode.GetString(d, off, len * 2)
                    End Function
        Dim size As Integer = BitConverter.ToInt32(d, 8)
        If size >= 512 AndAlso size <= 32767 Then w.PacketSize = size
        HostName = field(36)
        LoginName = field(40)
        Dim pwOff As Integer = BitConverter.ToUInt16(d, 44)
        Dim pwLen As Integer = BitConverter.ToUInt16(d, 46) * 2
        Dim pw(pwLen - 1) As Byte
        For i As Integer = 0 To pwLen - 1
            Dim b As Integer = d(pwOff + i) Xor &HA5
            pw(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim password As String = Encoding.Unicode.GetString(pw)
        Dim db As String = field(68)
        If db = "" Then db = "master"
        ' Only the single user and password given at start are accepted, whereas SQL Server checks
        ' each of its own logins.
        If LoginName <> Program.LoginUser OrElse password <> Program.LoginPassword Then
            w.Message(&HAA, 18456, 14, "Login failed for user '" & LoginName & "'.")
            w.Done(&HFD, 2, 0, 0)
            w.Send(stream)
            Return False
        End If
        If Not Engine.DatabaseExists(db) Then
            w.Message(&HAA, 4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
            w.Done(&HFD, 2, 0, 0)
            w.Send(stream)
            Return False
        End If
        UseDatabase(db)
        w.EnvChange(1, Database, "master")
        w.EnvCollation()
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        w.EnvChange(4, w.PacketSize.ToString(), w.PacketSize.ToString())
        w.Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Public Sub UseDatabase(ByVal db As String)
        Dim c As SqliteConnection = Engine.OpenDatabase(db)
        If Conn IsNot Nothing Then Conn.Close()
        Conn = c
        Database = Engine.DatabaseName(db)
    End Sub

    Private Sub SkipHeaders(ByVal r As TdsReader)
        Dim total As Integer = BitConverter.ToInt32(r.Data, 0)
        ' The contents of the headers, such as the transaction descriptor, are skipped and not
        ' applied.
        If total >= 4 AndAlso total < r.Data.Length Then r.Pos = total
    End Sub

    Private Sub Batch(ByVal r As TdsReader)
        SkipHeaders(r)
        Dim sql As String = Encoding.Unicode.GetString(r.Data, r.Pos, r.Data.Length - r.Pos)
        Status = "runnable"
        Dim ex As New Engine(Me, w)
        ex.RunBatch(sql, New Dictionary(Of String, Engine.Variable)(StringComparer.OrdinalIgnoreCase))
        Status = "sleeping"
    End Sub

    ''' <summary>Transaction manager request: begin (5), commit (7) or rollback (8) on the SQLite file.</summary>
    Private Sub Transaction(ByVal r As TdsReader)
        SkipHeaders(r)
        Dim request As Integer = r.U16()
        Using cmd As SqliteCommand = Conn.CreateCommand()
            ' Any request other than 5 or 7 runs ROLLBACK, which SQL Server does not do for its
            ' other request types, such as save.
            cmd.CommandText = If(request = 5, "BEGIN", If(request = 7, "COMMIT", "ROLLBACK"))
            cmd.ExecuteNonQuery()
        End Using
        ' The transaction descriptor is the session's spid, so it is the same for every
        ' transaction the session opens, whereas SQL Server issues a new one each time.
        Dim id As Byte() = BitConverter.GetBytes(CLng(Spid))
        w.B(&HE3) : w.U16(11) : w.B(If(request = 5, 8, If(request = 7, 9, 10)))
        If request = 5 Then w.B(8) : w.Bytes(id) : w.B(0) Else w.B(0) : w.B(8) : w.Bytes(id)
        w.Done(&HFD, 0, 0, 0)
    End Sub

    Private Sub Rpc(ByVal r As TdsReader)
        SkipHeaders(r)
        Dim nameLen As Integer = r.U16()
        Dim name As String
        If nameLen = &HFFFF Then
            Dim id As Integer = r.U16()
            ' Only procedure id 10 gets a name; SQL Server also runs the other numbered
            ' procedures, such as sp_prepare and sp_execute.
            name = If(id = 10, "sp_executesql", "#" & id)
        Else
            name = r.UniChars(nameLen)
        End If
        r.U16()
        Dim args As New List(Of Engine.Variable)
        While Not r.AtEnd
            Dim pname As String = r.UniChars(r.B())
            ' Of the status flags only the default-value bit is kept; the output-parameter bit is
            ' read but not recorded.
            Dim flags As Integer = r.B()
            Dim tn As String = ""
            Dim v As Object = r.TypedValue(tn)
            args.Add(New Engine.Variable With {.Name = pname, .Type = tn, .Value = v, .Missing = (flags And 2) = 2})
        End While
        Status = "runnable"
        Dim ex As New Engine(Me, w)
        ex.RunRpc(name, args)
        Status = "sleeping"
    End Sub
End Class
