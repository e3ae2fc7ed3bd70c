' Reads the structure of a PostgreSQL database through Npgsql and returns it in the DataTable,
' Collection and structure layouts used elsewhere in the program. getConnectionPostgreSQL must run
' first. It opens the connection that every other public function takes as iCon, and it stores the
' server version in the module field pVersion, which getSrcInfoPostgreSQL reads to choose its
' query. getTableListPostgreSQL yields one row per table, view or materialized view, and the
' per-object functions take such a row as iTableH, reading its objid, schema and objtypeno. Each
' query is built as text and gets its values through addSqlParam; name filters pass both an upper-
' and a lower-cased copy, so an identifier stored wholly in either case matches.
Imports Npgsql
Imports NpgsqlTypes

Module modAccessPostgreSQL

    ''' <summary>
    ''' Holds the server version text saved by getConnectionPostgreSQL and read by
    ''' getSrcInfoPostgreSQL; it is Nothing until a connection has been made.
    ''' </summary>
    Private pVersion As String

    ''' <summary>
    ''' Opens a connection from the settings and hands back both the open connection and the trimmed
    ''' version text through the ByRef arguments. Reaching the end always returns True; a failure to
    ''' connect or to read the version surfaces as an exception from Open or from the query, not as
    ''' False.
    ''' </summary>
    Function getConnectionPostgreSQL(ByVal iSettings As TypSettings, ByRef oConn As Object, ByRef oVersion As String) As Boolean

        Dim wConn As NpgsqlConnection

        ' When the SSH switch is on and a bound local host is set, the connection goes to
        ' SshBoundHost and SshBoundPort instead of the server's own host and port; an empty bound
        ' host falls back to the direct settings even with the switch on.
        If iSettings.SshSw = True And
            iSettings.SshBoundHost <> "" Then
            wConn = New NpgsqlConnection(New NpgsqlConnectionStringBuilder With {.Host = iSettings.SshBoundHost,
                                      .Port = iSettings.SshBoundPort,
                                      .Username = iSettings.Userid,
                                      .Password = iSettings.Password_text,
                                      .Database = iSettings.Dbname}.ConnectionString)
        Else
            wConn = New NpgsqlConnection(New NpgsqlConnectionStringBuilder With {.Host = iSettings.Host,
                                     .Port = iSettings.Port,
                                     .Username = iSettings.Userid,
                                     .Password = iSettings.Password_text,
                                     .Database = iSettings.Dbname}.ConnectionString)
        End If

        ' Open has to come before getVersionPostgreSQL, which runs its query on this same
        ' connection.
        wConn.Open()
        oConn = wConn
        oVersion = getVersionPostgreSQL(wConn)

        ' Kept at module level so that later calls, which receive only the connection, can still
        ' tell the server version.
        pVersion = oVersion

        Return True

    End Function

    ''' <summary>
    ''' Lists the tables, views and materialized views the configured user holds a grant on, one row
    ''' per object in the layout from getInitTableList, sorted by name. Only the id, comment,
    ''' schema, type and primary key name come from the database; the other columns get fixed empty
    ''' or "0" starting values.
    ''' </summary>
    Public Function getTableListPostgreSQL(ByRef iCon As Object, iSettings As TypSettings, ByRef oTableList As DataTable) As Boolean

        Dim wTableList As DataTable = getInitTableList()
        Dim wRow As DataRow

        Dim sql As String

        ' The inner select t0 unions three branches of the same shape, so the schema and grant
        ' filters below are written once and apply to all of them.
        sql = "select t0.table_id"
        sql += ",coalesce(t0.table_comment, '') table_comment"
        sql += ",t0.schema_id"
        sql += ",t0.table_type"
        sql += ",coalesce(t0.pk_id, '') pk_id"
        sql += " from ("
        ' Tables branch: user tables joined to information_schema.tables on schema and name.
        ' pg_description with objsubid 0 gives the comment on the table itself rather than on a
        ' column, and the left join to table_constraints fills pk_id only when a primary key
        ' exists.
        sql += "select t2.relname table_id"
        sql += ",t3.description table_comment"
        sql += ",'TABLE' table_type"
        sql += ",t2.schemaname schema_id"
        sql += ",t4.constraint_name pk_id"
        sql += " from information_schema.tables t1"
        sql += " inner join pg_stat_user_tables t2"
        sql += " on t1.table_schema = t2.schemaname"
        sql += " and t1.table_name = t2.relname"
        sql += " left join pg_description t3"
        sql += " on t2.relid = t3.objoid"
        sql += " and t3.objsubid = 0"
        sql += " left join information_schema.table_constraints t4"
        sql += " on t2.schemaname = t4.constraint_schema"
        sql += " and t2.relname = t4.table_name"
        sql += " and t4.constraint_type = 'PRIMARY KEY'"
        ' Plain union rather than union all, so rows that repeat exactly are dropped.
        sql += " union"
        ' Views take their comment through pg_class matched by name only; materialized views come
        ' from pg_matviews in the next branch, because information_schema.views does not list
        ' them.
        sql += " select t5.table_name table_id"
        sql += ",t7.description table_comment"
        sql += ",'VIEW' table_type"
        sql += ",t5.table_schema schema_id"
        sql += ",'' pk_id"
        sql += " from information_schema.views t5"
        sql += " inner join pg_class t6"
        sql += " on t5.table_name = t6.relname"
        sql += " left join pg_description t7"
        sql += " on t6.oid = t7.objoid"
        sql += " and t7.objsubid = 0"
        sql += " union"
        sql += " select t8.matviewname table_id"
        sql += ",t10.description table_comment"
        sql += ",'MVIEW' table_type"
        sql += ",t8.schemaname schema_id"
        sql += ",'' pk_id"
        sql += " from pg_matviews t8"
        sql += " inner join pg_class t9"
        sql += " on t8.matviewname = t9.relname"
        sql += " left join pg_description t10"
        sql += " on t9.oid = t10.objoid"
        sql += " and t10.objsubid = 0"
        sql += ") t0"
        ' System schemas are excluded here, on the outer query, for all three kinds at once.
        sql += " where t0.schema_id not in ('pg_catalog','information_schema')"
        ' An object is kept only if the user holds a table grant or a type grant on it in this
        ' database, matched on schema and object name.
        sql += " and exists ("
        sql += "select g0.userid"
        sql += ",g0.schemaid"
        sql += ",g0.objname"
        sql += ",g0.dbname"
        sql += " from ("
        sql += " select g1.grantee userid"
        sql += ",g1.table_schema schemaid"
        sql += ",g1.table_name objname"
        sql += ",g1.table_catalog dbname"
        sql += " from information_schema.role_table_grants g1"
        sql += " union"
        sql += " select g2.grantee userid"
        sql += ",g2.udt_schema schemaid"
        sql += ",g2.udt_name objname"
        sql += ",g2.udt_catalog dbname"
        sql += " from information_schema.role_udt_grants g2"
        sql += ") g0"
        sql += " where g0.dbname = @dbname"
        sql += " and g0.userid = @userid"
        sql += " and g0.schemaid = t0.schema_id"
        sql += " and g0.objname = t0.table_id"
        ' Without a schema setting, every schema the user has grants in is listed. With one, e.g.
        ' Schema = "Sales", the values "SALES" and "sales" are passed, so only a schema stored
        ' wholly in upper or lower case matches.
        If Trim(iSettings.Schema) <> "" Then
            sql += " and g0.schemaid in (@schema_u, @schema_l)"
        End If
        sql += ")"
        sql += " order by t0.table_id"

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(sql, iCon)
        addSqlParam(wCmd, "dbname", iSettings.Dbname)
        addSqlParam(wCmd, "userid", iSettings.Userid)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        End If
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As New DataTable
        wAdp.Fill(tQuery)

        Dim row As DataRow
        For Each row In tQuery.Rows
            wRow = wTableList.NewRow
            wRow.Item("objid") = row.Item("table_id").ToString
            wRow.Item("objname") = ""
            wRow.Item("objcomment") = row.Item("table_comment").ToString
            wRow.Item("tag") = ""
            wRow.Item("schema") = row.Item("schema_id").ToString
            ' The type text TABLE, VIEW or MVIEW from the query is turned into the program's
            ' object number by getDBObjectNo.
            wRow.Item("objtypeno") = getDBObjectNo(row.Item("table_type").ToString)
            wRow.Item("primarykeyid") = row.Item("pk_id").ToString
            wRow.Item("addtableflg") = "0"
            wRow.Item("orgobjid") = ""
            wRow.Item("createddl") = ""
            wRow.Item("exist_idx") = "0"
            wRow.Item("exist_fk") = "0"
            wRow.Item("exist_tr") = "0"
            wTableList.Rows.Add(wRow)
        Next

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        ' The caller receives the table only after all rows are copied.
        oTableList = wTableList

        Return True

    End Function

    ''' <summary>
    ''' Builds the column description for one object from its list row iTableH and returns it in
    ''' oTableInfo as a Collection: the row's header values under fixed keys, plus a DataTable of
    ''' columns under "tableinfo". Three queries are tried in turn, each only if the ones before it
    ''' found no column: table columns, then view columns, then a catalog query.
    ''' </summary>
    Public Function getTableInfoPostgreSQL(ByRef iCon As Object,
                                           iSettings As TypSettings,
                                           iTableH As DataRow,
                                           ByRef oTableInfo As Collection) As Boolean

        ' Any runtime error jumps to L0, which returns the function's own return variable. That
        ' variable is never assigned, so the result is False and oTableInfo is left as it was.
        On Error GoTo L0

        Dim wNo As Integer = 0

        Dim cResults As New Collection

        Dim strSQL As String

        Dim wRow As DataRow

        Dim tDat As DataTable = getInitTableData()

        cResults.Add(iTableH.Item("objid"), "tableid")
        cResults.Add(iTableH.Item("objname"), "tablename")
        cResults.Add(iTableH.Item("objtypeno"), "objttypeno")
        cResults.Add(iTableH.Item("objcomment"), "tblcomment")
        cResults.Add(iTableH.Item("tag"), "tag")
        cResults.Add(iTableH.Item("schema"), "schema")
        cResults.Add(iTableH.Item("primarykeyid"), "primarykeyid")

        ' Column query for tables. Type names are normalised in SQL, and the 'timestamp' test
        ' comes before the 'time' test because 'time' is contained in 'timestamp'. So "timestamp
        ' without time zone" becomes "timestamp" and "time with time zone" becomes "time".
        strSQL = "select"
        strSQL += " T1.column_name col_id"
        strSQL += ",case when position('timestamp' in T1.data_type) > 0 then 'timestamp'"
        strSQL += " when position('time' in T1.data_type) > 0 then 'time'"
        strSQL += " when T1.data_type = 'date' then T1.data_type"
        strSQL += " when T1.data_type = 'integer' then T1.data_type"
        strSQL += " when T1.data_type = 'smallint' then T1.data_type"
        strSQL += " when T1.data_type = 'bigint' then T1.data_type"
        ' A numeric column with a precision is shown with precision and scale, e.g. numeric(10,2).
        ' Types with a character_maximum_length are shown like "character varying(50)", and
        ' anything else, plain numeric included, by its plain name.
        strSQL += " when T1.data_type = 'numeric' and T1.numeric_precision is not null then T1.data_type||'('||T1.numeric_precision||','||T1.numeric_scale||')'"
        strSQL += " else"
        strSQL += "   case when T1.character_maximum_length is not null then T1.data_type||'('||T1.character_maximum_length||')'"
        strSQL += "        else T1.data_type"
        strSQL += "   end"
        strSQL += " end data_type"
        strSQL += ",T1.is_nullable nullable"
        ' pri is '*' when the column belongs to the table's primary key constraint, found through
        ' constraint_column_usage.
        strSQL += ",case when T4.column_name is null then '' else '*' end pri"
        strSQL += ",T1.column_default def_val"
        strSQL += ",T5.description col_comment"
        strSQL += " from information_schema.columns T1"
        strSQL += " inner join pg_stat_user_tables T2"
        strSQL += " on T1.table_name = T2.relname"
        strSQL += " left join information_schema.table_constraints T3"
        strSQL += " on T1.table_name = T3.table_name"
        strSQL += " and T1.table_catalog = T3.table_catalog"
        strSQL += " and T3.constraint_type = 'PRIMARY KEY'"
        strSQL += " left join information_schema.constraint_column_usage T4"
        strSQL += " on T3.constraint_name = T4.constraint_name"
        strSQL += " and T1.column_name = T4.column_name"
        strSQL += " and T1.table_name = T4.table_name"
        ' Column comments are stored in pg_description with objsubid equal to the column number;
        ' objsubid 0 is the table comment and is excluded.
        strSQL += " left join pg_description T5"
        strSQL += " on T2.relid = T5.objoid"
        strSQL += " and T1.ordinal_position = T5.objsubid"
        strSQL += " and T5.objsubid <> 0"
        strSQL += " where T1.table_catalog in (@dbname_u, @dbname_l)"

        ' Both branches add the same filter. What differs is where the schema values come from
        ' below: the setting when it is given, otherwise the schema recorded in the object's list
        ' row.
        If Trim(iSettings.Schema) <> "" Then
            strSQL += " and T2.schemaname in (@schema_u, @schema_l)"
        Else
            strSQL += " and T2.schemaname in (@schema_u, @schema_l)"
        End If

        strSQL += " and T1.table_name in (@objid_u, @objid_l)"
        strSQL += "  order by T1.ordinal_position"

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        addSqlParam(wCmd, "dbname_u", iSettings.Dbname.ToUpper)
        addSqlParam(wCmd, "dbname_l", iSettings.Dbname.ToLower)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        Else
            addSqlParam(wCmd, "schema_u", iTableH.Item("schema").ToUpper)
            addSqlParam(wCmd, "schema_l", iTableH.Item("schema").ToLower)
        End If
        addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
        addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As DataTable = New DataTable
        wAdp.Fill(tQuery)

        Dim row As DataRow

        For Each row In tQuery.Rows
            wNo = wNo + 1
            wRow = tDat.NewRow
            ' no is the 1-based position in the result, kept as a string.
            wRow.Item("no") = CStr(wNo)
            wRow.Item("id") = row.Item("col_id").ToString
            wRow.Item("name") = ""
            ' getColType may turn an integer or bigint column whose default draws from the table's
            ' own sequence into serial or serial8.
            wRow.Item("type") = getColType(iTableH.Item("objid"),
                                           row.Item("col_id").ToString,
                                           row.Item("data_type").ToString,
                                           row.Item("def_val").ToString)

            If row.Item("pri").ToString = "*" Then
                wRow.Item("pk") = "PK"
            Else
                wRow.Item("pk") = ""
            End If

            ' A column whose type became serial gets an empty null mark whatever is_nullable says;
            ' otherwise "No" marks a NOT NULL column.
            If row.Item("nullable").ToString = "YES" OrElse
                wRow.Item("type").ToString.ToLower.IndexOf("serial") > -1 Then
                wRow.Item("null") = ""
            Else
                wRow.Item("null") = "No"
            End If

            wRow.Item("code") = ""

            ' A serial type already carries its nextval default, so the default is left empty for
            ' it.
            If wRow.Item("type").ToString.ToLower.IndexOf("serial") > -1 Then
                wRow.Item("defval") = ""
            Else
                ' Strips the ::bpchar cast PostgreSQL shows on character defaults, so 'A'::bpchar
                ' becomes 'A'. Defaults containing "now" pass through retUpperLower with the
                ' IdUpperLower setting; others are kept as read.
                Dim sVal As String = row.Item("def_val").ToString.Replace("::bpchar", "")
                If sVal.ToLower.IndexOf("now") > -1 Then
                    wRow.Item("defval") = retUpperLower(sVal, iSettings.IdUpperLower)
                Else
                    wRow.Item("defval") = sVal
                End If
            End If

            wRow.Item("join") = ""
            wRow.Item("comment") = row.Item("col_comment").ToString

            wRow.Item("seqopt") = ""

            tDat.Rows.Add(wRow)

        Next

        ' Nothing was found as a table, so the object is tried as a view, reached through pg_views
        ' and pg_class. Here the type is kept as the SQL formats it, without getColType, and the
        ' default is copied unchanged.
        If tDat.Rows.Count = 0 Then

            strSQL = "select"
            strSQL += " T1.column_name col_id"
            strSQL += ",case when position('timestamp' in T1.data_type) > 0 then 'timestamp'"
            strSQL += " when position('time' in T1.data_type) > 0 then 'time'"
            strSQL += " when T1.data_type = 'date' then T1.data_type"
            strSQL += " when T1.data_type = 'integer' then T1.data_type"
            strSQL += " when T1.data_type = 'smallint' then T1.data_type"
            strSQL += " when T1.data_type = 'bigint' then T1.data_type"
            strSQL += " when T1.data_type = 'numeric' and T1.numeric_precision is not null then T1.data_type||'('||T1.numeric_precision||','||T1.numeric_scale||')'"
            strSQL += " else"
            strSQL += "   case when T1.character_maximum_length is not null then T1.data_type||'('||T1.character_maximum_length||')'"
            strSQL += "        else T1.data_type"
            strSQL += "   end"
            strSQL += " end data_type"
            strSQL += ",T1.is_nullable nullable"
            strSQL += ",case when T5.column_name is null then '' else '*' end pri"
            strSQL += ",T1.column_default def_val"
            strSQL += ",T6.description col_comment"
            strSQL += " from information_schema.columns T1"
            strSQL += " inner join pg_views T2"
            strSQL += " on T1.table_name = T2.viewname"
            strSQL += " inner join pg_class T3"
            strSQL += " on T2.viewname = T3.relname"
            strSQL += " left join information_schema.table_constraints T4"
            strSQL += " on T1.table_name = T4.table_name"
            strSQL += " and T1.table_catalog = T4.table_catalog"
            strSQL += " and T4.constraint_type = 'PRIMARY KEY'"
            strSQL += " left join information_schema.constraint_column_usage T5"
            strSQL += " on T4.constraint_name = T5.constraint_name"
            strSQL += " and T1.column_name = T5.column_name"
            strSQL += " and T1.table_name = T5.table_name"
            strSQL += " left join pg_description T6"
            strSQL += " on T3.oid = T6.objoid"
            strSQL += " and T1.ordinal_position = T6.objsubid"
            strSQL += " and T6.objsubid <> 0"
            strSQL += " where T1.table_catalog in (@dbname_u, @dbname_l)"
            If Trim(iSettings.Schema) <> "" Then
                strSQL += " and T2.schemaname in (@schema_u, @schema_l)"
            Else
                strSQL += " and T2.schemaname in (@schema_u, @schema_l)"
            End If
            strSQL += " and T1.table_name in (@objid_u, @objid_l)"
            strSQL += " order by T1.ordinal_position"

            wCmd = New NpgsqlCommand(strSQL, iCon)
            addSqlParam(wCmd, "dbname_u", iSettings.Dbname.ToUpper)
            addSqlParam(wCmd, "dbname_l", iSettings.Dbname.ToLower)
            If Trim(iSettings.Schema) <> "" Then
                addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
                addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
            Else
                addSqlParam(wCmd, "schema_u", iTableH.Item("schema").ToUpper)
                addSqlParam(wCmd, "schema_l", iTableH.Item("schema").ToLower)
            End If
            addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
            addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
            tQuery = New DataTable
            wAdp = New NpgsqlDataAdapter(wCmd)
            wAdp.Fill(tQuery)

            For Each row In tQuery.Rows
                wNo = wNo + 1
                wRow = tDat.NewRow
                wRow.Item("no") = CStr(wNo)
                wRow.Item("id") = row.Item("col_id").ToString
                wRow.Item("name") = ""
                wRow.Item("type") = row.Item("data_type").ToString
                If row.Item("pri").ToString = "*" Then
                    wRow.Item("pk") = "PK"
                Else
                    wRow.Item("pk") = ""
                End If
                If row.Item("nullable").ToString = "YES" Then
                    wRow.Item("null") = ""
                Else
                    wRow.Item("null") = "No"
                End If
                wRow.Item("code") = ""
                wRow.Item("defval") = row.Item("def_val").ToString
                wRow.Item("join") = ""
                wRow.Item("comment") = row.Item("col_comment").ToString
                wRow.Item("seqopt") = ""

                tDat.Rows.Add(wRow)
            Next

        End If

        ' Still nothing, so pg_attribute is read directly; this also reaches relations that
        ' information_schema.columns does not list, such as materialized views. Only columns with
        ' attstorage 'x' (extended storage, as for text or varchar) come back, so a fixed-length
        ' column such as integer is not listed. The relation is matched by name only, with no
        ' schema filter.
        If tDat.Rows.Count = 0 Then

            strSQL = "select t3.attname col_id"
            strSQL += ",t4.typname data_type"
            strSQL += ",t5.description col_comment"
            strSQL += ",case"
            strSQL += " when t3.attnotnull = true then '0'"
            strSQL += " else '1'"
            strSQL += " end as nullable"
            strSQL += ",t3.atthasdef"
            strSQL += " from pg_catalog.pg_class t1"
            strSQL += " inner join pg_catalog.pg_namespace t2"
            strSQL += " on t1.relnamespace = t2.oid"
            strSQL += " inner join pg_catalog.pg_attribute t3"
            strSQL += " on t1.oid = t3.attrelid"
            strSQL += " inner join pg_catalog.pg_type t4"
            strSQL += " on t3.atttypid = t4.oid"
            strSQL += " left join pg_description t5"
            strSQL += " on t3.attrelid = t5.objoid"
            strSQL += " and t3.attnum = t5.objsubid"
            strSQL += " where t1.relname in (@objid_u, @objid_l)"
            strSQL += " and t3.attstorage = 'x'"
            strSQL += " order by t3.attnum"

            wCmd = New NpgsqlCommand(strSQL, iCon)
            addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
            addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
            tQuery = New DataTable
            wAdp = New NpgsqlDataAdapter(wCmd)
            wAdp.Fill(tQuery)

            For Each row In tQuery.Rows
                wNo = wNo + 1
                wRow = tDat.NewRow
                wRow.Item("no") = CStr(wNo)
                wRow.Item("id") = row.Item("col_id").ToString
                wRow.Item("name") = ""
                wRow.Item("type") = ""
                wRow.Item("pk") = ""
                ' The catalog query encodes attnotnull as '0' for NOT NULL and '1' otherwise.
                ' Type, key and default are left empty for these rows.
                If row.Item("nullable").ToString = "1" Then
                    wRow.Item("null") = ""
                Else
                    wRow.Item("null") = "No"
                End If
                wRow.Item("code") = ""
                wRow.Item("defval") = ""
                wRow.Item("join") = ""
                wRow.Item("comment") = row.Item("col_comment").ToString
                wRow.Item("seqopt") = ""

                tDat.Rows.Add(wRow)
            Next

        End If

        ' Disposes the command, adapter and result table of whichever query ran last.
        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        ' An object with no columns found still yields a Collection, with an empty "tableinfo"
        ' table.
        cResults.Add(tDat, "tableinfo")

        oTableInfo = cResults

        Return True

L0:
        Return getTableInfoPostgreSQL

    End Function

    ''' <summary>
    ''' Returns one Collection per non-primary index of the object: "indexid", "uniq" ("1" for a
    ''' unique index, else "0") and "cols", a table of the index's columns in key order. An object
    ''' without such indexes gives an empty array.
    ''' </summary>
    Public Function getIndexInfoPostgreSQL(ByRef iCon As Object, iSettings As TypSettings, iTableH As DataRow, ByRef oIndexInfo As Collection()) As Boolean

        Dim strSQL As String
        Dim wNo As Long = 0
        Dim oIdxInfo() As Collection = {}
        Dim cInfo As New Collection
        Dim tDat As DataTable = getInitIndexData()
        Dim wRow As DataRow
        strSQL = "select"
        strSQL += " t1.relname as index_id"
        ' col_no is the character position of the column number inside indkey with its spaces
        ' removed. For indkey "3 1" the text is "31", so column 3 gets 1 and column 1 gets 2,
        ' which gives key order. It is a character offset: for "10 2" the values are 1 and 3.
        strSQL += ",position(cast(t5.attnum as text) in replace(cast(t3.indkey as text), ' ', '')) as col_no"
        strSQL += ",t5.attname as col_id"
        ' Uniqueness is read from the text of the index definition.
        strSQL += ",case when position('UNIQUE' in t2.indexdef) > 0 then 1"
        strSQL += " else 0"
        strSQL += " end uniq_key"
        ' memo is the column's comment from pg_description, not a comment on the index.
        strSQL += ",t6.description memo"
        strSQL += " from pg_class t1"
        strSQL += " inner join pg_index t3"
        strSQL += " on t1.oid = t3.indexrelid"
        strSQL += " inner join pg_class t4"
        strSQL += " on t3.indrelid = t4.oid"
        strSQL += " inner join pg_attribute t5"
        ' indkey is an int2vector, and = any() yields one row per table column that appears in the
        ' index.
        strSQL += " on t5.attnum = any(t3.indkey)"
        strSQL += " and t5.attrelid = t3.indrelid"
        strSQL += " inner join pg_indexes t2"
        strSQL += " on t2.tablename = t4.relname"
        strSQL += " and t2.indexname = t1.relname"
        strSQL += " left join pg_description t6"
        strSQL += " on t5.attrelid = t6.objoid"
        strSQL += " and t5.attnum = t6.objsubid"
        strSQL += " and t6.objsubid <> 0"
        strSQL += " where t3.indisprimary = false"
        If Trim(iSettings.Schema) <> "" Then
            strSQL += " and t2.schemaname in (@schema_u, @schema_l)"
        End If
        strSQL += " and t4.relname in (@objid_u, @objid_l)"
        strSQL += " order by"
        strSQL += " t1.relname"
        strSQL += ",col_no"

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        End If
        addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
        addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As DataTable = New DataTable
        wAdp.Fill(tQuery)

        ' The loop is a control break on the index name. Rows arrive sorted by that name, so each
        ' index's rows are contiguous, and a finished group is stored when the name changes.
        Dim keyid_bk As String = ""
        Dim uniqkey_bk As String = ""

        Dim row As DataRow
        For Each row In tQuery.Rows
            ' keyid_bk = "" holds only on the first row. That first pass starts a fresh Collection
            ' and table instead of using the ones created at declaration.
            If keyid_bk <> row.Item("index_id").ToString Or
                keyid_bk = "" Then
                If keyid_bk <> "" Then
                    cInfo.Add(keyid_bk, "indexid")
                    cInfo.Add(uniqkey_bk, "uniq")
                    cInfo.Add(tDat, "cols")
                    ' The array grows by one slot per finished index, and wNo is always the next
                    ' free slot.
                    ReDim Preserve oIdxInfo(wNo)
                    oIdxInfo(wNo) = cInfo
                    wNo = wNo + 1
                End If
                cInfo = New Collection
                tDat = getInitIndexData()
            End If
            wRow = tDat.NewRow
            wRow.Item("no") = row.Item("col_no").ToString
            wRow.Item("id") = row.Item("col_id").ToString
            wRow.Item("comment") = row.Item("memo").ToString
            tDat.Rows.Add(wRow)

            keyid_bk = row.Item("index_id").ToString
            ' The unique flag is the same on every row of one index, so keeping the last value is
            ' enough.
            uniqkey_bk = row.Item("uniq_key").ToString
        Next
        ' The last group has no following name change, so it is stored here. When the query
        ' returned no rows, tDat is the empty declared table and nothing is added.
        If tDat.Rows.Count > 0 Then
            cInfo.Add(keyid_bk, "indexid")
            cInfo.Add(uniqkey_bk, "uniq")
            cInfo.Add(tDat, "cols")
            ReDim Preserve oIdxInfo(wNo)
            oIdxInfo(wNo) = cInfo
        End If

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        oIndexInfo = oIdxInfo

        Select Case iSettings.Dbtype
            Case EnmDB.Oracle
            Case EnmDB.MySQL
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Returns one Collection per foreign key touching the object: "foreignkeyid", "deleterule",
    ''' "updaterule", "refrev", and "cols", a table pairing each referencing column with its
    ''' referenced column. refrev "0" marks keys declared on this object; "1" marks keys in other
    ''' tables that reference it.
    ''' </summary>
    Public Function getForeignKeyInfoPostgreSQL(ByRef iCon As Object, iSettings As TypSettings, iTableH As DataRow, ByRef oForeignKeyInfo As Collection()) As Boolean

        Dim wNo As Integer = 0
        Dim strSQL As String
        Dim oFkInfo() As Collection = {}
        Dim cInfo As New Collection

        Dim tDat As DataTable = getInitForeignKeyData()

        Dim wRow As DataRow

        strSQL = "SELECT"
        strSQL += " T0.FK_ID"
        strSQL += ",T0.TABLE_SCHEMA"
        strSQL += ",T0.TABLE_ID"
        strSQL += ",T0.COL_ID"
        strSQL += ",T0.REF_TABLE_SCHEMA"
        strSQL += ",T0.REF_TABLE_ID"
        strSQL += ",T0.REF_COL_ID"
        strSQL += ",T0.DELETE_RULE"
        strSQL += ",T0.UPDATE_RULE"
        strSQL += ",T0.REFREV"
        strSQL += " FROM ("
        ' Keys declared on this table. Referencing and referenced columns are paired by equal
        ' ORDINAL_POSITION in KEY_COLUMN_USAGE, once for the foreign key and once for the unique
        ' constraint it points to. A key on (a, b) referencing (x, y) gives the pairs a–x and b–y.
        strSQL += " SELECT"
        strSQL += " T1.CONSTRAINT_NAME FK_ID"
        strSQL += ",T1.CONSTRAINT_SCHEMA TABLE_SCHEMA"
        strSQL += ",T1.TABLE_NAME TABLE_ID"
        strSQL += ",T3.COLUMN_NAME COL_ID"
        strSQL += ",T4.CONSTRAINT_SCHEMA REF_TABLE_SCHEMA"
        strSQL += ",T4.TABLE_NAME REF_TABLE_ID"
        strSQL += ",T5.COLUMN_NAME REF_COL_ID"
        strSQL += ",T6.DELETE_RULE"
        strSQL += ",T6.UPDATE_RULE"
        strSQL += ",'0' REFREV"
        strSQL += ",T3.ORDINAL_POSITION"
        strSQL += " FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS T1"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS T2"
        strSQL += " ON T1.CONSTRAINT_NAME = T2.CONSTRAINT_NAME"
        strSQL += " AND T1.CONSTRAINT_TYPE = 'FOREIGN KEY'"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE T3"
        strSQL += " ON T1.CONSTRAINT_NAME = T3.CONSTRAINT_NAME"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.TABLE_CONSTRAINTS T4"
        strSQL += " ON T2.UNIQUE_CONSTRAINT_NAME = T4.CONSTRAINT_NAME"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE T5"
        strSQL += " ON T4.CONSTRAINT_NAME = T5.CONSTRAINT_NAME"
        strSQL += " AND T3.ORDINAL_POSITION = T5.ORDINAL_POSITION"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS T6"
        strSQL += " ON T1.CONSTRAINT_NAME = T6.CONSTRAINT_NAME"
        strSQL += " WHERE T1.TABLE_NAME in (@objid_u, @objid_l)"

        If Trim(iSettings.Schema) <> "" Then
            strSQL += " AND T1.CONSTRAINT_SCHEMA in (@schema_u, @schema_l)"
        End If

        ' Same joins, filtered on the referenced table instead, so this branch yields keys of
        ' other tables that point here. Under UNION ALL the output names come from the first
        ' branch, so the alias FK_KD still arrives as FK_ID.
        strSQL += " UNION ALL"
        strSQL += " SELECT"
        strSQL += " T7.CONSTRAINT_NAME FK_KD"
        strSQL += ",T7.CONSTRAINT_SCHEMA TABLE_SCHEMA"
        strSQL += ",T7.TABLE_NAME TABLE_ID"
        strSQL += ",T9.COLUMN_NAME COL_ID"
        strSQL += ",T10.CONSTRAINT_SCHEMA REF_TABLE_SCHEMA"
        strSQL += ",T10.TABLE_NAME REF_TABLE_ID"
        strSQL += ",T11.COLUMN_NAME REF_COL_ID"
        strSQL += ",T12.DELETE_RULE"
        strSQL += ",T12.UPDATE_RULE"
        strSQL += ",'1' REFREV"
        strSQL += ",T9.ORDINAL_POSITION"
        strSQL += " FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS T7"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS T8"
        strSQL += " ON T7.CONSTRAINT_NAME = T8.CONSTRAINT_NAME"
        strSQL += " AND T7.CONSTRAINT_TYPE = 'FOREIGN KEY'"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE T9"
        strSQL += " ON T7.CONSTRAINT_NAME = T9.CONSTRAINT_NAME"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.TABLE_CONSTRAINTS T10"
        strSQL += " ON T8.UNIQUE_CONSTRAINT_NAME = T10.CONSTRAINT_NAME"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE T11"
        strSQL += " ON T10.CONSTRAINT_NAME = T11.CONSTRAINT_NAME"
        strSQL += " AND T9.ORDINAL_POSITION = T11.ORDINAL_POSITION"
        strSQL += " INNER JOIN INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS T12"
        strSQL += " ON T7.CONSTRAINT_NAME = T12.CONSTRAINT_NAME"
        strSQL += " WHERE T10.TABLE_NAME in (@objid_u, @objid_l)"

        If Trim(iSettings.Schema) <> "" Then
            strSQL += " AND T7.CONSTRAINT_SCHEMA in (@schema_u, @schema_l)"
        End If

        strSQL += ") T0"
        ' Sorting on REFREV first puts all keys of this table before the keys that reference it.
        ' Within each set, FK_ID keeps a key's rows together for the control break, and
        ' ORDINAL_POSITION keeps its column pairs in order.
        strSQL += " ORDER BY T0.REFREV,T0.FK_ID,T0.ORDINAL_POSITION"

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
        addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        End If
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As New DataTable
        wAdp.Fill(tQuery)

        Dim fk_bk As String = ""
        Dim delR_bk As String = ""
        Dim udR_bk As String = ""
        Dim refrev_bk As String = ""

        Dim row As DataRow
        For Each row In tQuery.Rows
            ' Same control-break grouping as in getIndexInfoPostgreSQL, keyed on the constraint
            ' name.
            If fk_bk <> row.Item("FK_ID").ToString Or
                fk_bk = "" Then
                If fk_bk <> "" Then
                    ' The stored id has the database name, in its upper and lower case forms, and
                    ' every "/" removed. With Dbname "salesdb", "SALESDB/fk_order" becomes
                    ' "fk_order".
                    cInfo.Add(fk_bk.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", ""), "foreignkeyid")
                    cInfo.Add(delR_bk, "deleterule")
                    cInfo.Add(udR_bk, "updaterule")
                    cInfo.Add(refrev_bk, "refrev")
                    cInfo.Add(tDat, "cols")
                    ReDim Preserve oFkInfo(wNo)
                    oFkInfo(wNo) = cInfo
                    wNo = wNo + 1
                End If
                cInfo = New Collection
                tDat = getInitForeignKeyData()
            End If

            wRow = tDat.NewRow
            wRow.Item("schema") = row.Item("TABLE_SCHEMA").ToString
            wRow.Item("tableid") = row.Item("TABLE_ID").ToString
            wRow.Item("id") = row.Item("COL_ID").ToString
            wRow.Item("refschema") = row.Item("REF_TABLE_SCHEMA").ToString
            wRow.Item("reftableid") = row.Item("REF_TABLE_ID").ToString
            wRow.Item("refid") = row.Item("REF_COL_ID").ToString
            tDat.Rows.Add(wRow)

            fk_bk = row.Item("FK_ID").ToString
            ' Delete and update rules come from REFERENTIAL_CONSTRAINTS for the constraint, so
            ' they are the same on every row of one key; the last row's values are kept.
            delR_bk = row.Item("DELETE_RULE").ToString
            udR_bk = row.Item("UPDATE_RULE").ToString
            refrev_bk = row.Item("REFREV").ToString
        Next
        If tDat.Rows.Count > 0 Then
            cInfo.Add(fk_bk.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", ""), "foreignkeyid")
            cInfo.Add(delR_bk, "deleterule")
            cInfo.Add(udR_bk, "updaterule")
            cInfo.Add(refrev_bk, "refrev")
            cInfo.Add(tDat, "cols")
            ReDim Preserve oFkInfo(wNo)
            oFkInfo(wNo) = cInfo
        End If

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        oForeignKeyInfo = oFkInfo

        Select Case iSettings.Dbtype
            Case EnmDB.Oracle
            Case EnmDB.MySQL
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Returns the definition of a view or materialized view under "viewformula", together with its
    ''' id and a comma-separated list of the tables it uses under "viewusetablelist".
    ''' </summary>
    Public Function getViewInfoPostgreSQL(ByRef iCon As Object, iSettings As TypSettings, iTableH As DataRow, iTableList As DataTable, ByRef oViewInfo As Collection) As Boolean

        Dim cResults As New Collection
        Dim strSQL As String
        Dim definitionS As String = ""
        Dim useTableIds() As String = {}
        Dim currTableN As Long = 0

        strSQL = "select"
        strSQL += " definition definition"
        ' Materialized views keep their definition in pg_matviews, plain views in pg_views.
        If iTableH.Item("objtypeno") = EnmDBObjectType.MView Then
            strSQL += " from pg_matviews"
            strSQL += " where matviewname in (@objid_u, @objid_l)"
        Else
            strSQL += " from pg_views"
            strSQL += " where viewname in (@objid_u, @objid_l)"
        End If
        If Trim(iSettings.Schema) <> "" Then
            strSQL += " and schemaname in (@schema_u, @schema_l)"
        End If

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
        addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        End If
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As DataTable = New DataTable
        wAdp.Fill(tQuery)

        Dim row As DataRow
        ' If several rows match, for example same-named views in different schemas when no schema
        ' is set, the last row's definition wins. With no row, the formula stays empty.
        For Each row In tQuery.Rows
            ' Backquotes and the "<dbname>." qualifier are removed from the definition text.
            definitionS = row.Item("definition").ToString.
                Replace("`", "").
                Replace(iSettings.Dbname & ".", "")
        Next

        cResults.Add(iTableH.Item("objid"), "viewid")
        cResults.Add(definitionS, "viewformula")

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        ' For materialized views, the used tables are derived from the definition text by
        ' getUseTables against the known table list. For plain views they come from
        ' information_schema.view_table_usage.
        If iTableH.Item("objtypeno") = EnmDBObjectType.MView Then
            useTableIds = getUseTables(iSettings, definitionS, iTableList)
        Else
            strSQL = "select"
            strSQL += " table_name table_id"
            strSQL += " FROM information_schema.view_table_usage"
            strSQL += " WHERE view_name in (@objid_u, @objid_l)"
            ' This schema filter is on table_schema, the schema of the used table, not of the
            ' view.
            If Trim(iSettings.Schema) <> "" Then
                strSQL += " and table_schema in (@schema_u, @schema_l)"
            End If

            wCmd = New NpgsqlCommand(strSQL, iCon)
            addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
            addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
            If Trim(iSettings.Schema) <> "" Then
                addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
                addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
            End If
            wAdp = New NpgsqlDataAdapter(wCmd)
            tQuery = New DataTable
            wAdp.Fill(tQuery)

            For Each row In tQuery.Rows
                ReDim Preserve useTableIds(currTableN)
                useTableIds(currTableN) = row.Item("table_id").ToString
                currTableN = currTableN + 1
            Next

            wCmd.Dispose()
            wAdp.Dispose()
            tQuery.Dispose()
        End If

        ' An object with no used tables gives an empty string here.
        cResults.Add(String.Join(",", useTableIds), "viewusetablelist")

        oViewInfo = cResults

        Select Case iSettings.Dbtype
            Case EnmDB.Oracle
            Case EnmDB.MySQL
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Returns iColType unchanged unless the default draws from the sequence
    ''' "&lt;table&gt;_&lt;column&gt;_seq" in lower case; then integer becomes serial and bigint
    ''' becomes serial8. For table orders, column id, type integer and default
    ''' nextval('orders_id_seq'::regclass), seqN is "orders_id_seq", found at index 9, so the result
    ''' is serial. Other types, such as smallint, keep their name.
    ''' </summary>
    Private Function getColType(ByVal iTableId As String, iColId As String, iColType As String, iDefVal As String) As String

        Dim jdSerial As Boolean = False
        Dim retStr As String = iColType
        Dim seqN As String = iTableId.ToLower & "_" & iColId.ToLower & "_seq"

        If iDefVal.ToLower.IndexOf("nextval") > -1 Then
            ' The test is > 0 rather than > -1 because the sequence name sits after "nextval(" and
            ' so never starts at index 0.
            If iDefVal.ToLower.IndexOf(seqN) > 0 Then
                jdSerial = True
            End If
        End If

        If jdSerial = True Then
            If iColType.ToLower = "integer" Then
                retStr = "serial"
            ElseIf iColType.ToLower = "bigint" Then
                retStr = "serial8"
            End If
        End If

        getColType = retStr

    End Function

    ''' <summary>
    ''' Returns, through the Object argument, an array of TypTriggerInfo with one entry per row of
    ''' information_schema.triggers for the object, sorted by event and action order. Each entry
    ''' carries the action statement, the full CREATE TRIGGER text from pg_get_triggerdef, the
    ''' comment and the tables the action statement uses. No triggers gives an empty array.
    ''' </summary>
    Public Function getTriggerInfoPostgreSQL(ByRef iCon As Object,
                                             iSettings As TypSettings,
                                             iTableH As DataRow,
                                             iTableList As DataTable,
                                             ByRef oTriggerInfo As Object) As Boolean

        Dim oTrInfo() As TypTriggerInfo = {}
        Dim k As Integer = 0

        Dim strSQL As String

        strSQL = "select"
        strSQL += " it.trigger_name TRIGGER_NAME"
        strSQL += ",it.event_object_table"
        strSQL += ",case it.event_manipulation"
        ' The enum values are concatenated into the SQL as literals, so EVENT_NO holds their
        ' numbers as text and the sort on it is a text sort.
        strSQL += " when 'INSERT' then '" & EnmTrigerEventNo.Insert & "'"
        strSQL += " when 'UPDATE' then '" & EnmTrigerEventNo.Update & "'"
        strSQL += " when 'DELETE' then '" & EnmTrigerEventNo.Delete & "'"
        strSQL += " end EVENT_NO"
        strSQL += ",it.event_manipulation EVENT_NAME"
        strSQL += ",it.action_timing TIMING"
        strSQL += ",COALESCE(it.action_order, 0) ACTION_ORDER"
        strSQL += ",it.action_statement SOURCE"
        strSQL += ",pg_get_triggerdef(tr.oid) TR_CRE_DDL"
        strSQL += ",pd.description TR_COMMENT"
        strSQL += " from pg_trigger tr"
        ' information_schema.triggers has one row per event, so a trigger fired on INSERT OR
        ' UPDATE yields two entries. pg_trigger is joined on the trigger name alone.
        strSQL += " inner join information_schema.triggers it"
        strSQL += " on tr.tgname = it.trigger_name"
        strSQL += " left join pg_description pd"
        strSQL += " on tr.oid = pd.objoid"
        strSQL += " where it.trigger_catalog in (@dbname_u, @dbname_l)"

        ' Without a schema setting, triggers in every schema except pg_catalog and
        ' information_schema are read.
        If Trim(iSettings.Schema) <> "" Then
            strSQL += " and it.trigger_schema in (@schema_u, @schema_l)"
        Else
            strSQL += " and it.trigger_schema not in ('pg_catalog','information_schema')"
        End If

        strSQL += " and it.event_object_table in (@objid_u, @objid_l)"

        strSQL += " order by"
        strSQL += " EVENT_NO"
        strSQL += ",ACTION_ORDER"

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        addSqlParam(wCmd, "dbname_u", iSettings.Dbname.ToUpper)
        addSqlParam(wCmd, "dbname_l", iSettings.Dbname.ToLower)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        End If
        addSqlParam(wCmd, "objid_u", iTableH.Item("objid").ToUpper)
        addSqlParam(wCmd, "objid_l", iTableH.Item("objid").ToLower)
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As DataTable = New DataTable
        wAdp.Fill(tQuery)

        Dim row As DataRow
        For Each row In tQuery.Rows

            ReDim Preserve oTrInfo(k)

            With oTrInfo(k)
                .sId = row.Item("TRIGGER_NAME").ToString
                .sName = ""
                .sTableId = iTableH.Item("objid")
                .sEventNo = ""
                ' sEventNo is set from the event name to "1", "2" or "3", independent of EVENT_NO;
                ' any other event leaves it empty.
                Select Case row.Item("EVENT_NAME").ToString.ToUpper
                    Case "INSERT"
                        .sEventNo = "1"
                    Case "UPDATE"
                        .sEventNo = "2"
                    Case "DELETE"
                        .sEventNo = "3"
                End Select
                .sTiming = row.Item("TIMING").ToString
                ' A null action_order arrives as 0 through the COALESCE; the text is converted to
                ' iOrder on assignment.
                .iOrder = row.Item("ACTION_ORDER").ToString
                .sSource = row.Item("SOURCE").ToString
                .sCreateDDL = row.Item("TR_CRE_DDL").ToString
                .sTriggerComment = row.Item("TR_COMMENT").ToString
                ' The used tables are derived from the trigger's action statement text with
                ' getUseTables.
                .sUseTableIds = String.Join(",", getUseTables(iSettings, .sSource, iTableList))
            End With

            k = k + 1

        Next

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        oTriggerInfo = oTrInfo

        Return True

    End Function

    ''' <summary>
    ''' Returns one TypSrcInfo per function or procedure the configured user holds a routine grant
    ''' on in this database. Each entry carries the full CREATE text from pg_get_functiondef and the
    ''' tables that text uses. It reads pVersion, so getConnectionPostgreSQL must have run before
    ''' it.
    ''' </summary>
    Public Function getSrcInfoPostgreSQL(ByRef iCon As Object, iSettings As TypSettings, iTableList As DataTable, ByRef oSrcInfo() As TypSrcInfo) As Boolean

        Dim oSrcInf() As TypSrcInfo = {}
        Dim k As Integer = 0

        Dim strSQL As String
        Dim jdVersion11 As Boolean = False

        ' pg_proc.prokind exists only from PostgreSQL 11 on, so older servers get a query without
        ' it and every routine is labelled a function.
        jdVersion11 = getJudgeVersion(pVersion, 11)

        strSQL = "select"
        strSQL += " t4.nspname schemaname"
        strSQL += ",t1.proname srcid"
        If jdVersion11 = True Then
            ' Kinds other than 'f' and 'p', such as aggregates ('a') or window functions ('w'),
            ' give a null srctype, which is read as an empty string.
            strSQL += ",case t1.prokind"
            strSQL += " when 'f' then '" & EnmDBObjectType.Func & "'"
            strSQL += " when 'p' then '" & EnmDBObjectType.Proc & "'"
            strSQL += " end srctype"
        Else
            strSQL += ",'" & EnmDBObjectType.Func & "' srctype"
        End If
        strSQL += ",pg_get_functiondef(t1.oid) src"
        strSQL += ",t3.description src_comment"
        strSQL += " from pg_proc t1"
        strSQL += " left join pg_user t2"
        strSQL += " on t1.proowner = t2.usesysid"
        strSQL += " left join pg_description t3"
        strSQL += " on t1.oid = t3.objoid"
        strSQL += " left join pg_namespace t4"
        strSQL += " on t1.pronamespace = t4.oid"
        ' A routine is kept only if information_schema.role_routine_grants lists the user as
        ' grantee for it in this database, matched on schema and name.
        strSQL += " where exists ("
        strSQL += " select 'x'"
        strSQL += " from information_schema.role_routine_grants r01"
        strSQL += " where r01.routine_catalog = @dbname"
        strSQL += " and r01.grantee = @userid"
        strSQL += " and r01.routine_schema = t4.nspname"
        strSQL += " and r01.routine_name = t1.proname"
        strSQL += " )"

        If Trim(iSettings.Schema) <> "" Then
            strSQL += " and t4.nspname in (@schema_u, @schema_l)"
        End If

        strSQL += " order by"
        ' On version 11 and later, ordering by prokind first puts functions ('f') before
        ' procedures ('p').
        If jdVersion11 = True Then
            strSQL += " t1.prokind"
            strSQL += ",t1.proname"
        Else
            strSQL += " t1.proname"
        End If

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        addSqlParam(wCmd, "dbname", iSettings.Dbname)
        addSqlParam(wCmd, "userid", iSettings.Userid)
        If Trim(iSettings.Schema) <> "" Then
            addSqlParam(wCmd, "schema_u", iSettings.Schema.ToUpper)
            addSqlParam(wCmd, "schema_l", iSettings.Schema.ToLower)
        End If
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As DataTable = New DataTable
        wAdp.Fill(tQuery)

        Dim row As DataRow
        For Each row In tQuery.Rows
            ReDim Preserve oSrcInf(k)
            With oSrcInf(k)
                .sSrcType = row.Item("srctype").ToString
                .sSrcId = row.Item("srcid").ToString
                .sSrcName = ""
                .sSrcH = ""
                .sSrc = row.Item("src").ToString
                .sSrcComment = row.Item("src_comment").ToString
                .sSchema = row.Item("schemaname").ToString
                .sUseTableIds = String.Join(",", getUseTables(iSettings, .sSrc, iTableList))
            End With
            k = k + 1
        Next

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        oSrcInfo = oSrcInf

        Return True

    End Function

    ''' <summary>
    ''' Runs version() and returns the text before its first "on", matched in any case. A result of
    ''' the form "PostgreSQL &lt;major&gt;.&lt;minor&gt; on &lt;platform&gt;, compiled by ..."
    ''' becomes "PostgreSQL &lt;major&gt;.&lt;minor&gt;".
    ''' </summary>
    Private Function getVersionPostgreSQL(ByRef iCon As Object) As String

        Dim retVersion As String = ""
        Dim strSQL As String
        Dim iStart As Long

        strSQL = "select version() as version"

        Dim wCmd As NpgsqlCommand = New NpgsqlCommand(strSQL, iCon)
        Dim wAdp As NpgsqlDataAdapter = New NpgsqlDataAdapter(wCmd)
        Dim tQuery As DataTable = New DataTable
        wAdp.Fill(tQuery)

        Dim row As DataRow
        For Each row In tQuery.Rows
            retVersion = row.Item("version").ToString
        Next

        wCmd.Dispose()
        wAdp.Dispose()
        tQuery.Dispose()

        ' The search runs on the upper-cased text but Mid cuts the original, so the kept part
        ' keeps its case. With no "on" at all, the full text is returned.
        iStart = InStr(retVersion.ToUpper, "ON")

        If iStart > 0 Then
            Return Mid(retVersion, 1, iStart - 1).Trim
        Else
            Return retVersion
        End If

    End Function

    ''' <summary>
    ''' True when the major version in text from getVersionPostgreSQL is at least iJudgeVersion. The
    ''' major version is the second space-separated word up to its first dot, so "PostgreSQL
    ''' 11.&lt;minor&gt;" gives 11 and passes a test against 11. Empty or non-numeric text gives
    ''' False.
    ''' </summary>
    Private Function getJudgeVersion(ByVal iVersion As String, iJudgeVersion As Long) As Boolean

        Dim jdRet As Boolean = False
        Dim sVersion As String

        If iVersion.Trim <> "" Then
            sVersion = iVersion.Split(" ")(1).Split(".")(0)
            If IsNumeric(sVersion) Then
                If Integer.Parse(sVersion) >= iJudgeVersion Then
                    jdRet = True
                End If
            End If
        End If

        Return jdRet

    End Function

    ''' <summary>
    ''' Adds a named parameter whose database type Npgsql infers from the .NET value.
    ''' </summary>
    Private Sub addSqlParam(ByVal iCmd As NpgsqlCommand, ByVal iName As String, ByVal iValue As Object)

        ' Nothing becomes an empty string, so the parameter is always added and the SQL compares
        ' against ''.
        If iValue Is Nothing Then
            iValue = ""
        End If

        iCmd.Parameters.AddWithValue(iName, iValue)

    End Sub

End Module
