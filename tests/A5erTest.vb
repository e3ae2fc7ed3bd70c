' A5ER ファイルからの出力: メイン画面の実行処理で ER 図（tests\data\*.a5er）を読み、XML と DDL を書く
Public Class A5erTest

    ''' <summary>tests\data のファイルの絶対パス</summary>
    Private Function dataPath(iFile As String) As String
        ' BaseDirectory is the test assembly's folder; the data folder is looked up two levels
        ' above it, and GetFullPath folds the .. steps away, so the missing-file test can compare
        ' against the same absolute path the message shows.
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "data", iFile))
    End Function

    ''' <summary>ER 図ファイルを指定して実行する</summary>
    Private Function runA5er(iFile As String, Optional iMySQL8 As Boolean = False) As String
        ' Every A5ER test shares these settings: the A5M2 source with the given file, views
        ' included, and name-to-comment and table CSV output on; only A5ERMySQL8OverSw changes
        ' between calls, and it stays False unless iMySQL8 is passed.
        Return runGenerate(Sub(ByRef s As TypSettings)
                                     s.Dbtype = EnmDB.A5M2
                                     s.A5ERPath = dataPath(iFile)
                                     s.A5ERMySQL8OverSw = iMySQL8
                                     s.TargetView = True
                                     s.ColNameToComment = True
                                     s.CreTableCsv = True
                                 End Sub)
    End Function

    <Fact>
    Public Sub Execute_A5erMySQL_WritesXmlAndDDL()
        ' The exact completion text is checked first, so a warning or error message fails the test
        ' before any output is read.
        Assert.Equal("処理が完了しました", runA5er("a5er_stock_mysql.a5er"))

        ' 列・主キー
        Dim wTbl As XmlDocument = loadOutXml("tablexml", "STOCK.xml")
        ' The XPath picks the detail element whose id child is warehouse_code; its type and name
        ' children are then read from that element.
        Dim wCol As XmlNode = wTbl.SelectSingleNode("//detail[id='warehouse_code']")
        Assert.Equal("char(3)", wCol.SelectSingleNode("type").InnerText)
        Assert.Equal("倉庫コード", wCol.SelectSingleNode("name").InnerText)
        Assert.Equal("PK", wTbl.SelectSingleNode("//detail[id='stock_id']/pk").InnerText)
        ' インデックス（名前あり・なし）
        Dim wIdx As String = loadOutXml("indexxml", "STOCK.xml").OuterXml
        ' ux_stock_place is an index named in the diagram, while IX_XXX_ID_stock_0001 is the name
        ' expected for the unnamed one.
        Assert.Contains("ux_stock_place", wIdx)
        Assert.Contains("IX_XXX_ID_stock_0001", wIdx)
        ' リレーション → 外部キー、ビュー
        Assert.Contains("fk_stock_item", loadOutXml("foreignkeyxml", "STOCK.xml").OuterXml)
        Assert.Contains("GROUP BY", loadOutXml("viewxml", "V_ITEM_STOCK.xml").OuterXml)

        Dim wDDL As String = readLatestDDL()
        ' The runs of spaces belong to the expected text, so this check also pins the column
        ' alignment of the generated DDL.
        Assert.Contains("stock_id       int auto_increment NOT NULL COMMENT '在庫ID'", wDDL)
        Assert.Contains("PRIMARY KEY (stock_id)", wDDL)
        Assert.Contains("CREATE UNIQUE INDEX ux_stock_place", wDDL)
        Assert.Contains("ADD INDEX (updated_at)", wDDL)
        Assert.Contains("ALTER TABLE stock ADD CONSTRAINT fk_stock_item FOREIGN KEY (item_code)", wDDL)
        ' 名前のないリレーションはシステム採番の外部キーとして、名前を引く SQL 付きで削除する
        Assert.Contains("ALTER TABLE stock ADD FOREIGN KEY (warehouse_code)", wDDL)
        ' Without the MySQL 8 switch the name lookup reads INNODB_SYS_FOREIGN; the next test
        ' expects INNODB_FOREIGN once the switch is on.
        Assert.Contains("INFORMATION_SCHEMA.INNODB_SYS_FOREIGN T1", wDDL)
        Assert.Contains("CREATE VIEW v_item_stock AS", wDDL)
    End Sub

    <Fact>
    Public Sub Execute_A5erMySQL8Over_UsesInnodbForeign()
        Assert.Equal("処理が完了しました", runA5er("a5er_stock_mysql.a5er", True))

        ' Trim lets whitespace surround the version inside the dbversion element.
        Assert.Equal("8", loadOutXml("commonxml", "commoninfo.xml").SelectSingleNode("//dbversion").InnerText.Trim)
        Assert.Contains("INFORMATION_SCHEMA.INNODB_FOREIGN T1", readLatestDDL())
    End Sub

    <Fact>
    Public Sub Execute_A5erPostgreSQL_WritesPublicSchemaDDL()
        Assert.Equal("処理が完了しました", runA5er("a5er_library_pg.a5er"))
        ' Comment という名前の列は列のまま、エンティティのコメントはそのまま
        Dim wMember As XmlDocument = loadOutXml("tablexml", "MEMBER.xml")
        Assert.Equal("text", wMember.SelectSingleNode("//detail[id='Comment']/type").InnerText)
        Assert.Equal("図書館の利用者", wMember.SelectSingleNode("//tablecomment").InnerText)

        Dim wDDL As String = readLatestDDL()
        Assert.Contains("member_no   serial8 NOT NULL", wDDL)
        ' The expected text joins its two lines with vbCrLf, so the DDL must use CRLF line breaks
        ' at this point.
        Assert.Contains("ALTER TABLE public.loan ADD CONSTRAINT fk_loan_member FOREIGN KEY (member_no)" & vbCrLf &
                        "  REFERENCES public.member(member_no)", wDDL)
        Assert.Contains("WHERE l.returned_on IS NULL" & vbCrLf & ";" & vbCrLf & "COMMENT ON VIEW v_open_loan IS '未返却一覧'", wDDL)
    End Sub

    <Fact>
    Public Sub Execute_A5erNoEntity_WarnsWithoutTables()
        Dim wMsg As String = runA5er("a5er_no_entity.a5er")

        ' データ取得は「対象テーブルがありません」の警告で終わり、テーブルの XML は書かれない
        Assert.StartsWith("警告があります", wMsg)
        ' The part after the message's last ideographic space (U+3000) is taken as the log file
        ' path, trimmed; a message of 警告があります, an ideographic space and a path thus yields that
        ' path.
        Dim wLog As String = File.ReadAllText(wMsg.Split("　"c).Last.Trim)
        Assert.Contains("対象テーブルがありません", wLog)
        ' GetFiles throws if tablexml is missing, so the folder must exist but hold no files.
        Assert.Empty(Directory.GetFiles(outPath("tablexml")))
    End Sub

    <Fact>
    Public Sub Execute_A5erMissingFile_ReportedBeforeRun()
        Dim wMsg As String = runA5er("no_such_file.a5er")

        ' The file is checked before the run starts, and the message carries the same absolute
        ' path that dataPath builds.
        Assert.Equal("指定したER図ファイルは存在しません : " & dataPath("no_such_file.a5er"), wMsg)
    End Sub

End Class
