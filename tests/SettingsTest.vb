' 設定画面: DB種別ごとの表示、保存チェック、保存と再表示、テスト接続、SSHトンネル（テスト接続と実行）
Imports System.Windows.Forms
Imports MySqlConnector

''' <summary>
''' The tests drive frmSettings through its controls and PerformClick, and answer every message box
''' with answerMessages. They check both what the form shows and the DatabaseDefine.xml file that a
''' save writes. Server names, ports and credentials come from environment variables, and the
''' servers are reached on 127.0.0.1.
''' </summary>
Public Class SettingsTest

    Private ReadOnly pDbName As String = Environment.GetEnvironmentVariable("DD_DB_NAME")
    Private ReadOnly pDbUser As String = Environment.GetEnvironmentVariable("DD_DB_USER")
    Private ReadOnly pDbPass As String = Environment.GetEnvironmentVariable("DD_DB_PASSWORD")
    ''' <summary>
    ''' CInt throws if a port variable is unset or not a number, so creating the test class fails
    ''' before any test runs.
    ''' </summary>
    Private ReadOnly pMySQLPort As Integer = CInt(Environment.GetEnvironmentVariable("DD_MYSQL_PORT"))
    Private ReadOnly pPgPort As Integer = CInt(Environment.GetEnvironmentVariable("DD_PG_PORT"))

    ''' <summary>既定の設定ファイルで設定画面を開く</summary>
    Private Function openSettings(Optional iReset As Boolean = True) As frmSettings
        getMain()
        If iReset Then
            ' Deleting the settings file and then calling AppSettings opens the form on default
            ' settings. openSettings(False) keeps the file written by an earlier save, so the form
            ' shows what was saved.
            File.Delete(pCurrentPath & "DatabaseDefine.xml")
            AppSettings(pCurrentPath)
        End If
        Dim wFrm As New frmSettings
        wFrm.Show()
        Return wFrm
    End Function

    ''' <summary>テスト接続ボタンを押し、出たメッセージを返す</summary>
    Private Function testConnection(iFrm As frmSettings) As String
        ' Assert.Single fails unless exactly one message box appeared during the click, and it
        ' returns that box's text.
        Return Assert.Single(answerMessages(DialogResult.OK, Sub() iFrm.btnTestConn.PerformClick()))
    End Function

    ''' <summary>画面にデータベース接続を入れる</summary>
    Private Sub setConnection(iFrm As frmSettings, iType As EnmDB, iPort As Integer, iPass As String)
        ' The type is set before the port because changing the type loads that type's default
        ' port, as the PostgreSQL check in the first test shows; setting the port after it keeps
        ' the one passed in.
        iFrm.cmbDBType.SelectedValue = CInt(iType)
        iFrm.txtServer.Text = "127.0.0.1"
        iFrm.nudPort.Value = iPort
        iFrm.txtDBName.Text = pDbName
        iFrm.txtUserID.Text = pDbUser
        iFrm.txtPassword.Text = iPass
    End Sub

    <Fact>
    Public Sub DBType_ShowsOnlyTheTypesFields()
        Using wFrm As frmSettings = openSettings()
            wFrm.cmbDBType.SelectedValue = CInt(EnmDB.PostgreSQL)
            Assert.True(wFrm.txtServer.Visible And wFrm.nudPort.Visible And wFrm.txtDBName.Visible And wFrm.txtSchema.Visible And
                        wFrm.txtUserID.Visible And wFrm.txtPassword.Visible)
            ' For PostgreSQL every field of the other database types must be hidden, the SQLite
            ' path and the Excel fields included.
            Assert.False(wFrm.txtTNS.Visible Or wFrm.txtERPath.Visible Or wFrm.chkMySQL8Over.Visible Or wFrm.txtSQLitePath.Visible Or
                         wFrm.txtExcelPath.Visible Or wFrm.cmbExcelDB.Visible Or wFrm.cmbInExcelClass.Visible Or wFrm.chkAddColSheet.Visible)
            ' The type change alone put the PostgreSQL default into nudPort. CDec is needed
            ' because NumericUpDown.Value is a Decimal.
            Assert.Equal(CDec(C_PORT_POSTGRESQL), wFrm.nudPort.Value)
            Assert.True(wFrm.tabConnect.Enabled)

            wFrm.cmbDBType.SelectedValue = CInt(EnmDB.SQLite)
            Assert.True(wFrm.txtSQLitePath.Visible And wFrm.btnSQLiteSel.Visible And wFrm.chkAddColSheet.Visible)
            Assert.False(wFrm.txtServer.Visible Or wFrm.nudPort.Visible Or wFrm.txtDBName.Visible Or wFrm.txtSchema.Visible Or
                         wFrm.txtUserID.Visible Or wFrm.txtPassword.Visible Or wFrm.txtTNS.Visible Or wFrm.txtERPath.Visible)
            ' A file-based type disables tabConnect, while the PostgreSQL selection above left it
            ' enabled.
            Assert.False(wFrm.tabConnect.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Save_MissingFieldIsNamedAndColoured()
        Dim wXml As String = pCurrentPath & "DatabaseDefine.xml"
        Using wFrm As frmSettings = openSettings()
            Dim wBefore As String = File.ReadAllText(wXml)
            setConnection(wFrm, EnmDB.MySQL, pMySQLPort, pDbPass)
            ' Only the server is blanked, so the error colour must fall on txtServer and not on
            ' the filled txtDBName.
            wFrm.txtServer.Text = ""
            Dim wMsgs As List(Of String) = answerMessages(DialogResult.OK, Sub() wFrm.btnSave.PerformClick())
            Assert.StartsWith("入力に誤りがあります", Assert.Single(wMsgs))
            Assert.Equal(wFrm.C_ERR_BKCOLOR, wFrm.txtServer.BackColor)
            Assert.NotEqual(wFrm.C_ERR_BKCOLOR, wFrm.txtDBName.BackColor)

            wFrm.cmbDBType.SelectedValue = CInt(EnmDB.SQLite)
            ' This file is never created, so the missing-file check must name it in the message.
            wFrm.txtSQLitePath.Text = "/tmp/dd_i9_missing.db"
            wMsgs = answerMessages(DialogResult.OK, Sub() wFrm.btnSave.PerformClick())
            Assert.Contains("dd_i9_missing.db", Assert.Single(wMsgs))
            Assert.Equal(wFrm.C_ERR_BKCOLOR, wFrm.txtSQLitePath.BackColor)
            ' Neither failed save may change the settings file.
            Assert.Equal(wBefore, File.ReadAllText(wXml))
        End Using
    End Sub

    <Fact>
    Public Sub Save_WritesSettingsAndReopenShowsThem()
        Dim wXml As String = pCurrentPath & "DatabaseDefine.xml"
        Dim wFrm As frmSettings = openSettings()
        setConnection(wFrm, EnmDB.MySQL, pMySQLPort, pDbPass)
        ' A successful save closes and disposes the form, which the next line checks.
        answerMessages(DialogResult.OK, Sub() wFrm.btnSave.PerformClick())
        Assert.True(wFrm.IsDisposed)
        Dim wDoc As New XmlDocument
        wDoc.Load(wXml)
        Dim wPass As String = wDoc.SelectSingleNode("//inputinfo/password").InnerText
        ' The password is stored encrypted: the stored text differs from the input, but
        ' clsSimple3Des decrypts it back to the input.
        Assert.NotEqual(pDbPass, wPass)
        Assert.Equal(pDbPass, New clsSimple3Des().DecryptData(wPass))

        ' 再表示は保存内容（ポートも）、A5ER に切り替えて保存
        Dim wA5er As String = Path.Combine(Path.GetTempPath(), "dd_i9.a5er")
        ' The A5ER path is created as an empty file, so it names an existing file when the
        ' settings are saved.
        File.WriteAllText(wA5er, "")
        wFrm = openSettings(False)
        Assert.Equal(CInt(EnmDB.MySQL), wFrm.cmbDBType.SelectedValue)
        ' The MySQL port comes from the environment and may differ from the type's default, so it
        ' shows that the saved port wins over the default on reopen.
        Assert.Equal(CDec(pMySQLPort), wFrm.nudPort.Value)
        Assert.Equal(pDbUser, wFrm.txtUserID.Text)
        Assert.Equal(pDbPass, wFrm.txtPassword.Text)
        wFrm.cmbDBType.SelectedValue = CInt(EnmDB.A5M2)
        wFrm.txtERPath.Text = wA5er
        wFrm.chkMySQL8Over.Checked = True
        answerMessages(DialogResult.OK, Sub() wFrm.btnSave.PerformClick())

        wFrm = openSettings(False)
        Assert.Equal(CInt(EnmDB.A5M2), wFrm.cmbDBType.SelectedValue)
        Assert.Equal(wA5er, wFrm.txtERPath.Text)
        Assert.True(wFrm.txtERPath.Visible And wFrm.chkMySQL8Over.Checked)

        ' 閉じるは保存しない
        Dim wBefore As String = File.ReadAllText(wXml)
        ' A field is changed and the form closed without saving, so the file must stay exactly as
        ' it was.
        wFrm.txtERPath.Text = "changed.a5er"
        wFrm.btnClose.PerformClick()
        Assert.Equal(wBefore, File.ReadAllText(wXml))
    End Sub

    <Fact>
    Public Sub TestConnection_RightAndWrongPassword()
        Dim wSQLite As String = Path.Combine(Path.GetTempPath(), "dd_i9_conn.db")
        ' An empty file is enough for the SQLite test connection to report success.
        File.WriteAllBytes(wSQLite, {})
        Using wFrm As frmSettings = openSettings()
            setConnection(wFrm, EnmDB.MySQL, pMySQLPort, pDbPass)
            Assert.Equal("接続に成功しました", testConnection(wFrm))
            wFrm.txtPassword.Text = "wrong_pw"
            Assert.Equal("接続に失敗しました", testConnection(wFrm))

            ' setConnection rewrites every field, which also puts back the right password after
            ' the wrong one.
            setConnection(wFrm, EnmDB.PostgreSQL, pPgPort, pDbPass)
            Assert.Equal("接続に成功しました", testConnection(wFrm))
            wFrm.txtPassword.Text = "wrong_pw"
            Assert.Equal("接続に失敗しました", testConnection(wFrm))

            wFrm.cmbDBType.SelectedValue = CInt(EnmDB.SQLite)
            wFrm.txtSQLitePath.Text = wSQLite
            Assert.Equal("接続に成功しました", testConnection(wFrm))
        End Using
    End Sub

    <Fact>
    Public Sub SshTunnel_TestConnectionAndExecute()
        ' The table is created directly, so the generate run over the tunnel has i9_tunnel to
        ' read. Dropping it first lets reruns start from the same state.
        Using wCon As New MySqlConnection($"Server=127.0.0.1;Port={pMySQLPort};Database={pDbName};User Id={pDbUser};Password={pDbPass}")
            wCon.Open()
            Using wCmd As New MySqlCommand("DROP TABLE IF EXISTS i9_tunnel; CREATE TABLE i9_tunnel (id INT PRIMARY KEY, name VARCHAR(20));", wCon)
                wCmd.ExecuteNonQuery()
            End Using
        End Using
        ' The sshd log length is recorded first, so only lines written during this test are
        ' counted at the end.
        Dim wLogStart As Long = New FileInfo(Environment.GetEnvironmentVariable("DD_SSH_LOG")).Length
        getMain()
        ' Both SSH methods run the same steps: a wrong secret fails, the right one succeeds, and
        ' then a generate run follows.
        For Each wOpt As EnmSshOpt In {EnmSshOpt.Password, EnmSshOpt.AuthKey}
            ' For key authentication the SSH password box carries the key's passphrase.
            Dim wPass As String = Environment.GetEnvironmentVariable(If(wOpt = EnmSshOpt.Password, "DD_SSH_PASSWORD", "DD_SSH_KEY_PASSPHRASE"))
            Using wFrm As frmSettings = openSettings()
                setConnection(wFrm, EnmDB.MySQL, pMySQLPort, pDbPass)
                wFrm.chkSshTunnel.Checked = True
                wFrm.rdoPassword.Checked = (wOpt = EnmSshOpt.Password)
                wFrm.rdoAuthKeyFile.Checked = (wOpt = EnmSshOpt.AuthKey)
                wFrm.txtSshHost.Text = "127.0.0.1"
                wFrm.txtSshUser.Text = Environment.GetEnvironmentVariable("DD_SSH_USER")
                wFrm.txtAuthKeyFilePath.Text = Environment.GetEnvironmentVariable("DD_SSH_KEY")
                wFrm.txtSshPassword.Text = "wrong_pw"
                Assert.Equal("接続に失敗しました", testConnection(wFrm))
                wFrm.txtSshPassword.Text = wPass
                Assert.Equal("接続に成功しました", testConnection(wFrm))
            End Using

            ' runGenerate builds its settings without the form, so the tunnel is exercised by the
            ' generate path as well as by the test connection.
            Assert.Equal("処理が完了しました", runGenerate(Sub(ByRef s As TypSettings)
                                                          s.Dbtype = EnmDB.MySQL
                                                          s.CreTableCsv = True
                                                          s.Host = "127.0.0.1"
                                                          s.Port = CUShort(pMySQLPort)
                                                          s.Dbname = pDbName
                                                          s.Userid = pDbUser
                                                          s.Password_text = pDbPass
                                                          s.SshSw = True
                                                          s.SshOpt = wOpt
                                                          s.SshHost = "127.0.0.1"
                                                          s.SshUser = Environment.GetEnvironmentVariable("DD_SSH_USER")
                                                          s.SshPassword = wPass
                                                          s.SshAuthKeyFilePath = Environment.GetEnvironmentVariable("DD_SSH_KEY")
                                                      End Sub))
            ' The column name in the output XML shows that the table was read through the tunnel.
            Assert.Contains("name", loadOutXml("tablexml", "I9_TUNNEL.xml").OuterXml)
        Next

        ' sshd が DB への転送を受けた（2 方式 × テスト接続・実行）
        Dim wLog As String
        ' FileShare.ReadWrite lets the log be read while sshd may still hold it open for writing.
        Using wStream As New FileStream(Environment.GetEnvironmentVariable("DD_SSH_LOG"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            wStream.Seek(wLogStart, SeekOrigin.Begin)
            wLog = New StreamReader(wStream).ReadToEnd()
        End Using
        ' Two methods, each with one successful test connection and one run, give at least four
        ' forwards to the MySQL port. The log text is shown if the assertion fails.
        Assert.True(System.Text.RegularExpressions.Regex.Matches(wLog, "target 127\.0\.0\.1 port " & pMySQLPort).Count >= 4, wLog)
    End Sub

End Class
