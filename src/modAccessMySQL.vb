''' <summary>
''' Reads the structure of one MySQL or MariaDB schema through MySqlConnector and reshapes it into
''' the program's DataTables, Collections and structure arrays, keyed by the names of the
''' C_OBJ_LIST_TAG and C_DB_TAG enums. getConnectionMySQL has to run first: it opens the connection
''' and fills pVersion, pTableIdForeign and pTableIdForeignCols, which the index, foreign-key and
''' view readers later read or splice into their SQL. Each other public reader takes that open
''' connection plus either the settings' database name or one object-list row keyed "objid", runs
''' INFORMATION_SCHEMA or SHOW queries with bound parameters, and returns its result through a ByRef
''' argument. Index and foreign-key rows arrive sorted and are grouped by a control-break loop, and
''' the private DDL helpers run SHOW CREATE statements and rewrite the CREATE header.
''' </summary>
Module modAccessMySQL

    ''' <summary>
    ''' Raw result of version() as read by getConnectionMySQL. Only its first character is examined
    ''' later. A string beginning "8" selects the INNODB_FOREIGN tables and the VIEW_TABLE_USAGE
    ''' query. Any other first character, including the "1" of a two-digit major number, selects the
    ''' INNODB_SYS_FOREIGN tables and definition parsing.
    ''' </summary>
    Private pVersion As String
    ''' <summary>
    ''' Name of the INFORMATION_SCHEMA table holding foreign-key headers, taken from an EnmTableId
    ''' member name. It is concatenated into SQL text because a table name cannot be a bound
    ''' parameter. Until getConnectionMySQL has run it is Nothing, which concatenates as an empty
    ''' string and leaves the index and foreign-key queries without a valid table.
    ''' </summary>
    Private pTableIdForeign As String
    ''' <summary>
    ''' Table holding the column pairs of each foreign key. It is chosen together with
    ''' pTableIdForeign, so the two joined tables always come from the same pair.
    ''' </summary>
    Private pTableIdForeignCols As String

    ' 外部キー情報のテーブル名（INFORMATION_SCHEMA）
    Private Enum EnmTableId
        ''' <summary>
        ''' Member names are used only through ToString as literal table names, so renaming a member
        ''' changes the generated SQL. The first pair is picked for versions starting "8", the
        ''' INNODB_SYS pair for all others.
        ''' </summary>
        INNODB_FOREIGN
        INNODB_FOREIGN_COLS
        INNODB_SYS_FOREIGN
        INNODB_SYS_FOREIGN_COLS
    End Enum

    ' 日付型
    Private Enum EnmDateType
        ''' <summary>
        ''' These names are matched as upper-case substrings of COLUMN_TYPE in getTableInfoMySQL;
        ''' DATE is bracketed because Date is a Visual Basic keyword. DATE also occurs inside
        ''' DATETIME, and TIME inside TIMESTAMP. This does no harm, because every date type leads to
        ''' the same quoting and the loop stops at its first hit.
        ''' </summary>
        [DATE]
        TIME
        DATETIME
        TIMESTAMP
        YEAR
    End Enum

    ' 文字型
    Private Enum EnmCharaType
        ''' <summary>
        ''' CHAR is also found inside VARCHAR, so a varchar(20) column already matches at the CHAR
        ''' entry and gets the same quoting.
        ''' </summary>
        [CHAR]
        VARCHAR
    End Enum

    ' 初期値（EXTRA）
    Private Enum EnmDefaultVal
        ''' <summary>
        ''' Its ToString text is compared with the upper-cased EXTRA value, so the test is exact
        ''' equality. "auto_increment" matches, while an EXTRA holding any additional text does not.
        ''' </summary>
        AUTO_INCREMENT
    End Enum

    '--------------------------------------------------------------------------------
    '    Function : 対象のデータベースのコネクション情報を取得する [MySQL]
    '
    '   Parameter: iSettings : 設定情報
    '              oConn     : コネクション情報
    '              oVersion  : バージョン
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getConnectionMySQL(iSettings As modCommon.TypSettings,
       ByRef oConn As Object,
       ByRef oVersion As String,
       ByRef oDBTypeName As String) As Boolean

        'MySQL オブジェクト生成
        Dim connect As String
        ' With SSH switched on and a bound host set, the connection goes to SshBoundHost and
        ' SshBoundPort instead of the real host and port. If SSH is on but the bound host is
        ' empty, the direct settings are used. Both builders carry the same database, user and
        ' password.
        If iSettings.SshSw = True And iSettings.SshBoundHost <> "" Then
            connect = New MySqlConnector.MySqlConnectionStringBuilder With {.Database = iSettings.Dbname,
                      .Server = iSettings.SshBoundHost,
                      .UserID = iSettings.Userid,
                      .Password = iSettings.Password_text,
                      .Port = iSettings.SshBoundPort}.ConnectionString
        Else
            connect = New MySqlConnector.MySqlConnectionStringBuilder With {.Database = iSettings.Dbname,
                      .Server = iSettings.Host,
                      .UserID = iSettings.Userid,
                      .Password = iSettings.Password_text,
                      .Port = iSettings.Port}.ConnectionString

        End If
        ' The connection is opened here and handed to the caller through oConn. Nothing in this
        ' module closes it, so the caller owns it. If Open throws, no ByRef output has been
        ' written yet.
        Dim MySQLCon As New MySqlConnector.MySqlConnection(connect)
        'オープン
        MySQLCon.Open()

        '対象のDBバージョンを取得
        pVersion = getVersionMySQL(MySQLCon)

        ' Only the first character of the version decides. A version beginning "8" gives
        ' INNODB_FOREIGN and INNODB_FOREIGN_COLS; one beginning "5" or "1", or an empty version,
        ' gives the INNODB_SYS_ pair.
        Select Case Mid(pVersion, 1, 1)
            Case "8"
                pTableIdForeign = EnmTableId.INNODB_FOREIGN.ToString
                pTableIdForeignCols = EnmTableId.INNODB_FOREIGN_COLS.ToString
            Case Else
                pTableIdForeign = EnmTableId.INNODB_SYS_FOREIGN.ToString
                pTableIdForeignCols = EnmTableId.INNODB_SYS_FOREIGN_COLS.ToString
        End Select

        ' Both sides are upper-cased, so the check ignores case. MariaDB includes its name in
        ' version(), so any version text containing C_DB_TYPE_NAME_MARIADB is reported as MariaDB
        ' and everything else as MySQL.
        If InStr(pVersion.ToUpper, C_DB_TYPE_NAME_MARIADB.ToUpper) > 0 Then
            oDBTypeName = C_DB_TYPE_NAME_MARIADB
        Else
            oDBTypeName = C_DB_TYPE_NAME_MYSQL
        End If
        ' oConn and oVersion are written last, after the connection is open and the module fields
        ' are set. A caller that gets True therefore has both a usable connection and matching
        ' module state.
        oConn = MySQLCon
        oVersion = pVersion

        Return True  ''OK

    End Function

    '--------------------------------------------------------------------------------
    '    Function : 対象のデータベースからテーブル一覧を取得する [MySQL]
    '
    '   Parameter: iCon       : コネクション情報
    '              iSettings  : 設定情報
    '              oTableList : 全テーブル情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getTableListMySQL(ByRef iCon As Object, iSettings As modCommon.TypSettings, ByRef oTableList As DataTable) As Boolean

        ' getInitTableList supplies the column layout. Each INFORMATION_SCHEMA row is copied into
        ' it field by field, so every C_OBJ_LIST_TAG column written below must exist in that
        ' layout.
        Dim dt As DataTable = getInitTableList()
        Dim dr As DataRow
        Dim drSrc As DataRow
        Dim wSql As String

        'クエリ
        wSql = "select TABLE_NAME TABLE_ID"
        wSql &= ", TABLE_COMMENT"
        wSql &= ", TABLE_TYPE"
        wSql &= " from INFORMATION_SCHEMA.TABLES"
        wSql &= " where TABLE_SCHEMA = @dbname"
        ' Rows of type SEQUENCE are left out, so only tables and views reach the list. The order
        ' by TABLE_NAME fixes the order of the rows in the result.
        wSql &= " and TABLE_TYPE != 'SEQUENCE'"
        wSql &= " order by TABLE_NAME"

        'コマンドオブジェクト生成
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        ' The database name is bound as a parameter rather than pasted into the SQL text.
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)

        'データ取得
        Dim adapder As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        adapder.Fill(dTable)

        '戻り値設定
        'Foreach シーケンスは ..   
        '   for (i = 0; i< sequence.count; i++)   
        'と等価になるため、要素の個数が変わらないシーケンスに関しての 
        '   変数 = シーケンス    ←基本的にこの使い方で 
        'という風に繰り返し戻り値を設定していく場合はForEachを
        'Forを使ったうざったい表記にわざわざ変えたりしなくても良い 
        For Each drSrc In dTable.Rows
            ' One output row is made per fetched row, in TABLE_NAME order. Name, tag, schema,
            ' primary-key id, origin id and DDL start empty, and the flag columns start at "0".
            dr = dt.NewRow
            dr.Item(C_OBJ_LIST_TAG.ObjId.ToString) = drSrc.Item("TABLE_ID").ToString              'オブジェクトID
            dr.Item(C_OBJ_LIST_TAG.ObjName.ToString) = ""                                         'オブジェクト名
            dr.Item(C_OBJ_LIST_TAG.ObjComment.ToString) = drSrc.Item("TABLE_COMMENT").ToString    'コメント
            dr.Item(C_OBJ_LIST_TAG.Tag.ToString) = ""                                             'タグ
            dr.Item(C_OBJ_LIST_TAG.Schema.ToString) = ""                                          'スキーマ
            ' Only the exact text "VIEW" gives the view type. "BASE TABLE" and any other
            ' TABLE_TYPE text are stored as a table.
            If drSrc.Item("TABLE_TYPE").ToString = "VIEW" Then
                dr.Item(C_OBJ_LIST_TAG.ObjTypeNo.ToString) = CStr(modCommon.EnmDBObjectType.View)    'オブジェクト種類:ビュー
            Else
                dr.Item(C_OBJ_LIST_TAG.ObjTypeNo.ToString) = CStr(modCommon.EnmDBObjectType.Table)   'オブジェクト種類:テーブル
            End If
            dr.Item(C_OBJ_LIST_TAG.PrimaryKeyId.ToString) = ""                                    '主キーインデックスのID
            ' Rows read from the database are not marked as added tables here. The add flag and
            ' the three existence flags are all "0", and nothing in this function checks indexes,
            ' foreign keys or triggers.
            dr.Item(C_OBJ_LIST_TAG.AddTableFlg.ToString) = "0"                                    '追加テーブルフラグ
            dr.Item(C_OBJ_LIST_TAG.OrgObjId.ToString) = ""                                        '追加テーブルの場合、元になったオブジェクトのID
            dr.Item(C_OBJ_LIST_TAG.CreateDDL.ToString) = ""                                       'Create DDL
            dr.Item(C_OBJ_LIST_TAG.ExistIdx.ToString) = "0"                                      'インデックス存在有無
            dr.Item(C_OBJ_LIST_TAG.ExistFK.ToString) = "0"                                       '外部キー存在有無
            dr.Item(C_OBJ_LIST_TAG.ExistTr.ToString) = "0"                                       'トリガー存在有無
            dt.Rows.Add(dr)
        Next

        ' The command, the adapter and the fetched DataTable are released once their data is
        ' copied. The connection stays open for the caller's next query.
        command.Dispose()
        adapder.Dispose()
        dTable.Dispose()

        ' The new table replaces whatever oTableList held. An empty schema yields an empty table
        ' that still has every column.
        oTableList = dt
        Return True

    End Function

    '--------------------------------------------------------------------------------
    '    Function : カラム情報を取得する [MySQL]
    '
    '   Parameter: iCon        : コネクション情報
    '              iSettings   : 設定情報
    '              iTables     : テーブル情報
    '              oTableInfo  : カラム情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getTableInfoMySQL(ByRef iCon As Object, iSettings As modCommon.TypSettings,
        iTableH As DataRow,
        ByRef oTableInfo As Collection) As Boolean

        Dim wColNo As Integer = 0
        Dim wRow As DataRow
        Dim wSql As String = ""
        Dim wTypeName As Object

        ' Upper-case type names checked as substrings of the column type, to decide whether a
        ' numeric-looking default needs quotes.
        Dim dateTypes As Object = {
            EnmDateType.DATE.ToString,
            EnmDateType.TIME.ToString,
            EnmDateType.DATETIME.ToString,
            EnmDateType.TIMESTAMP.ToString,
            EnmDateType.YEAR.ToString}

        ' Character type names used the same way. Their non-empty, unquoted defaults are wrapped
        ' in single quotes.
        Dim charaTypes As Object = {
            EnmCharaType.CHAR.ToString,
            EnmCharaType.VARCHAR.ToString}


        ' The Collection is keyed by C_DB_TAG names: header values first, then the column table
        ' under TableInfo at the end. Collection.Add throws if a key is added twice, so each tag
        ' appears once.
        Dim wReturn As New Collection
        Dim dtTableInfo As DataTable = getInitTableData()
        Dim wNewRow As DataRow

        'コマンドオブジェクト生成
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        ' This first command has empty SQL and is replaced by the column query before anything
        ' runs.
        Dim dTable As New DataTable
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)

        'テーブル情報追加
        wReturn.Add(iTableH.Item("objid"), C_DB_TAG.TableId.ToString)
        ' These header values, like objid above, are copied from the caller's object-list row
        ' without a database call. A blank objname or tag there stays blank in the output.
        wReturn.Add(iTableH.Item("objname"), C_DB_TAG.TableName.ToString)
        wReturn.Add(iTableH.Item("objtypeno"), C_DB_TAG.ObjTypeNo.ToString)
        wReturn.Add(iTableH.Item("objcomment"), C_DB_TAG.TableComment.ToString)
        wReturn.Add(iTableH.Item("tag"), C_DB_TAG.Tag.ToString)
        wReturn.Add(iTableH.Item("schema"), C_DB_TAG.Schema.ToString)
        wReturn.Add(iTableH.Item("primarykeyid"), C_DB_TAG.PrimaryKeyId.ToString)

        'カラムデータ取得
        wSql = "select"
        wSql &= " COLUMN_NAME col_id"                                '物理名
        wSql &= ",COLUMN_TYPE data_type"                               'データ型
        wSql &= ",EXTRA identity_info"                                'Identity:あり "auto_increment"/なし "nonauto_increment"
        wSql &= ",IS_NULLABLE nullable"                              'Null許可:あり "YES"/なし "NO"
        ' COLUMN_KEY 'PRI' becomes "*" and every other key becomes NULL, which the loop reads back
        ' as an empty string. Only primary-key columns therefore get "PK".
        wSql &= ",CASE COLUMN_KEY WHEN 'PRI' THEN '*' ELSE NULL END pri" '主キー："*"/NULL
        ' A default stored as the text NULL becomes a real NULL, so the loop reads it as an empty
        ' string and never quotes or re-cases it. Any other default passes through unchanged.
        wSql &= ",CASE COLUMN_DEFAULT WHEN 'NULL' THEN NULL ELSE COLUMN_DEFAULT END def_val" 'デフォルト
        wSql &= ",COLUMN_COMMENT comment"                             'コメント
        wSql &= " from INFORMATION_SCHEMA.COLUMNS"
        ' The table is looked up under three spellings. For example, objid "Orders" binds
        ' "ORDERS", "orders" and "Orders", so the table is found whether the server stored the
        ' name as given or folded its case.
        wSql &= " where (TABLE_NAME = @tableid_u"     '大文字のテーブル
        wSql &= " or TABLE_NAME = @tableid_l"      '小文字のテーブル
        wSql &= " or TABLE_NAME = @tableid)"            'テーブルそのまま
        wSql &= " and TABLE_SCHEMA = @dbname"
        ' ORDINAL_POSITION keeps the columns in table-definition order, which the running No
        ' counter below depends on.
        wSql &= " order by ORDINAL_POSITION"

        'コマンド再設定
        command = New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        ' The objid item is late-bound, so ToUpper and ToLower are resolved at run time on
        ' whatever object the row holds.
        command.Parameters.AddWithValue("@tableid_u", iTableH.Item("objid").ToUpper)
        command.Parameters.AddWithValue("@tableid_l", iTableH.Item("objid").ToLower)
        command.Parameters.AddWithValue("@tableid", iTableH.Item("objid"))
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)

        'データ再取得
        dTable = New DataTable
        mAdapter = New MySqlConnector.MySqlDataAdapter(command)
        mAdapter.Fill(dTable)

        For Each wRow In dTable.Rows
            ' No counts the returned rows from 1 and is not ORDINAL_POSITION itself. For example,
            ' three columns get "1", "2" and "3".
            wColNo += 1

            wNewRow = dtTableInfo.NewRow
            wNewRow.Item(C_DB_TAG.No.ToString) = wColNo.ToString      'No
            wNewRow.Item(C_DB_TAG.Id.ToString) = wRow.Item("col_id").ToString   '物理カラム名
            wNewRow.Item(C_DB_TAG.Name.ToString) = ""    '論理カラム名
            wNewRow.Item(C_DB_TAG.Type.ToString) = wRow.Item("data_type").ToString   'データ型
            If wRow.Item("pri").ToString = "*" Then '主キー
                wNewRow.Item(C_DB_TAG.PK.ToString) = "PK"
            Else
                wNewRow.Item(C_DB_TAG.PK.ToString) = ""
            End If
            ' The Null column is the reverse of IS_NULLABLE: "YES" leaves it empty, while "NO" or
            ' any other value writes "No".
            If wRow.Item("nullable").ToString = "YES" Then 'Null許可
                wNewRow.Item(C_DB_TAG.[Null].ToString) = ""
            Else
                wNewRow.Item(C_DB_TAG.[Null].ToString) = "No"
            End If

            wNewRow.Item(C_DB_TAG.Code.ToString) = ""

            ' Only columns whose EXTRA equals AUTO_INCREMENT take the identity path. There the
            ' EXTRA text itself, re-cased by retUpperLower with IdUpperLower, becomes the default.
            ' Every other column builds its default from def_val through the steps below.
            If wRow.Item("identity_info").ToString.ToUpper <> EnmDefaultVal.AUTO_INCREMENT.ToString Then
                'Identity制約が無いカラムの場合

                'デフォルト値の部分を設定(まずは初期設定)
                'CURRENT_TIMESTAMPまたはNOWの場合、大文字小文字を設定に置き換え
                If (wRow.Item("def_val").ToString.ToUpper.IndexOf("CURRENT_TIMESTAMP") > -1 Or
                    wRow.Item("def_val").ToString.ToUpper.IndexOf("NOW") > -1) Then
                    ' A default containing CURRENT_TIMESTAMP or NOW anywhere, in any case (for
                    ' example "current_timestamp()"), goes through retUpperLower with the
                    ' IdUpperLower setting. Other defaults are copied as they are.
                    wNewRow.Item(C_DB_TAG.DefVal.ToString) = modCommon.retUpperLower(wRow.Item("def_val").ToString, iSettings.IdUpperLower)
                Else
                    wNewRow.Item(C_DB_TAG.DefVal.ToString) = wRow.Item("def_val").ToString
                End If

                ' The first date-type name found in the upper-cased column type decides. For
                ' example, type "datetime" with default 2000-01-01 00:00:00 starts with the digit
                ' 2 and has no quote, so it becomes '2000-01-01 00:00:00'. CURRENT_TIMESTAMP
                ' starts with a letter and keeps its value. An empty default has an empty first
                ' character, which IsNumeric rejects.
                For Each wTypeName In dateTypes
                    '日付型のデフォルト設定がある場合
                    If (InStr(wNewRow.Item(C_DB_TAG.Type.ToString).ToUpper, wTypeName.ToString) > 0) Then
                        '先頭が数字 かつ 文字データを示す文字がない場合
                        If IsNumeric(Mid(wRow.Item("def_val").ToString, 1, 1)) And (InStr(wRow.Item("def_val").ToString, "'") = 0) Then
                            '前後に追加
                            wNewRow.Item(C_DB_TAG.DefVal.ToString) = "'" & wRow.Item("def_val").ToString & "'"
                        End If
                        ' The loop ends at the first matching type name whether or not quotes were
                        ' added, so a value is never wrapped twice here.
                        Exit For
                    End If
                Next

                ' When the wrap applies, the value is rebuilt from the raw def_val and replaces
                ' what was set above. For example, default abc becomes 'abc'. An empty default, or
                ' one already containing a quote, keeps the value set above.
                For Each wTypeName In charaTypes
                    '文字型のデフォルト設定ありの場合
                    If (InStr(wNewRow.Item(C_DB_TAG.Type.ToString).ToUpper, wTypeName.ToString) > 0) Then
                        '前後に追加
                        If (InStr(wRow.Item("def_val").ToString, "'") = 0 And wRow.Item("def_val").ToString <> "") Then
                            wNewRow.Item(C_DB_TAG.DefVal.ToString) = "'" & wRow.Item("def_val").ToString & "'"
                        End If
                        Exit For
                    End If
                Next

            Else
                'Identity制約があるカラムの場合
                wNewRow.Item(C_DB_TAG.DefVal.ToString) = modCommon.retUpperLower(wRow.Item("identity_info").ToString, iSettings.IdUpperLower)

            End If

            ' Join and SeqOpt stay empty for MySQL, and the Comment column takes COLUMN_COMMENT.
            wNewRow.Item(C_DB_TAG.Join.ToString) = ""   'ジョイン
            wNewRow.Item(C_DB_TAG.Comment.ToString) = wRow.Item("comment").ToString '論理名
            wNewRow.Item(C_DB_TAG.SeqOpt.ToString) = "" 'シーケンスオプション


            dtTableInfo.Rows.Add(wNewRow)

        Next

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        '戻り値
        wReturn.Add(dtTableInfo, C_DB_TAG.TableInfo.ToString)

        ' oTableInfo receives the collection only after the column table has been added under
        ' TableInfo, so callers always see the header and the columns together.
        oTableInfo = wReturn
        Return True

    End Function


    '--------------------------------------------------------------------------------
    '    Function : 索引情報を取得する [MySQL]
    '
    '   Parameter: iCon       : コネクション情報
    '              iSettings  : 設定情報
    '              iTables    : テーブル情報
    '              oIndexInfo : 索引情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getIndexInfoMySQL(ByRef iCon As Object, iSettings As modCommon.TypSettings, iTableH As DataRow, ByRef oIndexInfo() As Collection) As Boolean

        Dim cnt As Long = 0
        ' Starts as an empty array, so a table with no qualifying indexes returns a zero-length
        ' array rather than Nothing.
        Dim wReturn() As Collection = {}
        Dim wCols As DataTable = getInitIndexData()
        Dim wRow As DataRow
        Dim wDBRow As DataRow
        Dim wSql As String
        ' Collection for the index currently being built. It is stored into wReturn and replaced
        ' when the index name changes.
        Dim wKey As New Collection

        'インデックス一覧の取得
        wSql = "select"
        wSql &= " T1.INDEX_NAME index_name"   'インデックス名
        wSql &= ",T1.SEQ_IN_INDEX key_ordinal"      '順番
        wSql &= ",T1.COLUMN_NAME colid"            'カラムID
        wSql &= ",T1.NON_UNIQUE ununiq_key"      'ユニークキー
        ' The join to COLUMNS only supplies each indexed column's comment. A statistics row with
        ' no matching column row is dropped by the inner join.
        wSql &= ",T2.COLUMN_COMMENT comment"        'コメント
        wSql &= " from INFORMATION_SCHEMA.STATISTICS T1"
        wSql &= " inner join INFORMATION_SCHEMA.COLUMNS T2"
        wSql &= " on T1.TABLE_SCHEMA = T2.TABLE_SCHEMA"
        wSql &= " and T1.TABLE_NAME = T2.TABLE_NAME"
        wSql &= " and T1.COLUMN_NAME = T2.COLUMN_NAME"
        ' The primary key is left out here; its columns are marked PK by getTableInfoMySQL
        ' instead.
        wSql &= " where T1.INDEX_NAME <> 'PRIMARY'"
        wSql &= " and T1.TABLE_SCHEMA = @dbname"
        ' MariaDB の INFORMATION_SCHEMA は TABLE_NAME in (...) の先頭の値しか見ないため、or で並べる
        wSql &= " and (T1.TABLE_NAME = @tableid_u"    '大文字のテーブル
        wSql &= " or T1.TABLE_NAME = @tableid_l"      '小文字のテーブル
        wSql &= " or T1.TABLE_NAME = @tableid)"       'テーブルそのまま

        ' Indexes whose name matches a foreign-key ID of the form database/name in pTableIdForeign
        ' are skipped, so the index kept for a foreign key is not listed again. The match is on
        ' name across the whole database. The table name comes from getConnectionMySQL, which must
        ' have run first.
        wSql &= " and NOT EXISTS (select 'X' from INFORMATION_SCHEMA." & pTableIdForeign & " where ID = CONCAT(@dbname, '/', T1.INDEX_NAME))"
        wSql &= " order by"
        ' Sorting by index name and then SEQ_IN_INDEX keeps each index's rows adjacent and in key
        ' order, which the grouping loop needs. An unsorted result would split one index into
        ' several entries.
        wSql &= " T1.INDEX_NAME"            'インデックス名
        wSql &= ",T1.SEQ_IN_INDEX"          '順番


        'コマンド再設定
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)
        command.Parameters.AddWithValue("@tableid_u", iTableH.Item("objid").ToUpper)
        command.Parameters.AddWithValue("@tableid_l", iTableH.Item("objid").ToLower)
        command.Parameters.AddWithValue("@tableid", iTableH.Item("objid"))

        'テーブルのデータを取得
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)

        ' Control-break state: the name and uniqueness of the index whose columns are being
        ' collected. The empty start value means no group is open yet.
        Dim idxid_bef As String = ""
        Dim uniq_bef As String = ""
        For Each wDBRow In dTable.Rows

            ' A group is closed when a new index name appears after at least one row. For example,
            ' rows idx_a/1, idx_a/2, idx_b/1 close idx_a with two columns when idx_b arrives, and
            ' idx_b is closed after the loop.
            If idxid_bef <> wDBRow.Item("index_name").ToString And
                idxid_bef <> "" Then
                'インデックスID切り替わり時
                wKey.Add(idxid_bef, C_DB_TAG.IndexId.ToString)
                wKey.Add(uniq_bef, C_DB_TAG.Uniq.ToString)
                wKey.Add(wCols, C_DB_TAG.Cols.ToString)
                'カラム順に格納
                ReDim Preserve wReturn(cnt)
                ' The array grows by one for each closed index, so its entries follow index-name
                ' order.
                wReturn(cnt) = wKey
                cnt += 1
                ' Fresh objects are needed because the old Collection and DataTable now belong to
                ' the stored entry. Reusing them would add the next index's columns to the
                ' previous one.
                wKey = New Collection
                wCols = getInitIndexData()
            End If

            wRow = wCols.NewRow
            ' No is SEQ_IN_INDEX from the database, so it is the column's position within the key,
            ' starting at 1.
            wRow.Item(C_DB_TAG.No.ToString) = wDBRow.Item("key_ordinal").ToString   'No
            wRow.Item(C_DB_TAG.Id.ToString) = wDBRow.Item("colid").ToString          '物理カラム名
            wRow.Item(C_DB_TAG.Comment.ToString) = wDBRow.Item("comment").ToString   'カラムコメント
            wCols.Rows.Add(wRow)

            idxid_bef = wDBRow.Item("index_name").ToString
            ' NON_UNIQUE is reversed into Uniq: "1" gives "0", and anything else gives "1". The
            ' value of the last row read for an index is the one stored.
            If wDBRow.Item("ununiq_key").ToString = "1" Then
                'uniq = "1"であること
                uniq_bef = "0"
            Else
                uniq_bef = "1"
            End If

        Next

        ' wCols has rows only if at least one row was read. This stores the last open index and
        ' does nothing for an empty result.
        If Not wCols.Rows.Count = 0 Then
            '最終作成分の格納
            wKey.Add(idxid_bef, C_DB_TAG.IndexId.ToString)
            wKey.Add(uniq_bef, C_DB_TAG.Uniq.ToString)
            wKey.Add(wCols, C_DB_TAG.Cols.ToString)
            'カラム順に格納
            ReDim Preserve wReturn(cnt)
            wReturn(cnt) = wKey
        End If

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        oIndexInfo = wReturn

        Return True

    End Function


    '--------------------------------------------------------------------------------
    '    Function : 外部キー情報を取得する [MySQL]
    '
    '   Parameter: iCon           : コネクション情報
    '              iSettings      : 設定情報
    '              iTables        : テーブル情報
    '              oForeignKeyInfo: 外部キー情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getForeignKeyInfoMySQL(ByRef iCon As Object,
                                           iSettings As modCommon.TypSettings,
                                           iTableH As DataRow,
                                           ByRef oForeignKeyInfo() As Collection) As Boolean

        Dim cnt As Long = 0
        ' Starts as an empty array, so a table with no foreign keys in either direction returns a
        ' zero-length array.
        Dim wReturn() As Collection = {}
        Dim wCols As DataTable = getInitForeignKeyData()
        Dim wRow As DataRow
        Dim wDBRow As DataRow
        Dim wSql As String
        Dim wKey As New Collection

        'Foreign Key取得('cf_fk'というような名称で取得)
        '外部キーの元と先のテーブルを逆にしてデータを取得
        '2つ目のクエリは外部キー元のテーブル情報を
        wSql = "SELECT"
        ' FK_ID, TABLE_ID and REF_TABLE_ID come back in database/name form and are trimmed to bare
        ' names in the loop.
        wSql &= " T0.ID FK_ID"      '外部キーID
        wSql &= ",T0.FOR_NAME TABLE_ID"      'テーブルID
        wSql &= ",T0.FOR_COL_NAME COL_ID"    'カラムID
        wSql &= ",T0.REF_NAME REF_TABLE_ID"  '相手先テーブルID
        wSql &= ",T0.REF_COL_NAME REF_COL_ID"    '相手先カラムID
        wSql &= ",CASE"   'DELETE制約
        ' The DELETE_RULE and UPDATE_RULE CASEs read the same TYPE value. For example, TYPE 5 is
        ' listed under CASCADE in both and TYPE 0 under RESTRICT in both. A TYPE not listed in a
        ' CASE yields NULL, which the loop reads as an empty rule.
        wSql &= " WHEN T0.TYPE = 0 OR T0.TYPE = 4 OR T0.TYPE = 8 OR T0.TYPE = 32 THEN 'RESTRICT'"
        wSql &= " WHEN T0.TYPE = 1 OR T0.TYPE = 5 OR T0.TYPE = 9 OR T0.TYPE = 33 THEN 'CASCADE'"
        wSql &= " WHEN T0.TYPE = 2 OR T0.TYPE = 6 OR T0.TYPE = 10 OR T0.TYPE = 34 THEN 'SET NULL'"
        wSql &= " WHEN T0.TYPE = 16 OR T0.TYPE = 20 OR T0.TYPE = 24 OR T0.TYPE = 48 THEN 'NO ACTION'"
        wSql &= " END DELETE_RULE"
        wSql &= ",CASE"   'UPDATE制約
        wSql &= " WHEN T0.TYPE = 0 OR T0.TYPE = 1 OR T0.TYPE = 2 OR T0.TYPE = 16 THEN 'RESTRICT'"
        wSql &= " WHEN T0.TYPE = 4 OR T0.TYPE = 5 OR T0.TYPE = 6 OR T0.TYPE = 20 THEN 'CASCADE'"
        wSql &= " WHEN T0.TYPE = 8 OR T0.TYPE = 9 OR T0.TYPE = 10 OR T0.TYPE = 24 THEN 'SET NULL'"
        wSql &= " WHEN T0.TYPE = 32 OR T0.TYPE = 33 OR T0.TYPE = 34 OR T0.TYPE = 48 THEN 'NO ACTION'"
        wSql &= " END UPDATE_RULE"
        ' REFREV tells the two directions apart: '0' for keys whose FOR_NAME is this table, '1'
        ' for keys whose REF_NAME is this table.
        wSql &= ",T0.REFREV"      '0:参照元、1:参照先
        ' The union gathers both directions, each half joined with its column pairs by ID. A key
        ' whose FOR_NAME and REF_NAME are both this table appears in both halves.
        wSql &= " FROM ("
        wSql &= " SELECT T1.ID"
        wSql &= ",T1.FOR_NAME"
        wSql &= ",T2.FOR_COL_NAME"
        wSql &= ",T1.REF_NAME"
        wSql &= ",T2.REF_COL_NAME"
        wSql &= ",T1.TYPE"
        wSql &= ",'0' REFREV"  '0:参照元
        wSql &= ",T2.POS"
        wSql &= " FROM INFORMATION_SCHEMA." & pTableIdForeign & " T1"
        wSql &= " INNER JOIN INFORMATION_SCHEMA." & pTableIdForeignCols & " T2"
        wSql &= " ON T1.ID = T2.ID"
        ' FOR_NAME holds database/table, so the comparison builds that form with CONCAT. It
        ' matches objid only in its given spelling, unlike the three-spelling lookups elsewhere.
        wSql &= " WHERE T1.FOR_NAME = CONCAT(@dbname, '/', @tableid)"    'テーブルそのまま

        wSql &= " UNION ALL"

        wSql &= " SELECT T3.ID"
        wSql &= ",T3.FOR_NAME"
        wSql &= ",T4.FOR_COL_NAME"
        wSql &= ",T3.REF_NAME"
        wSql &= ",T4.REF_COL_NAME"
        wSql &= ",T3.TYPE"
        wSql &= ",'1' REFREV"  '1:参照先
        wSql &= ",T4.POS"
        wSql &= " FROM INFORMATION_SCHEMA." & pTableIdForeign & " T3"
        wSql &= " INNER JOIN INFORMATION_SCHEMA." & pTableIdForeignCols & " T4"
        wSql &= " ON T3.ID = T4.ID"
        wSql &= " WHERE T3.REF_NAME = CONCAT(@dbname, '/', @tableid)"    'テーブルそのまま
        wSql &= ") T0"
        wSql &= " ORDER BY"
        ' Sorting by REFREV, ID and POS lists all '0' keys before '1' keys and keeps each key's
        ' column pairs adjacent and in position order, which the grouping loop needs.
        wSql &= " T0.REFREV"    '0:参照元、1:参照先
        wSql &= ",T0.ID"          '外部キーID
        wSql &= ",T0.POS"       '主キーの順


        'コマンドを作成
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)
        command.Parameters.AddWithValue("@tableid", iTableH.Item("objid"))

        'テーブルのデータを取得
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)

        ' Control-break state: the ID, rules and direction of the foreign key being collected. An
        ' empty ID means no group is open.
        Dim wFkey_bef As String = ""
        Dim wDeleteRule_bef As String = ""
        Dim wUpdateRule_bef As String = ""
        Dim wRefRev_bef As String = ""
        For Each wDBRow In dTable.Rows
            ' A new FK_ID after at least one row closes the previous key. It is stored with its
            ' rules, direction and column table, the same way as in the index grouping.
            If wFkey_bef <> wDBRow.Item("FK_ID").ToString And
               wFkey_bef <> "" Then
                '外部キー切り替わり時

                wKey.Add(wFkey_bef.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", ""), C_DB_TAG.ForeignKeyId.ToString)
                ' The rules and direction stored are those of the last row read for the key.
                wKey.Add(wDeleteRule_bef, C_DB_TAG.DeleteRule.ToString)
                wKey.Add(wUpdateRule_bef, C_DB_TAG.UpdateRule.ToString)
                wKey.Add(wRefRev_bef, C_DB_TAG.RefRev.ToString)
                wKey.Add(wCols, C_DB_TAG.Cols.ToString)
                'カラム順に格納
                ReDim Preserve wReturn(cnt)
                wReturn(cnt) = wKey
                cnt += 1
                wKey = New Collection
                ' A new Collection and DataTable are made for the next key, since the previous
                ' ones are now referenced by the stored entry.
                wCols = getInitForeignKeyData()
            End If
            wRow = wCols.NewRow
            ' The database prefix is removed by deleting the upper-case and lower-case database
            ' name and every slash. For example, database "shop" turns "shop/orders" into
            ' "orders". Only those two spellings of the name are removed, wherever they occur in
            ' the text.
            wRow.Item(C_DB_TAG.TableId.ToString) = wDBRow.Item("TABLE_ID").ToString.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", "")   'テーブルスキーマのテーブルID
            ' Schema and RefSchema stay empty for MySQL.
            wRow.Item(C_DB_TAG.Schema.ToString) = ""   'テーブルのスキーマ

            ' COL_ID and REF_COL_ID come from the same column-pair row, so each wCols row pairs a
            ' child column with the parent column it references, in POS order.
            wRow.Item(C_DB_TAG.Id.ToString) = wDBRow.Item("COL_ID").ToString   'カラムID
            wRow.Item(C_DB_TAG.RefTableId.ToString) = wDBRow.Item("REF_TABLE_ID").ToString.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", "")   '相手先テーブルID
            wRow.Item(C_DB_TAG.RefSchema.ToString) = ""   '相手先のスキーマ
            wRow.Item(C_DB_TAG.RefId.ToString) = wDBRow.Item("REF_COL_ID").ToString   '相手先カラムID
            wCols.Rows.Add(wRow)  '行追加

            wFkey_bef = wDBRow.Item("FK_ID").ToString
            wDeleteRule_bef = wDBRow.Item("DELETE_RULE").ToString
            wUpdateRule_bef = wDBRow.Item("UPDATE_RULE").ToString
            wRefRev_bef = wDBRow.Item("REFREV").ToString    '0:参照元、1:参照先のデータを受け取る

        Next

        ' Final flush of the last open key. Nothing is added when no rows were read.
        If Not wCols.Rows.Count = 0 Then
            '最終作成分の格納
            wKey.Add(wFkey_bef.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", ""), C_DB_TAG.ForeignKeyId.ToString)
            wKey.Add(wDeleteRule_bef, C_DB_TAG.DeleteRule.ToString)
            wKey.Add(wUpdateRule_bef, C_DB_TAG.UpdateRule.ToString)
            wKey.Add(wRefRev_bef, C_DB_TAG.RefRev.ToString)
            wKey.Add(wCols, C_DB_TAG.Cols.ToString)
            'カラム順に格納
            ReDim Preserve wReturn(cnt)
            wReturn(cnt) = wKey
        End If

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        ' The result replaces oForeignKeyInfo, with '0' keys first.
        oForeignKeyInfo = wReturn
        Return True

    End Function


    '--------------------------------------------------------------------------------
    '    Function : ビュー情報を取得する [MySQL] (対象ビューテーブルの情報を取得する)
    '
    '   Parameter: iCon       : コネクション情報
    '              iSettings  : 設定情報
    '              iTables    : テーブル情報
    '              oViewInfo  : ビュー情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getViewInfoMySQL(ByRef iCon As Object,
                                     iSettings As modCommon.TypSettings,
                                     iTableH As DataRow,
                                     iTableList As DataTable,
                                     ByRef oViewInfo As Collection) As Boolean

        Dim wRow As DataRow
        Dim wReturn As New Collection
        Dim wSql As String
        ' Stays empty if no VIEWS row matches, so the output then carries an empty definition.
        Dim wDefinition As String = ""
        ' Names of the tables the view reads. One of the two branches below fills it, and the
        ' names are joined with commas at the end.
        Dim wUseTableIds() As String = {}
        Dim wUseTableCnt As Long = 0
        Dim command As MySqlConnector.MySqlCommand
        Dim mAdapter As MySqlConnector.MySqlDataAdapter
        Dim dTable As DataTable
        Dim wRowRel As DataRow

        wSql = "select"
        wSql += " VIEW_DEFINITION definition"
        'ビューの定義は「VIEWS」にあるカラムの「VIEW_DEFINITION」で確認可
        wSql &= " from INFORMATION_SCHEMA.VIEWS"
        wSql &= " where TABLE_SCHEMA = @dbname"
        wSql &= " and (TABLE_NAME = @tableid_u"    '大文字のテーブル
        wSql &= " or TABLE_NAME = @tableid_l"      '小文字のテーブル
        wSql &= " or TABLE_NAME = @tableid)"            'テーブルそのまま

        command = New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)
        command.Parameters.AddWithValue("@tableid_u", iTableH.Item("objid").ToUpper)
        command.Parameters.AddWithValue("@tableid_l", iTableH.Item("objid").ToLower)
        command.Parameters.AddWithValue("@tableid", iTableH.Item("objid"))

        'テーブルのデータを取得
        mAdapter = New MySqlConnector.MySqlDataAdapter(command)
        dTable = New DataTable
        mAdapter.Fill(dTable)
        ' If more than one spelling matches, the last row read wins.
        For Each wRow In dTable.Rows
            ' Backticks and the database-name qualifier are stripped. For example, with database
            ' "shop", select `shop`.`t1`.`id` from `shop`.`t1` becomes select t1.id from t1. The
            ' qualifier is removed only where it is spelled exactly as in the settings and
            ' followed by a dot.
            wDefinition = wRow.Item("definition").ToString.Replace("`", "").Replace(iSettings.Dbname & ".", "")
        Next

        ' ViewId comes from the caller's objid, not from the database row.
        wReturn.Add(iTableH.Item("objid"), C_DB_TAG.ViewId.ToString)       'ビューのテーブルID
        wReturn.Add(wDefinition, C_DB_TAG.ViewFormula.ToString)       '定義

        ' The first query's objects are released here; the "8" branch below creates its own
        ' command, adapter and table.
        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        '使用テーブル対応
        If Mid(pVersion, 1, 1) = "8" Then
            ' A version beginning "8" reads the used tables from VIEW_TABLE_USAGE, sorted by name.
            ' Any other version passes the cleaned definition and the caller's table list to
            ' getUseTables.
            wSql = "select"
            wSql += " TABLE_NAME table_id"
            wSql += " from INFORMATION_SCHEMA.VIEW_TABLE_USAGE"
            wSql += " where TABLE_SCHEMA = @dbname"
            wSql += " and VIEW_NAME in (@tableid_u, "    '大文字のテーブル
            wSql += "@tableid_l, "                 '小文字のテーブル
            wSql += "@tableid)"                          'テーブルそのまま
            wSql += " order by table_id"

            command = New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
            command.Parameters.AddWithValue("@dbname", iSettings.Dbname)
            command.Parameters.AddWithValue("@tableid_u", iTableH.Item("objid").ToUpper)
            command.Parameters.AddWithValue("@tableid_l", iTableH.Item("objid").ToLower)
            command.Parameters.AddWithValue("@tableid", iTableH.Item("objid"))

            'テーブルのデータを取得
            mAdapter = New MySqlConnector.MySqlDataAdapter(command)
            dTable = New DataTable
            mAdapter.Fill(dTable)
            For Each wRowRel In dTable.Rows
                '使用テーブル対応
                ReDim Preserve wUseTableIds(wUseTableCnt)
                ' The array grows by one per usage row, keeping the query's name order.
                wUseTableIds(wUseTableCnt) = wRowRel.Item("table_id").ToString
                wUseTableCnt += 1
            Next

        Else
            ' getUseTables receives the definition text after backticks and the database qualifier
            ' were removed above.
            wUseTableIds = getUseTables(iSettings, wDefinition, iTableList)

        End If

        '使用テーブル対応
        wReturn.Add(String.Join(",", wUseTableIds), C_DB_TAG.ViewUseTableList.ToString)   '使用テーブルリスト

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        ' oViewInfo holds ViewId, ViewFormula and ViewUseTableList. The list is an empty string
        ' when no used table names were collected.
        oViewInfo = wReturn
        Return True
    End Function

    '--------------------------------------------------------------------------------
    '    Function : トリガー情報を取得する [MySQL]
    '
    '   Parameter: iCon         : コネクション情報
    '              iSettings    : 設定情報
    '              iTables      : テーブル情報
    '              oTriggerInfo : トリガー情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getTriggerInfoMySQL(ByRef iCon As Object,
                                    iSettings As modCommon.TypSettings,
                                    iTableH As DataRow,
                                    iTableList As DataTable,
                                    ByRef oTriggerInfo() As TypTriggerInfo) As Boolean

        ' Starts as an empty array, so a table without triggers yields a zero-length array.
        Dim wReturn() As TypTriggerInfo = {}
        Dim wCnt As Integer = 0
        Dim wSql As String

        'トリガー一覧の取得
        wSql = "SELECT"
        wSql &= " TRIGGER_NAME"              'トリガー名
        wSql &= ",EVENT_OBJECT_TABLE"        'トリガーが実行されるテーブル名
        ' EVENT_NO is used only for ordering: INSERT, then UPDATE, then DELETE, and within one
        ' event by ACTION_ORDER. The event number stored in the result is worked out again from
        ' EVENT_NAME in the loop.
        wSql &= ",CASE EVENT_MANIPULATION"   'イベントの種類(9.72.4.16より)
        wSql &= " WHEN 'INSERT' THEN '1'"
        wSql &= " WHEN 'UPDATE' THEN '2'"
        wSql &= " WHEN 'DELETE' THEN '3'"
        wSql &= " END EVENT_NO"
        wSql &= ",EVENT_MANIPULATION EVENT_NAME"
        wSql &= ",ACTION_TIMING TIMING"
        wSql &= ",ACTION_ORDER"
        ' ACTION_STATEMENT holds only the trigger body; the full CREATE text is fetched separately
        ' by getCreateTriggerDDL.
        wSql &= ",ACTION_STATEMENT SOURCE"
        wSql &= " FROM INFORMATION_SCHEMA.TRIGGERS"
        wSql &= " WHERE TRIGGER_SCHEMA=@dbname"

        ' MariaDB の INFORMATION_SCHEMA は in (...) の先頭の値しか見ないため、or で並べる
        wSql &= " AND (EVENT_OBJECT_TABLE = @tableid_u"    '大文字のテーブル
        wSql &= " or EVENT_OBJECT_TABLE = @tableid_l"      '小文字のテーブル
        wSql &= " or EVENT_OBJECT_TABLE = @tableid)"       'テーブルそのまま

        wSql &= " ORDER BY"
        wSql &= " EVENT_NO"
        wSql &= ",ACTION_ORDER"

        'コマンドを作成
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)
        command.Parameters.AddWithValue("@tableid_u", iTableH.Item("objid").ToUpper)
        command.Parameters.AddWithValue("@tableid_l", iTableH.Item("objid").ToLower)
        command.Parameters.AddWithValue("@tableid", iTableH.Item("objid"))

        'テーブルのデータを取得
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)

        For Each dr As DataRow In dTable.Rows
            ' The array grows by one per trigger before its fields are filled.
            ReDim Preserve wReturn(wCnt)
            wReturn(wCnt).sId = dr.Item("TRIGGER_NAME").ToString             'トリガーID
            wReturn(wCnt).sName = ""
            ' sTableId is the caller's objid rather than EVENT_OBJECT_TABLE, so it keeps the
            ' object list's spelling even when another spelling matched.
            wReturn(wCnt).sTableId = iTableH.Item("objid")      'テーブルID
            ' sEventNo stays empty when the upper-cased event name equals none of the three names
            ' returned by getEvenName.
            wReturn(wCnt).sEventNo = ""      'イベント
            Select Case dr.Item("EVENT_NAME").ToString.ToUpper      'イベント
                Case getEvenName(EnmTrigerEventNo.Insert)
                    wReturn(wCnt).sEventNo = EnmTrigerEventNo.Insert
                Case getEvenName(EnmTrigerEventNo.Update)
                    wReturn(wCnt).sEventNo = EnmTrigerEventNo.Update
                Case getEvenName(EnmTrigerEventNo.Delete)
                    wReturn(wCnt).sEventNo = EnmTrigerEventNo.Delete
            End Select
            wReturn(wCnt).sTiming = dr.Item("TIMING").ToString           'タイミング
            ' ACTION_ORDER goes through CInt, so its text must convert to an integer.
            wReturn(wCnt).iOrder = CInt(dr.Item("ACTION_ORDER").ToString)     '順序
            ' Backticks are removed from the body before it is handed to getUseTables below.
            wReturn(wCnt).sSource = dr.Item("SOURCE").ToString.Replace("`", "")          'ソース
            wReturn(wCnt).sTriggerComment = ""      'コメント
            ' The SHOW CREATE TRIGGER target is built as a quoted database.trigger name with each
            ' backtick doubled. For example, database shop and trigger trg`x give `shop`.`trg``x`.
            ' An error inside the helper yields an empty DDL instead of stopping the loop.
            wReturn(wCnt).sCreateDDL = getCreateTriggerDDL("`" & iSettings.Dbname.Replace("`", "``") & "`.`" & wReturn(wCnt).sId.Replace("`", "``") & "`", iCon)
            '使用テーブル対応
            wReturn(wCnt).sUseTableIds = String.Join(",", getUseTables(iSettings, wReturn(wCnt).sSource, iTableList))
            wCnt += 1
        Next

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        oTriggerInfo = wReturn

        Return True

    End Function


    '--------------------------------------------------------------------------------
    '    Function : ソース情報を取得する(PG定義情報) [MySQL]
    '
    '   Parameter: iCon       : コネクション情報
    '              iSettings  : 設定情報
    '              iTableList : テーブル情報
    '              oSrcInfo() : ソース情報
    '
    '      Return: True/False
    '--------------------------------------------------------------------------------
    Public Function getSrcInfoMySQL(ByRef iCon As Object, iSettings As modCommon.TypSettings, iTableList As DataTable, ByRef oSrcInfo() As TypSrcInfo) As Boolean

        Dim wReturn() As TypSrcInfo = {}
        Dim wSql As String
        Dim wCnt As Integer = 0
        Dim wSrcRet() As String = {}

        'sourceコメント一覧の取得
        wSql = "SELECT"
        ' The CASE turns ROUTINE_TYPE into EnmDBObjectType numbers embedded as literals in the SQL
        ' text, and the loop reads TYPE back with CInt.
        wSql += " CASE ROUTINE_TYPE"
        wSql += " WHEN 'FUNCTION ' THEN '" & EnmDBObjectType.Func & "'"
        wSql += " WHEN 'PROCEDURE' THEN '" & EnmDBObjectType.Proc & "'"
        wSql += " END TYPE"
        wSql += ",ROUTINE_NAME SRCID"
        ' SRC is fetched, but the stored source comes from SHOW CREATE in the loop, not from this
        ' column.
        wSql += ",CAST(ROUTINE_DEFINITION AS CHAR) SRC"
        wSql += ",ROUTINE_COMMENT COMMENT"              'ソースコメント(undefined)
        wSql += " FROM INFORMATION_SCHEMA.ROUTINES"
        wSql += " WHERE ROUTINE_SCHEMA=@dbname"
        wSql += " ORDER BY"
        ' Rows are ordered by routine type and then name, which is also the order of the returned
        ' array.
        wSql += " ROUTINE_TYPE"
        wSql += ",ROUTINE_NAME"


        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        command.Parameters.AddWithValue("@dbname", iSettings.Dbname)
        'テーブルのデータを取得
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)

        For Each wRow As DataRow In dTable.Rows
            ' One entry per routine, the array growing by one each time.
            ReDim Preserve wReturn(wCnt)
            With wReturn(wCnt)
                .sSrcType = CInt(wRow.Item("TYPE").ToString)
                .sSrcId = wRow.Item("SRCID").ToString
                .sSrcName = ""
                .sSrcH = ""
                ' A Func type uses SHOW CREATE FUNCTION, and every other type uses SHOW CREATE
                ' PROCEDURE. Each helper runs its own query on the same connection after this
                ' reader's result has been filled.
                If .sSrcType = EnmDBObjectType.Func Then
                    .sSrc = getCreateFunctionDDL(.sSrcId, iCon)
                Else
                    .sSrc = getCreateProcedureDDL(.sSrcId, iCon)
                End If
                .sSrcComment = wRow.Item("COMMENT").ToString
                .sSchema = ""
                ' getUseTables receives the full CREATE text obtained above, header included, not
                ' just the routine body.
                .sUseTableIds = String.Join(",", (getUseTables(iSettings, .sSrc, iTableList)))
            End With
            wCnt += 1
        Next

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        oSrcInfo = wReturn

        Return True

    End Function

    ''' <summary>
    ''' Runs SHOW CREATE TRIGGER for an already quoted name and takes the SQL Original Statement
    ''' column. It collapses everything from CREATE to TRIGGER into plain CREATE TRIGGER, then
    ''' removes backticks. On Error sends any failure to L0, so a failed query or a missing column
    ''' returns an empty string.
    ''' </summary>
    Private Function getCreateTriggerDDL(ByVal iTriggerId As String, ByRef iCon As Object) As String
        'Triggerのcreate構文
        On Error GoTo L0

        Dim wRet As String = ""
        'create構文削除
        Dim wSqlReg As New System.Text.RegularExpressions.Regex("CREATE.*TRIGGER")
        Dim wSqlCreate As String = ""
        Dim wDBDDL As String = ""
        ' iTriggerId is pasted into the SQL text unchanged, so the caller must pass it quoted, as
        ' getTriggerInfoMySQL does.
        Dim wSql As String = "show create trigger " & iTriggerId
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))

        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)
        ' With several rows the last one wins. No rows leave an empty string, which the regex does
        ' not match.
        For Each wRow As DataRow In dTable.Rows
            wRet = wRow.Item("SQL Original Statement").ToString
        Next

        ' The pattern is greedy and case-sensitive, and without options the dot stops at line
        ' ends. It therefore covers from the first CREATE to the last TRIGGER on that line. For
        ' example, CREATE DEFINER=`u`@`%` TRIGGER trg BEFORE INSERT yields CREATE DEFINER=`u`@`%`
        ' TRIGGER.
        wSqlCreate = wSqlReg.Match(wRet).ToString

        ' Replace swaps every occurrence of the matched header for CREATE TRIGGER. Here backticks
        ' are removed after the match, whereas the function and procedure helpers remove them
        ' before it.
        If Not wSqlCreate = "" Then
            'create構文を削除した場合
            wRet = wRet.Replace(wSqlCreate, "CREATE TRIGGER").Replace("`", "")
        End If

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        Return wRet
' L0 is reached only through the error jump, because the normal path returns before it.
L0:
        Return ""
    End Function


    ''' <summary>
    ''' Same header rewrite as for triggers but with no error handler, so a failed SHOW CREATE
    ''' FUNCTION throws back to getSrcInfoMySQL.
    ''' </summary>
    Private Function getCreateFunctionDDL(ByVal iFuncId As String, ByRef iCon As Object) As String

        Dim wRet As String = ""
        'create構文削除
        Dim wSqlReg As New System.Text.RegularExpressions.Regex("CREATE.*FUNCTION")
        Dim wSqlCreate As String = ""
        ' The name is wrapped in backticks with any backtick inside it doubled, so a name such as
        ' f`1 becomes `f``1`.
        Dim wSql As String = "show create function `" & iFuncId.Replace("`", "``") & "`"
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))

        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)
        For Each wRow As DataRow In dTable.Rows
            ' Backticks are removed before the regex runs, so the match and the replacement see
            ' the unquoted header, such as CREATE DEFINER=u@% FUNCTION.
            wRet = wRow.Item("Create Function").ToString.Replace("`", "")
        Next

        wSqlCreate = wSqlReg.Match(wRet).ToString

        ' When no CREATE…FUNCTION span is found on one line, the text is returned as fetched,
        ' minus backticks.
        If Not wSqlCreate = "" Then
            'create構文を削除した場合
            wRet = wRet.Replace(wSqlCreate, "CREATE FUNCTION")
        End If

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        Return wRet

    End Function

    ''' <summary>
    ''' Same steps as getCreateFunctionDDL, with SHOW CREATE PROCEDURE, the Create Procedure column
    ''' and a PROCEDURE header.
    ''' </summary>
    Private Function getCreateProcedureDDL(ByVal iProcId As String, ByRef iCon As Object) As String
        Dim wRet As String = ""
        'create構文削除
        Dim wSqlReg As New System.Text.RegularExpressions.Regex("CREATE.*PROCEDURE")
        Dim wSqlCreate As String = ""
        Dim wSql As String = "show create procedure `" & iProcId.Replace("`", "``") & "`"
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))

        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)
        For Each wRow As DataRow In dTable.Rows
            wRet = wRow.Item("Create Procedure").ToString.Replace("`", "")
        Next

        wSqlCreate = wSqlReg.Match(wRet).ToString

        If Not wSqlCreate = "" Then
            'create構文を削除した場合
            wRet = wRet.Replace(wSqlCreate, "CREATE PROCEDURE")
        End If

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        Return wRet

    End Function

    '--------------------------------------------------------------------------------
    '    Function : バージョン情報取得 [MySQL]
    '
    '   Parameter: iCon       : コネクション情報
    '
    '      Return: バージョン情報
    '--------------------------------------------------------------------------------
    Private Function getVersionMySQL(ByRef iCon As Object) As String
        Dim wRet As String = ""
        Dim wSql As String = "Select version() As version"
        Dim command As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(command)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)
        ' The last row's version text is kept. With no row the result is empty, which
        ' getConnectionMySQL treats like any non-"8" version.
        For Each wRow As DataRow In dTable.Rows
            wRet = wRow.Item("version").ToString
        Next

        command.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        Return wRet
    End Function

    '--------------------------------------------------------------------------------
    '   Function : 大文字・小文字の識別判断(DBへの確認) [MySQL]
    '
    '  Parameter: iCon       : コネクション情報
    '
    '     Return: true : 大文字・小文字を判別する
    '             false: 大文字・小文字を判別しない
    '--------------------------------------------------------------------------------
    Public Function judgeDistinguishMySQL(ByRef iCon As Object) As Boolean

        ' Defaults to False, so a missing variable, or a value other than 0, 1 or 2, counts as not
        ' case-sensitive.
        Dim wRet As Boolean = False
        Dim wValue As String = ""
        Dim wSql As String = ""

        ''大文字・小文字の判別設定方法
        wSql = "show variables where variable_name='lower_case_table_names'"
        ' lower_case_table_names is read through SHOW VARIABLES, and the Value column of the last
        ' row is kept.
        Dim Lcommand As New MySqlConnector.MySqlCommand(wSql, CType(iCon, MySqlConnector.MySqlConnection))
        Dim mAdapter As New MySqlConnector.MySqlDataAdapter(Lcommand)
        Dim dTable As New DataTable
        mAdapter.Fill(dTable)
        For Each wRowRel As DataRow In dTable.Rows
            wValue = wRowRel.Item("Value").ToString
        Next
        Lcommand.Dispose()
        mAdapter.Dispose()
        dTable.Dispose()

        ' Value 0 means table names are stored and compared as given, so the result is True.
        ' Values 1 and 2 both give False.
        If wValue = "0" Then
            'On(=1)/Off(=0)
            wRet = True
        ElseIf wValue = "1" Then
            'On(=1)/Off(=0)
            wRet = False
        ElseIf wValue = "2" Then
            'On(=1)/Off(=0)
            wRet = False
        End If

        Return wRet

    End Function


End Module
