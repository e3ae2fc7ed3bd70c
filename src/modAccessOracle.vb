''' <summary>
''' Reads schema metadata from an Oracle database through the managed ODP.NET client. It opens the
''' connection, lists tables, views and materialized views (and synonyms to them when enabled), then
''' for one object at a time fetches its columns, indexes, foreign keys, view text or triggers, plus
''' the stored functions, procedures and packages. Each function builds SQL against the USER_
''' dictionary views, or the ALL_ views filtered by owner for synonyms, fills a DataTable and copies
''' the rows into the caller's structures. The connection from getConnectionOracle is passed as iCon
''' to every other call. The rows from getTableListOracle become the iTableH input whose schema and
''' orgobjid fields resolve synonyms.
''' </summary>
Module modAccessOracle
    ''' <summary>
    ''' Picks the data source from the settings. Dbtype Oracle uses the TNS alias. Otherwise it uses
    ''' host:port/dbname, and the SSH-bound host and port replace Host and Port when SshSw is on and
    ''' a bound host is set. For example, Host "db1", Port 1521 and Dbname "orcl" give "data
    ''' Source=db1:1521/orcl". Open raises on failure, so the shown code returns True or throws and
    ''' never returns False.
    ''' </summary>
    Public Function getConnectionOracle(ByVal iSettings As modCommon.TypSettings, ByRef oConn As Object, ByRef oVersion As String) As Boolean
        Dim con As New Oracle.ManagedDataAccess.Client.OracleConnection()
        If iSettings.Dbtype = modCommon.EnmDB.Oracle Then
            con.ConnectionString = "data Source=" & iSettings.Tns & ";user id=" & iSettings.Userid & ";password=" & iSettings.Password_text
        ElseIf iSettings.SshSw And iSettings.SshBoundHost <> "" Then
            con.ConnectionString = "data Source=" & iSettings.SshBoundHost & ":" & iSettings.SshBoundPort & "/" & iSettings.Dbname & ";user id=" & iSettings.Userid & ";password=" & iSettings.Password_text
        Else
            con.ConnectionString = "data Source=" & iSettings.Host & ":" & iSettings.Port & "/" & iSettings.Dbname & ";user id=" & iSettings.Userid & ";password=" & iSettings.Password_text
        End If
        ' The connection must be open before the version query below, which runs on this same
        ' connection.
        con.Open()
        ' The open connection is handed back as an Object; nothing in this module closes it, and
        ' later calls reuse it as iCon.
        oConn = con
        ' Fills oVersion with the first V$VERSION banner; getTableInfoOracle asks for this banner
        ' again to decide whether identity columns can be queried.
        oVersion = getVersionOracle(con)
        getConnectionOracle = True

    End Function


    ''' <summary>
    ''' Returns one list row per object, sorted by name, in the DataTable layout from
    ''' modGetData.getInitTableList. Plain tables carry their primary-key constraint name, and
    ''' synonym rows also carry the target owner and name. The query is one UNION, so identical rows
    ''' collapse. A table with a three-column primary key joins three T18 rows that differ in
    ''' nothing, so it still yields a single row.
    ''' </summary>
    Public Function getTableListOracle(ByRef iCon As Object, ByVal iSettings As modCommon.TypSettings, ByRef oTableList As DataTable) As Boolean
        Dim wTableList As DataTable = modGetData.getInitTableList
        Dim wRow As DataRow
        Dim wSql As String

        ' Wrapping the whole union in the derived table T0 lets the final order by apply to all
        ' branches at once.
        wSql = "select * from ("
        '--Table
        wSql += "select T1.TABLE_NAME TABLE_ID"
        wSql += ",T2.COMMENTS TABLE_COMMENT"
        wSql += ",'TABLE' TABLE_TYPE"
        wSql += ",T18.PK_ID"
        ' Oracle stores an empty string literal as NULL, so these SCHEMA values come back as
        ' DBNull, and ToString below turns them into "".
        wSql += ",'' SCHEMA"
        wSql += ",'' ORG_TABLE_ID"
        wSql += " from USER_TABLES T1"
        wSql += " inner join USER_TAB_COMMENTS T2"
        wSql += " on T1.TABLE_NAME = T2.TABLE_NAME"
        wSql += " left join ("
        wSql += " select"
        wSql += " T16.TABLE_NAME"
        wSql += ",T17.CONSTRAINT_NAME PK_ID"
        wSql += " from USER_CONS_COLUMNS T16"
        wSql += " inner join USER_CONSTRAINTS T17"
        wSql += " on T16.TABLE_NAME = T17.TABLE_NAME"
        wSql += " and T16.CONSTRAINT_NAME = T17.CONSTRAINT_NAME"
        ' Only primary-key constraints ('P') are kept, so a table without one gets a NULL PK_ID
        ' from the left join.
        wSql += " and T17.CONSTRAINT_TYPE = 'P'"
        wSql += " ) T18"
        wSql += " on T1.TABLE_NAME = T18.TABLE_NAME"
        '--View
        wSql += " union "
        wSql += "select T3.VIEW_NAME TABLE_ID"
        wSql += ",T4.COMMENTS TABLE_COMMENT"
        wSql += ",'VIEW' TABLE_TYPE"
        wSql += ",'' PK_ID"
        wSql += ",'' SCHEMA"
        wSql += ",'' ORG_TABLE_ID"
        wSql += " from USER_VIEWS T3"
        wSql += " inner join USER_TAB_COMMENTS T4"
        wSql += " on T3.VIEW_NAME = T4.TABLE_NAME"
        '--MView
        wSql += " union "
        wSql += "select T11.MVIEW_NAME TABLE_ID"
        wSql += ",T12.COMMENTS TABLE_COMMENT"
        wSql += ",'MVIEW' TABLE_TYPE"
        wSql += ",'' PK_ID"
        wSql += ",'' SCHEMA"
        wSql += ",'' ORG_TABLE_ID"
        wSql += " from USER_MVIEWS T11"
        wSql += " inner join USER_MVIEW_COMMENTS T12"
        wSql += " on T11.MVIEW_NAME = T12.MVIEW_NAME"
        ' Synonym rows carry the target owner in SCHEMA and the target name in ORG_TABLE_ID; the
        ' detail lookups use that owner and name instead of the synonym's.
        If iSettings.SynonymsSw Then
            '--Table Synonyms
            wSql += " union "
            wSql += "select T5.SYNONYM_NAME TABLE_ID"
            wSql += ",T7.COMMENTS TABLE_COMMENT"
            wSql += ",'TABLE SYN' TABLE_TYPE"
            wSql += ",T21.PK_ID"
            wSql += ",T5.TABLE_OWNER SCHEMA"
            wSql += ",T5.TABLE_NAME ORG_TABLE_ID"
            wSql += " from USER_SYNONYMS T5"
            wSql += " inner join ALL_TABLES T6"
            wSql += " on T5.TABLE_NAME = T6.TABLE_NAME"
            wSql += " and T5.TABLE_OWNER = T6.OWNER"
            wSql += " inner join ALL_TAB_COMMENTS T7"
            wSql += " on T5.TABLE_NAME = T7.TABLE_NAME"
            wSql += " and T5.TABLE_OWNER = T7.OWNER"
            wSql += " left join ("
            wSql += " select"
            wSql += " T19.TABLE_NAME"
            wSql += ",T19.OWNER"
            wSql += ",T20.CONSTRAINT_NAME PK_ID"
            wSql += " from ALL_CONS_COLUMNS T19"
            wSql += " inner join ALL_CONSTRAINTS T20"
            wSql += " on T19.TABLE_NAME = T20.TABLE_NAME"
            wSql += " and T19.OWNER = T20.OWNER"
            wSql += " and T19.CONSTRAINT_NAME = T20.CONSTRAINT_NAME"
            wSql += " and T20.CONSTRAINT_TYPE = 'P'"
            wSql += " ) T21"
            ' The owner is matched as well as the name, since the same table name can exist under
            ' several owners in ALL_CONS_COLUMNS.
            wSql += " on T5.TABLE_NAME = T21.TABLE_NAME"
            wSql += " and T5.TABLE_OWNER = T21.OWNER"
            '--View Synonyms
            wSql += " union "
            wSql += "select T8.SYNONYM_NAME TABLE_ID"
            wSql += ",T10.COMMENTS TABLE_COMMENT"
            wSql += ",'VIEW SYN' TABLE_TYPE"
            wSql += ",'' PK_ID"
            wSql += ",T8.TABLE_OWNER SCHEMA"
            wSql += ",T8.TABLE_NAME ORG_TABLE_ID"
            wSql += " from USER_SYNONYMS T8"
            wSql += " inner join ALL_VIEWS T9"
            wSql += " on T8.TABLE_NAME = T9.VIEW_NAME"
            wSql += " and T8.TABLE_OWNER = T9.OWNER"
            wSql += " inner join ALL_TAB_COMMENTS T10"
            wSql += " on T8.TABLE_NAME = T10.TABLE_NAME"
            wSql += " and T8.TABLE_OWNER = T10.OWNER"
            '--MView Synonyms
            wSql += " union "
            wSql += "select T13.SYNONYM_NAME TABLE_ID"
            wSql += ",T15.COMMENTS TABLE_COMMENT"
            wSql += ",'MVIEW SYN' TABLE_TYPE"
            wSql += ",'' PK_ID"
            wSql += ",T13.TABLE_OWNER SCHEMA"
            wSql += ",T13.TABLE_NAME ORG_TABLE_ID"
            wSql += " from USER_SYNONYMS T13"
            wSql += " inner join ALL_MVIEWS T14"
            wSql += " on T13.TABLE_NAME = T14.MVIEW_NAME"
            wSql += " and T13.TABLE_OWNER = T14.OWNER"
            wSql += " inner join ALL_MVIEW_COMMENTS T15"
            wSql += " on T13.TABLE_NAME = T15.MVIEW_NAME"
            wSql += " and T13.TABLE_OWNER = T15.OWNER"
        End If
        wSql += ") T0"
        '--/* order */
        wSql += " order by T0.TABLE_ID"

        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        ' Fill runs the query; a dictionary error surfaces as an exception and the function does
        ' not return.
        wAdp.Fill(wTable)
        For Each wR As DataRow In wTable.Rows
            wRow = wTableList.NewRow
            wRow("objid") = wR("TABLE_ID").ToString
            wRow("objname") = ""
            wRow("objcomment") = wR("TABLE_COMMENT").ToString
            wRow("tag") = ""
            wRow("schema") = wR("SCHEMA").ToString
            ' The type text from the query (e.g. 'TABLE SYN') is turned into the object type
            ' number that later decides synonym handling through judgeSynonym.
            wRow("objtypeno") = modTableDefine.getDBObjectNo(wR("TABLE_TYPE").ToString)
            wRow("primarykeyid") = wR("PK_ID").ToString
            ' The add flag and the three existence flags all start as "0" for every row.
            wRow("addtableflg") = "0"
            wRow("orgobjid") = wR("ORG_TABLE_ID").ToString
            wRow("createddl") = ""
            wRow("exist_idx") = "0"
            wRow("exist_fk") = "0"
            wRow("exist_tr") = "0"
            wTableList.Rows.Add(wRow)
        Next
        ' Only the command, adapter and result table are disposed; the connection stays open for
        ' the next calls.
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        oTableList = wTableList
        getTableListOracle = True
    End Function

    ''' <summary>
    ''' Returns a Collection holding the object's header fields under fixed keys plus a "tableinfo"
    ''' DataTable of columns in definition order. Two queries run on one command. The first finds
    ''' the longest column default so the second can size its LONG fetch for DATA_DEFAULT. The
    ''' identity columns are joined only when the server banner lacks "11G".
    ''' </summary>
    Public Function getTableInfoOracle(ByRef iCon As Object, iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByRef oTableInfo As Collection) As Boolean
        ' For a synonym this is the target table's name, not the synonym's; the target owner comes
        ' separately from iTableH("schema").
        Dim wTableId As String = getSynonymTableId(iTableH("objid"), iTableH("objtypeno"), iTableH("orgobjid"))

        Dim wNo As Integer = 0
        Dim wSql As String
        Dim wDefLen As Long
        Dim wIsIdentity As Boolean = False

        Dim wTableInfo As New Collection
        Dim wCols As DataTable = modGetData.getInitTableData
        Dim wRow As DataRow

        wTableInfo.Add(iTableH("objid"), "tableid")
        wTableInfo.Add(iTableH("objname"), "tablename")
        wTableInfo.Add(iTableH("objtypeno"), "objttypeno")
        wTableInfo.Add(iTableH("objcomment"), "tblcomment")
        wTableInfo.Add(iTableH("tag"), "tag")
        wTableInfo.Add(iTableH("schema"), "schema")
        wTableInfo.Add(iTableH("primarykeyid"), "primarykeyid")

        '--ver11であるか否か
        If InStr(getVersionOracle(iCon).ToUpper, "11G") = 0 Then
            wIsIdentity = True
        End If

        '--最大長
        wSql = "SELECT"
        ' MAX over all the object's columns returns a single row. That row is NULL when no column
        ' has a default, which the code below treats as length 0.
        wSql += " MAX(DEFAULT_LENGTH) LEN"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " FROM ALL_TAB_COLUMNS"
        Else
            wSql += " FROM USER_TAB_COLUMNS"
        End If
        ' The name is bound in upper and in lower case, so "Emp" matches a stored "EMP" or "emp".
        ' A name stored in mixed case as "Emp" matches neither bind.
        wSql += " WHERE TABLE_NAME in (:tidu,:tidl)"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wSql += " AND OWNER = :towner"
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wcmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wTable As New DataTable
        wcmd.Connection = iCon
        ' Binding by name lets one :towner parameter serve every occurrence of that placeholder in
        ' the column query. Positional binding would need one parameter per occurrence.
        wcmd.BindByName = True
        wcmd.Parameters.Add("tidu", wTableId.ToUpper)
        wcmd.Parameters.Add("tidl", wTableId.ToLower)
        ' シノニムは参照先の所有者（schema）でも絞る
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wcmd.Parameters.Add("towner", iTableH("schema").ToString)
        wcmd.CommandText = wSql
        wAdp.SelectCommand = wcmd
        wAdp.Fill(wTable)
        If wTable.Rows.Count = 0 Then
            wDefLen = 0
        Else
            If wTable.Rows(0)("LEN") Is DBNull.Value Then
                wDefLen = 0
            Else
                ' The value converts implicitly to Long and becomes the LONG fetch size for
                ' DATA_DEFAULT further down.
                wDefLen = wTable.Rows(0)("LEN")
            End If
        End If

        '--テーブル構成の取得SQL
        wSql = "select"
        wSql += " T1.COLUMN_NAME col_id"
        ' Builds a display type. NUMBER with precision 10 and scale 2 gives "NUMBER(10,2)", while
        ' NUMBER without precision stays "NUMBER". TIMESTAMP(6) and DATE are kept as they are.
        ' Every other type gets its DATA_LENGTH appended, e.g. VARCHAR2 with length 50 gives
        ' "VARCHAR2(50)".
        wSql += ",CASE T1.DATA_TYPE"
        wSql += " WHEN 'TIMESTAMP(6)' THEN T1.DATA_TYPE"
        wSql += " WHEN 'DATE' THEN T1.DATA_TYPE"
        wSql += " WHEN 'NUMBER' THEN DECODE(T1.DATA_PRECISION, NULL, T1.DATA_TYPE, T1.DATA_TYPE||'('||T1.DATA_PRECISION||','||T1.DATA_SCALE||')')"
        wSql += " ELSE T1.DATA_TYPE||'('||T1.DATA_LENGTH||')'"
        wSql += " END data_type"
        If wIsIdentity Then
            wSql += ",T6.GENERATION_TYPE identity_info"
            wSql += ",T6.IDENTITY_OPTIONS identity_options"
        Else
            wSql += ",NULL identity_info"
            wSql += ",NULL identity_options"
        End If
        wSql += ",DECODE(T1.NULLABLE,'Y','YES','NO') nullable"
        ' The left join to the primary-key columns (T4) marks key columns with '*' and leaves the
        ' others ''.
        wSql += ",DECODE(T4.COLUMN_NAME,NULL,'','*') pri"
        wSql += ",T1.DATA_DEFAULT def_val"
        wSql += ",T5.COMMENTS comments"
        wSql += ",T4.CONSTRAINT_NAME primarykey_id"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " from ALL_TAB_COLUMNS T1"
        Else
            wSql += " from USER_TAB_COLUMNS T1"
        End If
        wSql += " left join ("
        wSql += "select"
        wSql += " T2.COLUMN_NAME"
        wSql += ",T2.TABLE_NAME"
        wSql += ",T3.CONSTRAINT_NAME"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " from ALL_CONS_COLUMNS T2"
            wSql += " inner join ALL_CONSTRAINTS T3"
        Else
            wSql += " from USER_CONS_COLUMNS T2"
            wSql += " inner join USER_CONSTRAINTS T3"
        End If

        wSql += " on T2.TABLE_NAME = T3.TABLE_NAME"
        wSql += " and T2.CONSTRAINT_NAME = T3.CONSTRAINT_NAME"
        wSql += " and T3.CONSTRAINT_TYPE = 'P'"
        wSql += " where T2.TABLE_NAME in (:tidu,:tidl)"
        ' Both dictionary views are filtered to the target owner, so same-named tables in other
        ' schemas do not add key columns.
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wSql += " and T2.OWNER = :towner and T3.OWNER = :towner"
        wSql += ") T4"
        wSql += " on T1.TABLE_NAME = T4.TABLE_NAME"
        wSql += " and T1.COLUMN_NAME = T4.COLUMN_NAME"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " left join ALL_COL_COMMENTS T5"
        Else
            wSql += " left join USER_COL_COMMENTS T5"
        End If
        wSql += " on T1.TABLE_NAME = T5.TABLE_NAME"
        wSql += " and T1.COLUMN_NAME = T5.COLUMN_NAME"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wSql += " and T5.OWNER = :towner"
        If wIsIdentity Then
            If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
                wSql += " left join ALL_TAB_IDENTITY_COLS T6"
            Else
                wSql += " left join USER_TAB_IDENTITY_COLS T6"
            End If
            wSql += " on T1.TABLE_NAME = T6.TABLE_NAME"
            wSql += " and T1.COLUMN_NAME = T6.COLUMN_NAME"
            If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wSql += " and T6.OWNER = :towner"
        End If
        wSql += " where T1.TABLE_NAME in (:tidu,:tidl)"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wSql += " and T1.OWNER = :towner"
        ' Ordering by COLUMN_ID keeps definition order, so the "no" counter below numbers the
        ' columns 1, 2, 3 in that order.
        wSql += " order by T1.COLUMN_ID"

        ' The command still holds the :tidu and :tidl parameters (and :towner for a synonym) bound
        ' for the length query, and this query reuses them, so clearing Parameters before this
        ' point would leave its binds unset.
        wcmd.Connection = iCon
        wcmd.CommandText = wSql
        wAdp.SelectCommand = wcmd
        ' DATA_DEFAULT is a LONG column; the fetch size comes from the longest default found by
        ' the first query, or 0 when there was none.
        wcmd.InitialLONGFetchSize = wDefLen
        ' A fresh DataTable is needed because filling the old one would add these rows and columns
        ' to the length-query result.
        wTable = New DataTable
        wAdp.Fill(wTable)

        For Each wR As DataRow In wTable.Rows
            wNo += 1
            wRow = wCols.NewRow
            wRow("no") = wNo.ToString
            wRow("id") = wR("col_id").ToString
            wRow("name") = ""
            wRow("type") = wR("data_type").ToString
            If (wR("pri").ToString = "*") Then
                wRow("pk") = "PK"
            Else
                wRow("pk") = ""
            End If
            ' A column is shown as nullable (blank) when the dictionary says YES or when its
            ' display type contains "serial". Every other column gets "No".
            If (wR("nullable").ToString = "YES" Or wRow("type").ToLower.IndexOf("serial") > -1) Then
                wRow("null") = ""
            Else
                wRow("null") = "No"
            End If
            wRow("code") = ""
            ' identity_info is empty for non-identity columns and always empty on 11g, where the
            ' query selects NULL. SYSDATE and SYSTIMESTAMP defaults are recased by IdUpperLower.
            ' Any other default has its line breaks removed and is trimmed, so "'A'" followed by a
            ' newline and a space becomes "'A'".
            If wR("identity_info").ToString = "" Then
                If wR("def_val").ToString.ToUpper.IndexOf("SYSDATE") > -1 Or wR("def_val").ToString.ToUpper.IndexOf("SYSTIMESTAMP") > -1 Then
                    wRow("defval") = modCommon.retUpperLower(wR("def_val").ToString, iSettings.IdUpperLower)
                Else
                    wRow("defval") = wR("def_val").ToString.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Trim
                End If
                wRow("seqopt") = ""
            Else
                ' For identity columns the generation type goes into defval and the identity
                ' options, with every space removed, go into seqopt. Both are recased by
                ' IdUpperLower.
                wRow("defval") = modCommon.retUpperLower(wR("identity_info").ToString, iSettings.IdUpperLower)
                wRow("seqopt") = modCommon.retUpperLower(wR("identity_options").ToString.Replace(" ", ""), iSettings.IdUpperLower)
            End If
            wRow("join") = ""
            wRow("comment") = wR("comments").ToString
            wCols.Rows.Add(wRow)
        Next
        wcmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        ' The column table is added last, under "tableinfo", after the header keys that were
        ' filled from iTableH.
        wTableInfo.Add(wCols, "tableinfo")
        oTableInfo = wTableInfo
        getTableInfoOracle = True
    End Function

    ''' <summary>
    ''' Returns one Collection per index, each with "indexid", "uniq" ("1" unique, "0" non-unique)
    ''' and a "cols" DataTable of its columns in key order. Indexes named like the table's
    ''' primary-key constraint are left out by the NOT EXISTS. The rows arrive sorted by index name
    ''' and position, and a control-break loop groups them.
    ''' </summary>
    Public Function getIndexInfoOracle(ByRef iCon As Object, iSettings As modCommon.TypSettings,
                                   ByVal iTableH As DataRow, ByRef oIndexInfo As Collection()) As Boolean
        Dim wTableId As String = getSynonymTableId(iTableH("objid"), iTableH("objtypeno"), iTableH("orgobjid"))

        Dim wNo As Integer = 0

        Dim wSql As String
        ' Starting from an empty array means a table without indexes returns a zero-length array
        ' rather than Nothing.
        Dim wIndexInfo() As Collection = {}
        Dim wRow As DataRow
        Dim wIndexInfoEach As New Collection
        Dim wCols As DataTable = modGetData.getInitIndexData


        wSql = "SELECT T1.INDEX_NAME index_name"
        ' The '99' format leaves a leading blank for the sign, which TRIM removes, so position 1
        ' becomes "1".
        wSql += ",TRIM(TO_CHAR(T2.COLUMN_POSITION, '99')) key_ordinal"
        wSql += ",T2.COLUMN_NAME colid"
        wSql += ",DECODE(T1.UNIQUENESS,'NONUNIQUE','0','1') uniq_key"
        wSql += ",T3.COMMENTS comments"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " FROM ALL_INDEXES T1"
            wSql += " INNER JOIN ALL_IND_COLUMNS T2"
        Else
            wSql += " FROM USER_INDEXES T1"
            wSql += " INNER JOIN USER_IND_COLUMNS T2"
        End If
        wSql += " ON T1.INDEX_NAME = T2.INDEX_NAME"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " LEFT JOIN ALL_COL_COMMENTS T3"
        Else
            wSql += " LEFT JOIN USER_COL_COMMENTS T3"
        End If
        wSql += " ON T1.TABLE_NAME = T3.TABLE_NAME"
        wSql += " AND T2.COLUMN_NAME = T3.COLUMN_NAME"
        wSql += " WHERE T1.TABLE_NAME IN (:tidl,:tidu)"
        wSql += " AND NOT EXISTS ("
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " SELECT 'X' FROM ALL_CONSTRAINTS"
        Else
            wSql += " SELECT 'X' FROM USER_CONSTRAINTS"
        End If
        wSql += " WHERE OWNER = T1.TABLE_OWNER"
        wSql += " AND TABLE_NAME = T1.TABLE_NAME"
        wSql += " AND CONSTRAINT_NAME = T1.INDEX_NAME"
        wSql += " AND CONSTRAINT_TYPE = 'P'"
        wSql += " )"
        wSql += " ORDER BY"
        wSql += " T1.INDEX_NAME"
        wSql += ",T2.COLUMN_POSITION"

        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.BindByName = True
        wCmd.Parameters.Add("tidl", wTableId.ToLower)
        wCmd.Parameters.Add("tidu", wTableId.ToUpper)
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        wAdp.Fill(wTable)
        Dim wOldObjid As String = ""
        Dim wOldUniqKey As String = ""
        ' Control break. For rows IX_A(1), IX_A(2), IX_B(1), reaching IX_B stores IX_A with two
        ' columns at slot 0, and the final block stores IX_B at slot 1. The empty-name test stops
        ' a flush before the first row.
        For Each wR As DataRow In wTable.Rows
            If wOldObjid <> wR("index_name").ToString And wOldObjid <> "" Then
                wIndexInfoEach.Add(wOldObjid, "indexid")
                wIndexInfoEach.Add(wOldUniqKey, "uniq")
                wIndexInfoEach.Add(wCols, "cols")
                ' The array grows by one element per completed group, keeping the groups already
                ' stored.
                ReDim Preserve wIndexInfo(wNo)
                wIndexInfo(wNo) = wIndexInfoEach
                wNo += 1
                ' A new Collection and DataTable are started so the group just stored is not
                ' changed by later rows.
                wIndexInfoEach = New Collection
                wCols = modGetData.getInitIndexData
            End If
            wRow = wCols.NewRow
            wRow("no") = wR("key_ordinal").ToString
            wRow("id") = wR("colid").ToString
            wRow("comment") = wR("comments").ToString
            wCols.Rows.Add(wRow)
            wOldObjid = wR("index_name").ToString
            wOldUniqKey = wR("uniq_key").ToString
        Next
        ' Flushes the last group. When the query returned no rows wCols is still empty, so nothing
        ' is added.
        If wCols.Rows.Count > 0 Then
            wIndexInfoEach.Add(wOldObjid, "indexid")
            wIndexInfoEach.Add(wOldUniqKey, "uniq")
            wIndexInfoEach.Add(wCols, "cols")
            ReDim Preserve wIndexInfo(wNo)
            wIndexInfo(wNo) = wIndexInfoEach
        End If
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        oIndexInfo = wIndexInfo
        getIndexInfoOracle = True
    End Function

    ''' <summary>
    ''' Returns one Collection per foreign key with its name, delete rule, an empty update rule, a
    ''' "refrev" flag and a "cols" DataTable of column pairs. The UNION ALL reads keys declared on
    ''' this table (REFREV '0') and keys in other tables that reference it (REFREV '1'). Sorting by
    ''' REFREV puts the table's own keys first, then sorts by name and position for the
    ''' control-break grouping.
    ''' </summary>
    Public Function getForeignKeyInfoOracle(ByRef iCon As Object, iSettings As modCommon.TypSettings, ByVal iTableH As DataRow, ByRef oForeignKeyInfo As Collection()) As Boolean
        Dim wTableId As String = getSynonymTableId(iTableH("objid"), iTableH("objtypeno"), iTableH("orgobjid"))

        Dim wNo As Integer = 0

        Dim wSql As String
        Dim wFKeyInfo() As Collection = {}
        Dim wRow As DataRow
        Dim wFKeyInfoEach As New Collection
        Dim wCols As DataTable = modGetData.getInitForeignKeyData


        wSql = "SELECT"
        wSql += " T0.CONSTRAINT_NAME FK_ID"
        wSql += ",T0.TABLE_NAME TABLE_ID"
        wSql += ",T0.COLUMN_NAME COL_ID"
        wSql += ",T0.REF_TABLE_ID"
        wSql += ",T0.REF_COL_ID"
        wSql += ",T0.DELETE_RULE"
        wSql += ",T0.REFREV"
        wSql += " FROM ("
        wSql += " SELECT T1.CONSTRAINT_NAME"
        wSql += ",T1.TABLE_NAME"
        wSql += ",T2.COLUMN_NAME"
        wSql += ",T3.TABLE_NAME REF_TABLE_ID"
        wSql += ",T4.COLUMN_NAME REF_COL_ID"
        wSql += ",T1.DELETE_RULE"
        wSql += ",'0' REFREV"
        wSql += ",T2.POSITION"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " FROM ALL_CONSTRAINTS T1"
            wSql += " INNER JOIN ALL_CONS_COLUMNS T2"
        Else
            wSql += " FROM USER_CONSTRAINTS T1"
            wSql += " INNER JOIN USER_CONS_COLUMNS T2"
        End If
        wSql += " ON T1.TABLE_NAME = T2.TABLE_NAME"
        wSql += " AND T1.CONSTRAINT_NAME = T2.CONSTRAINT_NAME"
        wSql += " AND T1.CONSTRAINT_TYPE = 'R'"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " INNER JOIN ALL_CONSTRAINTS T3"
        Else
            wSql += " INNER JOIN USER_CONSTRAINTS T3"
        End If
        ' R_CONSTRAINT_NAME points at the referenced key constraint, whose table gives
        ' REF_TABLE_ID.
        wSql += " ON T1.R_CONSTRAINT_NAME = T3.CONSTRAINT_NAME"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " INNER JOIN ALL_CONS_COLUMNS T4"
        Else
            wSql += " INNER JOIN USER_CONS_COLUMNS T4"
        End If
        wSql += " ON T3.TABLE_NAME = T4.TABLE_NAME"
        wSql += " AND T3.CONSTRAINT_NAME = T4.CONSTRAINT_NAME"
        ' Pairing by POSITION matches the columns in order. A key (A,B) referencing (X,Y) yields
        ' the pairs A-X and B-Y.
        wSql += " AND T2.POSITION = T4.POSITION"
        wSql += " WHERE T1.TABLE_NAME IN (:tidl,:tidu)"

        wSql += " UNION ALL"
        wSql += " SELECT T5.CONSTRAINT_NAME"
        wSql += ",T5.TABLE_NAME"
        wSql += ",T6.COLUMN_NAME"
        wSql += ",T7.TABLE_NAME REF_TABLE_ID"
        wSql += ",T8.COLUMN_NAME REF_COL_ID"
        wSql += ",T5.DELETE_RULE"
        wSql += ",'1' REFREV"
        wSql += ",T6.POSITION"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " FROM ALL_CONSTRAINTS T5"
            wSql += " INNER JOIN ALL_CONS_COLUMNS T6"
        Else
            wSql += " FROM USER_CONSTRAINTS T5"
            wSql += " INNER JOIN USER_CONS_COLUMNS T6"
        End If
        wSql += " ON T5.TABLE_NAME = T6.TABLE_NAME"
        wSql += " AND T5.CONSTRAINT_NAME = T6.CONSTRAINT_NAME"
        wSql += " AND T5.CONSTRAINT_TYPE = 'R'"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " INNER JOIN ALL_CONSTRAINTS T7"
        Else
            wSql += " INNER JOIN USER_CONSTRAINTS T7"
        End If
        wSql += " ON T5.R_CONSTRAINT_NAME = T7.CONSTRAINT_NAME"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " INNER JOIN ALL_CONS_COLUMNS T8"
        Else
            wSql += " INNER JOIN USER_CONS_COLUMNS T8"
        End If
        wSql += " ON T7.TABLE_NAME = T8.TABLE_NAME"
        wSql += " AND T7.CONSTRAINT_NAME = T8.CONSTRAINT_NAME"
        wSql += " AND T6.POSITION = T8.POSITION"
        ' This branch filters on the referenced table, so it finds keys in other tables that point
        ' at this one.
        wSql += " WHERE T7.TABLE_NAME IN (:tidl,:tidu)"

        wSql += " ) T0"
        wSql += " ORDER BY"
        wSql += " T0.REFREV"
        wSql += ",T0.CONSTRAINT_NAME"
        wSql += ",T0.POSITION"

        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.BindByName = True
        wCmd.Parameters.Add("tidl", wTableId.ToLower)
        wCmd.Parameters.Add("tidu", wTableId.ToUpper)
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        wAdp.Fill(wTable)
        Dim wOldObjId As String = ""
        Dim wOldDelRule As String = ""
        Dim wOldUpdRule As String = ""
        Dim wOldRefRev As String = ""
        For Each wR As DataRow In wTable.Rows
            ' Control break over FK_ID, built the same way as the index grouping: a change of name
            ' stores the finished key and starts a new Collection and column table.
            If wOldObjId <> wR("FK_ID").ToString And wOldObjId <> "" Then
                ' Dbname in upper and lower case and every "/" are removed from the name; with
                ' Dbname "orcl", "ORCL/FK_EMP" becomes "FK_EMP". An empty Dbname (TNS) removes
                ' only the "/".
                wFKeyInfoEach.Add(If(iSettings.Dbname = "", wOldObjId, wOldObjId.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "")).Replace("/", ""), "foreignkeyid")
                wFKeyInfoEach.Add(wOldDelRule, "deleterule")
                wFKeyInfoEach.Add(wOldUpdRule, "updaterule")
                wFKeyInfoEach.Add(wOldRefRev, "refrev")
                wFKeyInfoEach.Add(wCols, "cols")
                ReDim Preserve wFKeyInfo(wNo)
                wFKeyInfo(wNo) = wFKeyInfoEach
                wNo += 1
                wFKeyInfoEach = New Collection
                wCols = modGetData.getInitForeignKeyData
            End If
            wRow = wCols.NewRow
            ' The schema fields are left empty, and only the Dbname-stripped table names are
            ' stored for both sides of each pair.
            wRow("tableid") = If(iSettings.Dbname = "", wR("TABLE_ID").ToString, wR("TABLE_ID").ToString.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "")).Replace("/", "")
            wRow("schema") = ""
            wRow("id") = wR("COL_ID").ToString
            wRow("reftableid") = If(iSettings.Dbname = "", wR("REF_TABLE_ID").ToString, wR("REF_TABLE_ID").ToString.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "")).Replace("/", "")
            wRow("refschema") = ""
            wRow("refid") = wR("REF_COL_ID").ToString
            wCols.Rows.Add(wRow)
            wOldObjId = wR("FK_ID").ToString
            wOldDelRule = wR("DELETE_RULE").ToString
            ' The update rule is set to "" for every key; only the delete rule is read from the
            ' dictionary.
            wOldUpdRule = ""
            wOldRefRev = wR("REFREV").ToString
        Next
        ' Stores the last key group; with no rows nothing is added and the empty array is
        ' returned.
        If wCols.Rows.Count > 0 Then
            wFKeyInfoEach.Add(If(iSettings.Dbname = "", wOldObjId, wOldObjId.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "")).Replace("/", ""), "foreignkeyid")
            wFKeyInfoEach.Add(wOldDelRule, "deleterule")
            wFKeyInfoEach.Add(wOldUpdRule, "updaterule")
            wFKeyInfoEach.Add(wOldRefRev, "refrev")
            wFKeyInfoEach.Add(wCols, "cols")
            ReDim Preserve wFKeyInfo(wNo)
            wFKeyInfo(wNo) = wFKeyInfoEach
        End If
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        oForeignKeyInfo = wFKeyInfo
        getForeignKeyInfoOracle = True
    End Function

    ''' <summary>
    ''' Returns the definition text of a view, or of a materialized view, together with the names of
    ''' the listed tables it uses. View and view-synonym objects read TEXT from the view dictionary.
    ''' All other types read QUERY from the materialized-view dictionary. Synonyms read from ALL_
    ''' and are filtered by the target owner.
    ''' </summary>
    Public Function getViewInfoOracle(ByRef iCon As Object, iSettings As modCommon.TypSettings, ByVal iTableH As DataRow,
                                   ByVal iTableList As DataTable, ByRef oViewInfo As Collection) As Boolean
        Dim wTableId As String = getSynonymTableId(iTableH("objid"), iTableH("objtypeno"), iTableH("orgobjid"))

        Dim wViewInfo As New Collection
        Dim wSql As String


        Dim wViewDef As String = ""
        Dim wUseTables() As String = {}

        wSql = "select"
        If iTableH("objtypeno") = modCommon.EnmDBObjectType.View Or iTableH("objtypeno") = modCommon.EnmDBObjectType.ViewSyn Then
            wSql += " TEXT definition"
            If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
                wSql += " from ALL_VIEWS"
            Else
                wSql += " from USER_VIEWS"
            End If
            wSql += " where VIEW_NAME in (:tidu, :tidl)"
        Else
            wSql += " QUERY definition"
            If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
                wSql += " from ALL_MVIEWS"
            Else
                wSql += " from USER_MVIEWS"
            End If
            wSql += " where MVIEW_NAME in (:tidu, :tidl)"
        End If
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wSql += " and OWNER = :towner"

        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.BindByName = True
        wCmd.Parameters.Add("tidu", wTableId.ToUpper)
        wCmd.Parameters.Add("tidl", wTableId.ToLower)
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then wCmd.Parameters.Add("towner", iTableH("schema").ToString)
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        ' A LONG fetch size of -1 tells ODP.NET to fetch the whole LONG value, so long view texts
        ' are not cut short.
        wCmd.InitialLONGFetchSize = -1
        wAdp.Fill(wTable)
        For Each wR As DataRow In wTable.Rows
            ' Only the last row is kept. Backticks and "Dbname." qualifiers are stripped before
            ' the text is scanned for used tables; an empty Dbname (TNS) strips no qualifier.
            wViewDef = wR("definition").ToString.Replace("`", "")
            If iSettings.Dbname <> "" Then wViewDef = wViewDef.Replace(iSettings.Dbname + ".", "")
        Next
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        ' Every line break becomes CRLF exactly once. Going through a marker stops an existing
        ' CRLF from being doubled, so "a" LF "b" CRLF "c" ends as "a" CRLF "b" CRLF "c".
        wViewDef = wViewDef.Replace(vbCrLf, "[crlf]").Replace(vbLf, "[crlf]").Replace(vbCr, "[crlf]").Replace("[crlf]", vbCrLf)
        ' viewid is the object's own objid, the synonym name for a synonym, even though the text
        ' was read from the target.
        wViewInfo.Add(iTableH("objid"), "viewid")
        wViewInfo.Add(wViewDef, "viewformula")
        ' The used tables are found by scanning the cleaned text against the names in iTableList,
        ' and they are stored as one comma-joined string.
        wUseTables = modTableDefine.getUseTables(iSettings, wViewDef, iTableList)
        wViewInfo.Add(String.Join(",", wUseTables), "viewusetablelist")
        oViewInfo = wViewInfo

        getViewInfoOracle = True

    End Function

    ''' <summary>
    ''' Returns an array of TypTriggerInfo, one per trigger on the table, with the event number,
    ''' timing, body, a rebuilt CREATE statement and the tables the body uses. The rows are sorted
    ''' by the event number text, so insert, update and delete triggers come out grouped.
    ''' </summary>
    Public Function getTriggerInfoOracle(ByRef iCon As Object, iSettings As modCommon.TypSettings, ByVal iTableH As DataRow,
                                   ByVal iTableList As DataTable, ByRef oTriggerInfo As Object) As Boolean

        Dim wTableId As String = getSynonymTableId(iTableH("objid"), iTableH("objtypeno"), iTableH("orgobjid"))

        Dim wSql As String
        Dim wTrigger() As modCommon.TypTriggerInfo = {}

        Dim wNo As Integer = 0

        wSql = "SELECT"
        wSql += " TRIGGER_NAME"
        ' Only single events map to a number. A combined event such as "INSERT OR UPDATE" gets a
        ' NULL EVENT_NO, which sorts last, and an empty sEventNo below.
        wSql += ",CASE TRIGGERING_EVENT"
        wSql += " WHEN 'INSERT' THEN '" & EnmTrigerEventNo.Insert & "'"
        wSql += " WHEN 'UPDATE' THEN '" & EnmTrigerEventNo.Update & "'"
        wSql += " WHEN 'DELETE' THEN '" & EnmTrigerEventNo.Delete & "'"
        wSql += " END EVENT_NO"
        wSql += ",TRIGGERING_EVENT EVENT_NAME"
        wSql += ",TRIGGER_TYPE TIMING"
        wSql += ",TRIGGER_BODY SOURCE"
        wSql += ",DESCRIPTION TR_CRE_DDL"
        If modTableDefine.judgeSynonym(iTableH("objtypeno")) Then
            wSql += " FROM ALL_TRIGGERS"
        Else
            wSql += " FROM USER_TRIGGERS"
        End If
        wSql += " WHERE TABLE_NAME in (:tidu,:tidl)"
        wSql += " ORDER BY"
        wSql += " EVENT_NO"

        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.BindByName = True
        wCmd.Parameters.Add("tidu", wTableId.ToUpper)
        wCmd.Parameters.Add("tidl", wTableId.ToLower)
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        wCmd.InitialLONGFetchSize = -1
        wAdp.Fill(wTable)
        For Each wR As DataRow In wTable.Rows
            ' The array grows by one element per trigger row before its fields are set.
            ReDim Preserve wTrigger(wNo)
            wTrigger(wNo).sId = wR("TRIGGER_NAME").ToString
            wTrigger(wNo).sName = ""
            ' sTableId is the object's own objid, so triggers read through a synonym are tied to
            ' the synonym name.
            wTrigger(wNo).sTableId = iTableH("objid")
            wTrigger(wNo).sEventNo = ""
            Select Case wR("EVENT_NAME").ToString.ToUpper
                Case "INSERT"
                    wTrigger(wNo).sEventNo = EnmTrigerEventNo.Insert
                Case "UPDATE"
                    wTrigger(wNo).sEventNo = EnmTrigerEventNo.Update
                Case "DELETE"
                    wTrigger(wNo).sEventNo = EnmTrigerEventNo.Delete
                Case Else
            End Select
            wTrigger(wNo).sTiming = wR("TIMING").ToString
            wTrigger(wNo).iOrder = 0
            wTrigger(wNo).sSource = wR("SOURCE")
            ' DESCRIPTION supplies the trigger header and TRIGGER_BODY the body; joined behind
            ' "CREATE OR REPLACE TRIGGER " they form a re-creatable statement.
            wTrigger(wNo).sCreateDDL = "CREATE OR REPLACE TRIGGER " & wR("TR_CRE_DDL").ToString & wR("SOURCE")
            wTrigger(wNo).sTriggerComment = ""
            wTrigger(wNo).sUseTableIds = String.Join(",", modTableDefine.getUseTables(iSettings, wTrigger(wNo).sSource, iTableList))
            wNo += 1
        Next
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        oTriggerInfo = wTrigger
        getTriggerInfoOracle = True

    End Function

    ''' <summary>
    ''' Lists the user's functions, procedures and packages, each with its CREATE source and the
    ''' tables that source uses. A package gets its specification in sSrcH and its body in sSrc;
    ''' every other kind leaves sSrcH empty. Each object runs one or two extra source queries
    ''' through getCreateSourceDDL.
    ''' </summary>
    Public Function getSrcInfoOracle(ByRef iCon As Object, iSettings As modCommon.TypSettings, ByVal iTableList As DataTable, ByRef oSrcInfo() As modCommon.TypSrcInfo) As Boolean
        Dim wSrcInfo() As modCommon.TypSrcInfo = {}
        Dim wNo As Integer = 0

        Dim wSql As String
        ' USER_PROCEDURES can hold several rows for one object, such as a package and each of its
        ' subprograms, so DISTINCT reduces the result to one row per type and name.
        wSql = "SELECT DISTINCT"
        wSql += " CASE OBJECT_TYPE"
        ' The type numbers are embedded as text, so TYPE sorts by number and can be compared with
        ' the enum values at the package test below.
        wSql += " WHEN 'FUNCTION'  THEN '" & modCommon.EnmDBObjectType.Func & "'"
        wSql += " WHEN 'PROCEDURE' THEN '" & modCommon.EnmDBObjectType.Proc & "'"
        wSql += " WHEN 'PACKAGE'   THEN '" & modCommon.EnmDBObjectType.Package & "'"
        wSql += " END TYPE"
        wSql += ",OBJECT_NAME SRCID"
        wSql += " FROM USER_PROCEDURES"
        wSql += " WHERE OBJECT_TYPE in ('" & modTableDefine.getDBObjectName(modCommon.EnmDBObjectType.Func) & "', '" &
                                    modTableDefine.getDBObjectName(modCommon.EnmDBObjectType.Proc) & "', '" &
                                    modTableDefine.getDBObjectName(modCommon.EnmDBObjectType.Package) & "')"
        wSql += " ORDER BY"
        wSql += " TYPE"
        wSql += ",OBJECT_NAME"

        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        wCmd.InitialLONGFetchSize = -1
        wAdp.Fill(wTable)
        For Each wR As DataRow In wTable.Rows
            ReDim Preserve wSrcInfo(wNo)
            With wSrcInfo(wNo)
                .sSrcType = wR("TYPE").ToString
                .sSrcId = wR("SRCID").ToString
                .sSrcName = ""
                If .sSrcType = modCommon.EnmDBObjectType.Package Then
                    .sSrcH = getCreateSourceDDL(.sSrcId, .sSrcType, iCon)
                    .sSrc = getCreateSourceDDL(.sSrcId, modCommon.EnmDBObjectType.PackageBody, iCon)
                Else
                    .sSrcH = ""
                    .sSrc = getCreateSourceDDL(.sSrcId, .sSrcType, iCon)
                End If
                .sSrcComment = ""
                .sSchema = ""
                ' The used tables are taken from sSrc only, which for a package is its body.
                .sUseTableIds = String.Join(",", modTableDefine.getUseTables(iSettings, .sSrc, iTableList))
            End With
            wNo += 1
        Next
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        oSrcInfo = wSrcInfo
        getSrcInfoOracle = True

    End Function

    ''' <summary>
    ''' Builds the source of one stored object by joining its USER_SOURCE lines in LINE order,
    ''' without separators, behind "CREATE OR REPLACE ". The type name is inserted as text and the
    ''' object name is bound. With no matching lines the result is just the prefix.
    ''' </summary>
    Private Function getCreateSourceDDL(ByVal iObjId As String, ByVal iObjectType As modCommon.EnmDBObjectType, ByRef iCon As Object) As String
        Dim wSql As String
        Dim wDef As String = "CREATE OR REPLACE "
        wSql = "SELECT TEXT"
        wSql += " FROM USER_SOURCE"
        wSql += " WHERE TYPE = '" & modTableDefine.getDBObjectName(iObjectType) & "'"
        wSql += " AND NAME = :objid"
        wSql += " ORDER BY LINE"

        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.BindByName = True
        wCmd.Parameters.Add("objid", iObjId)
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        wCmd.InitialLONGFetchSize = -1
        wAdp.Fill(wTable)
        For Each wR As DataRow In wTable.Rows
            wDef += wR("TEXT").ToString
        Next
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        ' Normalizes line breaks by turning CRLF and CR into LF first, then every LF into CRLF.
        ' Mixed input "a" CRLF "b" LF "c" therefore becomes "a" CRLF "b" CRLF "c", with no doubled
        ' CR.
        getCreateSourceDDL = wDef.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
    End Function
    ''' <summary>
    ''' Returns the first V$VERSION banner through ROWNUM = 1, or "" when no row comes back. An
    ''' error reading V$VERSION propagates as an exception to the caller, including
    ''' getConnectionOracle.
    ''' </summary>
    Private Function getVersionOracle(ByRef iCon As Object) As String
        Dim wSql As String
        Dim wRet As String = ""
        wSql = "select BANNER from V$VERSION"
        wSql += " where ROWNUM = 1"

        Dim wCmd As New Oracle.ManagedDataAccess.Client.OracleCommand
        Dim wAdp As New Oracle.ManagedDataAccess.Client.OracleDataAdapter
        Dim wTable As New DataTable
        wCmd.Connection = iCon
        wCmd.CommandText = wSql
        wAdp.SelectCommand = wCmd
        wAdp.Fill(wTable)
        For Each wR As DataRow In wTable.Rows
            wRet = wR("BANNER").ToString
        Next
        wCmd.Dispose()
        wAdp.Dispose()
        wTable.Dispose()
        getVersionOracle = wRet

    End Function

    ''' <summary>
    ''' Chooses the dictionary name to query. Synonym types return the target name from orgobjid,
    ''' and every other type returns its own objid. For a synonym EMP_S whose target is EMPLOYEES
    ''' the result is "EMPLOYEES"; the owner is not included, and callers add it through the :towner
    ''' filter.
    ''' </summary>
    Private Function getSynonymTableId(ByVal iTableId As String, ByVal iObjTypeNo As modCommon.EnmDBObjectType, ByVal iOrgObjId As String) As String
        Dim wTableId As String = iTableId

        If modTableDefine.judgeSynonym(iObjTypeNo) Then
            wTableId = iOrgObjId
        End If
        getSynonymTableId = wTableId
    End Function

End Module
