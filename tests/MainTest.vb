' メイン画面: 起動と実行（SQLite ファイル）
Imports System.Data.SQLite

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
        Dim wDbPath As String = Path.Combine(Path.GetTempPath(), "dd_main_test.db")
        File.Delete(wDbPath)
        Using wCon As New SQLiteConnection("Data Source=" & wDbPath)
            wCon.Open()
            Using wCmd As New SQLiteCommand("CREATE TABLE customer (id INTEGER PRIMARY KEY, name TEXT NOT NULL);", wCon)
                wCmd.ExecuteNonQuery()
            End Using
        End Using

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
