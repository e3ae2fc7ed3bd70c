' テスト共通: メイン画面をロードし、設定画面で保存したのと同じ設定ファイルから実行処理を走らせる
Imports System.Reflection
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests share one main form, the settings file and the output folders, which is why test
''' parallelization is disabled for the assembly.
''' </summary>
Friend Module modTestCommon

    ''' <summary>
    ''' The settings are passed ByRef, so edits made by the caller's lambda reach runGenerate's
    ''' wSettings.
    ''' </summary>
    Friend Delegate Sub SetSettings(ByRef oSettings As TypSettings)

    Private pMain As frmMain

    ''' <summary>ロード済みのメイン画面</summary>
    Public Function getMain() As frmMain
        ' The main form is created and shown once, then reused by every later call.
        If pMain Is Nothing Then
            pMain = New frmMain
            pMain.Show()
        End If
        Return pMain
    End Function

    ''' <summary>iAction の間に出たメッセージボックスを iAnswer で閉じ、その本文を返す</summary>
    Public Function answerMessages(iAnswer As DialogResult, iAction As Action) As List(Of String)
        Dim wMsgs As New List(Of String)
        ' A Forms timer ticks on the UI thread's message loop, which keeps running while a modal
        ' box is open. So every 200 ms the handler can read and close any box the action raised.
        Dim wTimer As New Timer With {.Interval = 200}
        AddHandler wTimer.Tick,
            Sub()
                ' Boxes already given a DialogResult but not yet closed are skipped, so each text
                ' is recorded only once.
                For Each wBox As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name = "MessageBoxForm" And f.DialogResult = DialogResult.None).ToList
                    ' Mono の MessageBox は本文を msgbox_text に持つ
                    wMsgs.Add(CStr(wBox.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wBox)))
                    ' Setting DialogResult on a modal form closes it with that answer.
                    wBox.DialogResult = iAnswer
                Next
            End Sub
        wTimer.Start()
        iAction()
        wTimer.Stop()
        Return wMsgs
    End Function

    ''' <summary>出力フォルダ（output\iSub）の絶対パス</summary>
    Public Function outPath(iSub As String) As String
        ' The trailing backslash is trimmed so that ".." leaves the current folder itself. For
        ' example, C:\app\bin\ with "ddl" resolves to C:\app\output\ddl.
        Return Path.GetFullPath(Path.Combine(pCurrentPath.TrimEnd("\"c), "..", "output", iSub))
    End Function

    ''' <summary>既定の設定に iEdit を加えて保存し、実行ボタンと同じ処理を行う
    ''' （iSubInfoSw が False なら補助情報も初期状態に戻す）</summary>
    Public Function runGenerate(iEdit As SetSettings, Optional iSubInfoSw As Boolean = False) As String
        getMain()
        File.Delete(pCurrentPath & "DatabaseDefine.xml")
        If Not iSubInfoSw Then
            File.Delete(pCurrentPath & "excel\DatabaseDefineSubInfo.xlsx")
            If Directory.Exists(pCurrentPath & "csv") Then Directory.Delete(pCurrentPath & "csv", True)
        End If
        AppSettings(pCurrentPath)
        ' DDL フォルダ・ログ・補助情報の退避は秒単位の名前のため、前の実行と秒をずらす
        Threading.Thread.Sleep(1010 - Now.Millisecond)
        Dim wSettings As TypSettings = getSettingsXML()
        iEdit(wSettings)
        ' Saving and then reloading runs the job on settings as they come back from the XML, as a
        ' save from the form would give.
        setSettingsXML(wSettings)
        wSettings = getSettingsXML()
        ' A non-empty check message is returned instead of running the generation.
        Dim wMsg As String = pMain.chkExecute(wSettings)
        If wMsg <> "" Then Return wMsg
        Return pMain.execGenerate(wSettings)
    End Function

    ''' <summary>環境変数（テストスクリプトが設定する接続先など）。未設定は iDefault</summary>
    Public Function getEnv(iName As String, iDefault As String) As String
        ' The default is used only when the variable is unset; an empty value is returned as it
        ' is.
        Return If(Environment.GetEnvironmentVariable(iName), iDefault)
    End Function

    ''' <summary>テスト用のサーバ（ループバック）への接続設定</summary>
    Public Sub setServer(ByRef oSettings As TypSettings, iDbType As EnmDB, iPort As String)
        oSettings.Dbtype = iDbType
        oSettings.Host = "127.0.0.1"
        ' CUShort throws if the port is outside 0–65535 or is not a number.
        oSettings.Port = CUShort(iPort)
        oSettings.Dbname = getEnv("DD_DB_NAME", "ddtest")
        oSettings.Userid = getEnv("DD_DB_USER", "ddtest")
        oSettings.Password_text = getEnv("DD_DB_PASSWORD", "ddtest_pw")
    End Sub

    ''' <summary>一時フォルダに SQLite ファイル iName を作り直して iSql を実行し、そのパスを返す</summary>
    Public Function creSQLite(iName As String, iSql As String) As String
        Dim wDbPath As String = Path.Combine(Path.GetTempPath(), iName)
        ' Deleting first makes each call start from a new database file.
        File.Delete(wDbPath)
        Using wCon As New System.Data.SQLite.SQLiteConnection("Data Source=" & wDbPath)
            wCon.Open()
            Using wCmd As New System.Data.SQLite.SQLiteCommand(iSql, wCon)
                wCmd.ExecuteNonQuery()
            End Using
        End Using
        Return wDbPath
    End Function

    ''' <summary>出力 XML（output\iFolder\iFile）</summary>
    Public Function loadOutXml(iFolder As String, iFile As String) As XmlDocument
        Dim wDoc As New XmlDocument
        wDoc.Load(Path.Combine(outPath(iFolder), iFile))
        Return wDoc
    End Function

    ''' <summary>最新の DDL フォルダの全ファイルの内容</summary>
    Public Function readLatestDDL() As String
        ' Folder names are compared as strings and the last one is taken; Last throws if no DDL
        ' folder exists.
        Dim wDir As String = Directory.GetDirectories(outPath("ddl")).OrderBy(Function(d) d).Last()
        ' The files are read in name order and joined with LF.
        Return String.Join(vbLf, Directory.GetFiles(wDir).OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)))
    End Function

End Module
