''' <summary>
''' Reads schema metadata from a SQL Server database through SqlClient and returns it in the
''' program's DataTables, Collections and structure arrays. getConnectionSQLServer comes first: it
''' opens the connection, reads the server version, and hands the connection back as an Object. That
''' connection is then passed to the readers for the table list, per-table columns, indexes, foreign
''' keys, view text, triggers and routines. Each reader builds a query over the sys catalog views,
''' reads the rows with a SqlDataReader and returns its result through a ByRef parameter. Every
''' per-object query filters on the objid field of a row in the shape that getTableListSQLServer
''' produces. judgeDistinguishSQLServer reports from the database collation whether names compare
''' case-sensitively.
''' </summary>
Module modAccessSQLServer

    ''' <summary>
    ''' Builds a connection string from the settings, opens it, and returns the open connection
    ''' through oConn and the server version through oVersion. SQLServer uses a SQL login (UserID
    ''' and Password). SQLServerW uses integrated security, which runs as the Windows account of the
    ''' current process. For any other Dbtype no connection string is set, so Open throws.
    ''' </summary>
    Public Function getConnectionSQLServer _
(ByVal iSettings As TypSettings _
, ByRef oConn As Object _
, ByRef oVersion As String _
    ) As Boolean
        ' Both branches fill this one object. After the assignment to oConn, the caller owns it,
        ' and nothing here closes or disposes it.
        Dim oSqlConnection As New SqlClient.SqlConnection
        If iSettings.Dbtype = EnmDB.SQLServer Then
            ' The tunnel endpoint is used only when the switch is on and a bound host is given.
            ' With the switch on but SshBoundHost empty, the code falls back to the direct Host
            ' and Port.
            If iSettings.SshSw And iSettings.SshBoundHost <> "" Then
                ' SqlClient reads "host,port" in the data source as a TCP port, not as a second server.
                oSqlConnection.ConnectionString = New SqlClient.SqlConnectionStringBuilder With {.InitialCatalog = iSettings.Dbname,
                                             .DataSource = iSettings.SshBoundHost & "," & iSettings.SshBoundPort,
                                             .UserID = iSettings.Userid,
                                             .Password = iSettings.Password_text}.ConnectionString
            Else
                ' With Host "db01" and Port "1433", DataSource becomes "db01,1433". The builder
                ' quotes values that contain separators, such as a password with a semicolon.
                oSqlConnection.ConnectionString = New SqlClient.SqlConnectionStringBuilder With {.InitialCatalog = iSettings.Dbname,
                                             .DataSource = iSettings.Host & "," & iSettings.Port,
                                             .UserID = iSettings.Userid,
                                             .Password = iSettings.Password_text}.ConnectionString
            End If
        ElseIf iSettings.Dbtype = EnmDB.SQLServerW Then
            ' Here the string is assembled by plain concatenation, so Host, Port and Dbname go in
            ' exactly as stored. No user id or password is sent.
            oSqlConnection.ConnectionString = "Data Source = " & iSettings.Host & "," & iSettings.Port & ";Initial Catalog = " & iSettings.Dbname & ";Integrated Security = SSPI;"
        End If

        ' A failed Open raises an exception out of this function. The only value ever assigned to
        ' the result is True, so callers learn of failure only through the exception.
        oSqlConnection.Open()
        oConn = oSqlConnection
        ' The version query needs an open connection, so it must stay after Open.
        oVersion = getVersionSQLServer(oSqlConnection)

        getConnectionSQLServer = True

    End Function

    ''' <summary>
    ''' Produces one row per user table and view, sorted by name, in the layout from
    ''' getInitTableList. Table rows carry their primary key constraint name in primarykeyid, and
    ''' view rows carry an empty one. UNION removes only identical rows. An object with several
    ''' object-level extended properties holding different values therefore appears once per value.
    ''' </summary>
    Function getTableListSQLServer(ByRef iCon As Object, ByVal iSettings As TypSettings, ByRef oTableList As DataTable) As Boolean

        Dim sTableInfoSQL As String
        Dim oDt As DataTable = getInitTableList()
        Dim oDr As DataRow

        '-- Cmd settings --
        sTableInfoSQL = "select"
        sTableInfoSQL = sTableInfoSQL & " t0.TABLE_ID"
        sTableInfoSQL = sTableInfoSQL & ",t0.TABLE_COMMENT"
        sTableInfoSQL = sTableInfoSQL & ",t0.TABLE_TYPE"
        sTableInfoSQL = sTableInfoSQL & ",t0.PK_ID"
        ' The union is wrapped in a derived table so that the ORDER BY sorts tables and views
        ' together as one list.
        sTableInfoSQL = sTableInfoSQL & " from ("
        sTableInfoSQL = sTableInfoSQL & " select"
        sTableInfoSQL = sTableInfoSQL & " t1.name TABLE_ID"
        sTableInfoSQL = sTableInfoSQL & ",t2.value TABLE_COMMENT"
        ' The literals 'TABLE' and 'VIEW' are what getDBObjectNo receives further down to produce
        ' objtypeno.
        sTableInfoSQL = sTableInfoSQL & ",'TABLE' TABLE_TYPE"
        sTableInfoSQL = sTableInfoSQL & ",t5.name PK_ID"
        sTableInfoSQL = sTableInfoSQL & " from sys.tables t1"
        sTableInfoSQL = sTableInfoSQL & " left join sys.extended_properties t2"
        sTableInfoSQL = sTableInfoSQL & " on t1.object_id = t2.major_id"
        ' minor_id = 0 selects properties attached to the object itself rather than to one of its
        ' columns.
        sTableInfoSQL = sTableInfoSQL & " and t2.minor_id = 0"
        sTableInfoSQL = sTableInfoSQL & " left join sys.key_constraints t5"
        sTableInfoSQL = sTableInfoSQL & " on t1.object_id = t5.parent_object_id"
        ' sys.key_constraints also lists unique constraints; the 'PK' filter keeps only primary
        ' keys, of which a table has at most one.
        sTableInfoSQL = sTableInfoSQL & " and t5.type = 'PK'"
        sTableInfoSQL = sTableInfoSQL & " union"
        sTableInfoSQL = sTableInfoSQL & " select"
        sTableInfoSQL = sTableInfoSQL & " t3.name TABLE_ID"
        sTableInfoSQL = sTableInfoSQL & ",t4.value TABLE_COMMENT"
        sTableInfoSQL = sTableInfoSQL & ",'VIEW' TABLE_TYPE"
        sTableInfoSQL = sTableInfoSQL & ",'' PK_ID"
        sTableInfoSQL = sTableInfoSQL & " from sys.views t3"
        sTableInfoSQL = sTableInfoSQL & " left join sys.extended_properties t4"
        sTableInfoSQL = sTableInfoSQL & " on t3.object_id = t4.major_id"
        sTableInfoSQL = sTableInfoSQL & " and t4.minor_id = 0"
        sTableInfoSQL = sTableInfoSQL & " ) t0"
        sTableInfoSQL = sTableInfoSQL & " order by t0.TABLE_ID"
        Dim oCmd As New SqlClient.SqlCommand
        ' Assigning an Object to Connection depends on late binding. iCon must really be the
        ' SqlConnection returned by getConnectionSQLServer.
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sTableInfoSQL
        ' The connection string sets no MultipleActiveResultSets, so only one reader can be open
        ' on the connection. Every method here closes its reader before the next command runs.
        Dim reader As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        While reader.Read()
            oDr = oDt.NewRow
            oDr("objid") = reader!TABLE_ID.ToString
            oDr("objname") = ""
            ' A null comment comes back as DBNull, whose ToString is an empty string. objcomment
            ' is therefore "" rather than null.
            oDr("objcomment") = reader!TABLE_COMMENT.ToString
            oDr("tag") = ""
            oDr("schema") = ""
            oDr("objtypeno") = getDBObjectNo(reader!TABLE_TYPE.ToString)
            oDr("primarykeyid") = reader!PK_ID.ToString
            ' Fields that SQL Server does not supply are filled with "" or "0" instead of being
            ' left null. Consumers can then read every column as text.
            oDr("addtableflg") = "0"
            oDr("orgobjid") = ""
            oDr("createddl") = ""
            oDr("exist_idx") = "0"
            oDr("exist_fk") = "0"
            oDr("exist_tr") = "0"
            oDt.Rows.Add(oDr)
        End While
        reader.Close()
        oCmd.Dispose()

        oTableList = oDt

        getTableListSQLServer = True

    End Function

    ''' <summary>
    ''' Returns a Collection holding the header fields copied from iTableH plus a "tableinfo"
    ''' DataTable with one row per column. The object is first queried as a table; if that yields no
    ''' columns, it is queried again as a view. Consumers read the entries by these exact keys,
    ''' including "objttypeno" as spelled.
    ''' </summary>
    Function getTableInfoSQLServer(ByRef iCon As Object, iSettings As TypSettings, ByVal iTableH As DataRow, ByRef oTableInfo As Collection) As Boolean

        Dim idx As Integer = 0
        Dim sTableInfoSQL As String
        Dim oCol As New Collection()
        Dim oDt As DataTable = getInitTableData()

        ' The Collection is new, so none of these keys can collide. Collection.Add would throw on
        ' a duplicate key.
        oCol.Add(iTableH!objid, "tableid")
        oCol.Add(iTableH!objname, "tablename")
        oCol.Add(iTableH!objtypeno, "objttypeno")
        oCol.Add(iTableH!objcomment, "tblcomment")
        oCol.Add(iTableH!tag, "tag")
        oCol.Add(iTableH!schema, "schema")
        oCol.Add(iTableH!primarykeyid, "primarykeyid")

        sTableInfoSQL = "select t2.name col_id"
        ' char and varchar show their length (max for -1), and decimal and numeric show precision
        ' and scale; for example, precision 10 and scale 2 become "decimal(10,2)". Other types show
        ' the bare type name.
        sTableInfoSQL = sTableInfoSQL & ",case when t3.name = 'char' or t3.name = 'varchar' then t3.name + '(' + case when t2.max_length = -1 then 'max' else LTrim(Str(t2.max_length)) end + ')' when t3.name = 'decimal' or t3.name = 'numeric' then t3.name + '(' + LTrim(Str(t2.precision)) + ',' + LTrim(Str(t2.scale)) + ')' else t3.name end data_type"
        ' Identity columns get text such as "IDENTITY(1,1)" for seed 1 and increment 1. Other
        ' columns get an empty string.
        sTableInfoSQL = sTableInfoSQL & ",case when t8.name is null then '' else 'IDENTITY(' + convert(varchar,t8.seed_value) + ',' + convert(varchar,t8.increment_value) + ')' end identity_info"
        sTableInfoSQL = sTableInfoSQL & ",case when t2.is_nullable = 1 then 'YES' else 'NO' end nullable"
        ' '*' marks a column that belongs to the index of the table's primary key constraint.
        sTableInfoSQL = sTableInfoSQL & ",case when t5.key_ordinal is null then '' else '*' end pri"
        ' Default definitions are stored wrapped in parentheses, and this strips the outer pair.
        ' "(getdate())" becomes "getdate()" and "((0))" becomes "(0)". A column without a default
        ' yields null, which is read as "".
        sTableInfoSQL = sTableInfoSQL & ",substring(t6.definition, 2, len(t6.definition) - 2) def_val"
        ' Joining on minor_id = column_id picks column-level comments. A column with several
        ' extended properties produces one row per property.
        sTableInfoSQL = sTableInfoSQL & ",t7.value comment"
        sTableInfoSQL = sTableInfoSQL & " from sys.tables t1"
        sTableInfoSQL = sTableInfoSQL & " inner join sys.columns t2"
        sTableInfoSQL = sTableInfoSQL & " on t1.object_id = t2.object_id"
        sTableInfoSQL = sTableInfoSQL & " inner join sys.types t3"
        sTableInfoSQL = sTableInfoSQL & " on t2.user_type_id = t3.user_type_id"
        sTableInfoSQL = sTableInfoSQL & " left join sys.key_constraints t4"
        sTableInfoSQL = sTableInfoSQL & " on t1.object_id = t4.parent_object_id"
        sTableInfoSQL = sTableInfoSQL & " and t4.type = 'PK'"
        sTableInfoSQL = sTableInfoSQL & " left join sys.index_columns t5"
        sTableInfoSQL = sTableInfoSQL & " on t4.parent_object_id = t5.object_id"
        sTableInfoSQL = sTableInfoSQL & " and t4.unique_index_id = t5.index_id"
        sTableInfoSQL = sTableInfoSQL & " and t2.object_id =t5.object_id"
        sTableInfoSQL = sTableInfoSQL & " and t2.column_id = t5.column_id"
        sTableInfoSQL = sTableInfoSQL & " left join sys.default_constraints t6"
        sTableInfoSQL = sTableInfoSQL & " on t2.object_id = t6.parent_object_id"
        sTableInfoSQL = sTableInfoSQL & " and t2.default_object_id = t6.object_id"
        sTableInfoSQL = sTableInfoSQL & " left join sys.extended_properties t7"
        sTableInfoSQL = sTableInfoSQL & " on t2.object_id = t7.major_id"
        sTableInfoSQL = sTableInfoSQL & " and t2.column_id = t7.minor_id"
        ' Identity details are matched by table and column name. Only tables reach this query,
        ' since views get the second query below.
        sTableInfoSQL = sTableInfoSQL & " left join sys.identity_columns t8"
        sTableInfoSQL = sTableInfoSQL & " on t2.object_id = t8.object_id"
        sTableInfoSQL = sTableInfoSQL & " and t2.name = t8.name"
        ' The name is embedded as a literal with each single quote doubled, so O'Brien is sent as
        ' 'O''Brien'.
        sTableInfoSQL = sTableInfoSQL & " where t1.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
        sTableInfoSQL = sTableInfoSQL & " order by t2.column_id"

        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sTableInfoSQL
        Dim reader1 As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        Dim oDrCol As DataRow
        While reader1.Read()
            ' idx numbers the columns 1, 2, 3 in column_id order, and that number is stored as
            ' text in "no".
            idx = idx + 1
            oDrCol = oDt.NewRow
            oDrCol("no") = idx.ToString
            oDrCol("id") = reader1!col_id.ToString
            oDrCol("name") = ""
            oDrCol("type") = reader1!data_type.ToString
            If reader1!pri.ToString = "*" Then
                oDrCol("pk") = "PK"
            Else
                oDrCol("pk") = ""
            End If
            ' A nullable column is shown as blank and a NOT NULL column as "No".
            If reader1!nullable.ToString = "YES" Then
                oDrCol("null") = ""
            Else
                oDrCol("null") = "No"
            End If
            oDrCol("code") = ""
            ' An identity column shows its IDENTITY text in defval instead of a default. Other
            ' defaults that mention GETDATE or SPACE, in any case, are passed through
            ' retUpperLower with the IdUpperLower setting. All remaining defaults are copied as
            ' returned.
            If reader1!identity_info.ToString = "" Then
                If reader1!def_val.ToString.ToUpper.IndexOf("GETDATE") > -1 _
                Or reader1!def_val.ToString.ToUpper.IndexOf("SPACE") > -1 Then
                    oDrCol("defval") = retUpperLower(reader1!def_val.ToString, iSettings.IdUpperLower)
                Else
                    oDrCol("defval") = reader1!def_val.ToString
                End If
            Else
                oDrCol("defval") = retUpperLower(reader1!identity_info.ToString, iSettings.IdUpperLower)
            End If
            oDrCol("join") = ""
            oDrCol("comment") = reader1!comment.ToString
            oDrCol("seqopt") = ""
            oDt.Rows.Add(oDrCol)
        End While
        reader1.Close()

        ' A view has no row in sys.tables, so the first query returns nothing for it and this
        ' second query reads the columns from sys.views. idx is still 0 here, so numbering again
        ' starts at 1.
        If oDt.Rows.Count = 0 Then
            'For view
            sTableInfoSQL = "select t2.name col_id"
            sTableInfoSQL = sTableInfoSQL & ",case when t3.name = 'char' or t3.name = 'varchar' then t3.name + '(' + case when t2.max_length = -1 then 'max' else LTrim(Str(t2.max_length)) end + ')' when t3.name = 'decimal' or t3.name = 'numeric' then t3.name + '(' + LTrim(Str(t2.precision)) + ',' + LTrim(Str(t2.scale)) + ')' else t3.name end data_type"
            sTableInfoSQL = sTableInfoSQL & ",case when t2.is_nullable = 1 then 'YES' else 'NO' end nullable"
            sTableInfoSQL = sTableInfoSQL & ",case when t5.key_ordinal is null then '' else '*' end pri"
            ' This query has no identity join, so view columns never get IDENTITY text.
            sTableInfoSQL = sTableInfoSQL & ",Substring(t6.definition, 2, Len(t6.definition) - 2) def_val"
            sTableInfoSQL = sTableInfoSQL & ",t7.value comment"
            sTableInfoSQL = sTableInfoSQL & " from sys.views t1"
            sTableInfoSQL = sTableInfoSQL & " inner join sys.columns t2"
            sTableInfoSQL = sTableInfoSQL & " on t1.object_id = t2.object_id"
            sTableInfoSQL = sTableInfoSQL & " inner join sys.types t3"
            sTableInfoSQL = sTableInfoSQL & " on t2.user_type_id = t3.user_type_id"
            sTableInfoSQL = sTableInfoSQL & " left join sys.key_constraints t4"
            sTableInfoSQL = sTableInfoSQL & " on t1.object_id = t4.parent_object_id"
            sTableInfoSQL = sTableInfoSQL & " left join sys.index_columns t5"
            sTableInfoSQL = sTableInfoSQL & " on t4.parent_object_id = t5.object_id"
            sTableInfoSQL = sTableInfoSQL & " and t4.unique_index_id = t5.index_id"
            sTableInfoSQL = sTableInfoSQL & " and t2.object_id =t5.object_id"
            sTableInfoSQL = sTableInfoSQL & " and t2.column_id = t5.column_id"
            sTableInfoSQL = sTableInfoSQL & " left join sys.default_constraints t6"
            sTableInfoSQL = sTableInfoSQL & " on t2.object_id = t6.parent_object_id"
            sTableInfoSQL = sTableInfoSQL & " and t2.default_object_id = t6.object_id"
            sTableInfoSQL = sTableInfoSQL & " left join sys.extended_properties t7"
            sTableInfoSQL = sTableInfoSQL & " on t2.object_id = t7.major_id"
            sTableInfoSQL = sTableInfoSQL & " and t2.column_id = t7.minor_id"
            sTableInfoSQL = sTableInfoSQL & " where t1.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
            sTableInfoSQL = sTableInfoSQL & " order by t2.column_id"
            ' The same command object is reused. The first reader was closed above, which the
            ' single-reader connection requires.
            oCmd.CommandText = sTableInfoSQL
            reader1 = oCmd.ExecuteReader()

            While reader1.Read()
                idx = idx + 1
                oDrCol = oDt.NewRow
                oDrCol("no") = idx.ToString
                oDrCol("id") = reader1!col_id.ToString
                oDrCol("name") = ""
                oDrCol("type") = reader1!data_type.ToString
                If reader1!pri.ToString = "*" Then
                    oDrCol("pk") = "PK"
                Else
                    oDrCol("pk") = ""
                End If
                If reader1!nullable.ToString = "YES" Then
                    oDrCol("null") = ""
                Else
                    oDrCol("null") = "No"
                End If
                oDrCol("code") = ""
                ' Unlike the table branch, view defaults are copied without retUpperLower.
                oDrCol("defval") = reader1!def_val.ToString
                oDrCol("join") = ""
                oDrCol("comment") = reader1!comment.ToString
                oDrCol("seqopt") = ""
                oDt.Rows.Add(oDrCol)
            End While
            reader1.Close()
        End If

        oCmd.Dispose()

        ' The column table is added last, after the header fields, under the key "tableinfo".
        oCol.Add(oDt, "tableinfo")

        oTableInfo = oCol
        getTableInfoSQLServer = True

    End Function
    ''' <summary>
    ''' Returns one Collection per index on the table other than the primary key. Each has
    ''' "indexid", "uniq" ("1" or "0") and a "cols" DataTable of its columns. Rows arrive sorted by
    ''' index and key position, and consecutive rows with the same index name are grouped together.
    ''' A table with no such index yields an empty array.
    ''' </summary>
    Function getIndexInfoSQLServer(ByRef iCon As Object, iSettings As TypSettings, ByVal iTableH As DataRow, ByRef oIndexInfo() As Collection) As Boolean

        Dim idx As Integer = 0
        ' A bound of -1 creates an empty array, so callers see UBound -1 when no index is found.
        Dim oIdx(-1) As Collection
        Dim oCol As New Collection()
        Dim oDt As DataTable = getInitIndexData()
        Dim oDr As DataRow

        Dim sIndexInfoSQL As String = "select t1.name as index_name"
        ' In sys.index_columns, included (non-key) columns have key_ordinal 0, so such a column is
        ' stored with "no" = "0".
        sIndexInfoSQL = sIndexInfoSQL & ",t2.key_ordinal"
        sIndexInfoSQL = sIndexInfoSQL & ",t4.name colid"
        sIndexInfoSQL = sIndexInfoSQL & ",case t1.is_unique"
        sIndexInfoSQL = sIndexInfoSQL & " when 1 then '1'"
        sIndexInfoSQL = sIndexInfoSQL & " else '0'"
        sIndexInfoSQL = sIndexInfoSQL & " end uniq_key"
        sIndexInfoSQL = sIndexInfoSQL & ",t5.value comment"
        sIndexInfoSQL = sIndexInfoSQL & " from sys.indexes t1"
        sIndexInfoSQL = sIndexInfoSQL & " inner join sys.index_columns t2"
        sIndexInfoSQL = sIndexInfoSQL & " on t1.object_id = t2.object_id"
        sIndexInfoSQL = sIndexInfoSQL & " and t1.index_id = t2.index_id"
        ' The primary key index is left out here; getTableInfoSQLServer reports it through the pk
        ' column.
        sIndexInfoSQL = sIndexInfoSQL & " and t1.is_primary_key <> 1"
        sIndexInfoSQL = sIndexInfoSQL & " inner join sys.tables t3"
        sIndexInfoSQL = sIndexInfoSQL & " on t2.object_id = t3.object_id"
        sIndexInfoSQL = sIndexInfoSQL & " inner join sys.columns t4"
        sIndexInfoSQL = sIndexInfoSQL & " on t2.column_id = t4.column_id"
        sIndexInfoSQL = sIndexInfoSQL & " and t2.object_id = t4.object_id"
        ' The comment comes from the indexed column's extended property, not from the index
        ' itself.
        sIndexInfoSQL = sIndexInfoSQL & " left join sys.extended_properties t5"
        sIndexInfoSQL = sIndexInfoSQL & " on t5.major_id = t2.object_id"
        sIndexInfoSQL = sIndexInfoSQL & " and t5.minor_id = t2.column_id"
        sIndexInfoSQL = sIndexInfoSQL & " where t3.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
        ' The grouping loop below relies on this order: all rows of one index must be adjacent.
        sIndexInfoSQL = sIndexInfoSQL & " order by t1.index_id"
        sIndexInfoSQL = sIndexInfoSQL & ",t2.key_ordinal"
        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sIndexInfoSQL
        Dim reader As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        Dim sPreIdxName As String = ""
        Dim sPreUniqueKey As String = ""

        While reader.Read()
            ' Control break. When the index name changes and a previous group exists, that group
            ' is stored. For rows IX_A/1, IX_A/2, IX_B/1, the IX_B row stores IX_A with two
            ' columns as element 0 and starts a new group.
            If sPreIdxName <> reader!index_name.ToString And sPreIdxName <> "" Then
                oCol.Add(sPreIdxName, "indexid")
                oCol.Add(sPreUniqueKey, "uniq")
                oCol.Add(oDt, "cols")
                ' ReDim Preserve grows the array by one slot per finished index and keeps the
                ' earlier entries.
                ReDim Preserve oIdx(idx)
                oIdx(idx) = oCol
                idx = idx + 1
                ' The stored Collection and DataTable are referenced from the array, so fresh ones
                ' are needed. Reusing them would change the index just saved.
                oCol = New Collection
                oDt = getInitIndexData()
            End If
            oDr = oDt.NewRow
            oDr("no") = reader!key_ordinal.ToString
            oDr("id") = reader!colid.ToString
            oDr("comment") = reader!comment.ToString
            oDt.Rows.Add(oDr)
            sPreIdxName = reader!index_name.ToString
            sPreUniqueKey = reader!uniq_key.ToString
        End While

        ' The last group is never closed inside the loop, so it is flushed here. Rows.Count is
        ' zero only when no row was read at all.
        If oDt.Rows.Count > 0 Then
            oCol.Add(sPreIdxName, "indexid")
            oCol.Add(sPreUniqueKey, "uniq")
            oCol.Add(oDt, "cols")
            ReDim Preserve oIdx(idx)
            oIdx(idx) = oCol
        End If

        reader.Close()
        oCmd.Dispose()

        oIndexInfo = oIdx
        getIndexInfoSQLServer = True

        Exit Function

    End Function
    ''' <summary>
    ''' Gathers foreign keys in both directions. REFREV "0" rows are keys declared on this table,
    ''' and REFREV "1" rows are keys in any table that reference it. Rows are grouped by constraint
    ''' name into Collections with "foreignkeyid", "deleterule", "updaterule", "refrev" and a "cols"
    ''' table of column pairs. An empty array means no key was found.
    ''' </summary>
    Function getForeignKeyInfoSQLServer(ByRef iCon As Object _
                                                    , iSettings As TypSettings _
, ByVal iTableH As DataRow _
, ByRef oForeignKeyInfo() As Collection) As Boolean

        Dim idx As Integer = 0
        Dim oFk(-1) As Collection
        Dim oCol As New Collection()
        Dim oDt As DataTable = getInitForeignKeyData()

        Dim sFKInfoSQL As String = "select"
        sFKInfoSQL = sFKInfoSQL & " T0.FK_ID"
        sFKInfoSQL = sFKInfoSQL & ",T0.TABLE_ID"
        sFKInfoSQL = sFKInfoSQL & ",T0.COL_ID"
        sFKInfoSQL = sFKInfoSQL & ",T0.REF_TABLE_ID"
        sFKInfoSQL = sFKInfoSQL & ",T0.REF_COL_ID"
        sFKInfoSQL = sFKInfoSQL & ",T0.DELETE_RULE"
        sFKInfoSQL = sFKInfoSQL & ",T0.UPDATE_RULE"
        sFKInfoSQL = sFKInfoSQL & ",T0.REFREV"
        sFKInfoSQL = sFKInfoSQL & " from ("
        sFKInfoSQL = sFKInfoSQL & " select T1.name FK_ID"
        sFKInfoSQL = sFKInfoSQL & ",T3.name TABLE_ID"
        sFKInfoSQL = sFKInfoSQL & ",T4.name COL_ID"
        sFKInfoSQL = sFKInfoSQL & ",T5.name REF_TABLE_ID"
        sFKInfoSQL = sFKInfoSQL & ",T6.name REF_COL_ID"
        ' The *_desc columns give text such as NO_ACTION, CASCADE, SET_NULL or SET_DEFAULT.
        sFKInfoSQL = sFKInfoSQL & ",T1.delete_referential_action_desc DELETE_RULE"
        sFKInfoSQL = sFKInfoSQL & ",T1.update_referential_action_desc UPDATE_RULE"
        sFKInfoSQL = sFKInfoSQL & ",'0' REFREV"
        ' COLUMN_ID is the referenced column's id. The outer query uses it only for ordering and
        ' does not select it.
        sFKInfoSQL = sFKInfoSQL & ",T6.column_id COLUMN_ID"
        sFKInfoSQL = sFKInfoSQL & " from sys.foreign_keys T1"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.foreign_key_columns T2"
        sFKInfoSQL = sFKInfoSQL & " on T1.object_id = T2.constraint_object_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.tables T3"
        sFKInfoSQL = sFKInfoSQL & " on T2.parent_object_id = T3.object_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.columns T4"
        sFKInfoSQL = sFKInfoSQL & " on T2.parent_object_id = T4.object_id"
        sFKInfoSQL = sFKInfoSQL & " and T2.parent_column_id = T4.column_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.tables T5"
        sFKInfoSQL = sFKInfoSQL & " on T2.referenced_object_id = T5.object_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.columns T6"
        sFKInfoSQL = sFKInfoSQL & " on T2.referenced_object_id = T6.object_id"
        sFKInfoSQL = sFKInfoSQL & " and T2.referenced_column_id = T6.column_id"
        sFKInfoSQL = sFKInfoSQL & " where T3.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
        ' UNION ALL keeps every row from both directions, so both halves stay complete.
        sFKInfoSQL = sFKInfoSQL & " union all"
        sFKInfoSQL = sFKInfoSQL & " select T7.name FK_ID"
        sFKInfoSQL = sFKInfoSQL & ",T9.name TABLE_ID"
        sFKInfoSQL = sFKInfoSQL & ",T10.name COL_ID"
        sFKInfoSQL = sFKInfoSQL & ",T11.name REF_TABLE_ID"
        sFKInfoSQL = sFKInfoSQL & ",T12.name REF_COL_ID"
        sFKInfoSQL = sFKInfoSQL & ",T7.delete_referential_action_desc DELETE_RULE"
        sFKInfoSQL = sFKInfoSQL & ",T7.update_referential_action_desc UPDATE_RULE"
        sFKInfoSQL = sFKInfoSQL & ",'1' REFREV"
        sFKInfoSQL = sFKInfoSQL & ",T12.column_id COLUMN_ID"
        sFKInfoSQL = sFKInfoSQL & " from sys.foreign_keys T7"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.foreign_key_columns T8"
        sFKInfoSQL = sFKInfoSQL & " on T7.object_id = T8.constraint_object_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.tables T9"
        sFKInfoSQL = sFKInfoSQL & " on T8.parent_object_id = T9.object_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.columns T10"
        sFKInfoSQL = sFKInfoSQL & " on T8.parent_object_id = T10.object_id"
        sFKInfoSQL = sFKInfoSQL & " and T8.parent_column_id = T10.column_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.tables T11"
        sFKInfoSQL = sFKInfoSQL & " on T8.referenced_object_id = T11.object_id"
        sFKInfoSQL = sFKInfoSQL & " inner join sys.columns T12"
        sFKInfoSQL = sFKInfoSQL & " on T8.referenced_object_id = T12.object_id"
        sFKInfoSQL = sFKInfoSQL & " and T8.referenced_column_id = T12.column_id"
        ' This half filters on the referenced table, which collects keys that point at this table.
        sFKInfoSQL = sFKInfoSQL & " where T11.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
        sFKInfoSQL = sFKInfoSQL & " ) T0"
        sFKInfoSQL = sFKInfoSQL & " order by"
        ' Sorting by REFREV first puts all outgoing keys before incoming ones. Sorting by FK_ID
        ' then keeps each constraint's rows adjacent for the grouping loop.
        sFKInfoSQL = sFKInfoSQL & " T0.REFREV"
        sFKInfoSQL = sFKInfoSQL & ",T0.FK_ID"
        sFKInfoSQL = sFKInfoSQL & ",T0.COLUMN_ID"

        Dim sFkId As String = ""
        Dim sDeleteRule As String = ""
        Dim sUpdateRule As String = ""
        Dim sRefRev As String = ""

        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sFKInfoSQL
        Dim reader As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        Dim oDr As DataRow
        While reader.Read

            ' Same control break as in the index reader: a change of FK_ID closes the previous
            ' constraint and starts a new Collection and DataTable.
            If sFkId <> reader!FK_ID.ToString And sFkId <> "" Then
                oCol.Add(sFkId, "foreignkeyid")
                oCol.Add(sDeleteRule, "deleterule")
                oCol.Add(sUpdateRule, "updaterule")
                oCol.Add(sRefRev, "refrev")
                oCol.Add(oDt, "cols")
                ReDim Preserve oFk(idx)
                oFk(idx) = oCol
                idx = idx + 1
                oCol = New Collection
                oDt = getInitForeignKeyData()
            End If
            oDr = oDt.NewRow
            ' Removes every occurrence of the database name in all upper case or all lower case,
            ' and every "/", from the table name. With Dbname "shop", "SHOP_ITEM" becomes "_ITEM",
            ' while mixed-case occurrences stay.
            oDr("tableid") = reader!TABLE_ID.ToString.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", "")
            oDr("schema") = ""
            oDr("id") = reader!COL_ID.ToString
            oDr("reftableid") = reader!REF_TABLE_ID.ToString.Replace(iSettings.Dbname.ToUpper, "").Replace(iSettings.Dbname.ToLower, "").Replace("/", "")
            oDr("refschema") = ""
            oDr("refid") = reader!REF_COL_ID.ToString
            oDt.Rows.Add(oDr)
            ' The group's attributes are taken from its last row; rows of one constraint share the
            ' same rules and direction.
            sFkId = reader!FK_ID.ToString
            sDeleteRule = reader!DELETE_RULE.ToString
            sUpdateRule = reader!UPDATE_RULE.ToString
            sRefRev = reader!REFREV.ToString
        End While

        If oDt.Rows.Count > 0 Then
            oCol.Add(sFkId, "foreignkeyid")
            oCol.Add(sDeleteRule, "deleterule")
            oCol.Add(sUpdateRule, "updaterule")
            oCol.Add(sRefRev, "refrev")
            oCol.Add(oDt, "cols")
            ReDim Preserve oFk(idx)
            oFk(idx) = oCol
        End If

        reader.Close()
        oCmd.Dispose()

        oForeignKeyInfo = oFk
        getForeignKeyInfoSQLServer = True

    End Function
    ''' <summary>
    ''' Returns a Collection with "viewid", "viewformula" and "viewusetablelist". "viewformula"
    ''' holds the view's definition text from sys.sql_modules. "viewusetablelist" is a comma-joined,
    ''' sorted, distinct list of names that the view references, according to
    ''' sys.dm_sql_referenced_entities.
    ''' </summary>
    Function getViewInfoSQLServer(ByRef iCon As Object _
, iSettings As TypSettings _
, ByVal iTableH As DataRow _
, ByRef oViewInfo As Collection) As Boolean

        Dim oVwCol As New Collection()

        Dim sViewFormula As String = ""
        Dim sViewUseTableList() As String = {}
        Dim lngidx As Long = 0

        Dim oVwSQL As String = "select t4.definition"
        oVwSQL = oVwSQL & " from sys.views t1"
        oVwSQL = oVwSQL & " inner join sys.objects t2"
        oVwSQL = oVwSQL & " on t2.object_id = t1.object_id"
        oVwSQL = oVwSQL & " inner join sys.sql_modules t4"
        oVwSQL = oVwSQL & " on t4.object_id = t2.object_id"
        oVwSQL = oVwSQL & " where t1.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = oVwSQL
        Dim reader As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        ' Only the last row read is kept. The formula stays "" when no view matches or its
        ' definition is null.
        While reader.Read
            sViewFormula = reader!definition.ToString
        End While
        reader.Close()
        oCmd.Dispose()

        oVwCol.Add(iTableH!objid, "viewid")
        oVwCol.Add(sViewFormula, "viewformula")

        reader.Close()
        oCmd.Dispose()

        oVwSQL = "select distinct"
        oVwSQL = oVwSQL & " referenced_entity_name table_id"
        ' The view is looked up in the dbo schema. referenced_entity_name includes any referenced
        ' object, not only tables, and DISTINCT works on the name alone.
        oVwSQL = oVwSQL & " from sys.dm_sql_referenced_entities('dbo." & iTableH!objid.ToString.Replace("'", "''") & "','object')"
        oVwSQL = oVwSQL & " order by referenced_entity_name"
        oCmd.CommandText = oVwSQL
        reader = oCmd.ExecuteReader()

        ' Each name grows the array by one. Rows T1 and T2 become "T1,T2", and no rows leave the
        ' array empty, so the joined text is "".
        While reader.Read
            ReDim Preserve sViewUseTableList(lngidx)
            sViewUseTableList(lngidx) = reader!table_id.ToString
            lngidx = lngidx + 1
        End While
        reader.Close()
        oCmd.Dispose()

        'Array Set to Collection
        oVwCol.Add(Join(sViewUseTableList, ","), "viewusetablelist")
        oViewInfo = oVwCol

        getViewInfoSQLServer = True

    End Function
    ''' <summary>
    ''' Returns, as an Object, an array of TypTriggerInfo with one entry per trigger on the table.
    ''' sys.trigger_events gives one row per event type, so a trigger firing on two events arrives
    ''' as two rows. Those rows are merged by appending the event numbers, so rows with 1 and 3
    ''' become "1,3".
    ''' </summary>
    Function getTriggerInfoSQLServer(ByRef iCon As Object _
, iSettings As TypSettings _
, ByVal iTableH As DataRow _
, ByVal iTableList As DataTable _
, ByRef oTriggerInfo As Object) As Boolean

        ' The result stays False unless the method runs to the end; an exception leaves it unset.
        getTriggerInfoSQLServer = False

        Dim oTriggerInfoList(-1) As TypTriggerInfo
        Dim TriggerInfoCount As Integer = 0
        Dim idx As Long
        Dim bExistsTrigger As Boolean

        '  トリガー一覧取得
        Dim sTrigInfoSQL As String
        sTrigInfoSQL = "SELECT"
        sTrigInfoSQL = sTrigInfoSQL & " trg.name TRIGGER_NAME"
        sTrigInfoSQL = sTrigInfoSQL & ",evn.type EVENT_NO"
        sTrigInfoSQL = sTrigInfoSQL & ",case trg.is_instead_of_trigger"
        sTrigInfoSQL = sTrigInfoSQL & " when 1 then 'INSTEAD OF'"
        sTrigInfoSQL = sTrigInfoSQL & " else 'AFTER'"
        sTrigInfoSQL = sTrigInfoSQL & " end TIMING"
        ' The trigger's full CREATE text from sys.sql_modules is kept in sCreateDDL and later
        ' scanned for table names.
        sTrigInfoSQL = sTrigInfoSQL & ",mod.definition TR_CRE_DDL"
        sTrigInfoSQL = sTrigInfoSQL & ",prop.value TR_COMMENT"
        sTrigInfoSQL = sTrigInfoSQL & " FROM sys.triggers trg"
        sTrigInfoSQL = sTrigInfoSQL & " LEFT OUTER JOIN sys.tables tab"
        sTrigInfoSQL = sTrigInfoSQL & " ON trg.parent_id = tab.object_id"
        sTrigInfoSQL = sTrigInfoSQL & " LEFT OUTER JOIN sys.sql_modules mod"
        sTrigInfoSQL = sTrigInfoSQL & " ON trg.object_id = mod.object_id"
        sTrigInfoSQL = sTrigInfoSQL & " LEFT OUTER JOIN sys.trigger_events evn"
        sTrigInfoSQL = sTrigInfoSQL & " ON trg.object_id = evn.object_id"
        sTrigInfoSQL = sTrigInfoSQL & " LEFT JOIN sys.extended_properties prop"
        sTrigInfoSQL = sTrigInfoSQL & " ON trg.object_id = prop.major_id"
        ' Joining to sys.tables means only triggers whose parent is a table on that name are
        ' returned.
        sTrigInfoSQL = sTrigInfoSQL & " WHERE tab.name = '" & iTableH!objid.ToString.Replace("'", "''") & "'"
        sTrigInfoSQL = sTrigInfoSQL & " ORDER BY"
        ' The sort is by event first, so one trigger's rows need not be adjacent. That is why each
        ' row is matched against the whole list instead of comparing it with the previous row.
        sTrigInfoSQL = sTrigInfoSQL & " EVENT_NO"
        sTrigInfoSQL = sTrigInfoSQL & ",TRIGGER_NAME"
        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sTrigInfoSQL
        Dim reader As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        While reader.Read
            bExistsTrigger = False
            'リストに同一トリガーがある場合
            For idx = 0 To UBound(oTriggerInfoList)
                If oTriggerInfoList(idx).sId = reader!TRIGGER_NAME.ToString Then
                    oTriggerInfoList(idx).sEventNo = oTriggerInfoList(idx).sEventNo & "," & reader!EVENT_NO.ToString
                    bExistsTrigger = True
                    Exit For
                End If
            Next
            If bExistsTrigger = False Then
                '対象のトリガーを追加する
                ReDim Preserve oTriggerInfoList(TriggerInfoCount)
                oTriggerInfoList(TriggerInfoCount).sId = reader!TRIGGER_NAME.ToString
                oTriggerInfoList(TriggerInfoCount).sName = ""
                oTriggerInfoList(TriggerInfoCount).sTableId = iTableH!objid
                oTriggerInfoList(TriggerInfoCount).sEventNo = reader!EVENT_NO.ToString
                oTriggerInfoList(TriggerInfoCount).sTiming = reader!TIMING.ToString
                oTriggerInfoList(TriggerInfoCount).iOrder = 0
                oTriggerInfoList(TriggerInfoCount).sSource = ""
                oTriggerInfoList(TriggerInfoCount).sCreateDDL = reader!TR_CRE_DDL.ToString
                oTriggerInfoList(TriggerInfoCount).sTriggerComment = reader!TR_COMMENT.ToString

                ' The DDL is the same for every event row of a trigger, so the used tables are
                ' computed only once, when the entry is created. getUseTables receives the DDL and
                ' the table list, and its result is joined with commas.
                oTriggerInfoList(TriggerInfoCount).sUseTableIds = Join(getUseTables(iSettings, oTriggerInfoList(TriggerInfoCount).sCreateDDL, iTableList), ",")
                TriggerInfoCount = TriggerInfoCount + 1
            End If
        End While
        reader.Close()
        oCmd.Dispose()

        oTriggerInfo = oTriggerInfoList
        getTriggerInfoSQLServer = True

    End Function
    ''' <summary>
    ''' Lists every stored procedure and function in the database, regardless of table, as
    ''' TypSrcInfo entries. Each entry holds its type, name, source text, comment and the tables
    ''' found in the source by getUseTables. Procedures get the EnmDBObjectType.Proc value and all
    ''' function kinds get Func.
    ''' </summary>
    Function getSrcInfoSQLServer(ByRef iCon As Object _
, iSettings As TypSettings _
, ByVal iTableList As DataTable _
, ByRef oSrcInfo() As TypSrcInfo) As Boolean

        getSrcInfoSQLServer = False

        Dim oSrcInfoList(-1) As TypSrcInfo
        Dim idxSrcInfo As Integer = 0
        Dim sSrcInfoSQL As String

        'プロシージャ＆ファンクション取得
        sSrcInfoSQL = "SELECT"
        sSrcInfoSQL = sSrcInfoSQL & " CASE t1.type"
        ' The enum values are written into the query as literals, so the type column returns them
        ' directly and no mapping is needed while reading.
        sSrcInfoSQL = sSrcInfoSQL & " WHEN 'P' THEN '" & EnmDBObjectType.Proc & "'"
        sSrcInfoSQL = sSrcInfoSQL & " ELSE '" & EnmDBObjectType.Func & "'"
        sSrcInfoSQL = sSrcInfoSQL & " END type"
        sSrcInfoSQL = sSrcInfoSQL & ",t1.name srcid"
        sSrcInfoSQL = sSrcInfoSQL & ",t2.definition src"
        sSrcInfoSQL = sSrcInfoSQL & ",t3.value src_comment"
        sSrcInfoSQL = sSrcInfoSQL & " FROM sys.objects t1"
        sSrcInfoSQL = sSrcInfoSQL & " LEFT JOIN sys.sql_modules t2"
        sSrcInfoSQL = sSrcInfoSQL & " ON t1.object_id = t2.object_id"
        ' Joining on major_id alone matches every extended property of the routine, including
        ' properties on its parameters. A routine with several properties therefore yields one
        ' entry per property.
        sSrcInfoSQL = sSrcInfoSQL & " LEFT JOIN sys.extended_properties t3"
        sSrcInfoSQL = sSrcInfoSQL & " ON t1.object_id = t3.major_id"
        ' These sys.objects codes are scalar function, inline table function, table-valued
        ' function and stored procedure.
        sSrcInfoSQL = sSrcInfoSQL & " WHERE t1.type in ('FN', 'IF', 'TF','P')"
        sSrcInfoSQL = sSrcInfoSQL & " ORDER BY"
        ' Sorting by the raw code gives FN, IF, P, TF, with names in order within each code.
        sSrcInfoSQL = sSrcInfoSQL & " t1.type"
        sSrcInfoSQL = sSrcInfoSQL & ",t1.name"
        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sSrcInfoSQL
        Dim reader1 As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        Do While reader1.Read
            ReDim Preserve oSrcInfoList(idxSrcInfo)
            With oSrcInfoList(idxSrcInfo)
                .sSrcType = reader1!type.ToString
                .sSrcId = reader1!srcid.ToString
                .sSrcName = ""

                .sSrcH = ""

                ' The definition is null for encrypted modules, and then sSrc becomes "".
                .sSrc = reader1!src.ToString

                .sSrcComment = reader1!src_comment.ToString

                .sSchema = ""
                .sUseTableIds = Join(getUseTables(iSettings, .sSrc, iTableList), ",")

            End With
            idxSrcInfo = idxSrcInfo + 1
        Loop
        reader1.Close()
        oCmd.Dispose()

        oSrcInfo = oSrcInfoList
        getSrcInfoSQLServer = True

    End Function

    ''' <summary>
    ''' Reads SERVERPROPERTY('productversion'), a dotted major.minor.build.revision string, on an
    ''' open connection. The result is "" if no row comes back.
    ''' </summary>
    Private Function getVersionSQLServer(ByRef iCon As Object) As String
        Dim sVersion As String = ""
        Dim sSql As String = "select SERVERPROPERTY('productversion') as version"

        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sSql
        Dim reader1 As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        Do While reader1.Read
            sVersion = reader1!version.ToString
        Loop
        reader1.Close()
        oCmd.Dispose()

        getVersionSQLServer = sVersion
    End Function

    ''' <summary>
    ''' Returns False when the database collation is case-insensitive and True otherwise. The name
    ''' is looked up in sys.databases by Dbname. "SQL_Latin1_General_CP1_CI_AS" gives False and
    ''' "Latin1_General_CS_AS" gives True. If no database matches, the collation stays "" and the
    ''' result is True.
    ''' </summary>
    Function judgeDistinguishSQLServer(ByRef iCon As Object _
, iSettings As TypSettings) As Boolean

        Dim cDistinguish As String = ""
        Dim sColationNameSQL As String = "select collation_name from sys.databases where name = '" & iSettings.Dbname.Replace("'", "''") & "'"
        Dim oCmd As New SqlClient.SqlCommand
        oCmd.Connection = iCon
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sColationNameSQL
        Dim reader As SqlClient.SqlDataReader = oCmd.ExecuteReader()

        While reader.Read
            cDistinguish = reader!collation_name.ToString
        End While
        reader.Close()
        oCmd.Dispose()

        ' Upper-casing first means a lower-case "_ci_" is matched as well.
        If InStr(cDistinguish.ToUpper, "_CI_") > 0 Then
            judgeDistinguishSQLServer = False
        Else
            judgeDistinguishSQLServer = True
        End If

    End Function

End Module
