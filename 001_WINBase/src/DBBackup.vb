Imports System
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
''' <summary>
''' Manages a SQL Server database for the application: it builds connection strings from the server
''' and login properties, creates a database, runs script files into it, and backs it up to and
''' restores it from disk. A backup with a password is taken as a native backup first. A 50-byte
''' padded password header is then put in front of it, and the whole file is encrypted with Triple
''' DES. Restore reverses these steps and rejects the file if the decrypted header does not match.
''' Set AuthMode, Server and, for SQL logins, LoginUser and Password before calling any method that
''' opens a SqlConnection, since each builds it from them. Restore reports a wrong password as -1,
''' and a failed RESTORE as -2 with its text in ErrorMsg.
''' </summary>
Public Class DBBackup
    ''' <summary>
    ''' Selects the connection style in GetConnectionString: 1 means Windows integrated security,
    ''' and any other value means a SQL login using LoginUser and Password.
    ''' </summary>
    Dim _authMode As Int32
    Dim _server As String
    Dim _loginUser As String
    Dim _password As String
    ''' <summary>
    ''' Set only by RestoreDataBase when the RESTORE command fails; a later successful restore does
    ''' not clear it.
    ''' </summary>
    Dim _ErrorMsg As String

    Public Property AuthMode() As Int32
        Get
            Return _authMode
        End Get
        Set(ByVal Value As Int32)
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

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Builds a connection string for the named catalog; the server-level operations here (CREATE,
    ''' BACKUP, RESTORE, session listing) pass master.
    ''' </summary>
    Public Function GetConnectionString(ByVal dataBase As String) As String
        If AuthMode = 1 Then
            'Windows Authentication Mode
            Return _
                "data source=" & Server & "; " & _
                "initial catalog=" & dataBase & "; " & _
                "integrated security=SSPI; " & _
                "persist security info=False;"

        End If

        '   MixMode Authentication Mode
        Return _
            "server=" & Server & "; " & _
            "database=" & dataBase & "; " & _
            "uid=" & LoginUser & "; " & _
            "pwd=" & Password & ";"

    End Function

    ''' <summary>
    ''' Returns True when Open succeeds; a failed connection surfaces as the exception from Open,
    ''' which is not caught here.
    ''' </summary>
    Public Function TestConnection(ByVal DataBase As String) As Boolean
        Dim connStr As String
        connStr = GetConnectionString(DataBase)
        Dim conn As SqlConnection
        conn = New SqlConnection(connStr)
        Dim rtn As Boolean = False
        conn.Open()
        rtn = True
        conn.Close()
        Return rtn
    End Function

    ''' <summary>
    ''' Checks only the server and credentials, using master, which exists on every SQL Server
    ''' instance.
    ''' </summary>
    Public Function TestConnection() As Boolean
        Return TestConnection("master")
    End Function

    ''' <summary>
    ''' Creates a database with one data file and one log file under installPath, then confirms the
    ''' database exists by listing databases; on any error it shows a message box and returns False.
    ''' </summary>
    Public Function CreateDataBase(ByVal installPath As String, ByVal strDataBase As String) As Boolean
        Dim strBase As String
        Dim connStr As String
        connStr = GetConnectionString("master")
        Dim result As Boolean
        Dim strSQL As New System.Text.StringBuilder
        strSQL.Append("CREATE DATABASE [jalroNexEBS] ")
        strSQL.Append("ON ")
        strSQL.Append("( NAME = 'jalroNexEBS_Data', ")
        strSQL.Append("   FILENAME = '@InstallPath\jalroNexEBS_Data.MDF', ")
        strSQL.Append("   SIZE = 10, ")
        strSQL.Append("   FILEGROWTH = 5 ) ")
        strSQL.Append("LOG ON ")
        strSQL.Append("( NAME = 'jalroNexEBS_Log', ")
        strSQL.Append("   FILENAME = '@InstallPath\jalroNexEBS_Log.LDF', ")
        strSQL.Append("   SIZE = 5MB, ")
        strSQL.Append("   FILEGROWTH = 5MB ) ")
        ' The bracketed token is replaced first, with ] doubled for an identifier, and only then
        ' the bare occurrences inside the quoted NAME and FILENAME literals, with ' doubled; in
        ' the other order the bracket match would find nothing. For Sales this gives [Sales] with
        ' files Sales_Data.MDF and Sales_Log.LDF in installPath.
        strBase = strSQL.ToString.Replace("[jalroNexEBS]", "[" & strDataBase.Replace("]", "]]") & "]").Replace("jalroNexEBS", strDataBase.Replace("'", "''")).Replace("@InstallPath", installPath.Replace("'", "''"))
        Dim conn As SqlConnection
        conn = New SqlConnection(connStr)

        Dim cmd As SqlCommand
        cmd = New SqlCommand(strBase, conn)

        result = False
        Try
            conn.Open()

            cmd.ExecuteNonQuery()

            Dim reader As SqlDataReader
            ' The same command object is reused; switched to a stored procedure it runs
            ' sp_databases, whose first column is each database name.
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "sp_databases"

            reader = cmd.ExecuteReader()
            While reader.Read()
                If reader.GetString(0) = strDataBase Then
                    result = True
                    Exit While
                End If
            End While
            reader.Close()
        Catch ex As System.Exception
            ' Failures are shown to the user rather than rethrown, so result stays False.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            conn.Close()
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Runs a SQL script from the application's startup folder against the given database, one
    ''' batch at a time on a single open connection.
    ''' </summary>
    Public Function AppendData(ByVal dataBase As String, ByVal fileName As String) As Boolean
        Dim sql As String = Application.StartupPath & "\" & fileName

        Dim sReader As StreamReader
        ' The file is read as UTF-16 little-endian (Encoding.Unicode), so the script must be saved
        ' in that encoding.
        sReader = New StreamReader(sql, System.Text.Encoding.Unicode, False)
        Dim sbBuffer As String = sReader.ReadToEnd()
        sReader.Close()

        ' Batches are separated by lines holding only GO.
        Dim sSp As String() = System.Text.RegularExpressions.Regex.Split(sbBuffer, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline)

        Dim i As Int32

        Dim connStr As String
        connStr = GetConnectionString(dataBase)
        Dim cmd As SqlCommand
        cmd = New SqlCommand
        Dim conn As SqlConnection
        conn = New SqlConnection(connStr)
        cmd.Connection = conn
        Dim result As Boolean
        result = False
        Try
            conn.Open()
            For i = 0 To sSp.Length - 1

                ' Splitting leaves empty or whitespace-only pieces, such as the one after a
                ' trailing GO; these are skipped.
                If sSp(i).Trim.Length > 0 Then
                    cmd.CommandText = sSp(i)
                    ' Batches run in file order without a transaction, so when one fails, those
                    ' before it stay applied and the rest are not run.
                    cmd.ExecuteNonQuery()
                End If
            Next
            result = True
        Catch myEx As SqlException
            MessageBox.Show(myEx.Message(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            conn.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' fileName is ByRef and is set to the final .HDB path when a password is used; the Password
    ''' parameter is the file password and hides the connection property of the same name.
    ''' </summary>
    Public Function BackupDataBase(ByVal dataBase As String, ByRef fileName As String, ByVal EnablePassword As Boolean, ByVal Password As String) As Boolean
        Dim FileNameHDB As String
        FileNameHDB = fileName
        Dim fInfo As FileInfo
        fInfo = New FileInfo(fileName)
        ' The extension test is case-sensitive, so data.hdb becomes data.hdb.HDB.
        If fInfo.Extension <> ".HDB" Then
            FileNameHDB = FileNameHDB + ".HDB"
        End If

        'Backup DataBase File
        If File.Exists(FileNameHDB) Then
            ' An earlier file at the target path is removed so that BACKUP starts a new file
            ' instead of appending to it.
            File.Delete(FileNameHDB)
        End If

        Dim connStr As String
        connStr = GetConnectionString("master")
        Dim result As Boolean
        Dim file1 As String

        If EnablePassword = True Then
            ' With a password the native backup goes to an intermediate file built from the
            ' original name, for example data.HDB.DMP.
            file1 = fileName & ".DMP"
        Else
            file1 = FileNameHDB
        End If

        Dim cmd As String
        cmd = "BACKUP DATABASE @dataBase TO DISK = @file "

        Dim conn As SqlConnection
        conn = New SqlConnection(connStr)

        Dim command As SqlCommand
        command = New SqlCommand(cmd, conn)
        command.Parameters.AddWithValue("@dataBase", dataBase)
        command.Parameters.AddWithValue("@file", file1)

        result = False
        conn.Open()
        ' Errors from Open or BACKUP are not caught and reach the caller, so reaching the next
        ' line means the backup succeeded.
        command.ExecuteNonQuery()
        result = True
        conn.Close()
        ' The .DMP backup gets the password header in a .TEMP file, the .DMP is deleted, the .TEMP
        ' is encrypted into the .HDB and then deleted, leaving only the .HDB.
        If EnablePassword Then
            If result Then
                Dim temp As String
                temp = file1 + ".TEMP"
                SetPassword(file1, temp, Password)
                File.Delete(file1)
                fileName = FileNameHDB
                EncFile(temp, fileName)
                File.Delete(temp)
            Else
                File.Delete(file1)
            End If
        End If
        Return result
    End Function


    ''' <summary>
    ''' Kills every session that sp_who reports in the given database, so RESTORE can take exclusive
    ''' use of it.
    ''' </summary>
    Private Sub ClearSession(ByVal dataBase As String)
        Dim conn As SqlConnection
        conn = New SqlConnection(GetConnectionString("master"))

        Dim myCommand As SqlCommand
        myCommand = New SqlCommand("sp_who", conn)
        myCommand.CommandType = CommandType.StoredProcedure
        Dim da As SqlDataAdapter
        da = New SqlDataAdapter(myCommand)
        Dim dsUsers As DataTable
        dsUsers = New DataTable


        ' Fill opens and closes the connection itself; it is opened explicitly only for the KILL
        ' commands.
        da.Fill(dsUsers)
        Dim usersView As DataView
        usersView = dsUsers.DefaultView
        ' Sorting on dbname is what lets FindRows look rows up by database name.
        usersView.Sort = "dbname"
        Dim rowArr As DataRowView()
        rowArr = usersView.FindRows(dataBase)
        If rowArr.Length > 0 Then
            conn.Open()
            Dim cmds As SqlCommand
            cmds = New SqlCommand("KILL", conn)
            Dim j As Integer
            Dim str As String
            For j = 0 To rowArr.Length - 1
                ' Column 0 of sp_who is the session id that KILL takes; this connection is on
                ' master, so it is not among the rows unless dataBase is master.
                str = rowArr(j).Item(0).ToString
                cmds.CommandText = "KILL " & str
                cmds.ExecuteNonQuery()
            Next
            conn.Close()
        End If

    End Sub

    ''' <summary>
    ''' Restores from a file written by BackupDataBase and returns 1 on success.
    ''' </summary>
    Public Function RestoreDataBase(ByVal dataBase As String, ByVal FileName As String, ByVal EnablePassword As Boolean, ByVal Password As String) As Integer
        Dim temp As String
        If EnablePassword = True Then
            temp = FileName + ".TEMP"
            ' A wrong password returns before any session is killed.
            If Not DecFile(FileName, temp, Password) Then
                Return -1
            End If
        Else
            ' Without a password the given file is restored directly and is not deleted
            ' afterwards.
            temp = FileName
        End If
        ClearSession(dataBase)

        Dim connStr As String = GetConnectionString("master")



        Dim cmd As String
        cmd = "RESTORE DATABASE @dataBase FROM  DISK = @file " & _
                "WITH REPLACE "
        Dim conn As SqlConnection
        conn = New SqlConnection(connStr)

        Dim command As SqlCommand
        command = New SqlCommand(cmd, conn)
        command.Parameters.AddWithValue("@dataBase", dataBase)
        command.Parameters.AddWithValue("@file", temp)

        Dim result As Integer = 1
        Try
            conn.Open()

            command.ExecuteNonQuery()
        Catch ex As System.Exception
            _ErrorMsg = ex.Message

            result = -2
        Finally
            conn.Close()
            If EnablePassword = True Then
                ' Only the decrypted temporary copy is removed, whether or not the restore
                ' succeeded.
                File.Delete(temp)
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds a localhost URL from the last two folders of a path: for C:\inetpub\wwwroot\App it
    ''' returns the base followed by /wwwroot/App/. A path with no backslash makes Substring throw.
    ''' </summary>
    Private Function GetDeploymentServerUrl(ByVal path As String) As String
        Dim startPos As Int32, FolderName As String
        startPos = path.LastIndexOf("\")
        FolderName = path.Substring(startPos + 1)

        path = path.Substring(0, startPos)
        startPos = path.LastIndexOf("\")
        Dim rootPath As String
        rootPath = path.Substring(startPos + 1)

        Dim webServiceUrl As String
        webServiceUrl = "http://localhost"
        Return webServiceUrl & "/" & rootPath & "/" & FolderName & "/"
    End Function


    ''' <summary>
    ''' Stores the deployment folder, with a trailing backslash, and its derived URL in the MataDB
    ''' rows keyed DeploymentFilePath and DeploymentServerUrl.
    ''' </summary>
    Public Function SetMadaData(ByVal dataBase As String, ByVal filePath As String) As Boolean
        Dim cmd As String, count As Int32
        Dim connStr As String
        connStr = GetConnectionString(dataBase)

        Dim conn As New SqlConnection(connStr)

        Dim strDeploymentFilePath As String
        strDeploymentFilePath = filePath & "\"

        Dim strDeploymentServerUrl As String
        strDeploymentServerUrl = GetDeploymentServerUrl(filePath)

        cmd = "UPDATE MataDB SET DataValue=@deploymentFilePath where KeyID='DeploymentFilePath'; " & _
               "UPDATE MataDB SET DataValue=@deploymentServerUrl where KeyID='DeploymentServerUrl'; "

        Dim command As SqlCommand
        command = New SqlCommand(cmd, conn)
        command.Parameters.AddWithValue("@deploymentFilePath", strDeploymentFilePath)
        command.Parameters.AddWithValue("@deploymentServerUrl", strDeploymentServerUrl)
        conn.Open()
        count = command.ExecuteNonQuery()
        conn.Close()
        ' ExecuteNonQuery sums the rows affected by both UPDATEs, so the result is True if at
        ' least one of the two keys exists.
        Return count > 0

    End Function


    ''' <summary>
    ''' EncFile and DecFile both take their transform from here, so this fixed key and IV are what
    ''' make an encrypted backup readable again; changing either leaves existing files
    ''' undecryptable.
    ''' </summary>
    Private Function GetTripleDESCryptoServiceProvider() As TripleDESCryptoServiceProvider
        Dim ide As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
        With ide
            .Key = System.Text.Encoding.ASCII.GetBytes("KEY_PLACEHOLDER_")
            .IV = System.Text.Encoding.ASCII.GetBytes("IV_PLACE")
        End With
        Return ide
    End Function

    ''' <summary>
    ''' Copies fin to tempFile behind a header made of the password's bytes in the system default
    ''' encoding, padded with | to 50 bytes.
    ''' </summary>
    Private Sub SetPassword(ByVal fin As String, ByVal tempFile As String, ByVal password As String)

        ' The password is padded with "|" to a 50-byte header.
        For i As Integer = System.Text.Encoding.Default.GetByteCount(password) + 1 To 50
            ' For a 6-byte password the loop runs from 7 to 50 and appends 44 bars; a password of
            ' 50 or more bytes gets none.
            password += "|"
        Next


        Dim bpassword() As Byte
        bpassword = System.Text.Encoding.Default.GetBytes(password)
        Dim oneByte As Byte
        Dim binw2 As BinaryWriter
        binw2 = New BinaryWriter(File.OpenWrite(tempFile))
        binw2.Seek(0, SeekOrigin.Begin)
        binw2.Write(bpassword)
        Dim binr1 As BinaryReader
        binr1 = New BinaryReader(File.OpenRead(fin))
        Try
            ' The copy ends when ReadByte throws at the end of fin; the empty Catch absorbs that
            ' and any other error.
            While 1 = 1
                oneByte = binr1.ReadByte()
                binw2.Write(oneByte)
            End While
        Catch ex As Exception

        End Try

        binr1.Close()
        binw2.Close()
    End Sub


    Private Sub EncFile(ByVal fin As String, ByVal feout As String)
        '  将文件fin加密成文件feout
        '   des是对称加密方法，所以加密和解密用的密钥是相同的
        Dim ide As TripleDESCryptoServiceProvider = GetTripleDESCryptoServiceProvider()

        Dim ct As ICryptoTransform = ide.CreateEncryptor()
        Dim encStream As CryptoStream
        Dim oneByte As Byte
        Dim br As BinaryReader
        br = New BinaryReader(File.OpenRead(fin))
        Dim fos As FileStream
        fos = File.OpenWrite(feout)


        encStream = New CryptoStream(fos, ct, CryptoStreamMode.Write)
        '分次读入fin文件，写道encStream流单元
        Try
            While 1 = 1
                oneByte = br.ReadByte()
                encStream.WriteByte(oneByte)

            End While
        Catch
            ' The end of fin is reached when ReadByte throws; the Catch then writes the final
            ' padded block. Closing encStream also closes the output file.
            encStream.FlushFinalBlock()
            encStream.Flush()
        End Try
        encStream.Close()
        br.Close()
    End Sub

    ''' <summary>
    ''' Decrypts fin and checks its 50-byte header against Password; on a match it writes the
    ''' remaining bytes to fdout and returns True, otherwise it returns False without creating
    ''' fdout.
    ''' </summary>
    Private Function DecFile(ByVal fin As String, ByVal fdout As String, ByVal Password As String) As Boolean
        '   将fin解密到fdout
        Dim ies As TripleDESCryptoServiceProvider = GetTripleDESCryptoServiceProvider()

        Dim ict As ICryptoTransform = ies.CreateDecryptor()
        Dim bread As CryptoStream
        bread = New CryptoStream(File.OpenRead(fin), ict, CryptoStreamMode.Read)
        Dim br As BinaryReader
        br = New BinaryReader(bread)
        Dim bw As BinaryWriter

        Dim passwordbuffer() As Byte
        passwordbuffer = New Byte(49) {}
        Dim oneByte As Byte
        ' If the decrypted data is shorter than 50 bytes, ReadByte throws here and the exception
        ' leaves DecFile.
        For i As Integer = 0 To 49
            oneByte = br.ReadByte()
            passwordbuffer(i) = oneByte
        Next
        Dim txtPassword As String
        txtPassword = System.Text.Encoding.Default.GetString(passwordbuffer)
        ' Rebuilds the header SetPassword wrote: the width is the character length plus the bars
        ' needed to reach 50 bytes, so a 6-character ASCII password is padded to 50 characters.
        If txtPassword <> Password.PadRight(Password.Length + 50 - System.Text.Encoding.Default.GetByteCount(Password), "|"c) Then
            ' Closing mid-file throws, as the decryptor checks padding it has not reached; the error
            ' is ignored.
            Try
                br.Close()
            Catch ex As CryptographicException
            End Try
            Return False
        End If
        bw = New BinaryWriter(File.OpenWrite(fdout))

        Try
            ' Runs until ReadByte throws at the end of the decrypted stream; the Catch then
            ' flushes what was written.
            While 1 = 1
                oneByte = br.ReadByte()
                bw.Write(oneByte)
            End While
        Catch
            bw.Flush()

        End Try
        bw.Close()
        br.Close()
        Return True
    End Function

    ''' <summary>
    ''' Calls sm.CreateDataSet up to 50 times back to back, with no delay, and returns True on the
    ''' first call that does not throw.
    ''' </summary>
    Public Function TestDBConnection() As Boolean
        Dim sm As MidaTo.SalesMan
        Dim ds As DataSet
        Dim TimeOutCount As Integer = 0
        Dim bSuccess As Boolean = False
        sm = New MidaTo.SalesMan
        Do
            TimeOutCount = TimeOutCount + 1
            Try
                ds = sm.CreateDataSet()
                bSuccess = True

            Catch eExcep As Exception
                bSuccess = False
            End Try
        Loop Until bSuccess Or TimeOutCount >= 50
        Return bSuccess
    End Function
End Class
