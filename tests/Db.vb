Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Starts the SQL Server stand-in once, on the port, login and database of the appSettings key
''' ConnectSQLString (tests/run puts a free port there) with a fresh data folder, and creates the
''' database through WINBase's SQLHelper (CreateDataBase, AppendData of db/SBP.sql).
''' </summary>
Public Module Db
    ''' <summary>
    ''' Nothing until Start runs, so it also serves as the started flag. One server process is
    ''' shared by every test in the run.
    ''' </summary>
    Private server As Process
    Private settings As SqlConnectionStringBuilder

    ''' <summary>
    ''' Each read calls Start first, so any Exec or Scalar starts the server lazily.
    ''' </summary>
    Public ReadOnly Property ConnectionString() As String
        Get
            Start()
            Return settings.ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh SQLHelper from the parsed settings each time. settings is Nothing until Start
    ''' has run.
    ''' </summary>
    Public Function Helper() As WINBase.SQLHelper
        Return New WINBase.SQLHelper With {.Server = settings.DataSource, .LoginUser = settings.UserID, .Password = settings.Password}
    End Function

    Public Sub Start()
        If server IsNot Nothing Then Return
        settings = New SqlConnectionStringBuilder(ConfigurationManager.AppSettings("ConnectSQLString"))
        ' Three levels up from the test output folder is taken as the root that holds the built
        ' stubs/SqlServer.
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))
        Dim data As String = Path.Combine(Path.GetTempPath(), "sbp-test-" & Guid.NewGuid().ToString("N"))
        ' DataSource is expected as "host,port"; Split takes the part after the comma as the port
        ' and throws when there is no comma. The arguments are the dll path, port, data folder,
        ' user and password, with both paths quoted.
        Dim args As String = String.Format("""{0}"" {1} ""{2}"" {3} {4}", Path.Combine(root, "stubs", "SqlServer", "bin", "Debug", "SqlServer.dll"), settings.DataSource.Split(","c)(1), data, settings.UserID, settings.Password)
        server = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Both handlers kill the server, if still running, so it does not outlive the test
        ' process.
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not server.HasExited Then server.Kill()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not server.HasExited Then server.Kill()
        ' Blocks until the server writes its first output line; Start connects only after that.
        server.StandardOutput.ReadLine()
        Dim created As Boolean = False, loaded As Boolean = False
        UI.Run(Sub()
                   created = Helper().CreateDataBase(data, settings.InitialCatalog)
                   loaded = Helper().AppendData(settings.InitialCatalog, "SBP.sql")
               End Sub)
        ' If either helper call returns False, Start throws with UI.Texts joined into the message.
        If Not created OrElse Not loaded Then Throw New Exception("database not created: " & String.Join(" / ", UI.Texts))
    End Sub

    ''' <summary>Empties the business tables, details before their masters.</summary>
    Public Sub Clear()
        ' Details are deleted before their masters, and the documents before Customer, Supplier,
        ' Product, SalesMan and Bank, so rows that others reference go last.
        Exec("DELETE FROM AccountReceivableDetail DELETE FROM AccountReceivableMaster DELETE FROM AccountPayableDetail " &
             "DELETE FROM AccountPayableMaster DELETE FROM DeliveryDetail DELETE FROM DeliveryMaster DELETE FROM PurchaseDetail " &
             "DELETE FROM PurchaseMaster DELETE FROM AdjustDetail DELETE FROM AdjustMaster DELETE FROM InvoiceDetail DELETE FROM InvoiceMaster " &
             "DELETE FROM QuotationMaster DELETE FROM Customer DELETE FROM Supplier DELETE FROM Product DELETE FROM SalesMan DELETE FROM Bank")
    End Sub

    ''' <summary>Runs SQL directly, for a test's own rows and checks, on this database or the one given.</summary>
    Public Function Exec(ByVal sql As String, Optional ByVal database As String = Nothing) As Integer
        ' When database is given, it is used as the whole connection string instead of the
        ' default.
        Using cn As New SqlConnection(If(database, ConnectionString))
            cn.Open()
            ' For a batch of several statements, ExecuteNonQuery returns the rows affected summed
            ' over them.
            Return New SqlCommand(sql, cn).ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(ByVal sql As String, Optional ByVal database As String = Nothing) As Object
        Using cn As New SqlConnection(If(database, ConnectionString))
            cn.Open()
            ' ExecuteScalar gives the first column of the first row: Nothing when there are no
            ' rows, DBNull for a SQL NULL.
            Return New SqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function
End Module
