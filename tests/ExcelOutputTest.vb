' Excel 出力（定義書ブック）と補助情報ブック（excel\DatabaseDefineSubInfo.xlsx）の読込・書戻し
Imports ClosedXML.Excel

''' <summary>
''' Each test generates from a small SQLite database and reads the resulting DatabaseDefine.xlsx
''' back with ClosedXML. The sub-info tests also edit DatabaseDefineSubInfo.xlsx before the run and
''' check it afterwards.
''' </summary>
Public Class ExcelOutputTest

    <Fact>
    Public Sub Execute_ExcelOn_WritesCoverListAndTableSheets()
        ' orders has three columns, and its memo column has a text default that the table sheet
        ' must show.
        Dim wDbPath As String = creSQLite("dd_excel_out.db",
            "CREATE TABLE customer (id INTEGER PRIMARY KEY, name TEXT NOT NULL);" &
            "CREATE TABLE orders (order_no INTEGER PRIMARY KEY, customer_id INTEGER, memo TEXT DEFAULT 'x');")
        getMain()
        Dim wOut As String = Path.Combine(outPath("excel"), "DatabaseDefine.xlsx")
        ' Removing the old output makes sure every assertion reads the book this run writes.
        File.Delete(wOut)

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = EnmDB.SQLite
                                             s.SQLitePath = wDbPath
                                             s.OutEXCEL = True
                                             ' Paper A4V_1 is what the portrait assertion on COVER
                                             ' checks.
                                             s.OutPaper = EnmPaperSize.A4V_1
                                             s.OutVersionT = "1.2"
                                             s.OutCreDate = "2024/01/02"
                                             ' With OutCreDateNow off, the fixed OutCreDate text
                                             ' is expected on the cover.
                                             s.OutCreDateNow = False
                                         End Sub)

        Assert.Equal("処理が完了しました", wMsg)
        Using wBook As New XLWorkbook(wOut)
            ' Sheets come in this order: COVER, LIST, then one per table in the order customer,
            ' orders. Names are compared upper-case.
            Assert.Equal({"COVER", "LIST", "CUSTOMER", "ORDERS"}, wBook.Worksheets.Select(Function(s) s.Name.ToUpper).ToArray())
            Dim wCover As IXLWorksheet = wBook.Worksheet("COVER")
            ' VERSION and CREATED_DATE are named ranges on COVER, and the first cell of each holds
            ' the label and the value together.
            Assert.Equal("バージョン：1.2", wCover.Range("VERSION").FirstCell.GetString())
            Assert.Equal("作成日：2024/01/02", wCover.Range("CREATED_DATE").FirstCell.GetString())
            Assert.Equal(XLPageOrientation.Portrait, wCover.PageSetup.PageOrientation)

            Dim wList As IXLWorksheet = wBook.Worksheet("LIST")
            ' LIST rows 3 and 4 hold the table names in column C. Each name links to cell A1 of
            ' its sheet with the sheet name quoted, e.g. 'orders'!A1 for a sheet named orders.
            For Each wPair In {({3, "CUSTOMER"}), ({4, "ORDERS"})}
                Dim wCell As IXLCell = wList.Cell(CInt(wPair(0)), "C")
                Assert.Equal(wPair(1), wCell.GetString().ToUpper)
                Assert.True(wCell.HasHyperlink)
                Assert.Equal("'" & wCell.GetString() & "'!A1", wCell.Hyperlink.InternalAddress)
            Next
            ' Only two tables exist, so row 5 stays empty.
            Assert.True(wList.Cell(5, "C").IsEmpty)

            ' The sheet is looked up by the name written in LIST, so the test does not depend on
            ' the case of that name.
            Dim wTable As IXLWorksheet = wBook.Worksheet(wList.Cell(4, "C").GetString())
            Assert.Equal("ORDERS", wTable.Cell("B3").GetString().ToUpper)
            ' Column rows start at row 7 in table order: order_no in C7, customer_id in C8 and
            ' memo in C9, so C10 is empty.
            Assert.Equal("ORDER_NO", wTable.Cell("C7").GetString().ToUpper)
            Assert.Equal("MEMO", wTable.Cell("C9").GetString().ToUpper)
            ' Contains lets the default appear with or without its quotes.
            Assert.Contains("x", wTable.Cell("G9").GetString())
            Assert.True(wTable.Cell("C10").IsEmpty)
        End Using
    End Sub

    <Fact>
    Public Sub Execute_SubInfoWorkbook_ReachesOutputsAndGetsNewTables()
        getMain()
        ' pCurrentPath is concatenated directly, so it is expected to end with a separator.
        Dim wSubPath As String = pCurrentPath & "excel" & Path.DirectorySeparatorChar & "DatabaseDefineSubInfo.xlsx"
        File.Delete(wSubPath)
        ' The book is opened right after being deleted, so this step relies on AppSettings
        ' recreating it with its sheets.
        AppSettings(pCurrentPath)
        Using wBook As New XLWorkbook(wSubPath)
            ' Row 3 is the first data row. On table.csv, columns B to E hold the table ID, the
            ' logical name, the description and the group that LIST shows in column E.
            With wBook.Worksheet("table.csv")
                .Cell("B3").Value = "customer"
                .Cell("C3").Value = "顧客"
                .Cell("D3").Value = "顧客の一覧表"
                .Cell("E3").Value = "顧客系"
            End With
            ' table-col.csv is keyed by table and column: customer.name gets the logical name 氏名
            ' and the description 漢字の氏名.
            With wBook.Worksheet("table-col.csv")
                .Cell("B3").Value = "customer"
                .Cell("C3").Value = "name"
                .Cell("D3").Value = "氏名"
                .Cell("E3").Value = "漢字の氏名"
            End With
            ' col.csv is keyed by column ID alone, so invoice_no gets 請求番号 on the invoice sheet.
            With wBook.Worksheet("col.csv")
                .Cell("B3").Value = "invoice_no"
                .Cell("C3").Value = "請求番号"
            End With
            wBook.Save()
        End Using
        ' 他のプログラム（openpyxl など）で保存したブックと同じく、「なし」の塗りつぶしを種類なしで書く
        Using wDoc = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(wSubPath, True)
            ' Clearing PatternType on the first fill reproduces such a book, and disposing the
            ' document writes the change into the file.
            wDoc.WorkbookPart.WorkbookStylesPart.Stylesheet.Fills.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.PatternFill)().First().PatternType = Nothing
        End Using
        Dim wDbPath As String = creSQLite("dd_excel_sub.db",
            "CREATE TABLE customer (id INTEGER PRIMARY KEY, name TEXT NOT NULL);" &
            "CREATE TABLE invoice (invoice_no INTEGER PRIMARY KEY);")
        ' The backups are counted before the run so that exactly one new backup can be asserted.
        Dim wBackups As Integer = bakCount()

        Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                             s.Dbtype = EnmDB.SQLite
                                             s.SQLitePath = wDbPath
                                             s.OutEXCEL = True
                                             s.CreTableCsv = True
                                         End Sub, True)

        Assert.Equal("処理が完了しました", wMsg)
        Using wBook As New XLWorkbook(Path.Combine(outPath("excel"), "DatabaseDefine.xlsx"))
            Dim wList As IXLWorksheet = wBook.Worksheet("LIST")
            Assert.Equal("顧客", wList.Cell("B3").GetString())
            Assert.Equal("顧客系", wList.Cell("E3").GetString())
            Dim wSheet As IXLWorksheet = wBook.Worksheet(wList.Cell(3, "C").GetString())
            ' This run leaves OutPaper unset, and the table sheet is expected in landscape.
            Assert.Equal(XLPageOrientation.Landscape, wSheet.PageSetup.PageOrientation)
            Assert.Equal("顧客", wSheet.Cell("B2").GetString())
            Assert.Equal("顧客の一覧表", wSheet.Cell("B4").GetString())
            ' name is the second column of customer, so its row is 8, and H8 holds the column
            ' description.
            Assert.Equal("氏名", wSheet.Cell("B8").GetString())
            Assert.Equal("漢字の氏名", wSheet.Cell("H8").GetString())
            Assert.Equal("請求番号", wBook.Worksheet(wList.Cell(4, "C").GetString()).Cell("B7").GetString())
        End Using
        ' Joins every .html and .js file under the site folder, so the sub-info texts are found
        ' whichever page holds them.
        Dim wHtml As String = String.Join(vbLf, Directory.GetFiles(outPath("wwwdir"), "*", SearchOption.AllDirectories).
                                          Where(Function(f) f.EndsWith(".html") Or f.EndsWith(".js")).Select(Function(f) File.ReadAllText(f)))
        Assert.Contains("顧客の一覧表", wHtml)
        Assert.Contains("漢字の氏名", wHtml)
        Assert.Contains("顧客系", wHtml)

        ' 新しいテーブルは補助情報ブックに書き戻され、書き戻し前のブックはバックアップされる
        Using wBook As New XLWorkbook(wSubPath)
            ' Reads every used cell of column B, header rows included, upper-cased.
            Dim wIds As String() = wBook.Worksheet("table.csv").Column("B").CellsUsed().Select(Function(c) c.GetString().ToUpper).ToArray()
            Assert.Contains("INVOICE", wIds)
            ' The existing customer row keeps its description after write-back.
            Assert.Equal("顧客の一覧表", wBook.Worksheet("table.csv").Cell("D3").GetString())
            ' table-col.csv 追加がオフなら列は書き戻されない
            Assert.True(wBook.Worksheet("table-col.csv").Cell("B4").IsEmpty)
        End Using
        ' One write-back leaves exactly one more file in the backup folder.
        Assert.Equal(wBackups + 1, bakCount())
    End Sub

    <Fact>
    Public Sub Execute_SubInfoBackupNameTaken_GenerateCompletesWithoutWriteBack()
        ' 同じ秒のバックアップが既にあると書戻しは失敗するが、実行は最後まで進む
        Dim wDbPath As String = creSQLite("dd_excel_bak.db", "CREATE TABLE shipment (id INTEGER PRIMARY KEY);")
        getMain()
        ' This is the same folder that bakCount counts.
        Dim wDir As String = outPath(Path.Combine("backup", "databasedefinesubinfo"))
        Directory.CreateDirectory(wDir)
        Dim wTaken As New List(Of String)
        ' Creating empty files for the current second and the next 59 takes every backup name in
        ' that range. Only files the test created itself are listed, so Finally deletes nothing
        ' that existed before.
        For wSec As Integer = 0 To 59
            Dim wFile As String = Path.Combine(wDir, "DatabaseDefineSubInfo_" & Now.AddSeconds(wSec).ToString("yyyyMMdd_HHmmss") & ".xlsx")
            If Not File.Exists(wFile) Then
                File.WriteAllText(wFile, "")
                wTaken.Add(wFile)
            End If
        Next
        Try
            Dim wMsg As String = runGenerate(Sub(ByRef s As TypSettings)
                                                 s.Dbtype = EnmDB.SQLite
                                                 s.SQLitePath = wDbPath
                                                 s.OutEXCEL = True
                                             End Sub)

            Assert.Equal("処理が完了しました", wMsg)
            Using wBook As New XLWorkbook(pCurrentPath & "excel" & Path.DirectorySeparatorChar & "DatabaseDefineSubInfo.xlsx")
                ' B3 staying empty shows that the shipment table was not written back.
                Assert.True(wBook.Worksheet("table.csv").Cell("B3").IsEmpty)
            End Using
        Finally
            wTaken.ForEach(Sub(f) File.Delete(f))
        End Try
    End Sub

    Private Function bakCount() As Integer
        Dim wDir As String = outPath(Path.Combine("backup", "databasedefinesubinfo"))
        ' A missing backup folder counts as zero backups.
        Return If(Directory.Exists(wDir), Directory.GetFiles(wDir).Length, 0)
    End Function

End Class
