' Part of the SQL Server stand-in: runs T-SQL. ScriptDom parses each batch; control flow,
' variables, procedures and administration are carried out here, and each query or change is
' translated to SQLite's dialect and run on the database's SQLite file.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class Engine
    Public Class Variable
        Public Name As String
        Public Type As String = "varchar"
        Public Value As Object
        ''' <summary>Sent as "default": SqlClient's parameter whose Value is Nothing.</summary>
        Public Missing As Boolean
    End Class

    Private ReadOnly s As Session
    Private ReadOnly w As TdsWriter
    Private depth As Integer
    Private tokens As IList(Of TSqlParserToken)
    Private starts As Dictionary(Of Integer, List(Of TSqlFragment))
    Private schema As Dictionary(Of String, Dictionary(Of String, String))
    Private ReadOnly active As New HashSet(Of TSqlFragment)

    Public Sub New(ByVal session As Session, ByVal writer As TdsWriter)
        s = session
        w = writer
    End Sub

#Region "Requests"

    Public Sub RunBatch(ByVal sql As String, ByVal vars As Dictionary(Of String, Variable))
        Try
            RunText(sql, vars)
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            SendError(ex)
            w.Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Public Sub RunRpc(ByVal name As String, ByVal args As List(Of Variable))
        Try
            depth = 1
            If name.ToLower() = "sp_executesql" Then
                Dim vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
                For Each a In args.Skip(2)
                    If vars.ContainsKey(a.Name) Then Throw New SqlError(134, "The variable name '" & a.Name & "' has already been declared. Variable names must be unique within a query batch or stored procedure.", 15)
                    If a.Missing Then Throw New SqlError(8178, "The parameterized query '(" & CStr(args(1).Value) & ")" & CStr(args(0).Value) & "' expects the parameter '" & a.Name & "', which was not supplied.")
                    vars(a.Name) = a
                Next
                RunText(CStr(args(0).Value), vars)
            Else
                CallProcedure(name, args)
            End If
            w.ReturnStatus(0)
            w.Done(&HFE, 0, &HE0, 0)
        Catch ex As Exception
            SendError(ex)
            w.Done(&HFE, 2, &HE0, 0)
        End Try
    End Sub

    Private Sub SendError(ByVal ex As Exception)
        Dim e As SqlError = ToSqlError(ex)
        w.Message(&HAA, e.Number, e.Severity, e.Message)
    End Sub

    Private Function ToSqlError(ByVal ex As Exception) As SqlError
        If TypeOf ex Is SqlError Then Return CType(ex, SqlError)
        Dim m As String = ex.Message
        Dim mt As Match
        ' Every SQLite foreign-key failure becomes 547 with the REFERENCE wording and no
        ' constraint name. SQL Server names the constraint, table and column, and says FOREIGN KEY
        ' when an insert or update breaks it.
        If m.Contains("FOREIGN KEY constraint failed") Then Return New SqlError(547, "The statement conflicted with the REFERENCE constraint. The conflict occurred in database """ & s.Database & """.")
        mt = Regex.Match(m, "UNIQUE constraint failed: (\w+)\.")
        ' Every UNIQUE failure, primary key or not, becomes 2627 with the PRIMARY KEY wording. SQL
        ' Server says UNIQUE KEY for a unique constraint and reports 2601 for a unique index.
        If mt.Success Then Return New SqlError(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo." & mt.Groups(1).Value & "'.", 14)
        mt = Regex.Match(m, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If mt.Success Then Return New SqlError(515, "Cannot insert the value NULL into column '" & mt.Groups(2).Value & "', table '" & s.Database & ".dbo." & mt.Groups(1).Value & "'; column does not allow nulls.")
        mt = Regex.Match(m, "no such table: ([^\s']+)")
        If mt.Success Then Return New SqlError(208, "Invalid object name '" & mt.Groups(1).Value & "'.")
        mt = Regex.Match(m, "no such column: ([^\s']+)")
        If mt.Success Then Return New SqlError(207, "Invalid column name '" & mt.Groups(1).Value & "'.")
        mt = Regex.Match(m, "table ""?(\w+)""? already exists")
        If mt.Success Then Return New SqlError(2714, "There is already an object named '" & mt.Groups(1).Value & "' in the database.")
        If m.Contains("syntax error") Then Return New SqlError(102, "Incorrect syntax. " & m, 15)
        Return New SqlError(50000, m)
    End Function

    ''' <summary>Creates the database and runs a script file on it, its batches split on lines holding only "GO" as WINBase's AppendData splits them.</summary>
    Public Shared Sub LoadScript(ByVal db As String, ByVal file As String)
        Dim s As New Session(Nothing, 0)
        s.UseDatabase(db)
        For Each batch In Regex.Split(IO.File.ReadAllText(file), "^\s*GO\s*$", RegexOptions.Multiline)
            If batch.Trim() <> "" Then Call New Engine(s, New TdsWriter).RunText(batch, New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase))
        Next
        s.Conn.Close()
    End Sub

    Private Sub RunText(ByVal sql As String, ByVal vars As Dictionary(Of String, Variable))
        Dim script As TSqlScript = Parse(sql)
        For Each b In script.Batches
            For Each st In b.Statements
                Exec(st, vars)
            Next
        Next
    End Sub

    Private Function Parse(ByVal sql As String) As TSqlScript
        Dim errors As IList(Of ParseError) = Nothing
        Dim script As TSqlScript = CType(New TSql160Parser(True).Parse(New StringReader(sql), errors), TSqlScript)
        If errors.Count > 0 Then Throw New SqlError(102, "Incorrect syntax near line " & errors(0).Line & ": " & errors(0).Message, 15)
        tokens = script.ScriptTokenStream
        Dim found As New Dictionary(Of Integer, List(Of TSqlFragment))
        script.Accept(New Collector(found))
        starts = found
        Return script
    End Function

    ''' <summary>Notes every fragment that needs more than a token-by-token copy.</summary>
    Private Class Collector
        Inherits TSqlFragmentVisitor
        Private ReadOnly found As Dictionary(Of Integer, List(Of TSqlFragment))
        Public Sub New(ByVal f As Dictionary(Of Integer, List(Of TSqlFragment)))
            found = f
        End Sub
        Public Overrides Sub Visit(ByVal node As TSqlFragment)
            Dim keep As Boolean = False
            If TypeOf node Is BinaryExpression Then
                keep = CType(node, BinaryExpression).BinaryExpressionType = BinaryExpressionType.Add
            ElseIf TypeOf node Is FunctionCall OrElse TypeOf node Is LeftFunctionCall OrElse TypeOf node Is ConvertCall Then
                keep = True
            ElseIf TypeOf node Is SelectScalarExpression Then
                Dim e As SelectScalarExpression = CType(node, SelectScalarExpression)
                keep = e.ColumnName IsNot Nothing AndAlso e.ColumnName.StartOffset < e.Expression.StartOffset
            ElseIf TypeOf node Is DeleteSpecification Then
                keep = CType(node, DeleteSpecification).FromClause IsNot Nothing
            ElseIf TypeOf node Is QualifiedJoin Then
                keep = TypeOf CType(node, QualifiedJoin).SecondTableReference Is QualifiedJoin
            End If
            If keep AndAlso node.FirstTokenIndex >= 0 Then
                If Not found.ContainsKey(node.FirstTokenIndex) Then found(node.FirstTokenIndex) = New List(Of TSqlFragment)
                found(node.FirstTokenIndex).Add(node)
            End If
        End Sub
    End Class

#End Region

#Region "Statements"

    Private Sub Exec(ByVal st As TSqlStatement, ByVal vars As Dictionary(Of String, Variable))
        If TypeOf st Is SelectStatement Then
            RunSelect(CType(st, SelectStatement), vars)
        ElseIf TypeOf st Is InsertStatement Then
            NonQuery(T(st), vars, &HC3)
        ElseIf TypeOf st Is UpdateStatement Then
            NonQuery(T(st), vars, &HC5)
        ElseIf TypeOf st Is DeleteStatement Then
            NonQuery(T(st), vars, &HC4)
        ElseIf TypeOf st Is DeclareVariableStatement Then
            For Each d In CType(st, DeclareVariableStatement).Declarations
                ' Any initial value in DECLARE is ignored here and the variable starts as Nothing,
                ' while SQL Server assigns it.
                vars(d.VariableName.Value) = New Variable With {.Name = d.VariableName.Value, .Type = TypeText(d.DataType)}
            Next
        ElseIf TypeOf st Is IfStatement Then
            Dim f As IfStatement = CType(st, IfStatement)
            If Test(f.Predicate, vars) Then
                Exec(f.ThenStatement, vars)
            ElseIf f.ElseStatement IsNot Nothing Then
                Exec(f.ElseStatement, vars)
            End If
        ElseIf TypeOf st Is CreateTableStatement Then
            CreateTable(CType(st, CreateTableStatement))
        ElseIf TypeOf st Is ProcedureStatementBody Then
            Dim p As ProcedureStatementBody = CType(st, ProcedureStatementBody)
            Dim text As String = String.Join("", Enumerable.Range(st.FirstTokenIndex, st.LastTokenIndex - st.FirstTokenIndex + 1).Select(Function(i) tokens(i).Text))
            Dim name As String = p.ProcedureReference.Name.BaseIdentifier.Value
            ' The old body is deleted first, so CREATE PROCEDURE over an existing name silently
            ' replaces it, and ALTER on a missing name creates it. SQL Server rejects both.
            Command("DELETE FROM __procs WHERE name = @n; INSERT INTO __procs(name, body) VALUES (@n, @b)", Nothing, "@n", name.ToLower(), "@b", text).ExecuteNonQuery()
        ElseIf TypeOf st Is CreateDatabaseStatement Then
            Dim cd As CreateDatabaseStatement = CType(st, CreateDatabaseStatement)
            For Each o In cd.FileGroups.SelectMany(Function(g) g.FileDeclarations).Concat(cd.LogOn).SelectMany(Function(d) d.Options).OfType(Of FileNameFileDeclarationOption)()
                If Not Directory.Exists(Path.GetDirectoryName(DiskPath(o.OSFileName.Value))) Then Throw New SqlError(5133, "Directory lookup for the file """ & o.OSFileName.Value & """ failed with the operating system error 3(The system cannot find the path specified.).")
            Next
            ' The FILENAME paths are only checked for an existing directory. The database is
            ' always created as its name plus ".db" in Program.DataFolder, not at the paths given,
            ' as SQL Server would do.
            CreateDatabase(cd.DatabaseName.Value)
        ElseIf TypeOf st Is BackupDatabaseStatement Then
            Dim bk As BackupDatabaseStatement = CType(st, BackupDatabaseStatement)
            Backup(NameOf_(bk.DatabaseName, vars), CStr(Evaluate(bk.Devices(0).PhysicalDevice, vars)))
        ElseIf TypeOf st Is RestoreStatement Then
            Dim rs As RestoreStatement = CType(st, RestoreStatement)
            Restore(NameOf_(rs.DatabaseName, vars), CStr(Evaluate(rs.Devices(0).PhysicalDevice, vars)))
        ElseIf TypeOf st Is KillStatement Then
            Kill(CInt(ToNumber(Evaluate(CType(st, KillStatement).Parameter, vars))))
        Else
            ' Only the statement kinds above are run. SET, WHILE, EXEC, BEGIN...END blocks and all
            ' others give error 102 here, while SQL Server runs them.
            Throw New SqlError(102, "Incorrect syntax: " & st.GetType().Name & " is not supported here.", 15)
        End If
    End Sub

    Private Function NameOf_(ByVal v As IdentifierOrValueExpression, ByVal vars As Dictionary(Of String, Variable)) As String
        If v.ValueExpression IsNot Nothing Then Return ToText(Evaluate(v.ValueExpression, vars))
        Return v.Value
    End Function

    Private Function Lookup(ByVal vars As Dictionary(Of String, Variable), ByVal name As String) As Variable
        If Not vars.ContainsKey(name) Then Throw New SqlError(137, "Must declare the scalar variable """ & name & """.", 15)
        Return vars(name)
    End Function

    Private Sub RunSelect(ByVal sel As SelectStatement, ByVal vars As Dictionary(Of String, Variable))
        Dim qs As QuerySpecification = TryCast(sel.QueryExpression, QuerySpecification)
        If qs IsNot Nothing AndAlso qs.SelectElements.OfType(Of SelectSetVariable)().Any() Then
            Dim sets As List(Of SelectSetVariable) = qs.SelectElements.OfType(Of SelectSetVariable)().ToList()
            Dim sb As New StringBuilder("SELECT " & String.Join(", ", sets.Select(Function(e) T(e.Expression))))
            For Each part As TSqlFragment In New TSqlFragment() {qs.FromClause, qs.WhereClause, qs.GroupByClause, qs.HavingClause, qs.OrderByClause}
                If part IsNot Nothing Then sb.Append(" " & T(part))
            Next
            Using rd As SqliteDataReader = Command(sb.ToString(), vars).ExecuteReader()
                While rd.Read()
                    For i As Integer = 0 To sets.Count - 1
                        Dim v As Variable = Lookup(vars, sets(i).Variable.Name)
                        v.Value = Coerce(If(rd.IsDBNull(i), Nothing, rd.GetValue(i)), v.Type)
                    Next
                End While
            End Using
            Return
        End If
        Dim q As QueryExpression = sel.QueryExpression
        While TypeOf q Is BinaryQueryExpression
            q = CType(q, BinaryQueryExpression).FirstQueryExpression
        End While
        While TypeOf q Is QueryParenthesisExpression
            q = CType(q, QueryParenthesisExpression).QueryExpression
        End While
        Query(T(sel), vars, TryCast(q, QuerySpecification))
    End Sub

    ''' <summary>Runs a system procedure or a stored procedure.</summary>
    Private Sub CallProcedure(ByVal name As String, ByVal args As List(Of Variable))
        Select Case name.ToLower()
            Case "sp_databases"
                Dim cols As New List(Of Col) From {New Col With {.Name = "DATABASE_NAME", .Kind = ColKind.NVarChar}, New Col With {.Name = "DATABASE_SIZE", .Kind = ColKind.Int}, New Col With {.Name = "REMARKS", .Kind = ColKind.NVarChar}}
                Dim rows As New List(Of Object())
                For Each f In Directory.GetFiles(Program.DataFolder, "*.db").OrderBy(Function(x) x)
                    rows.Add(New Object() {Path.GetFileNameWithoutExtension(f), CLng(New FileInfo(f).Length \ 1024), Nothing})
                Next
                SendRows(cols, rows)
                Return
            Case "sp_who"
                Dim cols As New List(Of Col)
                For Each c In New String() {"spid", "ecid", "status", "loginame", "hostname", "blk", "dbname", "cmd", "request_id"}
                    cols.Add(New Col With {.Name = c, .Kind = If(c = "spid" OrElse c = "ecid" OrElse c = "request_id" OrElse c = "blk", ColKind.SmallInt, ColKind.NVarChar)})
                Next
                cols(5).Kind = ColKind.NVarChar
                Dim rows As New List(Of Object())
                SyncLock Program.Sessions
                    For Each x In Program.Sessions.Where(Function(y) y.Connected).OrderBy(Function(y) y.Spid)
                        rows.Add(New Object() {CLng(x.Spid), 0L, x.Status, x.LoginName, x.HostName, "0", x.Database, If(x Is s, "SELECT", "AWAITING COMMAND"), 0L})
                    Next
                End SyncLock
                SendRows(cols, rows)
                Return
        End Select
        Dim body As String = Nothing
        Using rd As SqliteDataReader = Command("SELECT body FROM __procs WHERE name = @n", Nothing, "@n", name.ToLower()).ExecuteReader()
            If rd.Read() Then body = rd.GetString(0)
        End Using
        If body Is Nothing Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
        Dim savedTokens = tokens, savedStarts = starts
        Try
            Dim script As TSqlScript = Parse(body)
            Dim proc As ProcedureStatementBody = CType(script.Batches(0).Statements(0), ProcedureStatementBody)
            Dim vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To proc.Parameters.Count - 1
                Dim p As ProcedureParameter = proc.Parameters(i)
                Dim v As New Variable With {.Name = p.VariableName.Value, .Type = TypeText(p.DataType)}
                Dim arg As Variable = args.FirstOrDefault(Function(a) a.Name IsNot Nothing AndAlso String.Equals(a.Name, v.Name, StringComparison.OrdinalIgnoreCase))
                ' Arguments that match no parameter, by name or by position, are ignored here. SQL
                ' Server rejects a call with too many arguments or with an unknown parameter name.
                If arg Is Nothing AndAlso i < args.Count AndAlso args(i).Name Is Nothing Then arg = args(i)
                If arg IsNot Nothing AndAlso Not arg.Missing Then
                    v.Value = Coerce(arg.Value, v.Type)
                ElseIf p.Value IsNot Nothing Then
                    v.Value = Coerce(Evaluate(p.Value, vars), v.Type)
                Else
                    Throw New SqlError(201, "Procedure or function '" & name & "' expects parameter '" & v.Name & "', which was not supplied.")
                End If
                vars(v.Name) = v
            Next
            depth += 1
            Try
                For Each st In proc.StatementList.Statements
                    Exec(st, vars)
                Next
            Finally
                depth -= 1
            End Try
        Finally
            tokens = savedTokens
            starts = savedStarts
        End Try
    End Sub

#End Region

#Region "Running SQL on SQLite"

    Private Function Command(ByVal sql As String, ByVal vars As Dictionary(Of String, Variable), ByVal ParamArray pairs As Object()) As SqliteCommand
        Dim cmd As SqliteCommand = s.Conn.CreateCommand()
        cmd.CommandText = sql
        If vars IsNot Nothing Then
            For Each v In vars.Values
                cmd.Parameters.AddWithValue("@" & v.Name.TrimStart("@"c).ToLower(), ToSqlite(v.Value))
            Next
        End If
        For i As Integer = 0 To pairs.Length - 1 Step 2
            cmd.Parameters.AddWithValue(CStr(pairs(i)), ToSqlite(pairs(i + 1)))
        Next
        Return cmd
    End Function

    Private Sub NonQuery(ByVal sql As String, ByVal vars As Dictionary(Of String, Variable), ByVal curCmd As Integer)
        Dim count As Long
        Try
            count = Command(sql, vars).ExecuteNonQuery()
        Catch ex As SqliteException
            Throw ToSqlError(ex)
        End Try
        DoneStatement(curCmd, count)
    End Sub

    Private Sub DoneStatement(ByVal curCmd As Integer, ByVal count As Long)
        w.Done(If(depth > 0, &HFF, &HFD), &H11, curCmd, count)
    End Sub

    Private Function Evaluate(ByVal e As ScalarExpression, ByVal vars As Dictionary(Of String, Variable)) As Object
        If e Is Nothing Then Return Nothing
        Using rd As SqliteDataReader = Command("SELECT " & T(e), vars).ExecuteReader()
            If rd.Read() AndAlso Not rd.IsDBNull(0) Then Return rd.GetValue(0)
        End Using
        Return Nothing
    End Function

    Private Function Test(ByVal e As BooleanExpression, ByVal vars As Dictionary(Of String, Variable)) As Boolean
        Using rd As SqliteDataReader = Command("SELECT CASE WHEN " & T(e) & " THEN 1 ELSE 0 END", vars).ExecuteReader()
            rd.Read()
            Return rd.GetInt64(0) = 1
        End Using
    End Function

    Private Sub Query(ByVal sql As String, ByVal vars As Dictionary(Of String, Variable), ByVal qs As QuerySpecification)
        Dim rows As New List(Of Object())
        Dim cols As New List(Of Col)
        Try
            Using rd As SqliteDataReader = Command(sql, vars).ExecuteReader()
                Dim info As System.Data.DataTable = rd.GetSchemaTable()
                While rd.Read()
                    Dim r(rd.FieldCount - 1) As Object
                    For i As Integer = 0 To rd.FieldCount - 1
                        r(i) = If(rd.IsDBNull(i), Nothing, rd.GetValue(i))
                    Next
                    rows.Add(r)
                End While
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim declared As String = Nothing
                    Dim bt As Object = info.Rows(i)("BaseTableName"), bc As Object = info.Rows(i)("BaseColumnName")
                    If Not IsDBNull(bt) AndAlso Not IsDBNull(bc) Then declared = DeclaredType(CStr(bt), CStr(bc))
                    If declared Is Nothing AndAlso qs IsNot Nothing AndAlso qs.SelectElements.Count = rd.FieldCount AndAlso TypeOf qs.SelectElements(i) Is SelectScalarExpression Then
                        declared = Hint(CType(qs.SelectElements(i), SelectScalarExpression).Expression, qs)
                    End If
                    Dim c As Col = If(declared Is Nothing, FromValues(rows, i), FromDeclared(declared))
                    ' SQLite numbers a repeated name in a parenthesized join ("ProductID:1"); SQL Server does not.
                    c.Name = Regex.Replace(rd.GetName(i), ":\d+$", "")
                    cols.Add(c)
                Next
            End Using
        Catch ex As SqliteException
            Throw ToSqlError(ex)
        End Try
        SendRows(cols, rows)
    End Sub

    Private Sub SendRows(ByVal cols As List(Of Col), ByVal rows As List(Of Object()))
        w.ColMetadata(cols)
        For Each r In rows
            w.B(&HD1)
            For i As Integer = 0 To cols.Count - 1
                w.Value(cols(i), r(i))
            Next
        Next
        DoneStatement(&HC1, rows.Count)
    End Sub

    ''' <summary>
    ''' The type of an expression column, worked out from the query's own tables and expressions:
    ''' CONVERT, COUNT, the columns of the tables and derived tables in its FROM clause, and decimal
    ''' arithmetic with SQL Server's scales (the sum for * up to 6, the larger for + and -, at least 6
    ''' for /).
    ''' </summary>
    Private Function Hint(ByVal e As ScalarExpression, ByVal qs As QuerySpecification) As String
        If TypeOf e Is ConvertCall Then Return TypeText(CType(e, ConvertCall).DataType)
        If TypeOf e Is IntegerLiteral Then Return "int"
        If TypeOf e Is NumericLiteral Then
            Dim v As String = CType(e, NumericLiteral).Value
            Return "decimal(38," & If(v.Contains("."), v.Length - v.IndexOf("."c) - 1, 0) & ")"
        End If
        If TypeOf e Is FunctionCall Then
            Dim f As FunctionCall = CType(e, FunctionCall)
            Select Case f.FunctionName.Value.ToUpper()
                Case "COUNT" : Return "int"
                Case "SUM", "MIN", "MAX", "ISNULL"
                    If f.Parameters.Count > 0 Then Return Hint(f.Parameters(0), qs)
            End Select
            Return Nothing
        End If
        If TypeOf e Is ParenthesisExpression Then Return Hint(CType(e, ParenthesisExpression).Expression, qs)
        If TypeOf e Is UnaryExpression Then Return Hint(CType(e, UnaryExpression).Expression, qs)
        If TypeOf e Is NullIfExpression Then Return Hint(CType(e, NullIfExpression).FirstExpression, qs)
        If TypeOf e Is ScalarSubquery Then
            Dim inner As QuerySpecification = TryCast(CType(e, ScalarSubquery).QueryExpression, QuerySpecification)
            If inner Is Nothing OrElse Not TypeOf inner.SelectElements(0) Is SelectScalarExpression Then Return Nothing
            Return Hint(CType(inner.SelectElements(0), SelectScalarExpression).Expression, inner)
        End If
        If TypeOf e Is ColumnReferenceExpression Then
            Dim ids = CType(e, ColumnReferenceExpression).MultiPartIdentifier
            If ids Is Nothing OrElse qs Is Nothing OrElse qs.FromClause Is Nothing Then Return Nothing
            Return SourceType(qs.FromClause.TableReferences, If(ids.Count > 1, ids.Identifiers(ids.Count - 2).Value, Nothing), ids.Identifiers.Last().Value)
        End If
        If TypeOf e Is BinaryExpression Then
            Dim b As BinaryExpression = CType(e, BinaryExpression)
            Dim l As String = Hint(b.FirstExpression, qs), r As String = Hint(b.SecondExpression, qs)
            Dim isDec = Function(h As String) h IsNot Nothing AndAlso Regex.IsMatch(h, "^(decimal|numeric|money)")
            If Not isDec(l) AndAlso Not isDec(r) Then Return If(l, r)
            Dim sl As Integer = If(isDec(l), FromDeclared(l).Scale, 0), sr As Integer = If(isDec(r), FromDeclared(r).Scale, 0)
            Select Case b.BinaryExpressionType
                Case BinaryExpressionType.Multiply : Return "decimal(38," & Math.Min(sl + sr, Math.Max(6, Math.Max(sl, sr))) & ")"
                ' SQL Server gives a quotient the scale max(6, s1 + p2 + 1). Here only the left
                ' scale counts: dividing decimal(38,2) by decimal(10,2) gives scale 6, not 13.
                Case BinaryExpressionType.Divide : Return "decimal(38," & Math.Max(6, sl) & ")"
                Case Else : Return "decimal(38," & Math.Max(sl, sr) & ")"
            End Select
        End If
        If TypeOf e Is SearchedCaseExpression Then
            Dim c As SearchedCaseExpression = CType(e, SearchedCaseExpression)
            Return If(Hint(c.WhenClauses(0).ThenExpression, qs), Hint(c.ElseExpression, qs))
        End If
        Return Nothing
    End Function

    ''' <summary>The type of a column of the tables and derived tables in a FROM clause, qualified by a table name or alias or not.</summary>
    Private Function SourceType(ByVal refs As IEnumerable(Of TableReference), ByVal qualifier As String, ByVal column As String) As String
        Dim same = Function(a As String, b As String) String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        For Each src In refs
            Dim found As String = Nothing
            If TypeOf src Is JoinTableReference Then
                Dim j As JoinTableReference = CType(src, JoinTableReference)
                found = SourceType(New TableReference() {j.FirstTableReference, j.SecondTableReference}, qualifier, column)
            ElseIf TypeOf src Is JoinParenthesisTableReference Then
                found = SourceType(New TableReference() {CType(src, JoinParenthesisTableReference).Join}, qualifier, column)
            ElseIf TypeOf src Is NamedTableReference Then
                Dim n As NamedTableReference = CType(src, NamedTableReference)
                If qualifier Is Nothing OrElse same(qualifier, n.SchemaObject.BaseIdentifier.Value) OrElse (n.Alias IsNot Nothing AndAlso same(qualifier, n.Alias.Value)) Then found = DeclaredType(n.SchemaObject.BaseIdentifier.Value, column)
            ElseIf TypeOf src Is QueryDerivedTable Then
                Dim d As QueryDerivedTable = CType(src, QueryDerivedTable)
                Dim inner As QuerySpecification = TryCast(d.QueryExpression, QuerySpecification)
                If inner IsNot Nothing AndAlso (qualifier Is Nothing OrElse same(qualifier, d.Alias.Value)) Then
                    For Each el In inner.SelectElements.OfType(Of SelectScalarExpression)()
                        Dim name As String = If(el.ColumnName IsNot Nothing, el.ColumnName.Value, If(TypeOf el.Expression Is ColumnReferenceExpression, CType(el.Expression, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value, Nothing))
                        If same(name, column) Then Return Hint(el.Expression, inner)
                    Next
                End If
            End If
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Function LoadSchema() As Dictionary(Of String, Dictionary(Of String, String))
        If schema IsNot Nothing Then Return schema
        schema = New Dictionary(Of String, Dictionary(Of String, String))
        Using rd As SqliteDataReader = Command("SELECT m.name, p.name, p.type FROM sqlite_master AS m JOIN pragma_table_info(m.name) AS p WHERE m.type = 'table'", Nothing).ExecuteReader()
            While rd.Read()
                Dim tb As String = rd.GetString(0).ToLower()
                If Not schema.ContainsKey(tb) Then schema(tb) = New Dictionary(Of String, String)
                schema(tb)(rd.GetString(1).ToLower()) = rd.GetString(2).ToLower()
            End While
        End Using
        Return schema
    End Function

    Private Function DeclaredType(ByVal table As String, ByVal column As String) As String
        Dim sc = LoadSchema()
        If sc.ContainsKey(table.ToLower()) AndAlso sc(table.ToLower()).ContainsKey(column.ToLower()) Then Return sc(table.ToLower())(column.ToLower())
        Return Nothing
    End Function

    Private Shared Function FromDeclared(ByVal declared As String) As Col
        Dim c As New Col
        Dim tx As String = declared.ToLower()
        Dim m As Match = Regex.Match(tx, "\(\s*\d+\s*,\s*(\d+)\s*\)")
        If tx.StartsWith("int") Then
            c.Kind = ColKind.Int
        ElseIf tx.StartsWith("bit") Then
            c.Kind = ColKind.Bit
        ElseIf tx.StartsWith("decimal") OrElse tx.StartsWith("numeric") Then
            c.Kind = ColKind.Decimal
            c.Scale = If(m.Success, CInt(m.Groups(1).Value), 0)
        ElseIf tx.StartsWith("real") Then
            c.Kind = ColKind.Real
        ElseIf tx.Contains("date") Then
            c.Kind = ColKind.DateTime
        ElseIf tx.StartsWith("image") Then
            c.Kind = ColKind.VarBinary
        Else
            ' Only int, bit, decimal, numeric, real, date types and image are told apart. bigint,
            ' smallint, tinyint, money and float fall through to NVarChar and reach the client as
            ' text, unlike SQL Server.
            c.Kind = ColKind.NVarChar
        End If
        Return c
    End Function

    Private Shared Function FromValues(ByVal rows As List(Of Object()), ByVal i As Integer) As Col
        Dim c As New Col With {.Kind = ColKind.NVarChar}
        For Each r In rows
            Dim v As Object = r(i)
            If v Is Nothing Then Continue For
            If TypeOf v Is Long Then
                Dim n As Long = CLng(v)
                If c.Kind = ColKind.NVarChar Then c.Kind = If(n > Integer.MaxValue OrElse n < Integer.MinValue, ColKind.BigInt, ColKind.Int)
                If c.Kind = ColKind.Int AndAlso (n > Integer.MaxValue OrElse n < Integer.MinValue) Then c.Kind = ColKind.BigInt
            ElseIf TypeOf v Is Double Then
                c.Kind = ColKind.Decimal
                ' A column with no declared type that holds any Double is reported as decimal with
                ' scale 4, whatever the query's real type would be in SQL Server.
                c.Scale = 4
            ElseIf TypeOf v Is Byte() Then
                c.Kind = ColKind.VarBinary
                Exit For
            Else
                c.Kind = ColKind.NVarChar
                Exit For
            End If
        Next
        Return c
    End Function

#End Region

#Region "Translation to SQLite"

    ''' <summary>The fragment's text in SQLite's dialect.</summary>
    Private Function T(ByVal frag As TSqlFragment) As String
        If Not active.Contains(frag) AndAlso starts.ContainsKey(frag.FirstTokenIndex) AndAlso starts(frag.FirstTokenIndex).Contains(frag) Then Return Guarded(frag)
        Return Emit(frag.FirstTokenIndex, frag.LastTokenIndex, frag, -1, -1)
    End Function

    Private Function Guarded(ByVal f As TSqlFragment) As String
        active.Add(f)
        Try
            Return " " & Special(f) & " "
        Finally
            active.Remove(f)
        End Try
    End Function

    Private Function Emit(ByVal first As Integer, ByVal last As Integer, ByVal self As TSqlFragment, ByVal skipFrom As Integer, ByVal skipTo As Integer) As String
        Dim sb As New StringBuilder
        Dim i As Integer = first
        While i <= last
            If i >= skipFrom AndAlso i <= skipTo Then
                i = skipTo + 1
                Continue While
            End If
            Dim best As TSqlFragment = Nothing
            If starts.ContainsKey(i) Then
                For Each f In starts(i)
                    If f Is self OrElse f.LastTokenIndex > last Then Continue For
                    If active.Contains(f) Then Continue For
                    If best Is Nothing OrElse f.LastTokenIndex > best.LastTokenIndex Then best = f
                Next
            End If
            If best IsNot Nothing Then
                sb.Append(Guarded(best))
                i = best.LastTokenIndex + 1
                Continue While
            End If
            sb.Append(TokenText(i))
            i += 1
        End While
        Return sb.ToString()
    End Function

    Private Function NextToken(ByVal i As Integer) As TSqlParserToken
        For j As Integer = i + 1 To tokens.Count - 1
            Select Case tokens(j).TokenType
                Case TSqlTokenType.WhiteSpace, TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment
                Case Else
                    Return tokens(j)
            End Select
        Next
        Return Nothing
    End Function

    Private Function TokenText(ByVal i As Integer) As String
        Dim tk As TSqlParserToken = tokens(i)
        Dim text As String = tk.Text
        Select Case tk.TokenType
            Case TSqlTokenType.WhiteSpace, TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment
                Return " "
            Case TSqlTokenType.Semicolon
                Return " "
            Case TSqlTokenType.QuotedIdentifier
                If text.StartsWith("[") Then Return """" & text.Substring(1, text.Length - 2).Replace("]]", "]").Replace("""", """""") & """"
                Return text
            Case TSqlTokenType.UnicodeStringLiteral, TSqlTokenType.AsciiStringLiteral
                If text.StartsWith("N") OrElse text.StartsWith("n") Then text = text.Substring(1)
                Dim value As String = text.Substring(1, text.Length - 2).Replace("''", "'")
                ' Any string literal that reads as a date is rewritten to the stored date form,
                ' even when it goes into a char column. SQL Server would keep the text as written.
                Dim d As String = NormalizeDate(value)
                If d IsNot Nothing Then Return "'" & d & "'"
                Return text
            Case TSqlTokenType.Variable
                Return text.ToLower()
            Case TSqlTokenType.Insert
                Dim nx As TSqlParserToken = NextToken(i)
                If nx IsNot Nothing AndAlso nx.TokenType <> TSqlTokenType.Into Then Return "INSERT INTO"
            Case TSqlTokenType.Delete
                Dim nx As TSqlParserToken = NextToken(i)
                If nx IsNot Nothing AndAlso nx.TokenType <> TSqlTokenType.From Then Return "DELETE FROM"
        End Select
        Return text
    End Function

    Private Function Special(ByVal f As TSqlFragment) As String
        If TypeOf f Is BinaryExpression Then
            Dim b As BinaryExpression = CType(f, BinaryExpression)
            Return "tsql_add(" & T(b.FirstExpression) & ", " & T(b.SecondExpression) & ")"
        ElseIf TypeOf f Is LeftFunctionCall Then
            Dim l As LeftFunctionCall = CType(f, LeftFunctionCall)
            Return "substr(" & T(l.Parameters(0)) & ", 1, " & T(l.Parameters(1)) & ")"
        ElseIf TypeOf f Is ConvertCall Then
            Dim c As ConvertCall = CType(f, ConvertCall)
            Return "tsql_convert('" & TypeText(c.DataType) & "', " & T(c.Parameter) & ", " & If(c.Style Is Nothing, "NULL", T(c.Style)) & ")"
        ElseIf TypeOf f Is FunctionCall Then
            Return CallText(CType(f, FunctionCall))
        ElseIf TypeOf f Is SelectScalarExpression Then
            Dim e As SelectScalarExpression = CType(f, SelectScalarExpression)
            Return T(e.Expression) & " AS """ & e.ColumnName.Value & """"
        ElseIf TypeOf f Is DeleteSpecification Then
            Dim d As DeleteSpecification = CType(f, DeleteSpecification)
            Dim target As String = CType(d.Target, NamedTableReference).SchemaObject.BaseIdentifier.Value
            Return "DELETE FROM """ & target & """ WHERE rowid IN (SELECT """ & target & """.rowid " & T(d.FromClause) & If(d.WhereClause Is Nothing, "", " " & T(d.WhereClause)) & ")"
        ElseIf TypeOf f Is QualifiedJoin Then
            Dim j As QualifiedJoin = CType(f, QualifiedJoin)
            Dim kind As String = Choose(CInt(j.QualifiedJoinType) + 1, "INNER JOIN", "LEFT OUTER JOIN", "RIGHT OUTER JOIN", "FULL OUTER JOIN").ToString()
            Return T(j.FirstTableReference) & " " & kind & " (" & T(j.SecondTableReference) & ") ON " & T(j.SearchCondition)
        End If
        Return T(f)
    End Function

    Private Function CallText(ByVal fc As FunctionCall) As String
        Dim name As String = fc.FunctionName.Value.ToUpper()
        Dim args As List(Of String) = fc.Parameters.Select(Function(p) T(p)).ToList()
        Select Case name
            Case "COUNT"
                If TypeOf fc.Parameters(0) Is ColumnReferenceExpression AndAlso CType(fc.Parameters(0), ColumnReferenceExpression).ColumnType = ColumnType.Wildcard Then Return "count(*)"
                Return "count(" & args(0) & ")"
            Case "SUM", "MIN", "MAX"
                Return LCase(name) & "(" & args(0) & ")"
            Case "ISNULL" : Return "ifnull(" & String.Join(", ", args) & ")"
        End Select
        Return "tsql_" & LCase(name) & "(" & String.Join(", ", args) & ")"
    End Function

    Public Shared Function TypeText(ByVal dt As DataTypeReference) As String
        If dt Is Nothing Then Return "sql_variant"
        Dim name As String = dt.Name.BaseIdentifier.Value.ToLower()
        Dim p = TryCast(dt, ParameterizedDataTypeReference)
        If p IsNot Nothing AndAlso p.Parameters.Count > 0 Then name &= "(" & String.Join(",", p.Parameters.Select(Function(x) If(TypeOf x Is MaxLiteral, "max", x.Value))) & ")"
        Return name
    End Function

    Private Sub CreateTable(ByVal ct As CreateTableStatement)
        Dim parts As New List(Of String)
        For Each cd In ct.Definition.ColumnDefinitions
            Dim typ As String = TypeText(cd.DataType)
            Dim line As String = """" & cd.ColumnIdentifier.Value & """ " & typ
            If Regex.IsMatch(typ, "char|text") Then line &= " COLLATE NOCASE"
            If cd.DefaultConstraint IsNot Nothing Then line &= " DEFAULT (" & T(cd.DefaultConstraint.Expression) & ")"
            For Each c In cd.Constraints
                If TypeOf c Is NullableConstraintDefinition Then
                    If Not CType(c, NullableConstraintDefinition).Nullable Then line &= " NOT NULL"
                ElseIf TypeOf c Is UniqueConstraintDefinition Then
                    line &= If(CType(c, UniqueConstraintDefinition).IsPrimaryKey, " PRIMARY KEY", " UNIQUE")
                ElseIf TypeOf c Is ForeignKeyConstraintDefinition Then
                    Dim fk As ForeignKeyConstraintDefinition = CType(c, ForeignKeyConstraintDefinition)
                    line &= " REFERENCES """ & fk.ReferenceTableName.BaseIdentifier.Value & """(" & Names(fk.ReferencedTableColumns) & ")" & Cascade(fk)
                End If
            Next
            parts.Add(line)
        Next
        For Each c In ct.Definition.TableConstraints
            If TypeOf c Is UniqueConstraintDefinition Then
                Dim u As UniqueConstraintDefinition = CType(c, UniqueConstraintDefinition)
                parts.Add(If(u.IsPrimaryKey, "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", u.Columns.Select(Function(x) """" & x.Column.MultiPartIdentifier.Identifiers.Last().Value & """")) & ")")
            ElseIf TypeOf c Is ForeignKeyConstraintDefinition Then
                Dim fk As ForeignKeyConstraintDefinition = CType(c, ForeignKeyConstraintDefinition)
                parts.Add("FOREIGN KEY (" & Names(fk.Columns) & ") REFERENCES """ & fk.ReferenceTableName.BaseIdentifier.Value & """(" & Names(fk.ReferencedTableColumns) & ")" & Cascade(fk))
            ElseIf TypeOf c Is CheckConstraintDefinition Then
                parts.Add("CHECK (" & T(CType(c, CheckConstraintDefinition).CheckCondition) & ")")
            End If
        Next
        Dim table As String = ct.SchemaObjectName.BaseIdentifier.Value
        Try
            Command("CREATE TABLE """ & table & """ (" & String.Join(", ", parts) & ")", Nothing).ExecuteNonQuery()
        Catch ex As SqliteException
            Throw ToSqlError(ex)
        End Try
        ' A decimal column stores its value rounded to its scale, half away from zero.
        Dim scaled As List(Of String) = ct.Definition.ColumnDefinitions.Where(Function(cd) Regex.IsMatch(TypeText(cd.DataType), "^(decimal|numeric)")) _
            .Select(Function(cd) """" & cd.ColumnIdentifier.Value & """ = tsql_scale(""" & cd.ColumnIdentifier.Value & """, " & FromDeclared(TypeText(cd.DataType)).Scale & ")").ToList()
        For Each ev In If(scaled.Count = 0, New String() {}, New String() {"INSERT", "UPDATE"})
            Command("CREATE TRIGGER ""__" & table & "_" & ev & """ AFTER " & ev & " ON """ & table & """ BEGIN UPDATE """ & table & """ SET " & String.Join(", ", scaled) & " WHERE rowid = NEW.rowid; END", Nothing).ExecuteNonQuery()
        Next
        schema = Nothing
    End Sub

    Private Shared Function Names(ByVal ids As IList(Of Identifier)) As String
        Return String.Join(", ", ids.Select(Function(x) """" & x.Value & """"))
    End Function

    Private Shared Function Cascade(ByVal fk As ForeignKeyConstraintDefinition) As String
        Return If(fk.DeleteAction = DeleteUpdateAction.Cascade, " ON DELETE CASCADE", "") & If(fk.UpdateAction = DeleteUpdateAction.Cascade, " ON UPDATE CASCADE", "")
    End Function

#End Region

#Region "Databases"

    Public Shared Function DatabaseFile(ByVal name As String) As String
        Return Path.Combine(Program.DataFolder, name & ".db")
    End Function

    Public Shared Function DatabaseName(ByVal name As String) As String
        For Each f In Directory.GetFiles(Program.DataFolder, "*.db")
            Dim n As String = Path.GetFileNameWithoutExtension(f)
            If String.Equals(n, name, StringComparison.OrdinalIgnoreCase) Then Return n
        Next
        Return Nothing
    End Function

    Public Shared Function DatabaseExists(ByVal name As String) As Boolean
        Return DatabaseName(name) IsNot Nothing
    End Function

    Public Shared Function OpenDatabase(ByVal name As String) As SqliteConnection
        Dim file As String = DatabaseFile(If(DatabaseName(name), name))
        Dim c As New SqliteConnection("Data Source=" & file & ";Pooling=False;Default Timeout=30")
        c.Open()
        Functions.Register(c)
        Using cmd As SqliteCommand = c.CreateCommand()
            cmd.CommandText = "PRAGMA foreign_keys = ON; CREATE TABLE IF NOT EXISTS __procs(name TEXT PRIMARY KEY, body TEXT)"
            cmd.ExecuteNonQuery()
        End Using
        Return c
    End Function

    Private Sub CreateDatabase(ByVal name As String)
        If DatabaseExists(name) Then Throw New SqlError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        OpenDatabase(name).Close()
    End Sub

    Private Shared Function DiskPath(ByVal p As String) As String
        p = p.Replace("\"c, "/"c)
        If Regex.IsMatch(p, "^[A-Za-z]:/") Then p = p.Substring(3)
        Return If(Path.IsPathRooted(p), p, Path.Combine(Program.DataFolder, p))
    End Function

    Private Sub Backup(ByVal db As String, ByVal file As String)
        If Not DatabaseExists(db) Then Throw New SqlError(911, "Database '" & db & "' does not exist. Make sure that the name is entered correctly.")
        Dim target As String = DiskPath(file)
        ' An existing backup file is replaced. SQL Server's BACKUP by default appends a new backup
        ' set to existing media.
        If IO.File.Exists(target) Then IO.File.Delete(target)
        Try
            Using src As SqliteConnection = OpenDatabase(db), dst As New SqliteConnection("Data Source=" & target & ";Pooling=False")
                dst.Open()
                src.BackupDatabase(dst)
            End Using
        Catch ex As SqliteException
            Throw New SqlError(3201, "Cannot open backup device '" & file & "'. Operating system error 3(The system cannot find the path specified.).")
        End Try
        w.Message(&HAB, 3014, 0, "BACKUP DATABASE successfully processed.")
    End Sub

    Private Sub Restore(ByVal db As String, ByVal file As String)
        Dim source As String = DiskPath(file)
        If Not IO.File.Exists(source) Then Throw New SqlError(3201, "Cannot open backup device '" & file & "'. Operating system error 2(The system cannot find the file specified.).")
        SyncLock Program.Sessions
            If Program.Sessions.Any(Function(x) x IsNot s AndAlso x.Connected AndAlso String.Equals(x.Database, db, StringComparison.OrdinalIgnoreCase)) Then
                Throw New SqlError(3101, "Exclusive access could not be obtained because the database is in use.")
            End If
        End SyncLock
        Try
            Using src As New SqliteConnection("Data Source=" & source & ";Pooling=False;Mode=ReadOnly"), dst As SqliteConnection = OpenDatabase(db)
                src.Open()
                src.BackupDatabase(dst)
            End Using
        Catch ex As SqliteException
            Throw New SqlError(3241, "The media family on device '" & file & "' is incorrectly formed. SQL Server cannot process this media family.")
        End Try
        w.Message(&HAB, 3014, 0, "RESTORE DATABASE successfully processed.")
    End Sub

    Private Sub Kill(ByVal spid As Integer)
        Dim target As Session
        SyncLock Program.Sessions
            target = Program.Sessions.FirstOrDefault(Function(x) x.Spid = spid)
        End SyncLock
        If target Is Nothing Then Throw New SqlError(6106, "Process ID " & spid & " is not an active process ID.")
        If target Is s Then Throw New SqlError(6104, "Cannot use KILL to kill your own process.")
        target.Kill()
        ' KILL waits up to five seconds for the session to leave Program.Sessions and then returns
        ' without error even if it is still there.
        Dim until As Date = Now.AddSeconds(5)
        Do While Now < until
            SyncLock Program.Sessions
                If Not Program.Sessions.Contains(target) Then Exit Do
            End SyncLock
            Threading.Thread.Sleep(20)
        Loop
    End Sub

#End Region

#Region "Values"

    Public Shared Function DateText(ByVal d As Date) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    Private Shared ReadOnly ymd As New Regex("^\s*(\d{4})[/.-](\d{1,2})[/.-](\d{1,2})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:\.(\d{1,7}))?)?\s*([AaPp][Mm])?)?\s*$")
    Private Shared ReadOnly mdy As New Regex("^\s*(\d{1,2})/(\d{1,2})/(\d{4})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:\.(\d{1,7}))?)?\s*([AaPp][Mm])?)?\s*$")

    ''' <summary>A string SQL Server would read as a date, in the stored form; Nothing otherwise.</summary>
    Public Shared Function NormalizeDate(ByVal v As String) As String
        Dim m As Match = ymd.Match(v)
        Dim y, mo, d As Integer
        If m.Success Then
            y = CInt(m.Groups(1).Value) : mo = CInt(m.Groups(2).Value) : d = CInt(m.Groups(3).Value)
        Else
            m = mdy.Match(v)
            If Not m.Success Then Return Nothing
            y = CInt(m.Groups(3).Value) : mo = CInt(m.Groups(1).Value) : d = CInt(m.Groups(2).Value)
        End If
        If mo < 1 OrElse mo > 12 OrElse d < 1 OrElse d > Date.DaysInMonth(y, mo) Then Return Nothing
        Dim r As New Date(y, mo, d)
        If m.Groups(4).Success Then
            Dim h As Integer = CInt(m.Groups(4).Value)
            If m.Groups(8).Success Then
                If m.Groups(8).Value.ToUpper() = "PM" AndAlso h < 12 Then h += 12
                If m.Groups(8).Value.ToUpper() = "AM" AndAlso h = 12 Then h = 0
            End If
            r = r.AddHours(h).AddMinutes(CInt(m.Groups(5).Value))
            If m.Groups(6).Success Then r = r.AddSeconds(CInt(m.Groups(6).Value))
            If m.Groups(7).Success Then r = r.AddMilliseconds(CInt(m.Groups(7).Value.PadRight(3, "0"c).Substring(0, 3)))
        End If
        Return DateText(r)
    End Function

    Public Shared Function ToDate(ByVal v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        If TypeOf v Is Date Then Return v
        If TypeOf v Is Long OrElse TypeOf v Is Double Then Return New Date(1900, 1, 1).AddDays(CDbl(v))
        Dim n As String = NormalizeDate(CStr(v))
        If n Is Nothing Then Return Nothing
        Return Date.ParseExact(n, "yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ToNumber(ByVal v As Object) As Object
        If TypeOf v Is Long OrElse TypeOf v Is Double Then Return v
        If TypeOf v Is String Then
            Dim dbl As Double
            If Double.TryParse(CStr(v), NumberStyles.Float, CultureInfo.InvariantCulture, dbl) Then
                If dbl = Math.Floor(dbl) AndAlso Math.Abs(dbl) < 9.0E+18 AndAlso Not CStr(v).Contains(".") Then Return CLng(dbl)
                Return dbl
            End If
            Throw New SqlError(245, "Conversion failed when converting the varchar value '" & CStr(v) & "' to data type int.")
        End If
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        Return Convert.ToDouble(v)
    End Function

    Public Shared Function ToText(ByVal v As Object) As String
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        If TypeOf v Is Double Then Return CDbl(v).ToString("0.############", CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return Encoding.Unicode.GetString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ToSqlite(ByVal v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is String Then
            Dim d As String = NormalizeDate(CStr(v))
            Return If(d, v)
        End If
        ' Decimal parameters are stored as Double, so digits beyond about fifteen significant
        ' figures are lost, which SQL Server's decimal keeps.
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Integer Then Return CLng(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        Return v
    End Function

    ''' <summary>A value assigned to a variable or parameter of the declared type.</summary>
    Public Shared Function Coerce(ByVal v As Object, ByVal type As String) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        Dim t As String = type.ToLower()
        If Regex.IsMatch(t, "^(int|bit)") Then
            Dim n As Object = ToNumber(v)
            Return If(TypeOf n Is Double, CLng(Math.Truncate(CDbl(n))), n)
        ElseIf t.StartsWith("decimal") Then
            Return Convert.ToDouble(ToNumber(v))
        ElseIf t.Contains("date") Then
            Dim d As Object = ToDate(v)
            Return If(d Is Nothing, Nothing, DateText(CDate(d)))
        ElseIf Regex.IsMatch(t, "char|text") Then
            Dim s As String = ToText(v)
            Dim m As Match = Regex.Match(t, "\((\d+)\)")
            If m.Success AndAlso s.Length > CInt(m.Groups(1).Value) Then s = s.Substring(0, CInt(m.Groups(1).Value))
            Return s
        End If
        Return v
    End Function

#End Region

End Class
