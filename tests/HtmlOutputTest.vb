' HTML 定義書サイト: ページと js のレコード、SQL の表示
Imports MySqlConnector
Imports Npgsql

Public Class HtmlOutputTest

    Private Shared Function env(iName As String, iDefault As String) As String
        Return If(Environment.GetEnvironmentVariable(iName), iDefault)
    End Function

    Private Shared Sub setServer(ByRef s As TypSettings, iDB As EnmDB, iPort As String)
        s.Dbtype = iDB
        s.Host = "127.0.0.1"
        s.Port = CUShort(iPort)
        s.Dbname = env("DD_DB_NAME", "ddtest")
        s.Userid = env("DD_DB_USER", "ddtest")
        s.Password_text = env("DD_DB_PASSWORD", "ddtest_pw")
        s.TargetView = True
        s.TargetFunc = True
        s.ExclusionTables = ""
    End Sub

    Private Shared Function page(iSub As String) As String
        Return File.ReadAllText(Path.Combine(outPath("wwwdir"), "dbdef", iSub))
    End Function

    <Fact>
    Public Sub Site_MariaDB_PagesAndRecords()
        Dim wPort As String = env("DD_MYSQL_PORT", "33306")
        Using wCon As New MySqlConnection("Server=127.0.0.1;Port=" & wPort & ";Database=" & env("DD_DB_NAME", "ddtest") &
                                          ";User Id=" & env("DD_DB_USER", "ddtest") & ";Password=" & env("DD_DB_PASSWORD", "ddtest_pw"))
            wCon.Open()
            For Each wSql As String In {
                "DROP VIEW IF EXISTS h_v", "DROP FUNCTION IF EXISTS h_f", "DROP TABLE IF EXISTS h_item",
                "CREATE TABLE h_item (id INT PRIMARY KEY, kind VARCHAR(10) COMMENT 'A,B" & vbLf & "C') COMMENT '品目'",
                "CREATE VIEW h_v AS SELECT id FROM h_item WHERE kind <> 'X'",
                "CREATE FUNCTION h_f() RETURNS VARCHAR(5) RETURN 'Y'"}
                Using wCmd As New MySqlCommand(wSql, wCon)
                    wCmd.ExecuteNonQuery()
                End Using
            Next
        End Using

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings) setServer(s, EnmDB.MySQL, wPort))

        Assert.Equal("処理が完了しました", wMsg)
        Assert.Contains("h_item", page("js/tables.js"))
        Assert.Contains("品目", page("entity/H_ITEM.html"))
        ' 列のレコードはカンマと改行をエンコードして 1 レコードに収める
        Assert.Contains(",kind,kind,varchar(10),A[comma]B C'", page("js/data.js"))
        ' ビュー・ファンクションの SQL は一度だけエンコードする
        Assert.Contains("&lt;&gt; &#39;X&#39;", page("entity_view/H_V.html"))
        Assert.Contains("&#39;Y&#39;", page("db_src/H_F.html"))
        Assert.DoesNotContain("&amp;#39;", page("entity_view/H_V.html") & page("db_src/H_F.html") & page("js/data.js"))
    End Sub

    <Fact>
    Public Sub Site_PostgreSQLView_MarksReservedWordAtStart()
        Dim wPort As String = env("DD_PG_PORT", "55432")
        Using wCon As New NpgsqlConnection("Host=127.0.0.1;Port=" & wPort & ";Database=" & env("DD_DB_NAME", "ddtest") &
                                           ";Username=" & env("DD_DB_USER", "ddtest") & ";Password=" & env("DD_DB_PASSWORD", "ddtest_pw"))
            wCon.Open()
            Using wCmd As New NpgsqlCommand("DROP VIEW IF EXISTS h_pv; DROP TABLE IF EXISTS h_pt; " &
                                            "CREATE TABLE h_pt (id int PRIMARY KEY); CREATE VIEW h_pv AS SELECT id FROM h_pt;", wCon)
                wCmd.ExecuteNonQuery()
            End Using
        End Using

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings) setServer(s, EnmDB.PostgreSQL, wPort))

        Assert.Equal("処理が完了しました", wMsg)
        ' PostgreSQL のビュー定義は空白で始まる: 先頭の SELECT がそのまま予約語になる
        Assert.Contains("<span class=""reserved"">SELECT</span>", page("entity_view/H_PV.html"))
    End Sub

End Class
