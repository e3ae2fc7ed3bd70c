Imports System.ComponentModel
Imports System.IO

Public Class frmMain

    '--------------------------------------------------------------------------------
    '    Function : メイン画面ロード（パス・エクセル有無・フォルダと初期ファイルの準備）
    '--------------------------------------------------------------------------------
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = "Database Define " & C_VERSION

        ' 出力処理は実行ファイルのフォルダからの相対パスで書くため、カレントフォルダも合わせる
        Dim sExePath As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        ' pCurrentPath keeps a trailing backslash so that later concatenations form valid paths.
        ' For example, "C:\app\bin\" plus ".\..\output\proc_status" resolves to
        ' "C:\app\output\proc_status".
        pCurrentPath = sExePath & "\"
        Directory.SetCurrentDirectory(sExePath)

        ' エクセル存在確認
        Try
            ' The late-bound COM creation works only where Excel can be started. The instance is
            ' quit at once, and only the outcome is kept in pExcelExits, which the settings form
            ' reads to show or hide its add-Excel controls.
            Dim objExcel As Object = CreateObject("Excel.Application")
            objExcel.Quit()
            pExcelExits = True
        Catch ex As Exception
            ' Any exception here leaves the flag False, whatever its cause.
            pExcelExits = False
        End Try

        AppSettings(pCurrentPath)

    End Sub

    '--------------------------------------------------------------------------------
    '    Function : 設定画面表示
    '--------------------------------------------------------------------------------
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click

        Using frm As New frmSettings
            frm.ShowDialog(Me)
        End Using

    End Sub

    '--------------------------------------------------------------------------------
    '    Function : 実行（設定チェック後、バックグラウンドで出力処理）
    '--------------------------------------------------------------------------------
    Private Sub btnExecute_Click(sender As Object, e As EventArgs) Handles btnExecute.Click

        ' The settings are read once and handed to the worker as RunWorkerAsync's argument, so the
        ' background run uses only this value.
        Dim wSettings As TypSettings = getSettingsXML()
        Dim wMsg As String = chkExecute(wSettings)

        ' An empty string from chkExecute means no problem. Any other text is the message to show,
        ' and nothing is started.
        If wMsg <> "" Then
            MessageBox.Show(wMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Execute is disabled because RunWorkerAsync throws if the worker is already busy. All
        ' three buttons are restored in RunWorkerCompleted.
        btnSettings.Enabled = False
        btnExecute.Enabled = False
        btnStop.Enabled = True
        bgwExecute.RunWorkerAsync(wSettings)

    End Sub

    '--------------------------------------------------------------------------------
    '    Function : 実行処理（バックグラウンド）
    '--------------------------------------------------------------------------------
    Private Sub bgwExecute_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgwExecute.DoWork
        ' This runs on a worker thread, so execGenerate must not touch controls. Its returned
        ' message becomes e.Result, and an exception thrown here arrives as e.Error instead.
        e.Result = execGenerate(e.Argument)
    End Sub

    '--------------------------------------------------------------------------------
    '    Function : 実行終了（ボタンを戻し、結果を表示）
    '--------------------------------------------------------------------------------
    Private Sub bgwExecute_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgwExecute.RunWorkerCompleted

        btnSettings.Enabled = True
        btnExecute.Enabled = True
        btnStop.Enabled = False
        ' e.Error is tested first because reading e.Result throws when the work ended with an
        ' exception.
        MessageBox.Show(If(e.Error Is Nothing, e.Result, e.Error.Message), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    '--------------------------------------------------------------------------------
    '    Function : 中止（処理ステータスを OFF にし、次のステータス確認で処理が止まる）
    '--------------------------------------------------------------------------------
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        ' The worker is not cancelled through CancelAsync. execGenerate writes C_ON to this same
        ' file at start and reads it back with getProcStatus, so the file carries the request.
        overwriteFile(pCurrentPath & ".\..\output\proc_status", C_OFF)
    End Sub

    '--------------------------------------------------------------------------------
    '    Function : 実行前チェック
    '      Return : エラーメッセージ（問題なしは ""）
    '--------------------------------------------------------------------------------
    Friend Function chkExecute(iSettings As TypSettings) As String

        ' A message from chkSettings wins. The Oracle module check only adds its message when that
        ' text is empty and the type is Oracle or OracleH.
        chkExecute = chkSettings(iSettings)

        If chkExecute = "" _
            And (iSettings.Dbtype = EnmDB.Oracle Or iSettings.Dbtype = EnmDB.OracleH) _
            And Not blnOracle() Then
            chkExecute = C_DLL_ERR_TITLE & vbNewLine & vbNewLine & C_DLL_ERR_MSG
        End If

    End Function

    '--------------------------------------------------------------------------------
    '    Function : 出力処理（データ取得 → HTML → EXCEL → DDL）
    '      Return : 結果メッセージ
    '--------------------------------------------------------------------------------
    Friend Function execGenerate(iSettings As TypSettings) As String

        Dim wWarnSw As Boolean = False
        Dim wResult As Boolean

        AppSettings(pCurrentPath)

        ' The log is named after the start time to the second, so a start at 09:05:03 gives a name
        ' ending "_09-05-03.log". Two runs in the same second share one file.
        Dim sOutLogPath As String = pCurrentPath & ".\..\output\log\" & Format(Now(), "yyyy-MM-dd_HH-mm-ss") & ".log"

        pSubInfo = New clsSubInfo
        ' C_ON is written before any work, so a C_OFF left by an earlier Stop does not end this
        ' run.
        overwriteFile(pCurrentPath & ".\..\output\proc_status", C_ON)

        ' データ取得結果（exec_result）は追記されるため、前回分を消してから取得する
        File.Delete(pCurrentPath & ".\..\output\exec_result")
        ' This is the only call given wWarnSw, so it is the only source of the warning result.
        wResult = creDatabaseInfoDATA(iSettings, sOutLogPath, wWarnSw)

        ' 対象テーブルがない場合は取得結果が成功にならず、出力しない（警告）
        If wResult And getExecResult().GetDataSuccess Then
            pSubInfo.UpdObjectCsv()
            ' Each later step runs only while wResult is still True. With HTML and Excel both off,
            ' the data result flows straight to DDL output, which has no switch of its own.
            If iSettings.OutHTML Then
                wResult = creDatabaseInfoHTML(iSettings, sOutLogPath)
            End If
            If wResult And iSettings.OutEXCEL Then
                wResult = creDatabaseInfoEXCEL(iSettings, sOutLogPath)
            End If
            If wResult Then
                wResult = creDDLText(iSettings, sOutLogPath)
            End If
        End If

        ' The stop check comes first, so a stopped run reports the stop even if a step failed.
        ' After that, an error outranks a warning.
        If getProcStatus() = C_OFF Then
            Return C_PROCESS_STOP_MSG
        ElseIf Not wResult Then
            Return "エラーが発生しました" & vbNewLine & vbNewLine & "　" & Path.GetFullPath(sOutLogPath)
        ElseIf wWarnSw Then
            Return "警告があります。ログを確認してください" & vbNewLine & vbNewLine & "　" & Path.GetFullPath(sOutLogPath)
        Else
            Return "処理が完了しました"
        End If

    End Function

End Class
