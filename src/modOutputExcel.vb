' Builds the Excel table-definition workbook from a template that is embedded as a resource and
' picked by paper size. The template is written next to the output as a working copy. It supplies
' the table-list and table-info XML maps and the COVER, LIST and TABLE sheets.
' creDatabaseInfoEXCEL fills a new blank workbook with COVER and LIST, then adds one filled TABLE
' sheet for each target table. creTableSheetLink adds a LIST entry that links to each new sheet,
' and releaseExcelObject frees every COM reference so the Excel process can exit once the workbook
' is saved.
Option Strict Off
Option Explicit On

Imports DatabaseDefine.modCommon
Imports DatabaseDefine.modTableDefine

Module modOutputExcel

    Public Function creDatabaseInfoEXCEL(ByVal iSettings As TypSettings,
                                    ByVal iLogPath As String) As Boolean

        Dim tableDt As DataTable

        On Error GoTo Catch_Exception

        Dim wResultBool As Boolean = False

        Dim strTablelist As String = ""
        Dim strTableinfo As String = ""
        Dim wLinkSheetName As String = ""

        Dim wSheetNum As Integer = 1
        Dim wTabSheetName As String

        Dim objappexcel As New Microsoft.Office.Interop.Excel.Application
        Dim objworkbooks As Microsoft.Office.Interop.Excel.Workbooks
        Dim objworkbook As Microsoft.Office.Interop.Excel.Workbook
        Dim objbookoutput As Microsoft.Office.Interop.Excel.Workbook
        Dim objwksheets As Object
        Dim objwksheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim objxmlmap As Microsoft.Office.Interop.Excel.XmlMap

        Dim wSheetName As String
        Dim wTemplateFIle() As Byte

        Dim wOutputFileName As String
        Dim wOutputPath As String

        Dim wLogTitle As String

        ' wOutputFileName is where the finished workbook is saved, while wOutputPath is the
        ' template working copy, which is deleted again on every exit path.
        wOutputFileName = getTableDefineExcelFileName(True, False, False, True, False)
        wTabSheetName = ""
        wOutputPath = pCurrentPath & ".\..\output\excel\" & getTableDefineExcelFileName(False, False, True, True, True)

        ' Only A4V_1 selects the vertical template; A4H_1 and every other paper setting fall back
        ' to the horizontal one.
        If iSettings.OutPaper = EnmPaperSize.A4H_1 Then
            wTemplateFIle = My.Resources.DatabaseDefineTemplete_a4h_01
        ElseIf iSettings.OutPaper = EnmPaperSize.A4V_1 Then
            wTemplateFIle = My.Resources.DatabaseDefineTemplete_a4v_01
        Else
            wTemplateFIle = My.Resources.DatabaseDefineTemplete_a4h_01
        End If

        If System.IO.File.Exists(wOutputPath) = True Then
            System.IO.File.Delete(wOutputPath)
        End If

        System.IO.File.WriteAllBytes(wOutputPath, wTemplateFIle)

        wLogTitle = "create excel table define"
        Call writeLog(iLogPath, wLogTitle & " ----- start -----", True)

        Dim wCommonXML As String = ""

        If loadFileXML(EnmDBObjectType.Common, "commoninfo", iLogPath, wCommonXML) = False Then
            GoTo Catch_Exception
        End If

        Dim wCommonDefine = New typCommonInfo(iSettings)

        If getCommonXML(wCommonXML, iLogPath, wCommonDefine) = False Then
            GoTo Catch_Exception
        End If

        Dim InitTableList As DataTable = getInitTableList()
        Dim TargetTableList As DataTable = getInitTableList()

        Dim allTableList As DataTable = getInitTableList()
        Dim allowList() As String = {}

        ' TargetTableList is filled from the common object list; allowList is passed empty.
        Call getTargetTableList(wCommonDefine.ObjectList, allTableList, allowList, iSettings, iLogPath, InitTableList, TargetTableList)

        ' The end line is written here as well, so the log keeps its start/end pair even though
        ' False is returned.
        If TargetTableList.Rows.Count = 0 Then
            Call writeLog(iLogPath, wLogTitle & " : 対象テーブルがありません", True)
            Call writeLog(iLogPath, wLogTitle & " ----- end -----", True)
            GoTo Catch_Exception
        End If

        ' objbookoutput is the template copy and only serves as a source of sheets and XML maps;
        ' objworkbook is a new blank workbook that becomes the saved output.
        objworkbooks = objappexcel.Workbooks

        objbookoutput = objworkbooks.Open(wOutputPath)
        objworkbook = objworkbooks.Add()

        Call creTableListXML(iSettings, TargetTableList, EnmOutType.EXCEL, iLogPath, strTablelist)
        Call creTestOutFileXML(EnmDBObjectType.Table, "List", strTablelist, "excel_")

        objxmlmap = objbookoutput.XmlMaps("tbllist")
        objxmlmap.AdjustColumnWidth = False

        ' Every occurrence of the marker text is removed from the XML before it is imported into
        ' the tbllist map.
        Call objxmlmap.ImportXml(strTablelist.Replace("XXXXXX", ""))
        ' Copying COVER before sheet 1 makes it the first sheet of the new workbook, ahead of its
        ' default sheets.
        Call objbookoutput.Worksheets("COVER").Copy(Before:=objworkbook.Sheets(1))
        Dim wStr As String = ""
        If iSettings.OutVersionT <> "" Then
            wStr = "バージョン：" & iSettings.OutVersionT
        End If
        objworkbook.Worksheets("COVER").Range("VERSION").Value = wStr
        wStr = ""
        If iSettings.OutCreDate <> "" Then
            wStr = "作成日：" & iSettings.OutCreDate
        End If
        ' OutCreDateNow overrides OutCreDate: with OutCreDate set and OutCreDateNow True, the cell
        ' shows today's date. With neither set, the cell is written as an empty string.
        If iSettings.OutCreDateNow = True Then
            wStr = "作成日：" & Format(Now, "yyyy/MM/dd")
        End If
        objworkbook.Worksheets("COVER").Range("CREATED_DATE").Value = wStr

        ' LIST goes directly after COVER, so these two are sheets 1 and 2 and any default sheets
        ' from Add() start at index 3.
        objbookoutput.Worksheets("LIST").Copy(After:=objworkbook.Worksheets("COVER"))

        ' シート削除
        For iDelSheetIdx As Integer = 3 To objworkbook.Worksheets.Count
            ' The For bounds are read once, so every pass deletes whatever sheet is now third.
            ' With 4 sheets the loop runs twice and leaves COVER and LIST; the guard keeps those
            ' two if the count drops early.
            If objworkbook.Worksheets.Count > 2 Then
                objworkbook.Worksheets(3).Delete()
            End If
        Next

        Dim wTableInfoXML As String = ""

        ' The template is closed unsaved, so its file stays unchanged for the per-table reopen
        ' below.
        objbookoutput.Close(False)
        releaseExcelObject(objbookoutput)

        ' The first TABLE copy is placed after LIST; after that, each copy goes after the previous
        ' table sheet, so sheets follow the target list order.
        wTabSheetName = "LIST"

        For Each wRow As DataRow In TargetTableList.Rows
            ' The template is reopened for every row because the tableinfo map is deleted after
            ' each import. Closing without saving returns a fresh template each time.
            objbookoutput = objworkbooks.Open(wOutputPath)

            objwksheets = objbookoutput.Worksheets

            If wRow("objtypeno") <> EnmDBObjectType.Table Then
                objbookoutput.Close(False)
                releaseExcelObject(objbookoutput)
                releaseExcelObject(objwksheets)

            Else
                wRow("objid") = retUpperLower(wRow("objid"), iSettings.IdUpperLower)

                ' objname is case-converted only when it matches objid ignoring case, so a
                ' descriptive name stays as written.
                If wRow("objid").ToUpper = wRow("objname").ToUpper() Then
                    wRow("objname") = retUpperLower(wRow("objname"), iSettings.IdUpperLower)
                End If

                wRow("schema") = retUpperLower(wRow("schema"), iSettings.IdUpperLower)

                ' Tables without a generated XML file under tablexml are skipped without a log
                ' line and without using a link row.
                If System.IO.File.Exists(pCurrentPath & ".\..\output\tablexml\" & wRow("objid").ToUpper() & ".xml") = True Then

                    Call writeLog(iLogPath, "  " & wRow("objid").ToString(), True)

                    If loadFileXML(EnmDBObjectType.Table, wRow("objid"), iLogPath, wTableInfoXML) = True Then
                        If getTableDataTable(iSettings, wTableInfoXML, iLogPath, tableDt) = True Then
                            Call creTableXML_HTML(wRow, EnmOutType.EXCEL, tableDt, wCommonDefine, "", "", "", {}, iSettings, iLogPath, wLinkSheetName, wSheetNum, {}, strTableinfo)
                            objxmlmap = objbookoutput.XmlMaps("tableinfo")
                            objxmlmap.AdjustColumnWidth = False
                            Call objxmlmap.ImportXml(strTableinfo.Replace("XXXXXX", ""))

                            objxmlmap.Delete()

                            objwksheet = objwksheets("TABLE")
                            objwksheet.Copy(after:=objworkbook.Worksheets.Item(wTabSheetName))

                            If wRow("objid").ToString.Length > 30 Then
                                '31文字以上はExcelシートのタブの文字数オーバーになるため30文字とする
                                wSheetName = Mid(wRow("objid"), 1, 30)
                            Else
                                wSheetName = wRow("objid")
                            End If

                            ' The copy was placed after the last sheet, so the last worksheet is
                            ' the new one being renamed.
                            objworkbook.Worksheets(objworkbook.Worksheets.Count).Name = retUpperLower(wSheetName, iSettings.IdUpperLower)
                            wTabSheetName = wSheetName

                            ' Link rows start at C3 and move down one row for each sheet created:
                            ' wSheetNum 1 gives C3, 2 gives C4. Skipped tables do not advance the
                            ' counter.
                            Call creTableSheetLink("C" & (wSheetNum + 2).ToString, objworkbook, retUpperLower(wSheetName, iSettings.IdUpperLower),
                                    retUpperLower(wRow("objid"), iSettings.IdUpperLower), iLogPath)

                            wSheetNum = wSheetNum + 1

                            releaseExcelObject(objwksheet)
                        End If
                    End If
                End If

                objbookoutput.Close(False)
                releaseExcelObject(objbookoutput)
                releaseExcelObject(objwksheets)
            End If
        Next

        '----------------------------------------
        ' cover sheet selected
        '----------------------------------------
        objwksheet = objworkbook.Worksheets("COVER")
        ' Activating COVER makes the saved workbook open on the cover sheet.
        objwksheet.Activate()

        'イベントログ出力中ポップアップを無効
        objappexcel.DisplayAlerts = False

        ' The file is saved in the xlsx (Open XML) format; with alerts off, an existing file at
        ' that name is replaced without a prompt.
        objworkbook.SaveAs(wOutputFileName, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
        objworkbook.Close()

        releaseExcelObject(objwksheet)
        releaseExcelObject(objworkbook)

        ' Collecting, waiting for finalizers and collecting again clears lingering COM wrappers
        ' before Quit. The second round after releasing the application lets the Excel process
        ' end.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        objappexcel.Quit()

        releaseExcelObject(objappexcel)

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        If System.IO.File.Exists(wOutputPath) = True Then
            System.IO.File.Delete(wOutputPath)
        End If

        Call writeLog(iLogPath, wLogTitle & " ----- end -----", True)

        Return True

' Both books are closed without saving. The template copy is removed, Excel is quit and False is
' returned. The early exits above (no common XML, no target tables) also end here, without an
' exception line in the log.
Catch_Exception:

        ' Either book may still be Nothing when the jump happens before Excel opened it.
        If Not objworkbook Is Nothing Then
            Call objworkbook.Close(False)
        End If

        If Not objbookoutput Is Nothing Then
            Call objbookoutput.Close(False)
        End If

        If System.IO.File.Exists(wOutputPath) = True Then
            System.IO.File.Delete(wOutputPath)
        End If

        ' releaseExcelObject returns False for Nothing, so variables that were never assigned can
        ' be passed here.
        Call releaseExcelObject(objwksheet)
        Call releaseExcelObject(objworkbook)
        Call releaseExcelObject(objbookoutput)

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        objappexcel.Quit()
        Call releaseExcelObject(objappexcel)

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ' Only a real runtime error sets Err, so the deliberate jumps above add no exception line.
        If Err.Number <> 0 Then Call writeLog(iLogPath, wLogTitle & " exception : " & Err.Number & " : " & Err.Description, True)

        Return wResultBool
    End Function

    ''' <summary>
    ''' Fully releases a COM reference with FinalReleaseComObject. It returns True when the count
    ''' reaches zero or the object is not COM, and False for Nothing or a nonzero remaining count.
    ''' Errors are swallowed, and because the parameter is ByRef, the caller's variable is always
    ''' set to Nothing.
    ''' </summary>
    Public Function releaseExcelObject(ByRef iObject As Object) As Boolean
        Dim wRet As Boolean = False

        Try
            If iObject Is Nothing Then
                wRet = False
            Else
                If System.Runtime.InteropServices.Marshal.IsComObject(iObject) Then
                    If System.Runtime.InteropServices.Marshal.FinalReleaseComObject(iObject) <> 0 Then
                    Else
                        wRet = True
                    End If
                Else
                    wRet = True
                End If
            End If
        Catch
        Finally
            iObject = Nothing
        End Try

        Return wRet
    End Function

    ''' <summary>
    ''' Adds a hyperlink in cell iCell of LIST that points to A1 of sheet iSheetName and shows
    ''' iTableId. The cell is then set to 9-point text without underline. A sheet name that does not
    ''' exist raises an error, which is logged, and False is returned.
    ''' </summary>
    Public Function creTableSheetLink(ByVal iCell As String,
                        ByRef iBook As Microsoft.Office.Interop.Excel.Workbook,
                        ByVal iSheetName As String,
                        ByVal iTableId As String,
                        ByVal iLogPath As String) As Boolean

        On Error GoTo Catch_Exception

        Dim wResultBool As Boolean = False

        Dim objwstarget As Microsoft.Office.Interop.Excel.Worksheet
        Dim objwslist As Microsoft.Office.Interop.Excel.Worksheet
        Dim objfont As Microsoft.Office.Interop.Excel.Font

        ' The name is matched against the renamed sheet, so the caller passes the same
        ' case-converted name it assigned.
        objwstarget = iBook.Worksheets(iSheetName)
        objwslist = iBook.Worksheets("LIST")

        ' "'"があるとISBLANKでFALSEとなり一覧にハイパーリンクが貼られないため
        objwstarget.Hyperlinks.Add(objwslist.Range(iCell), "", "'" & iSheetName & "'!A1", Type.Missing, iTableId)

        objfont = objwslist.Range(iCell).Font
        objfont.Size = 9
        objfont.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone

        releaseExcelObject(objwstarget)
        releaseExcelObject(objwslist)

        Return True

' Either worksheet may be Nothing here if its lookup failed; releaseExcelObject handles that.
Catch_Exception:

        Call writeLog(iLogPath, "create table link exception : " & Err.Number & " : " & Err.Description, True)

        releaseExcelObject(objwstarget)
        releaseExcelObject(objwslist)

        Return wResultBool
    End Function

End Module
