' Microsoft Excel の相互運用アセンブリ(Microsoft.Office.Interop.Excel)の代替(スタンドイン)。
' Excel 本体の代わりに ClosedXML でブックを読み書きする。プログラムが呼ぶ型とメンバーだけを持つ。
' XML マップはブックのファイル自身(xl/xmlMaps.xml、xl/tables/*.xml の xmlColumnPr、
' xl/tables/tableSingleCells*.xml)から読む。
Option Strict Off
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports ClosedXML.Excel
Imports DocumentFormat.OpenXml.Packaging
Imports X = DocumentFormat.OpenXml.Spreadsheet

Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum XlFileFormat
        xlOpenXMLWorkbook = 51
    End Enum
    Public Enum XlDirection
        xlUp = -4162
    End Enum
    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
    End Enum
    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

    ''' <summary>Excel アプリケーション。CreateObject("Excel.Application") で見つかるよう ProgId を持つ</summary>
    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly mBooks As New Workbooks
        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mBooks
            End Get
        End Property
        ''' <summary>
        ''' DisplayAlerts is stored but nothing in this stub reads it, so it changes no behaviour;
        ''' in Excel it controls whether prompts and alerts are shown.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True
        ''' <summary>開いているブックを保存せずにすべて閉じる</summary>
        Public Sub Quit()
            ' Quit closes every open workbook without saving and without asking, whatever
            ' DisplayAlerts says; Excel instead prompts to save changed workbooks when
            ' DisplayAlerts is True.
            mBooks.Close()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly mList As New List(Of Workbook)

        ''' <summary>パスの \ をこの環境の区切り文字にして絶対パスにする</summary>
        Friend Shared Function FullPath(iPath As Object) As String
            Return Path.GetFullPath(CStr(iPath).Replace("\"c, Path.DirectorySeparatorChar))
        End Function

        Public Function Open(Filename As String) As Workbook
            Dim wBytes As Byte() = FillPatterns(File.ReadAllBytes(FullPath(Filename)))
            Dim wBook As New Workbook(Me, New XLWorkbook(New MemoryStream(wBytes)))
            wBook.XmlMaps.Load(wBytes)
            mList.Add(wBook)
            Return wBook
        End Function

        ''' <summary>
        ''' 種類のない塗りつぶし(他のプログラムが書く &lt;patternFill/&gt;)を「なし」にする。
        ''' ClosedXML はこれがあるブックを保存できない
        ''' </summary>
        Private Shared Function FillPatterns(iBytes As Byte()) As Byte()
            Dim wStream As New MemoryStream
            wStream.Write(iBytes, 0, iBytes.Length)
            Using wDoc = SpreadsheetDocument.Open(wStream, True)
                Dim wFills = wDoc.WorkbookPart.WorkbookStylesPart?.Stylesheet.Fills
                If wFills Is Nothing Then Return iBytes
                For Each wFill In wFills.Descendants(Of X.PatternFill)().Where(Function(f) f.PatternType Is Nothing).ToList()
                    wFill.PatternType = X.PatternValues.None
                Next
            End Using
            Return wStream.ToArray()
        End Function

        ''' <summary>シート1枚の新しいブック</summary>
        Public Function Add() As Workbook
            Dim wXl As New XLWorkbook
            wXl.AddWorksheet("Sheet1")
            Dim wBook As New Workbook(Me, wXl)
            mList.Add(wBook)
            Return wBook
        End Function

        ''' <summary>すべてのブックを保存せずに閉じる</summary>
        Public Sub Close()
            For Each wBook In mList.ToArray()
                wBook.Close(False)
            Next
        End Sub

        Friend Sub Remove(iBook As Workbook)
            mList.Remove(iBook)
        End Sub
    End Class

    Public Class Workbook
        Friend ReadOnly Xl As XLWorkbook
        Private ReadOnly mOwner As Workbooks
        Private ReadOnly mMaps As XmlMaps

        Friend Sub New(iOwner As Workbooks, iXl As XLWorkbook)
            mOwner = iOwner
            Xl = iXl
            mMaps = New XmlMaps(Me)
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property
        Public ReadOnly Property XmlMaps As XmlMaps
            Get
                Return mMaps
            End Get
        End Property

        ''' <summary>形式と AccessMode は見ず、.xlsx で上書き保存する。削除したマップはファイルからも除く</summary>
        Public Sub SaveAs(Filename As Object, Optional FileFormat As Object = Nothing, Optional AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            Dim wPath As String = Workbooks.FullPath(Filename)
            Xl.SaveAs(wPath)
            Using wDoc = SpreadsheetDocument.Open(wPath, True)
                ' ClosedXML は別ブックから複製したシートの列定義を順不同で書くことがあるため、列順に並べ直す
                For Each wPart In wDoc.WorkbookPart.WorksheetParts
                    Dim wCols = wPart.Worksheet.GetFirstChild(Of X.Columns)()
                    If wCols Is Nothing Then Continue For
                    Dim wSorted = wCols.Elements(Of X.Column)().OrderBy(Function(c) c.Min.Value).ToList()
                    If wSorted.SequenceEqual(wCols.Elements(Of X.Column)()) Then Continue For
                    wCols.RemoveAllChildren()
                    wCols.Append(wSorted)
                    wPart.Worksheet.Save()
                Next
                mMaps.Purge(wDoc)
            End Using
        End Sub

        ''' <summary>保存せずに閉じる</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored and nothing is written; in Excel, Close(True) saves the
            ' workbook before closing it.
            mOwner.Remove(Me)
            Xl.Dispose()
        End Sub
    End Class

    ''' <summary>シートの集まり(タブ順)。名前は大文字小文字を区別せず、無い名前はエラー</summary>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly mBook As Workbook

        Friend Sub New(iBook As Workbook)
            mBook = iBook
        End Sub

        Private Function List() As List(Of IXLWorksheet)
            Return mBook.Xl.Worksheets.OrderBy(Function(w) w.Position).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mBook.Xl.Worksheets.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    Dim wWs = List().FirstOrDefault(Function(w) String.Equals(w.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If wWs Is Nothing Then Throw New COMException("インデックスが有効範囲にありません。(" & CStr(Index) & ")", &H8002000B)
                    Return New Worksheet(mBook, wWs)
                End If
                ' A number outside 1..Count fails here with the List's
                ' ArgumentOutOfRangeException, unlike Excel, which raises the COMException with
                ' HRESULT 8002000B that a missing name gets just above.
                Return New Worksheet(mBook, List()(CInt(Index) - 1))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().Select(Function(w) New Worksheet(mBook, w)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxCol As Integer = 16384
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Ws As IXLWorksheet

        Friend Sub New(iBook As Workbook, iWs As IXLWorksheet)
            Book = iBook
            Ws = iWs
        End Sub

        Public Property Name As String
            Get
                Return Ws.Name
            End Get
            Set(value As String)
                Ws.Name = value
            End Set
        End Property

        ''' <summary>A1、A1:B2、3:12、名前付き範囲、または2つの範囲を囲む範囲</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim wR1 As Range = ToRange(Cell1)
                If Cell2 Is Nothing Then Return wR1
                Dim wR2 As Range = ToRange(Cell2)
                Return New Range(Me, Math.Min(wR1.R1, wR2.R1), Math.Min(wR1.C1, wR2.C1), Math.Max(wR1.R2, wR2.R2), Math.Max(wR1.C2, wR2.C2))
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol)
            End Get
        End Property

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks()
            End Get
        End Property

        Friend Function ToRange(iCell As Object) As Range
            If TypeOf iCell Is Range Then Return iCell
            Dim wText As String = CStr(iCell)
            Dim wName As IXLNamedRange = Nothing
            If Ws.NamedRanges.TryGetValue(wText, wName) OrElse Book.Xl.NamedRanges.TryGetValue(wText, wName) Then
                Dim wAdr = wName.Ranges.First(Function(r) r.Worksheet Is Ws).RangeAddress
                Return New Range(Me, wAdr.FirstAddress.RowNumber, wAdr.FirstAddress.ColumnNumber, wAdr.LastAddress.RowNumber, wAdr.LastAddress.ColumnNumber)
            End If
            Dim wM = Regex.Match(wText.ToUpper(), "^\$?([A-Z]{0,3})\$?(\d*)(?::\$?([A-Z]{0,3})\$?(\d*))?$")
            If Not wM.Success OrElse wText = "" Then Throw New COMException("範囲の指定が正しくありません。(" & wText & ")", &H800A03EC)
            Dim wC1 As Integer = ColNo(wM.Groups(1).Value, 1), wR1 As Integer = If(wM.Groups(2).Value = "", 1, CInt(wM.Groups(2).Value))
            If Not wM.Groups(3).Success Then Return New Range(Me, wR1, wC1, wR1, wC1)
            Return New Range(Me, wR1, wC1, If(wM.Groups(4).Value = "", MaxRow, CInt(wM.Groups(4).Value)), ColNo(wM.Groups(3).Value, MaxCol))
        End Function

        Private Shared Function ColNo(iLetters As String, iDefault As Integer) As Integer
            If iLetters = "" Then Return iDefault
            Dim wNo As Integer = 0
            For Each wCh In iLetters
                wNo = wNo * 26 + (AscW(wCh) - AscW("A"c) + 1)
            Next
            Return wNo
        End Function

        ''' <summary>
        ''' 同じブックまたは別のブックの Before/After の位置にシートを複製する。値・書式・列幅に加え、
        ''' このシートを指す名前も複製する。名前が重なれば Excel と同じく「名前 (2)」とする
        ''' </summary>
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            ' With neither Before nor After given, Excel copies the sheet into a new workbook;
            ' this stub has no such case and needs one of the two arguments.
            Dim wAt As Worksheet = If(Before, After)
            Dim wDst As XLWorkbook = wAt.Book.Xl
            Dim wNewName As String = Ws.Name
            Dim wNo As Integer = 1
            Do While wDst.Worksheets.Any(Function(w) String.Equals(w.Name, wNewName, StringComparison.OrdinalIgnoreCase))
                wNo += 1
                wNewName = Ws.Name & " (" & wNo & ")"
            Loop
            Dim wNew As IXLWorksheet = Ws.CopyTo(wDst, wNewName, If(Before IsNot Nothing, wAt.Ws.Position, wAt.Ws.Position + 1))
            ' テーブル名はブック内で一意にする
            For Each wTbl In wNew.Tables.ToList()
                Dim wTblName As String = wTbl.Name
                wNo = 1
                Do While wDst.Worksheets.SelectMany(Function(w) w.Tables).Any(Function(t) t IsNot wTbl AndAlso String.Equals(t.Name, wTblName, StringComparison.OrdinalIgnoreCase))
                    wNo += 1
                    wTblName = wTbl.Name & "_" & wNo
                Loop
                wTbl.Name = wTblName
            Next
            ' ブックの名前のうちこのシートだけを指すものを複製先へ(重なればシートの名前にする)
            For Each wName In Book.Xl.NamedRanges.ToList()
                Dim wRanges = wName.Ranges.ToList()
                If wRanges.Count = 0 OrElse Not wRanges.All(Function(r) r.Worksheet Is Ws) Then Continue For
                Dim wNewRanges = wRanges.Select(Function(r) wNew.Range(r.RangeAddress.FirstAddress.RowNumber, r.RangeAddress.FirstAddress.ColumnNumber,
                                                                       r.RangeAddress.LastAddress.RowNumber, r.RangeAddress.LastAddress.ColumnNumber)).ToList()
                Dim wAdded As IXLNamedRange = If(wDst.NamedRanges.Contains(wName.Name), wNew.NamedRanges.Add(wName.Name, wNewRanges(0)), wDst.NamedRanges.Add(wName.Name, wNewRanges(0)))
                For Each wR In wNewRanges.Skip(1)
                    wAdded.Add(wR)
                Next
            Next
        End Sub

        Public Sub Delete()
            Ws.Delete()
        End Sub

        Public Sub Activate()
            For Each wWs In Ws.Workbook.Worksheets
                wWs.TabSelected = False
            Next
            Ws.TabActive = True
            Ws.TabSelected = True
        End Sub
    End Class

    ''' <summary>シート上の矩形範囲(行 R1..R2、列 C1..C2)</summary>
    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer

        Friend Sub New(iSheet As Worksheet, iR1 As Integer, iC1 As Integer, iR2 As Integer, iC2 As Integer)
            Sheet = iSheet
            R1 = iR1 : C1 = iC1 : R2 = iR2 : C2 = iC2
        End Sub

        Private ReadOnly Property Ws As IXLWorksheet
            Get
                Return Sheet.Ws
            End Get
        End Property

        Private Function XlRange() As IXLRange
            Return Ws.Range(R1, C1, R2, C2)
        End Function

        Private ReadOnly Property IsRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = Worksheet.MaxCol
            End Get
        End Property

        ''' <summary>値の入ったセルか(書式だけのセルは空とみなす)</summary>
        Friend Shared Function Filled(iCell As IXLCell) As Boolean
            Return iCell.HasFormula OrElse iCell.GetString() <> ""
        End Function

        Private Shared Function CellValue(iCell As IXLCell) As Object
            Return If(Filled(iCell), iCell.Value, Nothing)
        End Function

        ''' <summary>1セルなら値、複数セルなら1始まりの Object(,)(空セルは Nothing)</summary>
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return CellValue(Ws.Cell(R1, C1))
                Dim wArr As Array = Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1})
                For Each wCell In XlRange().CellsUsed()
                    wArr.SetValue(CellValue(wCell), wCell.Address.RowNumber - R1 + 1, wCell.Address.ColumnNumber - C1 + 1)
                Next
                Return wArr
            End Get
            Set(value As Object)
                If value Is Nothing Then
                    XlRange().Clear(XLClearOptions.Contents)
                Else
                    XlRange().Value = value
                End If
            End Set
        End Property

        ''' <summary>左上セルの表示文字列</summary>
        Public ReadOnly Property Text As Object
            Get
                Return Ws.Cell(R1, C1).GetFormattedString()
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                ' A range spanning every column counts its rows, which matches Excel's Rows
                ' collection; Excel's Range("3:12").Count counts cells instead, giving 10 × 16384
                ' = 163840 where this stub gives 10.
                Return If(IsRows, R2 - R1 + 1, CInt(CLng(R2 - R1 + 1) * (C2 - C1 + 1)))
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, R1, 1, R2, Worksheet.MaxCol)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        ''' <summary>書式を設定する先(行全体なら行の書式)</summary>
        Friend Function Style() As IXLStyle
            Return If(IsRows, Ws.Rows(R1, R2).Style, XlRange().Style)
        End Function

        ''' <summary>
        ''' Ctrl+↑ と同じ移動。起点とその上が埋まっていればその塊の先頭へ、そうでなければ上にある
        ''' 最初の埋まったセルへ、無ければ1行目へ
        ''' </summary>
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                ' Direction is ignored, and the move is always upward as with xlUp; Excel also
                ' supports moving down, left and right.
                Dim wUsed As New HashSet(Of Integer)(Ws.Column(C1).CellsUsed().Where(AddressOf Filled).Select(Function(c) c.Address.RowNumber))
                Dim wRow As Integer = R1
                If wUsed.Contains(wRow) AndAlso wUsed.Contains(wRow - 1) Then
                    Do While wUsed.Contains(wRow - 1)
                        wRow -= 1
                    Loop
                Else
                    wRow = wUsed.Where(Function(r) r < R1).DefaultIfEmpty(1).Max()
                End If
                Return New Range(Sheet, wRow, C1, wRow, C1)
            End Get
        End Property

        ''' <summary>Cells(r, c) または Rows("3:12")/Rows(n)</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                If ColumnIndex IsNot Nothing Then
                    Dim wR As Integer = R1 + CInt(RowIndex) - 1, wC As Integer = C1 + CInt(ColumnIndex) - 1
                    Return New Range(Sheet, wR, wC, wR, wC)
                End If
                If TypeOf RowIndex Is String Then Return Sheet.ToRange(RowIndex)
                Return New Range(Sheet, R1 + CInt(RowIndex) - 1, C1, R1 + CInt(RowIndex) - 1, C2)
            End Get
        End Property

        ''' <summary>部分一致・大文字小文字を区別しない検索。左上セルは最後に見る。無ければ Nothing</summary>
        Public Function Find(What As Object) As Range
            Dim wHit = XlRange().CellsUsed().Where(Function(c) c.GetString().IndexOf(CStr(What), StringComparison.OrdinalIgnoreCase) >= 0) _
                .OrderBy(Function(c) If(c.Address.RowNumber = R1 AndAlso c.Address.ColumnNumber = C1, 1, 0)) _
                .ThenBy(Function(c) c.Address.RowNumber).ThenBy(Function(c) c.Address.ColumnNumber).FirstOrDefault()
            If wHit Is Nothing Then Return Nothing
            Return New Range(Sheet, wHit.Address.RowNumber, wHit.Address.ColumnNumber, wHit.Address.RowNumber, wHit.Address.ColumnNumber)
        End Function

        ''' <summary>削除して上へ詰める(行全体なら行削除)</summary>
        Public Sub Delete()
            If IsRows Then
                Ws.Rows(R1, R2).Delete()
            Else
                XlRange().Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
        End Sub

        ''' <summary>挿入して下へずらす(行全体なら行挿入、書式は上の行から)</summary>
        Public Sub Insert()
            If IsRows Then
                Ws.Row(R1).InsertRowsAbove(R2 - R1 + 1)
            Else
                XlRange().InsertRowsAbove(R2 - R1 + 1)
            End If
        End Sub
    End Class

    Public Class Font
        Private ReadOnly mRange As Range

        Friend Sub New(iRange As Range)
            mRange = iRange
        End Sub

        Public WriteOnly Property Size As Object
            Set(value As Object)
                mRange.Style().Font.FontSize = CDbl(value)
            End Set
        End Property

        Public WriteOnly Property Underline As Object
            Set(value As Object)
                ' Every value other than xlUnderlineStyleNone becomes a single underline; Excel
                ' also distinguishes styles such as double underline.
                mRange.Style().Font.Underline = If(CInt(value) = XlUnderlineStyle.xlUnderlineStyleNone, XLFontUnderlineValues.None, XLFontUnderlineValues.Single)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly mRange As Range

        Friend Sub New(iRange As Range)
            mRange = iRange
        End Sub

        ''' <summary>0 または xlColorIndexNone(-4142) は塗りつぶしなし、他は既定パレットの色</summary>
        Public WriteOnly Property ColorIndex As Object
            Set(value As Object)
                If CInt(value) = 0 OrElse CInt(value) = -4142 Then
                    mRange.Style().Fill.PatternType = XLFillPatternValues.None
                Else
                    mRange.Style().Fill.BackgroundColor = XLColor.FromIndex(CInt(value))
                End If
            End Set
        End Property
    End Class

    Public Class Hyperlinks
        ''' <summary>Anchor のセルにリンクを付け、TextToDisplay をそのセルの文字にする</summary>
        Public Function Add(Anchor As Object, Address As String, Optional SubAddress As Object = Nothing, Optional ScreenTip As Object = Nothing, Optional TextToDisplay As Object = Nothing) As Object
            Dim wRange As Range = Anchor
            Dim wCell As IXLCell = wRange.Sheet.Ws.Cell(wRange.R1, wRange.C1)
            If TypeOf TextToDisplay Is String Then wCell.Value = TextToDisplay
            Dim wLink As New XLHyperlink(If(Address <> "", Address, CStr(SubAddress)))
            If TypeOf ScreenTip Is String Then wLink.Tooltip = ScreenTip
            wCell.Hyperlink = wLink
            Return wLink
        End Function
    End Class

    ''' <summary>ブックが持つ XML マップ(名前または1始まりの番号で引く)</summary>
    Public Class XmlMaps
        Friend ReadOnly Book As Workbook
        Friend ReadOnly List As New List(Of XmlMap)
        Private ReadOnly mDeleted As New List(Of UInteger)

        Friend Sub New(iBook As Workbook)
            Book = iBook
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As XmlMap
            Get
                If Not TypeOf Index Is String Then Return List(CInt(Index) - 1)
                Dim wMap = List.FirstOrDefault(Function(m) String.Equals(m.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If wMap Is Nothing Then Throw New COMException("XML マップがありません。(" & CStr(Index) & ")", &H8002000B)
                Return wMap
            End Get
        End Property

        ''' <summary>ファイルの XML マップ部品から、マップ・単一セル・リスト列の対応を読む</summary>
        Friend Sub Load(iBytes As Byte())
            Using wDoc = SpreadsheetDocument.Open(New MemoryStream(iBytes), False)
                Dim wMapPart = wDoc.WorkbookPart.CustomXmlMappingsPart
                If wMapPart Is Nothing Then Return
                For Each wMap In wMapPart.MapInfo.Elements(Of X.Map)()
                    List.Add(New XmlMap(Me, wMap.ID.Value, wMap.Name.Value))
                Next
                For Each wSheet In wDoc.WorkbookPart.Workbook.Sheets.Elements(Of X.Sheet)()
                    Dim wWs As IXLWorksheet = Book.Xl.Worksheet(wSheet.Name.Value)
                    Dim wPart As WorksheetPart = wDoc.WorkbookPart.GetPartById(wSheet.Id.Value)
                    For Each wCellPart In wPart.GetPartsOfType(Of SingleCellTablePart)()
                        For Each wCell In wCellPart.SingleXmlCells.Elements(Of X.SingleXmlCell)()
                            Dim wPr = wCell.XmlCellProperties.XmlProperties
                            Dim wAdr = wWs.Cell(wCell.CellReference.Value).Address
                            FindMap(wPr.MapId.Value)?.Cells.Add(New XmlMap.Mapped With {.Ws = wWs, .Row = wAdr.RowNumber, .Col = wAdr.ColumnNumber, .XPath = wPr.XPath.Value, .DataType = wPr.XmlDataType.InnerText})
                        Next
                    Next
                    For Each wTblPart In wPart.TableDefinitionParts
                        Dim wTbl = wTblPart.Table
                        Dim wRef = wWs.Range(wTbl.Reference.Value).RangeAddress
                        Dim wCols = wTbl.TableColumns.Elements(Of X.TableColumn)().ToList()
                        Dim wMapped = wCols.Where(Function(c) c.XmlColumnProperties IsNot Nothing).ToList()
                        If wMapped.Count = 0 Then Continue For
                        Dim wList As New XmlMap.MapList With {.Ws = wWs, .TableName = wTbl.Name.Value,
                            .R1 = wRef.FirstAddress.RowNumber + CInt(If(wTbl.HeaderRowCount?.Value, 1UI)), .R2 = wRef.LastAddress.RowNumber}
                        ' 繰り返し要素は全列の XPath に共通する親
                        Dim wParts = wMapped.Select(Function(c) c.XmlColumnProperties.XPath.Value.Split("/"c)).ToList()
                        Dim wDepth As Integer = 0
                        Do While wDepth < wParts.Min(Function(p) p.Length) - 1 AndAlso wParts.All(Function(p) p(wDepth) = wParts(0)(wDepth))
                            wDepth += 1
                        Loop
                        wList.Repeat = String.Join("/", wParts(0).Take(wDepth))
                        For Each wCol In wMapped
                            Dim wPr = wCol.XmlColumnProperties
                            wList.Cols.Add(New XmlMap.Mapped With {.Ws = wWs, .Col = wRef.FirstAddress.ColumnNumber + wCols.IndexOf(wCol),
                                           .XPath = String.Join("/", wPr.XPath.Value.Split("/"c).Skip(wDepth)), .DataType = wPr.XmlDataType.InnerText})
                        Next
                        FindMap(wMapped(0).XmlColumnProperties.MapId.Value)?.Lists.Add(wList)
                    Next
                Next
            End Using
        End Sub

        Private Function FindMap(iId As UInteger) As XmlMap
            Return List.FirstOrDefault(Function(m) m.Id = iId)
        End Function

        Friend Sub Remove(iMap As XmlMap)
            List.Remove(iMap)
            mDeleted.Add(iMap.Id)
        End Sub

        ''' <summary>行の挿入に合わせ、そのシートの iRow より下の対応をずらす</summary>
        Friend Sub Shift(iWs As IXLWorksheet, iRow As Integer, iCount As Integer)
            For Each wMap In List
                For Each wCell In wMap.Cells.Where(Function(c) c.Ws Is iWs AndAlso c.Row > iRow)
                    wCell.Row += iCount
                Next
                For Each wList In wMap.Lists.Where(Function(l) l.Ws Is iWs AndAlso l.R1 > iRow)
                    wList.R1 += iCount
                    wList.R2 += iCount
                Next
            Next
        End Sub

        ''' <summary>保存したファイルから削除済みマップ(マップ本体と単一セル)を除く。リスト列の対応は ClosedXML の保存で外れる</summary>
        Friend Sub Purge(iDoc As SpreadsheetDocument)
            If mDeleted.Count = 0 Then Return
            Dim wMapPart = iDoc.WorkbookPart.CustomXmlMappingsPart
            If wMapPart Is Nothing Then Return
            For Each wPart In iDoc.WorkbookPart.WorksheetParts
                For Each wCellPart In wPart.GetPartsOfType(Of SingleCellTablePart)().ToList()
                    For Each wCell In wCellPart.SingleXmlCells.Elements(Of X.SingleXmlCell)().ToList()
                        If mDeleted.Contains(wCell.XmlCellProperties.XmlProperties.MapId.Value) Then wCell.Remove()
                    Next
                    If wCellPart.SingleXmlCells.HasChildren Then wCellPart.SingleXmlCells.Save() Else wPart.DeletePart(wCellPart)
                Next
            Next
            Dim wInfo = wMapPart.MapInfo
            For Each wMap In wInfo.Elements(Of X.Map)().Where(Function(m) mDeleted.Contains(m.ID.Value)).ToList()
                wMap.Remove()
            Next
            If Not wInfo.Elements(Of X.Map)().Any() Then
                iDoc.WorkbookPart.DeletePart(wMapPart)
                Return
            End If
            For Each wSchema In wInfo.Elements(Of X.Schema)().Where(Function(s) Not wInfo.Elements(Of X.Map)().Any(Function(m) m.SchemaId.Value = s.Id.Value)).ToList()
                wSchema.Remove()
            Next
            wInfo.Save()
        End Sub
    End Class

    ''' <summary>XML マップ。単一セルは XPath の値を、リストは繰り返し要素を1件1行で書く</summary>
    Public Class XmlMap
        Friend Class Mapped
            Public Ws As IXLWorksheet
            Public Row, Col As Integer
            Public XPath, DataType As String
        End Class
        Friend Class MapList
            Public Ws As IXLWorksheet
            Public TableName, Repeat As String
            Public R1, R2 As Integer        ' データ行(見出しを除く)
            Public ReadOnly Cols As New List(Of Mapped)
        End Class

        Private ReadOnly mMaps As XmlMaps
        Friend ReadOnly Id As UInteger
        Friend ReadOnly Name As String
        Friend ReadOnly Cells As New List(Of Mapped)
        Friend ReadOnly Lists As New List(Of MapList)

        Friend Sub New(iMaps As XmlMaps, iId As UInteger, iName As String)
            mMaps = iMaps
            Id = iId
            Name = iName
        End Sub

        ''' <summary>
        ''' AdjustColumnWidth is stored but never read, so imports here never resize columns; in
        ''' Excel, True makes an import fit column widths to the data.
        ''' </summary>
        Public Property AdjustColumnWidth As Boolean

        ''' <summary>
        ''' 単一セルへ値を書き、リストへは繰り返し要素を先頭データ行から1件1行で書く。行が足りなければ
        ''' リストの最終行の下に行を挿入し(下の内容はずれる)、余った行は値を消す
        ''' </summary>
        Public Function ImportXml(XmlData As String, Optional Overwrite As Object = Nothing) As Integer
            Dim wDoc As New XmlDocument
            wDoc.LoadXml(XmlData)
            For Each wCell In Cells
                Put(wCell.Ws.Cell(wCell.Row, wCell.Col), wDoc.SelectSingleNode(wCell.XPath), wCell.DataType)
            Next
            For Each wList In Lists
                Dim wItems = wDoc.SelectNodes(wList.Repeat)
                Dim wAdd As Integer = wItems.Count - (wList.R2 - wList.R1 + 1)
                If wAdd > 0 Then
                    wList.Ws.Row(wList.R2).InsertRowsBelow(wAdd)
                    mMaps.Shift(wList.Ws, wList.R2, wAdd)
                    wList.R2 += wAdd
                    Dim wTbl = wList.Ws.Tables.FirstOrDefault(Function(t) t.Name = wList.TableName)
                    If wTbl IsNot Nothing Then
                        Dim wAdr = wTbl.RangeAddress
                        wTbl.Resize(wAdr.FirstAddress.RowNumber, wAdr.FirstAddress.ColumnNumber, wList.R2, wAdr.LastAddress.ColumnNumber)
                    End If
                End If
                For wIdx As Integer = 0 To wList.R2 - wList.R1
                    For Each wCol In wList.Cols
                        Put(wList.Ws.Cell(wList.R1 + wIdx, wCol.Col), If(wIdx < wItems.Count, wItems(wIdx).SelectSingleNode(wCol.XPath), Nothing), wCol.DataType)
                    Next
                Next
            Next
            Return 0
        End Function

        ''' <summary>数値型は数値として、他は文字列のまま書く。要素が無いか空ならセルを空にする</summary>
        Private Shared Sub Put(iCell As IXLCell, iNode As XmlNode, iType As String)
            Dim wText As String = If(iNode?.InnerText, "")
            Dim wNum As Double
            If wText = "" Then
                iCell.Clear(XLClearOptions.Contents)
            ElseIf {"integer", "int", "long", "short", "double", "float", "decimal"}.Contains(iType) AndAlso Double.TryParse(wText, wNum) Then
                iCell.SetValue(wNum)
            Else
                iCell.SetValue(wText)
            End If
        End Sub

        Public Sub Delete()
            mMaps.Remove(Me)
        End Sub
    End Class

End Namespace
