' メイン画面: 起動と中止
Imports System.Windows.Forms

Public Class MainTest

    <Fact>
    Public Sub Load_PreparesFoldersAndSeedFiles()
        ' getMain alone is expected to create the settings file, the reserved-word list, the
        ' tablexml folder and the site index.
        getMain()
        Assert.True(File.Exists(pCurrentPath & "DatabaseDefine.xml"))
        Assert.True(File.Exists(pCurrentPath & "sql_reserved_words.txt"))
        Assert.True(Directory.Exists(outPath("tablexml")))
        Assert.True(File.Exists(Path.Combine(outPath("wwwdir"), "dbdef", "index.html")))
    End Sub

    <Fact>
    Public Sub Stop_DuringExecute_EndsRunEarly()
        ' 400 statements, stop_t1 to stop_t400, give the run enough tables that it can be stopped
        ' partway.
        Dim wSql As String = String.Concat(Enumerable.Range(1, 400).Select(Function(i) "CREATE TABLE stop_t" & i & " (id INTEGER PRIMARY KEY);"))
        Dim wDbPath As String = creSQLite("dd_main_stop.db", wSql)
        Dim wMain As frmMain = getMain()
        File.Delete(pCurrentPath & "DatabaseDefine.xml")
        ' 補助情報も初期状態に戻し、400 の表をすべて対象にする
        File.Delete(pCurrentPath & "excel\DatabaseDefineSubInfo.xlsx")
        If Directory.Exists(pCurrentPath & "csv") Then Directory.Delete(pCurrentPath & "csv", True)
        AppSettings(pCurrentPath)
        Dim wSettings As TypSettings = getSettingsXML()
        wSettings.Dbtype = EnmDB.SQLite
        wSettings.SQLitePath = wDbPath
        ' Saving the settings makes the run started by the button use this database.
        setSettingsXML(wSettings)
        ' Emptying tablexml lets the wait below see only files from this run.
        For Each wFile In Directory.GetFiles(outPath("tablexml"))
            File.Delete(wFile)
        Next

        ' 実行が始まって表の XML が書かれ始めたら中止を押し、終了のメッセージまで待つ
        ' （実行終了の通知はメッセージループで受けるため、xunit の同期コンテキストを画面のものに替える）
        Dim wContext As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim wMsgs As List(Of String) = answerMessages(DialogResult.OK,
            Sub()
                wMain.btnExecute.PerformClick()
                ' Spins with DoEvents until the first table XML appears.
                Do Until Directory.GetFiles(outPath("tablexml")).Length > 0
                    Application.DoEvents()
                Loop
                wMain.btnStop.PerformClick()
                ' The execute button becoming enabled again is taken as the end of the run.
                Do Until wMain.btnExecute.Enabled
                    Application.DoEvents()
                Loop
            End Sub)
        Threading.SynchronizationContext.SetSynchronizationContext(wContext)

        ' Exactly one message is shown, and it is the stop message.
        Assert.Equal(C_PROCESS_STOP_MSG, Assert.Single(wMsgs))
        ' At most 399 files shows that the run ended before all 400 tables were written.
        Assert.InRange(Directory.GetFiles(outPath("tablexml")).Length, 0, 399)
    End Sub

End Class
