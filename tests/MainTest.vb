' メイン画面: 起動と実行（SQLite ファイル）

Public Class MainTest

    <Fact>
    Public Sub Load_PreparesFoldersAndSeedFiles()
        getMain()
        Assert.True(File.Exists(pCurrentPath & "DatabaseDefine.xml"))
        Assert.True(File.Exists(pCurrentPath & "sql_reserved_words.txt"))
        Assert.True(Directory.Exists(outPath("tablexml")))
        Assert.True(File.Exists(Path.Combine(outPath("wwwdir"), "dbdef", "index.html")))
    End Sub

    <Fact>
    Public Sub Execute_SQLiteFile_WritesXmlAndDDL()
        Dim wDbPath As String = creSQLite("dd_main_test.db", "CREATE TABLE customer (id INTEGER PRIMARY KEY, name TEXT NOT NULL);")

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = EnmDB.SQLite
                                             s.SQLitePath = wDbPath
                                         End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        Dim wXml As XmlDocument = loadOutXml("tablexml", "CUSTOMER.xml")
        Assert.Contains("name", wXml.OuterXml)
        Assert.Contains("CREATE TABLE", readLatestDDL().ToUpper)
    End Sub

End Class
