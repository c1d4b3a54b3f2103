Imports System.IO
Imports WINBase

''' <summary>WINBase's database helpers, dialogs and base forms as their callers use them.</summary>
Public Class WINBaseTests
    ''' <summary>
    ''' Each call makes a new, empty folder under the system temp path. The name ends in a GUID in
    ''' "N" form (32 hex digits, no dashes), so no two tests share a folder or its files.
    ''' </summary>
    Private Shared Function Temp() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "sbp-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Builds a DBBackup with the same server, login and password as Db.Helper(), so DBBackup and
    ''' the helper both work on the SBP database the asserts query.
    ''' </summary>
    Private Shared Function Backup() As DBBackup
        Dim h = Db.Helper()
        Return New DBBackup With {.Server = h.Server, .LoginUser = h.LoginUser, .Password = h.Password}
    End Function

    ''' <summary>
    ''' Everything runs inside UI.Run because the helper reports through message boxes. UI records
    ''' each text and answers OK. The asserts then check for the login-failure text and for the
    ''' request to delete the existing SBP database.
    ''' </summary>
    <Fact>
    Public Sub SqlHelperTestsTheLoginAndRefusesAnExistingDatabase()
        Db.Start()
        Dim ok, wrong, again, created As Boolean
        Dim named As String = Path.Combine(Temp(), "jalroNexEBS")
        Directory.CreateDirectory(named)
        UI.Run(Sub()
                   UI.Texts.Clear()
                   ok = Db.Helper().TestConnection()
                   Dim h = Db.Helper()
                   ' Only h gets the wrong password. It is not used again, and every later call
                   ' asks Db.Helper() afresh.
                   h.Password = "wrong"
                   wrong = h.TestConnection()
                   ' SBP is the database every test already uses, so this call is expected to
                   ' return False and show the delete-first message. The call after it uses a new
                   ' name, SBPX, and is expected to succeed.
                   again = Db.Helper().CreateDataBase(Temp(), "SBP")
                   created = Db.Helper().CreateDataBase(named, "SBPX")
               End Sub)
        Assert.True(ok)
        Assert.False(wrong)
        Assert.False(again)
        Assert.True(created)
        Assert.Contains(UI.Texts, Function(t) t.Contains("Login failed"))
        Assert.Contains(UI.Texts, Function(t) t.Contains("請到資料庫管理工具中，將SBP資料庫刪除!!"))
    End Sub

    ''' <summary>
    ''' SqlHelper.SetMadaData is expected to open no message box and to store the site folder and
    ''' its parent folder's name, "web", in Message. It is also expected to copy the site's
    ''' ig_common and webctrl_client folders one level up, from root\web\Shop into root\web.
    ''' </summary>
    <Fact>
    Public Sub SqlHelperSetMadaDataRecordsTheSiteAndCopiesItsFolders()
        Db.Start()
        Dim root As String = Temp()
        Directory.CreateDirectory(Path.Combine(root, "web", "Shop", "ig_common", "img"))
        File.WriteAllText(Path.Combine(root, "web", "Shop", "ig_common", "img", "a.gif"), "a")
        Directory.CreateDirectory(Path.Combine(root, "web", "Shop", "webctrl_client"))
        File.WriteAllText(Path.Combine(root, "web", "Shop", "webctrl_client", "b.js"), "b")
        ' Turns any forward slashes into backslashes, the form in which the stored web_site_path
        ' is compared.
        Dim site As String = Path.Combine(root, "web", "Shop").Replace("/", "\")
        Dim done As Boolean
        UI.Run(Sub()
                   UI.Texts.Clear()
                   done = Db.Helper().SetMadaData("SBP", site)
               End Sub)
        ' The joined texts act as the failure message, so a False result shows what the dialogs
        ' said.
        Assert.True(done, String.Join("|", UI.Texts))
        ' An empty join means no message box opened at all during SetMadaData.
        Assert.Equal("", String.Join("|", UI.Texts))
        Assert.Equal(site, Db.Scalar("SELECT key_value FROM Message WHERE keys = 'web_site_path'"))
        Assert.Equal("web", Db.Scalar("SELECT key_value FROM Message WHERE keys = 'web_site_domain'"))
        Assert.True(File.Exists(Path.Combine(root, "web", "ig_common", "img", "a.gif")))
        Assert.True(File.Exists(Path.Combine(root, "web", "webctrl_client", "b.js")))
    End Sub

    <Fact>
    Public Sub BackupThenRestoreGivesTheDataBack()
        Db.Clear()
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('K1')")
        Dim file As String = Path.Combine(Temp(), "sbp")
        Dim b As DBBackup = Backup()
        Assert.True(b.BackupDataBase("SBP", file, False, ""))
        ' BackupDataBase gets a path with no extension, and this backup is expected at that path
        ' plus ".HDB".
        Assert.True(IO.File.Exists(file & ".HDB"))
        Db.Exec("DELETE FROM Customer")
        ' A client that has just disconnected is no longer a session to KILL.
        For i As Integer = 1 To 10
            ' With Pooling=false, disposing the connection ends the server session instead of
            ' keeping it in the pool. Ten passes repeat the just-disconnected timing before each
            ' restore.
            Using cn As New SqlClient.SqlConnection(Db.ConnectionString & ";Pooling=false")
                cn.Open()
            End Using
            ' A restore is expected to return 1 on success. The password test expects -1 for a
            ' wrong password and -2 for a file that is not a backup.
            Assert.Equal(1, b.RestoreDataBase("SBP", file & ".HDB", False, ""))
        Next
        ' Drops every pooled connection opened before the restore, so the query below opens a new
        ' one.
        SqlClient.SqlConnection.ClearAllPools()
        Assert.Equal("K1", Db.Scalar("SELECT CustomerID FROM Customer"))
        ' SQLHelper restores a file of the startup folder, whatever its name.
        Dim named As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "jalroNexEBS")
        ' Writes jalroNexEBS.HDB into the startup folder, so the helper restore can be given only
        ' the bare file name.
        Assert.True(b.BackupDataBase("SBP", named, False, ""))
        SqlClient.SqlConnection.ClearAllPools()
        Dim restored As Boolean
        UI.Run(Sub() restored = Db.Helper().RestoreDataBase("SBP", "jalroNexEBS.HDB"))
        Assert.True(restored)
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    ''' <summary>
    ''' The UTF-16 script holds two INSERTs separated by a line that is only GO. Both
    ''' DBBackup.AppendData and SqlHelper.AppendData load it. The "A|B" value must arrive whole, and
    ''' the count of 2 shows both statements ran.
    ''' </summary>
    <Fact>
    Public Sub ScriptsSplitOnlyOnGOLines()
        Db.Clear()
        ' The file goes in the startup folder, where the bare name "go.sql" given to AppendData is
        ' expected to be found. Encoding.Unicode writes UTF-16 little-endian with a byte order
        ' mark.
        IO.File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "go.sql"), "INSERT INTO Customer(CustomerID, CustomerAttribName) VALUES ('GO1', 'A|B')" & vbCrLf & "GO" & vbCrLf & "INSERT INTO Customer(CustomerID) VALUES ('GO2')", Text.Encoding.Unicode)
        Dim loaded As New List(Of Boolean)
        UI.Run(Sub()
                   loaded.Add(Backup().AppendData("SBP", "go.sql"))
                   ' Emptying Customer between the loads makes the final count of 2 come from the
                   ' second load alone.
                   Db.Exec("DELETE FROM Customer")
                   loaded.Add(Db.Helper().AppendData("SBP", "go.sql"))
               End Sub)
        Assert.Equal(New Boolean() {True, True}, loaded.ToArray())
        Assert.Equal("A|B", Db.Scalar("SELECT CustomerAttribName FROM Customer WHERE CustomerID = 'GO1'"))
        Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM Customer")))
    End Sub

    ''' <summary>
    ''' With a password, the backup is expected to be written at the exact path given, with no
    ''' ".HDB" added, because that is the path the next line reads.
    ''' </summary>
    <Fact>
    Public Sub PasswordBackupIsEncryptedAndAWrongPasswordRestoresNothing()
        Db.Clear()
        Db.Exec("INSERT INTO Customer(CustomerID) VALUES ('K2')")
        Dim file As String = Path.Combine(Temp(), "sbp")
        Dim b As DBBackup = Backup()
        Assert.True(b.BackupDataBase("SBP", file, True, "secret"))
        ' An unencrypted SQLite database file starts with the text "SQLite format". If that header
        ' is missing, the encrypted file cannot be read as a plain database.
        Assert.False(Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file)).StartsWith("SQLite format"))
        Db.Exec("DELETE FROM Customer")
        Assert.Equal(-1, b.RestoreDataBase("SBP", file, True, "guess"))
        ' A count of 0 shows that the failed restore left the emptied table as it was.
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM Customer")))
        Assert.Equal(1, b.RestoreDataBase("SBP", file, True, "secret"))
        SqlClient.SqlConnection.ClearAllPools()
        Assert.Equal("K2", Db.Scalar("SELECT CustomerID FROM Customer"))
        ' This password mixes non-ASCII characters with '|', and the same string must restore with
        ' result 1.
        Assert.True(b.BackupDataBase("SBP", file, True, "密碼|1"))
        SqlClient.SqlConnection.ClearAllPools()
        Assert.Equal(1, b.RestoreDataBase("SBP", file, True, "密碼|1"))
        Dim notBackup As String = Path.Combine(Temp(), "x.HDB")
        IO.File.WriteAllText(notBackup, "not a backup")
        ' Plain text passed as an unencrypted backup is expected to give -2, which is distinct
        ' from -1 for a wrong password.
        Assert.Equal(-2, b.RestoreDataBase("SBP", notBackup, False, ""))
        SqlClient.SqlConnection.ClearAllPools()
    End Sub

    <Fact>
    Public Sub DBBackupRecordsTheDeploymentAndTestsTheConnection()
        Db.Start()
        Dim b As DBBackup = Backup()
        Assert.True(b.SetMadaData("SBP", "\srv\web\Shop"))
        Assert.Equal("\srv\web\Shop\", Db.Scalar("SELECT DataValue FROM MataDB WHERE KeyID = 'DeploymentFilePath'"))
        Assert.Equal("http://localhost/web/Shop/", Db.Scalar("SELECT DataValue FROM MataDB WHERE KeyID = 'DeploymentServerUrl'"))
        Assert.True(b.TestDBConnection())
    End Sub

    ''' <summary>
    ''' The forms are opened with Show, not ShowDialog, so they are not modal. UI's timer leaves
    ''' them alone and the test drives their controls directly. Only the message boxes that the OK
    ''' handler opens are modal, and the timer answers those.
    ''' </summary>
    <Fact>
    Public Sub PasswordDialogAsksConfirmationOnlyForABackup()
        Dim results As New List(Of Object)
        UI.Run(Sub()
                   UI.Texts.Clear()
                   Dim f As New frmDbPassword(False)
                   f.Show()
                   CType(f.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
                   f.Controls.Find("txtPwd1", True)(0).Text = "a"
                   f.Controls.Find("txtPwd2", True)(0).Text = "b"
                   ' Mismatched passwords "a" and "b" open the confirm-mismatch message box inside
                   ' the click. The timer answers it, and DialogResult stays None.
                   CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
                   results.Add(f.DialogResult)
                   f.Controls.Find("txtPwd2", True)(0).Text = "a"
                   CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
                   results.Add(f.Password)
                   f.Close()
                   Dim r As New frmDbPassword(True)
                   r.Show()
                   ' In the form built with True, the confirm panel is expected to be hidden, so
                   ' one password field is enough.
                   results.Add(r.Controls.Find("PanelConfirm", True)(0).Visible)
                   CType(r.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
                   r.Controls.Find("txtPwd1", True)(0).Text = "z"
                   CType(r.Controls.Find("butOK", True)(0), Button).PerformClick()
                   results.Add(r.Password)
                   r.Close()
                   Dim n As New frmDbPassword(False)
                   n.Show()
                   CType(n.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = False
                   CType(n.Controls.Find("butOK", True)(0), Button).PerformClick()
                   results.Add(n.Password Is Nothing AndAlso Not n.EnablePassword)
                   n.Close()
               End Sub)
        Assert.Contains("確認密碼輸入不正確", UI.Texts)
        ' The results are, in order: the result after the mismatch, the password after the match,
        ' the confirm panel's visibility, the second form's password, and the unchecked form's
        ' check.
        Assert.Equal(New Object() {DialogResult.None, "a", False, "z", True}, results.ToArray())
    End Sub
End Class
