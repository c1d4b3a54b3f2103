Option Strict Off
Option Explicit On
Imports System.Text
Imports SBPDAL
Imports System.Data.SqlClient

''' <summary>
''' Supplies report data for user lists (SY210) and user program permissions (SY230).
''' </summary>
Public Class SYReport
    Inherits DataObject
    ''' <summary>
    ''' Rebuilt for the chosen report on each CreateDataSet call, this adapter carries that report's
    ''' select command and its parameters, and it fills the DataSet that call returns.
    ''' </summary>
    Private sdaSY As SqlDataAdapter
    ''' <summary>
    ''' With no BegID set, the empty lower bound admits every non-empty UserID, because an empty
    ''' string sorts before any other string.
    ''' </summary>
    Private mStrBegID As String = ""
    ''' <summary>
    ''' With no EndID set, the upper bound Chr(255) lets every UserID that sorts below it
    ''' through.
    ''' </summary>
    Private mStrEndID As String = Chr(255)
    Private mStrName As String
    Private mStrBegModuleID As String = ""
    Private mStrEndModuleID As String = ""
    Private mStrModuleName As String
    ''' <summary>
    ''' The properties are write-only, so callers set only the filters they need and then call
    ''' CreateDataSet, which reads the fields as it builds the query. Values stay set across later
    ''' calls on the same instance.
    ''' </summary>
    WriteOnly Property BegID() As String
        Set(ByVal value As String)
            mStrBegID = value
        End Set
    End Property
    ''' <summary>
    ''' For example, entering "AB" stores "AB" &amp; Chr(255), so "AB01" lies at or below the bound
    ''' and is included.
    ''' </summary>
    WriteOnly Property EndID() As String
        Set(ByVal value As String)
            ' Chr(255) extends the upper bound past IDs that begin with the entered value.
            mStrEndID = value & Chr(255)
        End Set
    End Property
    WriteOnly Property UserName() As String
        Set(ByVal value As String)
            mStrName = value
        End Set
    End Property
    WriteOnly Property BegModuleID() As String
        Set(ByVal value As String)
            mStrBegModuleID = value
        End Set
    End Property
    WriteOnly Property EndModuleID() As String
        Set(ByVal value As String)
            mStrEndModuleID = value
        End Set
    End Property
    WriteOnly Property ModuleName() As String
        Set(ByVal value As String)
            mStrModuleName = value
        End Set
    End Property
    ''' <summary>
    ''' The method builds a parameterized SELECT for the given report code and fills one table with
    ''' the rows that pass the filters. Filter values reach SQL Server only as parameter values and
    ''' are never spliced into the query text.
    ''' </summary>
    Public Function CreateDataSet(ByVal strReportName As String) As DataSet
        Dim inDS As New DataSet()
        Dim objStrBuilder As New StringBuilder()
        Dim strTable As String
        Try
            objStrBuilder.Remove(0, objStrBuilder.Length)
            Dim sbWhere As String = ""
            Select Case strReportName
                Case "SY210"
                    strTable = "Users"
                    objStrBuilder.Append("SELECT UserID, UserName, PasswordCode FROM Users ")
                    objStrBuilder.Append("WHERE UserID>=@BegID And UserID<=@EndID ")
                    ' mStrName starts as Nothing, and in VB Nothing equals "", so the name
                    ' filter is skipped until a name is given.
                    If mStrName <> "" Then
                        objStrBuilder.Append("AND UserName LIKE @UserName ")
                    End If

                    objStrBuilder.Append("ORDER BY UserID;")

                    ' Fill opens and closes its own connection, built from the ConnectionString
                    ' value, so no connection is left open between calls.
                    sdaSY = New SqlDataAdapter(objStrBuilder.ToString, ConnectionString)
                    With sdaSY.SelectCommand
                        ' All three parameters are added whether or not the name clause was
                        ' appended, and a parameter the query text never references is not used.
                        .Parameters.Add("@BegID", SqlDbType.VarChar, 10)
                        .Parameters.Add("@EndID", SqlDbType.VarChar, 10)
                        .Parameters.Add("@UserName", SqlDbType.VarChar, 20)
                        .Parameters("@BegID").Value = mStrBegID
                        .Parameters("@EndID").Value = mStrEndID
                        ' Contains match on the user name; an empty name gives "%%".
                        .Parameters("@UserName").Value = "%" + mStrName + "%"
                    End With
                Case "SY230"
                    strTable = "UserAuthority"
                    ' Each row is one UserAuthority entry, joined with the names of its program,
                    ' user and module. The inner joins drop any entry that has no match in
                    ' Programs, Users or Modules.
                    objStrBuilder.Append("SELECT Modules.ModuleID, Modules.ModuleName,UserAuthority.UserID, UserAuthority.ProgramID, UserAuthority.Running, Programs.ProgramName, Users.UserName ")
                    objStrBuilder.Append("FROM UserAuthority INNER JOIN Programs ON UserAuthority.ProgramID = Programs.ProgramID ")
                    objStrBuilder.Append("INNER JOIN Users ON UserAuthority.UserID  = Users.UserID ")
                    ' A program belongs to the module whose ModuleID equals the first two
                    ' characters of its ProgramID.
                    objStrBuilder.Append("INNER JOIN Modules ON Left(UserAuthority.ProgramID,2) = Modules.ModuleID ")
                    ' UserID is qualified with its table because Users, which is joined in, also
                    ' has a UserID column.
                    objStrBuilder.Append("WHERE UserAuthority.UserID>=@BegID And UserAuthority.UserID<=@EndID ")
                    If mStrName <> "" Then
                        objStrBuilder.Append("AND UserName LIKE @UserName ")
                    End If
                    ' The module ID bounds are added only when set, so an unset bound leaves
                    ' that side open.
                    If mStrBegModuleID <> "" Then
                        objStrBuilder.Append("AND ModuleID>=@BegModuleID ")
                    End If
                    If mStrEndModuleID <> "" Then
                        objStrBuilder.Append("AND ModuleID<=@EndModuleID ")
                    End If
                    If mStrModuleName <> "" Then
                        objStrBuilder.Append("AND ModuleName LIKE @ModuleName ")
                    End If
                    ' Sorting by user keeps each user's program permissions together in the
                    ' report.
                    objStrBuilder.Append("ORDER BY UserAuthority.UserID;")
                    sdaSY = New SqlDataAdapter(objStrBuilder.ToString, ConnectionString)
                    With sdaSY.SelectCommand
                        .Parameters.Add("@BegID", SqlDbType.VarChar, 10)
                        .Parameters.Add("@EndID", SqlDbType.VarChar, 10)
                        .Parameters.Add("@UserName", SqlDbType.VarChar, 20)
                        .Parameters.Add("@BegModuleID", SqlDbType.VarChar, 10)
                        .Parameters.Add("@EndModuleID", SqlDbType.VarChar, 10)
                        .Parameters.Add("@ModuleName", SqlDbType.VarChar, 30)
                        .Parameters("@BegID").Value = mStrBegID
                        .Parameters("@EndID").Value = mStrEndID
                        .Parameters("@UserName").Value = "%" + mStrName + "%"
                        .Parameters("@BegModuleID").Value = mStrBegModuleID
                        .Parameters("@EndModuleID").Value = mStrEndModuleID
                        ' For example, a module name of "Sys" becomes "%Sys%", which matches any
                        ' module name that contains "Sys".
                        .Parameters("@ModuleName").Value = "%" + mStrModuleName + "%"
                    End With

            End Select
            ' The table takes the name "Users" or "UserAuthority", matching the main source table
            ' of the chosen report.
            sdaSY.Fill(inDS, strTable)
        Catch SqlEx As SqlException
            Dim strErrmsg As String = SqlEx.Message
            ' A bare Throw rethrows the same SqlException with its original stack trace, so the
            ' caller sees the database error unchanged.
            Throw
        End Try
        ' When the query matches nothing, the returned DataSet still holds the named table, with
        ' its columns but no rows.
        Return inDS
    End Function

End Class
