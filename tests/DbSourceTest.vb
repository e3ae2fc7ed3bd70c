' データベースからの出力: MariaDB / PostgreSQL / SQLite、補足情報（CSV）、除外テーブル
Imports System.Text.RegularExpressions
Imports MySqlConnector
Imports Npgsql

Public Class DbSourceTest

    ''' <summary>
    ''' Credentials and database name are shared by the MariaDB and PostgreSQL tests; each is read
    ''' through getEnv with a DD_ variable name and a default.
    ''' </summary>
    Private Shared ReadOnly pUser As String = getEnv("DD_DB_USER", "ddtest")
    Private Shared ReadOnly pPass As String = getEnv("DD_DB_PASSWORD", "ddtest_pw")
    Private Shared ReadOnly pDbName As String = getEnv("DD_DB_NAME", "ddtest")

    ' MariaDB のテスト用スキーマ（主キー・複合キー・索引・外部キー・ビュー・トリガー・関数・プロシージャ・コメント）
    Private Shared ReadOnly pMySQLDDL As String() = {
        "DROP VIEW IF EXISTS v_orders", "DROP TABLE IF EXISTS orders", "DROP TABLE IF EXISTS order_log", "DROP TABLE IF EXISTS customer",
        "DROP FUNCTION IF EXISTS fn_total", "DROP PROCEDURE IF EXISTS pr_clear",
        "CREATE TABLE customer (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY COMMENT '顧客ID', name VARCHAR(50) NOT NULL COMMENT '顧客名', email VARCHAR(100), INDEX idx_customer_name (name)) COMMENT='顧客'",
        "CREATE TABLE orders (order_id INT NOT NULL, line_no INT NOT NULL, customer_id INT NOT NULL COMMENT '注文者', amount DECIMAL(10,2) DEFAULT 0, PRIMARY KEY (order_id, line_no), CONSTRAINT fk_orders_customer FOREIGN KEY (customer_id) REFERENCES customer (id) ON DELETE CASCADE) COMMENT='注文'",
        "CREATE TABLE order_log (log_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, order_id INT NOT NULL)",
        "CREATE VIEW v_orders AS SELECT o.order_id, c.name FROM orders o JOIN customer c ON c.id = o.customer_id",
        "CREATE TRIGGER tr_orders_ins AFTER INSERT ON orders FOR EACH ROW INSERT INTO order_log (order_id) VALUES (NEW.order_id)",
        "CREATE FUNCTION fn_total(p_id INT) RETURNS DECIMAL(10,2) READS SQL DATA RETURN (SELECT SUM(amount) FROM orders WHERE customer_id = p_id)",
        "CREATE PROCEDURE pr_clear() BEGIN DELETE FROM order_log; END"}

    ' SQLite のテスト用スキーマ
    Private Const C_SQLITE_DDL As String =
        "CREATE TABLE customer (id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT NOT NULL, email TEXT);" &
        "CREATE INDEX idx_customer_name ON customer (name);" &
        "CREATE TABLE orders (order_id INTEGER NOT NULL, line_no INTEGER NOT NULL, customer_id INTEGER NOT NULL REFERENCES customer (id) ON DELETE CASCADE, amount NUMERIC DEFAULT 0, PRIMARY KEY (order_id, line_no));" &
        "CREATE TABLE order_log (log_id INTEGER PRIMARY KEY, order_id INTEGER NOT NULL);" &
        "CREATE VIEW v_orders AS SELECT o.order_id, c.name FROM orders o JOIN customer c ON c.id = o.customer_id;" &
        "CREATE TRIGGER tr_orders_ins AFTER INSERT ON orders BEGIN INSERT INTO order_log (order_id) VALUES (NEW.order_id); END;"

    ''' <summary>PostgreSQL のテスト用スキーマ（前回分を消して iSchema に作成）</summary>
    Private Shared Function getPgDDL(iSchema As String) As String
        ' The script first drops the sales schema with CASCADE and each public object by name, so
        ' either Theory case starts clean whichever ran before; SET search_path then makes the
        ' unqualified CREATE statements land in iSchema. The doubled quote in the email comment
        ' stores 顧客'メール, which the test later expects doubled again in the DDL.
        Return "DROP SCHEMA IF EXISTS sales CASCADE; DROP VIEW IF EXISTS public.v_orders; DROP TABLE IF EXISTS public.orders, public.order_log, public.customer;" &
            "DROP FUNCTION IF EXISTS public.fn_total, public.fn_log CASCADE; DROP PROCEDURE IF EXISTS public.pr_clear;" &
            "CREATE SCHEMA IF NOT EXISTS " & iSchema & "; SET search_path TO " & iSchema & ";" &
            "CREATE TABLE customer (id serial PRIMARY KEY, name varchar(50) NOT NULL, email varchar(100), rate numeric);" &
            "CREATE INDEX idx_customer_name ON customer (name);" &
            "CREATE TABLE orders (order_id int NOT NULL, line_no int NOT NULL, customer_id int NOT NULL REFERENCES customer (id) ON DELETE CASCADE, amount numeric(10,2) DEFAULT 0, PRIMARY KEY (order_id, line_no));" &
            "CREATE TABLE order_log (log_id serial PRIMARY KEY, order_id int NOT NULL);" &
            "COMMENT ON TABLE customer IS '顧客'; COMMENT ON COLUMN customer.name IS '顧客名'; COMMENT ON TABLE orders IS '注文'; COMMENT ON COLUMN orders.customer_id IS '注文者'; COMMENT ON COLUMN customer.email IS '顧客''メール';" &
            "CREATE VIEW v_orders AS SELECT o.order_id, c.name FROM orders o JOIN customer c ON c.id = o.customer_id;" &
            "CREATE FUNCTION fn_log() RETURNS trigger LANGUAGE plpgsql AS $$ BEGIN INSERT INTO order_log (order_id) VALUES (NEW.order_id); RETURN NEW; END $$;" &
            "CREATE TRIGGER tr_orders_ins AFTER INSERT ON orders FOR EACH ROW EXECUTE FUNCTION fn_log();" &
            "CREATE FUNCTION fn_total(p_id int) RETURNS numeric LANGUAGE sql AS $$ SELECT sum(amount) FROM orders WHERE customer_id = p_id $$;" &
            "CREATE PROCEDURE pr_clear() LANGUAGE sql AS $$ DELETE FROM order_log $$;"
    End Function

    '--------------------------------------------------------------------------------
    '    MariaDB（DB種別 MySQL）
    '--------------------------------------------------------------------------------
    <Fact>
    Public Sub Execute_MariaDB_WritesSchemaObjects()
        Dim wPort As String = getEnv("DD_MYSQL_PORT", "33306")
        Using wCon As New MySqlConnection("Server=127.0.0.1;Port=" & wPort & ";Database=" & pDbName & ";User Id=" & pUser & ";Password=" & pPass)
            wCon.Open()
            ' Statements run one per command in array order, so the view and orders are dropped
            ' before customer, which both depend on, and the whole schema is re-created for each
            ' run.
            For Each wSql In pMySQLDDL
                Using wCmd As New MySqlCommand(wSql, wCon)
                    wCmd.ExecuteNonQuery()
                End Using
            Next
        End Using

        ' Only the server settings come from setServer; run then adds the view, trigger and
        ' function targets.
        Dim wMsg As String = run(Sub(ByRef s As TypSettings) setServer(s, EnmDB.MySQL, wPort))

        Assert.Equal("処理が完了しました", wMsg)
        assertSchemaOutputs(True)
        ' The common info must name MariaDB even though EnmDB.MySQL is the selected type.
        Assert.Contains("MariaDB", loadOutXml("commonxml", "commoninfo.xml").OuterXml)
        Dim wDDL As String = readLatestDDL()
        Assert.Contains("AUTO_INCREMENT", wDDL.ToUpper)
        ' \s+ lets any spaces or line breaks sit between DELIMITER // and the trigger statement.
        Assert.Matches("DELIMITER //\s+CREATE TRIGGER tr_orders_ins", wDDL)
    End Sub

    '--------------------------------------------------------------------------------
    '    PostgreSQL（スキーマ指定なし / あり）
    '--------------------------------------------------------------------------------
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Execute_PostgreSQL_WritesSchemaObjects(iSchemaSw As Boolean)
        Dim wPort As String = getEnv("DD_PG_PORT", "55432")
        ' With the switch off the objects are created in public and the Schema setting stays
        ' empty; with it on they go to sales and that name is passed.
        Dim wSchema As String = If(iSchemaSw, "sales", "public")
        Using wCon As New NpgsqlConnection("Host=127.0.0.1;Port=" & wPort & ";Database=" & pDbName & ";Username=" & pUser & ";Password=" & pPass)
            wCon.Open()
            ' The whole script goes in one NpgsqlCommand as semicolon-separated statements,
            ' including the dollar-quoted function bodies.
            Using wCmd As New NpgsqlCommand(getPgDDL(wSchema), wCon)
                wCmd.ExecuteNonQuery()
            End Using
        End Using

        Dim wMsg As String = run(Sub(ByRef s As TypSettings)
                                     setServer(s, EnmDB.PostgreSQL, wPort)
                                     s.SchemaSw = iSchemaSw
                                     s.Schema = If(iSchemaSw, wSchema, "")
                                     s.ColComentToName = True
                                     s.ColNameToComment = True
                                 End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        assertSchemaOutputs(True)
        Assert.Contains("PostgreSQL", loadOutXml("commonxml", "commoninfo.xml").OuterXml)
        Dim wDDL As String = readLatestDDL()
        Assert.Contains("SERIAL", wDDL.ToUpper)
        ' The schema qualifier is expected in the DDL in both cases, public included.
        Assert.Contains("CREATE TABLE " & wSchema & ".orders", wDDL)
        ' 精度なしの numeric も型名が出て、名前の ' は DDL の文字列で '' になる
        Assert.Equal("numeric", loadOutXml("tablexml", "CUSTOMER.xml").SelectSingleNode("//detail[id='rate']/type").InnerText)
        Assert.Contains("COMMENT ON COLUMN " & wSchema & ".customer.email IS '顧客''メール'", wDDL)
    End Sub

    '--------------------------------------------------------------------------------
    '    SQLite
    '--------------------------------------------------------------------------------
    <Fact>
    Public Sub Execute_SQLite_WritesSchemaObjects()
        Dim wMsg As String = run(Sub(ByRef s As TypSettings)
                                     s.Dbtype = EnmDB.SQLite
                                     ' creSQLite gets a file name and the DDL script; the same
                                     ' file name is reused by the other SQLite tests.
                                     s.SQLitePath = creSQLite("dd_source_test.db", C_SQLITE_DDL)
                                 End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        ' False skips the comment, function and procedure checks, since the SQLite schema has none
        ' of them.
        assertSchemaOutputs(False)
        Assert.Contains("AUTOINCREMENT", readLatestDDL().ToUpper)
        ' The trigger inserts into order_log, so that table must appear in the trigger's
        ' used-table list; ToLower makes the check case-insensitive.
        Assert.Contains("order_log", loadOutXml("triggerxml", "ORDERS.xml").SelectSingleNode("//usetablelist").InnerText.ToLower)
    End Sub

    <Fact>
    Public Sub Execute_SQLiteNotADatabase_ReportsError()
        Dim wDbPath As String = Path.Combine(Path.GetTempPath(), "dd_not_a_database.db")
        ' Plain text under a .db name gives a file that exists but cannot be opened as SQLite, so
        ' the run must end in the error message.
        File.WriteAllText(wDbPath, "not a database")

        Assert.StartsWith("エラーが発生しました", run(Sub(ByRef s As TypSettings)
                                                     s.Dbtype = EnmDB.SQLite
                                                     s.SQLitePath = wDbPath
                                                 End Sub))
    End Sub

    '--------------------------------------------------------------------------------
    '    補足情報（CSV）: table.csv / table-col.csv の名称・コメント・タグが出力に反映され、
    '    出力_CSV がオンなら見つかったオブジェクトが table.csv に、table-col.csv 追加がオンなら列が table-col.csv に書き戻される
    '--------------------------------------------------------------------------------
    <Fact>
    Public Sub Execute_SubInfoCsv_MergesAndWritesBack()
        ' getMain is called before the shared pExcelExits and pCurrentPath are read.
        getMain()
        ' The flag is kept here and restored in Finally, so later tests see it unchanged even if
        ' an assertion fails; it is False only for this run.
        Dim wExcelExits As Boolean = pExcelExits
        pExcelExits = False
        Try
            Dim wCsv As String = Path.Combine(pCurrentPath, "csv")
            Directory.CreateDirectory(wCsv)
            ' Old CSVs are deleted so rows written back by an earlier run cannot make the
            ' write-back checks pass.
            For Each wFile In Directory.GetFiles(wCsv, "*.csv")
                File.Delete(wFile)
            Next
            ' Each file gets one row: orders with a name, comment and tag in table.csv, and
            ' orders.amount with a name and comment in table-col.csv.
            File.WriteAllText(Path.Combine(wCsv, "table.csv"), "orders,受注明細,CSVのコメント,TAG1" & vbCrLf)
            File.WriteAllText(Path.Combine(wCsv, "table-col.csv"), "orders,amount,金額,CSVの列コメント" & vbCrLf)
            ' code.csv holds code C01, and table-col-code.csv ties orders.amount to it; its A&B
            ' text is later expected in the HTML as A&amp;B.
            File.WriteAllText(Path.Combine(wCsv, "code.csv"), "C01,区分,A&B,値AB" & vbCrLf)
            File.WriteAllText(Path.Combine(wCsv, "table-col-code.csv"), "orders,amount,C01" & vbCrLf)

            Dim wMsg As String = run(Sub(ByRef s As TypSettings)
                                         s.Dbtype = EnmDB.SQLite
                                         s.SQLitePath = creSQLite("dd_source_test.db", C_SQLITE_DDL)
                                         s.CreTableCsv = True
                                         s.AddTableColSw = True
                                     End Sub, True)

            Assert.Equal("処理が完了しました", wMsg)
            Assert.Contains("CSVのコメント", loadOutXml("tablexml", "ORDERS.xml").OuterXml)
            ' The ORDERS entity page must carry every CSV value, with the & in the code text
            ' HTML-escaped.
            Dim wHtml As String = File.ReadAllText(Path.Combine(outPath("wwwdir"), "dbdef", "entity", "ORDERS.html"))
            For Each wText In {"受注明細", "CSVのコメント", "TAG1", "金額", "CSVの列コメント", "A&amp;B"}
                Assert.Contains(wText, wHtml)
            Next
            Dim wTableCsv As String = File.ReadAllText(Path.Combine(wCsv, "table.csv"))
            ' The row given in table.csv must survive the write-back unchanged, and customer,
            ' which only the database has, must be added.
            Assert.Contains("orders,受注明細,CSVのコメント,TAG1", wTableCsv)
            Assert.Contains("customer,", wTableCsv)
            Dim wTableColCsv As String = File.ReadAllText(Path.Combine(wCsv, "table-col.csv"))
            Assert.Contains("orders,amount,金額,CSVの列コメント", wTableColCsv)
            ' customer.email comes only from the database, so its row shows that AddTableColSw
            ' appended the found columns.
            Assert.Contains("customer,email,", wTableColCsv)
        Finally
            pExcelExits = wExcelExits
        End Try
    End Sub

    '--------------------------------------------------------------------------------
    '    除外テーブル（* を含む）
    '--------------------------------------------------------------------------------
    <Fact>
    Public Sub Execute_ExclusionTables_DropsMatchingTables()
        Dim wMsg As String = run(Sub(ByRef s As TypSettings)
                                     s.Dbtype = EnmDB.SQLite
                                     s.SQLitePath = creSQLite("dd_source_test.db", C_SQLITE_DDL)
                                     ' The * pattern matches order_log but not orders, which has
                                     ' no underscore after order; the checks below expect one file
                                     ' dropped and the other kept.
                                     s.ExclusionTables = "order_*"
                                 End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        Assert.False(File.Exists(Path.Combine(outPath("tablexml"), "ORDER_LOG.xml")))
        Assert.True(File.Exists(Path.Combine(outPath("tablexml"), "ORDERS.xml")))
        ' The excluded table must not appear in the common info either.
        Assert.DoesNotContain("order_log", loadOutXml("commonxml", "commoninfo.xml").OuterXml)
    End Sub

    '--------------------------------------------------------------------------------
    '    共通処理
    '--------------------------------------------------------------------------------
    ''' <summary>列・複合主キー・索引・外部キー・ビュー・トリガー（サーバはコメントと関数も）が出力にあること</summary>
    Private Sub assertSchemaOutputs(iServer As Boolean)
        Dim wOrders As String = loadOutXml("tablexml", "ORDERS.xml").OuterXml
        Assert.Contains("customer_id", wOrders)
        ' orders has the composite key (order_id, line_no), so exactly two PK markers are
        ' expected.
        Assert.Equal(2, Regex.Matches(wOrders, "<pk>PK</pk>").Count)
        ' The common info must flag a foreign key, which comes from orders.customer_id referencing
        ' customer.
        Assert.Contains("<exist_fk>1</exist_fk>", loadOutXml("commonxml", "commoninfo.xml").OuterXml)
        Assert.Contains("idx_customer_name", loadOutXml("indexxml", "CUSTOMER.xml").OuterXml)
        Assert.Contains("customer", loadOutXml("foreignkeyxml", "ORDERS.xml").OuterXml)
        Assert.Contains("order_id", loadOutXml("viewxml", "V_ORDERS.xml").OuterXml)
        Assert.Contains("tr_orders_ins", loadOutXml("triggerxml", "ORDERS.xml").OuterXml)
        If iServer Then
            ' The table comment 注文 and the function and procedure exist only in the MariaDB and
            ' PostgreSQL schemas.
            Assert.Contains("注文", wOrders)
            Assert.Contains("fn_total", loadOutXml("srcxml", "FN_TOTAL.xml").OuterXml)
            Assert.Contains("pr_clear", loadOutXml("srcxml", "PR_CLEAR.xml").OuterXml)
        End If
    End Sub

    ''' <summary>ビュー・トリガー・関数も対象にして実行する</summary>
    Private Function run(iEdit As SetSettings, Optional iSubInfoSw As Boolean = False) As String
        getMain()
        Return runGenerate(Sub(ByRef s As TypSettings)
                               ' iEdit runs first and the three target switches are set after it,
                               ' so a caller cannot turn views, triggers or functions off.
                               iEdit(s)
                               s.TargetView = True
                               s.TargetTrigger = True
                               s.TargetFunc = True
                           End Sub, iSubInfoSw)
    End Function

End Class
