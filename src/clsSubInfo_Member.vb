' Loads the supplementary metadata sources into typed arrays when constructed: codes with their
' values, columns, column-to-code links, tables, table columns, table-column codes, join links,
' triggers and functions/procedures. The data comes from an Excel workbook when pExcelExits is set
' and from a csv folder otherwise. The Search methods then answer case-insensitive lookups, and
' those taking a table and a column try the table-specific rows before the column-only rows. The
' constructor also copies four arrays into private snapshots, which UpdObjectCsv compares with the
' live arrays to decide whether to write them back. ExclusionJoinInfo narrows the join arrays and
' so changes later getJoinTable results.
Partial Public Class clsSubInfo
    ''' <summary>
    ''' Each source has one array with one element per data row, except dCodeCsv, which holds one
    ''' element per run of rows sharing a code Id. The constructor gives each array a single blank
    ''' element, which stays when the source has no rows. Callers may edit these public arrays, and
    ''' UpdObjectCsv detects such edits.
    ''' </summary>
    Public dCodeCsv() As CodeCsvCols
    Public dColCsv() As ColCsvCols
    Public dColCodeCsv() As ColCodeCsvCols
    Public dTableCsv() As TableCsvCols
    Public dTableColCsv() As TableColCsvCols
    Public dTableColCodeCsv() As TableColCodeCsvCols
    ''' <summary>
    ''' The two join arrays can end up empty after ExclusionJoinInfo, unlike the others.
    ''' </summary>
    Public dJoinColCsv() As JoinColCsvCols
    Public dJoinTableColCsv() As JoinTableColCsvCols
    Public dTriggerCsv() As TriggerCsvCols
    Public dFuncProcCsv() As FuncProcCsvCols
    '
    Private dTableCsvOriginal() As TableCsvCols
    ''' <summary>
    ''' Together with dTableCsvOriginal, these hold copies of the loaded rows made at the end of the
    ''' constructor. Because the element types are structures, later edits to elements of the public
    ''' arrays do not reach them.
    ''' </summary>
    Private dTableColCsvOriginal() As TableColCsvCols
    Private dTriggerCsvOriginal() As TriggerCsvCols
    Private dFuncProcCsvOriginal() As FuncProcCsvCols
    '
    Public dErrorInfo() As ErrorInfo
    '
    ' Excel or CSV
    Public Shared CsvArray(,) As Object = {{CodeCsv.CsvType, CodeCsv.ColCnt, CodeCsv.RequireColNo, CodeCsv.SepDotSw},
                                                {ColCsv.CsvType, ColCsv.ColCnt, ColCsv.RequireColNo, ColCsv.SepDotSw},
                                                {ColCodeCsv.CsvType, ColCodeCsv.ColCnt, ColCodeCsv.RequireColNo, ColCodeCsv.SepDotSw},
                                                {TableCsv.CsvType, TableCsv.ColCnt, TableCsv.RequireColNo, TableCsv.SepDotSw},
                                                {TableColCsv.CsvType, TableColCsv.ColCnt, TableColCsv.RequireColNo, TableColCsv.SepDotSw},
                                                {TableColCodeCsv.CsvType, TableColCodeCsv.ColCnt, TableColCodeCsv.RequireColNo, TableColCodeCsv.SepDotSw},
                                                {JoinColCsv.CsvType, JoinColCsv.ColCnt, JoinColCsv.RequireColNo, JoinColCsv.SepDotSw},
                                                {JoinTableColCsv.CsvType, JoinTableColCsv.ColCnt, JoinTableColCsv.RequireColNo, JoinTableColCsv.SepDotSw},
                                                {TriggerCsv.CsvType, TriggerCsv.ColCnt, TriggerCsv.RequireColNo, TriggerCsv.SepDotSw},
                                                {FuncProcCsv.CsvType, FuncProcCsv.ColCnt, FuncProcCsv.RequireColNo, FuncProcCsv.SepDotSw}}
    '
    ' **********************************************************************
    ' *  Name                : clsSubInfo()
    ' *  Function            : Constructor
    ' **********************************************************************
    Public Sub New()
        ' Builds blank placeholders, loads every source into a Collection keyed by each CsvType,
        ' copies the rows into the typed arrays, then snapshots four of them for UpdObjectCsv. The
        ' placeholders matter because each load loop replaces index 0 only when a row exists, so
        ' an empty source still leaves an array with UBound 0 for the Search loops.
        Dim dSubInfoData As New Collection
        Dim dUpperLimitS As Long
        Dim dRowIdx As Long
        Dim dCodeIdD As Long
        Dim dCodeCsv_Id As String
        Dim dCodeCsv_Name As String
        Dim dValueArgD As Long
        Dim dCodeValue() As CodeCsvValueCols
        ' dCodeValue collects the values of the code group being read; its one-element blank form
        ' is first used as the placeholder's Values.
        ReDim dCodeValue(-1)
        ReDim dCodeCsv(0)
        dCodeCsv(0).Id = ""
        dCodeCsv(0).Name = ""
        ReDim dCodeValue(0)
        dCodeValue(0).Value = ""
        dCodeValue(0).ValueName = ""
        dCodeCsv(0).Values = dCodeValue
        ReDim dColCsv(0)
        dColCsv(0).Id = ""
        dColCsv(0).Name = ""
        dColCsv(0).Comment = ""
        ReDim dColCodeCsv(0)
        dColCodeCsv(0).CodeId = ""
        dColCodeCsv(0).ColId = ""
        ReDim dTableCsv(0)
        dTableCsv(0).Id = ""
        dTableCsv(0).Name = ""
        dTableCsv(0).Comment = ""
        dTableCsv(0).Tag = ""
        ReDim dTableColCsv(0)
        dTableColCsv(0).TableId = ""
        dTableColCsv(0).Id = ""
        dTableColCsv(0).Name = ""
        dTableColCsv(0).Comment = ""
        ReDim dTableColCodeCsv(0)
        dTableColCodeCsv(0).TableId = ""
        dTableColCodeCsv(0).ColId = ""
        dTableColCodeCsv(0).CodeId = ""
        ReDim dJoinColCsv(0)
        dJoinColCsv(0).ColId = ""
        dJoinColCsv(0).LinkTableId = ""
        ReDim dJoinTableColCsv(0)
        dJoinTableColCsv(0).TableId = ""
        dJoinTableColCsv(0).ColId = ""
        dJoinTableColCsv(0).LinkTableId = ""
        ReDim dTriggerCsv(0)
        dTriggerCsv(0).TableId = ""
        dTriggerCsv(0).Id = ""
        dTriggerCsv(0).Name = ""
        dTriggerCsv(0).Comment = ""
        ReDim dFuncProcCsv(0)
        dFuncProcCsv(0).Id = ""
        dFuncProcCsv(0).Name = ""
        dFuncProcCsv(0).Comment = ""
        dFuncProcCsv(0).Tag = ""
        '
        If pExcelExits Then
            ' Either branch yields a Collection keyed by the CsvType names; each item is indexed
            ' first by row and then by column position, as the loops below read it.
            dSubInfoData = getSubInfoExcel(getExcelSubFileName(True, True, False, True))
        Else
            ' Same Collection shape as the Excel branch, read from the csv folder under
            ' pCurrentPath.
            dSubInfoData = getSubInfoCSV(pCurrentPath & ".\csv\")
        End If
        dUpperLimitS = 0 : dRowIdx = 0 : dCodeIdD = 0 : dCodeCsv_Id = "" : dCodeCsv_Name = "" : dValueArgD = 0
        ' Seeding the current group with the first row's Id and Name keeps that row from flushing
        ' an empty group on the first pass of the loop.
        If dSubInfoData.Item(CodeCsv.CsvType).Length > 0 Then
            dCodeCsv_Id = dSubInfoData.Item(CodeCsv.CsvType)(0)(0)
            dCodeCsv_Name = dSubInfoData.Item(CodeCsv.CsvType)(0)(1)
        End If
        ' Rows are grouped by runs of equal Id: a row whose Id differs from the previous one
        ' closes the group built so far. For rows (A,Alpha,1,One), (A,Alpha,2,Two), (B,Beta,1,X),
        ' reaching B stores A with two values, and B is stored after the loop. Rows with the same
        ' Id that are not adjacent produce separate entries.
        dUpperLimitS = UBound(dSubInfoData.Item(CodeCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            If dCodeCsv_Id <> dSubInfoData.Item(CodeCsv.CsvType)(dRowIdx)(0) Then
                ' dCodeCsv grows one group at a time, so the first flush overwrites the
                ' placeholder at index 0.
                ReDim Preserve dCodeCsv(dCodeIdD)
                dCodeCsv(dCodeIdD).Id = dCodeCsv_Id
                dCodeCsv(dCodeIdD).Name = dCodeCsv_Name
                dCodeCsv(dCodeIdD).Values = dCodeValue
                dCodeIdD = dCodeIdD + 1
                ' Erase drops the reference to the array just stored in Values, so the next
                ' group's values build in a fresh array; dValueArgD restarts the index at 0.
                Erase dCodeValue
                dValueArgD = 0
                dCodeCsv_Id = dSubInfoData.Item(CodeCsv.CsvType)(dRowIdx)(0)
                ' A group's Name comes from its first row; later rows with the same Id but a
                ' different Name do not change it.
                dCodeCsv_Name = dSubInfoData.Item(CodeCsv.CsvType)(dRowIdx)(1)
            End If
            ' Column 2 is the value and column 3 its display name, following the CodeCsv.Col
            ' order.
            ReDim Preserve dCodeValue(dValueArgD)
            dCodeValue(dValueArgD).Value = dSubInfoData.Item(CodeCsv.CsvType)(dRowIdx)(2)
            dCodeValue(dValueArgD).ValueName = dSubInfoData.Item(CodeCsv.CsvType)(dRowIdx)(3)
            dValueArgD = dValueArgD + 1
        Next
        ' Closes the last open group, which no later Id change would flush. When the code data had
        ' no rows this is skipped, leaving the placeholder code with one blank value.
        If dValueArgD > 0 Then
            ReDim Preserve dCodeCsv(dCodeIdD)
            dCodeCsv(dCodeIdD).Id = dCodeCsv_Id
            dCodeCsv(dCodeIdD).Name = dCodeCsv_Name
            dCodeCsv(dCodeIdD).Values = dCodeValue
            dCodeIdD = dCodeIdD + 1
        End If
        '
        dUpperLimitS = UBound(dSubInfoData.Item(ColCsv.CsvType))
        ' The remaining sources map one row to one element, with column positions following the
        ' order of each Col class; the first row overwrites the placeholder.
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dColCsv(dRowIdx)
            dColCsv(dRowIdx).Id = dSubInfoData.Item(ColCsv.CsvType)(dRowIdx)(0)
            dColCsv(dRowIdx).Name = dSubInfoData.Item(ColCsv.CsvType)(dRowIdx)(1)
            dColCsv(dRowIdx).Comment = dSubInfoData.Item(ColCsv.CsvType)(dRowIdx)(2)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(ColCodeCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dColCodeCsv(dRowIdx)
            dColCodeCsv(dRowIdx).ColId = dSubInfoData.Item(ColCodeCsv.CsvType)(dRowIdx)(0)
            dColCodeCsv(dRowIdx).CodeId = dSubInfoData.Item(ColCodeCsv.CsvType)(dRowIdx)(1)
        Next
        ' Only four columns are read; Schema, the fifth column declared for table.csv, is not
        ' stored.
        dUpperLimitS = UBound(dSubInfoData.Item(TableCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dTableCsv(dRowIdx)
            dTableCsv(dRowIdx).Id = dSubInfoData.Item(TableCsv.CsvType)(dRowIdx)(0)
            dTableCsv(dRowIdx).Name = dSubInfoData.Item(TableCsv.CsvType)(dRowIdx)(1)
            dTableCsv(dRowIdx).Comment = dSubInfoData.Item(TableCsv.CsvType)(dRowIdx)(2)
            dTableCsv(dRowIdx).Tag = dSubInfoData.Item(TableCsv.CsvType)(dRowIdx)(3)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(TableColCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dTableColCsv(dRowIdx)
            dTableColCsv(dRowIdx).TableId = dSubInfoData.Item(TableColCsv.CsvType)(dRowIdx)(0)
            dTableColCsv(dRowIdx).Id = dSubInfoData.Item(TableColCsv.CsvType)(dRowIdx)(1)
            dTableColCsv(dRowIdx).Name = dSubInfoData.Item(TableColCsv.CsvType)(dRowIdx)(2)
            dTableColCsv(dRowIdx).Comment = dSubInfoData.Item(TableColCsv.CsvType)(dRowIdx)(3)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(TableColCodeCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dTableColCodeCsv(dRowIdx)
            dTableColCodeCsv(dRowIdx).TableId = dSubInfoData.Item(TableColCodeCsv.CsvType)(dRowIdx)(0)
            dTableColCodeCsv(dRowIdx).ColId = dSubInfoData.Item(TableColCodeCsv.CsvType)(dRowIdx)(1)
            dTableColCodeCsv(dRowIdx).CodeId = dSubInfoData.Item(TableColCodeCsv.CsvType)(dRowIdx)(2)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(JoinColCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dJoinColCsv(dRowIdx)
            dJoinColCsv(dRowIdx).ColId = dSubInfoData.Item(JoinColCsv.CsvType)(dRowIdx)(0)
            dJoinColCsv(dRowIdx).LinkTableId = dSubInfoData.Item(JoinColCsv.CsvType)(dRowIdx)(1)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(JoinTableColCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dJoinTableColCsv(dRowIdx)
            dJoinTableColCsv(dRowIdx).TableId = dSubInfoData.Item(JoinTableColCsv.CsvType)(dRowIdx)(0)
            dJoinTableColCsv(dRowIdx).ColId = dSubInfoData.Item(JoinTableColCsv.CsvType)(dRowIdx)(1)
            dJoinTableColCsv(dRowIdx).LinkTableId = dSubInfoData.Item(JoinTableColCsv.CsvType)(dRowIdx)(2)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(TriggerCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dTriggerCsv(dRowIdx)
            dTriggerCsv(dRowIdx).TableId = dSubInfoData.Item(TriggerCsv.CsvType)(dRowIdx)(0)
            dTriggerCsv(dRowIdx).Id = dSubInfoData.Item(TriggerCsv.CsvType)(dRowIdx)(1)
            dTriggerCsv(dRowIdx).Name = dSubInfoData.Item(TriggerCsv.CsvType)(dRowIdx)(2)
            dTriggerCsv(dRowIdx).Comment = dSubInfoData.Item(TriggerCsv.CsvType)(dRowIdx)(3)
        Next
        dUpperLimitS = UBound(dSubInfoData.Item(FuncProcCsv.CsvType))
        For dRowIdx = 0 To dUpperLimitS
            ReDim Preserve dFuncProcCsv(dRowIdx)
            dFuncProcCsv(dRowIdx).Id = dSubInfoData.Item(FuncProcCsv.CsvType)(dRowIdx)(0)
            dFuncProcCsv(dRowIdx).Name = dSubInfoData.Item(FuncProcCsv.CsvType)(dRowIdx)(1)
            dFuncProcCsv(dRowIdx).Comment = dSubInfoData.Item(FuncProcCsv.CsvType)(dRowIdx)(2)
            dFuncProcCsv(dRowIdx).Tag = dSubInfoData.Item(FuncProcCsv.CsvType)(dRowIdx)(3)
        Next
        ' The copy goes element by element into a separate array. Because TableCsvCols is a
        ' structure, each assignment copies the fields, so the snapshot stays as loaded.
        ReDim dTableCsvOriginal(0)
        For dRowIdx = 0 To UBound(dTableCsv)
            ReDim Preserve dTableCsvOriginal(dRowIdx)
            dTableCsvOriginal(dRowIdx) = dTableCsv(dRowIdx)
        Next
        ReDim dTableColCsvOriginal(0)
        For dRowIdx = 0 To UBound(dTableColCsv)
            ReDim Preserve dTableColCsvOriginal(dRowIdx)
            dTableColCsvOriginal(dRowIdx) = dTableColCsv(dRowIdx)
        Next
        ' The starting size is replaced inside the loop: the last ReDim Preserve leaves the
        ' snapshot exactly as long as dTriggerCsv.
        ReDim dTriggerCsvOriginal(dUpperLimitS)
        For dRowIdx = 0 To UBound(dTriggerCsv)
            ReDim Preserve dTriggerCsvOriginal(dRowIdx)
            dTriggerCsvOriginal(dRowIdx) = dTriggerCsv(dRowIdx)
        Next
        ' As above, the loop's final ReDim Preserve sets the length to match dFuncProcCsv.
        ReDim dFuncProcCsvOriginal(dUpperLimitS)
        For dRowIdx = 0 To UBound(dFuncProcCsv)
            ReDim Preserve dFuncProcCsvOriginal(dRowIdx)
            dFuncProcCsvOriginal(dRowIdx) = dFuncProcCsv(dRowIdx)
        Next
        ' Starts with no errors; the array is handed to the write routines in UpdObjectCsv.
        ReDim dErrorInfo(-1)
    End Sub

#Region "Exclusion"
    ' **********************************************************************
    ' *  Name                : ExclusionJoinInfo()
    ' *  Function            : Exclude tables that are not applicable.
    ' *  Argument            : iTableViewList...DataTable (List for determining tables to display from tableView.cvs)
    ' *  Return Value        : NONE
    ' **********************************************************************
    Public Sub ExclusionJoinInfo(iTableViewList As DataTable)
        ' In both join arrays, keeps only the rows whose LinkTableId appears in the objid column
        ' of iTableViewList, in their original order. The result arrays start empty, so if nothing
        ' matches, both join arrays end with length 0 and getJoinTable then returns "" for every
        ' lookup.
        Dim wArrayCount As Long
        Dim dJoinColCsv_Before() As JoinColCsvCols = {}
        Dim dJoinTableColCsv_Before() As JoinTableColCsvCols = {}
        '
        wArrayCount = 0
        For wCount1 As Long = 0 To UBound(dJoinColCsv)
            ' Single quotes are doubled so the Id is read as one DataTable.Select string literal;
            ' for LinkTableId O'X the filter becomes objid = 'O''X'.
            If iTableViewList.Select("objid = '" & Replace(dJoinColCsv(wCount1).LinkTableId, "'", "''") & "'").Length > 0 Then
                ReDim Preserve dJoinColCsv_Before(wArrayCount)
                dJoinColCsv_Before(wArrayCount) = dJoinColCsv(wCount1)
                wArrayCount += 1
            End If
        Next
        ' Replaces the field with the filtered array; the dropped rows are not kept, so a later
        ' call can only narrow the set further.
        dJoinColCsv = dJoinColCsv_Before
        '
        wArrayCount = 0
        For wCount1 As Long = 0 To UBound(dJoinTableColCsv)
            If iTableViewList.Select("objid = '" & Replace(dJoinTableColCsv(wCount1).LinkTableId, "'", "''") & "'").Length > 0 Then
                ReDim Preserve dJoinTableColCsv_Before(wArrayCount)
                dJoinTableColCsv_Before(wArrayCount) = dJoinTableColCsv(wCount1)
                wArrayCount += 1
            End If
        Next
        dJoinTableColCsv = dJoinTableColCsv_Before
    End Sub
#End Region

#Region "Search"
    ''' <summary>
    ''' Looks up a column's Name and Comment, first in the table-column rows for iTableId and then,
    ''' if no Name was found, in the column-only rows. The arguments are trimmed and compared
    ''' case-insensitively, while stored Ids are compared untrimmed. TableId and Id in the result
    ''' echo the arguments as given.
    ''' </summary>
    Public Function getColInfo(iTableId As String, iColId As String) As TableColCsvCols
        getColInfo.TableId = iTableId
        getColInfo.Id = iColId
        getColInfo.Name = ""
        getColInfo.Comment = ""
        ' A blank column Id returns the echoed Ids with empty Name and Comment and skips both
        ' searches.
        If iColId.Trim = "" Then Exit Function
        If iTableId.Trim <> "" Then
            For wCount1 As Long = 0 To UBound(dTableColCsv)
                If dTableColCsv(wCount1).TableId.ToUpper = iTableId.Trim.ToUpper And
                    dTableColCsv(wCount1).Id.ToUpper = iColId.Trim.ToUpper Then
                    getColInfo.Name = dTableColCsv(wCount1).Name
                    getColInfo.Comment = dTableColCsv(wCount1).Comment
                    Exit For
                End If
            Next
        End If
        ' The fallback also runs when a table-column row matched but its Name is blank. For (T1,
        ' C1) with no table-col row but a col.csv row C1, Name and Comment come from col.csv.
        If getColInfo.Name = "" Then
            For wCount1 As Long = 0 To UBound(dColCsv)
                If dColCsv(wCount1).Id.ToUpper = iColId.Trim.ToUpper Then
                    getColInfo.Name = dColCsv(wCount1).Name
                    getColInfo.Comment = dColCsv(wCount1).Comment
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns one CodeCsvCols per requested Id, in request order. A case-insensitive match returns
    ''' the stored group; otherwise the entry is a stub with that Id and empty Name and Values. The
    ''' array must have at least one element, and only the first is checked for blank; a blank first
    ''' Id yields a single blank result.
    ''' </summary>
    Public Function getCodeInfo(iCodeId() As String) As CodeCsvCols()
        Dim wCount1 As Long
        Dim wValues() As CodeCsvValueCols = {}
        Dim wArrayCount As Long
        Dim wResult() As CodeCsvCols
        '
        wArrayCount = 0
        ReDim wResult(0)
        wResult(0).Id = ""
        wResult(0).Name = ""
        wResult(0).Values = {}
        If iCodeId(0).Trim = "" Then Return wResult
        For Each wCodeId As String In iCodeId
            ReDim Preserve wResult(wArrayCount)
            wResult(wArrayCount).Id = wCodeId
            wResult(wArrayCount).Name = ""
            wResult(wArrayCount).Values = wValues
            For wCount1 = 0 To UBound(dCodeCsv)
                If dCodeCsv(wCount1).Id.ToUpper = wCodeId.ToUpper Then
                    ' The whole stored group, including its Values array, replaces the stub; the
                    ' first matching group wins.
                    wResult(wArrayCount) = dCodeCsv(wCount1)
                    Exit For
                End If
            Next
            wArrayCount += 1
        Next
        getCodeInfo = wResult
    End Function
    ''' <summary>
    ''' Collects every code Id tied to the table and column in the table-column-code rows, uses the
    ''' column-only rows only when none is found, then delegates to the Id-list overload. For table
    ''' T and column C with rows (T,C,K1) and (T,C,K2), the result holds the K1 and K2 groups.
    ''' </summary>
    Public Function getCodeInfo(iTableId As String, iColId As String) As CodeCsvCols()
        Dim wCount1 As Long
        Dim wValues() As CodeCsvValueCols = {}
        Dim wArrayCount As Long
        Dim wCode() As String
        '
        wArrayCount = 0
        ReDim wCode(0)
        wCode(0) = ""
        ' A blank column returns the single blank result of the other overload.
        If iColId.Trim = "" Then Return getCodeInfo({""})
        If iTableId.Trim <> "" Then
            For wCount1 = 0 To UBound(dTableColCodeCsv)
                If dTableColCodeCsv(wCount1).TableId.ToUpper = iTableId.Trim.ToUpper And
                    dTableColCodeCsv(wCount1).ColId.ToUpper = iColId.Trim.ToUpper Then
                    ReDim Preserve wCode(wArrayCount)
                    wCode(wArrayCount) = dTableColCodeCsv(wCount1).CodeId
                    wArrayCount += 1
                End If
            Next
        End If
        ' wCode(0) is still blank only if the table-specific pass added nothing, which makes the
        ' column-only rows the fallback. If neither pass adds anything, wCode stays {""} and the
        ' result is one blank element.
        If wCode(0) = "" Then
            For wCount1 = 0 To UBound(dColCodeCsv)
                If dColCodeCsv(wCount1).ColId.ToUpper = iColId.Trim.ToUpper Then
                    ReDim Preserve wCode(wArrayCount)
                    wCode(wArrayCount) = dColCodeCsv(wCount1).CodeId
                    wArrayCount += 1
                End If
            Next
        End If
        getCodeInfo = getCodeInfo(wCode)
    End Function
    ''' <summary>
    ''' Returns the stored table row whose trimmed Id matches case-insensitively. On a miss it
    ''' returns a record with the trimmed argument as Id and empty fields; on a match the Id comes
    ''' back as stored.
    ''' </summary>
    Public Function getTableInfo(iTableId As String) As TableCsvCols
        getTableInfo.Id = iTableId.Trim
        getTableInfo.Name = ""
        getTableInfo.Comment = ""
        getTableInfo.Tag = ""
        If iTableId.Trim = "" Then Exit Function
        For wCount1 As Long = 0 To UBound(dTableCsv)
            If dTableCsv(wCount1).Id.Trim.ToUpper = iTableId.Trim.ToUpper Then
                getTableInfo = dTableCsv(wCount1)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the linked table Id for a column, preferring a row for the given table and falling
    ''' back to a row for the column alone, or "" when neither matches. Unlike the other lookups,
    ''' the arguments are neither trimmed nor checked for blank.
    ''' </summary>
    Public Function getJoinTable(iTableId As String, iColId As String) As String
        getJoinTable = ""
        For wCount1 As Long = 0 To UBound(dJoinTableColCsv)
            If dJoinTableColCsv(wCount1).TableId.ToUpper = iTableId.ToUpper And
                dJoinTableColCsv(wCount1).ColId.ToUpper = iColId.ToUpper Then
                getJoinTable = dJoinTableColCsv(wCount1).LinkTableId
                Exit For
            End If
        Next
        If getJoinTable = "" Then
            For wCount1 As Long = 0 To UBound(dJoinColCsv)
                If dJoinColCsv(wCount1).ColId.ToUpper = iColId.ToUpper Then
                    getJoinTable = dJoinColCsv(wCount1).LinkTableId
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Both a table Id and a trigger Id are required. On a miss the result keeps the Id argument,
    ''' with TableId, Name and Comment left empty.
    ''' </summary>
    Public Function getTriggerInfo(iTableId As String, iId As String) As TriggerCsvCols
        getTriggerInfo.TableId = ""
        getTriggerInfo.Id = iId
        getTriggerInfo.Name = ""
        getTriggerInfo.Comment = ""
        If iTableId.Trim = "" Or iId.Trim = "" Then Exit Function
        For wCount1 As Long = 0 To UBound(dTriggerCsv)
            If dTriggerCsv(wCount1).TableId.ToUpper = iTableId.Trim.ToUpper And
                dTriggerCsv(wCount1).Id.ToUpper = iId.Trim.ToUpper Then
                getTriggerInfo = dTriggerCsv(wCount1)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Only the blank check trims iId; the comparison uses it untrimmed, so surrounding spaces
    ''' prevent a match.
    ''' </summary>
    Public Function getFuncProcInfo(iId As String) As FuncProcCsvCols
        getFuncProcInfo.Id = iId
        getFuncProcInfo.Name = ""
        getFuncProcInfo.Comment = ""
        getFuncProcInfo.Tag = ""
        If iId.Trim = "" Then Exit Function
        For wCount1 As Long = 0 To UBound(dFuncProcCsv)
            If dFuncProcCsv(wCount1).Id.ToUpper = iId.ToUpper Then
                getFuncProcInfo = dFuncProcCsv(wCount1)
                Exit For
            End If
        Next
    End Function
#End Region

#Region "Update"
    ' *  Name                : UpdObjectCsv()
    ' *  Function            : update object.csv
    ' *  Return Value        : bool...true:Write or  false:not write 
    ' *
    Public Function UpdObjectCsv() As Boolean
        ' Compares the table, table-column, trigger and func/proc arrays with the constructor's
        ' snapshots and writes all four if any differs, returning whether it wrote. Ids are
        ' compared trimmed and case-insensitively; Name, Comment and Tag are trimmed but
        ' case-sensitive. So "Orders " against "Orders" is no change, while "orders" against
        ' "Orders" is a change. The snapshots are not refreshed, so a later call compares with the
        ' loaded data again.
        Dim wWriteSw As Boolean
        Dim wCount1 As Long
        '
        wWriteSw = False
        '
        If dTableCsvOriginal.Length <> dTableCsv.Length Then
            wWriteSw = True
        Else
            For wCount1 = 0 To UBound(dTableCsv)
                If dTableCsvOriginal(wCount1).Id.Trim.ToUpper <> dTableCsv(wCount1).Id.Trim.ToUpper Or
                    dTableCsvOriginal(wCount1).Name.Trim <> dTableCsv(wCount1).Name.Trim Or
                    dTableCsvOriginal(wCount1).Comment.Trim <> dTableCsv(wCount1).Comment.Trim Or
                    dTableCsvOriginal(wCount1).Tag.Trim <> dTableCsv(wCount1).Tag.Trim Then
                    wWriteSw = True
                    Exit For
                End If
            Next
        End If
        If dTableColCsvOriginal.Length <> dTableColCsv.Length Then
            wWriteSw = True
        Else
            For wCount1 = 0 To UBound(dTableColCsv)
                If dTableColCsvOriginal(wCount1).TableId.Trim.ToUpper <> dTableColCsv(wCount1).TableId.Trim.ToUpper Or
                    dTableColCsvOriginal(wCount1).Id.Trim.ToUpper <> dTableColCsv(wCount1).Id.Trim.ToUpper Or
                    dTableColCsvOriginal(wCount1).Name.Trim <> dTableColCsv(wCount1).Name.Trim Or
                    dTableColCsvOriginal(wCount1).Comment.Trim <> dTableColCsv(wCount1).Comment.Trim Then
                    wWriteSw = True
                    Exit For
                End If
            Next
        End If
        '
        If dTriggerCsvOriginal.Length <> dTriggerCsv.Length Then
            wWriteSw = True
        Else
            For wCount1 = 0 To UBound(dTriggerCsv)
                If dTriggerCsvOriginal(wCount1).TableId.Trim.ToUpper <> dTriggerCsv(wCount1).TableId.Trim.ToUpper Or
                    dTriggerCsvOriginal(wCount1).Id.Trim.ToUpper <> dTriggerCsv(wCount1).Id.Trim.ToUpper Or
                    dTriggerCsvOriginal(wCount1).Name.Trim <> dTriggerCsv(wCount1).Name.Trim Or
                    dTriggerCsvOriginal(wCount1).Comment.Trim <> dTriggerCsv(wCount1).Comment.Trim Then
                    wWriteSw = True
                    Exit For
                End If
            Next
        End If
        '
        If dFuncProcCsvOriginal.Length <> dFuncProcCsv.Length Then
            wWriteSw = True
        Else
            For wCount1 = 0 To UBound(dFuncProcCsv)
                If dFuncProcCsvOriginal(wCount1).Id.Trim.ToUpper <> dFuncProcCsv(wCount1).Id.Trim.ToUpper Or
                    dFuncProcCsvOriginal(wCount1).Name.Trim <> dFuncProcCsv(wCount1).Name.Trim Or
                    dFuncProcCsvOriginal(wCount1).Comment.Trim <> dFuncProcCsv(wCount1).Comment.Trim Or
                    dFuncProcCsvOriginal(wCount1).Tag.Trim <> dFuncProcCsv(wCount1).Tag.Trim Then
                    wWriteSw = True
                    Exit For
                End If
            Next
        End If
        '
        If wWriteSw Then
            ' The same source choice as in the constructor selects the writer, and dErrorInfo is
            ' passed along with the four arrays.
            If pExcelExits Then
                updSubInfoExcel(dTableCsv, dTableColCsv, dTriggerCsv, dFuncProcCsv, dErrorInfo)
            Else
                updSubInfoCsvFile(dTableCsv, dTableColCsv, dTriggerCsv, dFuncProcCsv, dErrorInfo)
            End If
        End If
        '
        UpdObjectCsv = wWriteSw
    End Function
#End Region

#Region " Structure  "
    ''' <summary>Information Code.csv</summary>
    Public Class CodeCsv
        ''' <summary>
        ''' CsvType is the key under which this source's rows are found in the loaded Collection.
        ''' ColCnt is the declared column count and RequireColNo lists column numbers counted from
        ''' 1; all four values are also gathered into CsvArray.
        ''' </summary>
        Public Const CsvType = "code.csv"
        Public Const ColCnt = 4
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2,3,4"
        ''' <summary>Information Code.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            ''' <summary>
            ''' Header labels, in the column order that the constructor reads by position: Id, Name,
            ''' value, value name.
            ''' </summary>
            Public Const CodeId = "Code Id."
            Public Const CodeName = "Code Name"
            Public Const CodeValue = "Code Value"
            Public Const CodeValueName = "Code Value Name"
        End Class
    End Class
    ''' <summary>Information col.csv</summary>
    Public Class ColCsv
        Public Const CsvType = "col.csv"
        Public Const ColCnt = 3
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2"
        ''' <summary>Information col.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const ColId = "Col Id."
            Public Const ColName = "Col Name"
            Public Const Comment = "Comment"
        End Class
    End Class
    ''' <summary>Information col-code.csv</summary>
    Public Class ColCodeCsv
        Public Const CsvType = "col-code.csv"
        Public Const ColCnt = 2
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2"
        ''' <summary>Information col-code.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const ColId = "Col Id."
            Public Const CodeId = "Code Id."
        End Class
    End Class
    ''' <summary>Information table.csv</summary>
    Public Class TableCsv
        Public Const CsvType = "table.csv"
        Public Const ColCnt = 5
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2"
        ''' <summary>Information table.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const TableId = "Table Id."
            Public Const TableName = "Table Name"
            Public Const Comment = "Comment"
            Public Const Tag = "Tag"
            Public Const [Schema] = "Schema"
        End Class
    End Class
    ''' <summary>Information table-col.csv</summary>
    Public Class TableColCsv
        Public Const CsvType = "table-col.csv"
        Public Const ColCnt = 4
        ''' <summary>
        ''' SepDotSw is True only for table-col, table-col-code and join-table-col, the three
        ''' sources whose rows are keyed by both a table Id and a column Id.
        ''' </summary>
        Public Const SepDotSw = True
        Public Const RequireColNo = "1,2,3"
        ''' <summary>Information table-col.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const TableId = "Table Id."
            Public Const ColId = "Col Id."
            Public Const ColName = "Col Name"
            Public Const Comment = "Comment"
        End Class
    End Class
    ''' <summary>Information table-col-code.csv</summary>
    Public Class TableColCodeCsv
        Public Const CsvType = "table-col-code.csv"
        Public Const ColCnt = 3
        Public Const SepDotSw = True
        Public Const RequireColNo = "1,2,3"
        ''' <summary>Information table-col-code.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const TableId = "Table Id."
            Public Const ColId = "Col Id."
            Public Const CodeId = "Code Id."
        End Class
    End Class
    ''' <summary>Information join-col.csv</summary>
    Public Class JoinColCsv
        Public Const CsvType = "join-col.csv"
        Public Const ColCnt = 2
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2"
        ''' <summary>Information join-col.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const ColId = "Col Id."
            Public Const LinkTableId = "Link Table Id."
        End Class
    End Class
    ''' <summary>Information join-table-col.csv</summary>
    Public Class JoinTableColCsv
        Public Const CsvType = "join-table-col.csv"
        Public Const ColCnt = 3
        Public Const SepDotSw = True
        Public Const RequireColNo = "1,2,3"
        ''' <summary>Information join-table-col.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const TableId = "Table Id."
            Public Const ColId = "Col Id."
            Public Const LinkTableId = "Link Table Id."
        End Class
    End Class
    ''' <summary>Information trigger.csv</summary>
    Public Class TriggerCsv
        Public Const CsvType = "trigger.csv"
        Public Const ColCnt = 4
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2,3"
        ''' <summary>Information trigger.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const TableId = "Table Id."
            Public Const Id = "Id."
            Public Const Name = "Name"
            Public Const Comment = "Comment"
        End Class
    End Class
    ''' <summary>Information func_proc.csv</summary>
    Public Class FuncProcCsv
        Public Const CsvType = "func_proc.csv"
        Public Const ColCnt = 4
        Public Const SepDotSw = False
        Public Const RequireColNo = "1,2"
        ''' <summary>Information func_proc.csv1ColumnDeclarationofInformation</summary>
        Public Class Col
            Public Const Id = "Id."
            Public Const Name = "Name"
            Public Const Comment = "Comment"
            Public Const Tag = "Tag"
        End Class
    End Class
    ''' <summary>Information code.csv</summary>
    Structure CodeCsvCols
        ''' <summary>
        ''' Id and Name come from a group's first row; Values holds one entry per row of the group.
        ''' </summary>
        Public Id As String
        Public Name As String
        Public Values() As CodeCsvValueCols
    End Structure
    ''' <summary>Information code.csv</summary>
    Structure CodeCsvValueCols
        Public Value As String
        Public ValueName As String
    End Structure
    ''' <summary>Information col-code.csv</summary>
    Structure ColCodeCsvCols
        Public ColId As String
        Public CodeId As String
    End Structure
    ''' <summary>Information col.csv</summary>
    Structure ColCsvCols
        Public Id As String
        Public Name As String
        Public Comment As String
    End Structure
    ''' <summary>Information join-col.csv</summary>
    Structure JoinColCsvCols
        Public ColId As String
        Public LinkTableId As String
    End Structure
    ''' <summary>Information join-table-col.csv</summary>
    Structure JoinTableColCsvCols
        Public TableId As String
        Public ColId As String
        Public LinkTableId As String
    End Structure
    ''' <summary>Information table.csv</summary>
    Structure TableCsvCols
        Public Id As String
        Public Name As String
        Public Comment As String
        Public Tag As String
    End Structure
    ''' <summary>Information trigger.csv</summary>
    Structure TriggerCsvCols 'Supplementary information about the trigger
        Public TableId As String
        Public Id As String
        Public Name As String
        Public Comment As String
    End Structure
    ''' <summary>Information func_proc.csv</summary>
    Structure FuncProcCsvCols 'Additional information of Func / Proc
        Public Id As String
        Public Name As String
        Public Comment As String
        Public Tag As String
    End Structure
    ''' <summary>Information table-col.csv</summary>
    Structure TableColCsvCols
        Public TableId As String
        Public Id As String
        Public Name As String
        Public Comment As String
    End Structure
    ''' <summary>Information table-col-code.csv</summary>
    Structure TableColCodeCsvCols
        Public TableId As String
        Public ColId As String
        Public CodeId As String
    End Structure
    ''' <summary>Error information</summary>
    Structure ErrorInfo
        Public CsvType As String
        Public ColLine As Long
        Public RowLine As Long
        Public Message As String
    End Structure
#End Region
End Class
