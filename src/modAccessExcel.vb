' Reads table definitions out of Excel definition workbooks through Excel interop, and also reads,
' checks, creates and rewrites a separate sub-information workbook. For definitions,
' getConnectionExcel and getAddExcelDefine call getExcelDefineTables. It opens the workbook,
' narrows the sheets with exclusionSheet and detailSheetJudge, turns each detail sheet into a
' keyed Collection with getSheetData, and logs per-sheet and cross-sheet warnings.
' getTableListExcel, getTableInfoExcel and getViewInfoExcel then read those Collections by the
' exact keys getSheetData wrote. The sub-information functions work on one sheet per row of
' clsSubInfo.CsvArray, with data from row 3, column B. Every function that starts Excel quits it
' and releases its interop objects on both its normal and error paths, most of them followed by
' forced garbage collection so the Excel process can end.
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Module modAccessExcel
    ''警告情報構造体
    Private Structure TypeWarnning
        ''' <summary>
        ''' One warning entry. WarnCd selects the label returned by getMessage. CellPosition and
        ''' RelatedCellPos hold a column letter plus a row number, such as C16, and
        ''' subAddress/subAddressR join them with the sheet name into an Excel-style address.
        ''' </summary>
        Dim WarnCd As enmImpWarnCode                    'メッセージコード
        Dim SheetName As String                         'シート名
        Dim Memo As String                              '関連
        Dim CellPosition As String                      'セル位置
        Dim RelatedSheet As String                      '関連シート
        Dim RelatedCellPos As String                    '関連セル
        Dim subAddress As String                        'シートアドレス
        Dim subAddressR As String                       'シートアドレス
        ''' <summary>
        ''' Built as sheet name, a space, then the numeric code. Warnings are logged in string order
        ''' of this key, so they group by sheet first and by code within a sheet.
        ''' </summary>
        Dim sSortKey As String                          'ソートキー

        ''' <summary>
        ''' メッセージ内容を取得
        ''' </summary>
        ''' <returns>string : メッセージ内容</returns>
        Function getMessage() As String
            ' A code without a matching case keeps this empty label.
            Dim ChkMessage As String = ""
            Select Case Me.WarnCd
                Case enmImpWarnCode.RequiredTbl
                    ChkMessage = "必須(テーブル)"
                Case enmImpWarnCode.CharTypeTbl
                    ChkMessage = "文字タイプ(英数_-以外)(テーブル)"
                Case enmImpWarnCode.Required
                    ChkMessage = "必須"
                Case enmImpWarnCode.CharType
                    ChkMessage = "文字タイプ(英数_-以外)"
                Case enmImpWarnCode.IdInSpace
                    ChkMessage = "Id.スペース含み"
                Case enmImpWarnCode.DuplicateCol
                    ChkMessage = "同一Idカラム"
                Case enmImpWarnCode.SameColName
                    ChkMessage = "同一名カラム"
                Case enmImpWarnCode.SameIdDiffNane
                    ChkMessage = "同一Id.カラム名違い"
                Case enmImpWarnCode.SameIdDiffDataType
                    ChkMessage = "同一Id.データタイプ違い"
            End Select

            Return ChkMessage
        End Function
    End Structure

    ''' <summary>
    ''' Describes the layout of one definition format. TableId, TableName, TagName and TableDesc are
    ''' single-cell addresses, and the Col fields are column letters. StartRow is the first detail
    ''' row, and MinCol to MaxCol bound the block that getSheetData reads in one call. An empty
    ''' address means the format has no such cell.
    ''' </summary>
    Private Structure TypCellInfo
        Dim TableId As String
        Dim TableName As String
        Dim SchemaId As String
        Dim TagName As String
        Dim TableDesc As String
        Dim StartRow As Long
        Dim ColNo As String
        Dim ColName As String
        Dim ColId As String
        Dim ColType As String
        Dim ColNull As String
        Dim ColPk As String
        Dim ColCode As String
        Dim ColDef As String
        Dim ColComment As String
        Dim MaxCol As String
        Dim MinCol As String
    End Structure

    ''' <summary>
    ''' メッセージコードENUM定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmImpWarnCode
        '定義エラー
        RequiredTbl = 0                                 '必須(テーブル)
        ''' <summary>
        ''' Members count up from RequiredTbl = 0. The number goes into sSortKey, so member order
        ''' decides the order of warnings within a sheet in the log.
        ''' </summary>
        CharTypeTbl                                     '文字タイプ(英数_-以外)(テーブル)
        Required                                        '必須
        CharType                                        '文字タイプ(英数_-以外)
        IdInSpace                                       'Id.スペース含み
        DuplicateCol                                    '同一Idカラム
        SameColName                                     '同一名カラム
        '取込エラー(warn)
        SameIdDiffNane
        SameIdDiffDataType
    End Enum

    ''' <summary>
    ''' シートの情報を取得
    ''' </summary>
    ''' <param name="iSheet">Sheet : 取得シート</param>
    ''' <param name="iExcelType">EnmInExcel : A5M2 or 秀丸マクロ</param>
    ''' <param name="iCellInfo">TypCellInfo : セル情報</param>
    ''' <param name="iLogPath">string : ログファイルパス</param>
    ''' <param name="oTableData">Collection(Out) : テーブル定義情報</param>
    ''' <param name="oWarnInfo">object(Out) : 警告情報</param>
    ''' <returns>True:正常終了 False:異常終了</returns>
    ''' <remarks></remarks>
    Private Function getSheetData(iSheet As Excel.Worksheet, iExcelType As EnmInExcel, iExcelDefineCheckSw As Boolean,
                                  iCellInfo As TypCellInfo, iLogPath As String, oTableData As Collection,
                                  ByRef oWarnInfo As Object) As Boolean
        ' Stays False when any step throws. The Catch logs the message, and oWarnInfo is then not
        ' assigned.
        getSheetData = False

        Try
            Dim sBgl As Long = 0                            '開始行
            Dim sRowC As Long = 0                           'カウンタ
            Dim sBglMax As Long = 0                        '開始行

            Dim sDetailMaxRow As Long = 0                   '最大行

            Dim WorkArray As Object = New Object() {}
            Dim AddRecord As Object = New Object(7) {}      'レコード設定用ワーク
            ' Stays an empty array and is stored under indexinfo, so a sheet read here carries no
            ' index data.
            Dim ColInfoList As Collection() = {}            'カラム情報
            Dim ColInfo As New Collection                   'カラム情報
            Dim ViewInfo As New Collection                  'ビュー情報

            ' Never changed, so every sheet is stored with an empty view formula.
            Dim ViewFormula = ""                             'ビュー定義
            ' A running 1-based detail number written to each row's no column.
            ' getExcelDefineTables reads it back as lColNo, and the sheet row is no + StartRow -
            ' 1.
            Dim sNo As Long = 1                             'No
            Dim IdBgl As Long = 0                           '開始行
            Dim AddDtl As DataRow                           'データロウ複製

            '警告情報用構造体
            Dim WarnRcd As TypeWarnning
            Dim WarnRcdList() As TypeWarnning = {}
            Dim WarnRcdCnt As Long = 0

            ' True when the view-source heading appears anywhere on the sheet. In that case, blank
            ' names and types are not reported as required.
            Dim ViewSrcF As Boolean = wordFindJudge(iSheet, "ビューのソース")
            Dim dtRow As DataRow
            Dim SameIdCnt As Long = 0
            Dim sSheetName As String = iSheet.Name
            Dim sTableId As String = ""
            Dim sTableInfo As New Collection
            ' The rows added below fill the no, name, id, type, null, pk, defval, comment and
            ' seqopt columns of this table.
            Dim newTable As DataTable = getInitTableData()
            Dim sCellValues As Object                       'セル内容配列

            ' The last detail row comes from a heading search or from the bottom of the sheet; see
            ' getDetailMaxRow.
            sDetailMaxRow = getDetailMaxRow(iSheet, iExcelType, iCellInfo)
            sBglMax = iCellInfo.StartRow
            ' One Range.Value call reads the whole block into a 1-based two-dimensional array
            ' (row, column) instead of one COM call per cell. Column indexes below count from
            ' MinCol, which is A in every listed layout, so index 2 is B (name), 3 is C (ID) and 4
            ' is D (type). Example: A5M2 with last row 20 reads A14:H20, which gives 7 array rows.
            sCellValues = iSheet.Range(iSheet.Range(iCellInfo.MinCol & sBglMax.ToString()), iSheet.Range(iCellInfo.MaxCol & sDetailMaxRow.ToString())).Value
            ' sBgl is the 1-based row within the block; the matching sheet row is sBgl + StartRow
            ' - 1.
            For sBgl = 1 To sCellValues.GetLength(0)
                If iExcelDefineCheckSw Then
                    ' SameIdCnt counts the stored rows already visited, so sBglMax + SameIdCnt is
                    ' the sheet row of the earlier row being compared.
                    SameIdCnt = 0
                    ' Compares the current row only against rows already added to newTable. Each
                    ' matching pair is reported once, from the later row, with the earlier row as
                    ' CellPosition. A blank ID or name is not compared.
                    For Each dtRow In newTable.Rows
                        ' Both the ID test and the name test run against every stored row. A row
                        ' that repeats both the ID and the name of an earlier row therefore gets
                        ' two warnings for that row.
                        If dtRow.Item("id") = Trim(sCellValues(sBgl, 3)) And Trim(sCellValues(sBgl, 3)) <> "" Then
                            WarnRcd.WarnCd = enmImpWarnCode.DuplicateCol
                            WarnRcd.SheetName = sSheetName
                            WarnRcd.Memo = CStr(dtRow.Item("id"))
                            ' Example: with StartRow 14, the third stored row (SameIdCnt 2)
                            ' clashing with the current fifth row (sBgl 5) gives CellPosition C16
                            ' and RelatedCellPos C18.
                            WarnRcd.CellPosition = iCellInfo.ColId & (sBglMax + SameIdCnt).ToString()
                            WarnRcd.RelatedSheet = sSheetName
                            WarnRcd.RelatedCellPos = iCellInfo.ColId & (sBgl + iCellInfo.StartRow - 1).ToString()
                            WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                            WarnRcd.subAddress = WarnRcd.SheetName & "!" & WarnRcd.CellPosition
                            WarnRcd.subAddressR = WarnRcd.RelatedSheet & "!" & WarnRcd.RelatedCellPos
                            ReDim Preserve WarnRcdList(WarnRcdCnt)
                            WarnRcdList(WarnRcdCnt) = WarnRcd
                            WarnRcdCnt += 1
                        End If
                        ' Same pairing as the ID test, but on the name column, with the earlier
                        ' row's name as Memo.
                        If dtRow.Item("name") = Trim(sCellValues(sBgl, 2)) And Trim(sCellValues(sBgl, 2)) <> "" Then
                            WarnRcd.WarnCd = enmImpWarnCode.SameColName
                            WarnRcd.SheetName = sSheetName
                            WarnRcd.Memo = CStr(dtRow.Item("name"))
                            WarnRcd.CellPosition = iCellInfo.ColName & (sBglMax + SameIdCnt).ToString()
                            WarnRcd.RelatedSheet = sSheetName
                            WarnRcd.RelatedCellPos = iCellInfo.ColName & (sBgl + iCellInfo.StartRow - 1).ToString()
                            WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                            WarnRcd.subAddress = WarnRcd.SheetName & "!" & WarnRcd.CellPosition
                            WarnRcd.subAddressR = WarnRcd.RelatedSheet & "!" & WarnRcd.RelatedCellPos
                            ReDim Preserve WarnRcdList(WarnRcdCnt)
                            WarnRcdList(WarnRcdCnt) = WarnRcd
                            WarnRcdCnt += 1
                        End If
                        SameIdCnt = SameIdCnt + 1
                    Next
                End If
                ' Each detail row becomes one DataRow. Every field set here gets a string, with
                ' blank cells stored as empty strings.
                AddDtl = newTable.NewRow()
                AddDtl.Item("no") = sNo.ToString()
                If (Trim(sCellValues(sBgl, 2)) <> "") Then
                    AddDtl.Item("name") = Trim(sCellValues(sBgl, 2))
                Else
                    AddDtl.Item("name") = ""
                End If
                If (Trim(sCellValues(sBgl, 3)) <> "") Then
                    AddDtl.Item("id") = Trim(sCellValues(sBgl, 3))
                Else
                    AddDtl.Item("id") = ""
                End If
                If (Trim(sCellValues(sBgl, 4)) <> "") Then
                    AddDtl.Item("type") = Trim(sCellValues(sBgl, 4))
                Else
                    AddDtl.Item("type") = ""
                End If
                ' A5M2 keeps nullability and the PK marker together in column 5 (E). A cell
                ' containing Yes is stored as null = No, and a cell containing (PK) sets pk = PK.
                ' Example: a cell reading Yes (PK) gives null No and pk PK, and an empty cell
                ' gives both as empty.
                If iExcelType = EnmInExcel.A5M2 Then
                    If Trim(Trim(sCellValues(sBgl, 5))).IndexOf("Yes") > -1 Then
                        AddDtl.Item("null") = "No"
                    Else
                        AddDtl.Item("null") = ""
                    End If
                Else
                    ' Other formats have a dedicated column 5 (E) for nullability. Any non-blank
                    ' text there becomes No, and a blank cell becomes empty.
                    If (Trim(sCellValues(sBgl, 5)) <> "") Then
                        AddDtl.Item("null") = Trim(sCellValues(sBgl, 5))
                        If AddDtl.Item("null") <> "" Then
                            AddDtl.Item("null") = "No"
                        Else
                            AddDtl.Item("null") = ""
                        End If
                    Else
                        AddDtl.Item("null") = ""
                    End If
                End If

                ' A5M2 has no separate PK column, so the default value is column 6 (F) and the
                ' comment is column 7 (G). The comment is stored without trimming, unlike the
                ' other fields.
                If iExcelType = EnmInExcel.A5M2 Then
                    If Trim(Trim(sCellValues(sBgl, 5))).IndexOf("(PK)") > -1 Then
                        AddDtl.Item("pk") = "PK"
                    Else
                        AddDtl.Item("pk") = ""
                    End If
                    If (Trim(sCellValues(sBgl, 6)) <> "") Then
                        AddDtl.Item("defval") = Trim(sCellValues(sBgl, 6))
                    Else
                        AddDtl.Item("defval") = ""
                    End If
                    If (Trim(sCellValues(sBgl, 7)) <> "") Then
                        AddDtl.Item("comment") = sCellValues(sBgl, 7)
                    Else
                        AddDtl.Item("comment") = ""
                    End If
                Else
                    ' Other formats: any non-blank text in column 6 (F) becomes PK. The default
                    ' value is column 7 (G), and the untrimmed comment is column 8 (H).
                    If (Trim(sCellValues(sBgl, 6)) <> "") Then
                        AddDtl.Item("pk") = Trim(sCellValues(sBgl, 6))
                        If Trim(AddDtl.Item("pk")) <> "" Then
                            AddDtl.Item("pk") = "PK"
                        Else
                            AddDtl.Item("pk") = ""
                        End If
                    Else
                        AddDtl.Item("pk") = ""
                    End If
                    If (Trim(sCellValues(sBgl, 7)) <> "") Then
                        AddDtl.Item("defval") = Trim(sCellValues(sBgl, 7))
                    Else
                        AddDtl.Item("defval") = ""
                    End If
                    If sCellValues(sBgl, 8) <> "" Then
                        AddDtl.Item("comment") = sCellValues(sBgl, 8)
                    Else
                        AddDtl.Item("comment") = ""
                    End If
                End If
                ' No sequence options are read from Excel, so this field is always empty.
                AddDtl.Item("seqopt") = ""
                ' The row is added before the single-row checks below, so the duplicate scan for
                ' every later row already includes it.
                newTable.Rows.Add(AddDtl)

                ' Single-row checks point at this row's own cell in the relevant column, with no
                ' related cell.
                If iExcelDefineCheckSw Then
                    ' A blank ID is reported as Required, with the name as Memo so the log still
                    ' identifies the row.
                    If AddDtl.Item("id") = "" Then
                        WarnRcd.WarnCd = enmImpWarnCode.Required
                        WarnRcd.SheetName = sSheetName            'シート名
                        WarnRcd.Memo = CStr(AddDtl.Item("name"))
                        WarnRcd.CellPosition = iCellInfo.ColId & (sBgl + iCellInfo.StartRow - 1).ToString()
                        WarnRcd.RelatedSheet = ""
                        WarnRcd.RelatedCellPos = ""
                        WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                        WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                        WarnRcd.subAddressR = ""
                        ReDim Preserve WarnRcdList(WarnRcdCnt)
                        WarnRcdList(WarnRcdCnt) = WarnRcd
                        WarnRcdCnt += 1
                    End If
                    ' An ID containing a space is reported as IdInSpace and is then not passed to
                    ' chkPhysicalId. One ID therefore gets at most one of these two warnings.
                    If InStr(CStr(AddDtl.Item("id")), " ") > 0 Then
                        WarnRcd.WarnCd = enmImpWarnCode.IdInSpace
                        WarnRcd.SheetName = sSheetName            'シート名
                        WarnRcd.Memo = CStr(AddDtl.Item("id"))
                        WarnRcd.CellPosition = iCellInfo.ColId & (sBgl + iCellInfo.StartRow - 1).ToString()
                        WarnRcd.RelatedSheet = ""
                        WarnRcd.RelatedCellPos = ""
                        WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                        WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                        WarnRcd.subAddressR = ""
                        ReDim Preserve WarnRcdList(WarnRcdCnt)
                        WarnRcdList(WarnRcdCnt) = WarnRcd
                        WarnRcdCnt += 1
                    Else
                        If chkPhysicalId(CStr(AddDtl.Item("id"))) = False Then
                            WarnRcd.WarnCd = enmImpWarnCode.CharType
                            WarnRcd.SheetName = sSheetName            'シート名
                            WarnRcd.Memo = CStr(AddDtl.Item("id"))
                            WarnRcd.CellPosition = iCellInfo.ColId & (sBgl + iCellInfo.StartRow - 1).ToString()
                            WarnRcd.RelatedSheet = ""
                            WarnRcd.RelatedCellPos = ""
                            WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                            WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                            WarnRcd.subAddressR = ""
                            ReDim Preserve WarnRcdList(WarnRcdCnt)
                            WarnRcdList(WarnRcdCnt) = WarnRcd
                            WarnRcdCnt += 1
                        End If
                    End If

                    If ViewSrcF = False Then
                        ' Each blank name or type produces its own Required warning, pointing at
                        ' the name column or the type column, with the ID as Memo.
                        If AddDtl.Item("name") = "" Then
                            WarnRcd.WarnCd = enmImpWarnCode.Required
                            WarnRcd.SheetName = sSheetName            'シート名
                            WarnRcd.Memo = CStr(AddDtl.Item("id"))
                            WarnRcd.CellPosition = iCellInfo.ColName & (sBgl + iCellInfo.StartRow - 1).ToString()
                            WarnRcd.RelatedSheet = ""
                            WarnRcd.RelatedCellPos = ""
                            WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                            WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                            WarnRcd.subAddressR = ""
                            ReDim Preserve WarnRcdList(WarnRcdCnt)
                            WarnRcdList(WarnRcdCnt) = WarnRcd
                            WarnRcdCnt += 1
                        End If
                        If AddDtl.Item("type") = "" Then
                            WarnRcd.WarnCd = enmImpWarnCode.Required
                            WarnRcd.SheetName = sSheetName            'シート名
                            WarnRcd.Memo = CStr(AddDtl.Item("id"))
                            WarnRcd.CellPosition = iCellInfo.ColType & (sBgl + iCellInfo.StartRow - 1).ToString()
                            WarnRcd.RelatedSheet = ""
                            WarnRcd.RelatedCellPos = ""
                            WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                            WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                            WarnRcd.subAddressR = ""
                            ReDim Preserve WarnRcdList(WarnRcdCnt)
                            WarnRcdList(WarnRcdCnt) = WarnRcd
                            WarnRcdCnt += 1
                        End If
                    End If
                End If
                sNo = sNo + 1
            Next

            ' Header cells are read by address through getCellValue. An empty address in the
            ' layout gives an empty value, so both A4 layouts always store an empty tag.
            sTableId = getCellValue(iSheet, iCellInfo.TableId)

            ' These keys are read elsewhere. getTableListExcel uses tableinfo/tableid, tablename,
            ' tblcomment and tag, plus objttypeno. getTableInfoExcel returns tableinfo,
            ' getViewInfoExcel uses viewinfo, and getExcelDefineTables reads tableinfo/tableinfo
            ' as the column DataTable. Renaming a key breaks those readers.
            sTableInfo.Add(sTableId, "tableid")
            sTableInfo.Add(getCellValue(iSheet, iCellInfo.TableName), "tablename")
            sTableInfo.Add(getCellValue(iSheet, iCellInfo.TableDesc), "tblcomment")
            sTableInfo.Add(getCellValue(iSheet, iCellInfo.TagName), "tag")
            sTableInfo.Add(newTable, "tableinfo")
            sTableInfo.Add("", "schema")
            oTableData.Add(sTableInfo, "tableinfo")
            oTableData.Add(ColInfoList, "indexinfo")
            ' Every sheet gets a view entry holding the table ID. viewusetablelist starts as an
            ' empty array and is replaced with a comma-joined string by getViewInfoExcel.
            ViewInfo.Add(sTableId, "viewid")
            ViewInfo.Add(ViewFormula, "viewformula")
            ViewInfo.Add("", "viewtag")
            ViewInfo.Add(New Object() {}, "viewusetablelist")
            oTableData.Add(ViewInfo, "viewinfo")
            ' Every sheet is tagged as a table, stored as the enum's number in text form.
            oTableData.Add(CStr(EnmDBObjectType.Table), "objttypeno")

            ' Assigned only when the whole read succeeds. It holds the collected warnings and is
            ' empty when checks are off or nothing failed.
            oWarnInfo = WarnRcdList

        Catch ex As Exception       'エラー処理
            ' Logged and returned as False. getExcelDefineTables then skips this sheet and sets
            ' its warning flag.
            writeLog(iLogPath, ex.Message, True)
            Exit Function
        End Try

        getSheetData = True
    End Function

    ''' <summary>
    ''' Excelシートのリストを取得
    ''' </summary>
    ''' <param name="iBook">Book : 対象Book(Excel)</param>
    ''' <param name="oSheetList">Collection : シートリスト</param>
    ''' <returns>boolean : True:終了状態正常</returns>
    ''' <remarks></remarks>
    Private Function getSheetList(iBook As Excel.Workbook, ByRef oSheetList() As String) As Boolean
        ' Appends each worksheet name to the caller's array in workbook order, growing the array
        ' one sheet at a time. On an exception it returns False with the names gathered so far.
        getSheetList = False

        Dim wSheets As Excel.Sheets = Nothing
        Dim wSheet As Excel.Worksheet = Nothing
        Dim wCount As Long = 0

        Try
            wSheets = iBook.Worksheets
            For Each wSheet In wSheets
                ReDim Preserve oSheetList(wCount)
                oSheetList(wCount) = wSheet.Name
                wCount += 1
            Next
        Catch ex As Exception
            Exit Function
        Finally
            ' Runs on both paths. It releases the last sheet reference left by the loop and the
            ' Sheets collection.
            releaseExcelObject(wSheet)
            releaseExcelObject(wSheets)
        End Try

        getSheetList = True
    End Function

    ''' <summary>
    ''' テーブル一覧を取得(Excel入力定義)
    ''' </summary>
    ''' <param name="iCon">Connection : 接続情報</param>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <param name="oTableList">DataTable : テーブルリスト(フォルダID, フォルダ名, テーブルID , 日本語名)</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function getTableListExcel(ByRef iCon As Object, iSettings As TypSettings, ByRef oTableList As DataTable) As Boolean
        ' Builds one list row per table Collection stored under iCon("Tables"). The table fields
        ' come from tableinfo, and schema, primary key, origin and existence columns get fixed
        ' empty or "0" values.
        Dim newTable As DataTable = getInitTableList()
        Dim sTables = iCon("Tables")
        For Each sTableData In sTables
            Dim newRow As DataRow = newTable.NewRow()
            newRow.Item("objid") = sTableData("tableinfo")("tableid")
            newRow.Item("objname") = sTableData("tableinfo")("tablename")
            newRow.Item("objcomment") = sTableData("tableinfo")("tblcomment")
            newRow.Item("tag") = sTableData("tableinfo")("tag")
            newRow.Item("schema") = ""
            ' objttypeno must be spelled exactly as getSheetData stores it.
            newRow.Item("objtypeno") = sTableData("objttypeno")
            newRow.Item("primarykeyid") = ""
            newRow.Item("addtableflg") = "0"
            newRow.Item("orgobjid") = ""
            newRow.Item("createddl") = ""
            newRow.Item("exist_idx") = "0"
            newRow.Item("exist_fk") = "0"
            newRow.Item("exist_tr") = "0"
            newTable.Rows.Add(newRow)
        Next
        ' Sorting through a DataView and ToTable returns a new table ordered by objid, whatever
        ' order the sheets were read in.
        Dim dv As New DataView(newTable)
        dv.Sort = "objid"
        oTableList = dv.ToTable

        ' Always returns True. A missing key in a stored Collection raises an exception to the
        ' caller instead.
        getTableListExcel = True
    End Function

    ''' <summary>
    ''' テーブル定義情報を取得
    ''' </summary>
    ''' <param name="iCon">Connection : 接続情報</param>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <param name="iTableH">DataRow : テーブルヘッダ情報(objid, schema, objname)</param>
    ''' <param name="oTableInfo">object : テーブル定義情報(OUT) -- 下記Collection // 取得できない場合は要素数０の配列を返す
    ''' ［Table情報］Collection : tableid, tablename, tblcomment, tblrows, tblcharset, tblcolltype, tblcomprise, 
    ''' 　　　　　　　　　　　　　 tag, DataTable(no, name, id, type, len, ot, null, pk, 
    '''                           囗defval, code, comment)
    ''' ［View情報］ViewFormula : ビュー定義(下記Collection)
    ''' 　　　　　　　Collection : viewid, viewformula, viewtag, viewformulaenc, viewcomment, 
    ''' 　　　　　　　　　　　　　 viewcreekb, viewmodkb, viewcredate, viewmoddate, viewcreuser, viewmoduser
    ''' </param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function getTableInfoExcel(ByRef iCon As Object, iSettings As TypSettings,
                                       iTableH As DataRow, ByRef oTableInfo As Object) As Boolean
        ' The row's objid is the key getExcelDefineTables used when storing the sheet, so the
        ' lookup goes straight to that sheet's tableinfo Collection. A key that isn't present
        ' throws an ArgumentException rather than returning False.
        Dim TableDef As Collection = iCon("Tables")(iTableH.Item("objid"))("tableinfo")
        ' The caller gets the stored Collection itself, so changes to it also change the loaded
        ' definitions.
        oTableInfo = TableDef
        getTableInfoExcel = True
    End Function

    ''' <summary>
    ''' ビュー定義情報を取得
    ''' </summary>
    ''' <param name="iCon">Connection : 接続情報</param>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <param name="iTableH">DataRow : テーブルヘッダ情報(objid, schema, objname)</param>
    ''' <param name="oViewInfo">Collection(OUT) : ビュー定義情報</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function getViewInfoExcel(ByRef iCon As Object, iSettings As TypSettings, iTableH As DataRow,
                                  iTableList As DataTable,
                                  ByRef oViewInfo As Collection) As Boolean
        Dim TableDef = iCon("Tables")
        Dim UseTableList() As String
        ' oViewInfo refers to the stored viewinfo Collection, so replacing viewusetablelist below
        ' also changes the stored definition.
        oViewInfo = TableDef(iTableH.Item("objid"))("viewinfo")

        ' The formula passed in is the one getSheetData stored, which is always empty for Excel
        ' sheets.
        UseTableList = getUseTables(iSettings, oViewInfo("viewformula"), iTableList)
        ' Remove followed by Add under the same key replaces the value. The list becomes one
        ' comma-separated string, for example T1 and T2 become "T1,T2". This also works on
        ' repeated calls, because the key always exists.
        oViewInfo.Remove("viewusetablelist")
        oViewInfo.Add(String.Join(",", UseTableList), "viewusetablelist")
        getViewInfoExcel = True
    End Function

    ''' <summary>
    ''' テーブル詳細の最終行を取得
    ''' </summary>
    ''' <param name="iSheet">Excel.Worksheet : 処理対象シート</param>
    ''' <param name="iExcelType">EnmInExcel : 定義書区分(AM5M2/Excel)</param>
    ''' <param name="iCellInfo">TypCellInfo : セルポジション情報</param>
    ''' <returns>最終行</returns>
    ''' <remarks></remarks>
    Private Function getDetailMaxRow(iSheet As Excel.Worksheet, iExcelType As EnmInExcel,
                                     iCellInfo As TypCellInfo) As Long
        ' Returns the larger of the last filled rows in the ID column and the name column, both
        ' found by moving up from a boundary row. A detail row with only one of the two filled
        ' still counts.
        getDetailMaxRow = 0

        Dim mFindRange As Object
        Dim sFindRow As String
        Dim sEndRow1 As Long
        Dim sEndRow2 As Long

        With iSheet
            ' A5M2 sheets end the column list at a heading, checked in this fixed order. The first
            ' heading found in that order wins, even if a later one appears higher on the sheet.
            If iExcelType = EnmInExcel.A5M2 Then
                mFindRange = .Cells.Find("ビューのソース")
                If mFindRange Is Nothing Then
                    mFindRange = .Cells.Find("インデックス情報")
                    If mFindRange Is Nothing Then
                        mFindRange = .Cells.Find("制約情報")
                        If mFindRange Is Nothing Then
                            mFindRange = .Cells.Find("外部キー情報")
                            If mFindRange Is Nothing Then
                                mFindRange = .Cells.Find("外部キー情報(PK側)")
                                If mFindRange Is Nothing Then
                                    mFindRange = .Cells.Find("トリガー情報")
                                    If mFindRange Is Nothing Then
                                        ' The sheet's last row is used when none of the headings is
                                        ' present.
                                        sFindRow = .Rows.Count
                                    Else
                                        sFindRow = mFindRange.row
                                    End If
                                Else
                                    sFindRow = mFindRange.row
                                End If
                            Else
                                sFindRow = mFindRange.row
                            End If
                        Else
                            sFindRow = mFindRange.row
                        End If
                    Else
                        sFindRow = mFindRange.row
                    End If
                Else
                    sFindRow = mFindRange.row
                End If
            Else
                ' Other formats have no closing heading, so the upward search starts from the
                ' sheet's last row.
                sFindRow = .Rows.Count
            End If

            ' sFindRow is text, so column letter plus row forms an address such as C40, and
            ' End(xlUp) moves upward from there to filled data. Example: with empty cells at row
            ' 40, a last ID at row 30 and a last name at row 32, the result is 32.
            sEndRow1 = .Range(iCellInfo.ColId & sFindRow).End(Excel.XlDirection.xlUp).Row
            sEndRow2 = .Range(iCellInfo.ColName & sFindRow).End(Excel.XlDirection.xlUp).Row
            If sEndRow2 < sEndRow1 Then
                sEndRow2 = sEndRow1
            End If
        End With

        getDetailMaxRow = sEndRow2

    End Function

    ''' <summary>
    ''' セル内容を取得
    ''' </summary>
    ''' <param name="iSheet">Excel.Worksheet : 処理対象シート</param>
    ''' <param name="iCellPos">string : セルポジション</param>
    ''' <returns>セル内容</returns>
    ''' <remarks></remarks>
    Private Function getCellValue(iSheet As Excel.Worksheet, iCellPos As String) As String
        ' An empty address returns empty without touching the sheet. Otherwise the displayed Text
        ' is trimmed, so numbers come back formatted as shown on screen.
        getCellValue = ""
        If iCellPos <> "" Then
            getCellValue = Trim(iSheet.Range(iCellPos).Text)
        End If
    End Function

    ''' <summary>
    ''' セルポジション情報を取得
    ''' </summary>
    ''' <param name="iExcelType">EnmInExcel : AM5M2 or excel</param>
    ''' <returns>セルポジション情報</returns>
    ''' <remarks></remarks>
    Private Function getCellInfo(iExcelType As EnmInExcel) As TypCellInfo
        ' Maps a definition format to its cell layout. A4H and A4V share one layout with details
        ' from row 7, and A5M2 places the header differently with details from row 14. Any other
        ' value leaves StartRow 0 and the header addresses unset.
        Dim oCellInfo As TypCellInfo

        Select Case iExcelType
            Case EnmInExcel.A4H
                oCellInfo.TableName = "B2"
                oCellInfo.TableId = "B3"
                oCellInfo.SchemaId = ""
                oCellInfo.TagName = ""
                oCellInfo.TableDesc = "B4"
                oCellInfo.StartRow = 7
                oCellInfo.ColNo = "A"
                oCellInfo.ColName = "B"
                oCellInfo.ColId = "C"
                oCellInfo.ColType = "D"
                oCellInfo.ColNull = "E"
                oCellInfo.ColPk = "F"
                oCellInfo.ColCode = ""
                oCellInfo.ColDef = "G"
                oCellInfo.ColComment = "H"
                oCellInfo.MinCol = "A"
                oCellInfo.MaxCol = "H"
            Case EnmInExcel.A4V
                oCellInfo.TableName = "B2"
                oCellInfo.TableId = "B3"
                oCellInfo.SchemaId = ""
                oCellInfo.TagName = ""
                oCellInfo.TableDesc = "B4"
                oCellInfo.StartRow = 7
                oCellInfo.ColNo = "A"
                oCellInfo.ColName = "B"
                oCellInfo.ColId = "C"
                oCellInfo.ColType = "D"
                oCellInfo.ColNull = "E"
                oCellInfo.ColPk = "F"
                oCellInfo.ColCode = ""
                oCellInfo.ColDef = "G"
                oCellInfo.ColComment = "H"
                oCellInfo.MinCol = "A"
                oCellInfo.MaxCol = "H"
            ' ColPk is empty because the A5M2 PK marker shares column E with nullability. MaxCol H
            ' still reaches one column past the comment column G.
            Case EnmInExcel.A5M2
                oCellInfo.TableName = "C5"
                oCellInfo.TableId = "C6"
                oCellInfo.SchemaId = ""
                oCellInfo.TagName = "F5"
                oCellInfo.TableDesc = "B8"
                oCellInfo.StartRow = 14
                oCellInfo.ColNo = "A"
                oCellInfo.ColName = "B"
                oCellInfo.ColId = "C"
                oCellInfo.ColType = "D"
                oCellInfo.ColNull = "E"
                oCellInfo.ColPk = ""
                oCellInfo.ColCode = ""
                oCellInfo.ColDef = "F"
                oCellInfo.ColComment = "G"
                oCellInfo.MinCol = "A"
                oCellInfo.MaxCol = "H"
            Case Else
                oCellInfo.ColNo = ""
                oCellInfo.ColName = ""
                oCellInfo.ColId = ""
                oCellInfo.ColType = ""
                oCellInfo.ColNull = ""
                oCellInfo.ColPk = ""
                oCellInfo.ColCode = ""
                oCellInfo.ColDef = ""
                oCellInfo.ColComment = ""
                oCellInfo.MinCol = ""
                oCellInfo.MaxCol = ""
        End Select

        getCellInfo = oCellInfo
    End Function

    ''' <summary>
    ''' シート間の定義内容チェック
    ''' </summary>
    ''' <param name="iTables">TypTableColInfo() : シート内容配列</param>
    ''' <param name="iLogPath">string : ログファイルパス</param>
    ''' <param name="iCellInfo">TypCellInfo : セルポジション情報</param>
    ''' <param name="oWarnInfo">object(Out) : 警告情報</param>
    ''' <returns>True:正常終了 / False:異常終了</returns>
    ''' <remarks></remarks>
    Private Function chkBetweenSheets(iTables() As TypTableColInfo, iLogPath As String, iCellInfo As TypCellInfo,
                                      ByRef oWarnInfo As Object) As Boolean
        ' Any runtime error jumps to L_ERR, which logs it. The function then returns False and
        ' leaves oWarnInfo unassigned.
        On Error GoTo L_ERR

        Dim WarnRcd As TypeWarnning
        Dim WarnRcdList() As TypeWarnning = {}
        Dim WarnRcdCnt As Long = 0

        Dim highLoop As Long                  '2重ループカウンタ
        Dim lowLoop As Long                   '2重ループカウンタ
        Dim cmpLoop As Long                   '2重ループカウンタ
        Dim tempId As String = ""             '一時ID保持
        Dim SameIdList() As TypTableColInfo = {} '同一ID配列
        Dim SameIdCnt As Long = 0                '同一ID件数

        ' tempId starts as "", so the first entry always takes the Else branch and opens the first
        ' group.
        ' 末尾の次(cmpLoop = Count)までまわし、最後のIDグループも閉じて比較する
        For cmpLoop = 0 To iTables.Count
            ' An entry joins the open group only when its ID equals the group's ID and is not
            ' blank, so each blank ID stays in a group of one and is never compared. AndAlso stops
            ' iTables(cmpLoop) from being read on the extra final pass.
            If cmpLoop < iTables.Count AndAlso (tempId = iTables(cmpLoop).sColId And iTables(cmpLoop).sColId <> "") Then  'Idブレイク判定
                ReDim Preserve SameIdList(SameIdCnt)
                SameIdList(SameIdCnt) = iTables(cmpLoop)
                SameIdCnt += 1
            Else
                '同一ID件数が2件以上ならば
                If SameIdList.Count > 1 Then
                    ' Each pair in the group is compared once, earlier entry against later. With
                    ' three entries the pairs are (0,1), (0,2) and (1,2).
                    For highLoop = 0 To SameIdList.Count - 2
                        For lowLoop = highLoop + 1 To SameIdList.Count - 1
                            'データタイプ違い
                            If SameIdList(highLoop).sColType <> SameIdList(lowLoop).sColType And
                                Trim(SameIdList(highLoop).sColType) <> "" And Trim(SameIdList(lowLoop).sColType) <> "" Then
                                ' A type difference is reported only when both types are
                                ' non-blank. The Memo shows the ID followed by both types.
                                WarnRcd.WarnCd = enmImpWarnCode.SameIdDiffDataType
                                WarnRcd.SheetName = SameIdList(highLoop).sSheetName                                                   'シート名
                                WarnRcd.Memo = SameIdList(highLoop).sColId & " : " & SameIdList(highLoop).sColType & " / " & SameIdList(lowLoop).sColType
                                ' lColNo is the detail number from getSheetData, so the sheet row
                                ' is lColNo + StartRow - 1. For example, no 3 with StartRow 7 is
                                ' row 9, which gives D9 in the A4 type column.
                                WarnRcd.CellPosition = iCellInfo.ColType & (SameIdList(highLoop).lColNo + iCellInfo.StartRow - 1).ToString()          '元セル位置
                                WarnRcd.RelatedSheet = SameIdList(lowLoop).sSheetName                                                'シート名
                                WarnRcd.RelatedCellPos = iCellInfo.ColType & (SameIdList(lowLoop).lColNo + iCellInfo.StartRow - 1).ToString()  '対象行
                                WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)                                                         'ソートキー 
                                WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                                WarnRcd.subAddressR = "'" & WarnRcd.RelatedSheet & "'!" & WarnRcd.RelatedCellPos
                                ReDim Preserve WarnRcdList(WarnRcdCnt)
                                WarnRcdList(WarnRcdCnt) = WarnRcd
                                WarnRcdCnt += 1
                            End If
                            ' A name difference follows the same rules as the type check, using
                            ' the name column. One pair can therefore produce both warnings.
                            If SameIdList(highLoop).sColName <> SameIdList(lowLoop).sColName And
                                Trim(SameIdList(highLoop).sColName) <> "" And Trim(SameIdList(lowLoop).sColName) <> "" Then
                                WarnRcd.WarnCd = enmImpWarnCode.SameIdDiffNane
                                WarnRcd.SheetName = SameIdList(highLoop).sSheetName                                                   'シート名
                                WarnRcd.Memo = SameIdList(highLoop).sColId & " : " & SameIdList(highLoop).sColName & " / " & SameIdList(lowLoop).sColName
                                WarnRcd.CellPosition = iCellInfo.ColName & (SameIdList(highLoop).lColNo + iCellInfo.StartRow - 1).ToString()          '元セル位置
                                WarnRcd.RelatedSheet = SameIdList(lowLoop).sSheetName                                                'シート名
                                WarnRcd.RelatedCellPos = iCellInfo.ColName & (SameIdList(lowLoop).lColNo + iCellInfo.StartRow - 1).ToString()  '対象行
                                WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)                                                         'ソートキー 
                                WarnRcd.subAddress = "'" & WarnRcd.SheetName & "'!" & WarnRcd.CellPosition
                                WarnRcd.subAddressR = "'" & WarnRcd.RelatedSheet & "'!" & WarnRcd.RelatedCellPos
                                ReDim Preserve WarnRcdList(WarnRcdCnt)
                                WarnRcdList(WarnRcdCnt) = WarnRcd
                                WarnRcdCnt += 1
                            End If
                        Next
                    Next
                End If

                ' The extra pass only closes the last group, and it stops here before reading past
                ' the array.
                If cmpLoop = iTables.Count Then Exit For
                ' Starts a new group with the current entry. ReDim Preserve to index 0 keeps only
                ' that element and drops the previous group.
                tempId = iTables(cmpLoop).sColId
                SameIdCnt = 0
                ReDim Preserve SameIdList(SameIdCnt)
                SameIdList(SameIdCnt) = iTables(cmpLoop)
                SameIdCnt += 1
            End If
        Next

        ' Holds every pairwise warning found; it is empty when no ID repeats.
        oWarnInfo = WarnRcdList

        chkBetweenSheets = True

        Exit Function

L_ERR:
        writeLog(iLogPath, "error : " & Err.Description, True)
    End Function

    ''' <summary>
    ''' 関係ないシートを除外する
    ''' </summary>
    ''' <param name="iSheets">除外前のシート情報</param>
    ''' <param name="iExclutionSheets">除外シート</param>
    ''' <param name="iFindWord">シート内で判定する検索文字</param>
    ''' <param name="oSheets">除外後のシート情報</param>
    ''' <returns>True:正常終了 / False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function exclusionSheet(iSheets As Object, iExclutionSheets As Object, iFindWord As Object, ByRef oSheets() As String) As Boolean
        ' Keeps sheet names in workbook order and drops only those in the user exclusion list. The
        ' match ignores case, so Memo matches MEMO.
        exclusionSheet = False

        Dim sCheck As Boolean = False
        Dim sSheetCnt As Integer = 0

        For Each sSheet In iSheets
            sCheck = False
            ' The fixed summary sheet names are not dropped here. They pass through to the output,
            ' and detailSheetJudge rejects them later.
            If sSheet = "COVER" Or sSheet = "LIST" Or sSheet = "ERRWARN" Or sSheet = "テーブル一覧" Or sSheet = "エンティティ一覧" Or sSheet = "サマリ" Then
                sCheck = False
            Else
                For Each sExcc In iExclutionSheets
                    If sSheet.ToLower = sExcc.ToLower Then
                        sCheck = True
                        Exit For
                    End If
                Next
            End If

            If sCheck = False Then
                ' When nothing passes, oSheets keeps whatever array the caller passed in.
                ReDim Preserve oSheets(sSheetCnt)
                oSheets(sSheetCnt) = sSheet
                sSheetCnt += 1
            End If
        Next

        ' Always True; there is no failure path.
        exclusionSheet = True

    End Function

    ''' <summary>
    ''' 詳細シート判定
    ''' </summary>
    ''' <param name="iSheet">判定対象シート</param>
    ''' <param name="iFindWord">シート内で判定する検索文字</param>
    ''' <param name="iExclusionSheets">対象外のシート一覧</param>
    ''' <returns>詳細シート判定結果(True:詳細シート/False:詳細シートではない)</returns>
    ''' <remarks></remarks>
    Public Function detailSheetJudge(iSheet As Object, iFindWord As Object, iExclusionSheets As Object) As Boolean

        Dim iWordCnt As Long = 0

        detailSheetJudge = False

        ' The fixed summary sheet names fall into an empty case, which leaves the count at 0 and
        ' the answer False.
        Select Case CStr(iSheet.Name)

            Case "COVER", "LIST", "ERRWARN", "テーブル一覧", "エンティティ一覧", "サマリ"
            Case Else
                'シート名が対象外シート名でなければ判定
                For Each sExc In iExclusionSheets
                    ' A case-insensitive match with the exclusion list returns False at once,
                    ' without searching the sheet.
                    If iSheet.Name.ToLower = sExc.ToLower Then
                        Exit Function
                    End If
                Next
                'シート内に詳細シート特有のフレーズがないかを判定
                For i As Integer = 0 To UBound(iFindWord)
                    If wordFindJudge(iSheet, iFindWord(i)) = True Then
                        iWordCnt += 1
                    End If
                Next
        End Select

        'シート内に特定のフレーズが　4 個所以上あれば詳細シート
        If iWordCnt > 3 Then
            ' Example: the A5M2 list has seven words, so any four present qualify; the general
            ' list has five, so four of five are needed.
            detailSheetJudge = True
        End If

    End Function

    ''' <summary>
    ''' シート内に特定の文字を検索する
    ''' </summary>
    ''' <param name="iSheet">検索対象のシート</param>
    ''' <param name="iWord">検索する文字</param>
    ''' <returns>True:存在する / False:存在しない</returns>
    ''' <remarks></remarks>
    Public Function wordFindJudge(iSheet As Object, iWord As String) As Boolean
        ' Cells.Find returns Nothing when no cell holds the word. Find options left out of the
        ' call follow Excel's last-used search settings, so a match may be part of a longer cell
        ' text.
        wordFindJudge = False

        If iSheet.Cells.Find(iWord) Is Nothing Then
            wordFindJudge = False
            Exit Function
        Else
            wordFindJudge = True
        End If

    End Function

    ''' <summary>
    ''' Excel定義有無の判定
    ''' </summary>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <returns>True:Excel定義あり / False:Excel定義なし</returns>
    ''' <remarks></remarks>
    Public Function excelDefineJudge(iSettings As TypSettings) As Boolean
        ' Errors jump to L_ERR, which closes the workbook without saving, releases objects and
        ' quits Excel. The result is then whatever was set before the error, which is False unless
        ' a detail sheet had already been found.
        On Error GoTo L_ERR

        excelDefineJudge = False

        Dim WorkBook As Excel.Workbook = Nothing
        Dim sBook As String
        ' New Excel.Application starts an Excel instance straight away, which is why the early
        ' return below still has to quit it.
        Dim ImpExcel As New Excel.Application
        Dim Books As Excel.Workbooks = Nothing
        Dim sSheets As Object

        Dim sSheet As Excel.Worksheet = Nothing
        Dim strParent As String = ""
        Dim ExcludeSheets As Object = {}
        Dim AejLogPath As String = ""
        Dim ExcelType As EnmInExcel
        ' These word lists are the same as those in getExcelDefineTables, so both functions agree
        ' on which sheets count as detail sheets.
        Dim sFindA5M2() As String = {"テーブル情報", "エンティティ情報", "論理テーブル名", "物理テーブル名", "論理名", "物理名", "カラム情報"}
        Dim sFindExcel() As String = {"テーブル定義書", "項目名", "初期値", "更新者", "説明"}
        Dim findWord() As String = {}
        Dim detailSheetCnt As Long = 0
        Dim sExcelDefinePath As String = ""
        Dim sExcludeSheetNames As String = ""

        ' The main Excel definition takes precedence over the additional one. When neither is in
        ' use, the answer is True without opening a workbook, and Excel is quit.
        If iSettings.Dbtype = EnmDB.EXCEL Or iSettings.AddExcelDefineSw = True Then
            If iSettings.Dbtype = EnmDB.EXCEL Then
                sExcelDefinePath = iSettings.ExcelDefinePath
                ' The format decides which word list detailSheetJudge counts.
                ExcelType = iSettings.ExcelDefineType
                If ExcelType = EnmInExcel.A5M2 Then
                    findWord = sFindA5M2
                Else
                    findWord = sFindExcel
                End If
            ElseIf iSettings.AddExcelDefineSw = True Then
                sExcelDefinePath = iSettings.AddExcelDefinePath
                ExcelType = iSettings.AddExcelDefineType
                If ExcelType = EnmInExcel.A5M2 Then
                    findWord = sFindA5M2
                Else
                    findWord = sFindExcel
                End If
            End If
        Else
            excelDefineJudge = True
            ImpExcel.Quit()
            releaseExcelObject(ImpExcel)
            Exit Function
        End If

        ' Suppresses Excel prompts while the workbook is open; alerts are restored before Quit on
        ' both paths.
        ImpExcel.DisplayAlerts = False

        Books = ImpExcel.Workbooks
        WorkBook = Books.Open(sExcelDefinePath)

        ' Builds the user exclusion list from the settings before any sheet is judged.
        Call creExclusionTables(iSettings, ExcludeSheets, sExcludeSheetNames)

        sSheets = WorkBook.Worksheets
        ' Stops at the first detail sheet found, so the workbook is scanned only as far as needed.
        For Each sSheet In sSheets
            If detailSheetJudge(sSheet, findWord, ExcludeSheets) Then
                detailSheetCnt += 1
            End If
            ' Each sheet reference is released inside the loop, not only at the end.
            releaseExcelObject(sSheet)
            If detailSheetCnt > 0 Then
                excelDefineJudge = True
                Exit For
            End If
        Next
        releaseExcelObject(sSheets)

        ' Close(False) discards any changes. The GC.Collect, WaitForPendingFinalizers, GC.Collect
        ' sequence finalizes leftover runtime callable wrappers so Excel can actually exit after
        ' Quit.
        WorkBook.Close(False)
        Books.Close()
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ImpExcel.DisplayAlerts = True
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        Exit Function

L_ERR:
        ' Each object may still be Nothing, depending on where the error occurred, so only opened
        ' objects are closed.
        If WorkBook IsNot Nothing Then
            WorkBook.Close(False)
        End If
        If Books IsNot Nothing Then
            Books.Close()
        End If

        releaseExcelObject(sSheet)
        releaseExcelObject(sSheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ImpExcel.DisplayAlerts = True
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

    End Function

    ''' <summary>
    ''' Excel定義書の接続情報を取得(Excel入力定義)
    ''' </summary>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <param name="conn">Collection(Out) : 接続情報(Tables : テーブルIDごとのシート情報, DBType : 出力DB)</param>
    ''' <param name="oVersion">string(Out) : バージョン</param>
    ''' <param name="oDBTypeName">string(Out) : DB種類名</param>
    ''' <param name="oWarnSw">boolean(Out) : 警告有無</param>
    ''' <param name="iLogPath">string : ログファイルパス</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function getConnectionExcel(iSettings As TypSettings, ByRef conn As Object, ByRef oVersion As String,
                                       ByRef oDBTypeName As String, ByRef oWarnSw As Boolean, iLogPath As String) As Boolean
        ' Reads the main definition workbook and wraps its tables, together with the output
        ' database type, in the conn Collection. getTableListExcel, getTableInfoExcel and
        ' getViewInfoExcel later receive that Collection as iCon.
        getConnectionExcel = False

        Dim sTables As New Collection                   'テーブル定義(テーブルIDごと)
        Dim sConn As New Collection                     '接続情報

        ' When reading fails, conn, oVersion and oDBTypeName are left untouched and False is
        ' returned.
        If Not getExcelDefineTables(iSettings, iSettings.ExcelDefinePath, iSettings.ExcelDefineType, iLogPath, sTables, oWarnSw) Then
            Exit Function
        End If

        sConn.Add(sTables, "Tables")
        sConn.Add(iSettings.ExcelDbtype, "DBType")
        conn = sConn
        ' An Excel source has no server version, so an empty string is returned.
        oVersion = ""
        oDBTypeName = getDBWebName(iSettings.ExcelDbtype)

        getConnectionExcel = True
    End Function

    ''' <summary>
    ''' 追加Excel定義書の取得
    ''' </summary>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <param name="excelAddTables">Collection(Out) : Tables : テーブルIDごとのシート情報, TableList : テーブルリスト(addtableflg "1")</param>
    ''' <param name="warnSw">boolean(Out) : 警告有無</param>
    ''' <param name="iLogPath">string : ログファイルパス</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function getAddExcelDefine(iSettings As TypSettings, ByRef excelAddTables As Collection, ByRef warnSw As Boolean,
                                      iLogPath As String) As Boolean
        ' Reads the additional definition workbook the same way as the main one, then adds a table
        ' list built from it.
        getAddExcelDefine = False

        Dim sTables As New Collection                   'テーブル定義(テーブルIDごと)
        Dim sAddTables As New Collection                '追加Excel定義情報
        Dim sTableList As DataTable = Nothing           'テーブルリスト

        If Not getExcelDefineTables(iSettings, iSettings.AddExcelDefinePath, iSettings.AddExcelDefineType, iLogPath, sTables, warnSw) Then
            Exit Function
        End If

        sAddTables.Add(sTables, "Tables")
        ' Reuses getTableListExcel on the added tables. The loop below then changes addtableflg
        ' from the 0 set there to 1, marking these rows as added tables.
        getTableListExcel(sAddTables, iSettings, sTableList)
        '追加テーブルとして読み込む
        For Each sRow As DataRow In sTableList.Rows
            sRow.Item("addtableflg") = "1"
        Next
        sAddTables.Add(sTableList, "TableList")
        excelAddTables = sAddTables

        getAddExcelDefine = True
    End Function

    ''' <summary>
    ''' Excel定義書の詳細シートを読み込む
    ''' </summary>
    ''' <param name="iSettings">TypSettings : 各種設定情報</param>
    ''' <param name="iExcelPath">string : Excel定義書パス</param>
    ''' <param name="iExcelType">EnmInExcel : 定義書区分(A4横/A4縦/A5M2)</param>
    ''' <param name="iLogPath">string : ログファイルパス</param>
    ''' <param name="oTables">Collection(Out) : テーブルIDごとのシート情報(getSheetData)</param>
    ''' <param name="oWarnSw">boolean(Out) : 警告有無</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Private Function getExcelDefineTables(iSettings As TypSettings, iExcelPath As String, iExcelType As EnmInExcel,
                                          iLogPath As String, oTables As Collection, ByRef oWarnSw As Boolean) As Boolean
        ' Stays False on an exception. The run then still ends in the Finally block, which closes
        ' the workbook and quits Excel.
        getExcelDefineTables = False

        Dim ImpExcel As New Excel.Application
        Dim Books As Excel.Workbooks = Nothing
        Dim WorkBook As Excel.Workbook = Nothing
        Dim sSheet As Excel.Worksheet = Nothing
        Dim sSheetList() As String = {}                 '全シート
        Dim sTargetSheets() As String = {}              '除外後シート
        Dim ExcludeSheets As Object = {}
        Dim sExcludeSheetNames As String = ""
        Dim sFindA5M2() As String = {"テーブル情報", "エンティティ情報", "論理テーブル名", "物理テーブル名", "論理名", "物理名", "カラム情報"}
        Dim sFindExcel() As String = {"テーブル定義書", "項目名", "初期値", "更新者", "説明"}
        ' Non-A5M2 formats use the general word list.
        Dim findWord() As String = sFindExcel
        ' One layout is used for every sheet of this workbook.
        Dim sCellInfo As TypCellInfo = getCellInfo(iExcelType)
        Dim sTableData As Collection                    'シート情報
        Dim sTableId As String
        Dim sWarnInfo As Object = Nothing
        Dim WarnRcd As TypeWarnning
        Dim WarnRcdList As New List(Of TypeWarnning)    '警告情報
        Dim ColInfo As TypTableColInfo
        Dim ColInfoList As New List(Of TypTableColInfo) '全シートのカラム情報

        If iExcelType = EnmInExcel.A5M2 Then
            findWord = sFindA5M2
        End If

        Try
            ImpExcel.DisplayAlerts = False
            Books = ImpExcel.Workbooks
            WorkBook = Books.Open(iExcelPath)

            ' The order matters: list all names, build the exclusion list, drop excluded names,
            ' then test the contents of each remaining sheet.
            getSheetList(WorkBook, sSheetList)
            Call creExclusionTables(iSettings, ExcludeSheets, sExcludeSheetNames)
            exclusionSheet(sSheetList, ExcludeSheets, findWord, sTargetSheets)

            For Each sSheetName As String In sTargetSheets
                ' Looked up by name for each sheet and released at the end of each iteration.
                sSheet = WorkBook.Worksheets(sSheetName)
                If detailSheetJudge(sSheet, findWord, ExcludeSheets) Then
                    sTableData = New Collection
                    ' The check switch is the main ExcelDefineCheckSw, including when the
                    ' additional workbook is read.
                    If getSheetData(sSheet, iExcelType, iSettings.ExcelDefineCheckSw, sCellInfo, iLogPath, sTableData, sWarnInfo) Then
                        ' sWarnInfo is the warning array getSheetData assigned; AddRange takes it
                        ' late-bound as a sequence of warnings.
                        WarnRcdList.AddRange(sWarnInfo)
                        sTableId = sTableData("tableinfo")("tableid")
                        'テーブルIDのないシートは取り込めないため、チェック指定がなくても警告する
                        If sTableId = "" Or (iSettings.ExcelDefineCheckSw And chkPhysicalId(sTableId) = False) Then
                            WarnRcd = New TypeWarnning
                            WarnRcd.WarnCd = If(sTableId = "", enmImpWarnCode.RequiredTbl, enmImpWarnCode.CharTypeTbl)
                            WarnRcd.SheetName = sSheetName
                            WarnRcd.Memo = sTableId
                            ' Only the table ID cell address is recorded, with no related cell.
                            WarnRcd.CellPosition = sCellInfo.TableId
                            WarnRcd.sSortKey = WarnRcd.SheetName & " " & CStr(WarnRcd.WarnCd)
                            WarnRcdList.Add(WarnRcd)
                        End If
                        If sTableId <> "" Then
                            ' The table ID is the Collection key, and sheets with a blank ID are
                            ' never stored. A second sheet with the same ID makes Add throw, and
                            ' the Catch below turns that into a False result.
                            oTables.Add(sTableData, sTableId)
                            'シート間チェック用のカラム情報
                            For Each sRow As DataRow In sTableData("tableinfo")("tableinfo").Rows
                                ColInfo = New TypTableColInfo
                                ColInfo.sSheetName = sSheetName
                                ColInfo.sTableId = sTableId
                                ' sSortKey is the column ID alone, so chkBetweenSheets can group
                                ' columns across sheets; lColNo is the detail number used to
                                ' locate the row.
                                ColInfo.sColId = sRow.Item("id")
                                ColInfo.sColName = sRow.Item("name")
                                ColInfo.sColType = sRow.Item("type")
                                ColInfo.sSortKey = ColInfo.sColId
                                ColInfo.lColNo = CLng(sRow.Item("no"))
                                ColInfoList.Add(ColInfo)
                            Next
                        End If
                    Else
                        ' A sheet whose reading failed is skipped, and the whole run is flagged as
                        ' having warnings.
                        oWarnSw = True
                    End If
                End If
                releaseExcelObject(sSheet)
            Next

            ' chkBetweenSheets は同一IDが隣り合う並びを前提とする
            If iSettings.ExcelDefineBetweenSheetCheckSw Then
                ' OrderBy is stable, so entries with the same ID keep sheet reading order, and the
                ' earlier sheet becomes the source cell of each warning.
                If chkBetweenSheets(ColInfoList.OrderBy(Function(c) c.sSortKey).ToArray(), iLogPath, sCellInfo, sWarnInfo) Then
                    WarnRcdList.AddRange(sWarnInfo)
                End If
            End If

            '警告をログに出力(シート、コード順)
            For Each WarnRcd In WarnRcdList.OrderBy(Function(w) w.sSortKey)
                ' Each log line is the label, sheet!cell, an optional related sheet!cell, then
                ' Memo. For example: "  warning : label : Sheet1!C16 / Sheet1!C18 : USER_ID".
                writeLog(iLogPath, "  warning : " & WarnRcd.getMessage() & " : " & WarnRcd.SheetName & "!" & WarnRcd.CellPosition &
                         If(WarnRcd.RelatedSheet <> "", " / " & WarnRcd.RelatedSheet & "!" & WarnRcd.RelatedCellPos, "") &
                         " : " & WarnRcd.Memo, True)
                ' Any logged warning sets the flag, but the function still returns True.
                oWarnSw = True
            Next

            getExcelDefineTables = True

        Catch ex As Exception       'エラー処理
            ' An exception anywhere in the loop returns False, with the tables added so far left
            ' in oTables.
            writeLog(iLogPath, "excel define read exception : " & ex.Message, True)
            oWarnSw = True
        Finally
            ' Runs on both paths. It closes without saving, restores alerts, quits Excel and
            ' forces garbage collection so the Excel process can end.
            releaseExcelObject(sSheet)
            If WorkBook IsNot Nothing Then
                WorkBook.Close(False)
            End If
            If Books IsNot Nothing Then
                Books.Close()
            End If
            releaseExcelObject(WorkBook)
            releaseExcelObject(Books)
            ImpExcel.DisplayAlerts = True
            ImpExcel.Quit()
            releaseExcelObject(ImpExcel)
            GC.Collect()    'ガベージコレクション
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Try
    End Function

#Region "副情報出力用関数"

    ''' <summary>
    ''' 副情報ファイル(Excel)を読み込み、データタイプごとのCollectionを返却
    ''' </summary>
    ''' <param name="iSubInfoExcelPath">副情報Excelパス</param>
    ''' <returns>データタイプごとのCollection</returns>
    ''' <remarks></remarks>
    Public Function getSubInfoExcel(iSubInfoExcelPath As String) As Collection
        ' Returns one entry for each CsvArray sheet that getSubInfoSheet read, keyed by sheet
        ' name. Nothing is returned on failure, because L_ERR rethrows.
        On Error GoTo L_ERR

        Dim ImpExcel As Excel.Application = New Excel.Application
        Dim Books As Excel.Workbooks
        Dim Book As Excel.Workbook
        Dim sSheets As Object
        Dim sSheet As Excel.Worksheet
        Dim sSheetData As New Collection
        Dim sData As Object
        Dim iCnt As Long = 0

        ImpExcel.DisplayAlerts = False
        Books = ImpExcel.Workbooks
        Book = Books.Open(iSubInfoExcelPath)
        sSheets = Book.Worksheets

        ' UBound on the two-dimensional CsvArray gives its last row index. Column 0 holds the
        ' sheet name and column 1 the number of data columns.
        For iCnt = 0 To UBound(clsSubInfo.CsvArray)
            ' Looked up by name. A name not in the workbook raises an error, which goes on to the
            ' caller after the workbook is closed and Excel is quit.
            sSheet = Book.Worksheets(clsSubInfo.CsvArray(iCnt, 0))
            sData = Nothing
            ' Each sheet's rows are stored under its own sheet name, so callers look them up by
            ' the same names as in CsvArray.
            If getSubInfoSheet(sSheet, clsSubInfo.CsvArray(iCnt, 1), sData) Then
                sSheetData.Add(sData, clsSubInfo.CsvArray(iCnt, 0))
            End If
            releaseExcelObject(sSheet)
        Next

        releaseExcelObject(sSheets)
        Book.Close(False)
        Books.Close()
        releaseExcelObject(Book)
        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()
        releaseExcelObject(Books)
        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()
        ImpExcel.DisplayAlerts = True
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()

        getSubInfoExcel = sSheetData
        Exit Function

L_ERR:          'エラー処理（ブックを閉じ、Excel を終了してから呼び出し元へエラーを返す）
        ' The exception is captured before the cleanup calls, so the error the caller receives is
        ' the one that caused the jump.
        Dim wErr As Exception = Err.GetException()
        If Not Book Is Nothing Then Book.Close(False)
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        Throw wErr
    End Function

    ''' <summary>
    ''' シートを読み込み、List(string)を返却
    ''' </summary>
    ''' <param name="iSheet">判定対象シート</param>
    ''' <param name="iColCnt">読込み列数</param>
    ''' <param name="oArrData">読込みデータ配列(String())</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSubInfoSheet(iSheet As Excel.Worksheet, iColCnt As Long, ByRef oArrData As Object) As Boolean
        ' Reads a block that starts at row 3, column B (2) and is iColCnt columns wide, into a
        ' jagged array with one string array per row. Index 0 is sheet row 3. Example: iColCnt 4
        ' and last row 5 give three rows holding cells B to E.
        getSubInfoSheet = False

        Dim sRowCnt As Long
        Dim sColCnt As Long
        Dim sLastRow As Long
        Dim sDatas As String()() = {}

        ' The last row is the lowest filled row in any scanned column. Below row 3 the loop
        ' doesn't run, and an empty array is returned.
        sLastRow = getSheetMaxRow(iSheet, 2, iColCnt)       'データ範囲の最終行取得

        For sRowCnt = 3 To sLastRow
            ' Preserve grows the outer array, and the inner ReDim then allocates this row's string
            ' array.
            ReDim Preserve sDatas(sRowCnt - 3)
            ReDim sDatas(sRowCnt - 3)(iColCnt - 1)
            For sColCnt = 2 To iColCnt + 2 - 1
                ' Uses each cell's displayed Text, trimmed, with one COM call per cell.
                sDatas(sRowCnt - 3)(sColCnt - 2) = iSheet.Cells(sRowCnt, sColCnt).Text.Trim
            Next
        Next

        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()

        oArrData = sDatas
        getSubInfoSheet = True
    End Function

    ''' <summary>
    ''' シートの最終行を取得
    ''' </summary>
    ''' <param name="iSheet">Excel.Worksheet : 処理対象シート</param>
    ''' <param name="iStartCol">開始列</param>
    ''' <param name="iColCnt">処理対象列数</param>
    ''' <returns>Long : 最終行</returns>
    ''' <remarks></remarks>
    Private Function getSheetMaxRow(iSheet As Excel.Worksheet, iStartCol As Long, iColCnt As Long) As Long
        ' Scans columns iStartCol through iStartCol + iColCnt inclusive; for 2 and 4 that is
        ' columns 2 to 6 (B to F). It returns the largest last-filled row. An empty column
        ' contributes 1, because End(xlUp) from the bottom stops at row 1.
        getSheetMaxRow = 0

        Dim sMaxRowCol As Long = 0
        Dim sMaxRow As Long = 0
        Dim I As Long = 0

        For I = iStartCol To iStartCol + iColCnt
            sMaxRowCol = CLng(iSheet.Cells(iSheet.Rows.Count, I).End(Excel.XlDirection.xlUp).Row) '列ごとのデータ入力範囲の最下行
            If sMaxRow < sMaxRowCol Then
                sMaxRow = sMaxRowCol
            End If
        Next

        getSheetMaxRow = sMaxRow
    End Function

    ''' <summary>
    ''' excel定義明細のバージョンチェック
    ''' </summary>
    ''' <returns>Applicationのバージョン</returns>
    ''' <remarks>返却値が　BLANK の場合、対象外ファイルであると判定する</remarks>
    Public Function chkExcelSubInfoSheetVersion() As String

        ' On error, L_ERR closes the workbook without saving, releases everything and quits Excel,
        ' returning the empty string set at the start.
        On Error GoTo L_ERR
        chkExcelSubInfoSheetVersion = ""

        Dim ImpExcel As New Excel.Application
        Dim Books As Excel.Workbooks = Nothing
        Dim BookWorksheets As Excel.Sheets = Nothing

        Dim WorkBook As Excel.Workbook = Nothing

        Dim sSheet As Excel.Worksheet = Nothing

        Dim sf_name As String = modTableDefine.getExcelSubFileName(True, True, False, True)  'ファイル取得
        Dim sCsvTable As String
        Dim sSheetFlg As Boolean
        Dim sAppVersion As String = ""
        Dim iCount As Integer
        Dim I As Object

        ' When the sub-information file is missing, AppSettings is called with the current path
        ' before the workbook is opened.
        If File.Exists(sf_name) = False Then    'ファイル存在確認 IF
            Call modTableDefine.AppSettings(pCurrentPath)
        End If

        Books = ImpExcel.Workbooks
        WorkBook = Books.Open(sf_name)
        BookWorksheets = WorkBook.Worksheets

        ' Checks the first C_CSV_FILE_CNT sheet names from CsvArray. The D1 value of each sheet
        ' found becomes the candidate version.
        For I = 0 To C_CSV_FILE_CNT - 1
            sCsvTable = clsSubInfo.CsvArray(I, 0)
            sSheetFlg = False
            ' Worksheets are indexed from 1 here. A name that isn't found leaves the candidate
            ' from the previous sheet in place.
            For iCount = 1 To BookWorksheets.Count
                If BookWorksheets.Item(iCount).Name = sCsvTable Then
                    sSheetFlg = True
                    sSheet = BookWorksheets.Item(sCsvTable)
                    Exit For
                End If
            Next
            'TABLEが　TRUE　なら　iCount　はシートの番号
            If sSheetFlg = True Then
                sAppVersion = CStr(sSheet.Range("D1").Value)
                ' Stops at the first sheet found whose D1 differs from the fixed expected string,
                ' and returns that value. If every sheet found matches, the expected string is
                ' returned, and if none is found the result stays empty.
                If sAppVersion <> "i250401" Then
                    Exit For
                End If
            End If
        Next

        releaseExcelObject(BookWorksheets)
        WorkBook.Close()
        releaseExcelObject(sSheet)
        releaseExcelObject(BookWorksheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)

        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)

        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ' Returns here so the normal path never falls into the error cleanup below.
        Return sAppVersion


L_ERR:          'エラー処理
        If Not WorkBook Is Nothing Then WorkBook.Close(False)
        releaseExcelObject(sSheet)
        releaseExcelObject(BookWorksheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)

        GC.Collect()    'ガベージコレクション
        GC.WaitForPendingFinalizers()
        GC.Collect()
        Exit Function


    End Function

#End Region

#Region "副情報Excel"

    ''' <summary>
    ''' 副情報Excelファイルを作成する
    ''' </summary>
    ''' <param name="iExcelPath">Excelファイルパス</param>
    ''' <param name="iCsvData">Csvデータ</param>
    ''' <param name="iLogPath">ログパス</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function creExcelFile(iExcelPath As String, iCsvData As Object, iLogPath As String) As Boolean
        ' Failures jump to L_ERR, which releases objects and quits Excel. It logs the error number
        ' and description only when iLogPath is non-empty, and returns False.
        On Error GoTo L_ERR

        creExcelFile = False
        ' r and c are offsets, so data row j, field n lands at sheet row j + 3, column n + 2. For
        ' example, the first field of the first row goes to B3.
        Dim r As Integer = 3            'Excel書き込み行カウンタ保持領域
        Dim c As Integer = 2            'Excel書き込み列カウンタ保持領域
        Dim sheet As String             'Sheet名を格納する
        Dim colCnt As Long              '列CSV行数データ数
        Dim i As Integer                'For文用カウンタ/行
        Dim j As Integer                'For文用カウンタ/列

        Dim ImpExcel As New Excel.Application
        Dim Books As Excel.Workbooks = Nothing
        Dim WorkBook As Excel.Workbook = Nothing
        Dim BookWorksheets As Object = Nothing
        Dim BookWorksheet As Excel.Worksheet = Nothing
        Dim objRange As Object = Nothing

        Books = ImpExcel.Workbooks
        WorkBook = Books.Open(iExcelPath)
        BookWorksheets = WorkBook.Worksheets

        ' iCsvData index i pairs with CsvArray row i, which gives the sheet name and column count.
        ' Entries that are Nothing are skipped.
        For i = 0 To CInt(iCsvData.Length - 1)
            If iCsvData(i) IsNot Nothing Then
                sheet = CStr(clsSubInfo.CsvArray(i, 0))
                colCnt = CLng(clsSubInfo.CsvArray(i, 1))                                                    ' 列数
                ' A lookup by a name that isn't in the workbook raises an error, which sends
                ' control to L_ERR.
                BookWorksheet = BookWorksheets(sheet)

                If BookWorksheet IsNot Nothing Then
                    For j = 0 To UBound(iCsvData(i))
                        For n = 0 To CInt(iCsvData(i)(j).Length - 1)
                            ' Fields beyond the sheet's column count are dropped; with colCnt 4
                            ' only fields 0 to 3 are written.
                            If n > colCnt - 1 Then
                                Exit For
                            End If
                            objRange = BookWorksheet.Cells(j + r, n + c)
                            ' Each value goes through decodeWord with the Excel output type before
                            ' it is written.
                            objRange.Value = decodeWord(iCsvData(i)(j)(n), EnmOutType.EXCEL)
                        Next
                    Next
                End If
            End If
        Next

        ' Alerts are turned off before SaveAs, so overwriting the opened path doesn't stop on a
        ' confirmation prompt.
        ImpExcel.DisplayAlerts = False
        ' Saved in the .xlsx format (xlOpenXMLWorkbook), whatever format the opened file had.
        WorkBook.SaveAs(iExcelPath, Excel.XlFileFormat.xlOpenXMLWorkbook)

        WorkBook.Close()

        releaseExcelObject(objRange)
        releaseExcelObject(BookWorksheet)
        releaseExcelObject(BookWorksheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        Return True

L_ERR:          'エラー処理
        releaseExcelObject(objRange)
        releaseExcelObject(BookWorksheet)
        releaseExcelObject(BookWorksheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        If iLogPath <> "" Then
            writeLog(iLogPath, "Excel Output Exception : " & CStr(Err.Number) & " : " & Err.Description, True)
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' 副情報Excelファイルを更新する
    ''' </summary>
    ''' <param name="iTableList">set_table.csv の情報</param>
    ''' <param name="iTableColList">set_table_col.csv の情報</param>
    ''' <param name="iTriggerList">set_trigger.csv の情報</param>
    ''' <param name="iFuncProcList">set_func_proc.csv の情報</param>
    ''' <param name="oSubInfoErr">副情報出力のエラー情報</param>
    ''' <returns>True:正常終了/False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function updSubInfoExcel(iTableList() As clsSubInfo.TableCsvCols,
                                    iTableColList() As clsSubInfo.TableColCsvCols,
                                    iTriggerList() As clsSubInfo.TriggerCsvCols,
                                    iFuncProcList() As clsSubInfo.FuncProcCsvCols,
                                    ByRef oSubInfoErr() As clsSubInfo.ErrorInfo) As Boolean
        ' Failures jump to L_ERR, which closes without saving and quits Excel. It then appends one
        ' error entry naming the sheet in progress and returns False.
        On Error GoTo L_ERR

        updSubInfoExcel = False
        Dim sf_name As String = modTableDefine.getExcelSubFileName(True, False, False, True)  'ファイル取得
        Dim rowCnt As Long = 0        ' データ行
        Dim r As Long                 'データ行数
        ' Updated before each sheet is processed, so an error entry names the sheet that failed.
        Dim sSheetName As String = "table.csv"   '処理中のシート名（エラー情報用）

        'Excel関連宣言
        Dim ImpExcel As New Excel.Application

        Dim Books As Excel.Workbooks = Nothing
        Dim WorkBook As Excel.Workbook = Nothing
        Dim BookWorksheets As Object = Nothing
        Dim BookWorksheet As Excel.Worksheet = Nothing

        '副情報のバックアップ作成
        Call modTableDefine.creExcelBackup(getExcelSubFileName(True, True, False, True), False)

        ' The backup is created before the workbook is opened and any row is deleted.
        Books = ImpExcel.Workbooks
        WorkBook = Books.Open(sf_name)
        BookWorksheets = WorkBook.Worksheets

        '------------------------- table.csv --------------------------
        BookWorksheet = BookWorksheets("table.csv")
        ' Each sheet is rewritten in full. All data rows from row 3 to the last filled row are
        ' deleted, then the input is written from row 3 down.
        rowCnt = getSheetMaxRow(BookWorksheet, 2, clsSubInfo.TableCsv.ColCnt)       'データ範囲の最終行取得

        If rowCnt >= 3 Then
            ' Text such as 3:20 selects entire rows; Delete removes them and shifts any rows below
            ' upward.
            BookWorksheet.Range(3.ToString & ":" & rowCnt.ToString).Delete

        End If
        ' r counts written rows only, so entries with a blank key are skipped without leaving a
        ' gap. For example, IDs T1, blank, T2 land on rows 3 and 4.
        r = 0
        For Each tblList In iTableList

            ' Columns are B Id, C Name, D Comment and E Tag. Blank optional fields leave their
            ' cells empty.
            If tblList.Id.Trim <> "" Then
                rowCnt = 3 + r
                BookWorksheet.Cells(rowCnt, 2).Value = decodeWord(tblList.Id.Trim, EnmOutType.EXCEL)
                If tblList.Name.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 3).Value = decodeWord(tblList.Name.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Comment.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 4).Value = decodeWord(tblList.Comment.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Tag.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 5).Value = decodeWord(tblList.Tag.Trim, EnmOutType.EXCEL)
                End If
                r += 1
            End If

        Next

        '------------------------- table-col.csv --------------------------
        sSheetName = "table-col.csv"
        BookWorksheet = BookWorksheets(sSheetName)
        rowCnt = getSheetMaxRow(BookWorksheet, 2, clsSubInfo.TableColCsv.ColCnt)       'データ範囲の最終行取得

        If rowCnt >= 3 Then
            BookWorksheet.Range(3.ToString & ":" & rowCnt.ToString).Delete
        End If
        r = 0
        For Each tblList In iTableColList

            ' Columns are B table ID, C column ID (written even when blank), D Name and E Comment.
            ' A row is written only when its table ID is non-blank.
            If tblList.TableId.Trim <> "" Then
                rowCnt = 3 + r
                BookWorksheet.Cells(rowCnt, 2).Value = decodeWord(tblList.TableId.Trim, EnmOutType.EXCEL)
                BookWorksheet.Cells(rowCnt, 3).Value = decodeWord(tblList.Id.Trim, EnmOutType.EXCEL)
                If tblList.Name.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 4).Value = decodeWord(tblList.Name.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Comment.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 5).Value = decodeWord(tblList.Comment.Trim, EnmOutType.EXCEL)
                End If
                r += 1
            End If

        Next

        '------------------------- trigger.csv --------------------------
        sSheetName = "trigger.csv"
        BookWorksheet = BookWorksheets(sSheetName)
        rowCnt = getSheetMaxRow(BookWorksheet, 2, clsSubInfo.TriggerCsv.ColCnt)       'データ範囲の最終行取得

        If rowCnt >= 3 Then
            BookWorksheet.Range(3.ToString & ":" & rowCnt.ToString).Delete
        End If
        r = 0
        For Each tblList In iTriggerList

            ' Columns are B table ID, C trigger ID, D Name and E Comment. The ID, name and comment
            ' cells are left empty when blank.
            If tblList.TableId.Trim <> "" Then
                rowCnt = 3 + r
                BookWorksheet.Cells(rowCnt, 2).Value = decodeWord(tblList.TableId.Trim, EnmOutType.EXCEL)
                If tblList.Id.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 3).Value = decodeWord(tblList.Id.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Name.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 4).Value = decodeWord(tblList.Name.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Comment.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 5).Value = decodeWord(tblList.Comment.Trim, EnmOutType.EXCEL)
                End If
                r += 1
            End If

        Next

        '------------------------- func_proc.csv --------------------------
        sSheetName = "func_proc.csv"
        BookWorksheet = BookWorksheets(sSheetName)
        rowCnt = getSheetMaxRow(BookWorksheet, 2, clsSubInfo.FuncProcCsv.ColCnt)       'データ範囲の最終行取得

        If rowCnt >= 3 Then
            BookWorksheet.Range(3.ToString & ":" & rowCnt.ToString).Delete
        End If
        r = 0
        For Each tblList In iFuncProcList

            ' Same columns and skip rule as table.csv: B Id, C Name, D Comment, E Tag.
            If tblList.Id.Trim <> "" Then
                rowCnt = 3 + r
                BookWorksheet.Cells(rowCnt, 2).Value = decodeWord(tblList.Id.Trim, EnmOutType.EXCEL)
                If tblList.Name.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 3).Value = decodeWord(tblList.Name.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Comment.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 4).Value = decodeWord(tblList.Comment.Trim, EnmOutType.EXCEL)
                End If
                If tblList.Tag.Trim <> "" Then
                    BookWorksheet.Cells(rowCnt, 5).Value = decodeWord(tblList.Tag.Trim, EnmOutType.EXCEL)
                End If
                r += 1
            End If

        Next

        ImpExcel.DisplayAlerts = False
        ' Saved over the opened path as .xlsx with alerts off, then closed.
        WorkBook.SaveAs(sf_name, Excel.XlFileFormat.xlOpenXMLWorkbook)

        WorkBook.Close()

        releaseExcelObject(BookWorksheet)
        releaseExcelObject(BookWorksheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        updSubInfoExcel = True

        Exit Function

L_ERR:          'エラー処理
        If Not WorkBook Is Nothing Then WorkBook.Close(False)
        releaseExcelObject(BookWorksheet)
        releaseExcelObject(BookWorksheets)
        releaseExcelObject(WorkBook)
        releaseExcelObject(Books)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        ImpExcel.Quit()
        releaseExcelObject(ImpExcel)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        Dim sErrCnt As Long
        ' UBound needs oSubInfoErr to be an allocated array. An empty one gives -1, so the first
        ' entry lands at index 0.
        sErrCnt = UBound(oSubInfoErr) + 1
        ReDim Preserve oSubInfoErr(sErrCnt)
        oSubInfoErr(sErrCnt).CsvType = sSheetName
        oSubInfoErr(sErrCnt).ColLine = 0
        ' RowLine takes rowCnt as it was at the failure: a last-row value during clearing, or 3 +
        ' r while writing. ColLine is always 0.
        oSubInfoErr(sErrCnt).RowLine = rowCnt
        oSubInfoErr(sErrCnt).Message = "SubInfo Excel Update Exception : " & CStr(Err.Number) & " : " & Err.Description

        Exit Function
    End Function

#End Region

End Module
