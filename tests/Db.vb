Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' Starts the SQL Server stand-in once on a free port with a fresh data folder, creates the SBP
''' database through WINBase's SQLHelper (CreateDataBase, AppendData of db/SBP.sql) and points
''' the appSettings key ConnectSQLString at it.
''' </summary>
Public Module Db
    Public Const User As String = "sa"
    Public Const Password As String = "SBPtest2026"
    Public Const Name As String = "SBP"
    Public Port As Integer
    Private server As Process

    Public ReadOnly Property ConnectionString() As String
        Get
            Start()
            Return "server=127.0.0.1," & Port & ";database=" & Name & ";uid=" & User & ";pwd=" & Password
        End Get
    End Property

    Public Function Helper() As WINBase.SQLHelper
        Start()
        Return New WINBase.SQLHelper With {.Server = "127.0.0.1," & Port, .LoginUser = User, .Password = Password}
    End Function

    Public Sub Start()
        If server IsNot Nothing Then Return
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))
        Dim data As String = Path.Combine(Path.GetTempPath(), "sbp-test-" & Guid.NewGuid().ToString("N"))
        Dim psi As New ProcessStartInfo("dotnet", """" & Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "SqlServer.dll") & """ " & Port & " """ & data & """ " & User & " " & Password) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        server = Process.Start(psi)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not server.HasExited Then server.Kill()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not server.HasExited Then server.Kill()
        server.StandardOutput.ReadLine()
        Dim settings = ConfigurationManager.AppSettings
        GetType(Specialized.NameObjectCollectionBase).GetProperty("IsReadOnly", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(settings, False)
        settings("ConnectSQLString") = "server=127.0.0.1," & Port & ";database=" & Name & ";uid=" & User & ";pwd=" & Password
        Dim created As Boolean = False, loaded As Boolean = False
        UI.Run(Sub()
                   Dim h = Helper()
                   created = h.CreateDataBase(data, Name)
                   loaded = h.AppendData(Name, "SBP.sql")
               End Sub)
        If Not created OrElse Not loaded Then Throw New Exception("database not created: " & String.Join(" / ", UI.Texts))
    End Sub

    ''' <summary>Runs SQL directly, for a test's own rows and checks.</summary>
    Public Function Exec(ByVal sql As String) As Integer
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Return New SqlCommand(sql, cn).ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Return New SqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function
End Module
