''' <summary>
''' Collects database object definitions and writes them out as XML files. creDatabaseInfoDATA
''' drives the run: it clears the output folders, optionally opens an SSH tunnel, connects through
''' getConnection, and builds the target list with getTableList and getTargetTableList. It then
''' calls the get*Info dispatchers for each target, each choosing a per-database helper from
''' iSettings.Dbtype, and writes XML per object. getTargetTableList, sumTriggerInfo, sumFuncProcInfo
''' and creTableColSheet merge names and comments read from the database into the shared pSubInfo
''' CSV arrays. The getInit* functions define the DataTable layouts that rows are copied between by
''' position.
''' </summary>
Module modGetData

    ''' <summary>
    ''' データベース定義情報取得
    ''' </summary>
    ''' <param name="iSettings"></param>
    ''' <param name="iLogPath"></param>
    ''' <returns></returns>
    Public Function creDatabaseInfoDATA(ByRef iSettings As TypSettings, iLogPath As String, ByRef oWarnSw As Boolean) As Boolean

        ' Returns True when the run finishes or when no target tables remain. Returns False when
        ' an output folder cannot be cleared, the connection or table list fails, the common XML
        ' fails, or an error is raised. Every raised error, including the stop exceptions thrown
        ' after getProcStatus checks, jumps to the Err label, which closes the connection and
        ' tunnel. oWarnSw is set to True on each early failure return and copied from warnSw at
        ' the successful end. It is left as the caller passed it on the raised-error path.
        On Error GoTo Err
        ' conn is declared without a type, so it is Object and late bound. Each database helper
        ' hands back its own connection object, and Close, Dispose and DBNumber are resolved at
        ' run time.
        Dim conn = Nothing
        Dim wTableInfo As New Collection 'テーブル定義
        Dim wIndexInfo() As Collection = {} 'INDEX情報
        Dim viewH As Object = {}
        Dim wViewInfo As New Collection  'View情報
        Dim fkInfo() As Collection = {} 'FK情報
        ' wTriggerInfo holds the triggers of the current table only. triggerH accumulates the
        ' triggers of every table, with triggerCnt as its fill count, for sumTriggerInfo after the
        ' loop.
        Dim wTriggerInfo() As TypTriggerInfo = {} 'Trigger情報
        Dim triggerH() As TypTriggerInfo = {} 'triggerList
        Dim srcInfo() As TypSrcInfo = {} 'ストアド関数定義
        Dim srcCnt As Long = 0 'srcCnt
        Dim triggerCnt As Long = 0 'triggerCnt
        Dim tableList As DataTable
        Dim tableListUI As DataTable
        Dim tableListTgt As DataTable
        Dim tableListComp As DataTable
        Dim exclusionStr As String = ""  '除外リスト文字列
        Dim dbVersion As String = ""          'DBバーション
        Dim dbTypeName As String = ""          'DB Type
        ' warnSw records non-fatal problems such as a skipped table or a failed trigger, key or
        ' source fetch. It reaches oWarnSw only at the successful end of the run.
        Dim warnSw As Boolean = False
        Dim distSw As Boolean = False
        ' The three *Necessary flags are reset for each table and record whether index, foreign
        ' key and trigger XML were written for it; they become the exist_* flags of that table.
        Dim idxNecessary As Boolean = False
        Dim fkNecessary As Boolean = False
        Dim trNecessary As Boolean = False
        Dim wSQLDr() As System.Data.DataRow = Nothing
        Dim wSQLDr1 As System.Data.DataRow

        Dim wExecResultPath As String
        Dim sshClient As Renci.SshNet.SshClient = Nothing
        Dim forwardedPortLocal As Renci.SshNet.ForwardedPortLocal = Nothing

        Dim wSection = "get table info (all)"
        writeLog(iLogPath, wSection & " ----- start -----", True)
        ' The file starts with a "0," line and a timestamp and is replaced by a "1," line only
        ' after the common XML is written. "0," therefore remains after any failure and after the
        ' empty-target return.
        wExecResultPath = pCurrentPath & ".\..\output\exec_result"
        writeLog(wExecResultPath, "0," & Date.Now.ToString("yyyy/MM/dd HH:mm:ss"), False)

        writeLog(iLogPath, "csv delete", True)
        ' Each of the six output folders is emptied before anything is read. The first folder that
        ' fails ends the run before any connection or tunnel exists, so these returns need no
        ' cleanup.
        If Not dirFileAllDelete(".\..\output\tablexml\", iLogPath) Then
            oWarnSw = True
            Return False
        End If

        If Not dirFileAllDelete(".\..\output\indexxml\", iLogPath) Then
            oWarnSw = True
            Return False
        End If

        If Not dirFileAllDelete(".\..\output\foreignkeyxml\", iLogPath) Then
            oWarnSw = True
            Return False
        End If

        If Not dirFileAllDelete(".\..\output\viewxml\", iLogPath) Then
            oWarnSw = True
            Return False
        End If

        If Not dirFileAllDelete(".\..\output\triggerxml\", iLogPath) Then
            oWarnSw = True
            Return False
        End If

        If Not dirFileAllDelete(".\..\output\srcxml\", iLogPath) Then
            oWarnSw = True
            Return False
        End If

        'ステータスチェック
        If getProcStatus() = "0" Then
            ' A status of "0" means a stop was requested. The exception is caught by On Error GoTo
            ' Err, which closes whatever is open and returns False. The same check is repeated
            ' between each later stage and before each table.
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        ' Excel and A5M2 have no server, so no tunnel is opened and no connect line is logged for
        ' them.
        If iSettings.Dbtype <> EnmDB.A5M2 And iSettings.Dbtype <> EnmDB.Excel Then
            'SSH接続
            If iSettings.SshSw Then
                ' The client authenticates either with the password or with a private key file; in
                ' the key case SshPassword is passed as the key file's passphrase.
                Dim sshClientSetting As Renci.SshNet.ConnectionInfo
                If iSettings.SshOpt = EnmSshOpt.Password Then
                    'パスワード認証の場合
                    sshClientSetting = New Renci.SshNet.PasswordConnectionInfo(iSettings.SshHost, iSettings.SshUser, iSettings.SshPassword)
                    sshClient = New Renci.SshNet.SshClient(sshClientSetting)
                Else
                    '公開鍵認証の場合
                    sshClientSetting = New Renci.SshNet.PrivateKeyConnectionInfo(iSettings.SshHost, iSettings.SshUser, New Renci.SshNet.PrivateKeyFile(iSettings.SshAuthKeyFilePath, iSettings.SshPassword))
                    sshClient = New Renci.SshNet.SshClient(sshClientSetting)
                End If

                sshClient.Connect()

                forwardedPortLocal = New Renci.SshNet.ForwardedPortLocal("127.0.0.1", iSettings.Host, iSettings.Port)
                sshClient.AddForwardedPort(forwardedPortLocal)
                forwardedPortLocal.Start()

                iSettings.SshBoundHost = forwardedPortLocal.BoundHost
                iSettings.SshBoundPort = forwardedPortLocal.BoundPort

            End If
            writeLog(iLogPath, "db connect", True)
        End If

        'DB接続（失敗時は Err で SSH トンネルを閉じる）
        If Not getConnection(iSettings, iLogPath, conn, dbVersion, dbTypeName, warnSw) Then
            oWarnSw = True
            GoTo Err
        End If

        'ステータスチェック
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        writeLog(iLogPath, "get table list", True)
        ' excelAddTables stays Nothing unless the ADD sheet is read; rows whose addtableflg is "1"
        ' take their definition from it in the loop below.
        Dim excelAddTables As Collection = Nothing
        ' tableListUI starts as an empty list and is replaced by the ADD sheet's TableList only
        ' when AddExcelDefineSw is set and the sheet loads. It is the overlay that
        ' getTargetTableList merges onto the database list.
        tableListUI = getInitTableList()
        If iSettings.AddExcelDefineSw Then
            'Excel ADDシート取得
            writeLog(iLogPath, "get add table list", True)
            If getAddExcelDefine(iSettings, excelAddTables, warnSw, iLogPath) Then
                tableListUI = excelAddTables.Item("TableList")
            End If
        End If

        'データベースからテーブルリストを取得
        writeLog(iLogPath, "get exclusion tables", True)
        'ステータスチェック
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If
        tableListComp = getInitTableList()
        ' getTableList replaces tableListComp with the list built by the database helper. A Dbtype
        ' with no case there returns True with an empty table.
        If Not getTableList(conn, iSettings, iLogPath, tableListComp) Then
            oWarnSw = True
            GoTo Err
        End If

        'ステータスチェック
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        '対象テーブルリスト作成
        tableList = getInitTableList()
        tableListTgt = getInitTableList()
        Dim exclusionList() As String = {}
        creExclusionTables(iSettings, exclusionList, exclusionStr) '除外テーブルリスト作成
        ' The argument order matters: the raw target rows come back in tableList, and the display
        ' copy, with names, comments and tags taken from the table CSV, comes back in
        ' tableListTgt. The loop below walks tableListTgt and writes the exist_* flags back into
        ' tableList, which feeds the common XML. The Boolean result is not checked; on an error
        ' both lists keep the empty tables created just above, which leads into the no-target
        ' return.
        getTargetTableList(tableListComp, tableListUI, exclusionList,
                            iSettings, iLogPath, tableList, tableListTgt)

        '0件の場合、処理終了
        If tableListTgt.Rows.Count = 0 Then
            ' An empty target list ends the run as success with a warning. No common XML is
            ' written and exec_result keeps its "0" line. The connection and the tunnel are
            ' closed first.
            writeLog(iLogPath, wSection & " : 対象テーブルがありません", True)
            writeLog(iLogPath, wSection & " ----- end -----", True)
            oWarnSw = True
            ' The Dbtype test keeps the Excel and A5M2 connections open, as everywhere in this
            ' method. The tunnel is stopped only when one was started.
            If conn IsNot Nothing And iSettings.Dbtype <> EnmDB.A5M2 And iSettings.Dbtype <> EnmDB.Excel Then conn.Close()
            If forwardedPortLocal IsNot Nothing Then forwardedPortLocal.Stop() : sshClient.Disconnect()
            Return True
        End If

        'ステータスチェック
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        writeLog(iLogPath, "create table.csv", True)
        ' Each failure below sets warnSw and skips the rest of that table, including copying its
        ' exist_* flags into tableList.
        For Each wTableH As DataRow In tableListTgt.Rows
            'ステータスチェック
            If getProcStatus() = "0" Then
                Throw New Exception(C_PROCESS_STOP_MSG)
            End If

            writeLog(iLogPath, "  " & wTableH("objid").ToString, True)
            idxNecessary = False
            fkNecessary = False
            trNecessary = False
            'table (columns,index,foreignkey) info get
            If wTableH("addtableflg") = "1" Then
                'table (columns,index,foreignkey) info get (add from excel define file)
                If Not getTableInfoExcel(excelAddTables, iSettings, wTableH, wTableInfo) Then
                    'tableがExcelに存在しない場合
                    warnSw = True
                    Continue For
                End If

                'tableinfo xml create
                If Not creTableXML_DATA(wTableH,
                                         wTableInfo, iSettings, iLogPath) Then
                    warnSw = True
                    Continue For
                End If
                ' Rows from the Excel ADD sheet get table XML only. The index, foreign key,
                ' trigger and view steps below are reached only by rows whose addtableflg is not
                ' "1".
                writeLog(iLogPath, "    table xml file create", True)

            Else
                'table info get
                If Not getTableInfo(conn, iSettings, wTableH, iLogPath, wTableInfo) Then
                    warnSw = True
                    Continue For
                End If

                'tableinfo xml create
                If Not creTableXML_DATA(wTableH,
                                         wTableInfo, iSettings, iLogPath) Then
                    warnSw = True
                    Continue For
                End If
                writeLog(iLogPath, "    table xml file create", True)

                ' Index, foreign key and trigger data are fetched only for plain tables; views and
                ' synonyms go straight to the view step. For SQLite, getForeignKeyInfo has no case
                ' and returns an empty array, so this step logs "foreign key none". The SQLite
                ' keys are collected in the separate pass after the loop.
                If wTableH("objtypeno") = EnmDBObjectType.Table Then

                    'index info get
                    If Not getIndexInfo(conn, iSettings, wTableH, iLogPath, wIndexInfo) Then
                        warnSw = True
                        Continue For
                    End If

                    ' An empty array from getIndexInfo is not a failure: the table gets no index
                    ' XML and idxNecessary stays False.
                    If wIndexInfo.Length > 0 Then

                        'index xml create
                        If Not creIndexXML_DATA(wTableH,
                                                 wIndexInfo, iSettings, iLogPath) Then
                            warnSw = True
                            Continue For
                        End If

                        writeLog(iLogPath, "    index xml file create", True)
                        idxNecessary = True
                    Else
                        writeLog(iLogPath, "    index none", True)
                    End If

                    'foreignkey info get
                    If Not getForeignKeyInfo(conn, iSettings, wTableH, iLogPath, fkInfo) Then
                        warnSw = True
                        Continue For
                    End If
                    If fkInfo.Length > 0 Then
                        'foreignkey xml create
                        If Not creForeignKeyXML_DATA(wTableH, fkInfo, iSettings, iLogPath) Then
                            warnSw = True
                            Continue For
                        End If
                        writeLog(iLogPath, "    foreign key xml file create", True)
                        fkNecessary = True
                    Else
                        writeLog(iLogPath, "    foreign key none", True)
                    End If
                    'trigger
                    If iSettings.TargetTrigger Then
                        ' The whole target list is handed to getTriggerInfo along with the current
                        ' table. A5M2 and Excel have no case there and yield an empty array.
                        If Not getTriggerInfo(conn, iSettings, wTableH, tableListTgt, iLogPath, wTriggerInfo) Then
                            warnSw = True
                            Continue For
                        End If

                        If wTriggerInfo.Length > 0 Then
                            'trigger xml create
                            If Not creTriggerXML_DATA(wTableH,
                                                wTriggerInfo, iSettings, iLogPath) Then
                                warnSw = True
                                Continue For
                            End If
                            writeLog(iLogPath, "    trigger xml create", True)

                            ' Each trigger grows triggerH by one slot with ReDim Preserve, so
                            ' triggerCnt always equals the number of filled slots.
                            For Each wEle In wTriggerInfo
                                ReDim Preserve triggerH(triggerCnt)
                                triggerH(triggerCnt) = wEle
                                triggerCnt = triggerCnt + 1
                            Next

                            trNecessary = True
                        Else
                            writeLog(iLogPath, "    trigger none", True)
                        End If
                    End If
                End If

                'View情報の場合
                If iSettings.TargetView Then
                    ' Four object types count as views here: View, MView, ViewSyn and MViewSyn.
                    ' getTargetTableList filters the same four when TargetView is off.
                    If wTableH("objtypeno") = EnmDBObjectType.View Or
                        wTableH("objtypeno") = EnmDBObjectType.MView Or
                        wTableH("objtypeno") = EnmDBObjectType.ViewSyn Or
                        wTableH("objtypeno") = EnmDBObjectType.MViewSyn Then

                        'view 定義情報取得
                        If Not getViewInfo(conn, iSettings, wTableH, iLogPath, tableListTgt, wViewInfo) Then
                            warnSw = True
                            Continue For
                        End If

                        ' A view whose fetched "viewformula" entry is empty gets no view XML and
                        ' logs "view none".
                        If viewH.Length > 0 Or wViewInfo("viewformula") <> "" Then
                            'view xml作成
                            If Not creViewXML_DATA(wTableH, wViewInfo, iSettings, iLogPath) Then
                                warnSw = True
                                Continue For
                            End If
                            writeLog(iLogPath, "    view xml create", True)
                        Else
                            writeLog(iLogPath, "    view none", True)
                        End If
                    End If
                End If

            End If

            ' The column sheet uses the "tableinfo" entry of wTableInfo, which either branch above
            ' filled for this table.
            If iSettings.AddTableColSw And iSettings.Dbtype = EnmDB.SQLite Then
                '全カラムシート作成
                creTableColSheet(iSettings, wTableH, wTableInfo.Item("tableinfo"))
            End If

            'index,fk,trigger存在フラグセット
            If idxNecessary = True Then
                wTableH("exist_idx") = "1"
            End If
            If fkNecessary = True Then
                wTableH("exist_fk") = "1"
            End If
            If trNecessary = True Then
                wTableH("exist_tr") = "1"
            End If

            'テーブルリストに存在フラグセット
            wSQLDr = tableList.Select("objid = '" & wTableH("objid").ToString.Replace("'", "''") & "'")
            If wSQLDr.Length > 0 Then
                wSQLDr(0)("exist_idx") = wTableH("exist_idx")
                wSQLDr(0)("exist_fk") = wTableH("exist_fk")
                wSQLDr(0)("exist_tr") = wTableH("exist_tr")
            End If

        Next

        'triggerの情報の集計を行う
        If iSettings.TargetTrigger Then
            writeLog(iLogPath, "  Trigger Sub Info Update", True)
            ' All triggers gathered in the loop are merged into pSubInfo.dTriggerCsv in one call;
            ' the Boolean result is not checked.
            sumTriggerInfo(triggerH, iSettings)
        End If

        '##########以下、未対応DB用処理##########
        Dim wFK As New Collection    'foreign key
        Dim wFKs() As Collection = {}  'foreignkeys
        Dim wFKCount As Long = 0  '外部キーカウンタ

        ' SQLite keys are read for all tables first and regrouped afterwards. Each key is stored
        ' twice: once as read, and once as a copy with tableid and reftableid swapped and refrev
        ' "1". For example, a key on ORDER referencing CUSTOMER then appears once under tableid
        ' ORDER and once under tableid CUSTOMER.
        If iSettings.Dbtype = EnmDB.SQLite Then
            writeLog(iLogPath, "  Get Foreign Key Info", True)
            For Each wTable As DataRow In tableListTgt.Rows
                If wTable("objtypeno") = EnmDBObjectType.Table Then
                    ' fkInfo is emptied before each read so the keys of the previous table are not
                    ' carried into this one; a failed read only sets warnSw.
                    ReDim fkInfo(-1)
                    If Not getForeignKeyInfoSQLite(conn, iSettings, wTable, fkInfo) Then
                        warnSw = True
                    End If
                    For Each fk In fkInfo
                        ReDim Preserve wFKs(wFKCount)
                        wFKs(wFKCount) = fk
                        wFKCount = wFKCount + 1

                        Dim wCols As DataTable = getInitForeignKeyData()

                        '外部キー情報作成
                        wFK = New Collection
                        wFK.Add(fk("reftableid"), "tableid")
                        wFK.Add(fk("tableid"), "reftableid")
                        wFK.Add(fk("deleterule"), "deleterule")
                        wFK.Add(fk("updaterule"), "updaterule")

                        '参照方向
                        wFK.Add("1", "refrev")

                        'cols作成
                        For Each wColRow As DataRow In fk("cols").rows
                            ' Column rows are copied by position into the getInitForeignKeyData
                            ' layout, so fk("cols") must have the same column order. Only the
                            ' table ids are swapped in the copy; the column rows are taken
                            ' unchanged.
                            wSQLDr1 = wCols.NewRow
                            wSQLDr1.ItemArray = wColRow.ItemArray
                            wCols.Rows.Add(wSQLDr1)
                        Next

                        wFK.Add(wCols, "cols")

                        '外部キー追加
                        ReDim Preserve wFKs(wFKCount)
                        wFKs(wFKCount) = wFK
                        wFKCount = wFKCount + 1

                    Next
                End If
            Next

            For Each wTable As DataRow In tableListTgt.Rows
                ' Second pass: for each table, the keys whose tableid equals its objid are
                ' collected. Each gets a foreignkeyid numbered from 1 within that table, so two
                ' matching keys get "( FK_1 )" and "( FK_2 )". The + binds tighter than &, so
                ' fkInfoCnt + 1 is summed before concatenation.
                ReDim fkInfo(-1)
                Dim fkInfoCnt As Long = 0
                For Each fk In wFKs  'foreignkeys
                    If fk("tableid") = wTable("objid") Then
                        ReDim Preserve fkInfo(fkInfoCnt)
                        fkInfo(fkInfoCnt) = fk
                        fkInfo(fkInfoCnt).Add("( FK_" & fkInfoCnt + 1 & " )", "foreignkeyid")
                        fkInfoCnt = fkInfoCnt + 1
                    End If
                Next

                If fkInfo.Length > 0 Then
                    'foreignkey xml create
                    If Not creForeignKeyXML_DATA(wTable, fkInfo, iSettings, iLogPath) Then
                        warnSw = True
                        Continue For
                    End If
                    writeLog(iLogPath, "    " & wTable("objid") & ":foreign key xml file create", True)
                    ' 共通情報の外部キー存在フラグを立てる
                    wSQLDr = tableList.Select("objid = '" & wTable("objid").ToString.Replace("'", "''") & "'")
                    If wSQLDr.Length > 0 Then wSQLDr(0)("exist_fk") = "1"
                Else
                    writeLog(iLogPath, "    " & wTable("objid") & ":foreign key none", True)
                End If
            Next

        End If

        If iSettings.TargetFunc Then
            ' getSrcInfo assigns srcInfo only on success. On failure srcInfo stays empty, so no
            ' source XML or extra common rows follow. SQLite, A5M2 and Excel have no case there
            ' and also give an empty array.
            If Not getSrcInfo(conn, iSettings, tableListTgt, iLogPath, srcInfo) Then '←関数、プロシージャ定義情報取得
                warnSw = True
            End If

            If srcInfo.Length > 0 Then
                For srcCnt = 0 To UBound(srcInfo)
                    writeLog(iLogPath, "  " & srcInfo(srcCnt).sSrcId, True)
                    If Not creSrcXML_DATA(srcInfo(srcCnt), iSettings, iLogPath) Then   '←関数、プロシージャ定義情報xml作成
                        warnSw = True
                    Else
                        If srcInfo(srcCnt).sSrcType = EnmDBObjectType.Func Then
                            writeLog(iLogPath, "    function xml create", True)
                        Else
                            writeLog(iLogPath, "    procedure xml create", True)
                        End If
                        '共通部分取得
                        sumFuncProcInfo(srcInfo, iSettings)
                    End If
                Next
            Else
                writeLog(iLogPath, "  function/procedure none", True)
            End If

        End If

        ' The flag is "1" only when the MySQL or SQL Server check reports True; every other type
        ' gets "0". The check runs while the connection is still open.
        Dim mysqlDistinguishFlg As String '同一エンジン判定
        If iSettings.Dbtype = EnmDB.MySQL Then
            distSw = judgeDistinguishMySQL(conn)
        ElseIf iSettings.Dbtype = EnmDB.SQLServer Then
            distSw = judgeDistinguishSQLServer(conn, iSettings) 'SQL Server
        End If
        If distSw Then
            mysqlDistinguishFlg = "1"
        Else
            mysqlDistinguishFlg = "0"
        End If

        ' Excel and A5M2 connections are not closed here, so conn can still be read below to get
        ' the database number.
        If iSettings.Dbtype <> EnmDB.A5M2 And iSettings.Dbtype <> EnmDB.Excel Then
            'DB接続解除
            writeLog(iLogPath, "db disconnect", True)
            conn.Close()
            conn.Dispose()
            ' The tunnel is taken down in reverse order of setup: stop the forward, remove it from
            ' the client, then disconnect.
            If iSettings.SshSw Then
                forwardedPortLocal.Stop()
                sshClient.RemoveForwardedPort(forwardedPortLocal)
                sshClient.Disconnect()
            End If
        End If

        ' For A5M2 and Excel the database number is read from the still-open connection; for the
        ' other types it is mapped from Dbtype.
        Dim wDbNo As String
        If iSettings.Dbtype = EnmDB.A5M2 Then
            wDbNo = conn.DBNumber
        ElseIf iSettings.Dbtype = EnmDB.Excel Then
            wDbNo = getDBTypeWeb(conn)
        Else
            wDbNo = getDbType(iSettings.Dbtype)
        End If

        'ステータスチェック
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        '共通情報 xml
        If srcInfo.Length > 0 Then
            '関数、プロシージャ定義情報を追加
            For srcCnt = 0 To UBound(srcInfo)
                ' Each function or procedure becomes an extra tableList row with objtypeno taken
                ' from its source type and every flag "0" or empty, so the common XML lists it
                ' beside the tables.
                wSQLDr1 = tableList.NewRow
                wSQLDr1("objid") = srcInfo(srcCnt).sSrcId
                wSQLDr1("objname") = srcInfo(srcCnt).sSrcName
                wSQLDr1("objtypeno") = CStr(srcInfo(srcCnt).sSrcType)
                wSQLDr1("objcomment") = srcInfo(srcCnt).sSrcComment
                wSQLDr1("tag") = ""
                wSQLDr1("schema") = srcInfo(srcCnt).sSchema
                wSQLDr1("primarykeyid") = ""
                wSQLDr1("addtableflg") = "0"
                wSQLDr1("orgobjid") = ""
                wSQLDr1("createddl") = ""
                wSQLDr1("exist_idx") = "0"
                wSQLDr1("exist_fk") = "0"
                wSQLDr1("exist_tr") = "0"
                tableList.Rows.Add(wSQLDr1)
            Next
        End If

        'ステータスチェック
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        ' The version string captured by getConnection is passed through getVersionNo. A failure
        ' here returns False with oWarnSw True and leaves exec_result at its "0," line.
        If creCommonXML_DATA(iSettings, wDbNo, dbTypeName, getVersionNo(dbVersion), mysqlDistinguishFlg, tableList, iLogPath) = False Then
            oWarnSw = True
            writeLog(iLogPath, wSection & " ----- end -----", True)
            Return False
        End If

        'Process End
        If IO.File.Exists(pCurrentPath & ".\..\output\exec_result") Then
            ' Deleting the file removes the "0," start line before the "1," completion line is
            ' written.
            IO.File.Delete(pCurrentPath & ".\..\output\exec_result")
        End If

        wExecResultPath = pCurrentPath & ".\..\output\exec_result"
        writeLog(wExecResultPath, "1," & Date.Now.ToString("yyyy/MM/dd HH:mm:ss"), False)

        writeLog(iLogPath, wSection & " ----- end -----", True)
        oWarnSw = warnSw
        Return True

Err:
        'DB接続解除
        If iSettings.Dbtype <> EnmDB.A5M2 And iSettings.Dbtype <> EnmDB.Excel Then
            'DB接続解除
            writeLog(iLogPath, "db disconnect", True)
            ' Err is reached both by GoTo after a failed connect or table list and by any raised
            ' error. conn, the forward and the client may still be Nothing depending on how far
            ' the run got, hence each check.
            If conn IsNot Nothing Then
                conn.Close()
            End If
            If iSettings.SshSw Then
                If forwardedPortLocal IsNot Nothing Then
                    forwardedPortLocal.Stop()
                    sshClient.RemoveForwardedPort(forwardedPortLocal)
                End If
                If sshClient IsNot Nothing Then
                    sshClient.Disconnect()
                End If
            End If
        End If

        ' 接続・一覧取得の失敗（GoTo Err）はそれぞれの関数がログを書いている
        If Err.Number <> 0 Then writeLog(iLogPath, wSection & " exception : " & Err.Number & " : " & Err.Description, True)
        Return False
    End Function

    ''' <summary>
    '''   データベースコネクション取得
    ''' </summary>
    ''' <param name="iSettings">接続設定</param>
    ''' <param name="iLogPath">ログパス</param>
    ''' <param name="oCon">conn</param>
    ''' <param name="oVersion">バージョン</param>
    ''' <param name="iLogSw">ログ出力有無</param>
    ''' <returns></returns>
    Public Function getConnection(ByRef iSettings As TypSettings, iLogPath As String,
                       ByRef oCon As Object, ByRef oVersion As String,
                            ByRef oDBTypeName As String, ByRef oWarnSw As Boolean, Optional iLogSw As Boolean = True) As Boolean

        ' Chooses the connect helper from iSettings.Dbtype; Oracle and OracleH share one helper,
        ' as do SQLServer and SQLServerW. The Excel helper also receives oWarnSw and the log path.
        ' oCon is assigned only on success, and an unknown type returns False without any log
        ' line.
        On Error GoTo Err
        Dim conn = Nothing

        'db接続
        Select Case iSettings.Dbtype
            Case EnmDB.A5M2
                If Not getConnectionA5ER(iSettings, conn, oVersion, oDBTypeName) Then
                    Return False
                End If
            Case EnmDB.MySQL
                If Not getConnectionMySQL(iSettings, conn, oVersion, oDBTypeName) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getConnectionPostgreSQL(iSettings, conn, oVersion) Then
                    Return False
                End If
                ' The A5M2, MySQL and Excel helpers fill oDBTypeName themselves. For PostgreSQL,
                ' SQLite, Oracle and SQL Server the name is set here after a successful connect.
                oDBTypeName = "PostgreSQL"
            Case EnmDB.SQLite
                If Not getConnectionSQLite(iSettings, conn, oVersion) Then
                    Return False
                End If
                oDBTypeName = "SQLite"
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getConnectionOracle(iSettings, conn, oVersion) Then
                    Return False
                End If
                oDBTypeName = "Oracle"
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getConnectionSQLServer(iSettings, conn, oVersion) Then
                    Return False
                End If
                oDBTypeName = "SQL Server"
            Case EnmDB.Excel
                If Not getConnectionExcel(iSettings, conn, oVersion, oDBTypeName, oWarnSw, iLogPath) Then
                    Return False
                End If
            Case Else
                ' 対応していない種別は接続なし
                Return False
        End Select

        oCon = conn
        Return True

Err:
        ' iLogSw only decides whether this exception line is written; the result is False either
        ' way.
        If iLogSw Then
            writeLog(iLogPath, "db connect exception : " & Err.Number & " : " & Err.Description, True)
        End If
        Return False
    End Function

    Public Function getTableList(ByRef iConn As Object, iSettings As TypSettings, iLogPath As String,
                          ByRef oTableList As DataTable) As Boolean

        ' Same dispatch as getConnection, but with no Case Else. A type with no case returns True
        ' with an empty table that has no columns, and oTableList is replaced only on success.
        On Error GoTo Err
        Dim tableList As DataTable = New DataTable

        Select Case iSettings.Dbtype
            Case EnmDB.A5M2
                If Not getTableListA5ER(iConn, iSettings, tableList) Then
                    Return False
                End If
            Case EnmDB.MySQL
                If Not getTableListMySQL(iConn, iSettings, tableList) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getTableListPostgreSQL(iConn, iSettings, tableList) Then
                    Return False
                End If
            Case EnmDB.SQLite
                If Not getTableListSQLite(iConn, iSettings, tableList) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getTableListOracle(iConn, iSettings, tableList) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getTableListSQLServer(iConn, iSettings, tableList) Then
                    Return False
                End If
            Case EnmDB.Excel
                If Not getTableListExcel(iConn, iSettings, tableList) Then
                    Return False
                End If
        End Select

        oTableList = tableList
        Return True

Err:
        writeLog(iLogPath, "get table list(DB) exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    ''' <summary>
    '''   テーブル情報取得
    ''' </summary>
    ''' <param name="iConn">コネクション</param>
    ''' <param name="iSettings">設定</param>
    ''' <param name="iTableH">テーブルヘッダー</param>
    ''' <param name="iLogPath">ログパス</param>
    ''' <param name="oTableInfo">テーブル情報</param>
    ''' <returns></returns>
    Public Function getTableInfo(ByRef iConn As Object, iSettings As TypSettings, iTableH As DataRow, iLogPath As String,
                          ByRef oTableInfo As Collection) As Boolean

        ' wTableInfo starts as Nothing, so a type with no case returns True with oTableInfo set to
        ' Nothing. The Excel case calls the same getTableInfoExcel used for ADD-sheet rows, here
        ' with the connection in place of the ADD sheet collection.
        On Error GoTo Err
        Dim wTableInfo As Collection = Nothing

        Select Case iSettings.Dbtype
            Case EnmDB.A5M2
                If Not getTableInfoA5ER(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
            Case EnmDB.MySQL
                If Not getTableInfoMySQL(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getTableInfoPostgreSQL(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
            Case EnmDB.SQLite
                If Not getTableInfoSQLite(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getTableInfoOracle(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getTableInfoSQLServer(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
            Case EnmDB.Excel
                If Not getTableInfoExcel(iConn, iSettings, iTableH, wTableInfo) Then
                    Return False
                End If
        End Select

        oTableInfo = wTableInfo
        Return True

Err:
        writeLog(iLogPath, "get table info exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    ''' <summary>
    ''' Excel and A5M2 have no case, so they return True with an empty array and no index XML is
    ''' written.
    ''' </summary>
    Public Function getIndexInfo(ByRef iConn As Object, iSettings As TypSettings, iTableH As DataRow, iLogPath As String,
                          ByRef oIndexInfo() As Collection) As Boolean

        ' Cases cover A5M2, MySQL, PostgreSQL, SQLite and both Oracle and both SQL Server kinds.
        ' Excel and any other type match no case, so the empty array set just below comes back
        ' with True and the caller logs "index none".
        On Error GoTo Err
        Dim wIndexInfo() As Collection = {}

        Select Case iSettings.Dbtype
            Case EnmDB.A5M2
                If Not getIndexInfoA5ER(iConn, iSettings, iTableH, wIndexInfo) Then
                    Return False
                End If
            Case EnmDB.MySQL
                If Not getIndexInfoMySQL(iConn, iSettings, iTableH, wIndexInfo) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getIndexInfoPostgreSQL(iConn, iSettings, iTableH, wIndexInfo) Then
                    Return False
                End If
            Case EnmDB.SQLite
                If Not getIndexInfoSQLite(iConn, iSettings, iTableH, wIndexInfo) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getIndexInfoOracle(iConn, iSettings, iTableH, wIndexInfo) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getIndexInfoSQLServer(iConn, iSettings, iTableH, wIndexInfo) Then
                    Return False
                End If
        End Select

        oIndexInfo = wIndexInfo
        Return True

Err:
        writeLog(iLogPath, "get index info exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    Public Function getForeignKeyInfo(ByRef iConn As Object, iSettings As TypSettings, iTableH As DataRow, iLogPath As String,
                          ByRef oForeignKeyInfo() As Collection) As Boolean

        ' SQLite and Excel have no case here and return True with an empty array. SQLite keys are
        ' read instead by getForeignKeyInfoSQLite in creDatabaseInfoDATA.
        On Error GoTo Err
        Dim wForeignKeyInfo() As Collection = {}

        Select Case iSettings.Dbtype
            Case EnmDB.A5M2
                If Not getForeignKeyInfoA5ER(iConn, iSettings, iTableH, wForeignKeyInfo) Then
                    Return False
                End If
            Case EnmDB.MySQL
                If Not getForeignKeyInfoMySQL(iConn, iSettings, iTableH, wForeignKeyInfo) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getForeignKeyInfoPostgreSQL(iConn, iSettings, iTableH, wForeignKeyInfo) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getForeignKeyInfoOracle(iConn, iSettings, iTableH, wForeignKeyInfo) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getForeignKeyInfoSQLServer(iConn, iSettings, iTableH, wForeignKeyInfo) Then
                    Return False
                End If
        End Select

        oForeignKeyInfo = wForeignKeyInfo
        Return True

Err:
        Call writeLog(iLogPath, "get foreign key info exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    Public Function getViewInfo(ByRef iConn As Object, iSettings As TypSettings, iTableH As DataRow, iLogPath As String,
                                iTableList As DataTable, ByRef oViewInfo As Collection) As Boolean

        ' viewInfo starts as an empty Collection and is returned as such for a type with no case.
        ' The SQL Server helper is the only one not given the target list.
        On Error GoTo Err
        Dim viewInfo As Collection = New Collection

        Select Case iSettings.Dbtype
            Case EnmDB.A5M2
                If Not getViewInfoA5ER(iConn, iSettings, iTableH, iTableList, viewInfo) Then
                    Return False
                End If
            Case EnmDB.MySQL
                If Not getViewInfoMySQL(iConn, iSettings, iTableH, iTableList, viewInfo) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getViewInfoPostgreSQL(iConn, iSettings, iTableH, iTableList, viewInfo) Then
                    Return False
                End If
            Case EnmDB.SQLite
                If Not getViewInfoSQLite(iConn, iSettings, iTableH, iTableList, viewInfo) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getViewInfoOracle(iConn, iSettings, iTableH, iTableList, viewInfo) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getViewInfoSQLServer(iConn, iSettings, iTableH, viewInfo) Then
                    Return False
                End If
            Case EnmDB.Excel
                If Not getViewInfoExcel(iConn, iSettings, iTableH, iTableList, viewInfo) Then
                    Return False
                End If
        End Select

        oViewInfo = viewInfo
        Return True

Err:
        writeLog(iLogPath, "get view info exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    Public Function getTriggerInfo(ByRef iConn As Object, iSettings As TypSettings, iTableH As DataRow, iTableList As DataTable, iLogPath As String,
                                    ByRef oTriggerInfo() As TypTriggerInfo) As Boolean

        ' Trigger helpers exist for MySQL, PostgreSQL, SQLite, Oracle and SQL Server. A5M2, Excel
        ' and other types return True with an empty array.
        On Error GoTo Err
        Dim wTriggerInfo() As TypTriggerInfo = {}

        Select Case iSettings.Dbtype
            Case EnmDB.MySQL
                If Not getTriggerInfoMySQL(iConn, iSettings, iTableH, iTableList, wTriggerInfo) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getTriggerInfoPostgreSQL(iConn, iSettings, iTableH, iTableList, wTriggerInfo) Then
                    Return False
                End If
            Case EnmDB.SQLite
                If Not getTriggerInfoSQLite(iConn, iSettings, iTableH, iTableList, wTriggerInfo) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getTriggerInfoOracle(iConn, iSettings, iTableH, iTableList, wTriggerInfo) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getTriggerInfoSQLServer(iConn, iSettings, iTableH, iTableList, wTriggerInfo) Then
                    Return False
                End If
        End Select

        oTriggerInfo = wTriggerInfo
        Return True

Err:
        writeLog(iLogPath, "get trigger info exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    Public Function getSrcInfo(ByRef iConn As Object, iSettings As TypSettings, iTableList As DataTable, iLogPath As String,
                                    ByRef oSrcInfo() As TypSrcInfo) As Boolean

        ' Functions and procedures are read for MySQL, PostgreSQL, Oracle and SQL Server only,
        ' once for the whole target list rather than per table. Other types return True with an
        ' empty array.
        On Error GoTo Err
        Dim wSrcInfo() As TypSrcInfo = {}  '関数/プロシージャ格納用

        Select Case iSettings.Dbtype
            Case EnmDB.MySQL
                If Not getSrcInfoMySQL(iConn, iSettings, iTableList, wSrcInfo) Then
                    Return False
                End If
            Case EnmDB.PostgreSQL
                If Not getSrcInfoPostgreSQL(iConn, iSettings, iTableList, wSrcInfo) Then
                    Return False
                End If
            Case EnmDB.Oracle, EnmDB.OracleH
                If Not getSrcInfoOracle(iConn, iSettings, iTableList, wSrcInfo) Then
                    Return False
                End If
            Case EnmDB.SQLServer, EnmDB.SQLServerW
                If Not getSrcInfoSQLServer(iConn, iSettings, iTableList, wSrcInfo) Then
                    Return False
                End If

        End Select

        oSrcInfo = wSrcInfo
        Return True

Err:
        writeLog(iLogPath, "get function/procedure info exception : " & Err.Number & " : " & Err.Description, True)
        Return False

    End Function

    ''' <summary>
    '''   テーブルリスト初期化
    ''' </summary>
    ''' <returns></returns>
    Public Function getInitTableList() As DataTable
        ' Every column is added without a type, so each holds String values. Lists made here are
        ' copied into one another through ItemArray, which is positional, so adding or reordering
        ' a column changes where every copied value lands.
        Dim tableList As DataTable = New DataTable()

        tableList.Columns.Add("objid")
        tableList.Columns.Add("objname")
        tableList.Columns.Add("objcomment")
        tableList.Columns.Add("tag")  'tag
        tableList.Columns.Add("schema") 'スキーマ情報
        tableList.Columns.Add("objtypeno")
        tableList.Columns.Add("primarykeyid")
        tableList.Columns.Add("addtableflg")
        tableList.Columns.Add("orgobjid") 'モデル変換時使用
        tableList.Columns.Add("createddl")
        tableList.Columns.Add("exist_idx") '存在するindex
        tableList.Columns.Add("exist_fk") '存在するforeign key
        tableList.Columns.Add("exist_tr") '存在するtrigger

        getInitTableList = tableList
    End Function

    ''' <summary>
    '''   テーブルデータ情報初期化
    ''' </summary>
    ''' <returns></returns>
    Public Function getInitTableData() As DataTable
        ' Column layout for the per-column rows of a table definition; like the other layouts
        ' here, all columns are String.
        Dim tableData As DataTable = New DataTable

        tableData.Columns.Add("no")
        tableData.Columns.Add("id")
        tableData.Columns.Add("name")
        tableData.Columns.Add("type")
        tableData.Columns.Add("pk")
        tableData.Columns.Add("null")
        tableData.Columns.Add("code")
        tableData.Columns.Add("defval")
        tableData.Columns.Add("join")
        tableData.Columns.Add("comment")
        tableData.Columns.Add("seqopt")

        getInitTableData = tableData

    End Function

    ''' <summary>
    '''   index情報初期化
    ''' </summary>
    ''' <returns></returns>
    Public Function getInitIndexData() As DataTable
        ' Three String columns for index rows.
        Dim tableData As DataTable = New DataTable

        tableData.Columns.Add("no")
        tableData.Columns.Add("id")
        tableData.Columns.Add("comment")

        getInitIndexData = tableData

    End Function

    ''' <summary>
    '''   外部キー情報初期化
    ''' </summary>
    ''' <returns></returns>
    Public Function getInitForeignKeyData() As DataTable
        ' Six String columns. creDatabaseInfoDATA copies SQLite key column rows into a table of
        ' this layout by position when it builds the reversed keys.
        Dim tableData As DataTable = New DataTable

        tableData.Columns.Add("schema")
        tableData.Columns.Add("tableid")
        tableData.Columns.Add("id")
        tableData.Columns.Add("refschema")
        tableData.Columns.Add("reftableid")
        tableData.Columns.Add("refid")

        getInitForeignKeyData = tableData

    End Function

    ''' <summary>
    '''   対象テーブルリスト取得
    ''' </summary>
    ''' <param name="iTableListDB">テーブルリスト(DB) </param>
    ''' <param name="iTableListAddExcel">テーブルリスト(Excel)</param>
    ''' <param name="iExclusionObjList">除外テーブルリスト</param>
    ''' <param name="iSettings"></param>
    ''' <param name="iLogPath">ログパス</param>
    ''' <param name="oTableListBase">対象テーブルリスト(csv)</param>
    ''' <param name="oTableListComp">対象テーブルリスト(xml)</param>
    ''' <returns></returns>
    Public Function getTargetTableList(ByVal iTableListDB As DataTable,
                                       ByVal iTableListAddExcel As DataTable,
                         ByVal iExclusionObjList() As String,
                         iSettings As TypSettings,
                         iLogPath As String,
                         ByRef oTableListBase As DataTable,
                         ByRef oTableListComp As DataTable) As Boolean
        ' Builds the target list in three steps: overlay the Excel ADD rows on the database list,
        ' drop excluded objects, then order and extend by pSubInfo.dTableCsv. Objects listed in
        ' the CSV come first, in CSV order. Database objects missing from the CSV are appended
        ' only when CreTableCsv is set or the CSV holds a single blank entry, and each also gets a
        ' new CSV entry. On error the outputs are left as passed in.
        On Error GoTo Err

        Dim tableListDB As DataTable = getInitTableList()      'テーブルリスト
        Dim tableListUI As DataTable = getInitTableList()      '除外後テーブルリスト
        Dim tableListTgt As DataTable = getInitTableList()     '対象テーブルリスト
        Dim tableListComp As DataTable = getInitTableList()    '比較用テーブルリスト
        Dim wSQLDr() As DataRow, wDBDr As DataRow
        Dim wUpdCount As Long = 0
        Dim wTmp As clsSubInfo.TableCsvCols

        ' tableListDB now refers to the caller's DataTable itself, so the ADD overlay below also
        ' changes the caller's list.
        tableListDB = iTableListDB

        'ExcelADDシートに↓のテーブルが存在する場合、上書き
        For Each addExcelTable As DataRow In iTableListAddExcel.Rows
            ' An ADD row matching a database objid overwrites only the name, comment, tag and
            ' addtableflg of that row. An ADD row with no match is appended whole, copied by
            ' position.
            wSQLDr = tableListDB.Select("objid = '" & addExcelTable("objid").ToString.Replace("'", "''") & "'")
            If wSQLDr.Length > 0 Then
                wSQLDr(0)("objname") = addExcelTable("objname")
                wSQLDr(0)("objcomment") = addExcelTable("objcomment")
                wSQLDr(0)("tag") = addExcelTable("tag")
                wSQLDr(0)("addtableflg") = addExcelTable("addtableflg")
            Else
                'Addシートにあり、データベースのテーブルに存在しない場合は追加
                wDBDr = tableListDB.NewRow
                wDBDr.ItemArray = addExcelTable.ItemArray
                tableListDB.Rows.Add(wDBDr)
            End If
        Next

        '除外テーブル以外抽出
        exclusionTable(tableListDB, iExclusionObjList, tableListUI)

        '比較用リストの再作成
        '左テーブルリストCSV登録分
        For Each tableCsv In pSubInfo.dTableCsv
            ' Only CSV entries whose objid survived the exclusion step are copied; the rest are
            ' skipped without a log line. This pass takes views too, whatever TargetView says.
            wSQLDr = tableListUI.Select("objid = '" & Replace(tableCsv.Id, "'", "''") & "'")
            If wSQLDr.Length > 0 Then
                wDBDr = tableListTgt.NewRow
                wDBDr.ItemArray = wSQLDr(0).ItemArray
                tableListTgt.Rows.Add(wDBDr)
            End If
        Next

        'テーブルリストCSVに定義のないテーブル追加
        If iSettings.CreTableCsv Or pSubInfo.dTableCsv.Count = 1 And pSubInfo.dTableCsv(0).Id.Trim = "" Then
            ' And binds tighter than Or, so the test reads CreTableCsv Or (one CSV entry And its
            ' Id blank). When it is False, objects missing from the CSV are left out of the target
            ' list entirely.
            For Each wRow As DataRow In tableListUI.Rows
                If iSettings.TargetView OrElse
                    Not (wRow("objtypeno") = EnmDBObjectType.View Or
                        wRow("objtypeno") = EnmDBObjectType.MView Or
                        wRow("objtypeno") = EnmDBObjectType.ViewSyn Or
                        wRow("objtypeno") = EnmDBObjectType.MViewSyn) Then
                    'テーブルリストCSV存在チェック
                    Dim wFoundF As Boolean = False
                    Dim wPos As Long = 0
                    For Each wTableCsv In pSubInfo.dTableCsv
                        ' The lookup ignores case and leaves wPos on the matching index; wPos is
                        ' used only when wFoundF is True.
                        If wRow("objid").ToString.ToUpper = wTableCsv.Id.ToUpper Then
                            wFoundF = True
                            Exit For
                        End If
                        wPos += 1
                    Next
                    ' An object already listed in the CSV was added to the target list by the pass
                    ' above. Here only the blank fields of its CSV entry are filled from the
                    ' database.
                    If wFoundF Then
                        'Table CSVにある場合
                        '「テーブルコメントを物理名にする」場合
                        If iSettings.ColComentToName Then
                            'CSVに名称がない場合、データベースのコメントを名称とする
                            If pSubInfo.dTableCsv(wPos).Name.Trim = "" Or
                                pSubInfo.dTableCsv(wPos).Name.Trim.ToUpper = pSubInfo.dTableCsv(wPos).Id.ToUpper Then

                                'データベースにコメントがある場合
                                If wRow("objcomment").Trim <> "" Then
                                    'コメントと異なる場合、コメントを指定
                                    If pSubInfo.dTableCsv(wPos).Name.Trim <>
                                                        wRow("objcomment").Trim Then
                                        ' With ColComentToName, the database comment becomes the
                                        ' name when the CSV name is blank or repeats the Id. For
                                        ' example, CSV Id "ORDERS" with Name "orders" and a
                                        ' comment "Order header" ends with Name "Order header".
                                        pSubInfo.dTableCsv(wPos).Name = wRow("objcomment").Trim
                                    End If
                                End If

                                'データベースにコメントがない場合、物理名をコピー
                                If pSubInfo.dTableCsv(wPos).Name.Trim = "" Then
                                    pSubInfo.dTableCsv(wPos).Name = pSubInfo.dTableCsv(wPos).Id.Trim
                                End If
                            End If

                        Else
                            'CSVに名称がない場合、データベースの名称を、名称とする
                            If (wRow("objname") <> pSubInfo.dTableCsv(wPos).Name And
                                wRow("objname").ToUpper <> wRow("objid").ToUpper) AndAlso
                                (pSubInfo.dTableCsv(wPos).Name.Trim = "" Or
                                         pSubInfo.dTableCsv(wPos).Name.ToUpper.Trim = pSubInfo.dTableCsv(wPos).Id.ToUpper.Trim) Then
                                ' The database objname is taken only when three things hold: it
                                ' differs from the CSV name, it differs from the objid ignoring
                                ' case, and the CSV name is blank or equals the Id. For example,
                                ' objname "orders" for Id "ORDERS" is not taken, and the next step
                                ' sets the name to "ORDERS".
                                pSubInfo.dTableCsv(wPos).Name = wRow("objname")
                            End If

                            If pSubInfo.dTableCsv(wPos).Name.Trim = "" Then
                                pSubInfo.dTableCsv(wPos).Name = pSubInfo.dTableCsv(wPos).Id.Trim
                            End If

                            If wRow("tag") <> pSubInfo.dTableCsv(wPos).Tag And
                                    wRow("tag").Trim <> "" AndAlso pSubInfo.dTableCsv(wPos).Tag.Trim = "" Then
                                ' Tag and comment are filled only when the CSV value is blank and
                                ' the database value is not, so a CSV value that is already set is
                                ' never overwritten here.
                                pSubInfo.dTableCsv(wPos).Tag = wRow("tag")
                            End If

                            'データベース定義-テーブルコメントとCSVコメントが違う場合、コメントを上書き
                            'Oracle, Excel(コメントを上書き)
                            If wRow("objcomment").Trim <> pSubInfo.dTableCsv(wPos).Comment.Trim And
                               wRow("objcomment").Trim <> "" AndAlso pSubInfo.dTableCsv(wPos).Comment.Trim = "" Then
                                pSubInfo.dTableCsv(wPos).Comment = wRow("objcomment")
                            End If
                        End If
                    Else
                        '左テーブルリストCSVに定義なしの場合（あらかじめCSVマージ済み）

                        '対象テーブルリストに追加
                        wDBDr = tableListTgt.NewRow
                        wDBDr.ItemArray = wRow.ItemArray

                        tableListTgt.Rows.Add(wDBDr)

                        'CSVに存在しないテーブルは一覧に表示
                        wUpdCount = pSubInfo.dTableCsv.Count
                        ' The new CSV entry goes one past the old end. With ColComentToName the
                        ' database comment becomes its name and its comment is left empty.
                        ReDim Preserve pSubInfo.dTableCsv(wUpdCount)
                        pSubInfo.dTableCsv(wUpdCount).Id = wRow("objid")
                        'テーブルコメントを物理名にする場合
                        If iSettings.ColComentToName Then
                            pSubInfo.dTableCsv(wUpdCount).Name = wRow("objcomment")
                            pSubInfo.dTableCsv(wUpdCount).Comment = ""
                        Else
                            pSubInfo.dTableCsv(wUpdCount).Name = wRow("objname")
                            pSubInfo.dTableCsv(wUpdCount).Comment = wRow("objcomment")
                        End If
                        'CSVに名称がない場合、物理名を名称とする
                        If pSubInfo.dTableCsv(wUpdCount).Name.Trim = "" Then
                            pSubInfo.dTableCsv(wPos).Name = pSubInfo.dTableCsv(wPos).Id.Trim
                        End If
                        pSubInfo.dTableCsv(wUpdCount).Tag = wRow("tag").Trim
                    End If
                End If
            Next
        End If

        '比較用一覧は、データベース定義-テーブル名
        '        あればtables.csvの名称(comment)
        For Each wBaseDr In tableListTgt.Rows
            ' The comparison copy starts from the target row and takes name, comment and tag from
            ' the CSV. An empty Id from pSubInfo.getTableInfo is treated as no CSV entry, so the
            ' database values and tag stay.
            wDBDr = tableListComp.NewRow
            wDBDr.ItemArray = wBaseDr.ItemArray
            wTmp = pSubInfo.getTableInfo(wBaseDr("objid"))
            If wTmp.Id = "" Then
                '左テーブルリストCSVに定義なしの場合、
                wDBDr("objname") = wBaseDr("objname")
                wDBDr("objcomment") = wBaseDr("objcomment")
            Else
                wDBDr("objname") = wTmp.Name
                wDBDr("objcomment") = wTmp.Comment
                wDBDr("tag") = wTmp.Tag
            End If

            'Table CSVがなく、テーブル名(リネーム)にのデータがない場合はコメントを名称とする
            If wDBDr("objname").Trim = "" AndAlso iSettings.ColComentToName Then
                ' The name falls back in order: the CSV or database name, then (with
                ' ColComentToName) the database comment, then the objid. For example, a row with a
                ' blank name and comment "Stock" shows "Stock" with an empty comment.
                wDBDr("objname") = wBaseDr("objcomment")
                wDBDr("objcomment") = ""
            End If

            'それでもテーブル名がない場合、物理名を表示
            If wDBDr("objname").Trim = "" Then
                wDBDr("objname") = wDBDr("objid")
            End If

            tableListComp.Rows.Add(wDBDr)
        Next

        ' Outputs are assigned only after the whole build succeeds, so an error leaves the
        ' caller's tables as they were passed.
        oTableListBase = tableListTgt
        oTableListComp = tableListComp

        Return True
Err:
        writeLog(iLogPath, "get table list exception : " & Err.Number & " : " & Err.Description, True)
        Return False
    End Function

    Public Function sumTriggerInfo(iTriggerInfo() As TypTriggerInfo, iSettings As TypSettings) As Boolean

        ' Merges database triggers into pSubInfo.dTriggerCsv, matching on TableId and Id together.
        ' Returns True only when the input is non-empty and every element is processed. An empty
        ' input or a raised error returns the False set first, and after an error the entries
        ' already changed stay changed.
        On Error GoTo Err

        sumTriggerInfo = False

        If iTriggerInfo.Length <> 0 Then
            Dim pos As Long
            Dim flg As Boolean

            For Each wEle In iTriggerInfo
                'データがある場合、追加
                flg = False
                ' Exit For leaves pos on the matching entry. Without a match pos runs past the end
                ' and is reassigned below.
                For pos = 0 To UBound(pSubInfo.dTriggerCsv)
                    If pSubInfo.dTriggerCsv(pos).TableId = wEle.sTableId And pSubInfo.dTriggerCsv(pos).Id = wEle.sId Then
                        'データがある場合
                        flg = True
                        Exit For
                    End If
                Next

                If flg Then
                    ' With ColComentToName, a CSV name that is blank or equals the Id is replaced
                    ' by the trigger comment. A CSV comment equal to that trigger comment is then
                    ' cleared so the same text is not kept in both fields.
                    If iSettings.ColComentToName Then
                        'リネームの指定がある場合
                        If (pSubInfo.dTriggerCsv(pos).Name.Trim = pSubInfo.dTriggerCsv(pos).Id Or pSubInfo.dTriggerCsv(pos).Name = "") _
                                        And wEle.sTriggerComment.Trim <> "" Then
                            pSubInfo.dTriggerCsv(pos).Name = wEle.sTriggerComment.Trim
                        End If
                        'データベース定義のテーブルコメントは削除
                        If pSubInfo.dTriggerCsv(pos).Comment.Trim = wEle.sTriggerComment.Trim Then
                            pSubInfo.dTriggerCsv(pos).Comment = ""
                        End If
                    Else
                        'CSVでコメントの指定がなく、データベース定義にコメントがある場合
                        If pSubInfo.dTriggerCsv(pos).Comment.Trim = "" And wEle.sTriggerComment.Trim <> "" Then
                            ' Without ColComentToName only blanks are filled: the comment from the
                            ' trigger comment and the name from the trigger Id.
                            pSubInfo.dTriggerCsv(pos).Comment = wEle.sTriggerComment.Trim
                        End If

                        'リネームがない場合、CSVにはIDを追加
                        If pSubInfo.dTriggerCsv(pos).Name.Trim = "" Then
                            pSubInfo.dTriggerCsv(pos).Name = wEle.sId
                        End If

                    End If

                Else
                    'データがない場合、追加（CSVに追加）
                    pos = pSubInfo.dTriggerCsv.Count
                    ' A trigger missing from the CSV is appended at index equal to the old Count;
                    ' for example, with 3 entries it lands at index 3.
                    ReDim Preserve pSubInfo.dTriggerCsv(pos)

                    pSubInfo.dTriggerCsv(pos).TableId = wEle.sTableId
                    pSubInfo.dTriggerCsv(pos).Id = wEle.sId

                    If iSettings.ColComentToName Then
                        'リネームがある場合、リネームを追加
                        If wEle.sTriggerComment.Trim <> "" Then
                            ' New entries follow the same rule as found ones. The trigger comment
                            ' becomes the name when ColComentToName is set and the comment is not
                            ' blank, otherwise the trigger Id does.
                            pSubInfo.dTriggerCsv(pos).Name = wEle.sTriggerComment.Trim()
                        Else
                            pSubInfo.dTriggerCsv(pos).Name = wEle.sId
                        End If
                        pSubInfo.dTriggerCsv(pos).Comment = ""
                    Else
                        'CSVに定義がない場合、トリガーIDをリネームとする
                        pSubInfo.dTriggerCsv(pos).Name = wEle.sId
                        pSubInfo.dTriggerCsv(pos).Comment = wEle.sTriggerComment.Trim
                    End If

                End If
            Next
            sumTriggerInfo = True
        End If

Err:
        Exit Function

    End Function

    Public Function sumFuncProcInfo(iFuncProcInfo() As TypSrcInfo, iSettings As TypSettings) As Boolean

        ' Same merge as sumTriggerInfo, for functions and procedures into pSubInfo.dFuncProcCsv,
        ' matched on Id alone. The name-equals-Id test ignores case, and new entries also get an
        ' empty Tag. Returns True only for a non-empty input processed to the end.
        On Error GoTo Err

        sumFuncProcInfo = False

        If iFuncProcInfo.Length <> 0 Then
            Dim pos As Long
            Dim flg As Boolean

            For Each wEle In iFuncProcInfo
                'データがある場合、追加
                flg = False
                For pos = 0 To UBound(pSubInfo.dFuncProcCsv)
                    If pSubInfo.dFuncProcCsv(pos).Id = wEle.sSrcId Then
                        'データがある場合
                        flg = True
                        Exit For
                    End If
                Next

                If flg Then
                    If iSettings.ColComentToName Then
                        'リネームの指定がある場合
                        If (pSubInfo.dFuncProcCsv(pos).Name.Trim.ToUpper = pSubInfo.dFuncProcCsv(pos).Id.ToUpper Or
                            pSubInfo.dFuncProcCsv(pos).Name = "") And wEle.sSrcComment.Trim <> "" Then
                            ' For example, with ColComentToName, an entry with Id "GET_TOTAL",
                            ' Name "get_total" and source comment "Total calc" ends with Name
                            ' "Total calc". A CSV comment equal to "Total calc" is then cleared.
                            pSubInfo.dFuncProcCsv(pos).Name = wEle.sSrcComment.Trim
                        End If
                        'データベース定義のコメントは削除
                        If pSubInfo.dFuncProcCsv(pos).Comment.Trim = wEle.sSrcComment.Trim Then
                            pSubInfo.dFuncProcCsv(pos).Comment = ""
                        End If
                    Else
                        'CSVでコメントの指定がなく、データベース定義にコメントがある場合
                        If pSubInfo.dFuncProcCsv(pos).Comment.Trim = "" And wEle.sSrcComment.Trim <> "" Then
                            pSubInfo.dFuncProcCsv(pos).Comment = wEle.sSrcComment.Trim
                        End If
                        'リネームがない場合、CSVにはIDを追加
                        If pSubInfo.dFuncProcCsv(pos).Name.Trim = "" Then
                            pSubInfo.dFuncProcCsv(pos).Name = wEle.sSrcId
                        End If
                    End If
                Else
                    'データがない場合、追加（CSVに追加）
                    pos = pSubInfo.dFuncProcCsv.Count
                    ' Appended at index equal to the old Count, as for triggers.
                    ReDim Preserve pSubInfo.dFuncProcCsv(pos)

                    pSubInfo.dFuncProcCsv(pos).Id = wEle.sSrcId
                    If iSettings.ColComentToName Then
                        'リネームがある場合、コメントをリネームを追加
                        If wEle.sSrcComment.Trim <> "" Then
                            pSubInfo.dFuncProcCsv(pos).Name = wEle.sSrcComment.Trim()
                        Else
                            pSubInfo.dFuncProcCsv(pos).Name = wEle.sSrcId
                        End If
                        pSubInfo.dFuncProcCsv(pos).Comment = ""
                    Else
                        'CSVに定義がない場合、関数/プロシージャIDをリネームとする
                        pSubInfo.dFuncProcCsv(pos).Name = wEle.sSrcId
                        pSubInfo.dFuncProcCsv(pos).Comment = wEle.sSrcComment.Trim
                    End If
                    pSubInfo.dFuncProcCsv(pos).Tag = ""
                End If
            Next

            sumFuncProcInfo = True
        End If

Err:
        Exit Function

    End Function
    Public Sub creTableColSheet(iSettings As TypSettings, iTableH As DataRow,
                                       iTableCols As DataTable)
        ' Rebuilds pSubInfo.dTableColCsv for one table. The new array holds, in order: every entry
        ' of other tables unchanged; then, for each column of iTableCols in its order, either its
        ' existing CSV entry or a new one; finally this table's entries whose column no longer
        ' exists. All id comparisons ignore case. On an error the sub ends before the final
        ' assignment, so the shared array is left unchanged.
        On Error GoTo Err
        ' wTableColCsv refers to the same array as pSubInfo.dTableColCsv and is only read. The
        ' result is built in a fresh array that replaces it at the end.
        Dim wTableColCsv() As clsSubInfo.TableColCsvCols = pSubInfo.dTableColCsv
        Dim wNewTableColCsv() As clsSubInfo.TableColCsvCols = {}
        Dim wFoundF As Boolean
        Dim wCnt As Long = 0

        For Each iTableCSV In wTableColCsv
            ' The first pass keeps every entry that belongs to another table, in its original
            ' order.
            If iTableCSV.TableId.ToUpper <> iTableH("objid").ToString.ToUpper Then
                ReDim Preserve wNewTableColCsv(wCnt)
                wNewTableColCsv(wCnt) = iTableCSV
                wCnt = wCnt + 1
            End If
        Next

        ' For example, if this table's CSV entries are A, B and OLD and the database columns are
        ' B, A and C, this table's part becomes B, A, C, OLD. C is added only if it is not in
        ' pSubInfo.dColCsv.
        For Each iCol As DataRow In iTableCols.Rows
            wFoundF = False
            For Each iTableCSV In wTableColCsv
                ' An existing entry for this table and column is reused as it stands, keeping any
                ' edited name or comment.
                If iTableH("objid").ToString.ToUpper = iTableCSV.TableId.ToUpper And
                  iCol("id").ToString.ToUpper = iTableCSV.Id.ToUpper Then
                    ReDim Preserve wNewTableColCsv(wCnt)
                    wNewTableColCsv(wCnt) = iTableCSV
                    wFoundF = True
                    wCnt = wCnt + 1
                    Exit For
                End If
            Next
            If Not wFoundF Then
                wFoundF = False
                ' A column whose id appears in pSubInfo.dColCsv gets no per-table entry. Only
                ' columns found in neither place are added with the database name and comment.
                For Each iColCsv In pSubInfo.dColCsv
                    If iCol("id").ToString.ToUpper = iColCsv.Id.ToUpper Then
                        wFoundF = True
                        Exit For
                    End If
                Next
                If Not wFoundF Then
                    ReDim Preserve wNewTableColCsv(wCnt)
                    wNewTableColCsv(wCnt).TableId = iTableH("objid").ToString
                    wNewTableColCsv(wCnt).Id = iCol("id").ToString
                    wNewTableColCsv(wCnt).Name = iCol("name")
                    wNewTableColCsv(wCnt).Comment = iCol("comment")
                    wCnt = wCnt + 1
                End If
            End If
        Next
        ' Entries for columns the database no longer has are kept at the end rather than dropped.
        For Each iTableCSV In wTableColCsv
            If iTableCSV.TableId.ToUpper = iTableH("objid").ToString.ToUpper Then
                wFoundF = False
                For Each iCol As DataRow In iTableCols.Rows
                    If iTableCSV.TableId.ToUpper = iTableH("objid").ToString.ToUpper And
                            iTableCSV.Id.ToUpper = iCol("id").ToString.ToUpper Then
                        wFoundF = True
                        Exit For
                    End If
                Next
                If Not wFoundF Then
                    ReDim Preserve wNewTableColCsv(wCnt)
                    wNewTableColCsv(wCnt) = iTableCSV
                    wCnt = wCnt + 1
                End If
            End If
        Next
        pSubInfo.dTableColCsv = wNewTableColCsv
Err:
    End Sub

End Module
