' Reads schema metadata from a SQLite database file: it opens the connection and reads the engine
' version, lists tables and views, and then, for one table-list row, returns its columns,
' secondary indexes, foreign keys, view definition and triggers. The object stored in oConn by
' getConnectionSQLite is passed back as iConn to the other public functions. It is typed Object,
' so CreateCommand is resolved at run time. The rows built by getTableListSQLite are the iTableH
' rows the per-table functions read, including the createddl text used for AUTOINCREMENT, view and
' trigger handling. No function catches errors, so a failure reaches the caller as an exception
' and False is never returned.
Imports System.Data.SQLite

Module modAccessSQLite

    ''' <summary>
    ''' Throws if the file is missing instead of returning False. The connection string comes from
    ''' the builder, so the path does not need manual quoting. The connection is left open and
    ''' handed to the caller, who owns it.
    ''' </summary>
    Public Function getConnectionSQLite(ByVal iSettings As modCommon.TypSettings, ByRef oConn As Object, ByRef oVersion As String) As Boolean

        Dim bRetStatus As Boolean = False

        'ファイル存在チェック
        If Not System.IO.File.Exists(iSettings.SQLitePath) Then Throw New Exception("ファイルが存在しません")

        'データベースに接続
        Dim oSQLiteCon As New SQLite.SQLiteConnection((New SQLite.SQLiteConnectionStringBuilder() With {.DataSource = iSettings.SQLitePath}).ToString())

        'DB接続
        oSQLiteCon.Open()

        'バージョン取得
        oVersion = getVersionSQLite(oSQLiteCon)

        '出力データ
        oConn = oSQLiteCon

        bRetStatus = True

        Return bRetStatus

    End Function

    ''' <summary>
    ''' Returns one row per user table or view. Every other descriptive column is filled with empty
    ''' strings or "0" flags, because nothing here reads them from SQLite.
    ''' </summary>
    Public Function getTableListSQLite(ByRef iConn As Object, ByVal iSettings As modCommon.TypSettings, ByRef oTableList As DataTable) As Boolean

        Dim bRetStatus As Boolean = False

        Dim dtList As DataTable = modGetData.getInitTableList()
        Dim row As DataRow

        'テーブル情報取得
        Dim oSQLiteComD As SQLiteCommand
        Dim sSqlB As New System.Text.StringBuilder

        sSqlB.Append("select name TABLE_ID")
        sSqlB.Append(", type TABLE_TYPE")
        sSqlB.Append(", sql TABLE_DDL")
        sSqlB.Append(" from sqlite_master")
        sSqlB.Append(" where type in ('table', 'view')")
        ' Sorting on the type text puts all "table" rows before all "view" rows, each group
        ' ordered by name.
        sSqlB.Append(" order by TABLE_TYPE")
        sSqlB.Append(", TABLE_ID")
        ' Late-bound call on the Object parameter, so iConn must be the SQLiteConnection produced
        ' by getConnectionSQLite.
        oSQLiteComD = iConn.CreateCommand
        oSQLiteComD.CommandText = sSqlB.ToString()

        Dim oSQLiteReadD As SQLiteDataReader = oSQLiteComD.ExecuteReader()
        Dim dtRef As New DataTable
        dtRef.Load(oSQLiteReadD)

        For Each oDr As DataRow In dtRef.Rows

            ' Drops any name containing "SQLITE_" in any case. This removes internal tables such
            ' as sqlite_sequence, and also a user table whose name merely contains that text.
            If Not (oDr("TABLE_ID").ToString.ToUpper().Contains("SQLITE_")) Then
                row = dtList.NewRow

                row.Item("objid") = oDr("TABLE_ID").ToString

                row.Item("objname") = ""
                row.Item("objcomment") = ""
                row.Item("tag") = ""
                row.Item("schema") = ""

                If oDr("TABLE_TYPE").ToString.ToUpper = "VIEW" Then
                    row.Item("objtypeno") = CStr(modCommon.EnmDBObjectType.View)
                Else
                    row.Item("objtypeno") = CStr(modCommon.EnmDBObjectType.Table)
                End If

                row.Item("primarykeyid") = ""
                row.Item("addtableflg") = "0"

                row.Item("orgobjid") = ""
                ' Keeps the CREATE statement text; a NULL sql value becomes "" through ToString.
                ' Later functions scan this text for AUTOINCREMENT and use it as the view formula.
                row.Item("createddl") = oDr("TABLE_DDL").ToString

                ' Index, foreign key and trigger existence flags start at "0"; this function does
                ' not inspect them.
                row.Item("exist_idx") = "0"
                row.Item("exist_fk") = "0"
                row.Item("exist_tr") = "0"

                dtList.Rows.Add(row)
            End If
        Next

        oSQLiteComD.Dispose()
        oSQLiteReadD.Dispose()
        dtRef.Dispose()

        oTableList = dtList

        bRetStatus = True

        Return bRetStatus

    End Function

    Public Function getTableInfoSQLite(ByRef iConn As Object, ByVal iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByRef oTableInfo As Collection) As Boolean

        Dim bRetStatus As Boolean = False

        Dim iBufferCount As Integer = 0

        Dim WKDBTableInfo As New Collection
        Dim dtInfoData As DataTable = modGetData.getInitTableData()
        Dim row As DataRow

        '出力情報
        WKDBTableInfo.Add(iTableH.Item("objid"), "tableid")
        WKDBTableInfo.Add(iTableH.Item("objname"), "tablename")
        WKDBTableInfo.Add(iTableH.Item("objtypeno"), "objttypeno")
        WKDBTableInfo.Add(iTableH.Item("objcomment"), "tblcomment")
        WKDBTableInfo.Add(iTableH.Item("tag"), "tag")
        WKDBTableInfo.Add(iTableH.Item("schema"), "schema")
        WKDBTableInfo.Add(iTableH.Item("primarykeyid"), "primarykeyid")

        'SQLiteデータを取得するためのSQL文の生成
        Dim sSQL As String
        sSQL = "pragma table_info('" & iTableH.Item("objid").ToString.Replace("'", "''") & "')"

        Dim dtData As New DataTable
        Dim oMyComD As SQLiteCommand
        Dim oMyReadD As SQLiteDataReader
        oMyComD = iConn.CreateCommand
        oMyComD.CommandText = sSQL
        oMyReadD = oMyComD.ExecuteReader
        dtData.Load(oMyReadD)

        For Each oDr As DataRow In dtData.Rows

            iBufferCount = iBufferCount + 1

            row = dtInfoData.NewRow

            row.Item("no") = iBufferCount.ToString
            row.Item("id") = oDr.Item("name").ToString
            row.Item("name") = ""
            row.Item("type") = oDr.Item("type").ToString

            'PK（pk は主キー内の位置。複合キーは 2 以降もある）
            If oDr.Item("pk").ToString <> "0" Then
                row.Item("pk") = "PK"

                'AUTOINCREMENTの設定がある場合には、デフォルト値として再設定
                If iTableH.Item("createddl").ToString.ToUpper.Contains("AUTOINCREMENT") Then
                    row.Item("defval") = "AUTOINCREMENT"
                Else
                    row.Item("defval") = oDr.Item("dflt_value").ToString
                End If
            Else
                row.Item("pk") = ""
                row.Item("defval") = oDr.Item("dflt_value").ToString
            End If

            'null
            If oDr.Item("notnull").ToString = "0" Then
                row.Item("null") = ""
            Else
                row.Item("null") = "No"
            End If

            row.Item("code") = ""

            row.Item("join") = ""

            row.Item("comment") = ""

            'シーケンスオプションの初期値設定は無し
            row.Item("seqopt") = ""

            dtInfoData.Rows.Add(row)

        Next

        oMyComD.Dispose()
        oMyReadD.Dispose()
        dtData.Dispose()

        ' The column table goes in last, after the header keys; Collection.Add would throw if a
        ' key were repeated.
        WKDBTableInfo.Add(dtInfoData, "tableinfo")

        oTableInfo = WKDBTableInfo

        bRetStatus = True

        Return bRetStatus

    End Function

    Public Function getIndexInfoSQLite(ByRef iConn As Object, ByVal iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByRef oIndexInfo() As Collection) As Boolean

        Dim bRetStatus As Boolean = False

        Dim lRow As Long = 0
        Dim i As Long
        Dim j As Long

        ' Upper bound -1 makes an empty result a zero-length array rather than Nothing.
        Dim WKDBIndexInfo(-1) As Collection

        'SQLiteインデックスを取得するためのSQL文の生成
        Dim sSQL As String

        Dim WKDBIndex As New Collection
        sSQL = "pragma index_list('" & iTableH.Item("objid").ToString.Replace("'", "''") & "')"

        Dim dtIdxList As New DataTable
        Dim dtIdxColList As New DataTable
        Dim dtIdxColInfo As DataTable
        Dim oMyComD As SQLiteCommand
        Dim oMyReadD As SQLiteDataReader
        oMyComD = iConn.CreateCommand
        oMyComD.CommandText = sSQL
        oMyReadD = oMyComD.ExecuteReader
        dtIdxList.Load(oMyReadD)
        For Each oDrList As DataRow In dtIdxList.Rows
            ' Indexes created for the primary key are skipped; those from CREATE INDEX or UNIQUE
            ' constraints are kept.
            If Not oDrList("origin").ToString.ToUpper = "PK" Then

                sSQL = "pragma index_info('" & oDrList("name").ToString.Replace("'", "''") & "')"

                ' The same command object is reused for each index_info query.
                oMyComD.Reset()
                oMyComD.CommandText = sSQL
                oMyReadD = oMyComD.ExecuteReader
                dtIdxColList = New DataTable
                dtIdxColList.Load(oMyReadD)

                ' Column numbering restarts at 1 for each index.
                lRow = 1

                ' A Dim without an initializer inside the loop keeps its value between iterations,
                ' so seq counts 0, 1, 2 across the kept indexes.
                Dim seq As Long

                dtIdxColInfo = modGetData.getInitIndexData()
                Dim wkRow As DataRow
                For Each row As DataRow In dtIdxColList.Rows

                    wkRow = dtIdxColInfo.NewRow
                    wkRow.Item("no") = lRow
                    wkRow.Item("id") = row("name").ToString

                    wkRow.Item("comment") = ""

                    dtIdxColInfo.Rows.Add(wkRow)

                    lRow += 1
                Next

                WKDBIndex.Add(oDrList("name").ToString(), "indexid")
                WKDBIndex.Add(oDrList("unique").ToString(), "uniq")
                WKDBIndex.Add(dtIdxColInfo, "cols")

                ReDim Preserve WKDBIndexInfo(seq)
                WKDBIndexInfo(seq) = WKDBIndex
                seq += 1
                ' A fresh Collection is needed each time; otherwise the next Add of "indexid"
                ' would hit a duplicate key.
                WKDBIndex = New Collection

            End If

        Next

        oMyComD.Dispose()
        oMyReadD.Dispose()
        dtIdxList.Dispose()
        dtIdxColList.Dispose()

        ' Exchange sort on the index name, compared late-bound as strings. For example, idx_b then
        ' idx_a are swapped. With zero or one entry the outer loop does not run.
        For i = 0 To UBound(WKDBIndexInfo) - 1
            For j = i To UBound(WKDBIndexInfo)
                If WKDBIndexInfo(i).Item("indexid") > WKDBIndexInfo(j).Item("indexid") Then
                    WKDBIndex = New Collection
                    WKDBIndex = WKDBIndexInfo(i)
                    WKDBIndexInfo(i) = WKDBIndexInfo(j)
                    WKDBIndexInfo(j) = WKDBIndex
                End If
            Next
        Next
        oIndexInfo = WKDBIndexInfo

        bRetStatus = True

        Return bRetStatus

    End Function

    Public Function getForeignKeyInfoSQLite(ByRef iConn As Object, ByVal iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByRef oForeignKeyInfo() As Collection) As Boolean

        Dim bRetStatus As Boolean = False
        Dim i As Long

        Dim lRow As Long = 0
        Dim sSQL As String

        Dim WKForeignKeyInfo(-1) As Collection
        Dim dbforeignkeyinfo(-1) As Collection
        Dim WKDBForeignKey As New Collection
        Dim dtList As DataTable = modGetData.getInitForeignKeyData()

        Dim buffkid As String = ""
        Dim bufondelete As String = ""
        Dim bufonupdate As String = ""
        Dim bufrefrev As String = ""
        Dim bufreftid As String = ""

        '外部キー一覧を取得
        sSQL = "pragma foreign_key_list('" & iTableH.Item("objid").ToString.Replace("'", "''") & "')"

        Dim oMyComD As SQLiteCommand
        Dim oMyReadD As SQLiteDataReader
        Dim dtRetData As New DataTable
        Dim wkRow As DataRow

        oMyComD = iConn.CreateCommand
        oMyComD.CommandText = sSQL
        oMyReadD = oMyComD.ExecuteReader
        dtRetData.Load(oMyReadD)
        For Each column As DataRow In dtRetData.Rows
            ' A group is flushed when the id changes, but not on the first row. For example, for
            ' ids 1,1,0 the third row closes group 1 with two columns, and group 0 is closed after
            ' the loop.
            If Not ((buffkid = column("id").ToString) Or (buffkid = "")) Then

                WKDBForeignKey.Add(iTableH.Item("objid"), "tableid")
                WKDBForeignKey.Add(bufreftid, "reftableid")
                WKDBForeignKey.Add(bufondelete, "deleterule")
                WKDBForeignKey.Add(bufonupdate, "updaterule")
                WKDBForeignKey.Add(bufrefrev, "refrev")
                WKDBForeignKey.Add(dtList, "cols")

                ReDim Preserve WKForeignKeyInfo(lRow)
                WKForeignKeyInfo(lRow) = WKDBForeignKey
                lRow = lRow + 1

                WKDBForeignKey = New Collection
                ' New Collection and column table so the next constraint shares no rows or keys
                ' with the flushed one.
                dtList = modGetData.getInitForeignKeyData()
            End If

            wkRow = dtList.NewRow()
            wkRow.Item("tableid") = iTableH.Item("objid")
            wkRow.Item("schema") = ""
            wkRow.Item("id") = column("from").ToString
            wkRow.Item("reftableid") = column("table").ToString
            wkRow.Item("refschema") = ""
            wkRow.Item("refid") = column("to").ToString

            ' The referenced table and the rules are taken from the latest row; they are the same
            ' within one constraint id.
            bufreftid = column("table").ToString

            dtList.Rows.Add(wkRow)

            buffkid = column("id").ToString
            bufondelete = column("on_delete").ToString
            bufonupdate = column("on_update").ToString
            bufrefrev = "0"
        Next

        ' Closes the last group. With no foreign keys nothing is added, and the reversal below
        ' yields an empty array.
        If dtList.Rows.Count > 0 Then
            WKDBForeignKey.Add(iTableH.Item("objid"), "tableid")
            WKDBForeignKey.Add(bufreftid, "reftableid")
            WKDBForeignKey.Add(bufondelete, "deleterule")
            WKDBForeignKey.Add(bufonupdate, "updaterule")
            WKDBForeignKey.Add(bufrefrev, "refrev")
            WKDBForeignKey.Add(dtList, "cols")

            ReDim Preserve WKForeignKeyInfo(lRow)
            WKForeignKeyInfo(lRow) = WKDBForeignKey
        End If


        oMyComD.Dispose()
        oMyReadD.Dispose()
        dtRetData.Dispose()

        lRow = 0
        ' Copies from the highest index down. With UBound -1 the loop does not run.
        For i = UBound(WKForeignKeyInfo) To 0 Step -1
            ReDim Preserve dbforeignkeyinfo(lRow)
            dbforeignkeyinfo(lRow) = WKForeignKeyInfo(i)
            lRow = lRow + 1
        Next

        oForeignKeyInfo = dbforeignkeyinfo

        bRetStatus = True

        Return bRetStatus

    End Function

    ''' <summary>
    ''' Runs no query; everything comes from the list row. The formula is the full CREATE VIEW
    ''' statement, and the used tables are the names getUseTables finds in it, joined with commas.
    ''' </summary>
    Public Function getViewInfoSQLite(ByRef iConn As Object, ByVal iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByVal iTableList As DataTable, ByRef oViewInfo As Collection) As Boolean

        Dim bRetStatus As Boolean = False

        Dim WKDBViewInfo As New Collection
        Dim strDDL As String = iTableH("createddl").ToString
        Dim usetables() As String = {}

        '出力情報
        WKDBViewInfo.Add(iTableH.Item("objid"), "viewid")

        WKDBViewInfo.Add(strDDL, "viewformula")

        ' iTableList is passed to getUseTables along with the DDL.
        usetables = modTableDefine.getUseTables(iSettings, strDDL, iTableList)
        WKDBViewInfo.Add(String.Join(",", usetables), "viewusetablelist")

        oViewInfo = WKDBViewInfo

        bRetStatus = True

        Return bRetStatus

    End Function

    ''' <summary>
    ''' Returns one entry per trigger on the table, with timing and event parsed from its DDL by
    ''' getTriggerPram. iOrder is the 1-based position in the query result, which has no ORDER BY.
    ''' </summary>
    Public Function getTriggerInfoSQLite(ByRef iConn As Object, ByVal iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByVal iTableList As DataTable, ByRef oTriggerInfo() As modCommon.TypTriggerInfo) As Boolean

        Dim bRetStatus As Boolean = False

        Dim WKFDBTrigger() As modCommon.TypTriggerInfo
        ReDim WKFDBTrigger(-1)
        Dim iLoopCnt As Integer = 0

        Dim strSql As String
        Dim strTriggerDDL As String
        Dim strTimnng As String = ""
        Dim strEvent As String = ""

        'トリガー情報取得
        strSql = "select name TRIGGER_NAME"
        strSql = strSql & ", sql TRIGGER_DDL"
        strSql = strSql & " from sqlite_master"
        strSql = strSql & " where type = 'trigger'"
        strSql = strSql & " and tbl_name = @tbl_name"

        Dim oMyComD As SQLiteCommand
        Dim oMyReadD As SQLiteDataReader
        Dim dtRetData As New DataTable
        Dim wkRow As DataRow

        oMyComD = iConn.CreateCommand
        oMyComD.CommandText = strSql
        ' The table name is bound as a parameter here rather than quoted into the text.
        oMyComD.Parameters.AddWithValue("@tbl_name", iTableH.Item("objid").ToString)
        oMyReadD = oMyComD.ExecuteReader
        dtRetData.Load(oMyReadD)

        For Each wkRow In dtRetData.Rows

            ' Grows the array by one slot for each trigger row.
            ReDim Preserve WKFDBTrigger(iLoopCnt)

            WKFDBTrigger(iLoopCnt).sId = wkRow.Item("TRIGGER_NAME").ToString

            WKFDBTrigger(iLoopCnt).sName = ""

            WKFDBTrigger(iLoopCnt).sTableId = iTableH.Item("objid").ToString

            strTriggerDDL = wkRow.Item("TRIGGER_DDL").ToString

            getTriggerPram(strTriggerDDL, strTimnng, strEvent)

            ' If no event was recognised, no case matches and sEventNo keeps its value from ReDim.
            Select Case strEvent.ToUpper
                Case "INSERT"
                    WKFDBTrigger(iLoopCnt).sEventNo = CStr(modCommon.EnmTrigerEventNo.Insert)
                Case "UPDATE"
                    WKFDBTrigger(iLoopCnt).sEventNo = CStr(modCommon.EnmTrigerEventNo.Update)
                Case "DELETE"
                    WKFDBTrigger(iLoopCnt).sEventNo = CStr(modCommon.EnmTrigerEventNo.Delete)
            End Select

            WKFDBTrigger(iLoopCnt).sTiming = strTimnng

            WKFDBTrigger(iLoopCnt).iOrder = iLoopCnt + 1

            WKFDBTrigger(iLoopCnt).sSource = ""

            WKFDBTrigger(iLoopCnt).sTriggerComment = ""

            WKFDBTrigger(iLoopCnt).sCreateDDL = wkRow.Item("TRIGGER_DDL").ToString

            ' sSource is left empty for SQLite, so the used tables are searched in the trigger DDL.
            WKFDBTrigger(iLoopCnt).sUseTableIds = String.Join(",", modTableDefine.getUseTables(iSettings, WKFDBTrigger(iLoopCnt).sCreateDDL, iTableList))

            iLoopCnt = iLoopCnt + 1

        Next

        oMyComD.Dispose()
        oMyReadD.Dispose()
        dtRetData.Dispose()

        oTriggerInfo = WKFDBTrigger

        bRetStatus = True

        Return bRetStatus

    End Function

    ''' <summary>
    ''' Assumes the single-row result exists; Read is not checked.
    ''' </summary>
    Private Function getVersionSQLite(ByRef iConn As SQLiteConnection) As String

        Dim sSql = "select sqlite_version() as ver"
        Dim oCom = iConn.CreateCommand
        oCom.CommandText = sSql
        Dim oRead As SQLiteDataReader = oCom.ExecuteReader()
        oRead.Read()
        Dim sRetVer As String = oRead("ver").ToString
        oCom.Dispose()
        oRead.Dispose()

        Return sRetVer

    End Function

    ''' <summary>
    ''' Upper-cases the DDL, turns line breaks into spaces, removes "CREATE TRIGGER" and shrinks
    ''' space runs. It then examines only the text before the first BEGIN. For CREATE TRIGGER trg
    ''' AFTER UPDATE OF col ON t BEGIN, the head is " TRG AFTER UPDATE OF COL ON T ", giving AFTER
    ''' and UPDATE.
    ''' </summary>
    Private Function getTriggerPram(ByVal iTriggerDDL As String, ByRef oTiming As String, ByRef oEvent As String) As Boolean

        Dim bRetStatus As Boolean = False

        Dim bufTriggerDDL As String = iTriggerDDL.Replace(vbCrLf, Space(1)).Replace(vbCr, Space(1)).Replace(vbLf, Space(1)).ToUpper()
        bufTriggerDDL = bufTriggerDDL.Replace("CREATE TRIGGER", Space(1))

        ' Replacing runs from longest to shortest shrinks most gaps to one space; for example, 7
        ' spaces become 3, then 1. The keyword tests below need single spaces.
        bufTriggerDDL = bufTriggerDDL.Replace(Space(5), Space(1))
        bufTriggerDDL = bufTriggerDDL.Replace(Space(4), Space(1))
        bufTriggerDDL = bufTriggerDDL.Replace(Space(3), Space(1))
        bufTriggerDDL = bufTriggerDDL.Replace(Space(2), Space(1))

        ' A trigger DDL in SQLite contains BEGIN. If it were absent, the position would be 0 and
        ' Mid with length -1 would raise an exception.
        Dim lBeginPos As Long = InStr(bufTriggerDDL, "BEGIN")

        Dim strTriggerHead As String = Mid(bufTriggerDDL, 1, lBeginPos - 1)

        ' Anything not containing " BEFORE ", including INSTEAD OF, is reported as AFTER.
        If InStr(strTriggerHead, " BEFORE ") > 0 Then
            oTiming = "BEFORE"
        Else
            oTiming = "AFTER"
        End If

        ' The first match in the order INSERT, UPDATE, DELETE wins. Surrounding spaces keep words
        ' such as INSERTED from matching.
        If InStr(strTriggerHead, " INSERT ") > 0 Then
            oEvent = "INSERT"
        ElseIf InStr(strTriggerHead, " UPDATE ") > 0 Then
            oEvent = "UPDATE"
        ElseIf InStr(strTriggerHead, " DELETE ") > 0 Then
            oEvent = "DELETE"
        Else
            oEvent = ""
        End If

        bRetStatus = True

        Return bRetStatus

    End Function

End Module
