' Builds a browsable HTML data dictionary from XML definition files written earlier under the
' output folder. creDatabaseInfoHTML drives the whole run: it clears the previous site and opens
' the JavaScript arrays in data.js and tables.js. It then walks the target objects, turns each
' object's table, index, foreign-key, view and trigger XML into pages through template resources,
' and appends one row per page to those arrays; functions and procedures follow in the order
' orderFuncProcList gives. A single running number, wIdx, ties the rows of one object together
' across both files. addTagForReservedWord and then addTagTableLink mark up SQL source with span
' and anchor tags, and getCodeTable collects which tables use each code, object by object, so the
' code list page can be rendered once the loop ends.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net

Module modOutputHTML
    ''' <summary>
    ''' Module-level renderer, used once at the end of creDatabaseInfoHTML to write define.css from
    ''' the colour setting.
    ''' </summary>
    Private pHtmlColor As New clsHtmlColor
    ''' <summary>
    ''' Wraps each reserved word that addTagForReservedWord finds; the word between the two tags
    ''' keeps its original casing.
    ''' </summary>
    Private Const C_HTML_TAG_RESERVED_S = "<span class=""reserved"">"
    Private Const C_HTML_TAG_RESERVED_E = "</span>"
    ''' <summary>
    ''' Ends inside an open single-quoted href, so addTagTableLink must itself append the page path,
    ''' the time query and the closing quote, then the optional target attribute and the closing
    ''' "&gt;".
    ''' </summary>
    Private Const C_HTML_TAG_TABLE_LINK_S = "<a class=""tablelink"" href='"
    Private Const C_HTML_TAG_TABLE_LINK_E = "</a>"

    ''' <summary>
    ''' create HTML table define
    ''' </summary>
    ''' <param name="iSettings">definition information</param>
    ''' <param name="iLogPath">log file path</param>
    ''' <returns>True/False</returns>
    Public Function creDatabaseInfoHTML(ByVal iSettings As TypSettings, ByVal iLogPath As String) As Boolean
        ' Any runtime error jumps to the Err label, which returns False and logs the error number
        ' and description. This includes the exception thrown when getProcStatus reports a stop.
        ' BC_EXIT is skipped in that case, so the end marker is not logged.
        On Error GoTo Err

        ' The result starts as True and is only ever lowered. Some failures return at once and
        ' some jump to BC_EXIT. Failures of the per-object cre..._HTML builders only set False and
        ' let the loop go on, so a False result can still come with a largely complete site.
        creDatabaseInfoHTML = True : Dim wOutFilePath As String = ""

        Dim wXMLPath As String = ""

        Dim wTableInfoXML As String = "" : Dim wColListHTML As String = ""
        Dim wIdxInfoXML As String = "" : Dim wIdxListHTML As String = ""
        Dim wViewInfoXML As String = "" : Dim wViewInfoHTML As String = ""
        Dim wFkeyInfoXML As String = "" : Dim wFkeyListHTML As String = ""
        Dim wTriggerInfoXML As String = "" : Dim wTriggerListHeadHTML As String = "" : Dim wTriggerInfoHTML() As TypTriggerHTMLInfo = {}
        Dim wTriggerId As String = "" : Dim wTriggerName As String = "" : Dim wTriggerComment As String = ""
        Dim wEventName As String = ""
        Dim wTiming As String = ""
        Dim wFuncProcInfoXML As String = ""

        Dim wFilePath As String = ""
        Dim wImportData As String = ""
        Dim wLogoExt As String = ""
        Dim wTablesFilePath As String = ""

        Dim wDBInfoHTML As String = ""

        ' Running number shared by data.js and tables.js. It is raised only after a table or view
        ' page is written, and after each function page. The index, foreign-key, view and trigger
        ' rows written earlier in the same iteration therefore carry the same number as that
        ' object's own row.
        Dim wIdx As Integer = 1

        Dim wSQL As String = ""
        Dim wSQL_rend As String = "" : Dim wSQL_src As String = ""
        Dim wSQL_src_SRCHead As String = "" : Dim wSQL_src_SRC As String = ""
        Dim wUseTablelist As String = ""
        ' Opens a JavaScript array literal with an empty first element, so every later entry can
        ' begin with a comma. After the loops it is closed with "];" and appended to tables.js,
        ' following the tables array.
        Dim wUseTableStrList As String = vbCrLf & "useTables = [''"

        Dim wReadCSV_TabReplace As String = ""

        ' Replaced with each object's column data further down; creTableXML_HTML and getCodeTable
        ' then read it within the same iteration.
        Dim wTableRec As DataTable = getInitTableData()
        Dim wXMLOPJ1 As New System.Xml.XmlDocument
        Dim wProcName As String = "create html table define"

        Call writeLog(iLogPath, wProcName & " ----- start -----")

        ' A status of "0" means a stop was requested; the Err handler catches the thrown exception
        ' and turns it into a False result.
        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        ' The previous site is copied only when its data.js exists, that is, when an earlier run
        ' got as far as writing it. The copy goes to a new folder under output\backup\wwwdir,
        ' named by the current time to the second followed by _dbdef.
        If iSettings.FileBackupSw = True Then '出力キャッチファイルのバックアップ
            Call writeLog(iLogPath, "html backup")
            wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\js\data.js"
            If File.Exists(wFilePath) = True Then
                Call writeLog(iLogPath, "html backup")
                My.Computer.FileSystem.CopyDirectory(pCurrentPath & ".\..\output\wwwdir\dbdef\", pCurrentPath & ".\..\output\backup\wwwdir\" & Format(Now(), "yyyy-MM-dd_HH-mm-ss") & "_dbdef\")
            End If
        End If

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        ' index.html is written only when it is missing, so an existing one survives every run.
        ' Which resource is used depends on whether pCommandLineArg equals one fixed value.
        wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\index.html"
        If File.Exists(wFilePath) = False Then
            If pCommandLineArg = "taltetradatabasedefine6789" Then
                wImportData = My.Resources.index_sp
            Else
                wImportData = My.Resources.index
            End If
            wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\index.html"
            If File.Exists(wFilePath) = True Then
                File.Delete(wFilePath)
            End If
            Call File.WriteAllText(wFilePath, wImportData)
        End If

        '出力フォルダ内の既存ファイルを削除
        Call writeLog(iLogPath, "html delete")
        ' Each generated subfolder is emptied before anything new is written into it. If any
        ' delete fails, the function returns False at once, before pagetitle.js, data.js or
        ' tables.js are touched.
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\entity\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\entity_idx\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\entity_view\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\entity_fk\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\entity_trig\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\db_src\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\wwwdir\dbdef\other\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        ' In the images folder only files matching logo.* are removed. This clears the way for the
        ' File.Copy of the logo near the end, since that overload does not overwrite an existing
        ' file.
        If dirFileRegexDelete(".\..\output\wwwdir\dbdef\images\", "logo.*", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function
        If dirFileAllDelete(pCurrentPath & ".\..\output\TestXML\", iLogPath) = False Then creDatabaseInfoHTML = False : Exit Function

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        ' pagetitle.js is deleted and then written again through writeLog, which here appends one
        ' line to the named file, so the file holds only this run's title line.
        wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\js\pagetitle.js"
        If File.Exists(wFilePath) = True Then
            Call File.Delete(wFilePath)
        End If
        If iSettings.HtmlPageTitle = "" Then
            Call writeLog(wFilePath, "document.title = 'Database Define " & C_VERSION & "';", False)
        Else
            ' Backslashes are doubled before quotes are escaped; in the other order, the backslash
            ' added in front of each quote would itself be doubled. Example: a title of It's
            ' becomes document.title = 'It\'s';.
            Call writeLog(wFilePath, "document.title = '" & iSettings.HtmlPageTitle.Replace("\", "\\").Replace("'", "\'") & "';", False)
        End If

        ' data.js starts with "dat = [''" and tables.js with "tables = [''". The empty first
        ' element lets every row written later begin with ",'", and both arrays are closed with
        ' "];" after the function loop.
        wOutFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\js\data.js"
        If File.Exists(wOutFilePath) = True Then
            Call File.Delete(wOutFilePath)
        End If
        Call writeLog(wOutFilePath, "dat = [''", False)

        wTablesFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\js\tables.js"
        If File.Exists(wTablesFilePath) = True Then
            Call File.Delete(wTablesFilePath)
        End If
        Call writeLog(wTablesFilePath, "tables = [''", False)

        Call writeLog(iLogPath, "table html output")

        Dim wCommonXML As String = ""

        ' Without the common-info XML nothing is generated. It supplies the object list used for
        ' target selection and for the function loop, and the database values written into
        ' database.js.
        If loadFileXML(EnmDBObjectType.Common, "commoninfo", iLogPath, wCommonXML) = False Then
            creDatabaseInfoHTML = False
            Exit Function
        End If
        Dim wTypCommonInfo As New typCommonInfo(iSettings)
        If getCommonXML(wCommonXML, iLogPath, wTypCommonInfo) = False Then creDatabaseInfoHTML = False : Exit Function

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        Call judgeSchemaMany(wTypCommonInfo.ObjectList)

        Call judgeUpperLower(iSettings)

        Dim wTargetTable As DataTable = getInitTableList()
        Dim wOutObj As DataTable = getInitTableList()
        Dim wTargetObj As DataTable = getInitTableList()
        ' wOutObj receives the objects to document. It is also the table list that addTagTableLink
        ' searches and that creForeignKeyXML_HTML receives, so its contents decide which names in
        ' SQL become links. When it is empty, the run logs a message and returns False without
        ' writing any page.
        Call getTargetTableList(wTypCommonInfo.ObjectList, wTargetObj, {}, iSettings, iLogPath, wTargetTable, wOutObj)

        If wOutObj.Rows.Count = 0 Then
            Call writeLog(iLogPath, wProcName & " : 対象テーブルがありません")
            Call writeLog(iLogPath, wProcName & " ----- end -----")
            creDatabaseInfoHTML = False
            Exit Function
        End If

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        ' Stays an empty array unless views are targeted; creTableXML_HTML receives it either way.
        Dim wViewInfoALL() As Collection = {}
        If iSettings.TargetView = True Then
            wViewInfoALL = GetViewInfoALL(iLogPath)
        End If

        ' Holds one entry per code from the code CSV. Each entry's TableId array starts with a
        ' single "" slot that getCodeTable fills before it grows the array. With no codes, the
        ' ReDim below leaves one entry whose CodeId is Nothing, and getCodeTable reads that as
        ' nothing to collect.
        Dim wCodeTable() As typCodeTable
        Dim wCodeTableIdx As Long = 0
        ReDim Preserve wCodeTable(wCodeTableIdx)
        For Each wCodeCsvCols As clsSubInfo.CodeCsvCols In pSubInfo.dCodeCsv
            ReDim Preserve wCodeTable(wCodeTableIdx)
            wCodeTable(wCodeTableIdx).CodeId = wCodeCsvCols.Id
            ReDim Preserve wCodeTable(wCodeTableIdx).TableId(0)
            wCodeTable(wCodeTableIdx).TableId(0) = ""
            wCodeTableIdx = wCodeTableIdx + 1
        Next wCodeCsvCols

        Call pSubInfo.ExclusionJoinInfo(wOutObj)
        Dim wOutObjRec_1 As DataRow
        For Each wOutObjRec_1 In wOutObj.Rows

            If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

            ' View, materialized view and their synonym types are skipped unless views are
            ' targeted; every other object type is always processed.
            If iSettings.TargetView = True OrElse Not (wOutObjRec_1("objtypeno") = CStr(EnmDBObjectType.View) Or wOutObjRec_1("objtypeno") = CStr(EnmDBObjectType.MView) _
                                                       Or wOutObjRec_1("objtypeno") = CStr(EnmDBObjectType.ViewSyn) Or wOutObjRec_1("objtypeno") = CStr(EnmDBObjectType.MViewSyn)) Then

                ' objid is recased per IdUpperLower. objname is recased only when it differs from
                ' objid in case alone, so a separate display name keeps its spelling, and a blank
                ' name falls back to the recased objid. Example: objid "orders" with name "ORDERS"
                ' gives both in the configured case; the name "Order header" stays as it is.
                wOutObjRec_1("objid") = retUpperLower(wOutObjRec_1("objid"), iSettings.IdUpperLower)
                If wOutObjRec_1("objid").ToUpper = wOutObjRec_1("objname").ToUpper Then
                    wOutObjRec_1("objname") = retUpperLower(wOutObjRec_1("objname"), iSettings.IdUpperLower)
                End If
                If wOutObjRec_1("objname") = "" Then
                    wOutObjRec_1("objname") = retUpperLower(wOutObjRec_1("objid"), iSettings.IdUpperLower)
                End If
                wOutObjRec_1("schema") = retUpperLower(wOutObjRec_1("schema"), iSettings.IdUpperLower)

                Call writeLog(iLogPath, "  " & wOutObjRec_1("objid").ToString())

                '定義XMLファイル存在チェック
                wXMLPath = pCurrentPath & ".\..\output\tablexml\" & wOutObjRec_1("objid").ToUpper & ".xml"
                If File.Exists(wXMLPath) = True Then
                    wTableInfoXML = ""
                    If loadFileXML(EnmDBObjectType.Table, wOutObjRec_1("objid"), iLogPath, wTableInfoXML) = False Then
                        ' GoTo BC_EXIT abandons the remaining objects and every file written after
                        ' the loop: the closing brackets of data.js and tables.js, database.js,
                        ' environment.js and the rest. It still logs the end marker.
                        creDatabaseInfoHTML = False : GoTo BC_EXIT
                    End If

                    wTableRec = getInitTableData()

                    If getTableDataTable(iSettings, wTableInfoXML, iLogPath, wTableRec) = False Then
                        Call writeLog(iLogPath, wProcName & " : " & "定義情報テーブル処理に失敗しました")
                        creDatabaseInfoHTML = False : GoTo BC_EXIT
                    End If

                    ' Reset for each object because creTableXML_HTML receives it below. Without
                    ' the reset, a table with no index file would be given the previous table's
                    ' index XML. The foreign-key, view and trigger variables are reset for the
                    ' same reason.
                    wIdxInfoXML = ""
                    wXMLPath = pCurrentPath & ".\..\output\indexxml\" & wOutObjRec_1("objid").ToUpper & ".xml"
                    If File.Exists(wXMLPath) = True Then
                        Call writeLog(iLogPath, "    index html create")
                        wIdxListHTML = ""
                        If loadFileXML(EnmDBObjectType.Index, wOutObjRec_1("objid"), iLogPath, wIdxInfoXML) = True Then
                            ' A failure here only lowers the result, and the page is still
                            ' rendered from whatever wIdxListHTML holds. A failure of creXML2HTML,
                            ' by contrast, ends the object loop.
                            If creIndexXML_HTML(wIdxInfoXML, wOutObjRec_1, wTableRec, wTypCommonInfo, iSettings, iLogPath, wOutFilePath, wIdx, wIdxListHTML) = False Then
                                creDatabaseInfoHTML = False
                            End If
                            Call creTestOutFileXML(EnmDBObjectType.Index, wOutObjRec_1("objid"), wIdxListHTML, "html_")
                        End If
                        wDBInfoHTML = ""
                        wImportData = My.Resources.IndexInfo
                        ' creXML2HTML merges the intermediate XML into the template resource and
                        ' returns the finished page text in wDBInfoHTML; every page type below
                        ' follows the same pattern.
                        If creXML2HTML(wIdxListHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                            creDatabaseInfoHTML = False : GoTo BC_EXIT
                        End If
                        wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\entity_idx\" & wOutObjRec_1("objid").ToString.ToUpper & ".html"
                        Call writeLog(wFilePath, wDBInfoHTML, False)
                    End If

                    '制約定義情報xml処理 
                    wFkeyInfoXML = ""
                    ' Foreign-key pages follow the index pattern. creForeignKeyXML_HTML also
                    ' receives the whole wOutObj list, not just the current object.
                    wXMLPath = pCurrentPath & ".\..\output\foreignkeyxml\" & wOutObjRec_1("objid").ToUpper & ".xml"
                    If File.Exists(wXMLPath) = True Then
                        Call writeLog(iLogPath, "    foreign key html create")
                        If loadFileXML(EnmDBObjectType.ForeignKey, wOutObjRec_1("objid"), iLogPath, wFkeyInfoXML) = True Then
                            If creForeignKeyXML_HTML(wFkeyInfoXML, wOutObjRec_1, wOutObj, wTypCommonInfo, iSettings, iLogPath, wOutFilePath, wIdx, wFkeyListHTML) = False Then
                                creDatabaseInfoHTML = False
                            End If
                            Call creTestOutFileXML(EnmDBObjectType.ForeignKey, wOutObjRec_1("objid"), wFkeyListHTML, "html_")
                        End If

                        wDBInfoHTML = ""
                        wImportData = My.Resources.ForeignKeyInfo
                        If creXML2HTML(wFkeyListHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                            creDatabaseInfoHTML = False : GoTo BC_EXIT
                        End If
                        wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\entity_fk\" & wOutObjRec_1("objid").ToString.ToUpper & ".html"
                        Call writeLog(wFilePath, wDBInfoHTML, False)

                        Call creTestOutFileXML(EnmDBObjectType.ForeignKey, wOutObjRec_1("objid"), wFkeyListHTML, "old_")

                    End If

                    ' The view page is built for any object that has a view XML file, as long as
                    ' views are targeted.
                    If iSettings.TargetView = True Then

                        wViewInfoXML = "" : wSQL_src = "" : wSQL_rend = ""

                        wXMLPath = pCurrentPath & ".\..\output\viewxml\" & wOutObjRec_1("objid").ToUpper & ".xml"
                        If File.Exists(wXMLPath) = True Then
                            Call writeLog(iLogPath, "    view html create")
                            wViewInfoHTML = ""
                            If loadFileXML(EnmDBObjectType.View, wOutObjRec_1("objid"), iLogPath, wViewInfoXML) = True Then
                                ' Besides the view XML, this returns the view's SQL text in
                                ' wSQL_src, which is used both for the page and for the data.js
                                ' row.
                                If creViewXML_HTML(wViewInfoXML, wOutObjRec_1, wTypCommonInfo, iSettings, iLogPath, wViewInfoHTML, wSQL_src) = False Then
                                    creDatabaseInfoHTML = False
                                End If
                                Call creTestOutFileXML(EnmDBObjectType.View, wOutObjRec_1("objid"), wViewInfoHTML, "html_")
                            End If

                            wDBInfoHTML = ""
                            wImportData = My.Resources.ViewInfo
                            If creXML2HTML(wViewInfoHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                                creDatabaseInfoHTML = False : GoTo BC_EXIT
                            End If

                            ' Reserved words are tagged first, and table links are then added to
                            ' the tagged text. The page receives the result through repHTML under
                            ' the "view" key.
                            wSQL_rend = addTagTableLink(addTagForReservedWord(wSQL_src), wOutObj)
                            wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\entity_view\" & wOutObjRec_1("objid").ToString.ToUpper & ".html"
                            Call writeLog(wFilePath, repHTML(wDBInfoHTML, "view", wSQL_rend), False)
                            ' The intermediate view XML is parsed again to read
                            ' header/usetablelist. If any of these nodes is missing, Item(0)
                            ' returns Nothing and the next call throws, which sends the whole run
                            ' to the Err handler.
                            wXMLOPJ1.InnerXml = wViewInfoHTML
                            wUseTablelist = wXMLOPJ1.DocumentElement.SelectNodes("//viewinfo").Item(0).SelectNodes("header").Item(0) _
                                                                    .SelectNodes("usetablelist").Item(0).InnerText
                            If wUseTablelist.Trim <> "" Then
                                ' An entry has the form ,'wIdx,objid,usetablelist'. For example,
                                ' with wIdx 3 and objid V_SALES the entry begins ,'3,V_SALES,.
                                ' Objects with a blank list get no entry.
                                wUseTableStrList = wUseTableStrList & vbCrLf & ",'" & wIdx.ToString & "," & wOutObjRec_1("objid") & "," & wUseTablelist & "'"
                            End If
                            ' HtmlEncode turns "'" into "&#39;", so a field value cannot end the
                            ' single-quoted JavaScript string. wSQL_src comes already encoded.
                            Call writeLog(wOutFilePath, ",'" & wIdx.ToString & "," & WebUtility.HtmlEncode(wOutObjRec_1("objid")) & "," &
                            encodeCSV(wSQL_src, True) & ",'", False)
                        End If

                    End If

                    ' Trigger pages are built only when triggers are targeted and the object has a
                    ' trigger XML file.
                    If iSettings.TargetTrigger = True Then

                        wTriggerInfoXML = "" : wSQL_src = "" : wSQL_rend = ""

                        wXMLPath = pCurrentPath & ".\..\output\triggerxml\" & wOutObjRec_1("objid").ToUpper & ".xml"
                        ' Emptied for every object, so neither the trigger loop nor
                        ' creTableXML_HTML sees the previous table's triggers. This happens only
                        ' when triggers are targeted; otherwise the array stays empty from its
                        ' declaration.
                        ReDim wTriggerInfoHTML(-1)
                        If File.Exists(wXMLPath) = True Then
                            Call writeLog(iLogPath, "    trigger html create")
                            wTriggerListHeadHTML = ""

                            If loadFileXML(EnmDBObjectType.Trigger, wOutObjRec_1("objid"), iLogPath, wTriggerInfoXML) = True Then
                                If creTriggerXML_HTML(wTriggerInfoXML, wOutObjRec_1, wTypCommonInfo, iSettings, iLogPath, wTriggerListHeadHTML, wTriggerInfoHTML) = False Then
                                    creDatabaseInfoHTML = False
                                End If
                                Call creTestOutFileXML(EnmDBObjectType.Trigger, wOutObjRec_1("objid"), wTriggerListHeadHTML, "html_")
                                ' Each entry carries a trigger id, that trigger's intermediate XML
                                ' and its source. Each trigger's XML is handed to
                                ' creTestOutFileXML under the name objid.triggerid.
                                For Each wTriggerInfoHTMLRec In wTriggerInfoHTML
                                    Call creTestOutFileXML(EnmDBObjectType.Trigger, wOutObjRec_1("objid") & "." & wTriggerInfoHTMLRec.sTriggerId, wTriggerInfoHTMLRec.sTriggerXML, "html_")
                                Next wTriggerInfoHTMLRec
                            End If
                            ' The table's trigger list page uses the TriggerInfo template. Each
                            ' trigger then gets its own page from TriggerInfo_sub, which is loaded
                            ' once before the loop.
                            wImportData = My.Resources.TriggerInfo
                            wDBInfoHTML = ""
                            If creXML2HTML(wTriggerListHeadHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                                creDatabaseInfoHTML = False : GoTo BC_EXIT
                            End If
                            wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\entity_trig\" & wOutObjRec_1("objid").ToString.ToUpper & ".html"
                            Call writeLog(wFilePath, wDBInfoHTML, False)

                            wImportData = My.Resources.TriggerInfo_sub
                            For Each wTriggerInfoHTMLRec In wTriggerInfoHTML
                                wTriggerListHeadHTML = wTriggerInfoHTMLRec.sTriggerXML
                                wDBInfoHTML = ""
                                If creXML2HTML(wTriggerListHeadHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                                    creDatabaseInfoHTML = False : GoTo BC_EXIT
                                End If
                                ' Keeps the trigger source as it came, before the lines below
                                ' overwrite the record's source with tagged HTML; this copy is
                                ' what goes into data.js.
                                wReadCSV_TabReplace = wTriggerInfoHTMLRec.sTriggerSrc
                                ' Unlike view source, trigger source is HTML-encoded here before
                                ' the tags are added. Its links carry target 'main'.
                                wSQL_rend = addTagTableLink(addTagForReservedWord(WebUtility.HtmlEncode(wTriggerInfoHTMLRec.sTriggerSrc)), wOutObj, "main")
                                wTriggerInfoHTMLRec.sTriggerSrc = wSQL_rend
                                '出力処理
                                wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\entity_trig\" & wOutObjRec_1("objid").ToString.ToUpper & "." & wTriggerInfoHTMLRec.sTriggerId.ToUpper & ".html"
                                ' Each trigger's page is named TABLEID.TRIGGERID.html, both
                                ' upper-cased, and sits beside the table's trigger list page.
                                Call writeLog(wFilePath, repHTML(wDBInfoHTML, "trigger", wSQL_rend), False)

                                wXMLOPJ1.InnerXml = wTriggerListHeadHTML
                                ' Uses the same header lookup as for views, and here it also reads
                                ' the trigger id, name, event, timing and comment. A missing node
                                ' again throws into the Err handler.
                                wUseTablelist = wXMLOPJ1.DocumentElement.SelectNodes("//triggerinfosub").Item(0).SelectNodes("header").Item(0) _
                                                                        .SelectNodes("usetablelist").Item(0).InnerText
                                If wUseTablelist.Trim <> "" Then
                                    wUseTableStrList = wUseTableStrList & vbCrLf & ",'" & wIdx.ToString & "," & wTriggerInfoHTMLRec.sTriggerId & "," & wUseTablelist & "'"
                                End If
                                wTriggerId = wXMLOPJ1.DocumentElement.SelectNodes("//triggerinfosub").Item(0).SelectNodes("header").Item(0) _
                                                                        .SelectNodes("triggerid").Item(0).InnerText
                                wTriggerName = wXMLOPJ1.DocumentElement.SelectNodes("//triggerinfosub").Item(0).SelectNodes("header").Item(0) _
                                                                        .SelectNodes("triggername").Item(0).InnerText
                                wEventName = wXMLOPJ1.DocumentElement.SelectNodes("//triggerinfosub").Item(0).SelectNodes("header").Item(0) _
                                                                        .SelectNodes("eventname").Item(0).InnerText
                                wTiming = wXMLOPJ1.DocumentElement.SelectNodes("//triggerinfosub").Item(0).SelectNodes("header").Item(0) _
                                                                        .SelectNodes("timing").Item(0).InnerText
                                wTriggerComment = wXMLOPJ1.DocumentElement.SelectNodes("//triggerinfosub").Item(0).SelectNodes("header").Item(0) _
                                                                        .SelectNodes("triggercomment").Item(0).InnerText

                                ' Row layout: wIdx, encoded source, table name, table comment,
                                ' event name, timing. It shares wIdx with the table row written
                                ' below in the same iteration.
                                Call writeLog(wOutFilePath, ",'" & wIdx.ToString & "," &
                                    WebUtility.HtmlEncode(encodeCSV(wReadCSV_TabReplace, True)) & "," &
                                    WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("objname"), True)) & "," &
                                    WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("objcomment"), True)) & "," &
                                    wEventName & "," & wTiming & ",'", False)
                            Next wTriggerInfoHTMLRec
                        End If
                    End If

                    ' The table page is built for tables and table synonyms, and for the view
                    ' types only when views are targeted. The row's type value is compared with
                    ' the enum through implicit conversion.
                    If wOutObjRec_1("objtypeno") = EnmDBObjectType.Table Or wOutObjRec_1("objtypeno") = EnmDBObjectType.TableSyn Or
                        ((wOutObjRec_1("objtypeno") = EnmDBObjectType.View Or wOutObjRec_1("objtypeno") = EnmDBObjectType.MView Or
                        wOutObjRec_1("objtypeno") = EnmDBObjectType.ViewSyn Or wOutObjRec_1("objtypeno") = EnmDBObjectType.MViewSyn) And iSettings.TargetView = True) Then

                        Call writeLog(iLogPath, "    table html create")

                        wFilePath = pCurrentPath & ".\..\output\tablexml\" & wOutObjRec_1("objid").ToUpper & ".xml"

                        wColListHTML = ""
                        If File.Exists(wFilePath) = True Then
                            ' Receives the index, foreign-key and view XML and the trigger array
                            ' gathered above for this same object, which is why each of them is
                            ' reset at the start of each object.
                            If creTableXML_HTML(wOutObjRec_1, EnmOutType.HTML, wTableRec, wTypCommonInfo, wIdxInfoXML, wFkeyInfoXML, wViewInfoXML, wTriggerInfoHTML, iSettings, iLogPath, wOutFilePath, wIdx, wViewInfoALL, wColListHTML) = False Then
                                creDatabaseInfoHTML = False
                            End If
                            Call creTestOutFileXML(EnmDBObjectType.Table, wOutObjRec_1("objid"), wColListHTML, "html_")
                            wDBInfoHTML = ""
                            wImportData = My.Resources.TableInfo
                            If creXML2HTML(wColListHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                                creDatabaseInfoHTML = False : GoTo BC_EXIT
                            End If
                            wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\entity\" & wOutObjRec_1("objid").ToString.ToUpper & ".html"
                            Call writeLog(wFilePath, wDBInfoHTML, False)
                            ' data.js row: wIdx, objid, name, comment, tag, schema. tables.js gets
                            ' the same fields followed by objtypeno.
                            Call writeLog(wOutFilePath, ",'" & wIdx.ToString & "," &
                            WebUtility.HtmlEncode(wOutObjRec_1("objid")) & "," &
                            WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("objname"), False)) & "," &
                            WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("objcomment"), False)) & "," &
                            WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("tag"), False)) & "," &
                            WebUtility.HtmlEncode(wOutObjRec_1("schema")) & ",'", False)

                            Call writeLog(wTablesFilePath, ",'" & wIdx.ToString & "," &
                            WebUtility.HtmlEncode(wOutObjRec_1("objid")) & "," &
                            WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("objname"), False)) & "," &
                            WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("objcomment"), False)) & "," &
                            WebUtility.HtmlEncode(encodeCSV(wOutObjRec_1("tag"), False)) & "," &
                            WebUtility.HtmlEncode(wOutObjRec_1("schema")) & "," &
                            wOutObjRec_1("objtypeno") & ",'", False)

                            ' Example: if the first table also has a view page, its view row and
                            ' its table row are both written as ,'1,...; the next object then uses
                            ' 2.
                            wIdx = wIdx + 1
                        End If
                    End If

                    'コード一覧テーブル処理
                    Call getCodeTable(pSubInfo, wCodeTable, wOutObjRec_1("objid"), wTableRec)
                End If
            End If
        Next wOutObjRec_1

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        ' Functions and procedures are taken from the full object list by the four listed
        ' objtypeno codes, not from wOutObj. They are copied into a fresh list with exist_idx,
        ' exist_fk and exist_tr set to "0".
        If iSettings.TargetFunc = True Then
            Call writeLog(iLogPath, "func/proc html output")

            Dim wFuncProcList As DataTable = getInitTableList()
            Dim wNewRec As DataRow
            For Each wObjectRec As DataRow In wTypCommonInfo.ObjectList.Rows
                If wObjectRec("objtypeno") = "10" Or wObjectRec("objtypeno") = "11" Or
                   wObjectRec("objtypeno") = "12" Or wObjectRec("objtypeno") = "14" Then
                    wNewRec = wFuncProcList.NewRow
                    wNewRec("objid") = wObjectRec("objid")
                    wNewRec("objname") = wObjectRec("objname")
                    wNewRec("objcomment") = wObjectRec("objcomment")
                    wNewRec("tag") = wObjectRec("tag")
                    wNewRec("schema") = wObjectRec("schema")
                    wNewRec("objtypeno") = wObjectRec("objtypeno")
                    wNewRec("primarykeyid") = wObjectRec("primarykeyid")
                    wNewRec("addtableflg") = wObjectRec("addtableflg")
                    wNewRec("orgobjid") = wObjectRec("orgobjid")
                    wNewRec("exist_idx") = "0"
                    wNewRec("exist_fk") = "0"
                    wNewRec("exist_tr") = "0"
                    wFuncProcList.Rows.Add(wNewRec)
                End If
            Next wObjectRec

            Dim wOutObjRec2 = getInitTableList()
            ' Objects named in the function/procedure CSV come first, in CSV order; the rest
            ' follow in object-list order.
            Dim wOrderedFuncProcList As DataTable = orderFuncProcList(wFuncProcList)
            Dim wSRCData As String = ""
            For Each wFuncProcRec As DataRow In wOrderedFuncProcList.Rows

                ' Applies the same identifier and name casing rules as the object loop.
                wFuncProcRec("objid") = retUpperLower(wFuncProcRec("objid"), iSettings.IdUpperLower)
                If wFuncProcRec("objid").ToUpper = wFuncProcRec("objname").ToUpper Then
                    wFuncProcRec("objname") = retUpperLower(wFuncProcRec("objname"), iSettings.IdUpperLower)
                End If
                If wFuncProcRec("objname") = "" Then
                    wFuncProcRec("objname") = retUpperLower(wFuncProcRec("objid"), iSettings.IdUpperLower)
                End If
                Call writeLog(iLogPath, "  " & wFuncProcRec("objid").ToUpper)
                wFilePath = pCurrentPath & ".\..\output\srcxml\" & wFuncProcRec("objid").ToUpper & ".xml"

                wFuncProcInfoXML = ""
                wViewInfoHTML = ""

                ' The object's type number is passed as the load type. When loading fails, the
                ' object is skipped silently: no page, no rows, and wIdx is unchanged.
                If loadFileXML(wFuncProcRec("objtypeno"), wFuncProcRec("objid"), iLogPath, wSRCData) = True Then

                    ' When the sub-info CSV has an entry for this id, its Name wins. A blank Name
                    ' falls back to the object comment if ColComentToName is set and the comment
                    ' is not blank; a name still blank falls back to objid. Comment and tag are
                    ' always taken from the CSV entry, even when blank. Example: Name "", comment
                    ' "Calc tax" and ColComentToName True give objname "Calc tax".
                    Dim wFuncProcCsvCols As clsSubInfo.FuncProcCsvCols = pSubInfo.getFuncProcInfo(wFuncProcRec("objid"))
                    If wFuncProcCsvCols.Id <> "" Then
                        If wFuncProcCsvCols.Name.Trim = "" Then
                            If iSettings.ColComentToName = True AndAlso wFuncProcRec("objcomment").Trim <> "" Then
                                wFuncProcRec("objname") = wFuncProcRec("objcomment").Trim
                            End If
                        Else
                            wFuncProcRec("objname") = wFuncProcCsvCols.Name
                        End If
                        If wFuncProcRec("objname").Trim = "" Then
                            wFuncProcRec("objname") = wFuncProcRec("objid")
                        End If
                        wFuncProcRec("objcomment") = wFuncProcCsvCols.Comment
                        wFuncProcRec("tag") = wFuncProcCsvCols.Tag
                    End If

                    ' Returns the intermediate XML, plus the source split into a header part and a
                    ' body part.
                    If creFuncProcXML_HTML(wSRCData, wFuncProcRec, wTypCommonInfo, iSettings, iLogPath, wFuncProcInfoXML, wSQL_src_SRCHead, wSQL_src_SRC) = False Then
                        creDatabaseInfoHTML = False
                    End If
                    ' The already-encoded header and body are joined here, before the next lines replace
                    ' both variables with rendered HTML.
                    wReadCSV_TabReplace = wSQL_src_SRCHead & wSQL_src_SRC
                    Call creTestOutFileXML(wFuncProcRec("objtypeno"), wFuncProcRec("objid"), wFuncProcInfoXML, "html_")

                    wDBInfoHTML = ""

                    wImportData = My.Resources.SrcInfo
                    If creXML2HTML(wFuncProcInfoXML, wImportData, iSettings, iLogPath, wDBInfoHTML) = False Then
                        creDatabaseInfoHTML = False : GoTo BC_EXIT
                    End If

                    ' Header and body are tagged separately and placed into the page under the
                    ' "srcheader" and "src" keys.
                    wSQL_src_SRCHead = addTagTableLink(addTagForReservedWord(wSQL_src_SRCHead), wOutObj, "main")
                    wSQL_src_SRC = addTagTableLink(addTagForReservedWord(wSQL_src_SRC), wOutObj, "main")

                    wDBInfoHTML = repHTML(wDBInfoHTML, "srcheader", wSQL_src_SRCHead)
                    wDBInfoHTML = repHTML(wDBInfoHTML, "src", wSQL_src_SRC)

                    wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\db_src\" & wFuncProcRec("objid").ToString.ToUpper & ".html"
                    Call writeLog(wFilePath, wDBInfoHTML, False)

                    wXMLOPJ1.InnerXml = wFuncProcInfoXML
                    ' A missing srcinfo/header/usetablelist node throws here and ends the run
                    ' through the Err handler.
                    wUseTablelist = wXMLOPJ1.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0) _
                                                            .SelectNodes("usetablelist").Item(0).InnerText
                    If wUseTablelist.Trim <> "" Then
                        wUseTableStrList = wUseTableStrList & vbCrLf & ",'" & wIdx.ToString & "," & wFuncProcRec("objid") & "," & wUseTablelist & "'"
                    End If

                    ' Row layout: wIdx, objid, full source, name, comment, tag.
                    Call writeLog(wOutFilePath, ",'" & wIdx.ToString & "," &
                        WebUtility.HtmlEncode(wFuncProcRec("objid")) & "," &
                        encodeCSV(wReadCSV_TabReplace, True) & "," &
                        WebUtility.HtmlEncode(encodeCSV(wFuncProcRec("objname"), True)) & "," &
                        WebUtility.HtmlEncode(encodeCSV(wFuncProcRec("objcomment"), True)) & "," &
                        WebUtility.HtmlEncode(encodeCSV(wFuncProcRec("tag"), True)) & ",'", False)

                    ' Uses the same field layout as table rows in tables.js, with objtypeno last,
                    ' so functions and tables share one list.
                    Call writeLog(wTablesFilePath, ",'" & wIdx.ToString & "," &
                    WebUtility.HtmlEncode(wFuncProcRec("objid")) & "," &
                    WebUtility.HtmlEncode(encodeCSV(wFuncProcRec("objname"), False)) & "," &
                    WebUtility.HtmlEncode(encodeCSV(wFuncProcRec("objcomment"), False)) & "," &
                    WebUtility.HtmlEncode(encodeCSV(wFuncProcRec("tag"), False)) & "," &
                    WebUtility.HtmlEncode(wFuncProcRec("schema")) & "," &
                    wFuncProcRec("objtypeno") & ",'", False)

                    ' Functions continue the numbering after the last table: with tables numbered
                    ' 1 to 5, the first function gets 6.
                    wIdx = wIdx + 1
                End If
            Next wFuncProcRec
        End If

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        ' Both arrays are closed only here, so any earlier return or jump to BC_EXIT leaves
        ' data.js and tables.js without their closing "];".
        Call writeLog(wOutFilePath, "];", False)
        Call writeLog(wTablesFilePath, "];", False)
        wUseTableStrList = wUseTableStrList & vbCrLf & "];"
        Call writeLog(wTablesFilePath, wUseTableStrList, False)

        '不要となったファイルを削除
        If File.Exists(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js") = True Then
            File.Delete(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js")
        End If

        wSQL = ""
        ' For A5M2 and Excel inputs the database id is written as an empty string; otherwise the
        ' configured database name is used. Each of the following writes appends one more const to
        ' database.js.
        If iSettings.Dbtype = EnmDB.A5M2 Or iSettings.Dbtype = EnmDB.Excel Then
            wSQL = "const C_DB_ID = """";"
        Else
            wSQL = "const C_DB_ID = """ & iSettings.Dbname & """;"
        End If
        Call writeLog(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js", wSQL, False)
        wSQL = "const C_SCHEMA_ID = """ & iSettings.Schema & """;"
        Call writeLog(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js", wSQL, False)
        wSQL = "const C_INPUT_SRC = """ & CStr(wTypCommonInfo.InputSrc) & """;"
        Call writeLog(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js", wSQL, False)

        Call writeLog(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js", "const C_DB_VER = """ & getVersionNo(wTypCommonInfo.DBVersion) & """;", False)
        Call writeLog(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js", "const C_DB_NAME = """ & wTypCommonInfo.DBTypeName & """;", False)
        wSQL = "const C_DB_NUM = """ & CStr(wTypCommonInfo.DBNumber) & """;"
        Call writeLog(pCurrentPath & ".\..\output\wwwdir\dbdef\js\database.js", wSQL, False)

        '不要となったファイルを削除
        If File.Exists(pCurrentPath & ".\..\output\wwwdir\dbdef\js\sqlstatement_parts.js") = True Then
            File.Delete(pCurrentPath & ".\..\output\wwwdir\dbdef\js\sqlstatement_parts.js")
        End If
        Dim wPartsData As Object
        ' The first resource acts as the default, so a DBNumber that matches none of the cases
        ' gets the same file as MySQL.
        wPartsData = My.Resources.sqlstatement_parts_1
        Select Case wTypCommonInfo.DBNumber
            Case EnmDBWeb.MySQL
                wPartsData = My.Resources.sqlstatement_parts_1
            Case EnmDBWeb.PostgreSQL
                wPartsData = My.Resources.sqlstatement_parts_2
            Case EnmDBWeb.SQLite
                wPartsData = My.Resources.sqlstatement_parts_3
            Case EnmDBWeb.Oracle
                wPartsData = My.Resources.sqlstatement_parts_5
            Case EnmDBWeb.SQLServer
                wPartsData = My.Resources.sqlstatement_parts_6
        End Select
        Call File.WriteAllText(pCurrentPath & ".\..\output\wwwdir\dbdef\js\sqlstatement_parts.js", wPartsData)

        If getProcStatus() = "0" Then Throw New Exception(C_PROCESS_STOP_MSG)

        Call writeLog(iLogPath, "create code list")
        wDBInfoHTML = ""
        ' The code list uses wCodeTable as getCodeTable filled it during the object loop. Its page
        ' is written only when creXML2HTML succeeds, and a failure here leaves the result
        ' unchanged.
        Call creCodeInfoXML_HTML(pSubInfo, wCodeTable, iSettings, iLogPath, wDBInfoHTML)
        Call creTestOutFileXML(EnmDBObjectType.Table, "CODELIST", wDBInfoHTML, "html_")
        wImportData = My.Resources.CodeInfo
        If creXML2HTML(wDBInfoHTML, wImportData, iSettings, iLogPath, wDBInfoHTML) = True Then
            wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\other\CodeInfo.html"
            Call writeLog(wFilePath, wDBInfoHTML, False)
        End If

        wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\js\environment.js"
        If File.Exists(wFilePath) = True Then
            Call File.Delete(wFilePath)
        End If
        Dim wFooterHeight As Long
        ' The footer height depends on the same fixed command-line value that picks the index.html
        ' resource.
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            wFooterHeight = 48
        Else
            wFooterHeight = 0
        End If
        Call writeLog(wFilePath, "const footerH = " & wFooterHeight.ToString & ";", False)
        ' Written fresh on every run, so this value changes each time the site is generated.
        Call writeLog(wFilePath, "const C_CACHE_BUST = """ & Format(Now, "yyyyMMddHHmmss") & """;", False)
        wLogoExt = IO.Path.GetExtension(iSettings.LogoPicFilePath)
        wReadCSV_TabReplace = "const C_LOGO_PIC_FILE = """
        ' The logo is used only when it is enabled and a path is set. It is copied under the fixed
        ' name logo plus the source extension, so a .png source becomes logo.png, and
        ' environment.js names that file. Without a logo, the constant is an empty string.
        If iSettings.LogoPicEnabled = True And iSettings.LogoPicFilePath <> "" Then
            wReadCSV_TabReplace = wReadCSV_TabReplace & "logo" & wLogoExt & """;"
            File.Copy(iSettings.LogoPicFilePath, ".\..\output\wwwdir\dbdef\images\logo" & wLogoExt)
        Else
            wReadCSV_TabReplace = wReadCSV_TabReplace & """;"
        End If
        Call writeLog(wFilePath, wReadCSV_TabReplace, False)

        If iSettings.ReservedUpper = True Then
            ' sql_reserved.js gets the upper- or lower-case word list according to ReservedUpper.
            wSQL_rend = My.Resources.sql_reserved_upper
        Else
            wSQL_rend = My.Resources.sql_reserved_lower
        End If
        wFilePath = pCurrentPath & ".\..\output\wwwdir\dbdef\js\sql_reserved.js"
        If File.Exists(wFilePath) = True Then
            Call File.Delete(wFilePath)
        End If
        Call File.WriteAllText(wFilePath, wSQL_rend)

        Call pHtmlColor.outputCSS(pCurrentPath & ".\..\output\wwwdir\dbdef\css\define.css", iSettings.OutHTMLColor)

' Reached after normal completion and by the GoTo jumps on template failures; in both cases only
' the end marker is logged here.
BC_EXIT:

        Call writeLog(iLogPath, wProcName & " ----- end -----")

        Exit Function
Err:
        creDatabaseInfoHTML = False
        Call writeLog(iLogPath, wProcName & " exception : " & Err.Number & " : " & Err.Description)
    End Function

    ''' <summary>
    ''' 関数/プロシージャの一覧を整列
    ''' </summary>
    ''' <param name="iFuncProcList">関数/プロシージャの一覧</param>
    ''' <returns>関数/プロシージャの一覧</returns>
    Public Function orderFuncProcList(ByVal iFuncProcList As DataTable) As DataTable
        ' Builds a new list in two passes: first the rows whose objid appears in
        ' pSubInfo.dFuncProcCsv, in CSV order, then every remaining input row in input order.
        ' Example: input A, B, C with CSV order C, X, A gives C, A, B; X is ignored because it is
        ' not in the input.
        orderFuncProcList = Nothing

        Dim wFuncProcListALL = getInitTableList()
        Dim wFuncProcList = getInitTableList()

        Dim wFuncList() As DataRow, wTargetRec() As DataRow, wOutRec As DataRow
        For Each wFuncProcCsvCols As clsSubInfo.FuncProcCsvCols In pSubInfo.dFuncProcCsv
            ' Each CSV id is looked up through a DataTable filter string with the id in single
            ' quotes, and only the first matching row is copied.
            wTargetRec = iFuncProcList.Select("objid = '" & wFuncProcCsvCols.Id & "'")
            If wTargetRec.Length > 0 Then
                wOutRec = wFuncProcListALL.NewRow
                wOutRec("objid") = wTargetRec(0).Item("objid")
                wOutRec("objname") = wTargetRec(0).Item("objname")
                wOutRec("objcomment") = wTargetRec(0).Item("objcomment")
                wOutRec("tag") = wTargetRec(0).Item("tag")
                wOutRec("schema") = wTargetRec(0).Item("schema")
                wOutRec("objtypeno") = wTargetRec(0).Item("objtypeno")
                wOutRec("primarykeyid") = wTargetRec(0).Item("primarykeyid")
                wOutRec("addtableflg") = wTargetRec(0).Item("addtableflg")
                wOutRec("orgobjid") = wTargetRec(0).Item("orgobjid")
                wOutRec("exist_idx") = "0"
                wOutRec("exist_fk") = "0"
                wOutRec("exist_tr") = "0"
                wFuncProcListALL.Rows.Add(wOutRec)
            End If
        Next wFuncProcCsvCols

        ' This pass skips ids that the first pass already placed, so each input id appears once
        ' unless the CSV itself lists an id twice.
        For Each wRec1 In iFuncProcList.Rows
            wFuncList = wFuncProcListALL.Select("objid = '" & wRec1("objid") & "'")
            If wFuncList.Length = 0 Then
                wOutRec = wFuncProcListALL.NewRow
                wOutRec("objid") = wRec1("objid")
                wOutRec("objname") = wRec1("objname")
                wOutRec("objcomment") = wRec1("objcomment")
                wOutRec("tag") = wRec1("tag")
                wOutRec("schema") = wRec1("schema")
                wOutRec("objtypeno") = wRec1("objtypeno")
                wOutRec("primarykeyid") = wRec1("primarykeyid")
                wOutRec("addtableflg") = wRec1("addtableflg")
                wOutRec("orgobjid") = wRec1("orgobjid")
                wOutRec("exist_idx") = "0"
                wOutRec("exist_fk") = "0"
                wOutRec("exist_tr") = "0"
                wFuncProcListALL.Rows.Add(wOutRec)
            End If
        Next wRec1
        orderFuncProcList = wFuncProcListALL

    End Function

    ''' <summary>
    ''' スキーマが複数存在するか判定
    ''' </summary>
    ''' <param name="iObjectList">DBオブジェクト一覧</param>
    ''' <returns> True/False </returns>
    Public Function judgeSchemaMany(ByVal iObjectList As DataTable) As Boolean
        ' Returns True at the first row whose schema differs from the schema of the row before it,
        ' once a non-blank schema has been seen. Leading blank schemas are ignored, but a blank
        ' after a named schema counts as different. Example: "", "A", "A" gives False; "A", "",
        ' "B" gives True at the second row.
        judgeSchemaMany = False

        Dim wSchema As String = ""
        For Each wRec1 In iObjectList.Rows
            If wSchema <> "" And wSchema <> wRec1("schema") Then
                judgeSchemaMany = True : Exit Function
            End If
            wSchema = wRec1("schema")
        Next wRec1

    End Function

    ''' <summary>
    ''' SQL文字列にHTMLタグを付ける
    ''' </summary>
    ''' <param name="iSQL">SQL文字列</param>
    ''' <returns>編集後文字列</returns>
    Public Function addTagForReservedWord(ByVal iSQL As String) As String
        ' The word file is read from pCurrentPath on every call. When the file is missing or has
        ' no non-blank lines, the input is returned unchanged.
        addTagForReservedWord = iSQL : Dim wSQL As String = iSQL

        ' There are two ways to start and two ways to end a match: the text boundary, or one
        ' character other than a letter, digit, "_", ":", "&" or "@". So a word inside a longer
        ' identifier such as FROM_DATE, or after ":" as in :FROM, is not tagged.
        Dim wHead() As String = {"^", "[^a-zA-Z_0-9\:\&\@]"}
        Dim wTail() As String = {"$", "[^a-zA-Z_0-9\:\&\@]"}

        ' Matching runs on an upper-cased copy, and the replacements are cut from the original
        ' text at the same positions, so the original casing is kept. Since regex matching is
        ' case-sensitive, only upper-case entries in the word file can match.
        Dim wTargetStr As String = wSQL.ToUpper
        Dim wMatches As System.Text.RegularExpressions.MatchCollection
        Dim wIndex As Integer
        Dim wIndexRec(-1)() As String : Dim wIndexRecIdx As Long = 0
        Dim wFound As Boolean
        Dim wWork As Object

        Dim wHtmlSQLReserved As String = pCurrentPath & ".\sql_reserved_words.txt"

        Dim wReservedWord(-1) As String : Dim wReservedWordIdx As Long = 0
        If File.Exists(wHtmlSQLReserved) = True Then

            ' Each non-blank line, trimmed, is one word. It is inserted into the pattern as it is,
            ' so it is read as regular-expression syntax.
            For Each wLine In File.ReadLines(wHtmlSQLReserved)

                If Trim(wLine) <> "" Then
                    '予約語一覧読込
                    ReDim Preserve wReservedWord(wReservedWordIdx)
                    wReservedWord(wReservedWordIdx) = Trim(wLine)
                    wReservedWordIdx = wReservedWordIdx + 1
                End If
            Next
        End If

        Dim wHi As Integer, wTi As Integer, wHeadIdx As Integer, wTailIdx As Integer, wResIdx As Integer
        For wHeadIdx = 0 To UBound(wHead, 1)
            For wTailIdx = 0 To UBound(wTail, 1)
                For wResIdx = 0 To UBound(wReservedWord, 1)
                    wMatches = Regex.Matches(wTargetStr, wHead(wHeadIdx) & wReservedWord(wResIdx) & wTail(wTailIdx))
                    For Each wMatch As Match In wMatches
                        ' "^" の一致は -1 とし、先頭の区切り文字での一致（0）と区別する
                        wIndex = wMatch.Index - If(wHeadIdx = 0, 1, 0)

                        ' The same word at the same position can be found by several head and tail
                        ' combinations, but it is recorded only once. Positions are stored as
                        ' strings and compared through implicit conversion.
                        wFound = False
                        For wHi = 0 To UBound(wIndexRec, 1)
                            If wIndexRec(wHi)(0) = wIndex And wIndexRec(wHi)(1) = wReservedWord(wResIdx) Then
                                wFound = True : Exit For
                            End If
                        Next wHi

                        If wFound = False Then
                            ReDim Preserve wIndexRec(wIndexRecIdx)
                            ReDim wIndexRec(wIndexRecIdx)(1)
                            ' The stored position is the index of the delimiter before the word,
                            ' or -1 for a word at the very start of the text.
                            wIndexRec(wIndexRecIdx)(0) = wIndex
                            wIndexRec(wIndexRecIdx)(1) = wReservedWord(wResIdx)
                            wIndexRecIdx = wIndexRecIdx + 1
                        End If

                    Next wMatch
                Next wResIdx
            Next wTailIdx
        Next wHeadIdx

        '開始位置でソート
        For wTi = 0 To UBound(wIndexRec, 1) - 1
            ' Sorts into descending order of position, so the text is edited from its end towards
            ' its start. Each insertion only lengthens the text after the point it touches, so the
            ' positions still to be used stay valid.
            For wHi = wTi To UBound(wIndexRec, 1)
                If CInt(wIndexRec(wTi)(0)) < CInt(wIndexRec(wHi)(0)) Then
                    wWork = wIndexRec(wTi)
                    wIndexRec(wTi) = wIndexRec(wHi)
                    wIndexRec(wHi) = wWork
                End If
            Next wHi
        Next wTi

        Dim wFromStr As String
        Dim wHitStr As String
        Dim wToStr As String

        Dim wOutSQL As String = iSQL
        For wIndexRecIdx = 0 To UBound(wIndexRec, 1)
            ' A match stored at -1 comes from the "^" head, where the word itself starts at the
            ' first character and there is nothing before it.
            If CInt(wIndexRec(wIndexRecIdx)(0)) = -1 Then
                wFromStr = ""
                wHitStr = Mid(wOutSQL, 1, wIndexRec(wIndexRecIdx)(1).Length)
            Else
                ' For a delimiter at 0-based position p, Left keeps p+1 characters, up to and
                ' including the delimiter, and Mid, which counts from 1, takes the word from p+2.
                ' Example: in "SELECT a FROM t" the space before FROM is at 8, so the prefix is
                ' "SELECT a " and Mid(10, 4) gives "FROM".
                wFromStr = Left(wOutSQL, CInt(wIndexRec(wIndexRecIdx)(0)) + 1)
                wHitStr = Mid(wOutSQL, CInt(wIndexRec(wIndexRecIdx)(0)) + 2, wIndexRec(wIndexRecIdx)(1).Length)
            End If
            ' The rest is whatever follows the word, including the trailing delimiter that the
            ' pattern consumed.
            wToStr = Right(wOutSQL, wOutSQL.Length - wFromStr.Length - wHitStr.Length)
            wOutSQL = wFromStr & C_HTML_TAG_RESERVED_S & wHitStr & C_HTML_TAG_RESERVED_E & wToStr
        Next wIndexRecIdx

        addTagForReservedWord = wOutSQL

    End Function

    ''' <summary>
    ''' SQL文字列にテーブル参照リンクを付ける
    ''' </summary>
    ''' <param name="iSQL">SQL文字列</param>
    ''' <param name="iTableList">テーブル名一覧</param>
    ''' <param name="iTarget">リンク先/target</param>
    ''' <returns>編集後文字列</returns>
    Public Function addTagTableLink(ByVal iSQL As String, ByVal iTableList As DataTable, Optional ByVal iTarget As String = "") As String
        ' Works like addTagForReservedWord but with one pattern per row of iTableList, built from
        ' the upper-cased objid. Positions, duplicate removal, the descending sort and the
        ' splicing follow the same scheme.
        addTagTableLink = iSQL

        Dim wSQL As String = iSQL
        Dim wTargetStr As String = wSQL.ToUpper

        Dim wIndex As Integer
        Dim wIndexRec(-1)() As String : Dim wIndexRecIdx As Long = 0
        Dim wMatches As System.Text.RegularExpressions.MatchCollection
        Dim wFound As Boolean
        Dim wWork As Object
        Dim wReg As String
        Dim wFromStr As String
        Dim wHitStr As String
        Dim wToStr As String
        Dim wTarget As String = ""

        For Each wTableRec In iTableList.Rows
            ' Besides brackets, whitespace, "." and ",", the borders include "<" and ">". The text
            ' may already carry the span tags from addTagForReservedWord, so a name right after a
            ' tag still links. A name at the very start of the text has no border before it.
            wReg = "(^|[\(\)\<\>\s\.\,])" & wTableRec("objid").ToUpper & "[\(\)\<\>\s\;\%]"
            wMatches = Regex.Matches(wTargetStr, wReg)
            For Each wMatch As Match In wMatches
                ' 先頭（"^"）での一致は -1 とし、先頭の区切り文字での一致（0）と区別する
                wIndex = wMatch.Index - If(wMatch.Groups(1).Length = 0, 1, 0)
                wFound = False
                For wi = 0 To UBound(wIndexRec, 1)
                    ' Duplicates are checked against the objid as stored in the row. The stored
                    ' position is a string and is compared through implicit conversion.
                    If wIndexRec(wi)(0) = wIndex And wIndexRec(wi)(1) = wTableRec("objid") Then
                        wFound = True : Exit For
                    End If
                Next wi
                If wFound = False Then
                    ReDim Preserve wIndexRec(wIndexRecIdx)
                    ReDim wIndexRec(wIndexRecIdx)(1)
                    wIndexRec(wIndexRecIdx)(0) = wIndex
                    wIndexRec(wIndexRecIdx)(1) = wTableRec("objid")
                    wIndexRecIdx = wIndexRecIdx + 1
                End If
            Next wMatch
        Next wTableRec

        '開始位置でソート
        Dim wTi As Integer, wHi As Integer
        For wTi = 0 To UBound(wIndexRec, 1) - 1
            For wHi = wTi To UBound(wIndexRec, 1)
                If CInt(wIndexRec(wTi)(0)) < CInt(wIndexRec(wHi)(0)) Then
                    wWork = wIndexRec(wTi)
                    wIndexRec(wTi) = wIndexRec(wHi)
                    wIndexRec(wHi) = wWork
                End If
            Next wHi
        Next wTi

        Dim wOutSQL As String = iSQL
        For wIndexRecIdx = 0 To UBound(wIndexRec, 1)
            ' A -1 position is the "^" case, where the name starts the text and nothing comes
            ' before it.
            If CInt(wIndexRec(wIndexRecIdx)(0)) = -1 Then
                wFromStr = ""
                wHitStr = Mid(wOutSQL, 1, wIndexRec(wIndexRecIdx)(1).Length)
            Else
                wFromStr = Left(wOutSQL, CInt(wIndexRec(wIndexRecIdx)(0)) + 1)
                wHitStr = Mid(wOutSQL, CInt(wIndexRec(wIndexRecIdx)(0)) + 2, wIndexRec(wIndexRecIdx)(1).Length)
            End If
            wToStr = Right(wOutSQL, wOutSQL.Length - wFromStr.Length - wHitStr.Length)
            If iTarget <> "" Then
                wTarget = "target='" & iTarget & "'"
            End If
            ' The link points into ..\entity\ under the matched text upper-cased, which matches
            ' the upper-cased objid file names the page loop writes. The visible text keeps its
            ' original casing. The query is the current time, and the target attribute appears
            ' only when iTarget is given.
            wOutSQL = wFromStr & C_HTML_TAG_TABLE_LINK_S & "..\entity\" & wHitStr.ToUpper & ".html?" & Format(Now(), "yyyyMMddHHmmss") & "' " & wTarget & ">" & wHitStr & C_HTML_TAG_TABLE_LINK_E & wToStr
        Next wIndexRecIdx

        addTagTableLink = wOutSQL

    End Function

    ''' <summary>
    ''' コード一覧作成
    ''' </summary>
    ''' <param name="iSubInfo">サブデータ</param>
    ''' <param name="iCodeTable">コード一覧</param>
    ''' <param name="iTableId">テーブルID</param>
    ''' <param name="iTableRec">テーブル定義一覧</param>
    ''' <returns> True/False </returns>
    Public Function getCodeTable(ByVal iSubInfo As clsSubInfo, ByRef iCodeTable() As typCodeTable, ByVal iTableId As String, ByVal iTableRec As DataTable) As Boolean
        ' Records iTableId against every code that one of its columns uses, in two passes.
        ' Table-column codes must name this table and a column present in iTableRec; column codes
        ' need only a matching column id. All comparisons ignore case. The function returns True
        ' whenever it finishes.
        getCodeTable = False

        ' A first entry whose CodeId is Nothing is the placeholder left when the code CSV was
        ' empty, so there is nothing to record.
        If iCodeTable(0).CodeId Is Nothing Then getCodeTable = True : Exit Function

        Dim wFound As Boolean
        Dim wIdx As Long, wMaxIdx As Long
        Dim wFound2 As Boolean

        For Each wTableColCodeCsvCols As clsSubInfo.TableColCodeCsvCols In iSubInfo.dTableColCodeCsv
            wFound = False
            ' Only rows that name this table are checked against its columns; other rows leave
            ' wFound False.
            If wTableColCodeCsvCols.TableId.ToUpper = iTableId.ToUpper Then
                For Each wFieldRec In iTableRec.Rows
                    If wTableColCodeCsvCols.ColId.ToUpper = wFieldRec("id").ToUpper Then
                        wFound = True : Exit For
                    End If
                Next wFieldRec
            End If

            If wFound = True Then
                ' Only the first code entry with a matching id is updated.
                For wIdx = 0 To UBound(iCodeTable, 1)
                    If iCodeTable(wIdx).CodeId.ToUpper = wTableColCodeCsvCols.CodeId.ToUpper Then
                        ' The slot to write is the last one if it still holds the "" placeholder,
                        ' otherwise a new one. Example: TableId {""} becomes {"ORDERS"}, and a
                        ' later table grows it to {"ORDERS", "ITEMS"}.
                        wMaxIdx = UBound(iCodeTable(wIdx).TableId, 1)
                        If iCodeTable(wIdx).TableId(wMaxIdx) <> "" Then
                            wMaxIdx = wMaxIdx + 1
                        End If
                        wFound2 = False
                        ' A table already listed for this code is not added again.
                        For Each wTableId As String In iCodeTable(wIdx).TableId
                            If wTableId.ToUpper = iTableId.ToUpper Then
                                wFound2 = True : Exit For
                            End If
                        Next wTableId
                        If wFound2 = True Then Exit For

                        ReDim Preserve iCodeTable(wIdx).TableId(wMaxIdx)
                        iCodeTable(wIdx).TableId(wMaxIdx) = iTableId
                        Exit For
                    End If
                Next wIdx
            End If
        Next wTableColCodeCsvCols
        'カラムコードcsv

        For Each wColCodeCsvCols As clsSubInfo.ColCodeCsvCols In iSubInfo.dColCodeCsv
            ' Column codes are not tied to a table, so any table with a column of that id is
            ' recorded. The slot and duplicate rules are the same as in the first pass.
            wFound = False
            For Each wFieldRec In iTableRec.Rows
                If wColCodeCsvCols.ColId.ToUpper = wFieldRec("id").ToUpper Then
                    wFound = True : Exit For
                End If
            Next wFieldRec

            If wFound = True Then
                For wIdx = 0 To UBound(iCodeTable, 1)
                    If iCodeTable(wIdx).CodeId.ToUpper = wColCodeCsvCols.CodeId.ToUpper Then
                        wMaxIdx = UBound(iCodeTable(wIdx).TableId, 1)
                        If iCodeTable(wIdx).TableId(wMaxIdx) <> "" Then
                            wMaxIdx = wMaxIdx + 1
                        End If
                        wFound2 = False
                        For Each wTableId As String In iCodeTable(wIdx).TableId
                            If wTableId.ToUpper = iTableId.ToUpper Then
                                wFound2 = True : Exit For
                            End If
                        Next wTableId
                        If wFound2 = True Then Exit For

                        ReDim Preserve iCodeTable(wIdx).TableId(wMaxIdx)
                        iCodeTable(wIdx).TableId(wMaxIdx) = iTableId
                        Exit For
                    End If
                Next wIdx
            End If
        Next wColCodeCsvCols
        ' Reached after both passes; only an exception can end the function without this result.
        getCodeTable = True

    End Function

End Module
