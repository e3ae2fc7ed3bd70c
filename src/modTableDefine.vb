' Shared helpers for a tool that reads database definitions and publishes them as XML, DDL, Excel
' and a static HTML site. AppSettings builds the output folder tree beside the base path and fills
' it with seed files from embedded resources; the other file helpers expect those folders, as
' creExcelBackup and updSubInfoCsvFile move or copy files into output\backup and fail when it is
' missing. The "sub info" CSV files are read row-normalized by getSettingsAllCsvData or keyed by
' name by getSubInfoCSV, and rewritten by updSubInfoCsvFile after the old copies are moved to
' backup. Most other functions are pure lookups between enum values, display names and numbered
' strings, plus timestamped file-name builders, a settings validator and table-exclusion filters.
' Shared state is read from the program-wide pCurrentPath, pCommandLineArg and pExcelExits.
Imports System.IO
Imports System.Text.RegularExpressions

Module modTableDefine
    '********************************************************************************
    ' * 機能     ： フォルダ、ファイル作成
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' *          ： 
    ' * 戻り値   ： True                - 正常終了
    ' *          ： False               - 異常終了
    ' ********************************************************************************
    Public Function AppSettings(iBasePath As String) As Boolean

        ' Reused for each seed file written directly under iBasePath and for each empty CSV
        ' created there.
        Dim sPath As String

        ' The result stays False only for an empty base path; any I/O exception below is not
        ' caught here and propagates to the caller.
        AppSettings = False

        ' Every path is built by plain concatenation, so iBasePath must end with a separator: with
        ' C:\tool\bin\ the output root resolves to C:\tool\output\, beside the bin folder rather
        ' than inside it.
        If iBasePath <> "" Then

            '基本ディレクトリ
            If Not Directory.Exists(iBasePath & ".\..\output\") Then

                ' First-run branch: no output root exists, so the whole tree is created at once
                ' without per-folder checks. Directory.CreateDirectory also creates missing
                ' parents and does nothing for a folder that already exists.
                Directory.CreateDirectory(iBasePath & ".\..\output\")
                Directory.CreateDirectory(iBasePath & ".\..\output\backup\")
                Directory.CreateDirectory(iBasePath & ".\..\output\backup\wwwdir\")
                Directory.CreateDirectory(iBasePath & ".\..\output\backup\databasedefine\")
                Directory.CreateDirectory(iBasePath & ".\..\output\backup\databasedefinesubinfo\")
                Directory.CreateDirectory(iBasePath & ".\..\output\commonxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\ddl\")
                Directory.CreateDirectory(iBasePath & ".\..\output\excel\")
                Directory.CreateDirectory(iBasePath & ".\..\output\log\")
                Directory.CreateDirectory(iBasePath & ".\..\output\commonxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\tablexml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\indexxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\viewxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\foreignkeyxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\triggerxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\srcxml\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\css\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_idx\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_fk\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_view\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_trig\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\db_src\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\images\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\js\")
                Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\other\")

            Else

                ' Output root already exists: each subfolder is checked and only the missing ones
                ' are created, so folders and files a user already has are left alone.
                If Not Directory.Exists(iBasePath & ".\..\output\backup\") Then

                    Directory.CreateDirectory(iBasePath & ".\..\output\backup\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\backup\wwwdir\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\backup\databasedefine\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\backup\databasedefinesubinfo\")

                Else

                    ' The backup folder exists, but any of its three subfolders may have been
                    ' deleted, so each is restored separately.
                    If Not Directory.Exists(iBasePath & ".\..\output\backup\wwwdir\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\backup\wwwdir\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\backup\databasedefine\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\backup\databasedefine\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\backup\databasedefinesubinfo\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\backup\databasedefinesubinfo\")
                    End If

                End If

                ' Plain output subfolders that later steps write XML, DDL, logs and Excel files
                ' into.
                If Not Directory.Exists(iBasePath & ".\..\output\commonxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\commonxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\ddl\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\ddl\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\log\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\log\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\commonxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\commonxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\tablexml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\tablexml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\indexxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\indexxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\viewxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\viewxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\foreignkeyxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\foreignkeyxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\triggerxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\triggerxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\srcxml\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\srcxml\")
                End If
                If Not Directory.Exists(iBasePath & ".\..\output\excel\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\excel\")
                End If

                ' wwwdir is checked apart from dbdef so that a missing dbdef can be rebuilt in
                ' full inside an existing wwwdir.
                If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\") Then
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\")
                End If

                ' When dbdef is missing, all of its asset folders are created together, because
                ' the seed files written below go into css, js and images.
                If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\") Then

                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\css\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_idx\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_fk\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_view\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_trig\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\db_src\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\images\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\js\")
                    Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\other\")

                Else
                    ' dbdef exists, so only its missing asset folders are re-created, one check
                    ' per folder.
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\css\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\css\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\entity\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\entity_idx\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_idx\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\entity_view\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_view\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\entity_fk\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_fk\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\entity_trig\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\entity_trig\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\db_src\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\db_src\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\images\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\js\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\js\")
                    End If
                    If Not Directory.Exists(iBasePath & ".\..\output\wwwdir\dbdef\other\") Then
                        Directory.CreateDirectory(iBasePath & ".\..\output\wwwdir\dbdef\other\")
                    End If

                End If

            End If

            ' Every seed file below is written only when absent, so a page or script the user has
            ' edited is never overwritten by a later run.
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\index.html") Then

                Dim sHtml As String

                ' The page template depends on the command-line argument: an exact match with this
                ' fixed value selects the index_sp resource, and any other value selects index.
                If pCommandLineArg = "taltetradatabasedefine6789" Then
                    sHtml = My.Resources.index_sp
                Else
                    sHtml = My.Resources.index
                End If

                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\index.html", sHtml)
            End If

            ' Static page and stylesheet for the site, copied verbatim from string resources.
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\dummy.html") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\dummy.html", My.Resources.dummy)
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\css\perfect-scrollbar.css") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\css\perfect-scrollbar.css", My.Resources.perfect_scrollbar)
            End If

            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\js\common.js") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\js\common.js", My.Resources.common)
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\js\jquery.min.js") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\js\jquery.min.js", My.Resources.jquery_min)
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\js\perfect-scrollbar.min.js") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\js\perfect-scrollbar.min.js", My.Resources.perfect_scrollbar_min)
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\js\realtimesearch.js") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\js\realtimesearch.js", My.Resources.realtimesearch)
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\js\sqlstatement.js") Then
                File.WriteAllText(iBasePath & ".\..\output\wwwdir\dbdef\js\sqlstatement.js", My.Resources.sqlstatement)
            End If

            ' 画像の保存は GDI+ がパスをそのまま使うため、区切り文字を実行環境のものにする
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\checked.png") Then
                ' Each image resource is copied into a new Bitmap and saved to PNG, and is
                ' disposed right after saving so the file handle is released before the next
                ' image.
                Dim pictureChecked As New Bitmap(My.Resources.checked)
                pictureChecked.Save((iBasePath & ".\..\output\wwwdir\dbdef\images\checked.png").Replace("\", Path.DirectorySeparatorChar))
                pictureChecked.Dispose()
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\notchecked.png") Then
                Dim pictureNotchecked As New Bitmap(My.Resources.notchecked)
                pictureNotchecked.Save((iBasePath & ".\..\output\wwwdir\dbdef\images\notchecked.png").Replace("\", Path.DirectorySeparatorChar))
                pictureNotchecked.Dispose()
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\arrows.png") Then
                Dim pictureArrows As New Bitmap(My.Resources.arrows)
                pictureArrows.Save((iBasePath & ".\..\output\wwwdir\dbdef\images\arrows.png").Replace("\", Path.DirectorySeparatorChar))
                pictureArrows.Dispose()
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\arrow1.png") Then
                Dim pictureArrows1 As New Bitmap(My.Resources.arrow1)
                pictureArrows1.Save((iBasePath & ".\..\output\wwwdir\dbdef\images\arrow1.png").Replace("\", Path.DirectorySeparatorChar))
                pictureArrows1.Dispose()
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\arrow2.png") Then
                Dim pictureArrows2 As New Bitmap(My.Resources.arrow2)
                pictureArrows2.Save((iBasePath & ".\..\output\wwwdir\dbdef\images\arrow2.png").Replace("\", Path.DirectorySeparatorChar))
                pictureArrows2.Dispose()
            End If
            If Not File.Exists(iBasePath & ".\..\output\wwwdir\dbdef\images\favicon.ico") Then
                ' The favicon is an Icon resource, so it is written through a FileStream opened
                ' with FileMode.Create, which makes a new file or truncates an existing one.
                Dim FavIcon As Icon = My.Resources.favicon
                Dim IcoS As FileStream = File.Open(iBasePath & ".\..\output\wwwdir\dbdef\images\favicon.ico", FileMode.Create)
                FavIcon.Save(IcoS)
                IcoS.Close()
            End If

            sPath = ""
            ' DatabaseDefine.xml and sql_reserved_words.txt sit directly under the base path
            ' rather than under output, and are seeded only on first use.
            sPath = iBasePath & ".\DatabaseDefine.xml"

            If Not File.Exists(sPath) Then
                File.WriteAllText(sPath, My.Resources.DatabaseDefine)
            End If

            sPath = iBasePath & ".\sql_reserved_words.txt"

            If Not File.Exists(sPath) Then
                File.WriteAllText(sPath, My.Resources.sql_reserved_words)
            End If

            ' With pExcelExits set, the sub-info template is the binary xlsx resource. Otherwise
            ' empty CSV files with the names below stand in for it.
            If pExcelExits Then

                If Not Directory.Exists(iBasePath & ".\excel\") Then
                    Directory.CreateDirectory(iBasePath & ".\excel\")
                End If

                If Not File.Exists(iBasePath & ".\excel\DatabaseDefineSubInfo.xlsx") Then
                    File.WriteAllBytes(iBasePath & ".\excel\DatabaseDefineSubInfo.xlsx", My.Resources.DatabaseDefineSubInfo)
                End If

            Else

                ' Names of the CSV files created empty when the xlsx template is not used.
                Dim arrFile As String() = {"code.csv", "col.csv", "col-code.csv", "table.csv", "table-col.csv", "table-col-code.csv", "join-col.csv", "join-table-col.csv", "trigger.csv", "func_proc.csv"}
                Dim i As Integer

                ' The folder is created before the loop, because StreamWriter does not create
                ' missing folders.
                If Not Directory.Exists(iBasePath & ".\csv\") Then
                    Directory.CreateDirectory(iBasePath & ".\csv\")
                End If

                For i = 0 To arrFile.Length - 1
                    sPath = iBasePath & ".\csv\" & arrFile(i)
                    If Not File.Exists(sPath) Then
                        ' Writing an empty string leaves a zero-length file. A file that already
                        ' exists is skipped, so its rows survive.
                        Dim sw As New StreamWriter(sPath, False)
                        sw.Write("")
                        sw.Close()
                        sw.Dispose()
                    End If
                Next

            End If

            ' Working folders under the base path; they are created empty and no seed files are
            ' written into them.
            If Not Directory.Exists(iBasePath & ".\a5er\") Then
                Directory.CreateDirectory(iBasePath & ".\a5er\")
            End If
            If Not Directory.Exists(iBasePath & ".\sqlite\") Then
                Directory.CreateDirectory(iBasePath & ".\sqlite\")
            End If
            If Not Directory.Exists(iBasePath & ".\sshauth\") Then
                Directory.CreateDirectory(iBasePath & ".\sshauth\")
            End If
            If Not Directory.Exists(iBasePath & ".\pic\") Then
                Directory.CreateDirectory(iBasePath & ".\pic\")
            End If

            ' Reached only when every step above succeeded without throwing.
            AppSettings = True

        End If

    End Function

    '********************************************************************************
    ' * 機能     ： 結果ファイル読み込み
    ' * 機能説明 ： 結果ステータスを取得
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 結果ステータス
    ' ********************************************************************************
    Public Function getExecResult() As TypExecResult

        Dim strFilePath As String

        ' The result file is read from the output root next to the current path, which AppSettings
        ' created.
        strFilePath = pCurrentPath & ".\..\output\exec_result"

        Dim oFileData As Object = Nothing
        Dim tResResult As TypExecResult = Nothing '戻り値

        ' A fresh TypExecResult is the fallback: when the read succeeds but yields no rows, its
        ' default field values are what the caller gets.
        tResResult = New TypExecResult

        ' getCsvFile fills oFileData with rows of fields. Only row 0 is used: field 0 is the
        ' success flag and field 1 is the output timestamp.
        If getCsvFile(strFilePath, 4, oFileData, False) = True Then

            If oFileData.length > 0 Then
                ' Only the exact string "1" counts as success. "0", " 1" or any other text gives
                ' GetDataSuccess = False.
                If oFileData(0)(0) = "1" Then
                    tResResult.GetDataSuccess = True
                Else
                    tResResult.GetDataSuccess = False
                End If
                ' The timestamp is copied as text, with no parsing or format check.
                tResResult.OutputTimestamp = oFileData(0)(1)
            End If
        Else
            ' If the file cannot be read, the result is an explicit failure with an empty
            ' timestamp.
            tResResult.GetDataSuccess = False
            tResResult.OutputTimestamp = ""
        End If

        getExecResult = tResResult

    End Function

    '********************************************************************************
    ' * 機能     ： 重複排除
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function modDeduplication(iData As String()()) As String()()

        ' Starts as a zero-length array so that the inner loop runs zero times for the first row.
        Dim sDedupData(-1)() As String
        Dim bHitSw As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim counter As Integer = 0

        ' O(n²) scan that keeps the first occurrence of each row, in input order. Example:
        ' {a,b},{c},{a,b} gives {a,b},{c}.
        For i = 0 To iData.Length - 1

            bHitSw = False
            For j = 0 To sDedupData.Length - 1

                ' SequenceEqual compares two rows field by field and in order, so {a,b} and {b,a}
                ' both stay, and so do rows of different length.
                If iData(i).SequenceEqual(sDedupData(j)) Then
                    bHitSw = True
                    Exit For
                End If
            Next

            If bHitSw = False Then
                ' The array grows by one slot for each kept row. This suits the small CSV tables
                ' it is used on.
                ReDim Preserve sDedupData(counter)
                sDedupData(counter) = iData(i)
                counter = counter + 1
            End If
        Next

        modDeduplication = sDedupData
    End Function

    '********************************************************************************
    ' * 機能     ： CSVソート昇順
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function modSortCsv(iData As String()()) As String()()

        ' This assigns the reference, not a copy, so the caller's array is reordered in place and
        ' is also returned.
        Dim sSortData As String()() = iData
        Dim sTmpData As String()

        Dim sSortString As String
        Dim sSortString2 As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' An exchange sort into ascending order: each position i ends up holding the smallest
        ' remaining row, found by comparing it with every later row j.
        For i = 0 To sSortData.Length - 2

            sSortString = ""
            ' A row's key is its fields joined with no separator. So {ab,c} and {a,bc} both give
            ' "abc" and compare equal, and their relative order is not changed.
            For k = 0 To sSortData(i).Length - 1
                sSortString = sSortString & sSortData(i)(k)
            Next

            For j = i + 1 To sSortData.Length - 1

                sSortString2 = ""
                For k = 0 To sSortData(j).Length - 1
                    sSortString2 = sSortString2 & sSortData(j)(k)
                Next

                ' Ascending string comparison on the joined keys. Example: rows {b,1} and {a,2}
                ' give keys "b1" and "a2"; "b1" > "a2", so they are swapped.
                If sSortString > sSortString2 Then

                    ' After the swap, position i holds row j, so the key kept for i must become
                    ' row j's key; otherwise later comparisons would use the row that was moved
                    ' out.
                    sTmpData = sSortData(i)
                    sSortData(i) = sSortData(j)
                    sSortData(j) = sTmpData
                    '入れ替えた行のキーで以降を比較する
                    sSortString = sSortString2

                End If
            Next
        Next

        ' Rows are swapped but never copied, so the caller's row arrays are the same objects in
        ' the result.
        modSortCsv = sSortData

    End Function

    '********************************************************************************
    ' * 機能     ： 設定用CSVディレクトリの全てのCSVよりデータを読み込む
    ' * 機能説明 ： UTF8前提
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： False             - 異常終了
    ' *          ： True              - 正常終了
    ' ********************************************************************************
    Public Function getSettingsAllCsvData(iCsvPath As String, ByRef oData As Object, iLogPath As String) As Boolean

        ' Any failure jumps to the handler, which only logs. The function then returns its default
        ' False and leaves oData unchanged.
        On Error GoTo Exception

        Dim oCsvData As Object() = Nothing                                       'CSVデータ設定先

        Dim sFilePath As String
        Dim lColNum As Long
        Dim lRowCnt As Long = 0
        Dim arrCsvRead As String()
        Dim arrWork As String()()
        Dim l As Long
        Dim i As Long

        ' One pass per CSV listed in clsSubInfo.CsvArray: column 0 holds the file name relative to
        ' iCsvPath, and column 1 holds the number of fields each row is forced to.
        For i = 0 To C_CSV_FILE_CNT - 1

            ' iCsvPath is joined directly to the file name, so it must end with a separator.
            sFilePath = clsSubInfo.CsvArray(i, 0)
            lColNum = clsSubInfo.CsvArray(i, 1)

            If File.Exists(iCsvPath & sFilePath) Then

                ' First pass only counts non-blank lines so the row array can be sized once. The
                ' file is then read a second time to fill it.
                lRowCnt = 0
                For Each sLine As String In File.ReadLines(iCsvPath & sFilePath)
                    arrCsvRead = sLine.Split(New String() {","}, StringSplitOptions.None)
                    ' A line is blank when splitting it gives a single field that trims to empty.
                    ' A line of only commas, such as ",,", gives several fields and therefore
                    ' counts as a row.
                    If Not (arrCsvRead.Length = 1 And Trim(arrCsvRead(0)) = "") Then lRowCnt = lRowCnt + 1
                Next


                ' With zero data lines this gives an empty array, not Nothing, so an existing but
                ' empty file can be told apart from a missing one.
                ReDim arrWork(lRowCnt - 1)

                l = 0
                For Each sLine As String In File.ReadLines(iCsvPath & sFilePath)

                    arrCsvRead = sLine.Split(New String() {","}, StringSplitOptions.None)

                    ' This uses the same blank test as the counting pass, so l never passes
                    ' lRowCnt - 1. Fields are split on every comma, and quotes are not treated
                    ' specially.
                    If Not (arrCsvRead.Length = 1 And Trim(arrCsvRead(0)) = "") Then

                        ' A fresh row of exactly lColNum fields is allocated. The branches below
                        ' either replace it with the split array or copy into it.
                        ReDim arrWork(l)(lColNum - 1)

                        ' When the field count matches, the split array itself is stored as the
                        ' row.
                        If arrCsvRead.Length = lColNum Then
                            arrWork(l) = arrCsvRead
                        ElseIf lColNum < arrCsvRead.Length Then
                            ' An over-long line is truncated. With lColNum = 4, "a,b,c,d,e" gives
                            ' {a,b,c,d}.
                            For j As Long = 0 To lColNum - 1
                                arrWork(l)(j) = arrCsvRead(j)
                            Next
                        Else
                            ' A short line is padded with empty strings. With lColNum = 4, "a,b"
                            ' gives {a,b,"",""}.
                            For j As Long = 0 To arrCsvRead.Length - 1
                                arrWork(l)(j) = arrCsvRead(j)
                            Next
                            For j As Long = arrCsvRead.Length To lColNum - 1
                                arrWork(l)(j) = ""
                            Next
                        End If

                        l = l + 1
                    End If
                Next

                ' oCsvData grows so that index i always lines up with CsvArray row i, whether or
                ' not that file exists.
                ReDim Preserve oCsvData(i)
                oCsvData(i) = arrWork

            Else
                ' A missing file leaves Nothing in its slot. Callers must check for it before
                ' reading rows.
                ReDim Preserve oCsvData(i)
                oCsvData(i) = Nothing
            End If

        Next

        ' oData is only assigned after every file has been read, so a failure part-way through
        ' never hands out partial data.
        oData = oCsvData

        getSettingsAllCsvData = True

Exit Function

Exception:

    ' Logging is skipped when no log path is given; the error is then lost apart from the False
    ' result.
    If iLogPath <> "" Then
        writeLog(iLogPath, "Settings CSV Read Exception : " & Err.Number & " : " & Err.Description, True)
    End If

End Function

    '********************************************************************************
    ' * 機能     ： 共通 DBタイプ変換( A5ER―＞DB用 )
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getDbType(iDbType As EnmDB) As EnmDBWeb

        Dim eDBType As EnmDBWeb

        ' Converts the source-side enum into the smaller set used by the web output: both Oracle
        ' variants collapse to Oracle and both SQL Server variants to SQLServer.
        Select Case iDbType

            Case EnmDB.MySQL
                eDBType = EnmDBWeb.MySQL
            Case EnmDB.PostgreSQL
                eDBType = EnmDBWeb.PostgreSQL
            Case EnmDB.SQLite
                eDBType = EnmDBWeb.SQLite
            Case EnmDB.Oracle, EnmDB.OracleH
                eDBType = EnmDBWeb.Oracle
            Case EnmDB.SQLServerW, EnmDB.SQLServer
                eDBType = EnmDBWeb.SQLServer
            ' Any other source, including A5M2 and Excel, falls back to MySQL.
            Case Else
                eDBType = EnmDBWeb.MySQL

        End Select

        getDbType = eDBType

    End Function
    '********************************************************************************
    ' * 機能     ： 共通 DB入力タイプ変換( A5ER―＞EXCEL定義書入力タイプ )
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getInputSrc(iDbType As EnmDB) As EnmInputSrc

        Dim eInputSrc As EnmInputSrc

        ' Classifies a source as a live database connection, an A5 ER file or an Excel definition.
        ' Values not listed give NONE.
        Select Case iDbType

            Case EnmDB.MySQL, EnmDB.PostgreSQL, EnmDB.SQLite, EnmDB.Oracle, EnmDB.OracleH, EnmDB.SQLServerW, EnmDB.SQLServer
                eInputSrc = EnmInputSrc.DB
            Case EnmDB.A5M2
                eInputSrc = EnmInputSrc.A5ER
            Case EnmDB.Excel
                eInputSrc = EnmInputSrc.EXCEL
            Case Else
                eInputSrc = EnmInputSrc.NONE

        End Select

        getInputSrc = eInputSrc

    End Function
    '********************************************************************************
    ' * 機能     ： DB名
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getDBName(iType As EnmDB) As String

        ' Display label for each source type; values not listed give an empty string.
        Select Case iType
            Case EnmDB.A5M2
                getDBName = "A5 ER図"
            Case EnmDB.MySQL
                getDBName = "MySQL(MariaDB)"
            Case EnmDB.PostgreSQL
                getDBName = "PostgreSQL"
            Case EnmDB.SQLite
                getDBName = "SQLite"
            Case EnmDB.Oracle
                getDBName = "Oracle"
            Case EnmDB.OracleH
                getDBName = "Oracle(直接接続)"
            Case EnmDB.SQLServerW
                getDBName = "SQL Server (Win認証)"
            Case EnmDB.SQLServer
                getDBName = "SQL Server (SQL認証)"
            Case EnmDB.Excel
                getDBName = "Excel定義書"
            Case Else
                getDBName = ""
        End Select
    End Function
    '********************************************************************************
    ' * 機能     ： DB名
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getDBWebName(iType As EnmDBWeb) As String

        ' Display label for the web-side enum. Unlike getDBName it has one SQL Server label,
        ' because getDbType already merged the two variants.
        Select Case iType
            Case EnmDBWeb.MySQL
                getDBWebName = "MySQL(MariaDB)"
            Case EnmDBWeb.PostgreSQL
                getDBWebName = "PostgreSQL"
            Case EnmDBWeb.SQLite
                getDBWebName = "SQLite"
            Case EnmDBWeb.Oracle
                getDBWebName = "Oracle"
            Case EnmDBWeb.SQLServer
                getDBWebName = "SQL Server"
            Case Else
                getDBWebName = ""
        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： DBオブジェクト
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getDBObjectName(iType As EnmDBObjectType) As String

        ' Returns the tag text for each object type; getDBObjectNo maps the first nine of these
        ' tags back to their enum values.
        Select Case iType
            Case EnmDBObjectType.Table
                getDBObjectName = "TABLE"
            Case EnmDBObjectType.TableSyn
                getDBObjectName = "TABLE SYN"
            Case EnmDBObjectType.View
                getDBObjectName = "VIEW"
            Case EnmDBObjectType.ViewSyn
                getDBObjectName = "VIEW SYN"
            Case EnmDBObjectType.MView
                getDBObjectName = "MVIEW"
            Case EnmDBObjectType.MViewSyn
                getDBObjectName = "MVIEW SYN"
            Case EnmDBObjectType.Index
                getDBObjectName = "INDEX"
            Case EnmDBObjectType.ForeignKey
                getDBObjectName = "FK"
            Case EnmDBObjectType.Trigger
                getDBObjectName = "TRIGGER"
            Case EnmDBObjectType.Func
                getDBObjectName = "FUNCTION"
            Case EnmDBObjectType.Proc
                getDBObjectName = "PROCEDURE"
            Case EnmDBObjectType.Package
                getDBObjectName = "PACKAGE"
            Case EnmDBObjectType.PackageBody
                getDBObjectName = "PACKAGE BODY"
            Case EnmDBObjectType.Seq
                getDBObjectName = "SEQUENCE"
            Case Else
                getDBObjectName = ""
        End Select
    End Function
    '********************************************************************************
    ' * 機能     ： オブジェクト番号
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getDBObjectNo(iType As String) As String

        ' Returns the enum's numeric value as a string. Example: "INDEX" gives
        ' CStr(EnmDBObjectType.Index). Matching is on the exact string, and FUNCTION, PROCEDURE,
        ' PACKAGE, PACKAGE BODY, SEQUENCE and any other text give "".
        Select Case iType.ToString
            Case "TABLE"
                getDBObjectNo = CStr(EnmDBObjectType.Table)
            Case "TABLE SYN"
                getDBObjectNo = CStr(EnmDBObjectType.TableSyn)
            Case "VIEW"
                getDBObjectNo = CStr(EnmDBObjectType.View)
            Case "VIEW SYN"
                getDBObjectNo = CStr(EnmDBObjectType.ViewSyn)
            Case "MVIEW"
                getDBObjectNo = CStr(EnmDBObjectType.MView)
            Case "MVIEW SYN"
                getDBObjectNo = CStr(EnmDBObjectType.MViewSyn)
            Case "INDEX"
                getDBObjectNo = CStr(EnmDBObjectType.Index)
            Case "FK"
                getDBObjectNo = CStr(EnmDBObjectType.ForeignKey)
            Case "TRIGGER"
                getDBObjectNo = CStr(EnmDBObjectType.Trigger)
            Case Else
                getDBObjectNo = ""
        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： EXCEL種別
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getInExcelName(iType As EnmInExcel) As String

        ' Display label for each Excel layout; values not listed give "".
        Select Case iType
            Case EnmInExcel.A4H
                getInExcelName = "A4横"
            Case EnmInExcel.A4V
                getInExcelName = "A4縦"
            Case EnmInExcel.A5M2
                getInExcelName = "A5M2"
            Case Else
                getInExcelName = ""
        End Select
    End Function
    '********************************************************************************
    ' * 機能     ： 出力デザイン種別
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getOutputType(iType As String) As String

        ' The design type arrives as text, so it is compared with "1" and "2"; anything else gives
        ' "".
        Select Case iType
            Case CStr(1)
                getOutputType = "A4横"
            Case CStr(2)
                getOutputType = "A4縦"
            Case Else
                getOutputType = ""
        End Select
    End Function
    '********************************************************************************
    ' * 機能     ： ロゴアニメーション種別
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getLogoModeName(iMode As EnmLogoMode) As String

        ' Preset, because the Select below has no Else branch.
        getLogoModeName = ""

        ' Any value not listed returns "".
        Select Case iMode
            Case EnmLogoMode.None
                getLogoModeName = "None"
            Case EnmLogoMode.Vibration
                getLogoModeName = "Vibration"
            Case EnmLogoMode.Seesaw
                getLogoModeName = "Seesaw"
            Case EnmLogoMode.HeartBeat
                getLogoModeName = "HeartBeat"
        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： ロゴアニメーション種別（Lvl含む）
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getLogoModeLvlName(iModeLvl As EnmLogoModeLvl) As String

        getLogoModeLvlName = ""

        ' Name for each speed level; this is the inverse of getLogoModeLvl for the four named
        ' levels.
        Select Case iModeLvl
            Case EnmLogoModeLvl.Slowly
                getLogoModeLvlName = "Slowly"
            Case EnmLogoModeLvl.Normal
                getLogoModeLvlName = "Normal"
            Case EnmLogoModeLvl.Fast
                getLogoModeLvlName = "Fast"
            Case EnmLogoModeLvl.Random
                getLogoModeLvlName = "Random"
            Case Else
                getLogoModeLvlName = ""
        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： ロゴアニメーション種別（Lvl含む）（ID->名称)
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getLogoModeLvl(iModeLvlName As String) As EnmLogoModeLvl

        getLogoModeLvl = EnmLogoModeLvl.Slowly

        ' Exact, case-sensitive match on the level name. Example: "fast" is not "Fast" and falls
        ' to None.
        Select Case iModeLvlName
            Case "Slowly"
                getLogoModeLvl = EnmLogoModeLvl.Slowly
            Case "Normal"
                getLogoModeLvl = EnmLogoModeLvl.Normal
            Case "Fast"
                getLogoModeLvl = EnmLogoModeLvl.Fast
            Case "Random"
                getLogoModeLvl = EnmLogoModeLvl.Random
            ' Every path through the Select assigns a result, and unknown names give None.
            Case Else
                getLogoModeLvl = EnmLogoModeLvl.None
        End Select


    End Function
    '********************************************************************************
    ' * 機能     ： トリガーイベント
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getEvenName(iEventNo As EnmTrigerEventNo) As String

        ' Preset result for event numbers the Select does not list.
        getEvenName = ""
        Select Case iEventNo
            Case EnmTrigerEventNo.Insert
                getEvenName = "INSERT"
            Case EnmTrigerEventNo.Update
                getEvenName = "UPDATE"
            Case EnmTrigerEventNo.Delete
                getEvenName = "DELETE"
            ' Unknown maps to the text "NONE", while values that are not listed stay "".
            Case EnmTrigerEventNo.Unknown
                getEvenName = "NONE"
        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： 定義書DBファイル名
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getExcelSubFileName(iFullPath As Boolean, iExcelPath As Boolean, iTimestamp As Boolean, iExt As Boolean) As String

        getExcelSubFileName = ""

        ' The full-path flag wins over the relative-path flag. Without either, the result is a
        ' bare file name.
        If iFullPath = True Then
            getExcelSubFileName = getExcelSubFileName & pCurrentPath & ".\excel\"
        ElseIf iExcelPath = True Then
            getExcelSubFileName = ".\excel\"
        End If

        ' The timestamp uses the current local time at second precision. Example (False, True,
        ' True, True) gives .\excel\DatabaseDefineSubInfo_yyyyMMdd_HHmmss.xlsx.
        If iTimestamp = True Then
            getExcelSubFileName = getExcelSubFileName & "DatabaseDefineSubInfo_" & Format(Now, "yyyyMMdd_HHmmss")
        Else
            getExcelSubFileName = getExcelSubFileName & "DatabaseDefineSubInfo"
        End If

        ' Callers that pass iExt = False get the name without the extension.
        If iExt = True Then
            getExcelSubFileName = getExcelSubFileName & ".xlsx"
        End If

    End Function
    '********************************************************************************
    ' * 機能     ： 定義書ファイル名
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getTableDefineExcelFileName(iFullPath As Boolean, iExcelPath As Boolean, iTimestamp As Boolean, iExt As Boolean, Optional iTempSw As Boolean = False) As String

        getTableDefineExcelFileName = ""

        ' The full form passes through Path.GetFullPath, which resolves the ".\.." segments to an
        ' absolute folder. chkSettings relies on this exact text when it compares paths.
        If iFullPath = True Then
            getTableDefineExcelFileName = getTableDefineExcelFileName & Path.GetFullPath(pCurrentPath & ".\..\output\excel\")
        ElseIf iExcelPath = True Then
            getTableDefineExcelFileName = getTableDefineExcelFileName & "excel\"
        End If

        ' Parts are appended in a fixed order: base name, optional "_temp", optional timestamp,
        ' optional extension. Example (False, False, True, True, True) gives
        ' DatabaseDefine_temp_yyyyMMdd_HHmmss.xlsx.
        getTableDefineExcelFileName = getTableDefineExcelFileName & "DatabaseDefine"
        If iTempSw = True Then
            getTableDefineExcelFileName = getTableDefineExcelFileName & "_temp"
        End If

        ' The timestamp resolves to the second, so two calls within the same second give the same
        ' name.
        If iTimestamp = True Then
            getTableDefineExcelFileName = getTableDefineExcelFileName & "_" & Format(Now, "yyyyMMdd_HHmmss")
        End If

        If iExt = True Then
            getTableDefineExcelFileName = getTableDefineExcelFileName & ".xlsx"
        End If

    End Function
    '********************************************************************************
    ' * 機能     ： チェック対象ファイル生成用ファイル名
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getCheckResultExcelName(iExcelName As String) As String

        Dim strWork As String
        Dim strExt As String

        ' GetFileNameWithoutExtension drops the folder as well, so the result is a bare file name
        ' and the caller must add any directory.
        strExt = System.IO.Path.GetExtension(iExcelName)
        strWork = System.IO.Path.GetFileNameWithoutExtension(iExcelName)

        ' A name that already ends in an "_yyyy-MM-dd_HH-mm-ss" stamp has it removed first, so
        ' repeated runs replace the stamp rather than adding another.
        If Regex.Match(strWork, "_[0-9]{4}-[0-9]{2}-[0-9]{2}_[0-9]{2}-[0-9]{2}-[0-9]{2}$").Value <> "" Then
            ' The stamp is exactly 20 characters: the underscore, the 10-character date, a second
            ' underscore and the 8-character time. Example: def_0000-00-00_00-00-00 becomes def.
            strWork = Mid(strWork, 1, Len(strWork) - 20)
        End If

        ' The new stamp uses hyphens, unlike the underscore-free yyyyMMdd_HHmmss stamp used for
        ' backups, so it matches the pattern stripped above.
        getCheckResultExcelName = strWork & "_" & Format(Now, "yyyy-MM-dd_HH-mm-ss") & strExt

    End Function
    '********************************************************************************
    ' * 機能     ： 更新されるファイルをコピー
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function creExcelBackup(iExcelPath As String, Optional iDefSw As Boolean = False) As Boolean

        Dim sBackupPath As String

        ' Excelファイルが存在しない場合
        If Not File.Exists(iExcelPath) Then
            ' With nothing to back up, the call reports success so that callers carry on and
            ' create the file.
            creExcelBackup = True
            Exit Function
        End If

        ' iDefSw picks the backup folder and name scheme: the definition workbook, or the sub-info
        ' workbook by default. Both names carry a timestamp that resolves to the second.
        If iDefSw = True Then
            sBackupPath = pCurrentPath & ".\..\output\backup\databasedefine\" & getTableDefineExcelFileName(False, False, True, True)
        Else
            sBackupPath = pCurrentPath & ".\..\output\backup\databasedefinesubinfo\" & getExcelSubFileName(False, False, True, True)
        End If

        ' File.Copy without the overwrite flag throws IOException if the target exists, for
        ' example after two backups in the same second. Nothing here catches it, so the exception
        ' reaches the caller.
        File.Copy(iExcelPath, sBackupPath)

        creExcelBackup = True

    End Function

    '********************************************************************************
    ' * 機能     ： 定義追加情報CSV連想配列取得
    ' * 機能説明 ： CSV名 -> 連想配列
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getSubInfoCSV(iCsvDirPath As String) As Collection

        Dim colSubInfoList As New Collection
        Dim arrCsvWork As String()()

        Dim strFilePath As String
        Dim i As Integer

        ' Walks every row of clsSubInfo.CsvArray, using column 0 as the file name and column 1 as
        ' the field count passed to getCsv.
        For i = 0 To UBound(clsSubInfo.CsvArray, 1)

            strFilePath = iCsvDirPath & clsSubInfo.CsvArray(i, 0)

            If File.Exists(strFilePath) Then
                ' iCsvDirPath must end with a separator, because it is joined directly to the file
                ' name.
                arrCsvWork = getCsv(strFilePath, clsSubInfo.CsvArray(i, 1))
            Else
                ' A missing file becomes an empty array rather than Nothing, so every key in the
                ' result maps to an array that can be looped over.
                ReDim arrCsvWork(-1)
            End If

            ' The file name is the key in the Collection, so callers fetch a table with
            ' colSubInfoList("table.csv").
            colSubInfoList.Add(arrCsvWork, clsSubInfo.CsvArray(i, 0))

        Next

        getSubInfoCSV = colSubInfoList

    End Function

    '********************************************************************************
    ' * 機能     ： 定義追加情報CSV更新
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function updSubInfoCsvFile(iTableList As clsSubInfo.TableCsvCols(), iTableColList As clsSubInfo.TableColCsvCols(), iTriggerList As clsSubInfo.TriggerCsvCols(), iFuncProcList As clsSubInfo.FuncProcCsvCols(), ByRef oSubInfoErr As clsSubInfo.ErrorInfo()) As Boolean

        ' An exception at any step jumps to the handler. The result then stays False and an entry
        ' is appended to oSubInfoErr.
        On Error GoTo Exception

        Dim strWriteData As String
        Dim strWriteFile As String
        Dim swWriter As StreamWriter
        Dim strBackupFile As String
        Dim lErrCountSubInfo As Long = 0

        ' Set to False up front, so only a full run through all four files reports True.
        updSubInfoCsvFile = False

        strWriteFile = pCurrentPath & ".\csv\table.csv"
        ' The backup name is the CSV name plus the current timestamp. Each file takes its own
        ' timestamp, so the four backups can differ by a second.
        strBackupFile = pCurrentPath & ".\..\output\backup\table.csv." & Format(Now, "yyyyMMdd_HHmmss")
        ' The old file is moved, not copied, so the StreamWriter below always starts a new file.
        ' File.Move needs the output\backup folder, which AppSettings creates.
        If File.Exists(strWriteFile) Then File.Move(strWriteFile, strBackupFile)
        swWriter = New StreamWriter(strWriteFile, False)
        For Each itmTable In iTableList
            ' Fields are joined with bare commas and written without quotes, so a comma inside a
            ' name or comment becomes an extra field when getSettingsAllCsvData reads the file
            ' back.
            strWriteData = itmTable.Id & "," & itmTable.Name & "," & itmTable.Comment & "," & itmTable.Tag
            swWriter.WriteLine(strWriteData)
        Next
        swWriter.Close()
        swWriter.Dispose()

        strWriteFile = pCurrentPath & ".\csv\table-col.csv"
        strBackupFile = pCurrentPath & ".\..\output\backup\table-col.csv." & Format(Now, "yyyyMMdd_HHmmss")
        If File.Exists(strWriteFile) Then File.Move(strWriteFile, strBackupFile)
        swWriter = New StreamWriter(strWriteFile, False)
        For Each itmTableCol In iTableColList
            ' The column and trigger files put the owning table's id first, unlike table.csv and
            ' func_proc.csv, which start with the object's own id.
            strWriteData = itmTableCol.TableId & "," & itmTableCol.Id & "," & itmTableCol.Name & "," & itmTableCol.Comment
            swWriter.WriteLine(strWriteData)
        Next
        swWriter.Close()
        swWriter.Dispose()

        strWriteFile = pCurrentPath & ".\csv\trigger.csv"
        strBackupFile = pCurrentPath & ".\..\output\backup\trigger.csv." & Format(Now, "yyyyMMdd_HHmmss")
        If File.Exists(strWriteFile) Then File.Move(strWriteFile, strBackupFile)
        swWriter = New StreamWriter(strWriteFile, False)
        For Each itmTrigger In iTriggerList
            strWriteData = itmTrigger.TableId & "," & itmTrigger.Id & "," & itmTrigger.Name & "," & itmTrigger.Comment
            swWriter.WriteLine(strWriteData)
        Next
        swWriter.Close()
        swWriter.Dispose()

        strWriteFile = pCurrentPath & ".\csv\func_proc.csv"
        strBackupFile = pCurrentPath & ".\..\output\backup\func_proc.csv." & Format(Now, "yyyyMMdd_HHmmss")
        If File.Exists(strWriteFile) Then File.Move(strWriteFile, strBackupFile)
        swWriter = New StreamWriter(strWriteFile, False)
        For Each itmFuncProc In iFuncProcList
            strWriteData = itmFuncProc.Id & "," & itmFuncProc.Name & "," & itmFuncProc.Comment & "," & itmFuncProc.Tag
            swWriter.WriteLine(strWriteData)
        Next
        swWriter.Close()
        swWriter.Dispose()

        updSubInfoCsvFile = True

Exit Function

Exception:

    '書き込み中のファイルを閉じ、失敗したファイル名で記録する
    If swWriter IsNot Nothing Then swWriter.Dispose()
    ' Appends one slot to the caller's error array. UBound needs oSubInfoErr to already be an
    ' array, even an empty one.
    lErrCountSubInfo = UBound(oSubInfoErr, 1) + 1
    ReDim Preserve oSubInfoErr(lErrCountSubInfo)

    ' strWriteFile still holds the file that was being written when the error occurred. Files
    ' finished before it have already been replaced, and their old copies stay in the backup
    ' folder.
    oSubInfoErr(lErrCountSubInfo).CsvType = Path.GetFileName(strWriteFile)
    oSubInfoErr(lErrCountSubInfo).ColLine = 0
    oSubInfoErr(lErrCountSubInfo).RowLine = 0
    oSubInfoErr(lErrCountSubInfo).Message = "SubInfo " & Path.GetFileName(strWriteFile) & " Update Exception : " & Err.Number & " : " & Err.Description

End Function

    '********************************************************************************
    ' * 機能     ： DB接続要否判定関数
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function judgeSshConnect(iDbType As EnmDB) As Boolean

        ' Any type not listed, including MySQL, PostgreSQL, OracleH and SQLServer, leaves this
        ' True.
        judgeSshConnect = True

        ' These sources return False: file-based inputs, Oracle and Windows-authenticated SQL
        ' Server.
        Select Case iDbType
            Case EnmDB.A5M2, EnmDB.SQLite, EnmDB.Oracle, EnmDB.SQLServerW, EnmDB.Excel
                judgeSshConnect = False
            Case Else
        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： 開始前設定チェック
    ' * 機能説明 ： 接続エラーレベルまで
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function chkSettings(iSettings As TypSettings) As String

        ' An empty string means the settings passed. Otherwise the first failing check's message
        ' is returned, so at most one problem is reported per call.
        chkSettings = ""

        ' Only the fields relevant to the chosen source are checked. A value not covered by any
        ' case falls to the "no database" message.
        Select Case iSettings.Dbtype

            Case EnmDB.A5M2

                If Trim(iSettings.A5ERPath) = "" Then
                    chkSettings = "ER図ファイルが設定されていません"
                ElseIf File.Exists(Trim(iSettings.A5ERPath)) = False Then
                    chkSettings = "指定したER図ファイルは存在しません : " & Trim(iSettings.A5ERPath)
                End If

            Case EnmDB.MySQL, EnmDB.PostgreSQL, EnmDB.OracleH, EnmDB.SQLServer

                ' Server, database, user and password are checked in that order, compared to ""
                ' without trimming, so a value of spaces passes.
                If iSettings.Host = "" Then
                    chkSettings = "接続先サーバーが指定されていません"
                ElseIf iSettings.Dbname = "" Then
                    chkSettings = "接続先データベースが指定されていません"
                ElseIf iSettings.Userid = "" Then
                    chkSettings = "データベースログインユーザーが指定されていません"
                ElseIf iSettings.Password_text = "" Then
                    chkSettings = "データベースログインパスワードが指定されていません"
                ElseIf iSettings.Dbtype = EnmDB.PostgreSQL Then
                    If iSettings.SchemaSw = True And iSettings.Schema = "" Then
                        chkSettings = "スキーマが指定されていません"
                    End If
                End If

            Case EnmDB.SQLite

                If Trim(iSettings.SQLitePath) = "" Then
                    chkSettings = "SQLiteファイルが設定されていません"
                ElseIf File.Exists(Trim(iSettings.SQLitePath)) = False Then
                    chkSettings = "指定したSQLiteファイルは存在しません : " & Trim(iSettings.SQLitePath)
                End If

            Case EnmDB.Oracle

                If iSettings.Tns = "" Then
                    chkSettings = "接続先TNSが指定されていません"
                ElseIf iSettings.Userid = "" Then
                    chkSettings = "データベースログインユーザーが指定されていません"
                ElseIf iSettings.Password_text = "" Then
                    chkSettings = "データベースログインパスワードが指定されていません"
                End If

            Case EnmDB.SQLServerW

                If iSettings.Host = "" Then
                    chkSettings = "接続先サーバーが指定されていません"
                ElseIf iSettings.Dbname = "" Then
                    chkSettings = "接続先データベースが指定されていません"
                End If

            Case EnmDB.Excel

                ' The Excel source must name an existing file, have both type selectors set to
                ' something other than -1 and, when Excel output is on, not be the output file
                ' itself.
                If Trim(iSettings.ExcelDefinePath) = "" Then

                    chkSettings = "Excel定義書ファイルが設定されていません"

                ElseIf File.Exists(Trim(iSettings.ExcelDefinePath)) = False Then
                    chkSettings = "指定したExcel定義書ファイルは存在しません : " & Trim(iSettings.ExcelDefinePath)
                ElseIf iSettings.ExcelDefineType = -1 Then
                    chkSettings = "対象Excel種別が指定されていません"
                ElseIf iSettings.ExcelDbtype = -1 Then
                    chkSettings = "対象データベースが指定されていません"
                ElseIf iSettings.OutEXCEL = True Then
                    ' Exact string comparison with the absolute output path, so the same file
                    ' written in a different form, for example with another case or a relative
                    ' path, passes.
                    If iSettings.ExcelDefinePath = getTableDefineExcelFileName(True, False, False, True) Then
                        chkSettings = "入力ファイル = 出力ファイルになってしまっています"
                    End If
                End If

            Case Else

                ' This is also the result when Dbtype has no recognised value.
                chkSettings = "データベースが指定されていません"

        End Select

    End Function
    '********************************************************************************
    ' * 機能     ： レスポンシブ対応HTML作成
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function repHTML(iHTML As String, iTargetId As String, iRepHtml As String) As String

        Dim doc As New HtmlAgilityPack.HtmlDocument

        ' HtmlAgilityPack parses the whole page and returns it re-serialised from DocumentNode, so
        ' unchanged parts may differ slightly in formatting from iHTML.
        doc.LoadHtml(iHTML)
        ' GetElementbyId returns Nothing when no element has that id, and setting InnerHtml on it
        ' then throws. The target id must exist in the template.
        doc.GetElementbyId(iTargetId).InnerHtml = iRepHtml

        repHTML = doc.DocumentNode.OuterHtml

    End Function
    '********************************************************************************
    ' * 機能     ： 除外テーブルリスト作成
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function creExclusionTables(iSettings As TypSettings, ByRef oExclutionTables As Object, ByRef oErr As String) As Boolean

        ' The setting is split on every comma. Example: "log_*,,tmp" gives three items, and the
        ' empty middle item is skipped below.
        Dim arrWork As String() = iSettings.ExclusionTables.Split(New String() {","}, StringSplitOptions.None)
        Dim arrWorkRet As String() = {}
        Dim lCount As Integer = 0

        creExclusionTables = False

        For Each item In arrWork

            ' Blank items are dropped, but kept items are stored untrimmed, so the text between
            ' commas is used exactly as typed.
            If Trim(item) = "" Then
                Continue For
            End If

            Try
                ' Excel sources skip the character check. Every other source may use only letters,
                ' digits, underscore, hyphen and the * wildcard.
                If iSettings.Dbtype <> EnmDB.Excel Then
                    ' A space counts as a bad character, so for a database source "users, log_*"
                    ' fails on " log_*" and that item is returned in oErr.
                    If Regex.Match(item, "[^a-zA-Z0-9_\-\*]").Value <> "" Then
                        oExclutionTables = Nothing
                        oErr = item
                        Exit Function
                    End If
                End If
            Catch ex As System.Exception
                oExclutionTables = Nothing
                oErr = item
                Exit Function
            End Try

            ' Grows the result by one slot for each accepted item, in the order the items appear.
            ReDim Preserve arrWorkRet(lCount)
            arrWorkRet(lCount) = item
            lCount = lCount + 1

        Next

        ' On success oExclutionTables holds a String array, possibly empty, which exclusionTable
        ' then loops over.
        oExclutionTables = arrWorkRet
        creExclusionTables = True

    End Function

    '********************************************************************************
    ' * 機能     ： 除外テーブル実行
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function exclusionTable(iTables As System.Data.DataTable, iExclutionTables As Object, ByRef oTableList As System.Data.DataTable) As Boolean

        Dim eDBObjectType As EnmDBObjectType                            'オブジェクトタイプ
        Dim oDestRow As DataRow                                         'Row設定先
        Dim bHitSw As Boolean
        Dim dtTableList As System.Data.DataTable

        '除外テーブル
        exclusionTable = False

        ' With no input rows, this returns True without assigning oTableList, so the caller's
        ' variable keeps whatever it held before.
        If iTables.Rows.Count = 0 Then
            exclusionTable = True
        Else

            'データセット初期作成時と同様のデータセットを作成
            dtTableList = getInitTableList()

            For Each drTable As DataRow In iTables.Rows

                ' The numeric objtypeno column is read as the object type, and only table-like
                ' rows are considered.
                eDBObjectType = drTable("objtypeno")

                ' Tables, views, materialized views and their synonyms are kept unless a pattern
                ' excludes them. Every other type, such as index, foreign key or trigger, is
                ' dropped from the result.
                If eDBObjectType = EnmDBObjectType.Table Or _
                    eDBObjectType = EnmDBObjectType.View Or _
                    eDBObjectType = EnmDBObjectType.MView Or _
                    eDBObjectType = EnmDBObjectType.TableSyn Or _
                    eDBObjectType = EnmDBObjectType.ViewSyn Or _
                    eDBObjectType = EnmDBObjectType.MViewSyn Then

                    bHitSw = False

                    For Each itmEx In iExclutionTables

                        ' Each pattern becomes a regex with * replaced by .*, and both sides are
                        ' lowercased. The match is not anchored, so "log" excludes
                        ' "user_log_hist", and "log_*" excludes any id that contains "log_".
                        If Regex.Match(drTable("objid").ToLower, itmEx.Replace("*", ".*").ToLower).Value <> "" Then
                            bHitSw = True
                            Exit For
                        End If
                    Next

                    ' A row is copied only when no pattern matched. Copying ItemArray needs the
                    ' new table to have the same column order as iTables.
                    If bHitSw = False Then
                        oDestRow = dtTableList.NewRow()
                        oDestRow.ItemArray = drTable.ItemArray
                        dtTableList.Rows.Add(oDestRow)
                    End If
                End If

            Next

            ' oTableList is always a new table here, even when every row was excluded.
            oTableList = dtTableList
            exclusionTable = True
        End If

    End Function

    '********************************************************************************
    ' * 機能     ： SQL文から使用テーブル抽出
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getUseTables(iSettings As TypSettings, iText As String, iTables As System.Data.DataTable) As String()

        Dim sWork(-1) As String
        Dim lCount As Long = 0                                            'テーブル数

        Dim strTableId As String = ""
        Dim drTable As DataRow

        ' Loops over the known tables rather than over the text, so each table row is reported at
        ' most once, in the order of iTables.
        For Each drTable In iTables.Rows

            strTableId = drTable("objid")
            ' The comparison ignores case because both sides are uppercased. The id must be
            ' preceded by whitespace, a parenthesis or a dot and followed by one of those or a
            ' semicolon. So "FROM users;" finds USERS, but an id at the very start or end of the
            ' text is not found.
            If Regex.IsMatch(iText.ToUpper, "[\s\(\)\.]" & Regex.Escape(strTableId.ToUpper) & "[\s\(\);\.]") Then

                ReDim Preserve sWork(lCount)
                sWork(lCount) = drTable("objid")
                lCount = lCount + 1

            End If

        Next

        ' The array is empty when no table is found.
        getUseTables = sWork

    End Function

    '********************************************************************************
    ' * 機能     ： 現在処理ステータスの取得
    ' * 機能説明 ： 
    ' * 備考     ： 
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function getProcStatus() As String

        ' When the status file is missing or has no lines, the result is "1".
        Dim strResult As String = "1"
        Dim sResPath As String

        sResPath = pCurrentPath & ".\..\output\proc_status"

        ' Only the last line of the file survives the loop, so the status is whatever was written
        ' most recently at the end of the file.
        If File.Exists(sResPath) Then
            For Each sLine As String In File.ReadLines(sResPath)
                strResult = sLine
            Next
        End If

        getProcStatus = strResult

    End Function

    '********************************************************************************
    ' * 機能     ： 同義語判定
    ' * 機能説明 ： 処理の性質上オブジェクト種別毎に処理が異なるため
    ' * 備考     ： TableとViewは同一処理可
    ' * 引数     ： 
    ' * 戻り値   ： 
    ' ********************************************************************************
    Public Function judgeSynonym(iObjType As EnmDBObjectType) As Boolean

        judgeSynonym = False

        ' True only for the three synonym types, so callers can send synonyms down a separate path
        ' from the objects they refer to.
        If iObjType = EnmDBObjectType.TableSyn Or iObjType = EnmDBObjectType.ViewSyn Or iObjType = EnmDBObjectType.MViewSyn Then
            judgeSynonym = True
        End If

    End Function


End Module
