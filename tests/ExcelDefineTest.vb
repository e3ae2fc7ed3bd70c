' Excel定義書: Excel定義書からの生成(J10)、追加Excel(J11)、定義チェックの警告
Imports ClosedXML.Excel

''' <summary>
''' Each test writes a definition workbook with ClosedXML to the temp folder and runs generation
''' against it through runGenerate. It then checks the XML, DDL, log or output workbook that the run
''' leaves behind.
''' </summary>
Public Class ExcelDefineTest

    ''' <summary>定義書の 1 シート分（カラムは 名前, ID, 型, NotNull, PK[, 初期値（A4横/A4縦のみ）]）</summary>
    Private Class clsDefSheet
        Public TableId As String
        Public TableName As String
        ''' <summary>
        ''' Holds one inner array per column row. writeDefineBook reads entries 0 to 4 of every row
        ''' without checking, so each row needs at least five entries. A sixth entry, the default,
        ''' is written only in the A4 layouts.
        ''' </summary>
        Public Cols As String()()
    End Class

    ''' <summary>
    ''' ParamArray lets each column row be written as an array literal in the call, and the
    ''' collected array becomes Cols as is.
    ''' </summary>
    Private Shared Function defSheet(iId As String, iName As String, ParamArray iCols As String()()) As clsDefSheet
        Return New clsDefSheet With {.TableId = iId, .TableName = iName, .Cols = iCols}
    End Function

    ''' <summary>ClosedXML で定義書を書く（A4横/A4縦: 取込テンプレートの TABLE シート、A5M2: A5M2 のテーブル定義書）</summary>
    Private Shared Function writeDefineBook(iFile As String, iType As EnmInExcel, ParamArray iSheets As clsDefSheet()) As String
        ' The book is saved to the temp folder under the caller's name, so each test and theory
        ' case passes a different name to keep its own file.
        Dim wPath As String = Path.Combine(Path.GetTempPath(), iFile)
        Using wBook As New XLWorkbook
            ' COVER is added before any table sheet. With no sheets passed, as in the judge test,
            ' it is the only sheet in the book.
            wBook.AddWorksheet("COVER").Cell("A1").Value = "テーブル定義書"
            For Each wDef In iSheets
                ' The sheet name is the table ID plus "_sheet", which is the prefix the check test
                ' expects in log addresses such as "T_BAD_sheet!C8".
                Dim wSh As IXLWorksheet = wBook.AddWorksheet(wDef.TableId & "_sheet")
                Dim wRow As Integer
                ' A5M2 puts the names in C5 and C6 and the column header in row 13, so column rows
                ' start at row 14. The A4 layouts put the name in B2, the ID in B3 and the header
                ' in row 6, with column rows from row 7.
                If iType = EnmInExcel.A5M2 Then
                    wSh.Cell("A1").Value = "テーブル情報"
                    wSh.Cell("A3").Value = "エンティティ情報"
                    wSh.Cell("B5").Value = "論理テーブル名" : wSh.Cell("C5").Value = wDef.TableName
                    wSh.Cell("B6").Value = "物理テーブル名" : wSh.Cell("C6").Value = wDef.TableId
                    wSh.Cell("B8").Value = wDef.TableName & "の説明"
                    wSh.Cell("A12").Value = "カラム情報"
                    wSh.Cell("B13").Value = "論理名" : wSh.Cell("C13").Value = "物理名"
                    wRow = 14
                Else
                    wSh.Cell("A1").Value = "テーブル定義書"
                    wSh.Cell("E1").Value = "更新者"
                    wSh.Cell("A2").Value = "テーブル名" : wSh.Cell("B2").Value = wDef.TableName
                    wSh.Cell("A3").Value = "テーブルID" : wSh.Cell("B3").Value = wDef.TableId
                    wSh.Cell("A4").Value = "説明" : wSh.Cell("B4").Value = wDef.TableName & "の説明"
                    wSh.Cell("B6").Value = "項目名" : wSh.Cell("C6").Value = "ID" : wSh.Cell("G6").Value = "初期値"
                    wRow = 7
                End If
                For Each wCol In wDef.Cols
                    ' Column A gets the sheet row number, not a count from 1: the first column row
                    ' is numbered 7 in the A4 layouts and 14 in A5M2.
                    wSh.Cell(wRow, 1).Value = wRow
                    wSh.Cell(wRow, 2).Value = wCol(0)
                    wSh.Cell(wRow, 3).Value = wCol(1)
                    wSh.Cell(wRow, 4).Value = wCol(2)
                    If iType = EnmInExcel.A5M2 Then
                        ' A5M2 has no PK column, so a non-empty PK entry is appended to the
                        ' NotNull text. For example, {"受注ID","order_id","INT","Yes","1"} puts "Yes
                        ' (PK)" in column E. Any default entry is not written in this layout.
                        wSh.Cell(wRow, 5).Value = wCol(3) & If(wCol(4) <> "", " (PK)", "")
                    Else
                        wSh.Cell(wRow, 5).Value = wCol(3)
                        wSh.Cell(wRow, 6).Value = wCol(4)
                        ' Only rows with a sixth entry fill column G, under the "初期値" header
                        ' written at G6.
                        If wCol.Length > 5 Then wSh.Cell(wRow, 7).Value = wCol(5)
                    End If
                    wRow += 1
                Next
                ' The index marker sits one blank row below the last column row. With two columns
                ' in rows 14 and 15, wRow ends at 16 and the marker goes to row 17.
                If iType = EnmInExcel.A5M2 Then wSh.Cell(wRow + 1, 1).Value = "インデックス情報"
            Next
            wBook.SaveAs(wPath)
        End Using
        Return wPath
    End Function

    ''' <summary>
    ''' Two tables: T_ORDER with two columns and T_ITEM with three. Only price has a default, "0",
    ''' and only the A4 layouts write it.
    ''' </summary>
    Private Shared Function ordersBook(iFile As String, iType As EnmInExcel) As String
        Return writeDefineBook(iFile, iType,
            defSheet("T_ORDER", "受注", {"受注ID", "order_id", "INT", "Yes", "1"}, {"顧客名", "customer_name", "VARCHAR(40)", "", ""}),
            defSheet("T_ITEM", "商品", {"商品ID", "item_id", "INT", "Yes", "1"}, {"商品名", "item_name", "VARCHAR(60)", "Yes", ""}, {"単価", "price", "DECIMAL(10,2)", "", "", "0"}))
    End Function

    Private Shared Function latestLog() As String
        ' Reads the .log file whose path sorts last in the log output folder.
        Return File.ReadAllText(Directory.GetFiles(outPath("log"), "*.log").OrderBy(Function(f) f).Last())
    End Function

    ''' <summary>
    ''' The cases pair A4横 with MySQL, A4縦 with SQLite and A5M2 with MySQL, so the SQLite block
    ''' below runs only for the A4縦 book.
    ''' </summary>
    <Theory>
    <InlineData(1, 1)>
    <InlineData(2, 3)>
    <InlineData(3, 1)>
    Public Sub Execute_ExcelDefine_WritesTablesDDLAndWorkbook(iTypeNo As Integer, iDbWebNo As Integer)
        Dim iType As EnmInExcel = CType(iTypeNo, EnmInExcel)     ' A4横 / A4縦 / A5M2
        Dim iDbWeb As EnmDBWeb = CType(iDbWebNo, EnmDBWeb)       ' MySQL / SQLite
        ' The type number is part of the file name, so each case writes its own book.
        Dim wBookPath As String = ordersBook("dd_excel_define_" & CInt(iType) & ".xlsx", iType)

        ' The lambda edits the settings ByRef. Dbtype Excel together with ExcelDefinePath and
        ' ExcelDefineType makes the workbook the source, and ExcelDbtype selects which database's
        ' DDL the checks below expect.
        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = EnmDB.Excel
                                             s.ExcelDefinePath = wBookPath
                                             s.ExcelDefineType = iType
                                             s.ExcelDbtype = iDbWeb
                                             s.OutHTML = True
                                             s.OutEXCEL = True
                                         End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        Assert.Contains("item_name", loadOutXml("tablexml", "T_ITEM.xml").OuterXml)
        ' The logical name from the sheet, 商品, has to reach commoninfo.xml as objname.
        Assert.Contains("<objname>商品</objname>", loadOutXml("commonxml", "commoninfo.xml").OuterXml)
        Assert.Contains("order_id", loadOutXml("tablexml", "T_ORDER.xml").OuterXml)
        ' Upper-casing keeps the check independent of how the DDL spells keywords and table names.
        Assert.Contains("CREATE TABLE", readLatestDDL().ToUpper)
        Assert.Contains("T_ITEM", readLatestDDL().ToUpper)
        Using wOut As New XLWorkbook(Path.Combine(outPath("excel"), "DatabaseDefine.xlsx"))
            ' Sheet names in the output book are compared upper-case, so T_ORDER matches in either
            ' case.
            Assert.Contains(wOut.Worksheets, Function(w) w.Name.ToUpper = "T_ORDER")
        End Using
        If iDbWeb = EnmDBWeb.SQLite Then
            ' SQLite の CREATE TABLE は列から組み立てられ、SQLite がそのまま実行できる
            Dim wDir As String = Directory.GetDirectories(outPath("ddl")).OrderBy(Function(d) d).Last()
            ' An in-memory database lets the generated DDL run without creating any file.
            Using wCon As New System.Data.SQLite.SQLiteConnection("Data Source=:memory:")
                wCon.Open()
                Using wCmd As New System.Data.SQLite.SQLiteCommand(File.ReadAllText(Directory.GetFiles(wDir, "*CREATE_TABLE*").Single()), wCon)
                    wCmd.ExecuteNonQuery()
                    wCmd.CommandText = "SELECT group_concat(name || ':' || ""notnull"" || ':' || pk || ':' || ifnull(dflt_value, ''), ',') FROM pragma_table_info('T_ITEM')"
                    ' Each column becomes name:notnull:pk:default. item_id (NotNull "Yes", PK "1")
                    ' gives "item_id:1:1:", and price (both empty, default "0") gives
                    ' "price:0:0:0".
                    Assert.Equal("item_id:1:1:,item_name:1:0:,price:0:0:0", wCmd.ExecuteScalar())
                End Using
            End Using
        End If
    End Sub

    <Fact>
    Public Sub Execute_ExcelDefineWithChecks_ReportsMissingIdAndDuplicate()
        ' T_BAD rows 7 to 10 hold "code", an empty ID, "code" again and another empty ID. T_OTHER
        ' declares code as VARCHAR(10), against INT in T_BAD, and has two rows with empty names.
        Dim wBookPath As String = writeDefineBook("dd_excel_define_check.xlsx", EnmInExcel.A4H,
            defSheet("T_BAD", "不正", {"コード", "code", "INT", "Yes", "1"}, {"名称", "", "VARCHAR(10)", "", ""}, {"コード2", "code", "INT", "", ""}, {"名称2", "", "VARCHAR(10)", "", ""}),
            defSheet("T_OTHER", "別", {"コード", "code", "VARCHAR(10)", "Yes", "1"}, {"", "b_memo1", "TEXT", "", ""}, {"", "b_memo2", "TEXT", "", ""}))

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = EnmDB.Excel
                                             s.ExcelDefinePath = wBookPath
                                             s.ExcelDefineType = EnmInExcel.A4H
                                             s.ExcelDbtype = EnmDBWeb.MySQL
                                             s.ExcelDefineCheckSw = True
                                             s.ExcelDefineBetweenSheetCheckSw = True
                                         End Sub)

        ' With warnings, the result message starts with 警告があります instead of being the completion
        ' message.
        Assert.StartsWith("警告があります", wMsg)
        Dim wLog As String = latestLog()
        ' C8 is the ID cell of the T_BAD row whose ID is empty.
        Assert.Contains("必須 : T_BAD_sheet!C8", wLog)
        ' The two "code" rows are rows 7 and 9, and the log entry checked here names C7.
        Assert.Contains("同一Idカラム : T_BAD_sheet!C7", wLog)
        ' code is INT on T_BAD_sheet but VARCHAR(10) on T_OTHER_sheet.
        Assert.Contains("同一Id.データタイプ違い", wLog)
        ' 空の ID 同士・空の名前同士は重複としない
        Assert.DoesNotContain("同一Idカラム : T_BAD_sheet!C8", wLog)
        Assert.DoesNotContain("同一名カラム", wLog)
        ' Warnings do not stop output: T_BAD.xml is still written with its code column.
        Assert.Contains("code", loadOutXml("tablexml", "T_BAD.xml").OuterXml)
    End Sub

    <Fact>
    Public Sub Execute_SQLiteWithAddExcel_AddsWorkbookTables()
        ' The database has one table of its own, and the A4縦 workbook adds T_ORDER and T_ITEM
        ' beside it.
        Dim wDbPath As String = creSQLite("dd_add_excel_test.db", "CREATE TABLE customer (id INTEGER PRIMARY KEY, name TEXT NOT NULL);")
        Dim wBookPath As String = ordersBook("dd_add_excel.xlsx", EnmInExcel.A4V)

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = EnmDB.SQLite
                                             s.SQLitePath = wDbPath
                                             s.AddExcelDefineSw = True
                                             s.AddExcelDefinePath = wBookPath
                                             s.AddExcelDefineType = EnmInExcel.A4V
                                         End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        ' The output file name is the upper-cased table name even though the table was created as
        ' customer.
        Assert.Contains("name", loadOutXml("tablexml", "CUSTOMER.xml").OuterXml)
        Assert.Contains("price", loadOutXml("tablexml", "T_ITEM.xml").OuterXml)
        Dim wCommon As String = loadOutXml("commonxml", "commoninfo.xml").OuterXml
        Assert.Contains("customer", wCommon)
        Assert.Contains("T_ORDER", wCommon)
        ' 追加したテーブルは列から、SQLite のテーブルはファイルの文のまま CREATE TABLE になる
        Dim wDDL As String = readLatestDDL()
        Assert.Contains("CREATE TABLE T_ITEM", wDDL)
        Assert.Contains("CREATE TABLE customer (id INTEGER PRIMARY KEY, name TEXT NOT NULL)", wDDL)
    End Sub

    <Fact>
    Public Sub ExcelDefineJudge_AcceptsDefinitionBook_RejectsBookWithoutDefinitionSheet()
        getMain()
        Dim wSettings As TypSettings = getSettingsXML()
        wSettings.Dbtype = EnmDB.Excel
        wSettings.ExcelDefineType = EnmInExcel.A5M2
        wSettings.ExcelDefinePath = ordersBook("dd_excel_judge.xlsx", EnmInExcel.A5M2)
        ' The orders book in the A5M2 layout has two table sheets after COVER, and the judge
        ' accepts it.
        Assert.True(excelDefineJudge(wSettings))
        wSettings.ExcelDefinePath = writeDefineBook("dd_excel_judge_empty.xlsx", EnmInExcel.A5M2)
        ' A book whose only sheet is COVER has no definition sheet and is rejected.
        Assert.False(excelDefineJudge(wSettings))
    End Sub

End Class
