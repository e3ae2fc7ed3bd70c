' Oracle（TNS / 直接接続）: 代替クライアントで SQLite のディクショナリファイルから出力する
Imports System.Data.SQLite

''' <summary>
''' Each run reads a SQLite file standing in for the Oracle dictionary, through either the TNS or
''' the direct connection settings, and checks the table XML and DDL.
''' </summary>
Public Class OracleTest

    ''' <summary>tests/data/oracle_dictionary.sql から Oracle のディクショナリ役の SQLite ファイルを作る</summary>
    Private Function creDictionary() As String
        Dim wDbPath As String = Path.Combine(Path.GetTempPath(), "dd_oracle_test.db")
        ' Deleting the file first means the script always runs on an empty database.
        File.Delete(wDbPath)
        ' The script is found two folders above pCurrentPath, under data. The trailing backslash
        ' is trimmed before combining.
        Dim wSql As String = File.ReadAllText(Path.Combine(pCurrentPath.TrimEnd("\"c), "..", "..", "data", "oracle_dictionary.sql"))
        Using wCon As New SQLiteConnection("Data Source=" & wDbPath)
            wCon.Open()
            ' PL/SQL の本文に ; を含むため、ファイル全体を一つのコマンドとして実行する
            Using wCmd As New SQLiteCommand(wSql, wCon)
                wCmd.ExecuteNonQuery()
            End Using
        End Using
        Return wDbPath
    End Function

    <Fact>
    Public Sub Execute_OracleTns_WritesXmlAndDDL()
        runOracle(EnmDB.Oracle)
    End Sub

    <Fact>
    Public Sub Execute_OracleDirect_WritesXmlAndDDL()
        runOracle(EnmDB.OracleH)
    End Sub

    ''' <summary>ディクショナリファイルを作って実行処理を走らせ、表の XML と DDL を確かめる</summary>
    Private Sub runOracle(iDbType As EnmDB)
        getMain()
        Dim wDbPath As String = creDictionary()
        ' TNS はファイルのパス、直接接続は host:port/dbname の dbname がファイルのパス
        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = iDbType
                                             s.Tns = If(iDbType = EnmDB.Oracle, wDbPath, "")
                                             s.Host = "localhost"
                                             s.Port = 1521
                                             s.Dbname = If(iDbType = EnmDB.Oracle, "", wDbPath)
                                             s.Userid = "app"
                                             s.Password_text = "app"
                                             s.TargetView = True
                                             s.TargetTrigger = True
                                             s.TargetFunc = True
                                             ' Views, triggers, functions and synonyms are all
                                             ' switched on for the checks below.
                                             s.SynonymsSw = True
                                         End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        Dim wXml As String = loadOutXml("tablexml", "EMP.xml").OuterXml
        Assert.Contains("<tablecomment>社員</tablecomment>", wXml)
        Assert.Contains("<primarykeyid>PK_EMP</primarykeyid>", wXml)
        ' TNS（Dbname が空）でも外部キーとトリガーが落ちず、ビューの「.」が消えない
        Assert.Contains("<foreignkeyid>FK_EMP_DEPT</foreignkeyid>", loadOutXml("foreignkeyxml", "EMP.xml").OuterXml)
        Assert.Contains("<triggerid>TRG_EMP_AI</triggerid>", loadOutXml("triggerxml", "EMP.xml").OuterXml)
        Dim wDDL As String = readLatestDDL()
        Assert.Contains("CREATE TABLE EMP_HISTORY", wDDL)
        ' EMP_HISTORY has a two-column key, listed in key order with no space after the comma.
        Assert.Contains("CONSTRAINT PK_EMP_HISTORY PRIMARY KEY (EMP_ID,START_DATE)", wDDL)
        Assert.Contains("CREATE INDEX IX_EMP_DEPT", wDDL)
        Assert.Contains("ALTER TABLE EMP ADD CONSTRAINT FK_EMP_DEPT FOREIGN KEY (DEPT_NO)", wDDL)
        Assert.Contains("SELECT E.EMP_ID, E.EMP_NAME, D.DEPT_NAME", wDDL)
        Assert.Contains("CREATE OR REPLACE TRIGGER TRG_EMP_AI", wDDL)
        ' The trigger body has to end with END; followed by the / terminator, with only whitespace
        ' between them.
        Assert.Matches("END;\s*/", wDDL)
        Assert.Contains("CREATE OR REPLACE FUNCTION F_DEPT_COUNT", wDDL)
        Assert.Contains("CREATE OR REPLACE PACKAGE BODY PKG_EMP", wDDL)
        ' シノニムは参照先の所有者の表だけを読み、別スキーマの同名の表の列やコメントを混ぜない
        Dim wSyn As XmlDocument = loadOutXml("tablexml", "SYN_SOMETABLE.xml")
        Assert.Equal("参照先の表", wSyn.SelectSingleNode("//tablecomment").InnerText)
        ' Exactly ID and A_NAME, in this order, are expected as the column IDs.
        Assert.Equal("ID,A_NAME", String.Join(",", wSyn.SelectNodes("//detail/id").Cast(Of XmlNode).Select(Function(n) n.InnerText)))
        Assert.Contains("FOR OWNER_A.SOMETABLE", wDDL)
    End Sub

    <Fact>
    Public Sub Execute_OracleWithoutDll_ShowsDllError()
        getMain()
        Dim wDll As String = Path.Combine(pCurrentPath.TrimEnd("\"c), "Oracle.ManagedDataAccess.dll")
        ' Renaming the DLL keeps it from being found, and Finally puts it back even when an
        ' assertion fails.
        File.Move(wDll, wDll & ".bak")
        Try
            Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                                 s.Dbtype = EnmDB.Oracle
                                                 s.Tns = "ORCL"
                                                 s.Userid = "app"
                                                 s.Password_text = "app"
                                             End Sub)
            ' The result is the title and the message separated by a blank line, joined with
            ' vbNewLine.
            Assert.Equal(C_DLL_ERR_TITLE & vbNewLine & vbNewLine & C_DLL_ERR_MSG, wMsg)
        Finally
            File.Move(wDll & ".bak", wDll)
        End Try
    End Sub

End Class
