' Generates drop and create DDL scripts for tables, views, synonyms, indexes, foreign keys,
' triggers and stored sources, and writes them as numbered text files in a folder named by the
' run's start time. creDDLText drives the run: it loads the common XML into typCommonInfo, walks
' the object list from getTargetTableList, loads each object's XML with loadFileXML, and passes
' rows and XML to the private builders, whose text it appends to run-wide buffers. Most builders
' branch on typCommonInfo.DBNumber for MySQL, PostgreSQL, Oracle, SQL Server and SQLite, and pass
' keywords and identifiers through retUpperLower so output case follows IdUpperLower. Keys that
' judgeSystemNumberingId takes for database-generated names are written unnamed, and the drop
' script then gets a catalog query from createSQLgetForeignKeyId to find the real foreign key
' name. The buffers are written only at the end, drops before creates, so a stop request or error
' during generation writes no script files.
Option Strict Off
Option Explicit On

Module modOutputDDL

    '------------------------------------------------------------
    'Create table(view) database DDL(=CREATE/DROP).
    '------------------------------------------------------------
    '2015.02.01 Chg Change oracle color marker to CREATE ERR
    '2015.02.05 Chg
    '2015.05.12 A5:SQL Server Chg CREATE SOURCE
    '2020.08.08 Chg Function Trigger,Package ddl add end marker '/'
    '------------------------------------------------------------
    Public Function creDDLText(
     ByVal iSettings As TypSettings,
     ByVal iLogPath As String
    ) As Boolean

        'File output sequence number
        Dim iFileNo As Long

        ' Every runtime error, including the stop-request exceptions thrown below, jumps to
        ' ExceptionProc, which logs the error number and description and falls out of the
        ' function. Because the result was set False beforehand the caller sees False, and since
        ' files are written only in the output phase near the end, an error during generation
        ' leaves the new folder without script files.
        On Error GoTo ExceptionProc

        ' The result stays False on every early exit: a failed common XML load, no target objects,
        ' a stop request or an error. It turns True only after the last output file has been
        ' written.
        creDDLText = False

        '------------------------------------------------------------
        'A5:ER XML
        '------------------------------------------------------------
        Dim sA5ERXMLTable As String = "", sA5ERXMLIndex As String = "", sA5ERXMLForeignKey As String = ""
        ' Each of these holds the raw XML text of one kind of data for the current object. They
        ' are reset to empty before every loadFileXML call inside the loop, so text from the
        ' previous object is not handed to the builders, which treat an empty string as nothing to
        ' generate.
        Dim sA5ERXMLView As String = "", sA5ERXMLTrigger As String = ""

        '------------------------------------------------------------
        'Init data table 
        '------------------------------------------------------------
        Dim DTFullTbl As DataTable = modGetData.getInitTableData()

        '------------------------------------------------------------
        'DB object ddl (each object)
        '------------------------------------------------------------
        Dim sCreTbl As String = "", sCreDrpTbl As String = "", sCreIdx As String = "", sCreVw As String = "", sCreDrpVw As String = ""
        ' The names of some of these per-object buffers do not match what the loop puts in
        ' them. sCreDrpMng and sCreDrpMng2 receive the ADD and DROP foreign key text.
        ' sCreDrpTrg and sCreDrpTrg2 receive CREATE and DROP TRIGGER.
        Dim sCreDrpTrg As String = "", sCreDrpTrg2 As String = "", sCreDrpMng As String = "", sCreDrpMng2 As String = ""
        ' Synonym text for the current object; like the other per-object buffers it is cleared at
        ' the start of each loop pass and copied to a run-wide buffer only when non-empty.
        Dim sCreSyn As String = "", sCreDrpSyn As String = ""
        'Create
        Dim sCreDrpSrc As String = ""
        'Drop
        Dim sCreDrpSrc2 As String = ""
        '------------------------------------------------------------
        'Sort
        '------------------------------------------------------------
        Dim sCreDrpTbl2 As String = "", sCreDrpVw2 As String = "", sCreDrpTrg3 As String = "", sCreDrpMng3 As String = ""
        ' These run-wide buffers gather text from every object and each one becomes a single
        ' output file: sCreDrpTbl2, sCreDrpVw2, sCreDrpTrg3, sCreDrpMng3, sCreDrpSynAll and
        ' sCreDrpSrcAll on the drop side, sCreTbl2, sCreVw2, sCreTrgAll, sCreMngAll, sCreSynAll
        ' and sCreDrpSrc3 on the create side. Each append starts with a CR LF, so a buffer that
        ' received nothing stays empty and its optional file is skipped.
        Dim sCreDrpSynAll As String = "", sCreDrpSrcAll As String = ""
        Dim sCreTbl2 As String = "", sCreVw2 As String = "", sCreTrgAll As String = "", sCreMngAll As String = "", sCreSynAll As String = ""
        Dim sCreDrpSrc3 As String = ""

        ' Prefix for every log line of this run, so the start, end, per-object and exception
        ' entries in the log at iLogPath can be matched to this step.
        Dim sThisTime As String = "create ddl text file"

        'Start time
        Dim sFDate As String = Format(Now, "yyyy-MM-dd_HH-mm-ss")
        'Stop judgment
        If getProcStatus() = "0" Then
            ' getProcStatus returning "0" is taken as a request to stop. The thrown exception is
            ' caught by the On Error handler, so the run ends with a logged message and a False
            ' result instead of an unhandled exception. The same check is repeated before each
            ' phase and at the top of every object in the main loop, so a stop takes effect within
            ' one object.
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        writeLog(iLogPath, sThisTime & " ----- start -----", True)

        'Create directory
        If Not System.IO.Directory.Exists(".\..\output\ddl\" & sFDate) Then
            ' All files of a run go into a folder named by the start stamp in yyyy-MM-dd_HH-mm-ss
            ' form, resolved against the current working directory; two runs started within the
            ' same second use the same folder.
            System.IO.Directory.CreateDirectory(".\..\output\ddl\" & sFDate)
        End If

        '------------------------------------------------------------
        'header transation
        '------------------------------------------------------------
        Dim sTableSeparator As String
        Dim sXMLTxt As String = ""
        ' The common XML must load before anything else: getCommonXML fills typCommonInfo from it,
        ' and the object list and database kind it provides drive every later step. A failed load
        ' ends the function at once with the result still False.
        If loadFileXML(EnmDBObjectType.Common, "", iLogPath, sXMLTxt) = False Then
            Exit Function
        End If

        ' typCommonInfo starts from the settings and is completed from the common XML; its
        ' DBNumber, InputSrc, DBVersion and ObjectList are what the builders branch on, so it is
        ' passed to each of them.
        Dim sCommonInfo As New typCommonInfo(iSettings)
        If getCommonXML(sXMLTxt, iLogPath, sCommonInfo) = False Then
            Return False
        End If
        '------------------------------------------------------------
        'Stop judgment
        '------------------------------------------------------------
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        '------------------------------------------------------------
        'judge upper lower case
        '------------------------------------------------------------
        judgeUpperLower(iSettings)

        '------------------------------------------------------------
        'Get table list.
        '------------------------------------------------------------
        'Init 
        '------------------------------------------------------------
        Dim DtTableLst As DataTable = modGetData.getInitTableList()
        Dim DtTableLstIdx As DataTable = modGetData.getInitTableList()
        Dim DtTableLstMng As DataTable = modGetData.getInitTableList()
        Dim sNoSplObj() As String = {}

        ' getTargetTableList is given three lists to fill from the common object list and the
        ' settings; only DtTableLstIdx is walked by the main loop, so an object must be in it to
        ' get any table, view, synonym, index, foreign key or trigger text.
        getTargetTableList(sCommonInfo.ObjectList, DtTableLstMng, sNoSplObj, iSettings, iLogPath, DtTableLst, DtTableLstIdx)

        ' With no target objects the run stops here: it logs a message and the end marker and
        ' returns False. The time-stamped folder made above stays behind, empty.
        If DtTableLstIdx.Rows.Count = 0 Then
            writeLog(iLogPath, sThisTime & " : 対象テーブルがありません", True)
            writeLog(iLogPath, sThisTime & " ----- end -----", True)
            Return False
        End If

        '------------------------------------------------------------
        'Main loop (ddl create)
        '------------------------------------------------------------
        For Each DRTbl As DataRow In DtTableLstIdx.Rows

            'Stop judgment
            If getProcStatus() = "0" Then
                Throw New Exception(C_PROCESS_STOP_MSG)
            End If

            ' Logs each object id, indented by two spaces under the start marker, before its XML
            ' is loaded, so the last logged id names the object being processed if an error
            ' follows.
            writeLog(iLogPath, "  " & DRTbl("objid").ToString(), True)

            ' Both flags start False for each object: bSynonymSw is set for table, view and
            ' materialized view synonyms, bTableSw for views and materialized views. With both
            ' False the object is handled as a plain table.
            Dim bTableSw As Boolean = False
            Dim bSynonymSw As Boolean = False

            '------------------------------------------------------------
            'object id judment
            '------------------------------------------------------------
            If DRTbl("objtypeno") = EnmDBObjectType.TableSyn _
            Or DRTbl("objtypeno") = EnmDBObjectType.ViewSyn _
            Or DRTbl("objtypeno") = EnmDBObjectType.MViewSyn Then

                'Synonym 
                bSynonymSw = True

            ElseIf DRTbl("objtypeno") = EnmDBObjectType.View _
            Or DRTbl("objtypeno") = EnmDBObjectType.MView Then

                bTableSw = True
            End If

            '------------------------------------------------------------
            'A5ER XML
            '------------------------------------------------------------
            sA5ERXMLTable = ""
            ' Table XML is loaded for every object kind and getTableDataTable fills DTFullTbl from
            ' it. The row count afterwards chooses the branch below, and the same rows give the
            ' column definitions for tables and the column comments for views.
            loadFileXML(EnmDBObjectType.Table, DRTbl("objid"), iLogPath, sA5ERXMLTable)
            getTableDataTable(iSettings, sA5ERXMLTable, iLogPath, DTFullTbl)

            sA5ERXMLIndex = ""
            ' Index and foreign key XML are loaded for every object but used only when the object
            ' turns out to be a plain table.
            loadFileXML(EnmDBObjectType.Index, DRTbl("objid"), iLogPath, sA5ERXMLIndex)

            sA5ERXMLForeignKey = ""
            loadFileXML(EnmDBObjectType.ForeignKey, DRTbl("objid"), iLogPath, sA5ERXMLForeignKey)

            sA5ERXMLView = ""
            ' View and trigger XML are loaded only when enabled in the settings, so with either
            ' switched off the string stays empty and that builder produces nothing.
            If iSettings.TargetView Then
                loadFileXML(EnmDBObjectType.View, DRTbl("objid"), iLogPath, sA5ERXMLView)
            End If

            sA5ERXMLTrigger = ""
            If iSettings.TargetTrigger Then
                loadFileXML(EnmDBObjectType.Trigger, DRTbl("objid"), iLogPath, sA5ERXMLTrigger)
            End If

            '------------------------------------------------------------
            'clear variable
            '------------------------------------------------------------
            sCreDrpMng2 = ""
            ' All per-object buffers are emptied here because the branches below fill only some of
            ' them; without this a view, for example, would carry the previous table's foreign
            ' keys into the run-wide buffers.
            sCreDrpVw = ""
            sCreDrpTrg2 = ""
            sCreDrpSyn = ""

            sCreDrpTbl = ""
            sCreTbl = ""

            sCreIdx = ""
            sCreSyn = ""
            sCreVw = ""
            sCreDrpTrg = ""
            sCreDrpMng = ""

            '----------------------------------------------------
            'Drop/Create ddl
            '----------------------------------------------------
            If DTFullTbl.Rows.Count <> 0 Then
                'Table data
                If bSynonymSw = False Then
                    ' A plain table runs five builders: drop table, create table, indexes, foreign
                    ' keys and triggers, the last two returning both create and drop text through
                    ' ByRef arguments. A view or materialized view gets its drop and create only
                    ' when TargetView is set; otherwise it adds nothing.
                    If bTableSw = False Then

                        'Drop table
                        sCreDrpTbl = dropTableDDL(iSettings, sCommonInfo, DRTbl)

                        'Create table
                        sCreTbl = createTableDDL(iSettings, sCommonInfo, DRTbl, DTFullTbl)

                        'Create index
                        sCreIdx = createIndexDDL(iSettings, sCommonInfo, DRTbl, sA5ERXMLIndex)

                        'Create foreign key
                        Call createForeignKeyDDL(iSettings, sCommonInfo, DRTbl, sA5ERXMLForeignKey, sCreDrpMng, sCreDrpMng2)

                        'Drop/Create Trigger
                        Call createDropTriggerDDL(iSettings, sCommonInfo, DRTbl, sA5ERXMLTrigger, sCreDrpTrg, sCreDrpTrg2)

                    Else

                        If iSettings.TargetView Then
                            'drop view
                            sCreDrpVw = dropViewDDL(iSettings, sCommonInfo, DRTbl)

                            'create view
                            sCreVw = createViewDDL(iSettings, sCommonInfo, DRTbl, DTFullTbl, sA5ERXMLView)
                        End If

                    End If

                Else

                    'Drop synonym
                    sCreDrpSyn = dropSynonymDDL(iSettings, DRTbl)

                    'Create synonym
                    sCreSyn = createSynonymDDL(iSettings, DRTbl)

                End If
            Else
                ' Without column rows only a view can still be produced, and only for the A5ER
                ' input source with TargetView set; tables and synonyms with no column data add no
                ' text at all.
                If iSettings.TargetView _
                And sCommonInfo.InputSrc = EnmInputSrc.A5ER _
                And bTableSw Then

                    'drop view
                    sCreDrpVw = dropViewDDL(iSettings, sCommonInfo, DRTbl)

                    'create view
                    sCreVw = createViewDDL(iSettings, sCommonInfo, DRTbl, DTFullTbl, sA5ERXMLView)

                End If

            End If

            ' The separator is a SQL comment line heading each object's block, 70 characters wide
            ' when the id fits: for id ORDERS it is -- ORDERS, a space and 60 dashes. The id is
            ' cased by IdUpperLower so the heading matches the DDL under it.
            sTableSeparator = editSeparator(
                retUpperLower(DRTbl("objid").ToString(), iSettings.IdUpperLower),
                70
                )

            'add drop foreign key text
            If sCreDrpMng2 <> "" Then
                ' Foreign key drops are grouped under the object's separator, while the drops of
                ' views, triggers, tables and synonyms below are appended bare, one block after
                ' another.
                sCreDrpMng3 = sCreDrpMng3 &
                                vbCrLf & sTableSeparator
                sCreDrpMng3 = sCreDrpMng3 &
                                vbCrLf & sCreDrpMng2
            End If

            'add drop view text
            If sCreDrpVw <> "" Then
                sCreDrpVw2 = sCreDrpVw2 &
                                vbCrLf & sCreDrpVw
            End If

            'add drop trigger text
            If sCreDrpTrg2 <> "" Then
                ' Trigger drops come from the same createDropTriggerDDL call as the trigger
                ' creates, so they follow the table order of the loop.
                sCreDrpTrg3 = sCreDrpTrg3 &
                                vbCrLf & sCreDrpTrg2
            End If

            'add drop table text
            If sCreDrpTbl <> "" Then
                ' Table drops are appended in loop order, one DROP statement block per table,
                ' without separators.
                sCreDrpTbl2 = sCreDrpTbl2 &
                                vbCrLf & sCreDrpTbl
            End If

            'add drop synonym text
            If sCreDrpSyn <> "" Then
                sCreDrpSynAll = sCreDrpSynAll &
                                vbCrLf & sCreDrpSyn
            End If

            'add create table/index text
            If sCreTbl <> "" Or sCreIdx <> "" Then
                ' Table and index text form one block under one separator, with the indexes right
                ' after the CREATE TABLE, so the block is written when either part exists.
                sCreTbl2 = sCreTbl2 &
                                vbCrLf & sTableSeparator
                sCreTbl2 = sCreTbl2 &
                                vbCrLf & sCreTbl & sCreIdx
            End If

            'add create view text
            If sCreVw <> "" Then
                ' Each view block gets its own separator, so the CREATE_VIEW file lists views in
                ' the order of the loop.
                sCreVw2 = sCreVw2 &
                                vbCrLf & sTableSeparator
                sCreVw2 = sCreVw2 &
                                vbCrLf & sCreVw
            End If

            'add create trigger text
            If sCreDrpTrg <> "" Then
                ' Trigger creation text is grouped per table under that table's separator, so all
                ' triggers of one table appear together.
                sCreTrgAll = sCreTrgAll &
                                vbCrLf & sTableSeparator
                sCreTrgAll = sCreTrgAll &
                                vbCrLf & sCreDrpTrg
            End If

            'add create foreign key text
            If sCreDrpMng <> "" Then
                ' Foreign key ADD statements go to their own buffer rather than next to the CREATE
                ' TABLE, so they end up in a file written after all tables exist.
                sCreMngAll = sCreMngAll &
                                vbCrLf & sTableSeparator
                sCreMngAll = sCreMngAll &
                                vbCrLf & sCreDrpMng
            End If

            'add create synonym text
            If sCreSyn <> "" Then
                ' Synonym creations are collected last in the loop; a synonym object contributes
                ' only this and its drop text.
                sCreSynAll = sCreSynAll &
                                vbCrLf & sTableSeparator
                sCreSynAll = sCreSynAll &
                                vbCrLf & sCreSyn
            End If

        Next

        'Stop judgment
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        '------------------------------------------------------------
        'Create function/procedure ddl
        '------------------------------------------------------------
        If iSettings.TargetFunc Then
            ' Sources are taken from the whole common object list, not from the lists built by
            ' getTargetTableList, so with TargetFunc set every trigger, procedure, function and
            ' package in it is output.
            Dim DTProc As DataTable = modGetData.getInitTableList()

            '2013.01.27 Chg S -----------------------------------------------
            '2013.01.22 Chg S ----------------------------------------------
            Dim drNew As DataRow
            Dim subFPInfo As clsSubInfo.FuncProcCsvCols
            For Each DRTbl As DataRow In sCommonInfo.ObjectList.Rows

                ' objtypeno is compared with string codes here, while the table loop compares it
                ' with EnmDBObjectType members; late binding under Option Strict Off handles both
                ' forms.
                If DRTbl("objtypeno") = "10" _
                Or DRTbl("objtypeno") = "11" _
                Or DRTbl("objtypeno") = "12" _
                Or DRTbl("objtypeno") = "14" Then

                    'trigger(10), procedure(11), function(12), package(14)
                    drNew = DTProc.NewRow
                    ' Matching rows are copied field by field into DTProc, whose columns come from
                    ' getInitTableList; because these are new rows, the name overrides applied
                    ' later leave the common object list untouched.
                    drNew("objid") = DRTbl("objid")
                    drNew("objname") = DRTbl("objname")
                    drNew("objcomment") = DRTbl("objcomment")
                    drNew("tag") = DRTbl("tag")
                    drNew("schema") = DRTbl("schema")
                    drNew("objtypeno") = DRTbl("objtypeno")
                    drNew("primarykeyid") = DRTbl("primarykeyid")
                    drNew("addtableflg") = DRTbl("addtableflg")
                    drNew("orgobjid") = DRTbl("orgobjid")
                    DTProc.Rows.Add(drNew)

                End If
            Next
            '2013.01.22 Chg E ----------------------------------------------
            '2013.01.27 Chg E -----------------------------------------------

            'Init 
            Dim DtTmpFuncProcStrct As DataTable = modGetData.getInitTableList()

            ' orderFuncProcList returns the rows to process in the order they are written; the
            ' loop below edits objname, objcomment and tag on those rows in place.
            Dim DtProcStrctWork As DataTable = modOutputHTML.orderFuncProcList(DTProc)

            Dim sA5ERXMLFPSrc As String = ""

            '------------------------------------------------------------
            'Main loop (function/procedure/trigger/package)
            '------------------------------------------------------------
            For Each DRTblF As DataRow In DtProcStrctWork.Rows

                ' Both buffers are cleared each pass because createDropSrcDDL sets them only when
                ' it has source XML, and it is not called at all when loading fails.
                sCreDrpSrc = ""
                sCreDrpSrc2 = ""

                ' loadFileXML is given the row's own type number, so triggers, procedures,
                ' functions and packages each read their own kind of XML; the text is handed on
                ' only when the load reports success.
                If loadFileXML(DRTblF("objtypeno"), DRTblF("objid"), iLogPath, sA5ERXMLFPSrc) = True Then

                    ' When pSubInfo knows a name for the object, its name, comment and tag replace
                    ' the list values; createDropSrcDDL then uses objname as the comment text for
                    ' the routine.
                    subFPInfo = pSubInfo.getFuncProcInfo(DRTblF("objid"))
                    If subFPInfo.Name <> "" Then
                        DRTblF("objname") = subFPInfo.Name
                        DRTblF("objcomment") = subFPInfo.Comment
                        DRTblF("tag") = subFPInfo.Tag
                    End If

                    Call createDropSrcDDL(iSettings, sCommonInfo, DRTblF, sA5ERXMLFPSrc, sCreDrpSrc, sCreDrpSrc2)

                End If

                ' A separator is built for every source but appended only with create text; the
                ' drop statements are added bare.
                sTableSeparator = editSeparator(
                    retUpperLower(DRTblF("objid").ToString(), iSettings.IdUpperLower),
                    70
                    )

                'add drop text
                If sCreDrpSrc2 <> "" Then
                    ' Source drops are appended in the same order as the creates, without
                    ' separators.
                    sCreDrpSrcAll = sCreDrpSrcAll &
                                vbCrLf & sCreDrpSrc2
                End If

                'add create text
                If sCreDrpSrc <> "" Then
                    ' Each source's create block sits under its own separator, in the order
                    ' returned by orderFuncProcList.
                    sCreDrpSrc3 = sCreDrpSrc3 &
                                vbCrLf & sTableSeparator
                    sCreDrpSrc3 = sCreDrpSrc3 &
                                vbCrLf & sCreDrpSrc
                End If

            Next

        End If

        'Stop judgment
        If getProcStatus() = "0" Then
            Throw New Exception(C_PROCESS_STOP_MSG)
        End If

        '------------------------------------------------------------
        'Output
        '------------------------------------------------------------

        'file sequence number
        iFileNo = 0

        'Drop update source
        If Trim(sCreDrpSrcAll).Replace(vbCrLf, "") <> "" Then
            ' Each written buffer takes the next two-digit number, so numbers stay consecutive and
            ' sort in run order. With only tables and foreign keys, for example, the files are
            ' 01.DROP_FOREIGN_KEY, 02.DROP_TABLE, 03.CREATE_TABLE_INDEX and 04.ADD_FOREIGN_KEY,
            ' each with .txt; IdUpperLower sets the case of the name part but not of .txt.
            iFileNo = iFileNo + 1
            ' writeLog doubles as the file writer here with the flag False, and changeNewLineCRLF
            ' is applied to the whole buffer before it is written.
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".DROP_SOURCE", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreDrpSrcAll), False)
        End If

        'Drop foreign key
        If Trim(sCreDrpMng3).Replace(vbCrLf, "") <> "" Then
            ' The empty test trims spaces and removes CR LF pairs, so a buffer holding only the
            ' leading line breaks added by the appends produces no file.
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".DROP_FOREIGN_KEY", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreDrpMng3), False)
        End If

        'Drop view(materialized view)
        If Trim(sCreDrpVw2).Replace(vbCrLf, "") <> "" Then
            ' Drops run from dependent objects toward base tables: sources, foreign keys, views
            ' and triggers are dropped before the tables, which lets the table drops run without
            ' referencing keys or views still in place.
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".DROP_VIEW", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreDrpVw2), False)
        End If

        'Drop trigger
        If Trim(sCreDrpTrg3).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".DROP_TRIGGER", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreDrpTrg3), False)
        End If

        'Drop table
        'Add drop table if file is nothing
        iFileNo = iFileNo + 1
        ' Unlike the optional files, DROP_TABLE always takes a number and is written even when
        ' empty, so every run has at least this file and CREATE_TABLE_INDEX.
        writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".DROP_TABLE", iSettings.IdUpperLower) & ".txt",
         changeNewLineCRLF(sCreDrpTbl2), False)

        'Drop synonym
        If Trim(sCreDrpSynAll).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".DROP_SYNONYM", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreDrpSynAll), False)
        End If

        'Create table/index
        iFileNo = iFileNo + 1
        ' Creation runs the other way: tables and indexes first, then views, triggers, foreign
        ' keys and synonyms, and sources last, so each ADD FOREIGN KEY finds both of its tables
        ' already created.
        writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".CREATE_TABLE_INDEX", iSettings.IdUpperLower) & ".txt",
         changeNewLineCRLF(sCreTbl2), False)

        'Create view
        If Trim(sCreVw2).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".CREATE_VIEW", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreVw2), False)
        End If

        'Create trigger
        If Trim(sCreTrgAll).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".CREATE_TRIGGER", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreTrgAll), False)
        End If

        'Create foreign key
        If Trim(sCreMngAll).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".ADD_FOREIGN_KEY", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreMngAll), False)
        End If

        'create synonym
        If Trim(sCreSynAll).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".CREATE_SYNONYM", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreSynAll), False)
        End If

        'create update source
        If Trim(sCreDrpSrc3).Replace(vbCrLf, "") <> "" Then
            iFileNo = iFileNo + 1
            writeLog(".\..\output\ddl\" & sFDate & "\" & iFileNo.ToString("00") & retUpperLower(".CREATE_SOURCE", iSettings.IdUpperLower) & ".txt",
             changeNewLineCRLF(sCreDrpSrc3), False)
        End If

        ' Reached only after every file write succeeded; any earlier error went to ExceptionProc
        ' instead.
        creDDLText = True

        writeLog(iLogPath, sThisTime & " ----- end -----", True)
        Exit Function

ExceptionProc:
        ' The handler only logs; no end marker is written, and the function returns the False set
        ' at the start.
        writeLog(iLogPath, sThisTime & " exception : " & Err.Number & " : " & Err.Description, True)

    End Function

    '------------------------------------------------------------
    'create table ddl
    '------------------------------------------------------------
    '2018.03.20 Chg
    '2018.07.06 Chg COMMENT '....' \ replace('....','\'','\\'')
    '               Remove "\" from the table comment
    '------------------------------------------------------------
    Private Function createTableDDL(
     ByVal iSettings As TypSettings,
     ByVal iCommonInfo As typCommonInfo,
     ByVal iTableInfo As DataRow,
     ByVal iTableColInfo As DataTable
    ) As String

        Dim TmpRetStr As String = ""

        'col id max length
        Dim iColLenId As Long = 0
        'col id
        Dim sColId As String = ""
        'col pk csv
        Dim sColPKcsv As String = ""

        Dim sCreTblDDL As String = ""

        '2018.07.06 Add S -------------------------------------------------------------
        '   Double the quotes in the table comment (a quote inside a string literal is written '')
        '-------------------------------------------------------------------
        Dim sTableComment As String = decodeWord(iTableInfo("objname"), EnmOutType.EXCEL).Replace("'", "''")
        '2018.07.06 Add E -------------------------------------------------------------

        Select Case True

            ' Select Case True takes the first Case whose test is True, so the SQLite createddl
            ' test is checked before the column-built branch. VB And evaluates both parts, so the
            ' row must carry a createddl column for every database.
            Case iCommonInfo.DBNumber = EnmDBWeb.SQLite And iTableInfo("createddl") <> ""
                ' For SQLite the exported createddl is used verbatim, so no column rows are read
                ' and no comments are added; only a ; line is appended. A table without one (read
                ' from an Excel definition workbook) is built from its columns below.
                sCreTblDDL = decodeWord(iTableInfo("createddl"), EnmOutType.EXCEL) & vbCrLf & ";" & vbCrLf

            Case Else
                '2020.06.13 Chg PostgreSQL Schema Name -----------------------------------
                Dim sTableName As String
                ' Only PostgreSQL with a schema set gets schema.table; PostgreSQL without a
                ' schema, and every other database, name the table by its bare objid in CREATE
                ' TABLE and in the COMMENT ON statements.
                If iCommonInfo.DBNumber = EnmDBWeb.PostgreSQL _
                And iTableInfo("schema") <> "" Then
                    'PostgreSQL schema name
                    sTableName = iTableInfo("schema") & "." & iTableInfo("objid")
                Else
                    sTableName = iTableInfo("objid")
                End If
                '2020.06.13 Chg PostgreSQL Schema Name -----------------------------------

                'get col list & col max length
                For Each DRTmp As Object In iTableColInfo.Rows

                    ' The first pass finds the longest column id, used to pad every id to one
                    ' width, and joins the key columns in row order. For ids ID (pk), NAME and
                    ' SHOP_ID (pk) the width is 7 and the key list is ID,SHOP_ID.
                    sColId = DRTmp("id")
                    If sColId.Length > iColLenId Then
                        iColLenId = sColId.Length
                    End If

                    ' Any non-empty pk value puts the column in the key; the value itself is not
                    ' inspected.
                    If DRTmp("pk") <> "" Then

                        If sColPKcsv = "" Then
                            sColPKcsv = sColId
                        Else
                            sColPKcsv = sColPKcsv & "," & sColId
                        End If

                    End If

                Next

                '------------------------------------------------------------
                'create ddl
                '------------------------------------------------------------
                TmpRetStr = retUpperLower("CREATE TABLE " & sTableName & vbCrLf & "(" & vbCrLf, iSettings.IdUpperLower)

                'Col
                Dim bFirst As Boolean = True
                ' Columns are written in leading-comma style: four spaces before the first, two
                ' spaces and a comma before each later one, so every column id starts at the same
                ' place. With no column rows the statement holds only its parentheses.
                For Each DRTmp As Object In iTableColInfo.Rows

                    If bFirst = True Then
                        TmpRetStr = TmpRetStr & Space(4) & createTableDDLSub(iSettings, iCommonInfo, DRTmp, iColLenId)
                        bFirst = False
                    Else
                        TmpRetStr = TmpRetStr & vbCrLf & Space(2) & ", " & createTableDDLSub(iSettings, iCommonInfo, DRTmp, iColLenId)
                    End If

                Next

                'add generate sql
                Dim sSysIndex As String = ""
                ' The primary key clause is added only when some column has pk set. It is named
                ' from primarykeyid unless that id is empty or judgeSystemNumberingId takes it for
                ' a database-generated name; then an unnamed PRIMARY KEY lets the database name it
                ' again.
                If sColPKcsv <> "" Then

                    ' For the A5ER input source and for MySQL, judgeSystemNumberingId returns True
                    ' for every primary key, so those tables always get the unnamed clause.
                    ' Elsewhere PK_ORDERS on ID gives CONSTRAINT PK_ORDERS PRIMARY KEY (ID), since
                    ' it matches none of the generated-name patterns.
                    If iTableInfo("primarykeyid") <> "" _
                    And judgeSystemNumberingId(iSettings,
                             iCommonInfo,
                             iTableInfo("primarykeyid"),
                             EnmSystemIdType.PK,
                             iTableInfo("objid"),
                             sColPKcsv) = False Then

                        '----------------------------------------------------------------
                        'create pk ddl create table ddl
                        'create table dkk (
                        '   col1 kkk +
                        '   col2 kkk +
                        '   CONSTRAINT PK_XXX PRIMARY KEY (key id,col2)
                        ').

                        sSysIndex = vbCrLf & Space(2) &
                        retUpperLower(
                        ", CONSTRAINT " & iTableInfo("primarykeyid") & " PRIMARY KEY (" & sColPKcsv & ")",
                        iSettings.IdUpperLower
                        )
                    Else

                        'system id
                        sSysIndex = vbCrLf & Space(2) &
                         retUpperLower(
                         ", PRIMARY KEY (" & sColPKcsv & ")",
                         iSettings.IdUpperLower
                         )

                    End If

                End If

                ' The closing parenthesis goes on its own line after the last column or key
                ' clause; what follows depends on the database.
                TmpRetStr = TmpRetStr & sSysIndex & vbCrLf & ")"

                ' Terminators and comments differ per database: MySQL appends the table comment to
                ' the statement and gets column comments from createTableDDLSub, PostgreSQL and
                ' Oracle add COMMENT ON statements, SQL Server calls sp_addextendedproperty and
                ' SQLite gets only the ; line.
                Select Case iCommonInfo.DBNumber

                    Case EnmDBWeb.MySQL
                        'Col table comment
                        If iSettings.ColNameToComment Then
                            ' A comment is written only when its text differs from the id, so a
                            ' table whose name equals its id gets none. The text is joined after
                            ' retUpperLower and keeps its case: ORDERS named Order header gives )
                            ' COMMENT = 'Order header', then the ; line.
                            If iTableInfo("objid") <> sTableComment Then
                                TmpRetStr = TmpRetStr & retUpperLower(" COMMENT = '", iSettings.IdUpperLower) & sTableComment & "'"
                            End If

                        End If
                        TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf

                    Case EnmDBWeb.PostgreSQL, EnmDBWeb.Oracle

                        'end code
                        TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf

                        'Col comment
                        If iSettings.ColNameToComment Then

                            'Table comment
                            If iTableInfo("objid") <> sTableComment Then
                                ' Only the statement head goes through retUpperLower; the comment
                                ' text keeps its case and has its quotes doubled, so a name it's
                                ' is written as 'it''s'.
                                TmpRetStr = TmpRetStr & retUpperLower("COMMENT ON TABLE " & sTableName & " IS '", iSettings.IdUpperLower) & sTableComment & "'"
                                TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf
                            End If

                            '2014.12.14 Chg --------------------------------------------------------
                            For Each DRTbl As Object In iTableColInfo.Rows
                                ' A column comment is written only when the logical name is set
                                ' and differs from the id; other columns get no statement.
                                If DRTbl("id") <> DRTbl("name") _
                                And DRTbl("name") <> "" Then
                                    TmpRetStr = TmpRetStr &
                                                    retUpperLower("COMMENT ON COLUMN " & sTableName & "." & DRTbl("id") & " IS '", iSettings.IdUpperLower) &
                                                    decodeWord(DRTbl("name"), EnmOutType.EXCEL).Replace("'", "''") & "'"
                                    TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf
                                End If
                            Next
                        End If

                    Case EnmDBWeb.SQLite

                        'end code
                        TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf

                    Case EnmDBWeb.SQLServer

                        'end code
                        TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf

                        'Col comment
                        If iSettings.ColNameToComment Then

                            '   Table comment
                            If iTableInfo("objid") <> sTableComment Then
                                ' Comments are stored as MS_Description extended properties under
                                ' the dbo schema for every table. Continuation lines are indented
                                ' 31 spaces, the length of EXEC sys.sp_addextendedproperty, so
                                ' each comma sits under the space before @name.
                                TmpRetStr = TmpRetStr & "EXEC sys.sp_addextendedproperty @name=N'MS_Description'" & vbCrLf
                                TmpRetStr = TmpRetStr & Space(31) & ",@value=N'" & sTableComment & "'" & vbCrLf
                                TmpRetStr = TmpRetStr & Space(31) & ",@level0type=N'SCHEMA'" & vbCrLf
                                TmpRetStr = TmpRetStr & Space(31) & ",@level0name=N'dbo'" & vbCrLf
                                TmpRetStr = TmpRetStr & Space(31) & ",@level1type=N'TABLE'" & vbCrLf
                                TmpRetStr = TmpRetStr & Space(31) & ",@level1name=N'" & iTableInfo("objid") & "'" & vbCrLf
                                TmpRetStr = TmpRetStr & ";" & vbCrLf
                            End If

                            '2014.12.14 Chg --------------------------------------------------------
                            For Each DRTbl As Object In iTableColInfo.Rows

                                If DRTbl("id") <> DRTbl("name") _
                                And DRTbl("name") <> "" Then
                                    TmpRetStr = TmpRetStr & "EXEC sys.sp_addextendedproperty @name=N'MS_Description'" & vbCrLf
                                    ' The logical name has its quotes doubled, and the table's
                                    ' objid is written without case conversion; each property call
                                    ' ends with its own ; line.
                                    TmpRetStr = TmpRetStr & Space(31) & ",@value=N'" & decodeWord(DRTbl("name"), EnmOutType.EXCEL).Replace("'", "''") & "'" & vbCrLf
                                    TmpRetStr = TmpRetStr & Space(31) & ",@level0type=N'SCHEMA'" & vbCrLf
                                    TmpRetStr = TmpRetStr & Space(31) & ",@level0name=N'dbo'" & vbCrLf
                                    TmpRetStr = TmpRetStr & Space(31) & ",@level1type=N'TABLE'" & vbCrLf
                                    TmpRetStr = TmpRetStr & Space(31) & ",@level1name=N'" & iTableInfo("objid") & "'" & vbCrLf
                                    TmpRetStr = TmpRetStr & Space(31) & ",@level2type=N'COLUMN'" & vbCrLf
                                    ' level2name carries the column id, decoded and with doubled
                                    ' quotes, which ties the description to that column of the
                                    ' table.
                                    TmpRetStr = TmpRetStr & Space(31) & ",@level2name=N'" & decodeWord(DRTbl("id"), EnmOutType.EXCEL).Replace("'", "''") & "'" & vbCrLf
                                    TmpRetStr = TmpRetStr & ";" & vbCrLf
                                End If

                            Next
                        End If

                End Select

                ' Only this branch sets the result from TmpRetStr; a database outside the listed
                ' cases still gets the CREATE TABLE text, but without a terminator or comments.
                sCreTblDDL = TmpRetStr

        End Select

        'Return
        Return sCreTblDDL

    End Function
    'Sub create table ddl
    Private Function createTableDDLSub(
     ByVal iSettings As TypSettings,
     ByVal iCommonInfo As typCommonInfo,
     ByVal iColInfo As DataRow,
     ByVal iColLen As Long
    ) As String

        ' Builds one column line: the padded id and type, any identity or DEFAULT clause, NOT NULL
        ' and, for MySQL, an inline COMMENT. It is reached only from the column-built branch of
        ' createTableDDL.
        Dim sColId, sColName, sColType, sColNull, sColPK, sColDefault As String
        Dim sColTypeColSQL As String = ""

        'col id
        sColId = decodeWord(iColInfo("id"), EnmOutType.EXCEL)
        'col logical name
        sColName = decodeWord(iColInfo("name"), EnmOutType.EXCEL).Replace("'", "''")
        'col type
        sColType = decodeWord(iColInfo("type"), EnmOutType.EXCEL)
        'null judgment
        sColNull = iColInfo("null")
        'primary key judgment
        sColPK = iColInfo("pk")
        'default
        sColDefault = decodeWord(iColInfo("defval"), EnmOutType.EXCEL)
        '2014.11.16 Add S --------------------------------------------------------
        If sColDefault <> "" _
        AndAlso Not (Mid(sColDefault, 1, 1) = "'" _
        And Mid(sColDefault, sColDefault.Length, 1) = "'") Then
            ' A non-empty default is case-converted unless it is a quoted literal, judged by its
            ' first and last characters: now() may become NOW() while 'abc' keeps its case.
            ' AndAlso skips the test for an empty default.
            sColDefault = retUpperLower(sColDefault, iSettings.IdUpperLower)
        End If
        '2014.11.16 Add E --------------------------------------------------------

        '------------------------------------------------------------
        'col id , col name, col type
        '------------------------------------------------------------
        sColTypeColSQL = retUpperLower(addSpace(sColId, iColLen) & " " & sColType, iSettings.IdUpperLower)

        ' Auto numbering is recognised from the default text per dialect: MySQL AUTO_INCREMENT,
        ' Oracle ALWAYS or BY DEFAULT, SQL Server IDENTITY. Any other non-empty default becomes a
        ' DEFAULT clause, and PostgreSQL and SQLite use only DEFAULT.
        Select Case iCommonInfo.DBNumber

            Case EnmDBWeb.MySQL

                ' ToUpper makes the match case-insensitive, but only an exact AUTO_INCREMENT
                ' matches; the keyword is appended without DEFAULT, e.g. ID INT AUTO_INCREMENT.
                If sColDefault.ToUpper = "AUTO_INCREMENT" Then
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " " & sColDefault, iSettings.IdUpperLower)

                ElseIf sColDefault <> "" Then
                    ' The default value is joined after retUpperLower, so only the step above
                    ' decides its case.
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " DEFAULT ", iSettings.IdUpperLower) & sColDefault

                End If

            Case EnmDBWeb.PostgreSQL, EnmDBWeb.SQLite

                If sColDefault <> "" Then
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " DEFAULT ", iSettings.IdUpperLower) & sColDefault
                Else
                    sColTypeColSQL = retUpperLower(sColTypeColSQL, iSettings.IdUpperLower)
                End If

            Case EnmDBWeb.Oracle

                If InStr(sColDefault.ToUpper, "ALWAYS") > 0 _
                Or InStr(sColDefault.ToUpper, "BY DEFAULT") > 0 Then
                    ' A default containing ALWAYS or BY DEFAULT anywhere is wrapped into an
                    ' identity clause: BY DEFAULT gives ID NUMBER GENERATED BY DEFAULT AS
                    ' IDENTITY, ALWAYS gives GENERATED ALWAYS AS IDENTITY.
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " GENERATED " & sColDefault & " AS IDENTITY", iSettings.IdUpperLower)

                ElseIf sColDefault <> "" Then
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " DEFAULT ", iSettings.IdUpperLower) & sColDefault

                End If

            Case EnmDBWeb.SQLServer
                ' A default containing IDENTITY is appended as given, without DEFAULT, e.g. ID INT
                ' IDENTITY(1,1).
                If InStr(sColDefault.ToUpper, "IDENTITY") > 0 Then
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " " & sColDefault, iSettings.IdUpperLower)

                ElseIf sColDefault <> "" Then
                    sColTypeColSQL = retUpperLower(sColTypeColSQL & " DEFAULT ", iSettings.IdUpperLower) & sColDefault

                End If

        End Select

        'Null judgment
        If sColNull <> "" Then
            ' Any non-empty null value means NOT NULL; an empty one adds nothing, leaving
            ' nullability to the database.
            sColTypeColSQL = sColTypeColSQL & retUpperLower(" NOT NULL", iSettings.IdUpperLower)

        End If

        '------------------------------------------------------------
        'Comment
        '------------------------------------------------------------
        'MySQL
        If iCommonInfo.DBNumber = EnmDBWeb.MySQL Then

            'Col comment
            If iSettings.ColNameToComment _
            And sColId <> sColName And sColName <> "" Then
                ' The MySQL column comment comes after NOT NULL; sColName already has its quotes
                ' doubled, and the comparison is against the decoded id.
                sColTypeColSQL = sColTypeColSQL & retUpperLower(" COMMENT '", iSettings.IdUpperLower) & sColName & "'"

            End If

        End If

        createTableDDLSub = sColTypeColSQL

    End Function

    '------------------------------------------------------------
    'Drop table ddl
    '------------------------------------------------------------
    Private Function dropTableDDL(
       ByVal iSettings As TypSettings,
       ByVal iCommonInfo As typCommonInfo,
       ByVal iTableInfo As DataRow
    ) As String

        Dim TmpRetStr As String = ""

        Dim sTable As String

        Dim sCreDrpTbl As String = ""
        '------------------------------------------------------------
        'PostgreSQL table schema name
        '------------------------------------------------------------
        If iCommonInfo.DBNumber = EnmDBWeb.PostgreSQL Then
            ' PostgreSQL drops always name a schema, falling back to public when the row has none;
            ' createTableDDL names a schema only when one is set.
            If iTableInfo("schema") <> "" Then
                sTable = iTableInfo("schema").ToString() & "." & iTableInfo("objid").ToString()
            Else
                sTable = "public." & iTableInfo("objid").ToString()
            End If
        Else
            sTable = iTableInfo("objid").ToString()
        End If

        Select Case iCommonInfo.DBNumber
            ' IF EXISTS lets the drop script run against a database where the table is missing.
            Case EnmDBWeb.MySQL, EnmDBWeb.SQLite

                sCreDrpTbl = retUpperLower((
                 "DROP TABLE IF EXISTS " & sTable
                 ), iSettings.IdUpperLower)

            Case EnmDBWeb.PostgreSQL

                ' CASCADE makes PostgreSQL also drop objects that depend on the table, such as
                ' views and other tables' foreign keys.
                sCreDrpTbl = retUpperLower((
                 "DROP TABLE IF EXISTS " & sTable & " CASCADE"
                 ), iSettings.IdUpperLower)

            Case EnmDBWeb.Oracle

                ' No existence guard is written for Oracle, so each table must exist when this
                ' drop runs.
                sCreDrpTbl = retUpperLower((
                 "DROP TABLE " & sTable
                 ), iSettings.IdUpperLower)

            Case EnmDBWeb.SQLServer

                ' N' is joined outside retUpperLower so it keeps its case in lower-case mode; the
                ' rest is cased. For ORDERS the statement is IF OBJECT_ID(N'ORDERS') IS NOT NULL
                ' DROP TABLE ORDERS.
                sCreDrpTbl = retUpperLower((
                 "IF OBJECT_ID("
                 ), iSettings.IdUpperLower) &
                 "N'" & retUpperLower((
                 sTable & "') IS NOT NULL DROP TABLE " & sTable
                 ), iSettings.IdUpperLower)

        End Select

        ' Every drop is followed by a ; line; a database outside the listed cases yields only that
        ' line.
        TmpRetStr = TmpRetStr & sCreDrpTbl & vbCrLf & ";" & vbCrLf

        'Return
        Return TmpRetStr

    End Function

    '------------------------------------------------------------
    'Create index ddl
    '------------------------------------------------------------
    Private Function createIndexDDL(
     ByVal iSettings As TypSettings,
     ByVal iCommonInfo As typCommonInfo,
     ByVal iTableInfo As DataRow,
     ByVal iIndexXML As String
    ) As String

        Dim FRetStr As String = ""

        'index id
        Dim sTblIdxId As String = ""

        Dim sCreIdx As String = ""

        'index col id
        Dim sTblIdxCol As String = ""

        Dim sFrstIdxFldId As String = ""
        Dim sIdxFldId As String = ""
        Dim sUnqSw As String = ""

        ' Empty index XML returns an empty string, so the caller's block holds only the table
        ' text.
        If iIndexXML <> "" Then

            Dim sTableId As String
            ' The table is schema-qualified only for PostgreSQL with a schema set; there is no
            ' public fallback here.
            If iCommonInfo.DBNumber = EnmDBWeb.PostgreSQL _
            And iTableInfo("schema") <> "" Then
                'PostgreSQL schema name
                sTableId = iTableInfo("schema").ToString() & "." & iTableInfo("objid").ToString()
            Else
                sTableId = iTableInfo("objid").ToString()
            End If

            Dim XMLDoc As New System.Xml.XmlDocument
            XMLDoc.InnerXml = iIndexXML

            Dim nodeHeader As System.Xml.XmlElement = XMLDoc.DocumentElement.SelectNodes("//indexinfo").Item(0).SelectNodes("header").Item(0)

            ' Each detail element describes one index: its columns under cols, its name in
            ' indexid, and uniq, where 0 gives a plain index and any other value a UNIQUE one.
            Dim nodeList As System.Xml.XmlNodeList = XMLDoc.DocumentElement.GetElementsByTagName("details").Item(0).SelectNodes("detail")

            Dim nodeCols As System.Xml.XmlNode

            For Each nodeLine As System.Xml.XmlElement In nodeList

                sIdxFldId = ""

                nodeCols = nodeLine.SelectNodes("cols").Item(0)

                For Each workNodeCols As System.Xml.XmlElement In nodeCols

                    ' Column ids are joined with commas in XML order. sFrstIdxFldId keeps only the
                    ' first one, to compare with the index name. Example: cols A and B give (A,B).
                    sTblIdxCol = workNodeCols.SelectNodes("id").Item(0).InnerText

                    If sIdxFldId = "" Then
                        sIdxFldId = sTblIdxCol
                        sFrstIdxFldId = sTblIdxCol
                    Else
                        sIdxFldId = sIdxFldId & "," & sTblIdxCol
                    End If

                Next

                sTblIdxId = nodeLine.SelectNodes("indexid").Item(0).InnerText
                sUnqSw = nodeLine.SelectNodes("uniq").Item(0).InnerText

                '----------------------------------------------------
                'excluding the sections such as sqlite system automatic numbering ID
                '----------------------------------------------------
                If Not (InStr(sTblIdxId.ToLower, "sqlite_autoindex_") > 0) Then

                    ' Names equal to the first column ignoring case, empty names and, for MySQL,
                    ' names containing IX_XXX_ID_ are taken as database-generated, so the index is
                    ' added unnamed with ALTER TABLE ... ADD INDEX. An index named SHOP_ID on
                    ' SHOP_ID and ID gives ALTER TABLE ORDERS ADD INDEX (SHOP_ID,ID).
                    If sTblIdxId.Trim.ToUpper = sFrstIdxFldId.ToUpper _
                    Or sTblIdxId.Trim = "" _
                    Or (iCommonInfo.DBNumber = EnmDBWeb.MySQL _
                     And InStr(sTblIdxId.Trim.ToUpper, "IX_XXX_ID_") > 0) Then

                        'default index name
                        If sUnqSw = "0" Then
                            sCreIdx = sCreIdx & retUpperLower(
                             "ALTER TABLE " & sTableId & vbCrLf &
                             "    ADD INDEX" &
                             " (" & sIdxFldId &
                             ")",
                            iSettings.IdUpperLower)
                        Else
                            sCreIdx = sCreIdx & retUpperLower(
                             "ALTER TABLE " & sTableId & vbCrLf &
                             "    ADD UNIQUE INDEX" &
                             " (" & sIdxFldId &
                             ")",
                            iSettings.IdUpperLower)
                        End If

                    Else

                        'User specified index name
                        If sUnqSw = "0" Then
                            ' A user-named index keeps its name: IX_ORDERS_DATE on ORDER_DATE
                            ' gives CREATE INDEX IX_ORDERS_DATE, ON ORDERS and (ORDER_DATE) on
                            ' three lines. The whole statement, names included, is cased by
                            ' IdUpperLower.
                            sCreIdx = sCreIdx & retUpperLower(
                         "CREATE INDEX " & sTblIdxId & vbCrLf &
                         "ON " & sTableId & vbCrLf &
                         "(" & sIdxFldId &
                         ")",
                        iSettings.IdUpperLower)
                        Else
                            sCreIdx = sCreIdx & retUpperLower(
                         "CREATE UNIQUE INDEX " & sTblIdxId & vbCrLf &
                         "ON " & sTableId & vbCrLf &
                         "(" & sIdxFldId &
                         ")",
                        iSettings.IdUpperLower)
                        End If

                    End If

                    ' Each index gets its own ; line; indexes of one table follow each other in
                    ' XML order without separators.
                    sCreIdx = sCreIdx & vbCrLf & ";" & vbCrLf

                End If

            Next

            FRetStr = sCreIdx

        End If

        'Return
        Return FRetStr

    End Function

    '------------------------------------------------------------
    'create foreign key
    '------------------------------------------------------------
    '2013.09.11 Add @------------------------------------------------------
    'While it is necessary to put the oRefId RefFKey when the tag is empty
    '------------------------------------------------------------
    '2013.11.10 Chg
    '------------------------------------------------------------
    '2015.07.01 Chg
    '------------------------------------------------------------
    '2018.04.20 Chg
    '2018.05.18 Add Fix Bug_258 SelectStartFrom... 
    'Since MySQL RESTRICT (NO ACTION)CreateForeign keyOmit the generation if there is
    '2018.05.22 Chg Fix Bug_263
    '2019.02.04 Chg  CONTRAINT -> CONSTRAINT
    '2019.09.20 Chg  fk_x_idから fk_x_id_y,fk_x_id_z without ", ", " & fk_x_id_z
    '2019.11.07 Chg   Add MySQL"on update cascade". IsNot judgmentbut IsNot judgmentNot equal
    '2020.06.21 Chg PostfreSQL Schema.table
    '2021.09.17 Chg Change the delete rule of MySQL from Delete © Delete
    '------------------------------------------------------------
    Private Function createForeignKeyDDL(
     ByVal iSettings As TypSettings,
     ByVal iCommonInfo As typCommonInfo,
     ByVal iTableInfo As DataRow,
     ByVal iForeignKeyXML As String,
     ByRef oCreSQL As String,
     ByRef oDropSQL As String
    ) As Boolean
        ' The result is True only when foreign key XML was parsed; the text comes back through
        ' oCreSQL (ADD statements) and oDropSQL (drop statements and lookup queries), which are
        ' set on every path.
        Dim FRetStr As Boolean = False

        'foreignkey id
        Dim sFrgnKy As String
        'Get foreign key id sql
        Dim sGetFkSQL As String
        'For create ddl
        Dim sCreTblSQL As String = ""
        'For drop ddl
        Dim sCreTblSQL2 As String = ""
        'Col schema, table id
        Dim sColSchema As String = ""
        Dim sTableId As String = ""

        '------------------------------------------------------------
        '2018.05.18 Add Fix Bug_258 SelectStartFrom... 
        '------------------------------------------------------------
        Dim sRefTableSch As String = ""
        Dim sRefTableRf As String = ""
        '------------------------------------------------------------
        'Keys, referenced keys
        Dim sFrgnKyCol As String
        Dim sFrgnKyColRf As String

        '2015.07.01 Add S ------------------------------------------------------
        Dim sPdelRule, sPupdRule As String
        '2015.07.01 Add E ------------------------------------------------------

        Dim XMLDoc As New System.Xml.XmlDocument
        Dim nodeList As System.Xml.XmlNodeList
        Dim nodeListCols As System.Xml.XmlNode
        'MySQL default rule
        Dim sMySQLDefRule As String
        Dim sTblSchema As String
        'Referenced table
        Dim sRefTable As String

        ' SQLite gets no separate foreign key text; SQLite cannot add a constraint to an existing
        ' table with ALTER TABLE.
        If iCommonInfo.DBNumber = EnmDBWeb.SQLite Then

            oCreSQL = ""
            oDropSQL = ""

        ElseIf iForeignKeyXML = "" Then

            oCreSQL = ""
            oDropSQL = ""

        Else
            'Foreign key
            XMLDoc.InnerXml = iForeignKeyXML

            '------------------------------------------------------------
            '2019.11.07 Chg  Add MySQL"on update cascade".
            '------------------------------------------------------------
            If Mid(iCommonInfo.DBVersion, 1, 1) = "8" Then
                'MySQL Version 8.x over
                sMySQLDefRule = "NO ACTION"
            Else
                ' The MySQL default rule is chosen from the first character of DBVersion: 8 gives
                ' NO ACTION, anything else RESTRICT, so 5.7 gives RESTRICT. A rule equal to it is
                ' left out of the MySQL output. It is computed for every database but read only
                ' for MySQL.
                sMySQLDefRule = "RESTRICT"
            End If
            '------------------------------------------------------------

            If iCommonInfo.DBNumber = EnmDBWeb.PostgreSQL Then
                'PostgreSQL foreign key
                ' An empty schema (A5ER input) falls back to public, as the drops do.
                sTblSchema = If(iTableInfo("schema").ToString() = "", "public", iTableInfo("schema").ToString()) & "." & iTableInfo("objid").ToString()
            Else
                'Other
                sTblSchema = iTableInfo("objid").ToString()
            End If

            Dim nodeHeader As System.Xml.XmlElement
            nodeHeader = XMLDoc.DocumentElement.SelectNodes("//foreignkeyinfo").Item(0).SelectNodes("header").Item(0)
            'No longer used
            Call nodeHeader.SelectNodes("tableid").Item(0)

            ' Each detail element is one foreign key, with its key and referenced columns listed
            ' under cols.
            nodeList = XMLDoc.DocumentElement.GetElementsByTagName("details").Item(0).SelectNodes("detail")

            For Each nodeLine As System.Xml.XmlElement In nodeList

                ' Details whose refrev is 1 produce nothing; every other detail yields one drop
                ' and one add.
                If nodeLine.SelectNodes("refrev").Item(0).InnerText <> "1" Then

                    sFrgnKyCol = ""
                    sFrgnKyColRf = ""

                    nodeListCols = nodeLine.SelectNodes("cols").Item(0)

                    ' Columns are joined in XML order into two parallel lists, so the n-th key
                    ' column pairs with the n-th referenced column: SHOP_ID to ID and ITEM_ID to
                    ' ITEM give (SHOP_ID,ITEM_ID) and (ID,ITEM). Schema and table names are read
                    ' on every column, so the last column's values are used.
                    For Each itm As System.Xml.XmlElement In nodeListCols

                        sColSchema = itm.SelectNodes("d_schema").Item(0).InnerText
                        sTableId = itm.SelectNodes("d_tableid").Item(0).InnerText

                        '------------------------------------------------------------
                        '2018.05.18 Add Fix Bug_258 SelectStartFrom... 
                        '------------------------------------------------------------
                        sRefTableSch = itm.SelectNodes("d_refschema").Item(0).InnerText
                        sRefTableRf = itm.SelectNodes("d_reftableid").Item(0).InnerText
                        '------------------------------------------------------------

                        If sFrgnKyCol = "" Then
                            sFrgnKyCol = itm.SelectNodes("d_id").Item(0).InnerText
                            sFrgnKyColRf = itm.SelectNodes("d_refid").Item(0).InnerText
                        Else
                            sFrgnKyCol = sFrgnKyCol & "," & itm.SelectNodes("d_id").Item(0).InnerText
                            sFrgnKyColRf = sFrgnKyColRf & "," & itm.SelectNodes("d_refid").Item(0).InnerText
                        End If

                    Next

                    '---------------------------------------------------------------
                    'FK ID 
                    '---------------------------------------------------------------
                    sFrgnKy = retUpperLower(nodeLine.SelectNodes("foreignkeyid").Item(0).InnerText, iSettings.IdUpperLower)

                    '2017.04.15 Add S --------------------------------------------------------------
                    'validate of object name character
                    sColSchema = retUpperLower(decodeWord(sColSchema, EnmOutType.EXCEL), iSettings.IdUpperLower)
                    ' Names are decoded and then cased by IdUpperLower so the generated
                    ' identifiers match the rest of the script.
                    sTableId = retUpperLower(decodeWord(sTableId, EnmOutType.EXCEL), iSettings.IdUpperLower)
                    '2017.04.15 Add E --------------------------------------------------------------
                    sRefTableSch = retUpperLower(decodeWord(sRefTableSch, EnmOutType.EXCEL), iSettings.IdUpperLower)
                    sRefTableRf = retUpperLower(decodeWord(sRefTableRf, EnmOutType.EXCEL), iSettings.IdUpperLower)


                    sFrgnKyCol = retUpperLower(sFrgnKyCol, iSettings.IdUpperLower)
                    sFrgnKyColRf = retUpperLower(sFrgnKyColRf, iSettings.IdUpperLower)

                    '---------------------------------------------------------------
                    'Referenced table
                    '---------------------------------------------------------------
                    If iCommonInfo.DBNumber = EnmDBWeb.PostgreSQL Then
                        ' Only PostgreSQL qualifies the referenced table with its schema;
                        ' an empty one falls back to public.
                        sRefTable = If(sRefTableSch = "", "public", sRefTableSch) & "." & sRefTableRf
                    Else
                        sRefTable = sRefTableRf
                    End If

                    '---------------------------------------------------------------
                    'Set drop ddl
                    '---------------------------------------------------------------
                    If judgeSystemNumberingId(iSettings,
                             iCommonInfo,
                             sFrgnKy.Trim,
                             EnmSystemIdType.FK,
                             sTableId,
                             sFrgnKyCol) Then
                        ' For a generated key name the drop side gets a catalog query that finds
                        ' the real name, followed by a DROP naming the literal placeholder [Get
                        ' Foreign Key Id.], to be replaced with the query result before running.
                        ' The create side uses ADD FOREIGN KEY without a name, so the database
                        ' generates one again.
                        sGetFkSQL = createSQLgetForeignKeyId(iSettings, iCommonInfo, iSettings.Dbname, sTableId, sFrgnKyCol, sRefTableRf, sFrgnKyColRf, True)
                        sFrgnKy = "[Get Foreign Key Id.]"
                        sCreTblSQL2 = sCreTblSQL2 & sGetFkSQL

                        ' MySQL removes a key with DROP FOREIGN KEY; the other databases use DROP
                        ' CONSTRAINT.
                        If iCommonInfo.DBNumber = EnmDBWeb.MySQL Then
                            sCreTblSQL2 = sCreTblSQL2 &
                            retUpperLower(
                            "ALTER TABLE " & sTblSchema & " DROP FOREIGN KEY " & sFrgnKy,
                            iSettings.IdUpperLower
                                  ) &
                            vbCrLf & ";" & vbCrLf
                        Else
                            sCreTblSQL2 = sCreTblSQL2 &
                                  retUpperLower(
                                   "ALTER TABLE " & sTblSchema & " DROP CONSTRAINT " & sFrgnKy,
                                   iSettings.IdUpperLower
                                  ) &
                                  vbCrLf & ";" & vbCrLf

                        End If

                        '---------------------------------------------------------------
                        'Set create ddl
                        '---------------------------------------------------------------
                        sCreTblSQL = sCreTblSQL &
                                retUpperLower("ALTER TABLE " & sTblSchema & " ADD FOREIGN KEY ", iSettings.IdUpperLower)
                        sCreTblSQL = sCreTblSQL & "(" & sFrgnKyCol & ")" & vbCrLf

                        sCreTblSQL = sCreTblSQL &
                                retUpperLower("  REFERENCES ", iSettings.IdUpperLower) & sRefTable
                        ' The REFERENCES target is sRefTable, schema-qualified only for
                        ' PostgreSQL, while the lookup query above was given the bare referenced
                        ' table id.
                        sCreTblSQL = sCreTblSQL & "(" & sFrgnKyColRf & ")" & vbCrLf

                    Else
                        '---------------------------------------------------------------
                        'Set drop ddl
                        '---------------------------------------------------------------
                        If iCommonInfo.DBNumber = EnmDBWeb.MySQL Then
                            ' A user-named key keeps its name, already cased when read; for MySQL
                            ' the drop is ALTER TABLE ORDERS DROP FOREIGN KEY FK_ORDERS_SHOP.
                            sCreTblSQL2 = sCreTblSQL2 &
                                   retUpperLower(
                                   "ALTER TABLE " & sTblSchema & " DROP FOREIGN KEY ",
                                   iSettings.IdUpperLower
                                  ) & sFrgnKy & vbCrLf & ";" & vbCrLf

                        Else
                            sCreTblSQL2 = sCreTblSQL2 &
                                retUpperLower(
                                 "ALTER TABLE " & sTblSchema & " DROP CONSTRAINT ",
                                 iSettings.IdUpperLower
                                ) & sFrgnKy & vbCrLf & ";" & vbCrLf

                        End If

                        '---------------------------------------------------------------
                        'Set create ddl
                        '---------------------------------------------------------------
                        '2014.04.11 Chg S ------------------------------------------------------
                        sCreTblSQL = sCreTblSQL &
                                retUpperLower("ALTER TABLE " & sTblSchema & " ADD CONSTRAINT ", iSettings.IdUpperLower)
                        '2014.04.11 Chg E ------------------------------------------------------
                        sCreTblSQL = sCreTblSQL & sFrgnKy
                        ' Named form for ORDERS with FK_ORDERS_SHOP: ALTER TABLE ORDERS ADD
                        ' CONSTRAINT FK_ORDERS_SHOP FOREIGN KEY (SHOP_ID), then a line REFERENCES
                        ' SHOPS(ID).
                        sCreTblSQL = sCreTblSQL & " FOREIGN KEY " & "(" & sFrgnKyCol & ")" & vbCrLf

                        sCreTblSQL = sCreTblSQL &
                                retUpperLower("  REFERENCES ", iSettings.IdUpperLower) & sRefTable
                        sCreTblSQL = sCreTblSQL & "(" & sFrgnKyColRf & ")" & vbCrLf

                    End If

                    '---------------------------------------------------------------
                    'Rule(DELETEorUPDATE)
                    '---------------------------------------------------------------
                    '2015.07.01 Add S --------------------------------------------------------

                    '   DELETE
                    sPdelRule = nodeLine.SelectNodes("deleterule").Item(0).InnerText.ToUpper()
                    ' An empty rule writes nothing. For MySQL below version 8 a CASCADE delete
                    ' rule gives the line ON DELETE CASCADE, while RESTRICT is left out as the
                    ' chosen default.
                    If sPdelRule <> "" Then
                        If iCommonInfo.DBNumber = EnmDBWeb.MySQL Then
                            If sPdelRule <> sMySQLDefRule Then
                                sCreTblSQL = sCreTblSQL &
                                                retUpperLower("    ON DELETE " & sPdelRule, iSettings.IdUpperLower) & vbCrLf
                            End If
                        Else
                            ' The other databases leave out NO ACTION, spelled with a space or an
                            ' underscore, as it is their default behaviour; any other rule is
                            ' written as given, upper-cased before casing.
                            If sPdelRule <> "NO ACTION" _
                            And sPdelRule <> "NO_ACTION" Then
                                sCreTblSQL = sCreTblSQL &
                                retUpperLower("    ON DELETE " & sPdelRule, iSettings.IdUpperLower) & vbCrLf
                            End If
                        End If
                    End If

                    '   UPDATE
                    sPupdRule = nodeLine.SelectNodes("updaterule").Item(0).InnerText.ToUpper()
                    ' The update rule follows the same test as the delete rule and is written on
                    ' its own line after it.
                    If sPupdRule <> "" Then
                        If iCommonInfo.DBNumber = EnmDBWeb.MySQL Then
                            If sPupdRule <> sMySQLDefRule Then
                                sCreTblSQL = sCreTblSQL &
                                retUpperLower("    ON UPDATE " & sPupdRule, iSettings.IdUpperLower) & vbCrLf
                            End If
                        Else
                            If sPupdRule <> "NO ACTION" _
                            And sPupdRule <> "NO_ACTION" Then
                                sCreTblSQL = sCreTblSQL &
                                                retUpperLower("    ON UPDATE " & sPupdRule, iSettings.IdUpperLower) & vbCrLf
                            End If
                        End If
                    End If

                    ' The ; line closes the ADD statement after any ON DELETE and ON UPDATE lines.
                    sCreTblSQL = sCreTblSQL & ";" & vbCrLf

                End If

            Next

            oCreSQL = sCreTblSQL
            oDropSQL = sCreTblSQL2

            FRetStr = True

        End If

        Return FRetStr

    End Function

    '------------------------------------------------------------
    'create View ddl
    '------------------------------------------------------------
    '2013.02.06 Change S -----------------------------------------------
    'When Postgresql treatment class of other
    '2013.02.06 Change E -----------------------------------------------
    '2015.02.12 Chg 
    '2015.07.22 Chg A5:SQL Server A5:SQL mk-2 New Addition
    '2016.08.01 Chg Result adj.
    '2018.07.06 Chg COMMENT '....' \ replace('....','\'','\\'')
    ' Remove "\" from the table comment
    '2019.07.25 Chg 
    '2020.08.12 Chg SQLite View is output with create ddl command
    '------------------------------------------------------------
    Private Function createViewDDL(
     ByVal iSettings As TypSettings,
     ByVal iCommonInfo As typCommonInfo,
     ByVal iTableInfo As DataRow,
     ByVal iTableColInfo As DataTable,
     ByVal iViewXML As String
    ) As String

        ' The result is empty when the database is not SQLite and there is no view XML, which
        ' makes the caller add no view block.
        Dim FRetStr As String = ""

        '2018.07.06 Add S -------------------------------------------------------------
        '   Double the quotes in the table comment (a quote inside a string literal is written '')
        '-------------------------------------------------------------------
        Dim sTableComment As String = decodeWord(iTableInfo("objname"), EnmOutType.EXCEL).Replace("'", "''")
        '2018.07.06 Add E -------------------------------------------------------------

        'tableddl
        Dim sCreTblDDL As String = ""
        'viewid
        Dim sViewId As String = ""
        '2013.02.06 Add S -----------------------------------------------
        'PostgresqlView class specified sentence
        Dim sCreVwSchemaSQL As String = ""
        '2013.02.06 Add E -----------------------------------------------

        If iCommonInfo.DBNumber = EnmDBWeb.SQLite Then
            '2020.08.12 Chg SQLite View is output with create ddl command -----------------------------------
            FRetStr = decodeWord(iTableInfo("createddl"), EnmOutType.EXCEL) & vbCrLf & ";" & vbCrLf
            '2020.08.12 Chg ---------------------------------------------------------------------------------

        ElseIf iViewXML <> "" Then

            Dim XMLDoc As New System.Xml.XmlDocument
            XMLDoc.InnerXml = iViewXML

            '------------------------------------------------------------
            'view definition information
            '------------------------------------------------------------
            Dim sTmpViewDef As String

            Dim nodeHeader As System.Xml.XmlNode
            nodeHeader = XMLDoc.DocumentElement.SelectNodes("//viewinfo").Item(0).SelectNodes("header").Item(0)
            ' The view body is the viewformula text from the header, with HTML entities decoded
            ' before use.
            sTmpViewDef = nodeHeader.SelectNodes("viewformula").Item(0).InnerText
            '2013.01.14 Add S ---------------------------------------------------
            sTmpViewDef = System.Net.WebUtility.HtmlDecode(sTmpViewDef)
            '2013.01.14 Add E ---------------------------------------------------

            sViewId = iTableInfo("objid").ToString()
            ' MySQL and the fallback case put ; right after the formula's last character, Oracle
            ' and SQL Server on a line of its own, and PostgreSQL moves each ; onto a new line.
            Select Case iCommonInfo.DBNumber
                Case EnmDBWeb.MySQL
                    ' V_ORDERS with formula SELECT * FROM ORDERS gives CREATE VIEW V_ORDERS AS,
                    ' then SELECT * FROM ORDERS;. Only the head is cased; the formula is kept as
                    ' stored.
                    sCreTblDDL = retUpperLower(("CREATE VIEW " & sViewId & " AS"), iSettings.IdUpperLower) & vbCrLf
                    sCreTblDDL = sCreTblDDL & sTmpViewDef & ";" & vbCrLf


                ' For PostgreSQL, every ; in the formula is moved onto a line of its own, and a ;
                ' line is added when the formula has none (an A5ER query).
                Case EnmDBWeb.PostgreSQL
                    '2020.06.20 Chg PostgreSQL Table Shcema Name ---------------------
                    If iTableInfo("schema").Trim = "" Then
                        ' A blank schema after trimming falls back to public, as in dropViewDDL,
                        ' so the drop and the create name the same view.
                        sCreVwSchemaSQL = "public"
                    Else
                        sCreVwSchemaSQL = iTableInfo("schema").Trim()
                    End If
                    '2020.06.20 Chg PostgreSQL Table Shcema Name ---------------------

                    '2013.02.06 Add S -----------------------------------------------
                    'PostgresqlView class specified sentence
                    sCreTblDDL = retUpperLower(("CREATE VIEW " & sCreVwSchemaSQL & "." & sViewId & " AS"), iSettings.IdUpperLower) & vbCrLf
                    '2013.02.06 Add E -----------------------------------------------
                    sCreTblDDL = sCreTblDDL & sTmpViewDef.Replace(";", vbCrLf & ";") & vbCrLf
                    ' For example SELECT 1; becomes SELECT 1 and a ; line, while SELECT 1 gets its
                    ' ; line from this test.
                    If InStr(sTmpViewDef, ";") = 0 Then sCreTblDDL = sCreTblDDL & ";" & vbCrLf


                ' A materialized view needs CREATE MATERIALIZED VIEW; the objtypeno test picks it,
                ' and both forms end with the formula and a ; line.
                Case EnmDBWeb.Oracle
                    '2016.07.30 Chg S
                    If iTableInfo("objtypeno") = EnmDBObjectType.MView Then
                        'mview
                        sCreTblDDL = retUpperLower(("CREATE MATERIALIZED VIEW " & sViewId & " AS"), iSettings.IdUpperLower) & vbCrLf
                    Else
                        'view
                        sCreTblDDL = retUpperLower(("CREATE VIEW " & sViewId & " AS"), iSettings.IdUpperLower) & vbCrLf
                    End If
                    '2016.07.30 Chg E
                    sCreTblDDL = sCreTblDDL & sTmpViewDef & vbCrLf & ";" & vbCrLf

                Case EnmDBWeb.SQLServer

                    '2015.07.07 Chg ----------------------------------------------------------
                    sCreTblDDL = sTmpViewDef & vbCrLf & ";" & vbCrLf
                    '2015.07.07 Chg ----------------------------------------------------------

                Case Else
                    ' Databases without a case of their own get the MySQL form.
                    sCreTblDDL = retUpperLower(("CREATE VIEW " & sViewId & " AS"), iSettings.IdUpperLower) & vbCrLf
                    sCreTblDDL = sCreTblDDL & sTmpViewDef & ";" & vbCrLf


            End Select

            '------------------------------------------------------------
            'view comment
            '------------------------------------------------------------
            If iSettings.ColNameToComment Then

                ' View comments are written only with ColNameToComment set: none for MySQL,
                ' COMMENT ON statements for PostgreSQL and Oracle, and extended properties of type
                ' VIEW for SQL Server.
                Select Case iCommonInfo.DBNumber
                    Case EnmDBWeb.MySQL
                        '' None
                    Case EnmDBWeb.PostgreSQL
                        If iTableInfo("objid") <> sTableComment Then
                            ' The COMMENT ON statements name the view without a schema, unlike its
                            ' CREATE VIEW. PostgreSQL takes COMMENT ON VIEW for a view.
                            sCreTblDDL = sCreTblDDL & retUpperLower("COMMENT ON VIEW " & sViewId & " IS '", iSettings.IdUpperLower) & sTableComment & "'"
                            sCreTblDDL = sCreTblDDL & vbCrLf & ";" & vbCrLf
                        End If

                        '2014.12.14 Chg ------------------------------------------------------------
                        For Each DRTbl As Object In iTableColInfo.Rows
                            If DRTbl("id") <> DRTbl("name") _
                            And DRTbl("name") <> "" Then
                                sCreTblDDL = sCreTblDDL &
                                                retUpperLower("COMMENT ON COLUMN " & sViewId & "." & DRTbl("id") & " IS '", iSettings.IdUpperLower) &
                                                decodeWord(DRTbl("name"), EnmOutType.EXCEL).Replace("'", "''") & "'"
                                sCreTblDDL = sCreTblDDL & vbCrLf & ";" & vbCrLf
                            End If
                        Next

                    Case EnmDBWeb.Oracle
                        'table comment
                        If iTableInfo("objid") <> sTableComment Then
                            ' Oracle takes COMMENT ON TABLE for a view as well, so the view name
                            ' goes in that statement.
                            sCreTblDDL = sCreTblDDL & retUpperLower("COMMENT ON TABLE " & sViewId & " IS '", iSettings.IdUpperLower) & sTableComment & "'"
                            sCreTblDDL = sCreTblDDL & vbCrLf & ";" & vbCrLf
                        End If

                        '2014.12.14 Chg ------------------------------------------------------------
                        For Each DRTbl As Object In iTableColInfo.Rows
                            If DRTbl("id") <> DRTbl("name") _
                            And DRTbl("name") <> "" Then
                                sCreTblDDL = sCreTblDDL &
                                                retUpperLower("COMMENT ON COLUMN " & sViewId & "." & DRTbl("id") & " IS '", iSettings.IdUpperLower) &
                                                decodeWord(DRTbl("name"), EnmOutType.EXCEL).Replace("'", "''") & "'"
                                sCreTblDDL = sCreTblDDL & vbCrLf & ";" & vbCrLf
                            End If
                        Next

                    Case EnmDBWeb.SQLServer
                        'table comment
                        If iTableInfo("objid") <> sTableComment Then
                            sCreTblDDL = sCreTblDDL & "EXEC sys.sp_addextendedproperty @name=N'MS_Description'" & vbCrLf
                            sCreTblDDL = sCreTblDDL & Space(31) & ",@value=N'" & sTableComment & "'" & vbCrLf
                            sCreTblDDL = sCreTblDDL & Space(31) & ",@level0type=N'SCHEMA'" & vbCrLf
                            sCreTblDDL = sCreTblDDL & Space(31) & ",@level0name=N'dbo'" & vbCrLf
                            sCreTblDDL = sCreTblDDL & Space(31) & ",@level1type=N'VIEW'" & vbCrLf
                            ' Here the view name in level1name is cased by IdUpperLower, while the
                            ' table version writes objid as is.
                            sCreTblDDL = sCreTblDDL & Space(31) & ",@level1name=N'" & retUpperLower(iTableInfo("objid"), iSettings.IdUpperLower) & "'" & vbCrLf
                            sCreTblDDL = sCreTblDDL & ";" & vbCrLf
                        End If

                        For Each DRTbl As Object In iTableColInfo.Rows
                            If DRTbl("id") <> DRTbl("name") _
                            And DRTbl("name") <> "" Then
                                sCreTblDDL = sCreTblDDL & "EXEC sys.sp_addextendedproperty @name=N'MS_Description'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@value=N'" & decodeWord(DRTbl("name"), EnmOutType.EXCEL).Replace("'", "''") & "'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@level0type=N'SCHEMA'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@level0name=N'dbo'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@level1type=N'VIEW'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@level1name=N'" & retUpperLower(iTableInfo("objid"), iSettings.IdUpperLower) & "'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@level2type=N'COLUMN'" & vbCrLf
                                ' The column's property adds a level2 COLUMN entry below the view;
                                ' like the table version each call ends with its own ; line.
                                sCreTblDDL = sCreTblDDL & Space(31) & ",@level2name=N'" & decodeWord(DRTbl("id"), EnmOutType.EXCEL).Replace("'", "''") & "'" & vbCrLf
                                sCreTblDDL = sCreTblDDL & ";" & vbCrLf
                            End If
                        Next

                End Select

            End If

            FRetStr = sCreTblDDL

        End If

        'Return
        Return FRetStr

    End Function

    '------------------------------------------------------------
    'Drop view ddl
    '------------------------------------------------------------
    '2013.02.08 Chg Postgresql Viewstructure change addition.
    '------------------------------------------------------------
    Private Function dropViewDDL(
      ByVal iSettings As TypSettings,
      ByVal iCommonInfo As typCommonInfo,
      ByVal iTableInfo As DataRow
    ) As String

        Dim TmpRetStr As String = ""

        Dim sView As String

        Dim sCreDrpVw As String = ""
        Dim sVwSchemaSQL As String = ""


        ' The view is named by its bare objid except for PostgreSQL, which adds a schema below.
        sView = iTableInfo("objid").ToString()

        Select Case iCommonInfo.DBNumber
            ' IF EXISTS keeps the script running when the view is missing.
            Case EnmDBWeb.MySQL, EnmDBWeb.SQLite
                sCreDrpVw = retUpperLower((
                "DROP VIEW IF EXISTS " & sView
                ), iSettings.IdUpperLower)

            Case EnmDBWeb.PostgreSQL
                '2020.06.20 Chg PostgreSQL Table Shcema Name ----------------------------

                '2013.02.08 Add S -----------------------------------------------
                'PostgresqlView class specified sentence
                If iTableInfo("schema").Trim = "" Then
                    ' A blank schema falls back to public, as in createViewDDL.
                    sVwSchemaSQL = "public"
                Else
                    sVwSchemaSQL = iTableInfo("schema").Trim()
                End If
                '2013.02.08 Add E -----------------------------------------------
                'PostgresqlView class specified sentenceAddition
                sCreDrpVw = retUpperLower((
                 "DROP VIEW IF EXISTS " & sVwSchemaSQL & "." & sView & " CASCADE"
                ), iSettings.IdUpperLower)

            ' Materialized views need DROP MATERIALIZED VIEW; plain views get DROP VIEW ...
            ' CASCADE CONSTRAINTS, which also removes constraints that refer to the view.
            Case EnmDBWeb.Oracle

                '2016.07.30 Chg S
                If iTableInfo("objtypeno") = EnmDBObjectType.MView Then
                    'mview
                    sCreDrpVw = retUpperLower((
                     "DROP MATERIALIZED VIEW " & sView
                    ), iSettings.IdUpperLower)
                Else
                    'view
                    sCreDrpVw = retUpperLower((
                     "DROP VIEW " & sView & " CASCADE CONSTRAINTS"
                    ), iSettings.IdUpperLower)
                End If
                '2016.07.30 Chg E

            Case EnmDBWeb.SQLServer

                ' Same pattern as the table drop: N' is joined outside retUpperLower, and the drop
                ' is skipped when OBJECT_ID finds no object.
                sCreDrpVw = retUpperLower((
                 "IF OBJECT_ID("
                ), iSettings.IdUpperLower) &
                "N'" & retUpperLower((
                 sView & "') IS NOT NULL DROP VIEW " & sView
               ), iSettings.IdUpperLower)

        End Select

        ' Every view drop ends with a ; line.
        TmpRetStr = TmpRetStr & sCreDrpVw & vbCrLf & ";" & vbCrLf

        'Return
        Return TmpRetStr

    End Function

    '------------------------------------------------------------
    'Drop/create Trigger
    '------------------------------------------------------------
    '2013.11.06 Chg
    '2015.02.05 Chg 
    '2015.04.15 Chg Refer 42 
    '---------------------------------------------------------------------------
    Private Function createDropTriggerDDL(
       ByVal iSettings As TypSettings,
       ByVal iCommonInfo As typCommonInfo,
       ByVal iTableInfo As DataRow,
       ByVal iTriggerXML As String,
       ByRef oCreSQL As String,
       ByRef oDropSQL As String
    ) As Boolean

        ' Returns True whenever trigger XML is present. oDropSQL gathers one drop per trigger, and
        ' oCreSQL the decoded createddl of each trigger with the dialect's terminator and, for
        ' PostgreSQL and SQL Server, an optional comment, all in XML order.
        Dim FRetStr As Boolean = False

        Dim sTriggerId As String
        Dim sTriggerName As String = ""

        '----------------------------------------------------
        '2015.02.05 Chg 
        '----------------------------------------------------
        Dim sCreTblSQL As String = ""
        Dim sCreTblSQL2 As String = ""
        Dim sCreTblSQL3 As String = ""
        Dim sTriggerDtl As String = ""
        Dim sTableId As String
        '----------------------------------------------------

        Dim XMLDoc As New System.Xml.XmlDocument
        Dim nodeList As System.Xml.XmlNodeList

        '2015.04.15 Add S -----------------------------------------------------------
        Dim sSchemaValue As String = ""
        '2015.04.15 Add E -----------------------------------------------------------


        If iTriggerXML = "" Then

            oCreSQL = ""
            oDropSQL = ""

        Else

            'Trigger
            XMLDoc.InnerXml = iTriggerXML

            ' The raw objid is used for the pSubInfo lookup and for the PostgreSQL ON clause,
            ' without case conversion.
            sTableId = iTableInfo("objid").ToString()

            Dim nodeHeader As System.Xml.XmlElement
            nodeHeader = XMLDoc.DocumentElement.SelectNodes("//triggerinfo").Item(0).SelectNodes("header").Item(0)

            Call nodeHeader.SelectNodes("tableid").Item(0)
            ' Each detail element holds one trigger of this table.
            nodeList = XMLDoc.DocumentElement.GetElementsByTagName("details").Item(0).SelectNodes("detail")

            For Each nodeLine As System.Xml.XmlElement In nodeList

                ' The trigger id is cased by IdUpperLower, so the drop, the comment and the name
                ' comparison below all use the cased form.
                sTriggerId = retUpperLower(nodeLine.SelectNodes("triggerid").Item(0).InnerText, iSettings.IdUpperLower)

                '----------------------------------------------------
                '2015.02.05 Chg 
                '----------------------------------------------------
                sTriggerDtl = System.Net.WebUtility.HtmlDecode(nodeLine.SelectNodes("createddl").Item(0).InnerText)

                '---------------------------------------------------------------
                'Comment
                '---------------------------------------------------------------
                Dim subTrgInfo As clsSubInfo.TriggerCsvCols = pSubInfo.getTriggerInfo(sTableId, sTriggerId)
                ' The display name comes from pSubInfo when set and different from the id ignoring
                ' case; otherwise, with ColComentToName set, from the XML triggercomment; else it
                ' stays empty and no comment is written.
                If subTrgInfo.Name <> "" _
                And subTrgInfo.Name.ToUpper <> subTrgInfo.Id.ToUpper Then
                    sTriggerName = subTrgInfo.Name
                Else

                    If iSettings.ColComentToName Then
                        sTriggerName = System.Net.WebUtility.HtmlDecode(nodeLine.SelectNodes("triggercomment").Item(0).InnerText)
                    Else
                        sTriggerName = ""
                    End If

                End If

                Select Case iCommonInfo.DBNumber

                    Case EnmDBWeb.MySQL
                        ' sCreTblSQL2 holds only this trigger's drop, and sCreTblSQL3 collects all
                        ' of them for oDropSQL.
                        sCreTblSQL2 = retUpperLower((
                         "DROP TRIGGER IF EXISTS " & sTriggerId
                        ), iSettings.IdUpperLower)
                        sCreTblSQL3 = sCreTblSQL3 & sCreTblSQL2 & vbCrLf & ";" & vbCrLf

                        'End of Chg Trigger contents of the trigger while change statement was modified to use the delimiter...
                        ' 区切り文字で囲んでから出力に加える
                        sTriggerDtl = "DELIMITER //" & vbCrLf & sTriggerDtl & vbCrLf & "//" & vbCrLf & "DELIMITER ;" & vbCrLf & vbCrLf

                        ' Trigger bodies hold ; inside BEGIN ... END, so the DELIMITER // wrapper
                        ' lets a MySQL client send the whole body as one statement, and DELIMITER
                        ' ; restores the normal terminator afterwards.
                        sCreTblSQL = sCreTblSQL & sTriggerDtl

                    Case EnmDBWeb.PostgreSQL

                        '2015.04.15 Add S -----------------------------------------------------
                        If iTableInfo("schema").trim = "" Then
                            sSchemaValue = "public"
                        Else

                            sSchemaValue = iTableInfo("schema").trim()

                        End If
                        '2015.04.15 Add E -----------------------------------------------------

                        'Postgresql , The action is included after the On and schema name
                        sCreTblSQL2 = retUpperLower((
                         "DROP TRIGGER IF EXISTS " & sTriggerId & " ON " & sSchemaValue & "." & sTableId
                        ), iSettings.IdUpperLower)
                        ' PostgreSQL triggers belong to a table, so the drop names it: with a
                        ' blank schema and upper-case output it reads DROP TRIGGER IF EXISTS TRG1
                        ' ON PUBLIC.ORDERS.
                        sCreTblSQL3 = sCreTblSQL3 & sCreTblSQL2 & vbCrLf & ";" & vbCrLf

                        sCreTblSQL = sCreTblSQL & sTriggerDtl

                        sCreTblSQL = sCreTblSQL & vbCrLf & ";" & vbCrLf
                        If sTriggerName <> sTriggerId _
                        And sTriggerName <> "" Then
                            ' COMMENT ON TRIGGER is written only when the display name is set and
                            ' differs from the id; the trigger is named with the schema and its
                            ' table.
                            sCreTblSQL = sCreTblSQL & vbCrLf &
                                   "COMMENT ON TRIGGER " & sSchemaValue & "." & sTriggerId & " ON " & sSchemaValue & "." & sTableId &
                                   " IS '" & sTriggerName & "'"
                            sCreTblSQL = sCreTblSQL & vbCrLf & ";" & vbCrLf & vbCrLf
                        End If

                    Case EnmDBWeb.SQLite

                        sCreTblSQL2 = retUpperLower((
                         "DROP TRIGGER IF EXISTS " & sTriggerId
                        ), iSettings.IdUpperLower)
                        sCreTblSQL3 = sCreTblSQL3 & sCreTblSQL2 & vbCrLf & ";" & vbCrLf

                        ' SQLite gets no trigger comment; the createddl is followed by a ; line.
                        sCreTblSQL = sCreTblSQL & sTriggerDtl & vbCrLf & ";" & vbCrLf

                    Case EnmDBWeb.Oracle

                        sCreTblSQL2 = retUpperLower((
                         "DROP TRIGGER " & sTriggerId
                        ), iSettings.IdUpperLower)
                        ' Oracle drops and creates both end with a / line instead of ;, which runs
                        ' the preceding statement or PL/SQL block in Oracle scripts.
                        sCreTblSQL3 = sCreTblSQL3 & sCreTblSQL2 & vbCrLf & "/" & vbCrLf

                        'End of Chg Trigger contents of the trigger while change statement was modified to use the delimiter...
                        sTriggerDtl = sTriggerDtl & vbCrLf & "/" & vbCrLf & vbCrLf

                        sCreTblSQL = sCreTblSQL & sTriggerDtl

                    Case EnmDBWeb.SQLServer

                        sCreTblSQL2 = retUpperLower((
                         "IF OBJECT_ID("
                        ), iSettings.IdUpperLower) &
                        "N'" & retUpperLower((
                          sTriggerId & "') IS NOT NULL DROP TRIGGER " & sTriggerId
                        ), iSettings.IdUpperLower)
                        ' Same OBJECT_ID guard as the other SQL Server drops, with N' outside
                        ' retUpperLower.
                        sCreTblSQL3 = sCreTblSQL3 & sCreTblSQL2 & vbCrLf & ";" & vbCrLf

                        sCreTblSQL = sCreTblSQL & sTriggerDtl
                        sCreTblSQL = sCreTblSQL & vbCrLf & ";" & vbCrLf & vbCrLf

                        If sTriggerName <> sTriggerId _
                        And sTriggerName <> "" Then
                            ' The comment is an extended property of type TRIGGER under the dbo
                            ' schema, named by the cased trigger id.
                            sCreTblSQL = sCreTblSQL & "EXEC sys.sp_addextendedproperty @name=N'MS_Description'" & vbCrLf
                            sCreTblSQL = sCreTblSQL & Space(31) & ",@value=N'" & sTriggerName & "'" & vbCrLf
                            sCreTblSQL = sCreTblSQL & Space(31) & ",@level0type=N'SCHEMA'" & vbCrLf
                            sCreTblSQL = sCreTblSQL & Space(31) & ",@level0name=N'dbo'" & vbCrLf
                            sCreTblSQL = sCreTblSQL & Space(31) & ",@level1type=N'TRIGGER'" & vbCrLf
                            sCreTblSQL = sCreTblSQL & Space(31) & ",@level1name=N'" & sTriggerId & "'" & vbCrLf
                            sCreTblSQL = sCreTblSQL & ";" & vbCrLf & vbCrLf
                        End If

                End Select

            Next

            oCreSQL = sCreTblSQL
            oDropSQL = sCreTblSQL3

            FRetStr = True

        End If

        Return FRetStr

    End Function

    '------------------------------------------------------------
    'create Synonym ddl
    '------------------------------------------------------------
    Private Function createSynonymDDL(
     ByVal iSettings As TypSettings,
     ByVal iTableInfo As DataRow) As String

        ' Synonym text has no dialect branch, so every database gets the same statement. The row's
        ' schema and original object id (schema.object) are used as the FOR target.
        Dim sSynId As String = iTableInfo("objid")
        ' Example: objid S_EMP, schema HR and orgobjid EMP give CREATE OR REPLACE SYNONYM S_EMP,
        ' then FOR HR.EMP indented three spaces, then a ; line, all cased by IdUpperLower.
        Dim sTblSchema As String = iTableInfo("schema")

        Dim sCreSynDDL As String = retUpperLower((
           "CREATE OR REPLACE SYNONYM " & sSynId & vbCrLf &
           "   FOR " & sTblSchema & "." & iTableInfo("orgobjid") & vbCrLf &
           ";" & vbCrLf), iSettings.IdUpperLower)

        'Return
        Return sCreSynDDL

    End Function

    '------------------------------------------------------------
    'Drop synonym ddl
    '------------------------------------------------------------
    Private Function dropSynonymDDL(
      ByVal iSettings As TypSettings,
      ByVal iTableInfo As DataRow
    ) As String

        Dim TmpRetStr As String = ""

        Dim sSynId As String = iTableInfo("objid").ToString()
        Dim sCreDrpSyn As String = ""

        ' The ; line is part of the cased text, and no existence guard is written, so each synonym
        ' must exist when the drop runs.
        sCreDrpSyn = retUpperLower((
           "DROP SYNONYM " & sSynId & vbCrLf & _
           ";" & vbCrLf
          ), iSettings.IdUpperLower)
        TmpRetStr = TmpRetStr & sCreDrpSyn

        'Return
        Return TmpRetStr

    End Function

    '------------------------------------------------------------
    'Drop/Create other procedure(Function,Procedure,Trigger)
    '------------------------------------------------------------
    '2013.01.22 Chg A5ERindex management transfer
    '2013.02.08 Chg Findtb as table id
    '
    Private Function createDropSrcDDL(
       ByVal iSettings As TypSettings,
       ByVal iCommonInfo As typCommonInfo,
       ByVal iSrcInfo As DataRow,
       ByVal iSrcXML As String,
       ByRef oCreSQL As String,
       ByRef oDropSQL As String
    ) As Boolean

        Dim TmpRetStr As String = ""
        Dim sDrpSrcNmSQL As String = ""

        ' The object id is taken raw from the row and used in the drop, the comment statements and
        ' the MySQL comparisons.
        Dim sPrcFnctId As String = iSrcInfo("objid").ToString()

        Dim srcHeader As String = ""
        Dim srcDtl As String = ""
        Dim sSchemaValue As String = ""
        Dim sComment As String = ""
        Dim sWComment As String = ""

        Dim XMLDoc As New System.Xml.XmlDocument

        ' False unless source XML is given; both outputs are set only in that case, so the caller
        ' clears them before each call.
        createDropSrcDDL = False

        If iSrcXML <> "" Then

            XMLDoc.InnerXml = iSrcXML
            ' srcheader and src come from the same header element, HTML-decoded. src is the
            ' routine text; srcheader is written only for Oracle packages and is reused as scratch
            ' for the MySQL COMMENT clause.
            srcHeader = System.Net.WebUtility.HtmlDecode(XMLDoc.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("srcheader").Item(0).InnerText)
            srcDtl = System.Net.WebUtility.HtmlDecode(XMLDoc.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("src").Item(0).InnerText)

            Select Case iCommonInfo.DBNumber

                Case EnmDBWeb.MySQL
                    ''Mysql , Not deleted According to procedures or function, it will only be updated if the are deleted and re-established.
                    sDrpSrcNmSQL = "DROP " & getDBObjectName(iSrcInfo("objtypeno")) & " IF EXISTS " & sPrcFnctId & vbCrLf & ";" & vbCrLf

                    ' With ColNameToComment, the list name becomes the routine comment, but only
                    ' when id, list name and the current srccomment all differ from each other
                    ' ignoring case; a name equal to the id or to the existing comment changes
                    ' nothing.
                    If iSettings.ColNameToComment Then
                        sComment = System.Net.WebUtility.HtmlDecode(XMLDoc.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("srccomment").Item(0).InnerText).Trim

                        sWComment = iSrcInfo("objname").ToString.Trim

                        If sPrcFnctId.ToUpper <> sWComment.ToUpper _
                        AndAlso sComment.ToUpper <> sWComment.ToUpper _
                        AndAlso sComment.ToUpper <> sPrcFnctId.ToUpper Then
                            'MySQL Procedure comment to add subject is not included in a create statement or Not Exists to add, just change the creation statement
                            If srcDtl.ToUpper.IndexOf("COMMENT") < 0 Then
                                ' With no COMMENT anywhere in src, the clause goes in front of
                                ' BEGIN: for list name Total, BEGIN becomes an indented COMMENT
                                ' 'Total' line followed by BEGIN. The COMMENT search ignores case,
                                ' but Replace matches BEGIN only in upper case.
                                srcHeader = "    COMMENT '" & sWComment & "'" & vbCrLf & "BEGIN"

                                'MySQL for  "delimiter" in the process with Add new comment substituted to "begin" 
                                srcDtl = Replace(srcDtl, "BEGIN", srcHeader)

                            Else
                                ' An existing clause is swapped only when src holds exactly
                                ' COMMENT 'text' with the srccomment text; any other spelling
                                ' leaves src unchanged.
                                srcHeader = "COMMENT '" & sWComment & "'"

                                'MySQL-related process with Add existing comment substituted to "COMMENT 'hoge'" 
                                srcDtl = Replace(srcDtl, "COMMENT '" & sComment & "'", srcHeader)
                            End If
                        End If
                    End If

                    'MySQL for  "delimiter" in the process with Add
                    TmpRetStr = "DELIMITER //" & vbCrLf & srcDtl & ";" & vbCrLf & "//" & vbCrLf & "DELIMITER ;" & vbCrLf & vbCrLf

                Case EnmDBWeb.PostgreSQL

                    ' A blank schema falls back to public for both the drop and the COMMENT ON
                    ' statement.
                    If iSrcInfo("schema").trim = "" Then
                        sSchemaValue = "public"
                    Else
                        sSchemaValue = iSrcInfo("schema").trim()
                    End If

                    ''Postgresql , Not deleted According to procedures or function, it will only be updated if the are deleted and re-established.
                    sDrpSrcNmSQL = "DROP " & getDBObjectName(iSrcInfo("objtypeno")) & " IF EXISTS " & sSchemaValue & "." & sPrcFnctId & vbCrLf & ";" & vbCrLf

                    ' PostgreSQL source is written as stored, followed by a ; line.
                    TmpRetStr = srcDtl & ";" & vbCrLf

                    ' When objname differs from the id a comment follows, e.g. COMMENT ON FUNCTION
                    ' public.calc IS 'Total', with the type word from getDBObjectName.
                    If iSrcInfo("objname") <> sPrcFnctId Then
                        TmpRetStr = TmpRetStr & vbCrLf & "COMMENT ON " & getDBObjectName(iSrcInfo("objtypeno")) & " " & sSchemaValue & "." & sPrcFnctId & " IS '" & iSrcInfo("objname") & "'"
                        TmpRetStr = TmpRetStr & vbCrLf & ";" & vbCrLf
                    End If

                Case EnmDBWeb.Oracle

                    ''Oracle , Not deleted According to procedures or function, it will only be updated if the are deleted and re-established.
                    sDrpSrcNmSQL = "DROP " & getDBObjectName(iSrcInfo("objtypeno")) & " " & sPrcFnctId & vbCrLf & ";" & vbCrLf

                    ' For a package the srcheader text is written first with its own / line, then
                    ' src; other kinds write only src.
                    If iSrcInfo("objtypeno") = EnmDBObjectType.Package Then
                        'Package
                        '2014.02.14 Chg S
                        TmpRetStr = srcHeader & vbCrLf & "/" & vbCrLf
                        '2014.02.14 Chg E
                    End If

                    ' Every Oracle source block ends with a / line; for non-packages TmpRetStr is
                    ' still empty here, so the block is src alone.
                    TmpRetStr = TmpRetStr & srcDtl & vbCrLf & "/" & vbCrLf

                Case EnmDBWeb.SQLServer

                    'SQL Server , Not deleted According to procedures or function, it will only be updated if the are deleted and re-established.
                    sDrpSrcNmSQL = "IF OBJECT_ID(N'" & sPrcFnctId & "') IS NOT NULL DROP " & getDBObjectName(iSrcInfo("objtypeno")) & " " & sPrcFnctId & vbCrLf & ";" & vbCrLf

                    TmpRetStr = srcDtl & vbCrLf

                    ' Line breaks are flattened to spaces and the text trimmed to find its last
                    ' visible character: a source ending END and a line break gives END, so a ;
                    ' line is added, while one ending END; gets none.
                    Dim sTmp As String = srcDtl.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim
                    If Mid(sTmp, sTmp.Length, 1) <> ";" Then
                        TmpRetStr = TmpRetStr & ";" & vbCrLf
                    End If

                    ' The description is an extended property whose level1type is the object's
                    ' type word, under the dbo schema.
                    If iSrcInfo("objname") <> sPrcFnctId Then
                        TmpRetStr = TmpRetStr & "EXEC sys.sp_addextendedproperty @name=N'MS_Description'" & vbCrLf
                        TmpRetStr = TmpRetStr & Space(31) & ",@value=N'" & iSrcInfo("objname") & "'" & vbCrLf
                        TmpRetStr = TmpRetStr & Space(31) & ",@level0type=N'SCHEMA'" & vbCrLf
                        TmpRetStr = TmpRetStr & Space(31) & ",@level0name=N'dbo'" & vbCrLf
                        TmpRetStr = TmpRetStr & Space(31) & ",@level1type=N'" & getDBObjectName(iSrcInfo("objtypeno")) & "'" & vbCrLf
                        TmpRetStr = TmpRetStr & Space(31) & ",@level1name=N'" & iSrcInfo("objid") & "'" & vbCrLf
                        TmpRetStr = TmpRetStr & ";" & vbCrLf
                    End If

            End Select

            'Return
            oDropSQL = retUpperLower(sDrpSrcNmSQL, iSettings.IdUpperLower)
            ' Only the drop text is cased; the create text keeps the source exactly as stored. For
            ' a database without a case here both are empty, and the caller adds nothing.
            oCreSQL = TmpRetStr

            createDropSrcDDL = True

        End If

    End Function

    '------------------------------------------------------------
    'Length and add space to col
    '------------------------------------------------------------
    Private Function addSpace(
     ByVal iCol As String,
     ByVal iLen As Long
    ) As String

        Dim FRetStr As String = ""

        ' Pads the id with spaces to iLen: ID with width 7 gives ID and five spaces. An id already
        ' as long as iLen, or longer, comes back unchanged.
        If iCol.Length > iLen Then
            '----------------------------------------------------
            'If longer than specified length, do nothing.
            '----------------------------------------------------
            FRetStr = iCol
        Else
            FRetStr = iCol & Space(iLen - iCol.Length)
        End If

        'Return
        Return FRetStr

    End Function

    '------------------------------------------------------------
    'Length add * begin and * end
    '------------------------------------------------------------
    Private Function editSeparator(
     ByVal iTable As String,
     ByVal iLen As Long
    ) As String

        Dim FRetStr As String = ""

        ' Four characters of the width go to the -- prefix and the spaces around the id. A
        ' 6-character id with width 70 gets 60 dashes, 70 characters in all; an id over 66
        ' characters gets just -- and the id.
        If iTable.Length > iLen - 4 Then
            '----------------------------------------------------
            'If longer than specified length, do nothing.
            '----------------------------------------------------
            FRetStr = "-- " & iTable
        Else
            Dim sStr As String
            sStr = New String("-"c, iLen - iTable.Length - 4)
            FRetStr = "-- " & iTable & " " & sStr
        End If

        'Return
        Return FRetStr

    End Function

    '------------------------------------------------------------
    'Identify system automatic numbering ID
    '------------------------------------------------------------
    '2014.11.08 Chg
    'MySQL,EndIX_XXX_ID_ Should be shrunk
    'DBKeig: :，*_ibfk*_，*_ibfk_x By the order of the column name after the
    '    It is determined whether the.
    'Postgres :，_pkey  _fkey          End
    'Oracle   :，    sys_c*     By the order of the column name after the
    '    It is determined whether the.
    'SQL Server      :
    '    PK__cccc*__*，* starts withccccSystem automatic numbering ID
    '   is the FK__ccccc__*__*，*Prepended by * ccccc Multiple
    '    Column Names for a Column ccccc It is determined whether the.
    ' e.g.。NNTBL_test_no_FK__nntbl_te__test_no__7B9805F7Sqlserver
    '2018.05.22 Chg Fix Bug_263
    '2020.08.04 Chg
    '------------------------------------------------------------
    Private Function judgeSystemNumberingId(
      ByVal iSettings As TypSettings,
      ByVal iCommonInfo As typCommonInfo,
      ByVal iId As String,
      ByVal iSystemIdType As EnmSystemIdType,
      ByVal iTableId As String,
      ByVal iColsCsv As String) As Boolean

        ' True means the name looks database-generated, and callers then write the key unnamed.
        ' All checks use InStr, so a marker anywhere in the name counts, not only at its start.
        judgeSystemNumberingId = False

        'Column list
        Dim ArryCols As Object = iColsCsv.Split(New String() {","}, StringSplitOptions.None)

        ' For the A5ER input source the A5ER rules are tried first and True ends the check; False
        ' falls through to the rules of the database.
        If iCommonInfo.InputSrc = EnmInputSrc.A5ER Then

            'A5sql ERHx automatically deleted when output
            Select Case iSystemIdType

                Case EnmSystemIdType.PK
                    'PKAll true
                    judgeSystemNumberingId = True

                Case EnmSystemIdType.IX
                    'Include u't. With "IX_XXX_ID_" as an index name
                    If InStr(iId.ToUpper(), "IX_XXX_ID_") > 0 Then
                        judgeSystemNumberingId = True
                    End If

                Case EnmSystemIdType.FK
                    'Include u't. With "FK_XXX_ID_" as an index name
                    If InStr(iId.ToUpper(), "FK_XXX_ID_") > 0 Then
                        judgeSystemNumberingId = True
                    End If

            End Select

            If judgeSystemNumberingId Then
                Exit Function
            End If
        End If

        ' SQLite has no case below, so outside the A5ER rules its names are never judged
        ' generated.
        Select Case iCommonInfo.DBNumber

            Case EnmDBWeb.MySQL

                'MySQL End IX_XXX_ID_ underscores shrunk
                Select Case iSystemIdType

                    ' Every MySQL primary key is judged generated, so MySQL tables always get the
                    ' unnamed PRIMARY KEY clause.
                    Case EnmSystemIdType.PK
                        'PKAll true
                        judgeSystemNumberingId = True

                    Case EnmSystemIdType.IX
                        'Contains the first column name
                        If InStr(iId, ArryCols(0)) > 0 Then
                            judgeSystemNumberingId = True
                        End If

                    Case EnmSystemIdType.FK
                        'Beginning with "tableid__ibfk_"
                        If InStr(iId.ToUpper(), iTableId.ToUpper() & "_IBFK_") > 0 Then
                            judgeSystemNumberingId = True
                        End If

                End Select


            Case EnmDBWeb.PostgreSQL

                'ends with "_pkey  _fkey "
                Select Case iSystemIdType

                    Case EnmSystemIdType.PK
                        'From the column name beginning "tableid__key"
                        If InStr(iId.ToUpper(), iTableId.ToUpper() & "_PKEY") > 0 Then
                            judgeSystemNumberingId = True
                        End If

                    Case EnmSystemIdType.IX
                        'For Postgres, there is no system-created index
                        judgeSystemNumberingId = False

                    Case EnmSystemIdType.FK
                        'socket "_fkey" exists, so all in true
                        If InStr(iId.ToUpper(), "_FKEY") > 0 Then
                            judgeSystemNumberingId = True
                        End If

                End Select

            Case EnmDBWeb.Oracle

                'From the column name beginning "sys_C"
                Select Case iSystemIdType

                    Case EnmSystemIdType.PK, EnmSystemIdType.FK

                        'true because "SYS_C" is included for both PK and FK
                        If InStr(iId.ToUpper(), "SYS_C") > 0 Then
                            judgeSystemNumberingId = True
                        End If

                    Case EnmSystemIdType.IX
                        'For ORACLE, there is no system-created index
                        judgeSystemNumberingId = False

                End Select

            Case EnmDBWeb.SQLServer

                '2018.05.22 Chg S ----------------------------------------------------------------------
                'Contained in tableid without the first column name "PK__" With
                Select Case iSystemIdType

                    Case EnmSystemIdType.PK
                        'From the column name beginning with "PK__tableid__"
                        If InStr(iId.ToUpper(), "PK__" & iTableId.ToUpper() & "__") > 0 Then
                            judgeSystemNumberingId = True
                        End If

                    Case EnmSystemIdType.IX
                        'SQL for SERVER , There is no system-created index
                        judgeSystemNumberingId = False

                    Case EnmSystemIdType.FK
                        'From the column name beginning "FK__tableid__"
                        If InStr(iId.ToUpper(), "FK__" & iTableId.ToUpper() & "__") > 0 Then
                            judgeSystemNumberingId = True
                        End If

                End Select
                '2018.05.22 Chg E ----------------------------------------------------------------------

        End Select

    End Function

    '------------------------------------------------------------
    'Create SQL to get foreign key id
    '------------------------------------------------------------
    '2018.04.20 Chg
    '2018.05.18 Chg Fix Bug_258 SelectStartFrom... 
    ' SELECT FROM FROM () when you specify a schema other than PUBLIC DBs for ORACLE is,
    'Since it is not a problem even if the schema is specified from the PUBLIC
    'SELECT FROM (subtract the schema name LoginIdOtherwise) were commented.
    '2019.03.14 Chg Oracle acquisition substitutionSYS_Cxxxxxx
    '------------------------------------------------------------
    Private Function createSQLgetForeignKeyId(
             ByVal iSettings As TypSettings,
             ByVal iCommonInfo As typCommonInfo,
             ByVal iCatalog As String,
             ByVal iTableId As String,
             ByVal iFkCols As String,
             ByVal iRefTableId As String,
             ByVal iRfCols As String,
             ByVal iCreTblSw As Boolean) As String

        Dim WorkStr As String = ""

        'Column list
        Dim ArryIndxFrgtblFk As Object = iFkCols.Split(New String() {","}, StringSplitOptions.None)
        Dim ArryIndxFrgtblRfkey As Object = iRfCols.Split(New String() {","}, StringSplitOptions.None)

        Dim sFkCols As String = ""
        Dim sRfCols As String = ""

        ' Column lists are quoted for SQL IN lists: SHOP_ID,ITEM_ID becomes 'SHOP_ID','ITEM_ID'.
        For Each wItmfk As Object In ArryIndxFrgtblFk
            If sFkCols = "" Then
                sFkCols = "'" & wItmfk.ToString & "'"
            Else
                sFkCols = sFkCols & ",'" & wItmfk.ToString & "'"
            End If
        Next

        For Each wItmfrk As Object In ArryIndxFrgtblRfkey
            If sRfCols = "" Then
                sRfCols = "'" & wItmfrk.ToString & "'"
            Else
                sRfCols = sRfCols & ",'" & wItmfrk.ToString & "'"
            End If
        Next

        Select Case iCommonInfo.DBNumber

            Case EnmDBWeb.MySQL
                '----------------------------------------------------------
                'MySQL
                '----------------------------------------------------------
                WorkStr = retUpperLower("SELECT DISTINCT", iSettings.IdUpperLower)
                ' InnoDB stores foreign key ids as database/name, so REPLACE strips the Dbname
                ' prefix and the query returns the bare name. Dbname is joined outside
                ' retUpperLower and keeps its case.
                WorkStr = WorkStr & vbCrLf & retUpperLower("       REPLACE(T1.ID,'", iSettings.IdUpperLower) & iSettings.Dbname & "/','') '[Get Foreign Key Id.]'"

                '2018.12.18 Add S ------------------------------------------------------------
                If Mid(iCommonInfo.DBVersion, 1, 1) = "8" _
                Or iSettings.A5ERMySQL8OverSw Then

                    ' MySQL 8 renamed the INNODB_SYS_FOREIGN tables to INNODB_FOREIGN;
                    ' A5ERMySQL8OverSw forces the newer names when DBVersion does not start with
                    ' 8.
                    WorkStr = WorkStr & vbCrLf & retUpperLower("  FROM INFORMATION_SCHEMA.INNODB_FOREIGN T1", iSettings.IdUpperLower)
                    WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN INFORMATION_SCHEMA.INNODB_FOREIGN_COLS T2", iSettings.IdUpperLower)

                Else

                    WorkStr = WorkStr & vbCrLf & retUpperLower("  FROM INFORMATION_SCHEMA.INNODB_SYS_FOREIGN T1", iSettings.IdUpperLower)
                    WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN INFORMATION_SCHEMA.INNODB_SYS_FOREIGN_COLS T2", iSettings.IdUpperLower)

                End If

                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T1.ID = T2.ID", iSettings.IdUpperLower)
                ' FOR_NAME and REF_NAME hold database/table, so LIKE '%/table' finds the table in
                ' any database; the key and referenced column lists narrow the result to this key.
                WorkStr = WorkStr & vbCrLf & retUpperLower(" WHERE T1.FOR_NAME like '", iSettings.IdUpperLower) & "%/" & iTableId & "'"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T2.FOR_COL_NAME in (" & sFkCols & ")", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T1.REF_NAME like '", iSettings.IdUpperLower) & "%/" & iRefTableId & "'"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T2.REF_COL_NAME in (" & sRfCols & ")", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & ";" & vbCrLf

                ' The guidance comment lines are added only when iCreTblSw is set;
                ' createForeignKeyDDL always passes True.
                If iCreTblSw Then
                    WorkStr = WorkStr & "--   If [Get Foreign Key Id.] is '[TABLE ID.]_ibfk_x', it is the system automatic numbering ID." & vbCrLf
                    WorkStr = WorkStr & "--   No need to specify ID in DDL(CREATE/ALTER TABLE)." & vbCrLf

                End If

            Case EnmDBWeb.PostgreSQL

                WorkStr = retUpperLower("SELECT DISTINCT", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       T1.CONSTRAINT_NAME", iSettings.IdUpperLower) & " ""[Get Foreign Key Id.]"""
                WorkStr = WorkStr & vbCrLf & retUpperLower("  FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS T1", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS T2", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T1.CONSTRAINT_NAME = T2.CONSTRAINT_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T1.CONSTRAINT_TYPE = '", iSettings.IdUpperLower) & "FOREIGN KEY'"
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE T3", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T1.CONSTRAINT_NAME = T3.CONSTRAINT_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN INFORMATION_SCHEMA.TABLE_CONSTRAINTS T4", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T2.UNIQUE_CONSTRAINT_NAME = T4.CONSTRAINT_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE T5", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T4.CONSTRAINT_NAME = T5.CONSTRAINT_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T3.ORDINAL_POSITION = T5.ORDINAL_POSITION", iSettings.IdUpperLower)
                ' Table and column names are tested in both upper and lower case, since unquoted
                ' identifiers are folded: table Orders gives in ('ORDERS','orders'), and 'Shop_Id'
                ' gives 'SHOP_ID','shop_id' in the column list.
                WorkStr = WorkStr & vbCrLf & retUpperLower(" WHERE T1.TABLE_NAME in ('", iSettings.IdUpperLower) & iTableId.ToUpper & "','" & iTableId.ToLower & "')"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T3.COLUMN_NAME in (", iSettings.IdUpperLower) & sFkCols.ToUpper & "," & sFkCols.ToLower & ")"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T4.TABLE_NAME in ('", iSettings.IdUpperLower) & iRefTableId.ToUpper & "','" & iRefTableId.ToLower & "')"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T5.COLUMN_NAME in (", iSettings.IdUpperLower) & sRfCols.ToUpper & "," & sRfCols.ToLower & ")"
                WorkStr = WorkStr & vbCrLf & ";" & vbCrLf

                If iCreTblSw Then
                    WorkStr = WorkStr & "--   If [Get Foreign Key Id.] is '[TABLE ID.]_[COL ID.]_fkey', it is the system automatic numbering ID." & vbCrLf
                    WorkStr = WorkStr & "--   No need to specify ID in DDL(CREATE/ALTER TABLE)." & vbCrLf

                End If

            Case EnmDBWeb.Oracle

                WorkStr = retUpperLower("SELECT DISTINCT", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       T1.CONSTRAINT_NAME", iSettings.IdUpperLower) & " ""[Get Foreign Key Id.]"""
                WorkStr = WorkStr & vbCrLf & retUpperLower("  FROM USER_CONSTRAINTS T1", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN USER_CONS_COLUMNS T2", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T1.TABLE_NAME = T2.TABLE_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T1.CONSTRAINT_NAME = T2.CONSTRAINT_NAME", iSettings.IdUpperLower)
                ' 'R' marks referential constraints in USER_CONSTRAINTS, and the POSITION join
                ' pairs each key column with its referenced column.
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T1.CONSTRAINT_TYPE = ", iSettings.IdUpperLower) & "'R'"
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN USER_CONSTRAINTS T3", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T1.R_CONSTRAINT_NAME = T3.CONSTRAINT_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN USER_CONS_COLUMNS T4", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T3.TABLE_NAME = T4.TABLE_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T3.CONSTRAINT_NAME = T4.CONSTRAINT_NAME", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T2.POSITION = T4.POSITION", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower(" WHERE T1.TABLE_NAME in ('", iSettings.IdUpperLower) & iTableId.ToUpper & "','" & iTableId.ToLower & "')"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T2.COLUMN_NAME in (", iSettings.IdUpperLower) & sFkCols.ToUpper & "," & sFkCols.ToLower & ")"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T3.TABLE_NAME in ('", iSettings.IdUpperLower) & iRefTableId.ToUpper & "','" & iRefTableId.ToLower & "')"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T4.COLUMN_NAME in (", iSettings.IdUpperLower) & sRfCols.ToUpper & "," & sRfCols.ToLower & ")"
                WorkStr = WorkStr & vbCrLf & ";" & vbCrLf

                If iCreTblSw Then
                    WorkStr = WorkStr & "--   If [Get Foreign Key Id.] is 'SYS_Cxxxxxx', it is the system automatic numbering ID." & vbCrLf
                    WorkStr = WorkStr & "--   No need to specify ID in DDL(CREATE/ALTER TABLE)." & vbCrLf

                End If

            Case EnmDBWeb.SQLServer
                '----------------------------------------------------------
                'SQLServer
                '----------------------------------------------------------
                WorkStr = retUpperLower("SELECT DISTINCT", iSettings.IdUpperLower)

                '2018.08.28 
                WorkStr = WorkStr & vbCrLf & retUpperLower("       T1.NAME", iSettings.IdUpperLower) & " '[Get Foreign Key Id.]'"

                WorkStr = WorkStr & vbCrLf & retUpperLower("  FROM SYS.FOREIGN_KEYS T1", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN SYS.FOREIGN_KEY_COLUMNS T2", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T1.OBJECT_ID = T2.CONSTRAINT_OBJECT_ID", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN SYS.TABLES T3", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T2.PARENT_OBJECT_ID = T3.OBJECT_ID", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN SYS.COLUMNS T4", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T2.PARENT_OBJECT_ID = T4.OBJECT_ID", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T2.PARENT_COLUMN_ID = T4.COLUMN_ID", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN SYS.TABLES T5", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T2.REFERENCED_OBJECT_ID = T5.OBJECT_ID", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("       INNER JOIN SYS.COLUMNS T6", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("    ON T2.REFERENCED_OBJECT_ID = T6.OBJECT_ID", iSettings.IdUpperLower)
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T2.REFERENCED_COLUMN_ID = T6.COLUMN_ID", iSettings.IdUpperLower)
                ' SQL Server names are compared exactly as given; the catalog views are joined by
                ' object and column ids to reach the names.
                WorkStr = WorkStr & vbCrLf & retUpperLower(" WHERE T3.NAME = '", iSettings.IdUpperLower) & iTableId & "'"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T4.NAME in (", iSettings.IdUpperLower) & sFkCols & ")"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T5.NAME = '", iSettings.IdUpperLower) & iRefTableId & "'"
                WorkStr = WorkStr & vbCrLf & retUpperLower("   AND T6.NAME in (", iSettings.IdUpperLower) & sRfCols & ")"
                WorkStr = WorkStr & vbCrLf & ";" & vbCrLf

                If iCreTblSw Then
                    WorkStr = WorkStr & "--   If [Get Foreign Key Id.] is 'FK__[TABLE ID.]__[COL ID.]__xxxx...', it is the system automatic numbering ID." & vbCrLf
                    WorkStr = WorkStr & "--   No need to specify ID in DDL(CREATE/ALTER TABLE)." & vbCrLf

                End If

        End Select

        ' A blank line is appended so the DROP statement that follows starts apart from the query.
        Return WorkStr & vbCrLf

    End Function

End Module
