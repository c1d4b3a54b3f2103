''' <summary>
''' Holds server credentials and builds SQL Server connection strings from them, then uses those
''' strings to test, create, fill and restore databases and to set up a site folder. Every method
''' that talks to the server opens its own connection and closes it in a Finally block, or, in
''' SetMadaData, after the update. Create and restore connect to master, while AppendData and
''' SetMadaData connect to the named database. Failures inside a Try are shown in a message box and
''' reported as a False return rather than thrown. AuthMode, Server and, for SQL logins, LoginUser
''' and Password must be set before any other call.
''' </summary>
Public Class SQLHelper
    Private _authMode As Integer
    Private _server As String
    Private _loginUser As String
    Private _password As String

    ''' <summary>
    ''' A value of 1 selects Windows integrated security in GetConnectionString. Any other value,
    ''' including the default 0, selects a SQL login.
    ''' </summary>
    Public Property AuthMode() As Integer
        Get
            Return _authMode
        End Get
        Set(ByVal Value As Integer)
            _authMode = Value
        End Set
    End Property
    Public Property Server() As String
        Get
            Return _server
        End Get
        Set(ByVal Value As String)
            _server = Value
        End Set
    End Property
    Public Property LoginUser() As String
        Get
            Return _loginUser
        End Get
        Set(ByVal Value As String)
            _loginUser = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return _password
        End Get
        Set(ByVal Value As String)
            _password = Value
        End Set
    End Property

    ''' <summary>
    ''' With AuthMode 1 the user and password are ignored. Otherwise they are written into the
    ''' string as plain uid and pwd values.
    ''' </summary>
    Public Function GetConnectionString(ByVal dataBase As String) As String
        If AuthMode = 1 Then
            Return "data source=" & Server & "; " & _
                   "initial catalog=" & dataBase & "; " & _
                   "integrated security=SSPI; " & _
                   "persist security info=False;"
        Else
            Return "server=" & Server & "; " & _
                    "database=" & dataBase & "; " & _
                    "uid=" & LoginUser & "; " & _
                    "pwd=" & Password & ";"
        End If
    End Function

    ''' <summary>
    ''' Only opening the connection is attempted. Any exception becomes a message box and a False
    ''' return.
    ''' </summary>
    Public Function TestConnection(ByVal DataBase As String) As Boolean
        Dim strConnection As String = GetConnectionString(DataBase)
        Dim conn As New System.Data.SqlClient.SqlConnection(strConnection)
        Dim result As Boolean = False

        Try
            conn.Open()
            result = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            conn.Close()
        End Try
        Return result

    End Function

    Public Function TestConnection() As Boolean
        ' Defaults to master, which exists on every SQL Server instance.
        Return TestConnection("master")
    End Function

    Public Function CreateDataBase(ByVal installPath As String, ByVal strDataBase As String) As Boolean
        Dim result As Boolean = False
        Dim strConnection As String = GetConnectionString("master")
        Dim stSql As New System.Text.StringBuilder

        ' The name in brackets is a placeholder that the Replace call below swaps for the
        ' requested database name, both here and in the file names.
        stSql.Append("CREATE DATABASE [jalroNexEBS] ")
        stSql.Append("ON ")
        stSql.Append("( NAME = 'jalroNexEBS_Data', ")
        stSql.Append("   FILENAME = '@InstallPath\jalroNexEBS_Data.MDF', ")
        ' With no unit, SQL Server reads SIZE and FILEGROWTH as megabytes, the same as the log's
        ' explicit MB values.
        stSql.Append("   SIZE = 10, ")
        stSql.Append("   FILEGROWTH = 5 ) ")
        stSql.Append("LOG ON ")
        stSql.Append("( NAME = 'jalroNexEBS_Log', ")
        stSql.Append("   FILENAME = '@InstallPath\jalroNexEBS_Log.LDF', ")
        stSql.Append("   SIZE = 5MB, ")
        stSql.Append("   FILEGROWTH = 5MB ) ")

        ' Every occurrence of the template name is replaced, so a database named Shop gets files
        ' Shop_Data.MDF and Shop_Log.LDF; the install path goes in after, as it is.
        Dim strSql = stSql.ToString.Replace("jalroNexEBS", strDataBase).Replace("@InstallPath", Replace(installPath, "'", "''"))

        Dim conn As New System.Data.SqlClient.SqlConnection(strConnection)
        Dim cmdSql As New System.Data.SqlClient.SqlCommand(strSql, conn)
        Try
            conn.Open()
            cmdSql.ExecuteNonQuery()

            ' The same command and open connection are reused to list databases through
            ' sp_databases, confirming that the CREATE actually produced the database.
            cmdSql.CommandType = CommandType.StoredProcedure
            cmdSql.CommandText = "sp_databases"
            Dim rdr As System.Data.SqlClient.SqlDataReader = cmdSql.ExecuteReader()

            While rdr.Read()
                ' The first column of sp_databases is the database name. The result becomes True
                ' only on an exact match, and the loop stops at the first one.
                If rdr.GetString(0) = strDataBase Then result = True : Exit While
            End While
            rdr.Close()

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}" & vbCrLf & "請到資料庫管理工具中，將" & strDataBase & "資料庫刪除!!" & vbCrLf & "或是使用已存在資料庫", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            conn.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads a UTF-16 script from the startup folder. Each line holding only "GO" splits
    ''' batches.
    ''' </summary>
    Public Function AppendData(ByVal dataBase As String, ByVal fileName As String) As Boolean
        Dim result As Boolean = False
        Dim strConnection As String = GetConnectionString(dataBase)

        Dim filePath As String = Application.StartupPath & "\" & fileName

        ' The file is read as UTF-16 (Encoding.Unicode) and the byte-order-mark check is turned
        ' off, so it must be in that encoding.
        Dim objSR As New System.IO.StreamReader(filePath, System.Text.Encoding.Unicode, False)
        Dim stSql As String = objSR.ReadToEnd()
        objSR.Close()

        ' Multiline lets ^ and $ match at each line, so only lines holding nothing but GO act as
        ' separators. The match is case-sensitive, so a lowercase "go" stays inside its batch.
        Dim arrSql() As String = System.Text.RegularExpressions.Regex.Split(stSql, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline)

        Dim conn As New System.Data.SqlClient.SqlConnection(strConnection)
        Dim cmdSql As New System.Data.SqlClient.SqlCommand
        cmdSql.Connection = conn

        Try
            conn.Open()

            Dim i As Integer
            ' Batches run in order on one connection with no transaction. If one fails, the later
            ' batches are skipped, but earlier ones stay applied and the method returns False.
            For i = 0 To arrSql.Length - 1
                ' Blank pieces, such as the text after a trailing GO, are skipped.
                If arrSql(i).Trim.Length > 0 Then
                    cmdSql.CommandText = arrSql(i)
                    cmdSql.ExecuteNonQuery()
                End If
            Next
            result = True
        Catch sqlex As SqlClient.SqlException
            MessageBox.Show(sqlex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            conn.Close()
        End Try
        Return result
    End Function

    Public Function RestoreDataBase(ByVal dataBase As String, ByVal fileName As String) As Boolean
        Dim result As Boolean = False
        Dim strConnection As String = GetConnectionString("master")

        Dim filePath As String = Application.StartupPath & "\" & fileName

        Dim strSql = "RESTORE DATABASE [jalroNexEBS] FROM  DISK =@file " & _
                     "WITH REPLACE "
        ' A "]" in the name is doubled so it stays inside the bracketed identifier. The backup
        ' path itself is passed separately through the @file parameter.
        strSql = strSql.Replace("jalroNexEBS", Replace(dataBase, "]", "]]"))

        Dim conn As New System.Data.SqlClient.SqlConnection(strConnection)
        Dim cmdSql As New System.Data.SqlClient.SqlCommand(strSql, conn)
        ' The path is built from the application's startup folder, so fileName is relative to it.
        cmdSql.Parameters.AddWithValue("@file", filePath)
        Try
            conn.Open()
            cmdSql.ExecuteNonQuery()
            result = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            conn.Close()
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Drops the last path segment and returns the name of the one before it. For example,
    ''' "C:\Web\Site\App" becomes "C:\Web\Site", which gives "Site", and "C:\Web\Site\" gives "Site"
    ''' as well. The path needs at least one backslash, because otherwise Substring(0, -1) throws.
    ''' </summary>
    Private Function GetDeploymentServerUrl(ByVal path As String) As String
        Dim iPos As Integer
        Dim DirectoryName As String
        iPos = path.LastIndexOf("\")
        path = path.Substring(0, iPos)
        iPos = path.LastIndexOf("\")
        DirectoryName = path.Substring(iPos + 1) 'directory 2 above e.g. for typical configuration will be the name of your VS project
        Return DirectoryName
    End Function

    Private Sub ChangeFolderSettings(ByVal strFolderPath As String)
        ' The echoed "y" answers the prompt from CACLS. /E edits the existing access list instead
        ' of replacing it, /C continues past errors, and /G grants Change access to the named
        ' account.
        Dim strCACLStr As String = "cmd /c echo y| CACLS """ & strFolderPath & """" 'Using cacls to grant change permission
        Dim strCmd As String
        Dim objShell
        Dim objReturn

        objShell = CreateObject("WScript.Shell")
        strCmd = strCACLStr & " /E /C /G Users:C"
        ' Window style 0 hides the console. True makes each call wait for CACLS to finish before
        ' the next grant.
        objReturn = objShell.run(strCmd, 0, True)
        strCmd = strCACLStr & " /E /C /G ASPNET:C"
        objReturn = objShell.run(strCmd, 0, True)
        strCmd = strCACLStr & " /E /C /G Networkservice:C"
        objReturn = objShell.run(strCmd, 0, True)
        objReturn = Nothing
        objShell = Nothing

    End Sub

    Public Function SetMadaData(ByVal dataBase As String, ByVal filePath As String) As Boolean

        '*****************************************************************************
        ChangeFolderSettings(filePath & "\bin\jalroNex.Model.Helper.dll")
        '*****************************************************************************

        Dim strSql As String
        Dim cmdSql As System.Data.SqlClient.SqlCommand
        Dim iRowAffect As Integer

        Dim strConnection As String = GetConnectionString(dataBase)
        Dim conn As New System.Data.SqlClient.SqlConnection(strConnection)

        Dim strWebSitePath As String = filePath
        Dim strWebSiteDomain As String = GetDeploymentServerUrl(filePath)

        ' Both updates run as one batch. ExecuteNonQuery returns their combined row count, so the
        ' method returns True if either row exists.
        strSql = "UPDATE Message SET key_value=@webSitePath where keys='web_site_path'; " & _
                 "UPDATE Message SET key_value=@webSiteDomain where keys='web_site_domain'; "

        cmdSql = New System.Data.SqlClient.SqlCommand(strSql, conn)
        cmdSql.Parameters.AddWithValue("@webSitePath", strWebSitePath)
        cmdSql.Parameters.AddWithValue("@webSiteDomain", strWebSiteDomain)
        ' Unlike the copy step below, the open and update sit outside any Try, so a database error
        ' propagates to the caller.
        conn.Open()

        iRowAffect = cmdSql.ExecuteNonQuery()

        conn.Close()


        '*****************************************************************
        '複製
        '*****************************************************************
        Try
            Dim strIG As String = filePath & "\ig_common"
            Dim strIG2 As String = filePath

            If strIG2.EndsWith("\") Then strIG2 = strIG2.Substring(0, strIG2.Length - 1)
            ' Builds a sibling folder of filePath. For example, "C:\Web\App\" is trimmed to
            ' "C:\Web\App" and becomes "C:\Web\ig_common".
            strIG2 = strIG2.Substring(0, strIG2.LastIndexOf("\")) & "\ig_common"
            ' Copies only when the source exists and the target does not yet exist, so an existing
            ' target is never refreshed or merged.
            If System.IO.Directory.Exists(strIG) AndAlso Not System.IO.Directory.Exists(strIG2) Then
                System.IO.Directory.CreateDirectory(strIG2)
                copyDirAndFile(strIG, strIG2)
            End If

            Dim strWC As String = filePath & "\webctrl_client"
            Dim strWC2 As String = filePath
            If strWC2.EndsWith("\") Then strWC2 = strWC2.Substring(0, strWC2.Length - 1)
            strWC2 = strWC2.Substring(0, strWC2.LastIndexOf("\")) & "\webctrl_client"
            If System.IO.Directory.Exists(strWC) AndAlso Not System.IO.Directory.Exists(strWC2) Then
                System.IO.Directory.CreateDirectory(strWC2)
                copyDirAndFile(strWC, strWC2)
            End If

        Catch ex As Exception
            ' Copy errors are shown and swallowed, so they do not change the return value, which
            ' depends only on the update.
            MsgBox(ex.Message)
        End Try
        '*****************************************************************

        Return (iRowAffect > 0)

    End Function

    ''' <summary>
    ''' The target folder must already exist. Subfolders are created and filled recursively before
    ''' the files at each level are copied, and existing files are overwritten.
    ''' </summary>
    Public Sub copyDirAndFile(ByVal source As String, ByVal target As String)

        For Each i As String In System.IO.Directory.GetDirectories(source)
            Dim folderName As String = "\" & System.IO.Path.GetFileName(i)
            System.IO.Directory.CreateDirectory(String.Format("{0}{1}", target, folderName))
            copyDirAndFile(String.Format("{0}{1}", source, folderName), String.Format("{0}{1}", target, folderName))
        Next

        For Each i As String In System.IO.Directory.GetFiles(source)
            Dim fileName As String = "\" & System.IO.Path.GetFileName(i)
            System.IO.File.Copy(i, String.Format("{0}{1}", target, fileName), True)
        Next

    End Sub

End Class
