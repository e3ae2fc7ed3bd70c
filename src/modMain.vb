' Keeps a second copy of the app from starting, then runs the Windows Forms main window. It first
' tries the named mutex without waiting, then also locks a temp-folder file with the same name. If
' either check fails, it shows a message and returns. Otherwise it stores the first command-line
' argument in pCommandLineArg and runs frmMain until that window closes.
Imports System.Threading

Module modMain

    ''' <summary>
    ''' メインエントリポイント
    ''' </summary>
    ''' <remarks>アプリケーションはこのモジュールのMainメソッドから起動します</remarks>
    Public Sub Main()

        ' 多重起動を抑止するためのMutexの名前（※）を決める
        ' ※名前は「希望であって保証ではない」とのこと
        Dim mutexName As String = "DatabaseDefine.app.example"

        ' Mutexオブジェクト生成（すぐに取得できなくても待たない）
        Dim mtx As New Mutex(False, mutexName)

        ' 多重起動を抑止するためのMutexのメソッド呼び出しで返されるBoolean
        Dim fOK As Boolean = False

        Try
            ' Mutexを取得（取得できなくても待たない）
            Try
                fOK = mtx.WaitOne(0, False)

                ' 所有権を得ることになったAbandonedMutexExceptionを捕える
            Catch ex As AbandonedMutexException

                ' The previous owner ended without releasing the mutex, but ownership still passes
                ' to this thread, so it counts as acquired.
                fOK = True
            End Try

            ' Mono の名前付きMutexはプロセス間で共有されないため、一時フォルダのファイルのロックでも多重起動を確認する
            Dim lockFile As New IO.FileStream(IO.Path.Combine(IO.Path.GetTempPath(), mutexName), IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            Try
                ' Locks the first byte of the file. The lock lasts while lockFile stays open, so
                ' another process that tries the same lock gets an IOException.
                lockFile.Lock(0, 1)
            Catch ex As IO.IOException
                ' Clearing fOK here also makes the Finally block skip ReleaseMutex.
                fOK = False
            End Try

            ' Mutexの取得に失敗した場合は多重起動に判断
            If fOK = False Then
                ' 起動を拒否
                MessageBox.Show("既に起動されています", "起動", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Element 0 is the executable path, so only a length above 1 means an argument was
            ' passed. Only the first argument is kept, and an empty string stands for none.
            If Environment.GetCommandLineArgs.Length > 1 Then
                pCommandLineArg = Environment.GetCommandLineArgs(1)
            Else
                pCommandLineArg = ""
            End If

            ' アプリケーションを現在のProcessのメイン ウィンドウにバインドされているアプリケーション モデル（この場合はWindows Form）で初期化
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            ' 処理実行
            Application.Run(New frmMain)

        Finally
            ' 取得している場合は解放する
            If fOK Then
                ' ReleaseMutex throws unless this thread owns the mutex, which is why it is
                ' guarded by fOK.
                mtx.ReleaseMutex()
            End If

            ' Mutexを破棄
            mtx.Close()
        End Try

    End Sub

End Module
