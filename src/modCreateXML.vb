Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Xsl
Imports System.Net
Imports VB = Microsoft.VisualBasic

Module modCreateXML
    ''' <summary>
    ''' Builds the stored table XML (root tableinfo) for one table from the header row and the
    ''' DataTable kept under the key "tableinfo", and saves it as tablexml\&lt;OBJID&gt;.xml. Save
    ''' is the last step, so on any error no file is written and False is returned after logging.
    ''' </summary>
    Public Function creTableXML_DATA(iTableH As DataRow, iTableInfo As VB.Collection, iSettings As TypSettings, iLogPath As String) As Boolean
        ' bRet is never set to True. Success leaves through the Return True before the label, so
        ' only the error path returns this False value.
        Dim bRet As Boolean = False
        ' Any runtime error in the body, such as a missing collection key, a missing DataRow
        ' column or a failing Save, jumps to catch_exception. Execution never resumes after the
        ' failing statement, so a half-built document is simply dropped.
        On Error GoTo catch_exception

        Dim vTbl As New DataTable

        ' Every element below is created by this one XmlDocument because AppendChild only accepts
        ' nodes owned by the same document. Mixing documents would raise and fail the table.
        Dim vXmlDoc As New XmlDocument
        ' The saved shape is tableinfo holding header and details. getTableDataTable walks exactly
        ' this shape when it turns the file back into a column DataTable, selecting tableinfo,
        ' then header and details, then each detail.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("tableinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlTableName As XmlElement = vXmlDoc.CreateElement("tablename")
        Dim vXmlTableId As XmlElement = vXmlDoc.CreateElement("tableid")
        Dim vXmlTableComment As XmlElement = vXmlDoc.CreateElement("tablecomment")
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlSchema As XmlElement = vXmlDoc.CreateElement("schema")
        Dim vXmlPKey As XmlElement = vXmlDoc.CreateElement("primarykeyid")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlNo As XmlElement = vXmlDoc.CreateElement("no")
        Dim vXmlName As XmlElement = vXmlDoc.CreateElement("name")
        Dim vXmlId As XmlElement = vXmlDoc.CreateElement("id")
        Dim vXmlType As XmlElement = vXmlDoc.CreateElement("type")
        Dim vXmlNull As XmlElement = vXmlDoc.CreateElement("null")
        Dim vXmlPk As XmlElement = vXmlDoc.CreateElement("pk")
        Dim vXmlDefval As XmlElement = vXmlDoc.CreateElement("defval")
        Dim vXmlComment As XmlElement = vXmlDoc.CreateElement("comment")
        Dim vXmlSeq As XmlElement = vXmlDoc.CreateElement("seqopt")

        ' The collection must hold a DataTable under the key tableinfo, and a missing key makes
        ' Item raise. The assignment replaces the empty DataTable created above, so only the
        ' collection's table is ever read.
        vTbl = iTableInfo.Item("tableinfo")

        ' Header children end up in the order tablename, tableid, tablecomment, objtypeno, schema
        ' and primarykeyid. Readers select them by name, so this order only sets the layout of the
        ' saved file.
        vXmlRoot.AppendChild(vXmlHeader)
        vXmlHeader.AppendChild(vXmlTableName)
        vXmlHeader.AppendChild(vXmlTableId)
        vXmlHeader.AppendChild(vXmlTableComment)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlSchema)
        ' The stored tableid keeps the object id exactly as given, including its case. Only the
        ' file name built at the end is upper-cased, and getTableDataTable later uses this stored
        ' text as the key for sub-info column lookups.
        vXmlTableId.InnerText = iTableH.Item("objid")
        ' Assigning HtmlEncoded text through InnerXml parses the entities back, so the element's
        ' text is the original comment and markup characters in it stay text.
        vXmlTableComment.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        ' objtypeno and schema are plain values set through InnerText. InnerText escapes markup
        ' characters when the document is serialized, so these values need no HtmlEncode of their
        ' own.
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        vXmlSchema.InnerText = iTableH.Item("schema")
        ' primarykeyid is attached after schema, which makes it the last header child.
        vXmlHeader.AppendChild(vXmlPKey)
        vXmlPKey.InnerText = iTableH.Item("primarykeyid")

        ' getTableDataTable takes details.Item(0) and calls SelectNodes on it, so the details
        ' element must exist even for a table with no columns. Without it, reading the file back
        ' would fail for that table.
        vXmlRoot.AppendChild(vXmlDetails)

        ' With no columns, an empty details element is still written.
        If vTbl.Rows.Count <> 0 Then

            ' The explicit enumerator walks rows in the DataTable's own order. The detail
            ' elements, and the no values that getTableDataTable later renumbers from position,
            ' follow that order.
            Dim vEnum As IEnumerator = vTbl.Rows.GetEnumerator
            Do While vEnum.MoveNext = True
                ' vR is typed Object, so every Item call below is late-bound. The columns no, id,
                ' name, type, null, pk, defval, comment and seqopt must all exist. A DBNull value
                ' cannot be converted to String, so either case raises and no file is written.
                Dim vR As Object = vEnum.Current

                ' Fresh elements are created for every row because AppendChild moves a node that
                ' is already in the tree. Reusing the elements from above would leave a single
                ' detail holding only the last row.
                vXmlDetail = vXmlDoc.CreateElement("detail")
                vXmlNo = vXmlDoc.CreateElement("no")
                vXmlId = vXmlDoc.CreateElement("id")
                vXmlName = vXmlDoc.CreateElement("name")
                vXmlType = vXmlDoc.CreateElement("type")
                vXmlNull = vXmlDoc.CreateElement("null")
                vXmlPk = vXmlDoc.CreateElement("pk")
                vXmlDefval = vXmlDoc.CreateElement("defval")
                vXmlComment = vXmlDoc.CreateElement("comment")
                vXmlSeq = vXmlDoc.CreateElement("seqopt")

                vXmlDetails.AppendChild(vXmlDetail)
                vXmlDetail.AppendChild(vXmlNo)
                vXmlNo.InnerText = vR.Item("no")
                vXmlDetail.AppendChild(vXmlId)
                vXmlId.InnerText = vR.Item("id")
                vXmlDetail.AppendChild(vXmlName)
                ' name, defval and comment use the same encode-then-InnerXml step as the table
                ' comment. The element text therefore equals the database value, and markup
                ' characters in it are escaped only once in the saved file.
                vXmlName.InnerXml = WebUtility.HtmlEncode(vR.Item("name"))
                vXmlDetail.AppendChild(vXmlType)
                vXmlType.InnerText = vR.Item("type")

                vXmlDetail.AppendChild(vXmlNull)
                ' null and pk are stored as whatever text the row holds, and getTableDataTable
                ' copies them back unchanged.
                vXmlNull.InnerText = vR.Item("null")
                vXmlDetail.AppendChild(vXmlPk)
                vXmlPk.InnerText = vR.Item("pk")
                vXmlDetail.AppendChild(vXmlDefval)
                vXmlDefval.InnerXml = WebUtility.HtmlEncode(vR.Item("defval"))
                vXmlDetail.AppendChild(vXmlComment)
                vXmlComment.InnerXml = WebUtility.HtmlEncode(vR.Item("comment"))
                vXmlDetail.AppendChild(vXmlSeq)
                vXmlSeq.InnerText = vR.Item("seqopt")
            Loop

            ' The DataRowCollection enumerator is disposed only when it implements IDisposable.
            ' TryCast cannot yield Nothing here because the type test has just passed.
            If TypeOf (vEnum) Is IDisposable Then
                TryCast(vEnum, IDisposable).Dispose()
            End If

        End If

        ' The root becomes the document element only after its whole subtree is built. An
        ' XmlDocument accepts a single document element, so this append must run exactly once per
        ' document.
        vXmlDoc.AppendChild(vXmlRoot)

        ' The path is relative to the process's current directory. The tablexml folder must
        ' already exist, or Save raises and the function returns False. The id is upper-cased, the
        ' same way loadFileXML builds the name.
        vXmlDoc.Save(".\..\output\tablexml\" & iTableH.Item("objid").ToUpper & ".xml")

        ' Returning here keeps execution from falling through into the handler, which would
        ' otherwise log an error and return False even on success.
        Return True
' Any runtime error in the function jumps here through On Error GoTo. The error number and text
' are logged, and False is returned.
catch_exception:
        Call writeLog(iLogPath, "table info create xml for file exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Saves the indexes of one table as indexxml\&lt;OBJID&gt;.xml. Each collection holds indexid,
    ''' uniq and a DataTable of columns under "cols".
    ''' </summary>
    Public Function creIndexXML_DATA(iTableH As DataRow, iIndexInfo() As VB.Collection, iSettings As TypSettings, iLogPath As String) As Boolean
        Dim bRet As Boolean = False
        ' Errors from a missing collection key, a cols entry that is not a DataTable, or Save
        ' itself all reach catch_exception. They return False with no file written.
        On Error GoTo catch_exception

        ' An empty array returns True without writing, so an indexxml file from an earlier run for
        ' this table stays as it was.
        If iIndexInfo.Length = 0 Then
            Return True
        End If

        Dim vXmlDoc As New XmlDocument
        ' The root indexinfo, holding header/tableid and details/detail/cols/col, is the shape
        ' that creTableXML_HTML and creIndexXML_HTML navigate by element name when they read the
        ' file back.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("indexinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlTableId As XmlElement = vXmlDoc.CreateElement("tableid")

        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlIndexId As XmlElement = vXmlDoc.CreateElement("indexid")
        Dim vXmlUniq As XmlElement = vXmlDoc.CreateElement("uniq")
        Dim vXmlCols As XmlElement = vXmlDoc.CreateElement("cols")
        Dim vXmlCol As XmlElement = vXmlDoc.CreateElement("col")
        Dim vXmlNo As XmlElement = vXmlDoc.CreateElement("no")
        Dim vXmlId As XmlElement = vXmlDoc.CreateElement("id")
        Dim vXmlComment As XmlElement = vXmlDoc.CreateElement("comment")

        vXmlRoot.AppendChild(vXmlHeader)
        vXmlHeader.AppendChild(vXmlTableId)
        ' tableid is stored as given. creIndexXML_HTML reads it back as the table key for sub-info
        ' column names.
        vXmlTableId.InnerText = iTableH.Item("objid")

        vXmlRoot.AppendChild(vXmlDetails)

        ' Each array entry is one index. An entry that is Nothing makes the Item call below raise,
        ' so the whole file is abandoned rather than written without that index.
        For Each vIndexInfo As VB.Collection In iIndexInfo

            ' New detail, indexid, uniq and cols elements are created for each index, because
            ' appending an element that is already in the tree would only move it.
            vXmlDetail = vXmlDoc.CreateElement("detail")
            vXmlIndexId = vXmlDoc.CreateElement("indexid")
            vXmlUniq = vXmlDoc.CreateElement("uniq")
            vXmlCols = vXmlDoc.CreateElement("cols")

            vXmlDetails.AppendChild(vXmlDetail)
            vXmlDetail.AppendChild(vXmlIndexId)
            ' indexid and uniq are read by string key, and a collection without either key raises.
            vXmlIndexId.InnerText = vIndexInfo.Item("indexid")
            vXmlDetail.AppendChild(vXmlUniq)
            vXmlUniq.InnerText = vIndexInfo.Item("uniq")
            ' cols is attached even when the index's DataTable has no rows. Such an empty cols
            ' produces no detail in creIndexXML_HTML and no detailI in creTableXML_HTML, so that
            ' index vanishes from output.
            vXmlDetail.AppendChild(vXmlCols)

            ' The column rows become col elements in row order; the output detail code later
            ' counts them per index.
            For Each vRow As DataRow In vIndexInfo.Item("cols").Rows

                vXmlCol = vXmlDoc.CreateElement("col")
                vXmlNo = vXmlDoc.CreateElement("no")
                vXmlId = vXmlDoc.CreateElement("id")
                vXmlComment = vXmlDoc.CreateElement("comment")

                vXmlCols.AppendChild(vXmlCol)
                vXmlCol.AppendChild(vXmlNo)
                ' creIndexXML_HTML copies this stored no unchanged into each output detail. The
                ' foreign key output, by contrast, renumbers its columns itself.
                vXmlNo.InnerText = vRow.Item("no")
                vXmlCol.AppendChild(vXmlId)
                vXmlId.InnerText = vRow.Item("id")
                vXmlCol.AppendChild(vXmlComment)
                ' Only the column comment takes the encode-then-InnerXml path. no and id are plain
                ' InnerText, escaped on save.
                vXmlComment.InnerXml = WebUtility.HtmlEncode(vRow.Item("comment"))
            Next

        Next

        vXmlDoc.AppendChild(vXmlRoot)

        ' As with the table file, the name is the upper-cased object id and the folder must
        ' already exist. This matches the name that loadFileXML builds for the Index type.
        vXmlDoc.Save(".\..\output\indexxml\" & iTableH.Item("objid").ToUpper & ".xml")

        Return True
catch_exception:
        Call writeLog(iLogPath, "index info create xml for file exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Saves the foreign keys of one table as foreignkeyxml\&lt;OBJID&gt;.xml. Each key has its
    ''' rules, refrev and a DataTable of source/referenced column pairs under "cols".
    ''' </summary>
    Public Function creForeignKeyXML_DATA(iTableH As DataRow, iForeignKeyInfo() As VB.Collection, iSettings As TypSettings, iLogPath As String) As Boolean
        Dim bRet As Boolean = False
        ' A failure anywhere, including a missing key in a single collection, abandons the whole
        ' file and returns False after logging.
        On Error GoTo catch_exception

        ' As with indexes, no keys means True with nothing written or deleted.
        If iForeignKeyInfo.Length = 0 Then
            Return True
        End If

        Dim vXmlDoc As New XmlDocument
        ' foreignkeyinfo, holding header/tableid and details/detail/cols/col, is the layout that
        ' creForeignKeyXML_HTML and creTableXML_HTML look up by element name.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("foreignkeyinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlTableId As XmlElement = vXmlDoc.CreateElement("tableid")

        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlForeignKeyId As XmlElement = vXmlDoc.CreateElement("foreignkeyid")
        Dim vXmlRefRev As XmlElement = vXmlDoc.CreateElement("refrev")
        Dim vXmlDeleteRule As XmlElement = vXmlDoc.CreateElement("deleterule")
        Dim vXmlUpdateRule As XmlElement = vXmlDoc.CreateElement("updaterule")
        Dim vXmlCols As XmlElement = vXmlDoc.CreateElement("cols")
        Dim vXmlCol As XmlElement = vXmlDoc.CreateElement("col")
        Dim vXmlDTableId As XmlElement = vXmlDoc.CreateElement("d_tableid")
        Dim vXmlDSchema As XmlElement = vXmlDoc.CreateElement("d_schema")
        Dim vXmlDId As XmlElement = vXmlDoc.CreateElement("d_id")
        Dim vXmlDRefTableId As XmlElement = vXmlDoc.CreateElement("d_reftableid")
        Dim vXmlDRefSchema As XmlElement = vXmlDoc.CreateElement("d_refschema")
        Dim vXmlDRefId As XmlElement = vXmlDoc.CreateElement("d_refid")

        vXmlRoot.AppendChild(vXmlHeader)
        vXmlHeader.AppendChild(vXmlTableId)
        ' tableid keeps its given case. The output builders take the table id from the header row
        ' they are passed rather than from this element.
        vXmlTableId.InnerText = iTableH.Item("objid")

        vXmlRoot.AppendChild(vXmlDetails)

        ' Each collection is one foreign key holding foreignkeyid, deleterule, updaterule, refrev
        ' and a cols DataTable. Any missing key raises, and no file is written.
        For Each vForeignKeyInfo As VB.Collection In iForeignKeyInfo

            vXmlDetail = vXmlDoc.CreateElement("detail")
            vXmlForeignKeyId = vXmlDoc.CreateElement("foreignkeyid")
            vXmlRefRev = vXmlDoc.CreateElement("refrev")
            vXmlDeleteRule = vXmlDoc.CreateElement("deleterule")
            vXmlUpdateRule = vXmlDoc.CreateElement("updaterule")
            vXmlCols = vXmlDoc.CreateElement("cols")

            vXmlDetails.AppendChild(vXmlDetail)
            vXmlDetail.AppendChild(vXmlForeignKeyId)
            vXmlForeignKeyId.InnerText = vForeignKeyInfo.Item("foreignkeyid")
            ' The key-level children end up in the order foreignkeyid, deleterule, updaterule,
            ' refrev, cols. Readers select them by name, so only the file layout depends on this
            ' order.
            vXmlDetail.AppendChild(vXmlDeleteRule)
            vXmlDeleteRule.InnerText = vForeignKeyInfo.Item("deleterule")
            vXmlDetail.AppendChild(vXmlUpdateRule)
            vXmlUpdateRule.InnerText = vForeignKeyInfo.Item("updaterule")
            vXmlDetail.AppendChild(vXmlRefRev)
            vXmlRefRev.InnerText = vForeignKeyInfo.Item("refrev")
            vXmlDetail.AppendChild(vXmlCols)

            ' Each row of the key's cols DataTable becomes one col, in row order.
            ' creForeignKeyXML_HTML numbers the columns from 1 in this order.
            For Each vRow As DataRow In vForeignKeyInfo.Item("cols").Rows

                vXmlCol = vXmlDoc.CreateElement("col")
                vXmlDTableId = vXmlDoc.CreateElement("d_tableid")
                vXmlDSchema = vXmlDoc.CreateElement("d_schema")
                vXmlDId = vXmlDoc.CreateElement("d_id")
                vXmlDRefTableId = vXmlDoc.CreateElement("d_reftableid")
                vXmlDRefSchema = vXmlDoc.CreateElement("d_refschema")
                vXmlDRefId = vXmlDoc.CreateElement("d_refid")

                ' All six children are attached before any text is set. The variables still point
                ' at the attached nodes, so the InnerText assignments that follow land inside the
                ' tree.
                vXmlCols.AppendChild(vXmlCol)
                vXmlCol.AppendChild(vXmlDTableId)
                vXmlCol.AppendChild(vXmlDSchema)
                vXmlCol.AppendChild(vXmlDId)
                vXmlCol.AppendChild(vXmlDRefTableId)
                vXmlCol.AppendChild(vXmlDRefSchema)
                vXmlCol.AppendChild(vXmlDRefId)

                ' The row's tableid, schema and id describe the source column, and reftableid,
                ' refschema and refid describe the referenced one. All six columns must exist in
                ' the DataTable. None of them is encoded, because InnerText escapes them on save.
                vXmlDTableId.InnerText = vRow.Item("tableid")
                vXmlDSchema.InnerText = vRow.Item("schema")
                vXmlDId.InnerText = vRow.Item("id")
                vXmlDRefTableId.InnerText = vRow.Item("reftableid")
                vXmlDRefSchema.InnerText = vRow.Item("refschema")
                vXmlDRefId.InnerText = vRow.Item("refid")

            Next

        Next

        vXmlDoc.AppendChild(vXmlRoot)

        ' The name is the upper-cased object id, matching loadFileXML's ForeignKey case. The
        ' foreignkeyxml folder must already exist.
        vXmlDoc.Save(".\..\output\foreignkeyxml\" & iTableH.Item("objid").ToUpper & ".xml")

        Return True
catch_exception:
        Call writeLog(iLogPath, "foreign key info create xml for file exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Saves one view's definition as viewxml\&lt;OBJID&gt;.xml; GetViewInfoALL later reads every
    ''' file in that folder.
    ''' </summary>
    Public Function creViewXML_DATA(iTableH As DataRow, iViewInfo As VB.Collection, iSettings As TypSettings, iLogPath As String) As Boolean
        Dim bRet As Boolean = False
        ' Errors, including a missing viewformula or viewid key in iViewInfo, are logged and
        ' return False.
        On Error GoTo catch_exception

        ' The elements are created before the empty-formula test, so an early return simply
        ' discards them.
        Dim vXmlDoc As New XmlDocument
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("viewinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlViewId As XmlElement = vXmlDoc.CreateElement("viewid")
        Dim vXmlViewName As XmlElement = vXmlDoc.CreateElement("viewname")
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlFormuura As XmlElement = vXmlDoc.CreateElement("viewformula")
        Dim vXmlComment As XmlElement = vXmlDoc.CreateElement("viewcomment")
        Dim vXmlTablst As XmlElement = vXmlDoc.CreateElement("usetablelist")

        ' A view with an empty formula gets no file and still counts as success, so GetViewInfoALL
        ' never lists it.
        If iViewInfo.Item("viewformula") = "" Then
            Return True
        End If

        ' Header children are viewid, viewname, objtypeno, viewformula, viewcomment and
        ' usetablelist, in that order. A view file has no details element.
        vXmlHeader.AppendChild(vXmlViewId)
        vXmlHeader.AppendChild(vXmlViewName)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlFormuura)
        vXmlHeader.AppendChild(vXmlComment)
        vXmlHeader.AppendChild(vXmlTablst)

        ' The header is attached to the root only after its children have been added. This does
        ' not change the result, because nodes are linked by reference.
        vXmlRoot.AppendChild(vXmlHeader)

        ' viewid comes from iViewInfo, while the name, type and comment come from iTableH, and so
        ' does the file name's objid. Both inputs therefore have to describe the same view.
        vXmlViewId.InnerText = iViewInfo.Item("viewid")
        ' Setting InnerText to an HtmlEncoded string stores the encoded form as text, so name and
        ' comment end up escaped twice in the file. GetViewInfoALL decodes viewname once with
        ' HtmlDecode to get the original back.
        vXmlViewName.InnerText = WebUtility.HtmlEncode(iTableH.Item("objname"))
        ' objtypeno is the value GetViewInfoALL returns for each view, and creTableXML_HTML copies
        ' it into each detailV.
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        vXmlComment.InnerText = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        ' The formula goes in through InnerXml, so, unlike the name and comment above, its text is
        ' the plain formula.
        vXmlFormuura.InnerXml = WebUtility.HtmlEncode(changeNewLineCRLF(iViewInfo.Item("viewformula")))
        ' usetablelist must be a comma-separated list of table ids; GetViewInfoALL splits it on
        ' commas.
        vXmlTablst.InnerText = iViewInfo.Item("viewusetablelist")

        vXmlDoc.AppendChild(vXmlRoot)

        ' The file is saved under the upper-cased objid, and loadFileXML reopens it under that
        ' same upper-cased name. The viewxml folder must already exist.
        vXmlDoc.Save(".\..\output\viewxml\" & iTableH.Item("objid").ToUpper & ".xml")

        Return True
catch_exception:
        Call writeLog(iLogPath, "view info create xml for file exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet

    End Function

    ''' <summary>
    ''' Saves the triggers of one table as triggerxml\&lt;OBJID&gt;.xml, one detail per trigger.
    ''' </summary>
    Public Function creTriggerXML_DATA(iTableH As DataRow, iTriggerInfo() As TypTriggerInfo, iSettings As TypSettings, iLogPath As String) As Boolean
        Dim bRet As Boolean = False
        On Error GoTo catch_exception

        ' No triggers means True with no file written.
        If iTriggerInfo.Length = 0 Then
            Return True
        End If

        Dim vXmlDoc As New XmlDocument
        ' The root triggerinfo, holding header/tableid and details/detail, is read back by
        ' creTriggerXML_HTML. That function takes the first details element and walks its detail
        ' children.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("triggerinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlTableId As XmlElement = vXmlDoc.CreateElement("tableid")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlTriggerId As XmlElement = vXmlDoc.CreateElement("triggerid")
        Dim vXmlEventNo As XmlElement = vXmlDoc.CreateElement("eventno")
        Dim vXmlTiming As XmlElement = vXmlDoc.CreateElement("timing")
        Dim vXmlOrder As XmlElement = vXmlDoc.CreateElement("order")
        Dim vXmlSouece As XmlElement = vXmlDoc.CreateElement("source")
        Dim vXmlCreDDL As XmlElement = vXmlDoc.CreateElement("createddl")
        Dim vXmlComment As XmlElement = vXmlDoc.CreateElement("triggercomment")
        Dim vXmlUseTbls As XmlElement = vXmlDoc.CreateElement("usetablelist")

        vXmlRoot.AppendChild(vXmlHeader)

        vXmlHeader.AppendChild(vXmlTableId)
        ' tableid is stored with its given case.
        vXmlTableId.InnerText = iTableH.Item("objid")

        vXmlRoot.AppendChild(vXmlDetails)

        ' Each TypTriggerInfo becomes one detail in array order, and the trigger order in every
        ' output follows it.
        For Each vTrigger As TypTriggerInfo In iTriggerInfo
            ' Fresh elements are made for each trigger, because reusing a node already in the tree
            ' would move it out of the previous detail.
            vXmlDetail = vXmlDoc.CreateElement("detail")
            vXmlTriggerId = vXmlDoc.CreateElement("triggerid")
            vXmlEventNo = vXmlDoc.CreateElement("eventno")
            vXmlTiming = vXmlDoc.CreateElement("timing")
            vXmlOrder = vXmlDoc.CreateElement("order")
            vXmlSouece = vXmlDoc.CreateElement("source")
            vXmlCreDDL = vXmlDoc.CreateElement("createddl") '20220119
            vXmlComment = vXmlDoc.CreateElement("triggercomment")
            vXmlUseTbls = vXmlDoc.CreateElement("usetablelist")

            vXmlTriggerId.InnerText = vTrigger.sId
            ' eventno holds the raw event number. creTriggerXML_HTML turns it into an event name
            ' through getEvenName.
            vXmlEventNo.InnerText = vTrigger.sEventNo
            vXmlTiming.InnerText = vTrigger.sTiming
            ' The assignment converts iOrder to its text form.
            vXmlOrder.InnerText = vTrigger.iOrder
            ' Source and DDL are stored encoded as text, so the file holds them escaped twice.
            ' creTriggerXML_HTML depends on this when it feeds the text back through InnerXml.
            vXmlSouece.InnerText = WebUtility.HtmlEncode(changeNewLineCRLF(vTrigger.sSource))
            vXmlCreDDL.InnerText = WebUtility.HtmlEncode(changeNewLineCRLF(vTrigger.sCreateDDL))
            vXmlComment.InnerText = WebUtility.HtmlEncode(vTrigger.sTriggerComment)
            ' usetablelist is the plain id list and is not encoded.
            vXmlUseTbls.InnerText = vTrigger.sUseTableIds

            ' Here the texts are set before the children are attached, the reverse of the other
            ' writers. Both orders produce the same tree.
            vXmlDetail.AppendChild(vXmlTriggerId)
            vXmlDetail.AppendChild(vXmlEventNo)
            vXmlDetail.AppendChild(vXmlTiming)
            vXmlDetail.AppendChild(vXmlOrder)
            vXmlDetail.AppendChild(vXmlSouece)
            vXmlDetail.AppendChild(vXmlCreDDL)
            vXmlDetail.AppendChild(vXmlComment)
            vXmlDetail.AppendChild(vXmlUseTbls)

            ' Each detail is attached to details only once all of its children are complete.
            vXmlDetails.AppendChild(vXmlDetail)
        Next vTrigger

        vXmlDoc.AppendChild(vXmlRoot)

        ' The file is saved under the upper-cased table objid, matching loadFileXML's Trigger
        ' case. One file holds every trigger of one table.
        vXmlDoc.Save(".\..\output\triggerxml\" & iTableH.Item("objid").ToUpper & ".xml")

        Return True
' Errors here are not logged; the caller only sees False.
catch_exception:

        Return bRet

    End Function

    ''' <summary>
    ''' Stores a function, procedure or package source as srcxml\&lt;SRCID&gt;.xml. loadFileXML maps
    ''' all three types to this one folder, so an id shared across types is saved to the same file.
    ''' </summary>
    Public Function creSrcXML_DATA(iSrcInfo As TypSrcInfo, iSettings As TypSettings, iLogPath As String) As Boolean
        Dim bRet As Boolean = False
        On Error GoTo catch_exception

        Dim vXmlDoc As New XmlDocument
        ' The root srcinfo has a single header that holds every value. creFuncProcXML_HTML reads
        ' srcheader, src, srccomment and usetablelist from srcinfo/header.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("srcinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlSrcId As XmlElement = vXmlDoc.CreateElement("srcid")
        Dim vXmlSrcH As XmlElement = vXmlDoc.CreateElement("srcheader")
        Dim vXmlSrc As XmlElement = vXmlDoc.CreateElement("src")
        Dim vXmlComment As XmlElement = vXmlDoc.CreateElement("srccomment")
        Dim vXmlSchema As XmlElement = vXmlDoc.CreateElement("schema")
        Dim vXmlUseTbls As XmlElement = vXmlDoc.CreateElement("usetablelist")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")

        vXmlRoot.AppendChild(vXmlHeader)

        ' Header order is objtypeno, srcid, srcheader, src, srccomment, schema and usetablelist.
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlSrcId)
        vXmlHeader.AppendChild(vXmlSrcH)
        vXmlHeader.AppendChild(vXmlSrc)
        vXmlHeader.AppendChild(vXmlComment)
        vXmlHeader.AppendChild(vXmlSchema)
        vXmlHeader.AppendChild(vXmlUseTbls)

        ' The source type value is stored in objtypeno.
        vXmlObjTypeNo.InnerText = iSrcInfo.sSrcType
        vXmlSrcId.InnerText = iSrcInfo.sSrcId
        ' srcheader and src go in through InnerXml, so their text is the plain source;
        ' creFuncProcXML_HTML reads them with InnerText.
        vXmlSrcH.InnerXml = WebUtility.HtmlEncode(changeNewLineCRLF(iSrcInfo.sSrcH))
        vXmlSrc.InnerXml = WebUtility.HtmlEncode(changeNewLineCRLF(iSrcInfo.sSrc))
        vXmlComment.InnerXml = WebUtility.HtmlEncode(iSrcInfo.sSrcComment) '20220119
        ' schema and usetablelist are plain text.
        vXmlSchema.InnerText = iSrcInfo.sSchema
        vXmlUseTbls.InnerText = iSrcInfo.sUseTableIds

        ' details is written empty, and nothing here adds children to it.
        vXmlRoot.AppendChild(vXmlDetails)

        vXmlDoc.AppendChild(vXmlRoot)

        ' Unlike the other writers, this one takes the file name from the source id rather than
        ' from a header row. The id is upper-cased, as loadFileXML expects.
        vXmlDoc.Save(".\..\output\srcxml\" & iSrcInfo.sSrcId.ToUpper & ".xml")

        Return True
' Errors here are not logged; the caller only sees False.
catch_exception:

        Return bRet

    End Function

    ''' <summary>
    ''' Builds the in-memory table document for HTML or Excel output and returns it in oTableXML.
    ''' Nothing is saved. Root children, in order: header, then details when the table has columns,
    ''' then indexinfo, foreignkeyinfo, viewinfo and triggerinfo, each only when there is something
    ''' to list.
    ''' </summary>
    Public Function creTableXML_HTML(iTableH As DataRow, iOutType As EnmOutType, iTableInfo As DataTable, iCommonInfo As typCommonInfo, iIndexXML As String, iForeignKeyXML As String, iViewXML As String, iTriggerXMLs() As TypTriggerHTMLInfo, iSettings As TypSettings, iLogPath As String, iDataPath As String, iTablesNo As Long, iAllViewInfos() As VB.Collection, ByRef oTableXML As String) As Boolean
        Dim bRet As Boolean = False
        ' A failure anywhere, including malformed index, foreign key, view or trigger XML, is
        ' logged once. The function then returns False, and oTableXML is left as it was.
        On Error GoTo catch_exception

        ' vParentXml is reused in turn for the index, foreign key and view input documents.
        Dim vParentXml As XmlNode
        ' The index, foreign key, view and trigger inputs each get their own XmlDocument, because
        ' assigning InnerXml replaces a document's whole content.
        Dim vIdxXmlDoc As New XmlDocument
        Dim vIdxXmlNodes As XmlNodeList
        Dim vIdxXmlIdNode As XmlNode

        Dim vFkXmlDoc As New XmlDocument
        Dim vFkXmlNodes As XmlNodeList
        Dim vFkXmlIdNode As XmlNode

        Dim vVwXmlDoc As New XmlDocument

        Dim vTrXmlDoc As New XmlDocument

        ' vXmlDoc owns every output element. Nodes from the input documents are never appended;
        ' only their text is copied across.
        Dim vXmlDoc As New XmlDocument
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("tableinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlTableName As XmlElement = vXmlDoc.CreateElement("tablename")
        Dim vXmlTableId As XmlElement = vXmlDoc.CreateElement("tableid")
        Dim vXmlOrgObjId As XmlElement = vXmlDoc.CreateElement("orgobjid")
        Dim vXmlTableComment As XmlElement = vXmlDoc.CreateElement("tablecomment")
        Dim vXmlCreDDL As XmlElement = vXmlDoc.CreateElement("createddl")
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlTag As XmlElement = vXmlDoc.CreateElement("tag")
        Dim vXmlDeVer As XmlElement = vXmlDoc.CreateElement("defineVer") '単体作成用
        Dim vXmlAppVer As XmlElement = vXmlDoc.CreateElement("appVer")
        Dim vXmlInputSrc As XmlElement = vXmlDoc.CreateElement("inputsrc")
        Dim vXmlDBNumber As XmlElement = vXmlDoc.CreateElement("dbnumber")
        Dim vXmlSchemaName As XmlElement = vXmlDoc.CreateElement("schema")
        Dim vXmlPKeyId As XmlElement = vXmlDoc.CreateElement("primarykeyid")
        Dim vXmlVwList As XmlElement = vXmlDoc.CreateElement("viewlist")
        Dim vXmlUseTblList As XmlElement = vXmlDoc.CreateElement("usetablelist")
        Dim vXmlFormula As XmlElement = vXmlDoc.CreateElement("view")
        Dim vXmlIndexFg As XmlElement = vXmlDoc.CreateElement("exist_idx")
        Dim vXmlFkeyFg As XmlElement = vXmlDoc.CreateElement("exist_fk")
        Dim vXmlVwFg As XmlElement = vXmlDoc.CreateElement("exist_view")
        Dim vXmlTrFg As XmlElement = vXmlDoc.CreateElement("exist_tr")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDoc.CreateElement("urllinkflg")

        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlNo As XmlElement = vXmlDoc.CreateElement("no")
        Dim vXmlName As XmlElement = vXmlDoc.CreateElement("name")
        Dim vXmlId As XmlElement = vXmlDoc.CreateElement("id")
        Dim vXmlType As XmlElement = vXmlDoc.CreateElement("type")
        Dim vXmlNull As XmlElement = vXmlDoc.CreateElement("null")
        Dim vXmlPk As XmlElement = vXmlDoc.CreateElement("pk")
        Dim vXmlDefval As XmlElement = vXmlDoc.CreateElement("defval")
        Dim vXmlJoin As XmlElement = vXmlDoc.CreateElement("join")
        Dim vXmlJoinCd As XmlElement = vXmlDoc.CreateElement("coloutjoincd")
        Dim vXmlColDefs As XmlElement = vXmlDoc.CreateElement("coldefines")
        Dim vXmlColDef As XmlElement = vXmlDoc.CreateElement("coldefine")
        Dim vXmlColDefId As XmlElement = vXmlDoc.CreateElement("coldef_id")
        Dim vXmlColDefTitle As XmlElement = vXmlDoc.CreateElement("coldef_title")
        Dim vXmlColDefDetails As XmlElement = vXmlDoc.CreateElement("coldef_details")
        Dim vXmlColDefDetail As XmlElement = vXmlDoc.CreateElement("coldef_detail")
        Dim vXmlColDefDetailId As XmlElement = vXmlDoc.CreateElement("coldef_detail_id")
        Dim vXmlColDefDetailName As XmlElement = vXmlDoc.CreateElement("coldef_detail_name")
        Dim vXmlComment As XmlElement = vXmlDoc.CreateElement("comment")
        Dim vXmlSeq As XmlElement = vXmlDoc.CreateElement("seqopt")

        Dim vjoin As String = ""
        Dim vC() As String = {}
        Dim vCodeInfo() As clsSubInfo.CodeCsvCols

        Dim vColName As String = ""
        Dim vColComment As String = ""

        Dim vColInfo As clsSubInfo.TableColCsvCols

        ' The first header children are tablename, tableid, orgobjid, defineVer, inputsrc,
        ' dbnumber, tag, tablecomment, objtypeno, schema and createddl. appVer, primarykeyid, the
        ' four exist flags and urllinkflg follow. usetablelist, view and viewlist are added only
        ' when view data exists.
        vXmlRoot.AppendChild(vXmlHeader)
        vXmlHeader.AppendChild(vXmlTableName)
        vXmlHeader.AppendChild(vXmlTableId)
        vXmlHeader.AppendChild(vXmlOrgObjId)
        vXmlHeader.AppendChild(vXmlDeVer)
        vXmlHeader.AppendChild(vXmlInputSrc)
        vXmlHeader.AppendChild(vXmlDBNumber)
        vXmlHeader.AppendChild(vXmlTag)
        vXmlHeader.AppendChild(vXmlTableComment)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlSchemaName)
        vXmlHeader.AppendChild(vXmlCreDDL)
        vXmlTableName.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objname"))
        ' Both ids pass through modCommon.retUpperLower with the IdUpperLower setting. The raw
        ' objid is still what every lookup below receives.
        vXmlTableId.InnerText = modCommon.retUpperLower(iTableH.Item("objid"), iSettings.IdUpperLower)
        vXmlOrgObjId.InnerText = modCommon.retUpperLower(iTableH.Item("orgobjid"), iSettings.IdUpperLower)

        ' HTML output always carries the display version. Other output types carry the raw version
        ' only when OutVer is set, and otherwise defineVer stays empty.
        If iOutType = EnmOutType.HTML Then
            vXmlDeVer.InnerXml = WebUtility.HtmlEncode(iSettings.VersionDisp)
        ElseIf iSettings.OutVer Then
            vXmlDeVer.InnerXml = WebUtility.HtmlEncode(iSettings.Version)
        End If

        vXmlInputSrc.InnerText = iCommonInfo.InputSrc
        ' CInt raises when DBNumber does not fit in an Integer, and that fails the whole table.
        vXmlDBNumber.InnerText = CInt(iCommonInfo.DBNumber)
        ' A blank tag gets the fixed marker text for every output type. A non-blank tag is written
        ' for Excel only when OutTag is set, and always for other types.
        If iTableH.Item("tag").Trim = "" Then
            vXmlTag.InnerText = "XXXXXX"
        Else
            If iOutType = EnmOutType.EXCEL Then
                If iSettings.OutTag Then
                    vXmlTag.InnerXml = WebUtility.HtmlEncode(iTableH.Item("tag"))
                End If
            Else
                vXmlTag.InnerXml = WebUtility.HtmlEncode(iTableH.Item("tag"))
            End If
        End If

        ' Blank comment and schema below are also written as the fixed marker text instead of an
        ' empty element.
        If iTableH.Item("objcomment").Trim = "" Then
            vXmlTableComment.InnerXml = "XXXXXX"
        Else
            vXmlTableComment.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        End If

        ' createddl goes in through InnerText, so markup characters in the DDL are escaped on
        ' serialization instead of being parsed.
        vXmlCreDDL.InnerText = iTableH.Item("createddl") '20220119
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        If iTableH.Item("schema").Trim = "" Then
            vXmlSchemaName.InnerText = "XXXXXX"
        Else
            vXmlSchemaName.InnerText = modCommon.retUpperLower(iTableH.Item("schema"), iSettings.IdUpperLower)
        End If

        vXmlHeader.AppendChild(vXmlAppVer)
        vXmlHeader.AppendChild(vXmlPKeyId)
        vXmlHeader.AppendChild(vXmlIndexFg)
        vXmlHeader.AppendChild(vXmlFkeyFg)
        vXmlHeader.AppendChild(vXmlTrFg)
        vXmlHeader.AppendChild(vXmlVwFg)
        vXmlHeader.AppendChild(vXmlUrlLinkFlg)

        ' appVer is always the constant C_VERSION, separate from the defineVer handling above.
        vXmlAppVer.InnerText = C_VERSION
        ' Details and primarykeyid are filled only when the table has columns. With none, the
        ' details element is left out and primarykeyid stays empty.
        If iTableInfo.Rows.Count <> 0 Then

            ' details becomes the root's second child, right after header and before any
            ' indexinfo, foreignkeyinfo, viewinfo or triggerinfo.
            vXmlRoot.AppendChild(vXmlDetails)
            vXmlPKeyId.InnerText = modCommon.retUpperLower(iTableH.Item("primarykeyid"), iSettings.IdUpperLower)

            Dim vEnum As IEnumerator = iTableInfo.Rows.GetEnumerator
            Do While vEnum.MoveNext = True
                ' vR is Object, so the Item calls are late-bound. The DataTable must provide the
                ' no, id, name, type, null, pk, defval, seqopt and comment columns.
                Dim vR As Object = vEnum.Current

                ' Every element of the row is made fresh. The per-row join element is named
                ' coloutjoin, and coloutjoincd carries the same text beside it.
                vXmlDetail = vXmlDoc.CreateElement("detail")
                vXmlNo = vXmlDoc.CreateElement("no")
                vXmlId = vXmlDoc.CreateElement("id")
                vXmlName = vXmlDoc.CreateElement("name")
                vXmlType = vXmlDoc.CreateElement("type")
                vXmlNull = vXmlDoc.CreateElement("null")
                vXmlPk = vXmlDoc.CreateElement("pk")
                vXmlDefval = vXmlDoc.CreateElement("defval")
                vXmlJoin = vXmlDoc.CreateElement("coloutjoin")
                vXmlJoinCd = vXmlDoc.CreateElement("coloutjoincd")
                vXmlComment = vXmlDoc.CreateElement("comment")
                vXmlSeq = vXmlDoc.CreateElement("seqopt")

                vXmlDetails.AppendChild(vXmlDetail)
                vXmlDetail.AppendChild(vXmlNo)
                ' no is copied exactly as the row holds it, with no renumbering.
                vXmlNo.InnerText = vR.Item("no")
                vXmlDetail.AppendChild(vXmlId)
                ' The column id is case-converted first and then encoded into InnerXml, so the
                ' element text is the converted id.
                vXmlId.InnerXml = WebUtility.HtmlEncode(modCommon.retUpperLower(vR.Item("id"), iSettings.IdUpperLower))
                vXmlDetail.AppendChild(vXmlName)

                ' The lookup receives the raw table objid and the raw column id, not the
                ' case-converted forms written to the output.
                vColInfo = pSubInfo.getColInfo(iTableH.Item("objid"), vR.Item("id"))
                ' Column name priority: the sub-info CSV name, then the database name trimmed,
                ' then the column id.
                If vColInfo.Name <> "" Then
                    vColName = vColInfo.Name
                ElseIf vR.Item("name") <> "" Then
                    vColName = vR.Item("name").trim
                Else
                    vColName = vR.Item("id")
                End If
                vXmlName.InnerXml = WebUtility.HtmlEncode(vColName)

                vXmlDetail.AppendChild(vXmlType)
                ' type is case-converted with the same setting used for ids.
                vXmlType.InnerXml = WebUtility.HtmlEncode(modCommon.retUpperLower(vR.Item("type"), iSettings.IdUpperLower))

                vXmlDetail.AppendChild(vXmlNull)
                vXmlNull.InnerText = vR.Item("null")
                vXmlDetail.AppendChild(vXmlPk)
                vXmlPk.InnerText = vR.Item("pk")
                vXmlDetail.AppendChild(vXmlDefval)
                vXmlDefval.InnerXml = WebUtility.HtmlEncode(vR.Item("defval"))
                vXmlDetail.AppendChild(vXmlJoin)
                vXmlDetail.AppendChild(vXmlJoinCd)
                ' The join table from pSubInfo is case-converted once and then written to both
                ' coloutjoin and coloutjoincd.
                vjoin = modCommon.retUpperLower(pSubInfo.getJoinTable(iTableH.Item("objid"), vR.Item("id")), iSettings.IdUpperLower)
                vXmlJoin.InnerText = vjoin
                vXmlJoinCd.InnerText = vjoin

                ' comment is attached here, but its text is set after the CSV check below. seqopt
                ' is the reverse: its text is set before it is attached. Either order gives the
                ' same tree.
                vXmlDetail.AppendChild(vXmlComment)
                'コメントをcsvファイルで上書き
                If vColInfo.Comment <> "" Then
                    ' The CSV comment wins when it is not empty; otherwise the database comment is
                    ' used.
                    vColComment = vColInfo.Comment
                Else
                    vColComment = vR.Item("comment")
                End If
                vXmlComment.InnerXml = WebUtility.HtmlEncode(vColComment)
                vXmlSeq.InnerXml = WebUtility.HtmlEncode(vR.Item("seqopt"))
                vXmlDetail.AppendChild(vXmlSeq)

                ' A new coldefines container is made for every column, so each detail owns its own
                ' code definitions.
                vXmlColDefs = vXmlDoc.CreateElement("coldefines")
                vXmlColDef = vXmlDoc.CreateElement("coldefine")
                vXmlColDefId = vXmlDoc.CreateElement("coldef_id")
                vXmlColDefTitle = vXmlDoc.CreateElement("coldef_title")
                vXmlColDefDetails = vXmlDoc.CreateElement("coldef_details")
                vXmlDetail.AppendChild(vXmlColDefs)
                ' Each coldefine and coldef_detail is created fresh, for the same reason as the
                ' row elements above.
                vCodeInfo = pSubInfo.getCodeInfo(iTableH.Item("objid"), vR.Item("id"))

                ' This test relies on getCodeInfo returning at least one element. An empty array
                ' raises here and the whole table returns False. An empty Id in the first element
                ' means the column has no code list. In that case one coldefine is written holding
                ' only coldef_id with the fixed marker text, with no title and no details.
                If vCodeInfo(0).Id = "" Then
                    vXmlColDef = vXmlDoc.CreateElement("coldefine")
                    vXmlColDefId = vXmlDoc.CreateElement("coldef_id")
                    vXmlColDefId.InnerText = "XXXXXX"
                    vXmlColDef.AppendChild(vXmlColDefId)
                    vXmlColDefs.AppendChild(vXmlColDef)
                Else
                    ' Each code definition for the column becomes one coldefine with its id,
                    ' encoded title and a coldef_details list. A column with two definitions gets
                    ' two coldefine elements.
                    For Each vCollist In vCodeInfo
                        vXmlColDef = vXmlDoc.CreateElement("coldefine")
                        vXmlColDefId = vXmlDoc.CreateElement("coldef_id")
                        vXmlColDefTitle = vXmlDoc.CreateElement("coldef_title")
                        vXmlColDefDetails = vXmlDoc.CreateElement("coldef_details")
                        vXmlColDef.AppendChild(vXmlColDefId)
                        vXmlColDef.AppendChild(vXmlColDefTitle)
                        vXmlColDef.AppendChild(vXmlColDefDetails)
                        vXmlColDefs.AppendChild(vXmlColDef)
                        vXmlColDefId.InnerText = vCollist.Id
                        vXmlColDefTitle.InnerXml = WebUtility.HtmlEncode(vCollist.Name)
                        ' Each value of the definition becomes one coldef_detail holding the value
                        ' and its name. Both are encoded into InnerXml, so their text is the
                        ' original.
                        For Each vCodelist In vCollist.Values
                            vXmlColDefDetail = vXmlDoc.CreateElement("coldef_detail")
                            vXmlColDefDetailId = vXmlDoc.CreateElement("coldef_detail_id")
                            vXmlColDefDetailId.InnerXml = WebUtility.HtmlEncode(vCodelist.Value)
                            vXmlColDefDetailName = vXmlDoc.CreateElement("coldef_detail_name")
                            vXmlColDefDetailName.InnerXml = WebUtility.HtmlEncode(vCodelist.ValueName)
                            vXmlColDefDetail.AppendChild(vXmlColDefDetailId)
                            vXmlColDefDetail.AppendChild(vXmlColDefDetailName)
                            vXmlColDefDetails.AppendChild(vXmlColDefDetail)
                        Next vCodelist
                    Next vCollist
                End If
                ' With iDataPath set, one line per column is appended there. It holds the table
                ' number and the elements' text passed through encodeCSV and HtmlEncode.
                If iDataPath <> "" Then
                    modCommon.writeLog(iDataPath, "," & "'" & iTablesNo.ToString & "," &
                                       WebUtility.HtmlEncode(encodeCSV(vXmlId.InnerText)) & "," &
                                       WebUtility.HtmlEncode(encodeCSV(vXmlName.InnerText)) & "," &
                                       WebUtility.HtmlEncode(encodeCSV(vXmlType.InnerText)) & "," &
                                       WebUtility.HtmlEncode(encodeCSV(vXmlComment.InnerText)) & "'", False)
                End If
            Loop
            ' The enumerator is disposed only when it implements IDisposable.
            If TypeOf (vEnum) Is IDisposable Then
                TryCast(vEnum, IDisposable).Dispose()
            End If
        End If

        ' The stored index document is flattened into one detailI per index column, repeating
        ' indexid and uniq on each; an index over two columns gives two detailI entries. exist_idx
        ' becomes 1 for any non-empty string, even one that lists no index.
        If iIndexXML = "" Then
            vXmlIndexFg.InnerText = "0"
        Else
            vXmlIndexFg.InnerText = "1"

            ' iIndexXML must have root indexinfo with details/detail/cols/col. A missing element
            ' makes Item(0) Nothing, and the table fails.
            vIdxXmlDoc.InnerXml = iIndexXML

            ' A path starting with // finds indexinfo anywhere in the parsed input. iIndexXML must
            ' contain that element, or the cast below works on Nothing and the table fails.
            vParentXml = vIdxXmlDoc.DocumentElement.SelectNodes("//indexinfo").Item(0)

            vIdxXmlIdNode = CType(vParentXml, System.Xml.XmlElement).SelectNodes("header").Item(0)

            ' Only the first details element is walked, and any further details sections in the
            ' input are ignored.
            vIdxXmlNodes = CType(vParentXml, System.Xml.XmlElement).SelectNodes("details").Item(0).SelectNodes("detail")

            Dim vIdxXmlRoot As XmlElement
            Dim vIdxXmlDetail As XmlElement
            Dim vIdxXmlIndexId As XmlElement
            Dim vIdxXmlUniq As XmlElement
            Dim vIdxXmlId As XmlElement

            ' The output indexinfo is created before the loop and appended afterwards even when no
            ' col was found. An index document without columns therefore yields an empty indexinfo
            ' while exist_idx is 1.
            vIdxXmlRoot = vXmlDoc.CreateElement("indexinfo")
            vIdxXmlDetail = vXmlDoc.CreateElement("detailI")
            vIdxXmlIndexId = vXmlDoc.CreateElement("indexid")
            vIdxXmlUniq = vXmlDoc.CreateElement("uniq")
            vIdxXmlId = vXmlDoc.CreateElement("id")

            ' Each stored index detail is visited in document order, and for each one its col
            ' children are visited in order.
            For Each vIdxXmlIdNodeSub In vIdxXmlNodes

                For Each vChildIdxXmlIdNodeSub In vIdxXmlIdNodeSub.SelectNodes("cols").Item(0).SelectNodes("col")

                    vIdxXmlDetail = vXmlDoc.CreateElement("detailI")
                    vIdxXmlIndexId = vXmlDoc.CreateElement("indexid")
                    vIdxXmlUniq = vXmlDoc.CreateElement("uniq")

                    ' indexid is case-converted on every detailI, uniq is copied as stored, and id
                    ' is the col's id after case conversion.
                    vIdxXmlIndexId.InnerText = modCommon.retUpperLower(vIdxXmlIdNodeSub.SelectNodes("indexid").item(0).InnerText, iSettings.IdUpperLower)
                    vIdxXmlUniq.InnerText = vIdxXmlIdNodeSub.SelectNodes("uniq").item(0).InnerText
                    vIdxXmlId = vXmlDoc.CreateElement("id")
                    vIdxXmlId.InnerText = modCommon.retUpperLower(vChildIdxXmlIdNodeSub.SelectNodes("id").Item(0).InnerText, iSettings.IdUpperLower)

                    vIdxXmlDetail.AppendChild(vIdxXmlIndexId)
                    vIdxXmlDetail.AppendChild(vIdxXmlUniq)
                    vIdxXmlDetail.AppendChild(vIdxXmlId)
                    ' Each detailI hangs directly under the output indexinfo, with no per-index
                    ' grouping, so consumers regroup by repeated indexid.
                    vIdxXmlRoot.AppendChild(vIdxXmlDetail)
                Next
            Next

            ' indexinfo follows details under the root and comes before any foreignkeyinfo.
            vXmlRoot.AppendChild(vIdxXmlRoot)

        End If


        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            ' urllinkflg is 0 only when the command line argument equals this fixed value, and 1
            ' otherwise. Every output builder in this module repeats the same test, so they have
            ' to change together.
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            ' Any other command line value, including no argument at all, sets the flag to 1.
            vXmlUrlLinkFlg.InnerText = "1"
        End If

        ' Foreign keys are flattened the same way: one detailF per column pair, with the key's
        ' rules and refrev repeated. The rule texts also pass through retUpperLower, so they
        ' follow the id case setting.
        If iForeignKeyXML = "" Then
            vXmlFkeyFg.InnerText = "0"
        Else
            vXmlFkeyFg.InnerText = "1"

            ' The foreign key XML is parsed into its own document, and a parse error fails the
            ' whole table.
            vFkXmlDoc.InnerXml = iForeignKeyXML

            vParentXml = vFkXmlDoc.DocumentElement.SelectNodes("//foreignkeyinfo").Item(0)

            vFkXmlIdNode = CType(vParentXml, System.Xml.XmlElement).SelectNodes("header").Item(0)

            ' Only the first details element's detail children are read, and each is expected to
            ' have exactly one cols child with col entries.
            vFkXmlNodes = CType(vParentXml, System.Xml.XmlElement).SelectNodes("details").Item(0).SelectNodes("detail")

            Dim vFkXmlRoot As XmlElement
            Dim vFkXmlDetail As XmlElement
            Dim vFkXmlId As XmlElement
            Dim vFkXmlDelRule As XmlElement
            Dim vFkXmlUpdRule As XmlElement
            Dim vFkRefRevOpt As XmlElement
            Dim vd_schema As XmlElement
            Dim vd_tableid As XmlElement
            Dim vd_id As XmlElement
            Dim vd_refschema As XmlElement
            Dim vd_reftableid As XmlElement
            Dim vd_refid As XmlElement


            ' The root and a first detailF are created up front. Each column pair then gets new
            ' elements in the loop, and the root is appended even when no col exists.
            vFkXmlRoot = vXmlDoc.CreateElement("foreignkeyinfo")
            vFkXmlDetail = vXmlDoc.CreateElement("detailF")
            vFkXmlId = vXmlDoc.CreateElement("foreignkeyid")
            vFkXmlDelRule = vXmlDoc.CreateElement("deleterule")
            vFkXmlUpdRule = vXmlDoc.CreateElement("updaterule")
            vFkRefRevOpt = vXmlDoc.CreateElement("refrev")
            vd_schema = vXmlDoc.CreateElement("d_schema")
            vd_tableid = vXmlDoc.CreateElement("d_tableid")
            vd_id = vXmlDoc.CreateElement("d_id")
            vd_refschema = vXmlDoc.CreateElement("d_refschema")
            vd_reftableid = vXmlDoc.CreateElement("d_reftableid")
            vd_refid = vXmlDoc.CreateElement("d_refid")

            For Each vFkXmlIdNodeSub In vFkXmlNodes

                ' A key with two col entries produces two detailF elements, each carrying the same
                ' foreignkeyid, rules and refrev.
                For Each vChildFkXmlIdNodeSub In vFkXmlIdNodeSub.SelectNodes("cols").Item(0).SelectNodes("col")

                    vFkXmlDetail = vXmlDoc.CreateElement("detailF")
                    vFkXmlId = vXmlDoc.CreateElement("foreignkeyid")
                    vFkXmlDelRule = vXmlDoc.CreateElement("deleterule")
                    vFkXmlUpdRule = vXmlDoc.CreateElement("updaterule")
                    vFkRefRevOpt = vXmlDoc.CreateElement("refrev")
                    vd_schema = vXmlDoc.CreateElement("d_schema")
                    vd_tableid = vXmlDoc.CreateElement("d_tableid")
                    vd_id = vXmlDoc.CreateElement("d_id")
                    vd_refschema = vXmlDoc.CreateElement("d_refschema")
                    vd_reftableid = vXmlDoc.CreateElement("d_reftableid")
                    vd_refid = vXmlDoc.CreateElement("d_refid")

                    vFkXmlId.InnerText = modCommon.retUpperLower(vFkXmlIdNodeSub.SelectNodes("foreignkeyid").item(0).InnerText, iSettings.IdUpperLower)
                    vFkXmlDelRule.InnerText = modCommon.retUpperLower(vFkXmlIdNodeSub.SelectNodes("deleterule").item(0).InnerText, iSettings.IdUpperLower)
                    vFkXmlUpdRule.InnerText = modCommon.retUpperLower(vFkXmlIdNodeSub.SelectNodes("updaterule").item(0).InnerText, iSettings.IdUpperLower)
                    vFkRefRevOpt.InnerText = modCommon.retUpperLower(vFkXmlIdNodeSub.SelectNodes("refrev").item(0).InnerText, iSettings.IdUpperLower)
                    vd_schema.InnerText = modCommon.retUpperLower(vChildFkXmlIdNodeSub.SelectNodes("d_schema").Item(0).InnerText, iSettings.IdUpperLower)
                    vd_tableid.InnerText = modCommon.retUpperLower(vChildFkXmlIdNodeSub.SelectNodes("d_tableid").Item(0).InnerText, iSettings.IdUpperLower)
                    vd_id.InnerText = modCommon.retUpperLower(vChildFkXmlIdNodeSub.SelectNodes("d_id").Item(0).InnerText, iSettings.IdUpperLower)
                    vd_refschema.InnerText = modCommon.retUpperLower(vChildFkXmlIdNodeSub.SelectNodes("d_refschema").Item(0).InnerText, iSettings.IdUpperLower)
                    vd_reftableid.InnerText = modCommon.retUpperLower(vChildFkXmlIdNodeSub.SelectNodes("d_reftableid").Item(0).InnerText, iSettings.IdUpperLower)
                    vd_refid.InnerText = modCommon.retUpperLower(vChildFkXmlIdNodeSub.SelectNodes("d_refid").Item(0).InnerText, iSettings.IdUpperLower)

                    ' Children are ordered as key id, deleterule, updaterule and refrev, then the
                    ' source schema, table and column, then the referenced schema, table and
                    ' column.
                    vFkXmlDetail.AppendChild(vFkXmlId)
                    vFkXmlDetail.AppendChild(vFkXmlDelRule)
                    vFkXmlDetail.AppendChild(vFkXmlUpdRule)
                    vFkXmlDetail.AppendChild(vFkRefRevOpt)
                    vFkXmlDetail.AppendChild(vd_schema)
                    vFkXmlDetail.AppendChild(vd_tableid)
                    vFkXmlDetail.AppendChild(vd_id)
                    vFkXmlDetail.AppendChild(vd_refschema)
                    vFkXmlDetail.AppendChild(vd_reftableid)
                    vFkXmlDetail.AppendChild(vd_refid)

                    vFkXmlRoot.AppendChild(vFkXmlDetail)
                Next
            Next

            ' When both sections exist, foreignkeyinfo is attached after indexinfo.
            vXmlRoot.AppendChild(vFkXmlRoot)

        End If

        ' When iViewXML is given, its usetablelist and viewformula are copied into the header, and
        ' exist_view becomes 1.
        If iViewXML = "" Then
            vXmlVwFg.InnerText = "0"
        Else
            vXmlVwFg.InnerText = "1"

            ' The view XML is parsed, and its first viewinfo header supplies two values. A missing
            ' header, usetablelist or viewformula raises and fails the table.
            vVwXmlDoc.InnerXml = iViewXML

            vParentXml = vVwXmlDoc.DocumentElement.SelectNodes("//viewinfo").Item(0)

            ' The whole comma list is case-converted in one call, while viewformula is copied as
            ' stored.
            vXmlUseTblList.InnerText = modCommon.retUpperLower(vVwXmlDoc.DocumentElement.SelectNodes("//viewinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("usetablelist").Item(0).InnerText, iSettings.IdUpperLower)
            vXmlFormula.InnerText = vVwXmlDoc.DocumentElement.SelectNodes("//viewinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("viewformula").Item(0).InnerText


            ' usetablelist and view are added to the header only in this branch, so a table
            ' without iViewXML lacks both elements.
            vXmlHeader.AppendChild(vXmlUseTblList)
            vXmlHeader.AppendChild(vXmlFormula)

        End If

        ' The four arrays start empty and grow together as matching views are found.
        Dim vViewIds() As String = {}
        Dim vViewNames() As String = {}
        Dim vViewObjTypeNos() As String = {}
        Dim vViewFormulas() As String = {}
        Dim vView_LIST As String = ""
        Dim vCnt As Long = 0
        ' iAllViewInfos comes from GetViewInfoALL; each entry's usetablelist is a String array
        ' split on commas.
        For Each vVInfo As VB.Collection In iAllViewInfos
            ' GetViewInfoALL starts from a one-slot array and fills it only when a view file
            ' loads. With no views, the array holds a single Nothing, and the loop stops at the
            ' first Nothing.
            If vVInfo Is Nothing Then Exit For
            ' The usetablelist item is the String array that GetViewInfoALL produced with Split,
            ' so each item is one table id, possibly empty.
            For Each item As Object In vVInfo.Item("usetablelist")
                ' The compare uses the raw objid, before any upper/lower conversion. A view that
                ' lists this table twice is added twice.
                If item = iTableH.Item("objid") Then

                    ' The four arrays grow together, so index vCnt points at the same view in
                    ' each.
                    ReDim Preserve vViewIds(vCnt)
                    ReDim Preserve vViewNames(vCnt)
                    ReDim Preserve vViewObjTypeNos(vCnt)
                    ReDim Preserve vViewFormulas(vCnt)

                    vViewIds(vCnt) = vVInfo.Item("viewid") '項目ID
                    ' The view name is kept only when it differs from the view id, and is left
                    ' empty otherwise.
                    If vVInfo.Item("viewid") <> vVInfo.Item("viewname") Then
                        vViewNames(vCnt) = vVInfo.Item("viewname") '項目名称（論理名）
                    Else
                        vViewNames(vCnt) = ""
                    End If
                    vViewObjTypeNos(vCnt) = vVInfo.Item("objtypeno")
                    ' The formula is the value GetViewInfoALL returned after its HtmlDecode.
                    vViewFormulas(vCnt) = vVInfo.Item("viewformula")

                    ' vCnt counts matches, so once the loops finish it equals the number of filled
                    ' slots.
                    vCnt = vCnt + 1

                    ' The list is built from raw view ids in match order. A match on V1 and then
                    ' V2 gives V1,V2.
                    If vView_LIST = "" Then
                        vView_LIST = vVInfo.Item("viewid")
                    Else
                        vView_LIST = vView_LIST & "," & vVInfo.Item("viewid")
                    End If
                End If
            Next
        Next

        ' Example: views V1 and V2 use this table. The result is viewlist V1,V2 in the header and
        ' two detailV entries under viewinfo.
        If vView_LIST <> "" Then
            Dim vXmlVRoot As XmlElement
            ' The detailV element and its children created here are replaced inside the loop
            ' before they are ever attached.
            vXmlVRoot = vXmlDoc.CreateElement("viewinfo")
            Dim vXmlVDetail As XmlElement
            vXmlVDetail = vXmlDoc.CreateElement("detailV")
            Dim vXmlVViewId As XmlElement
            vXmlVViewId = vXmlDoc.CreateElement("viewid")
            Dim vXmlVViewName As XmlElement
            vXmlVViewName = vXmlDoc.CreateElement("viewname")
            Dim vXmlVObjTypeNo As XmlElement
            vXmlVObjTypeNo = vXmlDoc.CreateElement("objtypeno")
            Dim vXmlVViewFormula As XmlElement
            vXmlVViewFormula = vXmlDoc.CreateElement("viewformula")

            ' vCnt is reused as the loop index. UBound(vViewFormulas) is the last filled slot because the
            ' arrays only grow inside the match above.
            For vCnt = 0 To UBound(vViewFormulas)
                ' Each iteration creates its own detailV and children, so every view gets its own
                ' entry.
                vXmlVDetail = vXmlDoc.CreateElement("detailV")
                vXmlVViewId = vXmlDoc.CreateElement("viewid")
                vXmlVViewFormula = vXmlDoc.CreateElement("viewformula")
                vXmlVViewName = vXmlDoc.CreateElement("viewname")
                vXmlVObjTypeNo = vXmlDoc.CreateElement("objtypeno")
                vXmlVDetail.AppendChild(vXmlVViewId)
                vXmlVDetail.AppendChild(vXmlVViewName)
                vXmlVDetail.AppendChild(vXmlVObjTypeNo)
                vXmlVDetail.AppendChild(vXmlVViewFormula)

                ' Each detailV's viewid is case-converted, whereas viewlist below keeps the raw
                ' ids.
                vXmlVViewId.InnerText = modCommon.retUpperLower(vViewIds(vCnt), iSettings.IdUpperLower)
                ' The kept view name is written only when ColNameToComment is set.
                If iSettings.ColNameToComment Then
                    vXmlVViewName.InnerText = vViewNames(vCnt)
                Else
                    vXmlVViewName.InnerText = ""
                End If
                ' The formula and object type number are copied without case conversion.
                vXmlVViewFormula.InnerText = vViewFormulas(vCnt)
                vXmlVObjTypeNo.InnerText = vViewObjTypeNos(vCnt)
                vXmlVRoot.AppendChild(vXmlVDetail)
            Next
            ' viewlist is the raw comma list, so when a case setting is active its case can differ
            ' from the detailV ids.
            vXmlVwList.InnerText = vView_LIST
            vXmlHeader.AppendChild(vXmlVwList)
            ' viewinfo is attached after any foreignkeyinfo and before triggerinfo.
            vXmlRoot.AppendChild(vXmlVRoot)

        End If

        ' iTriggerXMLs must not be Nothing. Length 0 means exist_tr is 0 and no triggerinfo
        ' element is written.
        If iTriggerXMLs.Length = 0 Then
            vXmlTrFg.InnerText = "0"
        Else
            vXmlTrFg.InnerText = "1"

            Dim vTrXmlNode As XmlElement
            Dim vXmlTrRoot As XmlElement
            Dim vXmlTrDetail As XmlElement
            Dim vXmlTrId As XmlElement
            Dim vXmlTrAllTrName As XmlElement
            Dim vXmlTrDDL As XmlElement

            vXmlTrRoot = vXmlDoc.CreateElement("triggerinfo")
            vXmlTrDetail = vXmlDoc.CreateElement("detailT")
            vXmlTrId = vXmlDoc.CreateElement("triggerid")
            vXmlTrAllTrName = vXmlDoc.CreateElement("triggername")
            vXmlTrDDL = vXmlDoc.CreateElement("createddl")

            ' Each sTriggerXML comes from creTriggerXML_HTML; only triggerid, triggername and
            ' createddl are taken from its header.
            For Each vTriggerHTMLInfo As TypTriggerHTMLInfo In iTriggerXMLs
                ' The same input document is refilled for each trigger, and assigning InnerXml
                ' replaces its previous content.
                vTrXmlDoc.InnerXml = vTriggerHTMLInfo.sTriggerXML
                ' Each sTriggerXML must contain a triggerinfosub element whose header holds
                ' triggerid, triggername and createddl. creTriggerXML_HTML writes all three.
                vTrXmlNode = vTrXmlDoc.DocumentElement.SelectNodes("//triggerinfosub").Item(0)


                ' vTrXmlNode is narrowed from the triggerinfosub root to its header, and the three
                ' values below are selected relative to it.
                vTrXmlNode = vTrXmlNode.SelectNodes("header").Item(0)

                vXmlTrDetail = vXmlDoc.CreateElement("detailT")
                vXmlTrId = vXmlDoc.CreateElement("triggerid")
                vXmlTrAllTrName = vXmlDoc.CreateElement("triggername")
                vXmlTrDDL = vXmlDoc.CreateElement("createddl")
                ' The id stored in sTriggerXML was already case-converted by creTriggerXML_HTML,
                ' so here it passes through retUpperLower a second time.
                vXmlTrId.InnerText = modCommon.retUpperLower(vTrXmlNode.SelectNodes("triggerid").Item(0).InnerText, iSettings.IdUpperLower)
                ' Encoding the stored text and assigning it through InnerXml leaves each element's
                ' text the same as in the sub-document. triggername therefore stays in its encoded
                ' form and createddl stays plain.
                vXmlTrAllTrName.InnerXml = WebUtility.HtmlEncode(vTrXmlNode.SelectNodes("triggername").Item(0).InnerText)
                vXmlTrDDL.InnerXml = WebUtility.HtmlEncode(vTrXmlNode.SelectNodes("createddl").Item(0).InnerText)
                vXmlTrDetail.AppendChild(vXmlTrId)
                vXmlTrDetail.AppendChild(vXmlTrAllTrName)
                vXmlTrDetail.AppendChild(vXmlTrDDL)

                ' One detailT is added per trigger, in the order of iTriggerXMLs.
                vXmlTrRoot.AppendChild(vXmlTrDetail)
            Next vTriggerHTMLInfo

            ' triggerinfo is the last child of the root.
            vXmlRoot.AppendChild(vXmlTrRoot)
        End If


        ' The root is attached as the document element only after every section is in place.
        vXmlDoc.AppendChild(vXmlRoot)

        ' The result is returned as a string with no XML declaration and is not written to disk.
        oTableXML = vXmlDoc.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "table info create xml exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Builds the index document for output from the stored index XML, with header values taken
    ''' from iTableH.
    ''' </summary>
    Public Function creIndexXML_HTML(iInXML As String, iTableH As DataRow, iTableInfo As DataTable, iCommonInfo As typCommonInfo, iSettings As TypSettings, iLogPath As String, iDataPath As String, iTablesNo As Long, ByRef oOutXML As String) As Boolean
        Dim bRet As Boolean = False
        ' Any error, such as an index detail without cols, indexid or uniq, is logged once, and
        ' oOutXML is left unchanged.
        On Error GoTo catch_exception

        Dim vInXmlDoc As XmlDocument
        Dim vNode As XmlNode
        ' vXmlDocSub owns every output element, while vInXmlDoc holds the parsed input.
        Dim vXmlDocSub As New XmlDocument
        Dim vXmlRoot As XmlElement = vXmlDocSub.CreateElement("indexinfo")
        Dim vXmlHeader As XmlElement = vXmlDocSub.CreateElement("header")
        Dim vXmlDeVer As XmlElement = vXmlDocSub.CreateElement("defineVer")
        Dim vXmlAppVer As XmlElement = vXmlDocSub.CreateElement("appVer")
        Dim vXmlInputSrc As XmlElement = vXmlDocSub.CreateElement("inputsrc")
        Dim vXmlDBNumber As XmlElement = vXmlDocSub.CreateElement("dbnumber")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDocSub.CreateElement("urllinkflg")
        Dim vTableId As XmlElement = vXmlDocSub.CreateElement("tableid")
        Dim vXmlOrgObjId As XmlElement = vXmlDocSub.CreateElement("orgobjid")
        Dim vXmlTableName As XmlElement = vXmlDocSub.CreateElement("tablename")
        Dim vXmlTableComment As XmlElement = vXmlDocSub.CreateElement("tablecomment")
        Dim vXmlObjTypeNo As XmlElement = vXmlDocSub.CreateElement("objtypeno")
        Dim vXmlTag As XmlElement = vXmlDocSub.CreateElement("tag")
        Dim vXmlSchemaName As XmlElement = vXmlDocSub.CreateElement("schema")
        Dim vXmlIndexFg As XmlElement = vXmlDocSub.CreateElement("exist_idx")
        Dim vXmlFkeyFg As XmlElement = vXmlDocSub.CreateElement("exist_fk")
        Dim vXmlTrFg As XmlElement = vXmlDocSub.CreateElement("exist_tr")
        Dim vXmlDetails As XmlElement = vXmlDocSub.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDocSub.CreateElement("detail")
        Dim vXmlIndexId As XmlElement = vXmlDocSub.CreateElement("indexid")
        Dim vXmlUniq As XmlElement = vXmlDocSub.CreateElement("uniq")
        Dim vXmlColCnt As XmlElement = vXmlDocSub.CreateElement("colcnt")
        Dim vXmlColCnt_Int As Long = 0
        Dim vXmlCols As XmlElement = vXmlDocSub.CreateElement("cols")
        Dim vXmlCol As XmlElement = vXmlDocSub.CreateElement("col")
        Dim vXmlNo As XmlElement = vXmlDocSub.CreateElement("no")
        Dim vXmlId As XmlElement = vXmlDocSub.CreateElement("id")
        Dim vXmlName As XmlElement = vXmlDocSub.CreateElement("name")

        vInXmlDoc = New XmlDocument
        ' iInXML must be well-formed, or parsing here fails the call.
        vInXmlDoc.InnerXml = iInXML

        ' defineVer always carries the display version here, whatever the output type. The table
        ' builder, by contrast, checks the output type and OutVer.
        vXmlDeVer.InnerText = iSettings.VersionDisp
        vXmlAppVer.InnerText = C_VERSION
        vXmlInputSrc.InnerText = iCommonInfo.InputSrc
        ' CInt raises when DBNumber does not fit in an Integer.
        vXmlDBNumber.InnerText = CInt(iCommonInfo.DBNumber)

        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            vXmlUrlLinkFlg.InnerText = "1"
        End If

        ' キーのid を取得
        vNode = CType(vInXmlDoc.DocumentElement.SelectNodes("//indexinfo").Item(0).SelectNodes("header").Item(0), System.Xml.XmlElement).SelectNodes("tableid").Item(0)

        ' 各行を取得
        For Each vIndexNode As XmlElement In CType(vInXmlDoc.DocumentElement.GetElementsByTagName("details").Item(0), System.Xml.XmlElement).SelectNodes("detail")
            ' 各キーの行を取得
            Dim vTmpColsRows As XmlNode = vIndexNode.SelectNodes("cols").Item(0)

            ' キーのカラム数を取得
            vXmlColCnt_Int = vTmpColsRows.SelectNodes("col").Count
            ' キーの各カラムを取得
            For Each vRow As XmlElement In vTmpColsRows
                ' One detail is written per index column, and indexid, uniq and colcnt are
                ' repeated on each. An index over three columns yields three details, each with
                ' colcnt 3, and no taken from the stored col.
                vXmlDetail = vXmlDocSub.CreateElement("detail")
                ' Fresh detail, no, id and name elements are made for each index column.
                vXmlNo = vXmlDocSub.CreateElement("no")
                vXmlId = vXmlDocSub.CreateElement("id")
                vXmlName = vXmlDocSub.CreateElement("name")

                ' no is the stored col's no, copied unchanged.
                vXmlNo.InnerText = vRow.SelectNodes("no").Item(0).InnerText
                vXmlId.InnerXml = modCommon.retUpperLower(vRow.SelectNodes("id").Item(0).InnerText, iSettings.IdUpperLower)

                ' The name comes first from the sub-info CSV, keyed by the stored table id and the
                ' id after case conversion. If that is empty or only repeats the id, the first
                ' iTableInfo row whose id matches case-insensitively supplies the name. With no
                ' match, the CSV result stays.
                vXmlName.InnerXml = WebUtility.HtmlEncode(pSubInfo.getColInfo(vNode.InnerText, vXmlId.InnerText).Name)
                If vXmlName.InnerText = "" Or vXmlName.InnerText = vXmlId.InnerText Then
                    For Each vITrow As DataRow In iTableInfo.Rows
                        If vITrow.Item("id").ToUpper = vXmlId.InnerText.ToUpper Then
                            vXmlName.InnerXml = WebUtility.HtmlEncode(vITrow.Item("name"))
                            Exit For
                        End If
                    Next
                End If

                ' indexid, uniq and colcnt are recreated for each column, because each detail
                ' needs its own copies.
                vXmlIndexId = vXmlDocSub.CreateElement("indexid")
                vXmlUniq = vXmlDocSub.CreateElement("uniq")
                vXmlColCnt = vXmlDocSub.CreateElement("colcnt")
                vXmlIndexId.InnerText = modCommon.retUpperLower(vIndexNode.SelectNodes("indexid").item(0).InnerText, iSettings.IdUpperLower)
                vXmlUniq.InnerText = vIndexNode.SelectNodes("uniq").item(0).InnerText
                ' colcnt was counted once per index before the inner loop, so every column of the
                ' index shows the same total.
                vXmlColCnt.InnerText = vXmlColCnt_Int.ToString

                ' Detail children are ordered indexid, uniq, colcnt, no, id, name.
                vXmlDetail.AppendChild(vXmlIndexId)
                vXmlDetail.AppendChild(vXmlUniq)
                vXmlDetail.AppendChild(vXmlColCnt)
                vXmlDetail.AppendChild(vXmlNo)
                vXmlDetail.AppendChild(vXmlId)
                vXmlDetail.AppendChild(vXmlName)

                vXmlDetails.AppendChild(vXmlDetail)
                ' One log line per index column, so an index's id appears once for each of its
                ' columns.
                If iDataPath <> "" Then
                    modCommon.writeLog(iDataPath, "," & "'" & iTablesNo.ToString() & "," & WebUtility.HtmlEncode(vXmlIndexId.InnerText) & "'", False)
                End If
            Next
        Next

        ' Header values are set after the loop. The header is attached to the root only below, so
        ' the order of these assignments has no effect.
        vTableId.InnerText = modCommon.retUpperLower(iTableH.Item("objid"), iSettings.IdUpperLower)
        vXmlOrgObjId.InnerText = modCommon.retUpperLower(iTableH.Item("orgobjid"), iSettings.IdUpperLower)
        vXmlTableName.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objname"))
        ' A blank comment, tag or schema is written as the same fixed marker text that the table
        ' builder uses.
        If iTableH.Item("objcomment").Trim = "" Then
            vXmlTableComment.InnerXml = "XXXXXX"
        Else
            vXmlTableComment.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        End If
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        If iTableH.Item("tag").Trim = "" Then
            vXmlTag.InnerText = "XXXXXX"
        Else
            vXmlTag.InnerXml = WebUtility.HtmlEncode(iTableH.Item("tag"))
        End If
        If iTableH.Item("schema").Trim = "" Then
            vXmlSchemaName.InnerText = "XXXXXX"
        Else
            vXmlSchemaName.InnerXml = modCommon.retUpperLower(iTableH.Item("schema"), iSettings.IdUpperLower)
        End If
        ' The exist flags are copied from the table row as stored, not worked out from iInXML.
        vXmlIndexFg.InnerText = iTableH.Item("exist_idx")
        vXmlFkeyFg.InnerText = iTableH.Item("exist_fk")
        vXmlTrFg.InnerText = iTableH.Item("exist_tr")

        ' Header order is appVer, defineVer, tableid, orgobjid, tablename, tablecomment,
        ' objtypeno, tag, schema, inputsrc, dbnumber, urllinkflg, exist_idx, exist_fk, exist_tr.
        vXmlHeader.AppendChild(vXmlAppVer)
        vXmlHeader.AppendChild(vXmlDeVer)
        vXmlHeader.AppendChild(vTableId)
        vXmlHeader.AppendChild(vXmlOrgObjId)
        vXmlHeader.AppendChild(vXmlTableName)
        vXmlHeader.AppendChild(vXmlTableComment)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlTag)
        vXmlHeader.AppendChild(vXmlSchemaName)
        vXmlHeader.AppendChild(vXmlInputSrc)
        vXmlHeader.AppendChild(vXmlDBNumber)
        vXmlHeader.AppendChild(vXmlUrlLinkFlg)
        vXmlHeader.AppendChild(vXmlIndexFg)
        vXmlHeader.AppendChild(vXmlFkeyFg)
        vXmlHeader.AppendChild(vXmlTrFg)

        vXmlRoot.AppendChild(vXmlHeader)
        ' details follows header, and the root has no other children.
        vXmlRoot.AppendChild(vXmlDetails)

        vXmlDocSub.AppendChild(vXmlRoot)

        ' oOutXML receives the serialized document only when every step succeeded.
        oOutXML = vXmlDocSub.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "create index xml(output) exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Builds the foreign key document for output from the stored foreign key XML. iTableList
    ''' decides the exctab and excreftab flags.
    ''' </summary>
    Public Function creForeignKeyXML_HTML(iInXML As String, iTableH As DataRow, iTableList As DataTable, iCommonInfo As typCommonInfo, iSettings As TypSettings, iLogPath As String, iDataPath As String, iTablesNo As Long, ByRef oOutXML As String) As Boolean
        Dim bRet As Boolean = False
        ' A missing key-level element, a col without one of its six d_ values, or an iTableList
        ' row without schema or objid raises. The function then returns False after logging.
        On Error GoTo catch_exception

        Dim vInXmlDoc As XmlDocument
        Dim vNode As XmlNode
        Dim vXmlDocSub As New XmlDocument
        Dim vXmlRoot As XmlElement = vXmlDocSub.CreateElement("foreignkeyinfo")
        Dim vXmlHeader As XmlElement = vXmlDocSub.CreateElement("header")
        Dim vXmlAppVer As XmlElement = vXmlDocSub.CreateElement("appVer")
        Dim vXmlDeVer As XmlElement = vXmlDocSub.CreateElement("defineVer")
        Dim vXmlInputSrc As XmlElement = vXmlDocSub.CreateElement("inputsrc")
        Dim vXmlDBNumber As XmlElement = vXmlDocSub.CreateElement("dbnumber")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDocSub.CreateElement("urllinkflg")
        Dim vTableId As XmlElement = vXmlDocSub.CreateElement("tableid")
        Dim vXmlOrgObjId As XmlElement = vXmlDocSub.CreateElement("orgobjid")
        Dim vXmlTableName As XmlElement = vXmlDocSub.CreateElement("tablename")
        Dim vXmlTableComment As XmlElement = vXmlDocSub.CreateElement("tablecomment")
        Dim vXmlObjTypeNo As XmlElement = vXmlDocSub.CreateElement("objtypeno")
        Dim vXmlTag As XmlElement = vXmlDocSub.CreateElement("tag")
        Dim vXmlSchemaName As XmlElement = vXmlDocSub.CreateElement("schema")
        Dim vXmlIndexFg As XmlElement = vXmlDocSub.CreateElement("exist_idx")
        Dim vXmlFkeyFg As XmlElement = vXmlDocSub.CreateElement("exist_fk")
        Dim vXmlTrFg As XmlElement = vXmlDocSub.CreateElement("exist_tr")
        Dim vXmlDetails As XmlElement = vXmlDocSub.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDocSub.CreateElement("detail")
        Dim vXmlForeignKeyId As XmlElement = vXmlDocSub.CreateElement("foreignkeyid")
        Dim vXmlDeleteRule As XmlElement = vXmlDocSub.CreateElement("deleterule")
        Dim vXmlUpdateRule As XmlElement = vXmlDocSub.CreateElement("updaterule")
        Dim vXmlRefRev As XmlElement = vXmlDocSub.CreateElement("refrev")
        Dim vXmlColCnt As XmlElement = vXmlDocSub.CreateElement("colcnt")
        Dim vXmlColCnt_Int As Long = 0
        ' vXmlNo_Int is the position counter within one key, reset before that key's columns are
        ' walked.
        Dim vXmlNo_Int As Long = 0
        Dim vXmlCols As XmlElement = vXmlDocSub.CreateElement("cols")
        Dim vXmlCol As XmlElement = vXmlDocSub.CreateElement("col")
        Dim vXmlNo As XmlElement = vXmlDocSub.CreateElement("no")
        Dim vXmlDTableId As XmlElement = vXmlDocSub.CreateElement("d_tableid")
        Dim vXmlDSchema As XmlElement = vXmlDocSub.CreateElement("d_schema")
        Dim vXmlDId As XmlElement = vXmlDocSub.CreateElement("d_id")
        Dim vXmlDRefTableId As XmlElement = vXmlDocSub.CreateElement("d_reftableid")
        Dim vXmlDRefSchema As XmlElement = vXmlDocSub.CreateElement("d_refschema")
        Dim vXmlDRefId As XmlElement = vXmlDocSub.CreateElement("d_refid")
        Dim vXmlExc_tab As XmlElement = vXmlDocSub.CreateElement("exctab")
        Dim vXmlExc_reftab As XmlElement = vXmlDocSub.CreateElement("excreftab")

        vInXmlDoc = New XmlDocument
        ' iInXML is parsed once, and its first details element drives the whole output.
        vInXmlDoc.InnerXml = iInXML

        vXmlAppVer.InnerText = C_VERSION
        ' defineVer holds the display version encoded into InnerXml, so the element text is the
        ' version exactly as displayed.
        vXmlDeVer.InnerXml = WebUtility.HtmlEncode(iSettings.VersionDisp)
        vXmlInputSrc.InnerText = iCommonInfo.InputSrc
        vXmlDBNumber.InnerText = CInt(iCommonInfo.DBNumber)
        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            vXmlUrlLinkFlg.InnerText = "1"
        End If
        vNode = CType(vInXmlDoc.DocumentElement.SelectNodes("//foreignkeyinfo").Item(0).SelectNodes("header").Item(0), System.Xml.XmlElement)
        ' wBlnFind is reset to False before each of the two table-list searches.
        Dim wBlnFind As Boolean
        ' Each stored foreign key becomes one detail per column pair. The no element restarts at 1
        ' for every key, and colcnt is that key's column count. A two-column key gives two details
        ' with no 1 and 2, both with colcnt 2.
        For Each vForeignKeyNode As XmlElement In CType(vInXmlDoc.DocumentElement.GetElementsByTagName("details").Item(0), System.Xml.XmlElement).SelectNodes("detail")
            ' 外部キーの行を取得
            Dim vTmpColsRows As XmlNode = vForeignKeyNode.SelectNodes("cols").Item(0)
            ' 外部キーのカラム数を取得
            vXmlColCnt_Int = vTmpColsRows.SelectNodes("col").Count
            ' 外部キーの各カラムを取得
            vXmlNo_Int = 0
            ' Each child of cols is treated as one column pair, in document order.
            For Each vRow As XmlElement In vTmpColsRows
                vXmlDetail = vXmlDocSub.CreateElement("detail")
                vXmlForeignKeyId = vXmlDocSub.CreateElement("foreignkeyid")
                vXmlDeleteRule = vXmlDocSub.CreateElement("deleterule")
                vXmlUpdateRule = vXmlDocSub.CreateElement("updaterule")
                vXmlRefRev = vXmlDocSub.CreateElement("refrev")
                vXmlColCnt = vXmlDocSub.CreateElement("colcnt")

                vXmlForeignKeyId.InnerText = modCommon.retUpperLower(vForeignKeyNode.SelectNodes("foreignkeyid").item(0).InnerText, iSettings.IdUpperLower)
                vXmlDeleteRule.InnerText = modCommon.retUpperLower(vForeignKeyNode.SelectNodes("deleterule").item(0).InnerText, iSettings.IdUpperLower)
                vXmlUpdateRule.InnerText = modCommon.retUpperLower(vForeignKeyNode.SelectNodes("updaterule").item(0).InnerText, iSettings.IdUpperLower)
                vXmlRefRev.InnerText = modCommon.retUpperLower(vForeignKeyNode.SelectNodes("refrev").item(0).InnerText, iSettings.IdUpperLower)

                'vXmlExc_tab
                wBlnFind = False
                ' exctab is 0 when the source schema and table both appear in iTableList, compared
                ' upper-cased, and 1 when they do not. excreftab below applies the same test to
                ' the referenced schema and table.
                For Each vTRow As DataRow In iTableList.Rows
                    ' And evaluates both comparisons on every row, and the first row that matches
                    ' stops the search. Both sides are upper-cased, so Sales and SALES match.
                    If vTRow.Item("schema").ToUpper = vRow.SelectNodes("d_schema").Item(0).InnerText.ToUpper And
                        vTRow.Item("objid").ToUpper = vRow.SelectNodes("d_tableid").Item(0).InnerText.ToUpper Then
                        wBlnFind = True
                        Exit For
                    End If
                Next
                ' exctab is created anew for each column pair, so each detail carries its own
                ' flag.
                vXmlExc_tab = vXmlDocSub.CreateElement("exctab")
                If wBlnFind Then
                    vXmlExc_tab.InnerText = "0"
                Else
                    vXmlExc_tab.InnerText = "1"

                End If
                'vXmlExc_reftab
                wBlnFind = False
                For Each vTRow As DataRow In iTableList.Rows
                    ' The same search, run on the referenced schema and table, decides excreftab.
                    If vTRow.Item("schema").ToUpper = vRow.SelectNodes("d_refschema").Item(0).InnerText.ToUpper And
                        vTRow.Item("objid").ToUpper = vRow.SelectNodes("d_reftableid").Item(0).InnerText.ToUpper Then
                        wBlnFind = True
                        Exit For
                    End If
                Next
                vXmlExc_reftab = vXmlDocSub.CreateElement("excreftab")
                If wBlnFind Then
                    vXmlExc_reftab.InnerText = "0"
                Else
                    vXmlExc_reftab.InnerText = "1"

                End If


                ' New no and d_ elements are created for each column pair.
                vXmlNo = vXmlDocSub.CreateElement("no")
                vXmlDSchema = vXmlDocSub.CreateElement("d_schema")
                vXmlDTableId = vXmlDocSub.CreateElement("d_tableid")
                vXmlDId = vXmlDocSub.CreateElement("d_id")
                vXmlDRefSchema = vXmlDocSub.CreateElement("d_refschema")
                vXmlDRefTableId = vXmlDocSub.CreateElement("d_reftableid")
                vXmlDRefId = vXmlDocSub.CreateElement("d_refid")
                ' The counter is incremented before it is written, so the first pair of every key
                ' gets no 1.
                vXmlNo_Int = vXmlNo_Int + 1
                vXmlNo.InnerText = vXmlNo_Int.ToString

                ' All six d_ values are case-converted for output. The table-list comparisons
                ' above used the stored text, upper-cased.
                vXmlDSchema.InnerText = modCommon.retUpperLower(vRow.SelectNodes("d_schema").Item(0).InnerText, iSettings.IdUpperLower)
                vXmlDTableId.InnerText = modCommon.retUpperLower(vRow.SelectNodes("d_tableid").Item(0).InnerText, iSettings.IdUpperLower)
                vXmlDId.InnerText = modCommon.retUpperLower(vRow.SelectNodes("d_id").Item(0).InnerText, iSettings.IdUpperLower)
                vXmlDRefSchema.InnerText = modCommon.retUpperLower(vRow.SelectNodes("d_refschema").Item(0).InnerText, iSettings.IdUpperLower)
                vXmlDRefTableId.InnerText = modCommon.retUpperLower(vRow.SelectNodes("d_reftableid").Item(0).InnerText, iSettings.IdUpperLower)
                vXmlDRefId.InnerText = modCommon.retUpperLower(vRow.SelectNodes("d_refid").Item(0).InnerText, iSettings.IdUpperLower)

                vXmlCol = vXmlDocSub.CreateElement("col")
                ' colcnt is the number of col children in this key, and it is the same on each of
                ' the key's details.
                vXmlColCnt.InnerText = vXmlColCnt_Int.ToString

                ' Each detail lists the key-level values, colcnt and no, then exctab followed by
                ' the source table, schema and column. It ends with excreftab followed by the
                ' referenced table, schema and column.
                vXmlDetail.AppendChild(vXmlForeignKeyId)
                vXmlDetail.AppendChild(vXmlDeleteRule)
                vXmlDetail.AppendChild(vXmlUpdateRule)
                vXmlDetail.AppendChild(vXmlRefRev)
                vXmlDetail.AppendChild(vXmlColCnt)
                vXmlDetail.AppendChild(vXmlNo)
                vXmlDetail.AppendChild(vXmlExc_tab)
                vXmlDetail.AppendChild(vXmlDTableId) '20220119
                vXmlDetail.AppendChild(vXmlDSchema)
                vXmlDetail.AppendChild(vXmlDId)
                vXmlDetail.AppendChild(vXmlExc_reftab)
                vXmlDetail.AppendChild(vXmlDRefTableId) '20220119
                vXmlDetail.AppendChild(vXmlDRefSchema)
                vXmlDetail.AppendChild(vXmlDRefId)

                ' Details are appended in key order and then in column order within each key.
                vXmlDetails.AppendChild(vXmlDetail)
                If iDataPath <> "" Then
                    ' One log line per column pair, with the key's rules repeated on each.
                    modCommon.writeLog(iDataPath, "," & "'" & iTablesNo.ToString() & "," & WebUtility.HtmlEncode(vXmlForeignKeyId.InnerText) & "," & WebUtility.HtmlEncode(vXmlDSchema.InnerText) & "," & WebUtility.HtmlEncode(vXmlDTableId.InnerText) & "," & WebUtility.HtmlEncode(vXmlDId.InnerText) & "," & WebUtility.HtmlEncode(vXmlDRefSchema.InnerText) & "," & WebUtility.HtmlEncode(vXmlDRefTableId.InnerText) & "," & WebUtility.HtmlEncode(vXmlDRefId.InnerText) & "," & WebUtility.HtmlEncode(vXmlDeleteRule.InnerText) & "," & WebUtility.HtmlEncode(vXmlUpdateRule.InnerText) & "'", False)
                End If
            Next
        Next

        ' The header is built from iTableH after the loop, as in the index builder.
        vTableId.InnerText = modCommon.retUpperLower(iTableH.Item("objid"), iSettings.IdUpperLower)
        vXmlOrgObjId.InnerText = modCommon.retUpperLower(iTableH.Item("orgobjid"), iSettings.IdUpperLower)
        vXmlTableName.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objname"))
        If iTableH.Item("objcomment").Trim = "" Then
            vXmlTableComment.InnerXml = "XXXXXX"
        Else
            vXmlTableComment.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        End If
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        If iTableH.Item("tag").Trim = "" Then
            vXmlTag.InnerText = "XXXXXX"
        Else
            vXmlTag.InnerXml = WebUtility.HtmlEncode(iTableH.Item("tag"))
        End If
        If iTableH.Item("schema").Trim = "" Then
            vXmlSchemaName.InnerText = "XXXXXX"
        Else
            vXmlSchemaName.InnerText = modCommon.retUpperLower(iTableH.Item("schema"), iSettings.IdUpperLower)
        End If
        vXmlIndexFg.InnerText = iTableH.Item("exist_idx")
        vXmlFkeyFg.InnerText = iTableH.Item("exist_fk")
        vXmlTrFg.InnerText = iTableH.Item("exist_tr")

        ' The header order matches creIndexXML_HTML's, from appVer through exist_tr.
        vXmlHeader.AppendChild(vXmlAppVer)
        vXmlHeader.AppendChild(vXmlDeVer)
        vXmlHeader.AppendChild(vTableId)
        vXmlHeader.AppendChild(vXmlOrgObjId)
        vXmlHeader.AppendChild(vXmlTableName)
        vXmlHeader.AppendChild(vXmlTableComment)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlTag)
        vXmlHeader.AppendChild(vXmlSchemaName)
        vXmlHeader.AppendChild(vXmlInputSrc)
        vXmlHeader.AppendChild(vXmlDBNumber)
        vXmlHeader.AppendChild(vXmlUrlLinkFlg)
        vXmlHeader.AppendChild(vXmlIndexFg)
        vXmlHeader.AppendChild(vXmlFkeyFg)
        vXmlHeader.AppendChild(vXmlTrFg)

        vXmlRoot.AppendChild(vXmlHeader)
        vXmlRoot.AppendChild(vXmlDetails)

        vXmlDocSub.AppendChild(vXmlRoot)

        ' oOutXML receives the serialized document only on success.
        oOutXML = vXmlDocSub.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "create fk xml(output) exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Builds the view document for output. oOutFormula gets the formula encoded once.
    ''' </summary>
    Public Function creViewXML_HTML(iInXML As String, iTableH As DataRow, iCommonInfo As typCommonInfo, iSettings As TypSettings, iLogPath As String, ByRef oOutXML As String, ByRef oOutFormula As String) As Boolean
        Dim bRet As Boolean = False
        ' A view XML without viewinfo/header/viewformula or usetablelist raises and is logged, and
        ' oOutXML is left unchanged.
        On Error GoTo catch_exception

        ' vXmlDoc2 holds the parsed input, and vXmlDoc holds the output.
        Dim vXmlDoc2 As New XmlDocument
        Dim vXmlDoc As New XmlDocument
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("viewinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlAppVer As XmlElement = vXmlDoc.CreateElement("appVer")
        Dim vXmlDeVer As XmlElement = vXmlDoc.CreateElement("defineVer")
        Dim vXmlInputSrc As XmlElement = vXmlDoc.CreateElement("inputsrc")
        Dim vXmlDBNumber As XmlElement = vXmlDoc.CreateElement("dbnumber")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDoc.CreateElement("urllinkflg")
        Dim vTableId As XmlElement = vXmlDoc.CreateElement("tableid")
        Dim vXmlOrgObjId As XmlElement = vXmlDoc.CreateElement("orgobjid")
        Dim vXmlTableName As XmlElement = vXmlDoc.CreateElement("tablename")
        Dim vXmlTableComment As XmlElement = vXmlDoc.CreateElement("tablecomment")
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlTag As XmlElement = vXmlDoc.CreateElement("tag")
        Dim vXmlSchemaName As XmlElement = vXmlDoc.CreateElement("schema")

        Dim vXmlViewFormula As XmlElement = vXmlDoc.CreateElement("viewformula") '20220505
        Dim vXmlUseTblList As XmlElement = vXmlDoc.CreateElement("usetablelist")

        ' iInXML must be well-formed XML that contains a viewinfo element.
        vXmlDoc2.InnerXml = iInXML

        vXmlAppVer.InnerText = C_VERSION
        vXmlDeVer.InnerXml = WebUtility.HtmlEncode(iSettings.VersionDisp)
        vXmlInputSrc.InnerText = iCommonInfo.InputSrc
        vXmlDBNumber.InnerText = CInt(iCommonInfo.DBNumber)
        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            vXmlUrlLinkFlg.InnerText = "1"
        End If


        ' Header values come from iTableH, and a blank comment, tag or schema is written as the
        ' fixed marker text.
        vTableId.InnerText = modCommon.retUpperLower(iTableH.Item("objid"), iSettings.IdUpperLower)
        vXmlOrgObjId.InnerText = modCommon.retUpperLower(iTableH.Item("orgobjid"), iSettings.IdUpperLower)
        vXmlTableName.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objname"))
        If iTableH.Item("objcomment").Trim = "" Then
            vXmlTableComment.InnerXml = "XXXXXX"
        Else
            vXmlTableComment.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        End If
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        If iTableH.Item("tag").Trim = "" Then
            vXmlTag.InnerText = "XXXXXX"
        Else
            vXmlTag.InnerXml = WebUtility.HtmlEncode(iTableH.Item("tag"))
        End If
        If iTableH.Item("schema").Trim = "" Then
            vXmlSchemaName.InnerText = "XXXXXX"
        Else
            vXmlSchemaName.InnerText = modCommon.retUpperLower(iTableH.Item("schema"), iSettings.IdUpperLower)
        End If

        vXmlViewFormula.InnerText = vXmlDoc2.DocumentElement.SelectNodes("//viewinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("viewformula").Item(0).InnerText() '20220505
        ' oOutFormula is the formula HTML-encoded once, while the viewformula element keeps the
        ' plain text.
        oOutFormula = WebUtility.HtmlEncode(vXmlViewFormula.InnerText)
        ' The comma list of table ids is case-converted as one string.
        vXmlUseTblList.InnerText = modCommon.retUpperLower(vXmlDoc2.DocumentElement.SelectNodes("//viewinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("usetablelist").Item(0).InnerText, iSettings.IdUpperLower)

        ' Header order is tableid, orgobjid, tablename, appVer, defineVer, inputsrc, dbnumber,
        ' tablecomment, objtypeno, tag, schema, viewformula, usetablelist, urllinkflg.
        vXmlHeader.AppendChild(vTableId)
        vXmlHeader.AppendChild(vXmlOrgObjId)
        vXmlHeader.AppendChild(vXmlTableName)
        vXmlHeader.AppendChild(vXmlAppVer)
        vXmlHeader.AppendChild(vXmlDeVer)
        vXmlHeader.AppendChild(vXmlInputSrc)
        vXmlHeader.AppendChild(vXmlDBNumber)
        vXmlHeader.AppendChild(vXmlTableComment)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlTag)
        vXmlHeader.AppendChild(vXmlSchemaName)

        vXmlHeader.AppendChild(vXmlViewFormula) '20220505
        vXmlHeader.AppendChild(vXmlUseTblList)

        vXmlHeader.AppendChild(vXmlUrlLinkFlg)

        vXmlRoot.AppendChild(vXmlHeader)

        vXmlDoc.AppendChild(vXmlRoot)

        ' Only the header is written, because a view document has no details.
        oOutXML = vXmlDoc.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "create view xml(output) exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet

    End Function

    ''' <summary>
    ''' Produces two results. oOutXML lists every trigger as eventname and triggerid under details.
    ''' oOutXML_sub holds one standalone triggerinfosub document per trigger. Trigger name and
    ''' comment come from the sub-info CSV, not from iInXML.
    ''' </summary>
    Public Function creTriggerXML_HTML(iInXML As String, iTableH As DataRow, iCommonInfo As typCommonInfo, iSettings As TypSettings, iLogPath As String, ByRef oOutXML As String, ByRef oOutXML_sub() As TypTriggerHTMLInfo) As Boolean
        Dim bRet As Boolean = False
        ' An error in any trigger fails the whole call. oOutXML_sub is then left unassigned,
        ' because it is set only after the loop.
        On Error GoTo catch_exception

        ' vXmlDoc2 holds the parsed stored triggers and vXmlDoc the summary output. vXmlDoc3 is
        ' replaced by a new document for each trigger.
        Dim vXmlDoc2 As New XmlDocument
        Dim vXmlDoc As New XmlDocument
        Dim vXmlDoc3 As New XmlDocument
        Dim vOutTriggerInfo() As TypTriggerHTMLInfo
        ' ReDim to -1 gives an empty array, so a document without trigger details returns Length 0
        ' in oOutXML_sub.
        ReDim vOutTriggerInfo(-1)
        ' vOutCnt is the next free slot in vOutTriggerInfo and equals the number of triggers
        ' processed so far.
        Dim vOutCnt As Long = 0
        Dim vTriggerInfo As clsSubInfo.TriggerCsvCols

        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("triggerinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlAppVer As XmlElement = vXmlDoc.CreateElement("appVer")
        Dim vXmlDeVer As XmlElement = vXmlDoc.CreateElement("defineVer")
        Dim vXmlDBNumber As XmlElement = vXmlDoc.CreateElement("dbnumber")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDoc.CreateElement("urllinkflg")
        Dim vTableId As XmlElement = vXmlDoc.CreateElement("tableid")
        Dim vXmlOrgObjId As XmlElement = vXmlDoc.CreateElement("orgobjid")
        Dim vXmlTableName As XmlElement = vXmlDoc.CreateElement("tablename")
        Dim vXmlTableComment As XmlElement = vXmlDoc.CreateElement("tablecomment")
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlTag As XmlElement = vXmlDoc.CreateElement("tag")
        Dim vXmlSchemaName As XmlElement = vXmlDoc.CreateElement("schema")
        ' defaulttrigger starts empty, and that emptiness is what identifies the first trigger
        ' inside the loop.
        Dim vXmlDf_Tr_ID As XmlElement = vXmlDoc.CreateElement("defaulttrigger")
        Dim vXmlIndexFg As XmlElement = vXmlDoc.CreateElement("exist_idx")
        Dim vXmlFkeyFg As XmlElement = vXmlDoc.CreateElement("exist_fk")
        Dim vXmlTrFg As XmlElement = vXmlDoc.CreateElement("exist_tr")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlEventName As XmlElement = vXmlDoc.CreateElement("eventname")
        Dim vXmlTriggerId As XmlElement = vXmlDoc.CreateElement("triggerid")

        Dim vXmlTrRoot As XmlElement = vXmlDoc3.CreateElement("triggerinfosub")
        Dim vXmlTriggerRootSubHeader As XmlElement = vXmlDoc3.CreateElement("header")
        Dim vXmlTrTableId As XmlElement = vXmlDoc3.CreateElement("tableid")
        Dim vXmlTrId As XmlElement = vXmlDoc3.CreateElement("triggerid")
        Dim vXmlTrAllTrName As XmlElement = vXmlDoc3.CreateElement("triggername")
        Dim vXmlTrComment As XmlElement = vXmlDoc3.CreateElement("triggercomment")
        Dim vXmlTrEventName As XmlElement = vXmlDoc3.CreateElement("eventname")
        Dim vXmlTrTiming As XmlElement = vXmlDoc3.CreateElement("timing")
        Dim vXmlTrOrder As XmlElement = vXmlDoc3.CreateElement("order")
        Dim vXmlTrSource As XmlElement = vXmlDoc3.CreateElement("source")
        Dim vXmlTrDDL As XmlElement = vXmlDoc3.CreateElement("createddl")

        ' This element belongs to vXmlDoc. It is replaced in the loop by one from each
        ' sub-document, so this initial element is never attached.
        Dim vUseTablList As XmlElement = vXmlDoc.CreateElement("usetablelist")

        ' The stored trigger document is parsed once, and its first details element lists the
        ' triggers.
        vXmlDoc2.InnerXml = iInXML
        ' Each detail is one trigger, taken in stored order. It must have triggerid, eventno,
        ' timing, order, source, createddl and usetablelist children, or the Item(0) lookups
        ' return Nothing and raise.
        For Each vTriggerNode As Xml.XmlElement In CType(vXmlDoc2.DocumentElement.GetElementsByTagName("details").Item(0), System.Xml.XmlElement).SelectNodes("detail")
            ' Each trigger gets its own XmlDocument, so every sTriggerXML is a standalone document
            ' with root triggerinfosub. creTableXML_HTML reads these back through
            ' //triggerinfosub.
            vXmlDoc3 = New XmlDocument
            vXmlTrRoot = vXmlDoc3.CreateElement("triggerinfosub")
            vXmlTriggerRootSubHeader = vXmlDoc3.CreateElement("header")
            vXmlTrRoot.AppendChild(vXmlTriggerRootSubHeader)
            vXmlTrTableId = vXmlDoc3.CreateElement("tableid")
            vXmlTrId = vXmlDoc3.CreateElement("triggerid")
            vXmlTrAllTrName = vXmlDoc3.CreateElement("triggername")
            vXmlTrComment = vXmlDoc3.CreateElement("triggercomment")
            vXmlTrEventName = vXmlDoc3.CreateElement("eventname")
            vXmlTrTiming = vXmlDoc3.CreateElement("timing")
            vXmlTrOrder = vXmlDoc3.CreateElement("order")
            vXmlTrSource = vXmlDoc3.CreateElement("source")
            vXmlTrDDL = vXmlDoc3.CreateElement("createddl")
            vUseTablList = vXmlDoc3.CreateElement("usetablelist")
            ' The sub-document header order is tableid, triggerid, triggername, triggercomment,
            ' eventname, timing, order, source, createddl, usetablelist.
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrTableId)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrId)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrAllTrName)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrComment)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrEventName)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrTiming)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrOrder)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrSource)
            vXmlTriggerRootSubHeader.AppendChild(vXmlTrDDL)
            vXmlTriggerRootSubHeader.AppendChild(vUseTablList)
            ' tableid in each sub-document comes from iTableH, not from the stored file.
            vXmlTrTableId.InnerText = modCommon.retUpperLower(iTableH.Item("objid"), iSettings.IdUpperLower)
            vXmlTrId.InnerText = modCommon.retUpperLower(vTriggerNode.SelectNodes("triggerid").Item(0).InnerText, iSettings.IdUpperLower)
            ' The sub-info lookup receives the raw objid and the raw trigger id, not the
            ' case-converted forms.
            vTriggerInfo = pSubInfo.getTriggerInfo(iTableH.Item("objid"), vTriggerNode.SelectNodes("triggerid").Item(0).InnerText)
            ' Name and comment are stored encoded as text, so the sub-document holds them escaped
            ' twice in its serialized form.
            vXmlTrAllTrName.InnerText = WebUtility.HtmlEncode(vTriggerInfo.Name)
            vXmlTrComment.InnerText = WebUtility.HtmlEncode(vTriggerInfo.Comment)
            '20220119
            If vXmlDf_Tr_ID.InnerText = "" Then
                ' defaulttrigger keeps only the first trigger's id after case conversion.
                vXmlDf_Tr_ID.InnerText = modCommon.retUpperLower(vTriggerNode.SelectNodes("triggerid").Item(0).InnerText, iSettings.IdUpperLower)
            End If
            ' eventno must be numeric text, or CInt raises and the whole trigger document fails.
            vXmlTrEventName.InnerText = getEvenName(CInt(vTriggerNode.SelectNodes("eventno").Item(0).InnerText))
            ' timing and order are copied exactly as stored.
            vXmlTrTiming.InnerText = vTriggerNode.SelectNodes("timing").Item(0).InnerText
            vXmlTrOrder.InnerText = vTriggerNode.SelectNodes("order").Item(0).InnerText
            ' The stored source was encoded before being set as InnerText, so InnerText here still
            ' holds the encoded form. Assigning it through InnerXml parses the entities back, so
            ' this element and the DDL element below hold the plain trigger text. sTriggerSrc is
            ' therefore the plain DDL.
            vXmlTrSource.InnerXml = vTriggerNode.SelectNodes("source").Item(0).InnerText
            vXmlTrDDL.InnerXml = vTriggerNode.SelectNodes("createddl").Item(0).InnerText
            ' usetablelist is case-converted as one string.
            vUseTablList.InnerText = modCommon.retUpperLower(vTriggerNode.SelectNodes("usetablelist").Item(0).InnerText, iSettings.IdUpperLower)

            ' The sub-document is completed before it is serialized into sTriggerXML.
            vXmlDoc3.AppendChild(vXmlTrRoot)
            ' ReDim Preserve grows the array by one slot per trigger, so three triggers fill slots
            ' 0 to 2.
            ReDim Preserve vOutTriggerInfo(vOutCnt)
            vOutTriggerInfo(vOutCnt).sTriggerId = vXmlTrId.InnerText
            vOutTriggerInfo(vOutCnt).sTriggerXML = vXmlDoc3.InnerXml
            vOutTriggerInfo(vOutCnt).sTriggerSrc = vXmlTrDDL.InnerText
            vOutCnt = vOutCnt + 1
            ' The summary list gets one detail per trigger, holding eventname and triggerid. It is
            ' built in vXmlDoc and attached to vXmlDetails.
            vXmlDetail = vXmlDoc.CreateElement("detail")
            vXmlEventName = vXmlDoc.CreateElement("eventname")
            vXmlTriggerId = vXmlDoc.CreateElement("triggerid")
            vXmlDetail.AppendChild(vXmlEventName)
            vXmlDetail.AppendChild(vXmlTriggerId)
            ' eventno is converted again for this summary element, which gives the same event name
            ' as in the sub-document.
            vXmlEventName.InnerText = getEvenName(CInt(vTriggerNode.SelectNodes("eventno").Item(0).InnerText))
            vXmlTriggerId.InnerText = modCommon.retUpperLower(vTriggerNode.SelectNodes("triggerid").Item(0).InnerText, iSettings.IdUpperLower)
            vXmlDetails.AppendChild(vXmlDetail)
        Next
        ' oOutXML_sub is assigned before the summary header is built, so it is already set if a
        ' later step raises.
        oOutXML_sub = vOutTriggerInfo

        ' Root and header are created again here, and the ones made before the loop are dropped.
        ' The header elements belong to vXmlDoc and are not yet attached anywhere, so they can be
        ' appended to the new header. vXmlDetails, filled in the loop, is attached below.
        vXmlRoot = vXmlDoc.CreateElement("triggerinfo")
        vXmlHeader = vXmlDoc.CreateElement("header")
        vXmlRoot.AppendChild(vXmlHeader)
        vXmlHeader.AppendChild(vTableId)
        vXmlHeader.AppendChild(vXmlOrgObjId)
        vXmlHeader.AppendChild(vXmlTableName)
        vXmlHeader.AppendChild(vXmlAppVer)
        vXmlHeader.AppendChild(vXmlDeVer)
        vXmlHeader.AppendChild(vXmlTableComment)
        vXmlHeader.AppendChild(vXmlObjTypeNo)
        vXmlHeader.AppendChild(vXmlTag)
        vXmlHeader.AppendChild(vXmlSchemaName)
        vXmlHeader.AppendChild(vXmlDBNumber)
        vXmlHeader.AppendChild(vXmlUrlLinkFlg)
        vXmlHeader.AppendChild(vXmlDf_Tr_ID)
        vXmlHeader.AppendChild(vXmlIndexFg)
        vXmlHeader.AppendChild(vXmlFkeyFg)
        vXmlHeader.AppendChild(vXmlTrFg)

        ' These values are set after the elements were appended, which works because the header
        ' holds references to the same elements.
        vXmlAppVer.InnerText = C_VERSION
        vXmlDeVer.InnerXml = WebUtility.HtmlEncode(iSettings.VersionDisp)
        ' dbnumber uses CInt and raises when DBNumber does not fit in an Integer.
        vXmlDBNumber.InnerText = CInt(iCommonInfo.DBNumber)

        ' details follows header in the summary document.
        vXmlRoot.AppendChild(vXmlDetails)
        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            vXmlUrlLinkFlg.InnerText = "1"
        End If

        ' These header texts are filled in after the elements were attached, which still updates
        ' the tree.
        vTableId.InnerText = modCommon.retUpperLower(iTableH.Item("objid"), iSettings.IdUpperLower)

        vXmlOrgObjId.InnerText = modCommon.retUpperLower(iTableH.Item("orgobjid"), iSettings.IdUpperLower)
        vXmlTableName.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objname"))
        If iTableH.Item("objcomment").Trim = "" Then
            vXmlTableComment.InnerXml = "XXXXXX"
        Else
            vXmlTableComment.InnerXml = WebUtility.HtmlEncode(iTableH.Item("objcomment"))
        End If
        vXmlObjTypeNo.InnerText = iTableH.Item("objtypeno")
        If iTableH.Item("tag").Trim = "" Then
            vXmlTag.InnerText = "XXXXXX"
        Else
            vXmlTag.InnerXml = WebUtility.HtmlEncode(iTableH.Item("tag"))
        End If
        If iTableH.Item("schema").Trim = "" Then
            vXmlSchemaName.InnerText = "XXXXXX"
        Else
            vXmlSchemaName.InnerText = modCommon.retUpperLower(iTableH.Item("schema"), iSettings.IdUpperLower)
        End If
        vXmlIndexFg.InnerText = iTableH.Item("exist_idx")
        vXmlFkeyFg.InnerText = iTableH.Item("exist_fk")
        vXmlTrFg.InnerText = iTableH.Item("exist_tr")

        vXmlDoc.AppendChild(vXmlRoot)

        ' oOutXML holds only the summary document. The per-trigger documents are available only
        ' through oOutXML_sub.
        oOutXML = vXmlDoc.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "create trigger xml(output) exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet

    End Function

    ''' <summary>
    ''' Builds the function/procedure document for output. oSrcHeaderOutXML and oSrcOutXML receive
    ''' the source header and body HTML-encoded, not as plain text.
    ''' </summary>
    Public Function creFuncProcXML_HTML(iInXML As String, iSrcInfo As DataRow, iCommonInfo As typCommonInfo, iSettings As TypSettings, iLogPath As String, ByRef oOutXML As String, ByRef oSrcHeaderOutXML As String, ByRef oSrcOutXML As String) As Boolean
        Dim bRet As Boolean = False
        ' A malformed iInXML, or a missing srcheader, src or usetablelist, raises, is logged, and
        ' returns False. srccomment is read only in the MySQL branch.
        On Error GoTo catch_exception

        ' vXmlDoc2 holds the stored source document, and vXmlDoc holds the output.
        Dim vXmlDoc2 As New XmlDocument
        Dim vXmlDoc As New XmlDocument

        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("srcinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlAppVer As XmlElement = vXmlDoc.CreateElement("appVer")
        Dim vXmlDeVer As XmlElement = vXmlDoc.CreateElement("defineVer")
        Dim vXmlInputSrc As XmlElement = vXmlDoc.CreateElement("inputsrc")
        Dim vXmlDBNumber As XmlElement = vXmlDoc.CreateElement("dbnumber")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDoc.CreateElement("urllinkflg")

        Dim vSrcId As XmlElement = vXmlDoc.CreateElement("srcid")
        Dim vSrcName As XmlElement = vXmlDoc.CreateElement("srcname")
        Dim vSrcComment As XmlElement = vXmlDoc.CreateElement("srccomment")  '20220119
        Dim vObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vObjName As XmlElement = vXmlDoc.CreateElement("objname")
        Dim vTag As XmlElement = vXmlDoc.CreateElement("tag")
        Dim vSchema As XmlElement = vXmlDoc.CreateElement("schema")

        Dim vSrchHeader As XmlElement = vXmlDoc.CreateElement("srcheader")
        Dim vSrc As XmlElement = vXmlDoc.CreateElement("src")
        Dim vUseTablList As XmlElement = vXmlDoc.CreateElement("usetablelist")
        ' vDDL holds the source body, possibly rewritten. vSrcCommnet, vName, vComment and
        ' vDDL_Add feed only the MySQL comment rewrite.
        Dim vDDL As String = ""
        Dim vSrcCommnet As String = ""
        Dim vDDL_Add As String = ""
        Dim vName As String = ""
        Dim vComment As String = ""

        ' iInXML must contain srcinfo/header in the shape that creSrcXML_DATA writes.
        vXmlDoc2.InnerXml = iInXML

        vXmlAppVer.InnerText = C_VERSION
        vXmlDeVer.InnerXml = WebUtility.HtmlEncode(iSettings.VersionDisp)
        vXmlInputSrc.InnerText = iCommonInfo.InputSrc
        vXmlDBNumber.InnerText = CInt(iCommonInfo.DBNumber)
        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            vXmlUrlLinkFlg.InnerText = "1"
        End If


        ' srcid is the case-converted objid from the object list row, not the srcid stored in the
        ' file.
        vSrcId.InnerText = modCommon.retUpperLower(iSrcInfo.Item("objid"), iSettings.IdUpperLower)
        vSrcName.InnerXml = WebUtility.HtmlEncode(iSrcInfo.Item("objname"))
        ' A blank comment, tag or schema is written as the fixed marker text.
        If iSrcInfo.Item("objcomment").Trim = "" Then
            vSrcComment.InnerXml = "XXXXXX"
        Else
            vSrcComment.InnerXml = WebUtility.HtmlEncode(iSrcInfo.Item("objcomment"))
        End If
        vObjTypeNo.InnerText = iSrcInfo.Item("objtypeno")
        ' objname holds the text that getDBObjectName returns for the object type number.
        vObjName.InnerText = getDBObjectName(iSrcInfo.Item("objtypeno"))
        If iSrcInfo.Item("tag").Trim = "" Then
            vTag.InnerText = "XXXXXX"
        Else
            vTag.InnerXml = WebUtility.HtmlEncode(iSrcInfo.Item("tag"))
        End If
        If iSrcInfo.Item("schema").Trim = "" Then
            vSchema.InnerText = "XXXXXX"
        Else
            vSchema.InnerText = modCommon.retUpperLower(iSrcInfo.Item("schema"), iSettings.IdUpperLower)
        End If

        ' The stored srcheader text is plain, so encoding it and storing it as InnerText leaves
        ' the encoded form in both the element and oSrcHeaderOutXML.
        vSrchHeader.InnerText = WebUtility.HtmlEncode(vXmlDoc2.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("srcheader").Item(0).InnerText)
        oSrcHeaderOutXML = vSrchHeader.InnerText
        ' The stored src was written through InnerXml, so InnerText here is the plain source text
        ' that the MySQL branch may edit.
        vDDL = vXmlDoc2.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("src").Item(0).InnerText
        '------------------------------
        ' コメントをコードへ反映(ストアドのみ対象)
        ' 項目編集前後ソース不一致解消用コーディング
        '------------------------------
        If iSettings.Dbtype = EnmDB.MySQL AndAlso iSettings.ColNameToComment = True Then
            ' The COMMENT rewrite below runs only when objid, objname and the stored comment all
            ' differ from each other. The values are compared trimmed and upper-cased. Example:
            ' objid p1, objname Load and an empty stored comment qualify. If objname equals objid,
            ' or the stored comment already equals either of them, the DDL is left as read.
            vSrcCommnet = System.Net.WebUtility.HtmlDecode(vXmlDoc2.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("srccomment").Item(0).InnerText).Trim
            ' vName holds the trimmed objid and vComment the trimmed objname, and vComment is what
            ' goes inside the COMMENT clause.
            vName = iSrcInfo.Item("objid").ToString.Trim
            vComment = iSrcInfo.Item("objname").ToString.Trim
            If vName.ToUpper <> vComment.ToUpper AndAlso vSrcCommnet.ToUpper <> vComment.ToUpper AndAlso vSrcCommnet.ToUpper <> vName.ToUpper Then
                ' IndexOf finds COMMENT anywhere in the upper-cased DDL, including the routine
                ' body or a column name. When it is found, the replace branch runs instead of the
                ' insert.
                If vDDL.ToUpper.IndexOf("COMMENT") < 0 Then
                    vDDL_Add = "    COMMENT '" & vComment & "'" & vbCrLf & "BEGIN"
                    ' No COMMENT clause exists, so one is inserted before the first BEGIN.
                    ' Example: objname Load and a body "... BEGIN" become "...     COMMENT 'Load'"
                    ' followed by CRLF and "BEGIN". Replace with start 1 and count 1 touches only
                    ' the first BEGIN.
                    vDDL = Replace(vDDL, "BEGIN", vDDL_Add, 1, 1)
                Else
                    vDDL_Add = "COMMENT '" & vComment & "'"
                    ' Only the first exact occurrence of COMMENT '<stored comment>' is swapped. If
                    ' the clause in the DDL is spelled differently from the stored comment,
                    ' nothing matches and the DDL is left unchanged.
                    vDDL = Replace(vDDL, "COMMENT '" & vSrcCommnet & "'", vDDL_Add, 1, 1)
                End If
            End If
        End If

        ' The edited DDL is encoded once and stored as text, and oSrcOutXML receives that encoded
        ' text.
        vSrc.InnerText = WebUtility.HtmlEncode(vDDL)
        oSrcOutXML = vSrc.InnerText
        ' usetablelist is case-converted as one string.
        vUseTablList.InnerText = modCommon.retUpperLower(vXmlDoc2.DocumentElement.SelectNodes("//srcinfo").Item(0).SelectNodes("header").Item(0).SelectNodes("usetablelist").Item(0).InnerText, iSettings.IdUpperLower)

        ' Header order is objtypeno, objname, srcid, srcname, appVer, defineVer, inputsrc,
        ' dbnumber, srccomment, tag, schema, srcheader, src, usetablelist, urllinkflg.
        vXmlHeader.AppendChild(vObjTypeNo)
        vXmlHeader.AppendChild(vObjName)
        vXmlHeader.AppendChild(vSrcId)
        vXmlHeader.AppendChild(vSrcName)
        vXmlHeader.AppendChild(vXmlAppVer)
        vXmlHeader.AppendChild(vXmlDeVer)
        vXmlHeader.AppendChild(vXmlInputSrc)
        vXmlHeader.AppendChild(vXmlDBNumber)
        vXmlHeader.AppendChild(vSrcComment)
        vXmlHeader.AppendChild(vTag)
        vXmlHeader.AppendChild(vSchema)

        vXmlHeader.AppendChild(vSrchHeader)
        vXmlHeader.AppendChild(vSrc)
        vXmlHeader.AppendChild(vUseTablList)

        vXmlHeader.AppendChild(vXmlUrlLinkFlg)

        vXmlRoot.AppendChild(vXmlHeader)

        vXmlDoc.AppendChild(vXmlRoot)

        ' oOutXML receives the serialized document, in which srcheader and src hold encoded text.
        oOutXML = vXmlDoc.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "create function/procedure xml(output) exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Builds the code list document: one detail per value of every code definition whose id is not
    ''' blank.
    ''' </summary>
    Public Function creCodeInfoXML_HTML(iSubInfo As clsSubInfo, iCodeTable() As typCodeTable, iSettings As TypSettings, iLogPath As String, ByRef oOutXML As String) As Boolean
        Dim bRet As Boolean = False
        ' An error in any code definition fails the whole call. One example is a matching
        ' typCodeTable whose TableId array is empty.
        On Error GoTo catch_exception

        ' vCodeValueCnt_int is the number of values in the current definition, and
        ' vCodeValueNo_int is the running position within it.
        Dim vCodeValueCnt_int As Long = 0
        Dim vCodeValueNo_int As Long
        Dim vCodeTable As String = ""

        Dim vXmlDoc As New XmlDocument
        ' The code list document has root codeinfo, a header holding urllinkflg and appVer, and
        ' one details list.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("codeinfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlAppVer As XmlElement = vXmlDoc.CreateElement("appVer")
        Dim vXmlUrlLinkFlg As XmlElement = vXmlDoc.CreateElement("urllinkflg")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlCodeId As XmlElement = vXmlDoc.CreateElement("codeid")
        Dim vXmlCodeName As XmlElement = vXmlDoc.CreateElement("codename")
        Dim vXmlColCount As XmlElement = vXmlDoc.CreateElement("colcnt")
        Dim vXmlTableList As XmlElement = vXmlDoc.CreateElement("tablelist")
        Dim vXmlNo As XmlElement = vXmlDoc.CreateElement("no")
        Dim vXmlCodeValue As XmlElement = vXmlDoc.CreateElement("value")
        Dim vXmlCodeValueName As XmlElement = vXmlDoc.CreateElement("valuename")

        ' 20210412 コマンドライン引数確認
        If pCommandLineArg = "taltetradatabasedefine6789" Then
            vXmlUrlLinkFlg.InnerText = "0"
        Else
            vXmlUrlLinkFlg.InnerText = "1"
        End If
        vXmlAppVer.InnerText = C_VERSION

        ' The header holds urllinkflg before appVer.
        vXmlHeader.AppendChild(vXmlUrlLinkFlg)
        vXmlHeader.AppendChild(vXmlAppVer)

        ' コード定義を取り出し
        For Each CodeInfo As clsSubInfo.CodeCsvCols In iSubInfo.dCodeCsv
            ' コード定義ID
            If CodeInfo.Id.Trim <> "" Then

                ' コード定義の各値の数
                vCodeValueCnt_int = CodeInfo.Values.Length
                ' no numbers each value of a code from 1, and colcnt is the total value count. A
                ' code with values A, B and C gives three details, no 1 to 3, each with colcnt 3.
                ' A code with no values gives no detail.
                vCodeValueNo_int = 1
                ' コード定義の値を取り出し
                For Each vCode As clsSubInfo.CodeCsvValueCols In CodeInfo.Values
                    ' Every value gets its own detail with the code id, code name, value count,
                    ' table list, position, value and value name.
                    vXmlDetail = vXmlDoc.CreateElement("detail")
                    vXmlCodeId = vXmlDoc.CreateElement("codeid")
                    vXmlCodeName = vXmlDoc.CreateElement("codename")
                    vXmlColCount = vXmlDoc.CreateElement("colcnt")
                    vXmlTableList = vXmlDoc.CreateElement("tablelist")
                    vXmlNo = vXmlDoc.CreateElement("no")
                    vXmlCodeValue = vXmlDoc.CreateElement("value")
                    vXmlCodeValueName = vXmlDoc.CreateElement("valuename")

                    vXmlDetail.AppendChild(vXmlCodeId)
                    vXmlDetail.AppendChild(vXmlCodeName)
                    vXmlDetail.AppendChild(vXmlColCount)
                    vXmlDetail.AppendChild(vXmlTableList)
                    vXmlDetail.AppendChild(vXmlNo)
                    vXmlDetail.AppendChild(vXmlCodeValue)
                    vXmlDetail.AppendChild(vXmlCodeValueName)

                    ' codeid and value are plain text. codename and valuename use the
                    ' encode-then-InnerXml round trip, so their text is the original.
                    vXmlCodeId.InnerText = CodeInfo.Id
                    vXmlCodeName.InnerXml = WebUtility.HtmlEncode(CodeInfo.Name)
                    vXmlColCount.InnerText = vCodeValueCnt_int.ToString
                    vXmlNo.InnerText = vCodeValueNo_int.ToString
                    vXmlCodeValue.InnerText = vCode.Value
                    vXmlCodeValueName.InnerXml = WebUtility.HtmlEncode(vCode.ValueName)

                    ' The table list is rebuilt from scratch for every value, so all values of one
                    ' code carry the same list.
                    vCodeTable = ""
                    ' コード定義の使用されているテーブルを作成
                    For Each code As typCodeTable In iCodeTable
                        ' The first typCodeTable with exactly this CodeId supplies the list, and
                        ' element 0 of its TableId is read without a check. Example: TableId
                        ' holding T1, T2 and T3 gives T1,T2,T3, and no match leaves the list
                        ' empty.
                        If code.CodeId = CodeInfo.Id Then
                            vCodeTable = code.TableId(0)
                            For vCnt As Long = 1 To UBound(code.TableId)
                                vCodeTable = vCodeTable & "," & code.TableId(vCnt)
                            Next
                            Exit For
                        End If
                    Next
                    vXmlTableList.InnerText = vCodeTable

                    vXmlDetails.AppendChild(vXmlDetail)
                    ' The position advances after each value, so the next value is numbered one
                    ' higher.
                    vCodeValueNo_int = vCodeValueNo_int + 1
                Next
            End If
        Next

        ' header comes before details under codeinfo.
        vXmlRoot.AppendChild(vXmlHeader)
        vXmlRoot.AppendChild(vXmlDetails)

        vXmlDoc.AppendChild(vXmlRoot)

        oOutXML = vXmlDoc.InnerXml

        Return True
catch_exception:
        Call writeLog(iLogPath, "create code info xml(output) exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet

    End Function

    ''' <summary>
    ''' Applies the XSLT text to the XML text and returns the transform result as a string; returns
    ''' False after logging when loading or transforming raises.
    ''' </summary>
    Public Function creXML2HTML(iXML As String, iXSLT As String, iSettings As TypSettings, iLogPath As String,
                                ByRef oHTMLDoc As String) As Boolean
        Dim bRet As Boolean = False
        ' Load or Transform errors, including a malformed stylesheet or a malformed XML document,
        ' are logged, and the function returns False with oHTMLDoc unchanged.
        On Error GoTo catch_exception

        ' Both inputs are turned into UTF-8 bytes, and the transform output is read back as UTF-8.
        ' The stylesheet's declared output encoding must therefore be UTF-8, or non-ASCII text in
        ' oHTMLDoc is decoded wrongly.
        Dim vEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("UTF-8")

        ' XSLT読み込み
        Dim vXsltStream = New IO.MemoryStream(vEncoding.GetBytes(iXSLT))

        ' XML読み込み
        Dim vXmlStream = New IO.MemoryStream(vEncoding.GetBytes(iXML))

        ' XslCompiledTransform を使用してXMLをHTML変換
        Dim vTransformStream = New IO.MemoryStream
        Dim vXslCompObj As XslCompiledTransform = New XslCompiledTransform

        ' The stylesheet is compiled on every call, and the transform gets no argument list.
        vXslCompObj.Load(New Xml.XmlTextReader(vXsltStream))
        ' The XML input is read through XmlReader.Create over the memory stream, and the transform
        ' writes its output into vTransformStream.
        vXslCompObj.Transform(System.Xml.XmlReader.Create(vXmlStream), Nothing, vTransformStream)

        ' The whole output stream is decoded as UTF-8 into oHTMLDoc.
        oHTMLDoc = vEncoding.GetString(vTransformStream.ToArray())
        ' bRet becomes True only after oHTMLDoc has been set.
        bRet = True

        If iSettings.OutEXCEL Then
        End If

        Return bRet

catch_exception:

        Call writeLog(iLogPath, "xml to html exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Reads a stored XML file by object type and id and returns its text.
    ''' </summary>
    Public Function loadFileXML(iDBObjectType As EnmDBObjectType, iObjectId As String, iLogPath As String,
                                ByRef oObjectXML As String) As Boolean
        Dim bRet As Boolean = False
        ' A file that exists but fails to parse is logged together with the object type number and
        ' the id.
        On Error GoTo catch_exception

        ' vFileName stays empty only for an unhandled type, and then the Throw fires before it is
        ' used.
        Dim vFileName = ""

        Dim vXmlDoc As New XmlDocument

        Select Case iDBObjectType
            Case EnmDBObjectType.Common
                ' Every path here is prefixed with pCurrentPath, while the writers save to
                ' .\..\output relative to the process's current directory. Both refer to the same
                ' files only when those two locations agree.
                vFileName = pCurrentPath + ".\..\output\commonxml\commoninfo.xml"
            Case EnmDBObjectType.Table
                ' Ids are upper-cased the same way the writers do it, so a lookup with any case of
                ' the id builds the name they saved under.
                vFileName = pCurrentPath + ".\..\output\tablexml\" & iObjectId.ToUpper & ".xml"
            Case EnmDBObjectType.Index
                vFileName = pCurrentPath + ".\..\output\indexxml\" & iObjectId.ToUpper & ".xml"
            Case EnmDBObjectType.View
                vFileName = pCurrentPath + ".\..\output\viewxml\" & iObjectId.ToUpper & ".xml"
            Case EnmDBObjectType.ForeignKey
                vFileName = pCurrentPath + ".\..\output\foreignkeyxml\" & iObjectId.ToUpper & ".xml"
            Case EnmDBObjectType.Trigger
                vFileName = pCurrentPath + ".\..\output\triggerxml\" & iObjectId.ToUpper & ".xml"
            Case EnmDBObjectType.Func, EnmDBObjectType.Proc, EnmDBObjectType.Package
                vFileName = pCurrentPath + ".\..\output\srcxml\" & iObjectId.ToUpper & ".xml"
            Case Else
                ' An unhandled object type raises here and is logged like any other failure.
                Throw New Exception(C_EXCEPTION_MSG_TYPE_EXIST)
        End Select

        ' A missing file returns False without a log entry. Only real failures below are logged.
        If System.IO.File.Exists(vFileName) = False Then

            Return bRet

        Else
            ' Load parses the file, and a malformed file raises and is logged below.
            vXmlDoc.Load(vFileName)
        End If

        ' oObjectXML is set only on success. When the file is missing it keeps its incoming value.
        oObjectXML = vXmlDoc.InnerXml

        bRet = True
        Return bRet

catch_exception:

        Call writeLog(iLogPath, "load xml exception : " & CStr(iDBObjectType) & ", " & iObjectId & " : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function
    ''' <summary>
    ''' Saves the database summary and object list as commonxml\commoninfo.xml, replacing any
    ''' earlier file.
    ''' </summary>
    Public Function creCommonXML_DATA(iSettings As TypSettings, iDBNumber As String, iDBTypeName As String, iDBVersion As String, iDBDistinguish As String, iObjectList As DataTable, iLogPath As String) As Boolean
        Dim bRet As Boolean = False
        ' An error in any row fails the whole file, which is then not written.
        On Error GoTo catch_exception

        Dim vXmlDoc As New XmlDocument
        ' The root commoninfo has a header with six database values and a details list of objects.
        ' getCommonXML reads the same element names.
        Dim vXmlRoot As XmlElement = vXmlDoc.CreateElement("commoninfo")
        Dim vXmlHeader As XmlElement = vXmlDoc.CreateElement("header")
        Dim vXmlInputSrc As XmlElement = vXmlDoc.CreateElement("inputsrc")
        Dim vXmlDbNumber As XmlElement = vXmlDoc.CreateElement("dbnumber")
        Dim vXmlDbTypeName As XmlElement = vXmlDoc.CreateElement("dbtypename")
        Dim vXmlDbVersion As XmlElement = vXmlDoc.CreateElement("dbversion")
        Dim vXmlDbDistinguish As XmlElement = vXmlDoc.CreateElement("dbdistinguish")
        Dim vXmlDbName As XmlElement = vXmlDoc.CreateElement("dbname")
        Dim vXmlDetails As XmlElement = vXmlDoc.CreateElement("details")
        Dim vXmlDetail As XmlElement = vXmlDoc.CreateElement("detail")
        Dim vXmlObjId As XmlElement = vXmlDoc.CreateElement("objid")
        Dim vXmlObjName As XmlElement = vXmlDoc.CreateElement("objname")
        Dim vXmlObjComment As XmlElement = vXmlDoc.CreateElement("objcomment")
        Dim vXmlCreDDL As XmlElement = vXmlDoc.CreateElement("createddl") '20220119
        Dim vXmlObjTypeNo As XmlElement = vXmlDoc.CreateElement("objtypeno")
        Dim vXmlTag As XmlElement = vXmlDoc.CreateElement("tag")
        Dim vXmlSchema As XmlElement = vXmlDoc.CreateElement("schema")
        Dim vXmlPKeyId As XmlElement = vXmlDoc.CreateElement("primarykeyid")
        Dim vXmlAddTblFlg As XmlElement = vXmlDoc.CreateElement("addtableflg")

        Dim vXmlOrgObjId As XmlElement = vXmlDoc.CreateElement("orgobjid")
        Dim vXmlIndexFg As XmlElement = vXmlDoc.CreateElement("exist_idx")
        Dim vXmlFkeyFg As XmlElement = vXmlDoc.CreateElement("exist_fk")
        Dim vXmlTrFg As XmlElement = vXmlDoc.CreateElement("exist_tr")

        vXmlRoot.AppendChild(vXmlHeader)
        vXmlHeader.AppendChild(vXmlInputSrc)
        vXmlHeader.AppendChild(vXmlDbNumber)
        vXmlHeader.AppendChild(vXmlDbTypeName)
        vXmlHeader.AppendChild(vXmlDbVersion)
        vXmlHeader.AppendChild(vXmlDbDistinguish)
        vXmlHeader.AppendChild(vXmlDbName)

        vXmlRoot.AppendChild(vXmlDetails)

        ' inputsrc holds whatever getInputSrc returns for the database type, and getCommonXML
        ' later converts it with CInt.
        vXmlInputSrc.InnerText = getInputSrc(iSettings.Dbtype)
        vXmlDbNumber.InnerText = iDBNumber
        vXmlDbTypeName.InnerText = iDBTypeName
        vXmlDbVersion.InnerText = iDBVersion
        vXmlDbDistinguish.InnerText = iDBDistinguish
        vXmlDbName.InnerText = iSettings.Dbname

        ' Rows are visited in the object list's order, which becomes the order of the saved
        ' details.
        Dim vEnum As IEnumerator = iObjectList.Rows.GetEnumerator
        Do While vEnum.MoveNext = True
            ' Current is converted to DataRow, and the row must contain every column read below.
            Dim vR As DataRow = vEnum.Current
            ' View, materialized view and their synonyms are left out unless TargetView is set;
            ' every other object type is always listed.
            If iSettings.TargetView OrElse Not (vR.Item("objtypeno") = EnmDBObjectType.View Or
                vR.Item("objtypeno") = EnmDBObjectType.MView Or
                vR.Item("objtypeno") = EnmDBObjectType.ViewSyn Or
                vR.Item("objtypeno") = EnmDBObjectType.MViewSyn) Then
                ' Each listed object gets a fresh detail and fresh children.
                vXmlDetail = vXmlDoc.CreateElement("detail")
                vXmlObjId = vXmlDoc.CreateElement("objid")
                vXmlObjName = vXmlDoc.CreateElement("objname")
                vXmlObjComment = vXmlDoc.CreateElement("objcomment")
                vXmlCreDDL = vXmlDoc.CreateElement("createddl") '20220119
                vXmlObjTypeNo = vXmlDoc.CreateElement("objtypeno")
                vXmlTag = vXmlDoc.CreateElement("tag")
                vXmlSchema = vXmlDoc.CreateElement("schema")
                vXmlPKeyId = vXmlDoc.CreateElement("primarykeyid")
                vXmlAddTblFlg = vXmlDoc.CreateElement("addtableflg")
                vXmlOrgObjId = vXmlDoc.CreateElement("orgobjid")
                vXmlIndexFg = vXmlDoc.CreateElement("exist_idx")
                vXmlFkeyFg = vXmlDoc.CreateElement("exist_fk")
                vXmlTrFg = vXmlDoc.CreateElement("exist_tr")

                ' Detail order is objid, objname, objcomment, createddl, tag, objtypeno, schema,
                ' primarykeyid, addtableflg, orgobjid, exist_idx, exist_fk, exist_tr.
                vXmlDetail.AppendChild(vXmlObjId)
                vXmlDetail.AppendChild(vXmlObjName)
                vXmlDetail.AppendChild(vXmlObjComment)
                vXmlDetail.AppendChild(vXmlCreDDL)
                vXmlDetail.AppendChild(vXmlTag)
                vXmlDetail.AppendChild(vXmlObjTypeNo)
                vXmlDetail.AppendChild(vXmlSchema)
                vXmlDetail.AppendChild(vXmlPKeyId)
                vXmlDetail.AppendChild(vXmlAddTblFlg)
                vXmlDetail.AppendChild(vXmlOrgObjId)
                vXmlDetail.AppendChild(vXmlIndexFg)
                vXmlDetail.AppendChild(vXmlFkeyFg)
                vXmlDetail.AppendChild(vXmlTrFg)

                vXmlObjId.InnerXml = vR.Item("objid")
                ' objname, objcomment, createddl and tag use the encode-then-InnerXml round trip,
                ' so the saved text is the original. getCommonXML applies HtmlDecode when it reads
                ' them back.
                vXmlObjName.InnerXml = WebUtility.HtmlEncode(vR.Item("objname"))
                vXmlObjComment.InnerXml = WebUtility.HtmlEncode(vR.Item("objcomment"))
                vXmlCreDDL.InnerXml = WebUtility.HtmlEncode(vR.Item("createddl")) '20220119
                vXmlObjTypeNo.InnerText = vR.Item("objtypeno")
                vXmlTag.InnerXml = WebUtility.HtmlEncode(vR.Item("tag"))
                ' The remaining values are plain text set through InnerText.
                vXmlSchema.InnerText = vR.Item("schema")
                vXmlPKeyId.InnerText = vR.Item("primarykeyid")
                vXmlAddTblFlg.InnerText = vR.Item("addtableflg")
                vXmlOrgObjId.InnerText = vR.Item("orgobjid")
                vXmlIndexFg.InnerText = vR.Item("exist_idx")
                vXmlFkeyFg.InnerText = vR.Item("exist_fk")
                vXmlTrFg.InnerText = vR.Item("exist_tr")
                vXmlDetails.AppendChild(vXmlDetail)
            End If
        Loop
        If TypeOf (vEnum) Is IDisposable Then
            TryCast(vEnum, IDisposable).Dispose()
        End If

        vXmlDoc.AppendChild(vXmlRoot)

        ' The file is saved to commoninfo.xml relative to the current directory and replaces any
        ' earlier copy. The commonxml folder must already exist.
        vXmlDoc.Save(".\..\output\commonxml\commoninfo.xml")

        Return True
catch_exception:
        Call writeLog(iLogPath, "create common xml for file exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Rebuilds typCommonInfo, including the object list DataTable, from the common XML text.
    ''' </summary>
    Public Function getCommonXML(iCommonXML As String, iLogPath As String, ByRef oCommonInfo As typCommonInfo) As Boolean
        Dim bRet As Boolean = False
        ' Any missing element, or a non-numeric inputsrc or dbnumber, fails the call, is logged,
        ' and leaves oCommonInfo untouched.
        On Error GoTo catch_exception

        Dim vTypSettings As TypSettings
        ' A default TypSettings instance is made only to construct the typCommonInfo.
        vTypSettings = New TypSettings
        Dim vTypCommon As typCommonInfo = New typCommonInfo(vTypSettings)
        ' vObjList starts with the column layout from modGetData.getInitTableList, and each detail
        ' adds one row to it.
        Dim vObjList As DataTable = modGetData.getInitTableList

        Dim vXmlInputSrc As XmlNode
        Dim vXmlDbNumber As XmlNode
        Dim vXmlDbTypeName As XmlNode
        Dim vXmlDbVersion As XmlNode
        Dim vXmlDbDistinguish As XmlNode
        Dim vXmlDbName As XmlNode

        Dim vXmlDoc As New XmlDocument
        Dim vR As DataRow

        ' iCommonXML must be well-formed and contain a commoninfo element.
        vXmlDoc.InnerXml = iCommonXML

        Dim vXmlRoot As XmlElement
        Dim vXmlHeader As XmlElement
        Dim vXmlDetails As XmlElement
        Dim vXmlDetail As XmlElement

        vXmlRoot = vXmlDoc.DocumentElement.SelectNodes("//commoninfo").Item(0)

        vXmlHeader = vXmlRoot.SelectNodes("header").Item(0)

        ' A missing header value leaves its variable as Nothing, and reading its InnerText further
        ' down then raises.
        vXmlInputSrc = vXmlHeader.SelectNodes("inputsrc").Item(0)
        vXmlDbNumber = vXmlHeader.SelectNodes("dbnumber").Item(0)
        vXmlDbTypeName = vXmlHeader.SelectNodes("dbtypename").Item(0)
        vXmlDbVersion = vXmlHeader.SelectNodes("dbversion").Item(0)
        vXmlDbDistinguish = vXmlHeader.SelectNodes("dbdistinguish").Item(0)
        vXmlDbName = vXmlHeader.SelectNodes("dbname").Item(0)

        ' A missing details element raises as soon as SelectNodes is called on Nothing.
        vXmlDetails = vXmlRoot.SelectNodes("details").Item(0)


        For Each vXmlDetail In vXmlDetails.SelectNodes("detail")
            ' Each detail must contain all thirteen children. A missing one makes Item(0) return
            ' Nothing, and InnerText then raises.
            vR = vObjList.NewRow
            ' objid is copied without decoding or trimming.
            vR.Item("objid") = vXmlDetail.SelectNodes("objid").Item(0).InnerText
            ' objname, objcomment and createddl are decoded and trimmed. tag is decoded but not
            ' trimmed, and the other fields are copied as stored.
            vR.Item("objname") = WebUtility.HtmlDecode(vXmlDetail.SelectNodes("objname").Item(0).InnerText.Trim)
            vR.Item("objcomment") = WebUtility.HtmlDecode(vXmlDetail.SelectNodes("objcomment").Item(0).InnerText.Trim)
            vR.Item("createddl") = WebUtility.HtmlDecode(vXmlDetail.SelectNodes("createddl").Item(0).InnerText.Trim) '20220119
            vR.Item("tag") = WebUtility.HtmlDecode(vXmlDetail.SelectNodes("tag").Item(0).InnerText)
            ' objtypeno through exist_tr are copied as stored text.
            vR.Item("objtypeno") = vXmlDetail.SelectNodes("objtypeno").Item(0).InnerText
            vR.Item("schema") = vXmlDetail.SelectNodes("schema").Item(0).InnerText
            vR.Item("primarykeyid") = vXmlDetail.SelectNodes("primarykeyid").Item(0).InnerText
            vR.Item("addtableflg") = vXmlDetail.SelectNodes("addtableflg").Item(0).InnerText
            vR.Item("orgobjid") = vXmlDetail.SelectNodes("orgobjid").Item(0).InnerText
            vR.Item("exist_idx") = vXmlDetail.SelectNodes("exist_idx").Item(0).InnerText
            vR.Item("exist_fk") = vXmlDetail.SelectNodes("exist_fk").Item(0).InnerText
            vR.Item("exist_tr") = vXmlDetail.SelectNodes("exist_tr").Item(0).InnerText
            ' Rows are added in document order, so the list keeps the order in which it was saved.
            vObjList.Rows.Add(vR)
        Next

        ' inputsrc and dbnumber must be numeric text, or CInt raises and nothing is returned.
        vTypCommon.InputSrc = CInt(vXmlInputSrc.InnerText.Trim)
        vTypCommon.DBNumber = CInt(vXmlDbNumber.InnerText.Trim)
        ' DBTypeName, DBVersion and DBName are trimmed.
        vTypCommon.DBTypeName = vXmlDbTypeName.InnerText.Trim
        vTypCommon.DBVersion = vXmlDbVersion.InnerText.Trim
        ' Only the text 1 marks the database as distinguishing; anything else is False.
        If vXmlDbDistinguish.InnerText.Trim = "1" Then
            vTypCommon.DBDistinguish = True
        Else
            vTypCommon.DBDistinguish = False
        End If
        vTypCommon.DBName = vXmlDbName.InnerText.Trim
        ' The rebuilt DataTable becomes the result's object list.
        vTypCommon.ObjectList = vObjList

        ' oCommonInfo is assigned only after every field has been filled.
        oCommonInfo = vTypCommon

        Return True

catch_exception:

        Call writeLog(iLogPath, "common xml exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Builds the table list document for output, from table objects only.
    ''' </summary>
    Public Function creTableListXML(iSettings As TypSettings, iTableList As DataTable, iOutType As EnmOutType, iLogPath As String, ByRef oTableListXML As String) As Boolean
        Dim bRet As Boolean = False
        ' A row missing objtypeno, objid, objname, objcomment or tag raises, and the function
        ' returns False after logging.
        On Error GoTo catch_exception

        ' XMLオブジェクトの生成
        Dim xmlD As XmlDocument = New XmlDocument
        ' The root tbllist holds an empty tblheader and a tbldetails list.
        Dim xmlRoot As XmlElement = xmlD.CreateElement("tbllist")
        Dim xmlHeader As XmlElement = xmlD.CreateElement("tblheader")
        Dim xmlDetails As XmlElement = xmlD.CreateElement("tbldetails")
        Dim xmlDetail As XmlElement = xmlD.CreateElement("tbldetail")
        Dim xmlNo As XmlElement = xmlD.CreateElement("tblno")
        Dim xmlName As XmlElement = xmlD.CreateElement("tblname")
        Dim xmlId As XmlElement = xmlD.CreateElement("tblid")
        Dim xmlComment As XmlElement = xmlD.CreateElement("tblexplain")
        Dim xmlObjTypeNo As XmlElement = xmlD.CreateElement("objtypeno")
        Dim xmlTag As XmlElement = xmlD.CreateElement("tbltag")

        Dim vTbl_Cnt As Long = 0

        xmlRoot.AppendChild(xmlHeader)
        xmlRoot.AppendChild(xmlDetails)

        ' Rows are walked in the table list's order.
        Dim vEmum As IEnumerator = iTableList.Rows.GetEnumerator
        Do While vEmum.MoveNext = True
            Dim vR As DataRow = vEmum.Current
            ' Non-table rows are skipped before counting, so tblno numbers the tables alone. Rows
            ' Table, View, Table give tblno 1 and 2.
            If vR.Item("objtypeno") <> EnmDBObjectType.Table Then
                Continue Do
            End If
            vTbl_Cnt = vTbl_Cnt + 1

            ' Fresh elements are created for each table.
            xmlDetail = xmlD.CreateElement("tbldetail")
            xmlNo = xmlD.CreateElement("tblno")
            xmlId = xmlD.CreateElement("tblid")
            xmlName = xmlD.CreateElement("tblname")
            xmlComment = xmlD.CreateElement("tblexplain")
            xmlObjTypeNo = xmlD.CreateElement("objtypeno")
            xmlTag = xmlD.CreateElement("tbltag")

            ' Detail order is tblno, tblid, tblname, tblexplain, objtypeno, tbltag.
            xmlDetail.AppendChild(xmlNo)
            xmlDetail.AppendChild(xmlId)
            xmlDetail.AppendChild(xmlName)
            xmlDetail.AppendChild(xmlComment)
            xmlDetail.AppendChild(xmlObjTypeNo)
            xmlDetail.AppendChild(xmlTag)
            xmlDetails.AppendChild(xmlDetail)

            xmlNo.InnerText = vTbl_Cnt.ToString
            ' The id is case-converted. name, comment and tag are encoded into InnerXml so that
            ' their text stays the original.
            xmlId.InnerText = modCommon.retUpperLower(vR.Item("objid").ToString, iSettings.IdUpperLower)
            xmlName.InnerXml = WebUtility.HtmlEncode(vR.Item("objname"))
            xmlComment.InnerXml = WebUtility.HtmlEncode(vR.Item("objcomment"))
            xmlObjTypeNo.InnerText = vR.Item("objtypeno")
            xmlTag.InnerXml = WebUtility.HtmlEncode(vR.Item("tag"))

        Loop

        If TypeOf (vEmum) Is IDisposable Then
            TryCast(vEmum, IDisposable).Dispose()
        End If

        xmlD.AppendChild(xmlRoot)

        ' The result is returned as a string, and nothing is saved.
        oTableListXML = xmlD.InnerXml

        Return True

catch_exception:
        Call writeLog(iLogPath, "table list create xml exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Turns a stored table XML back into a column DataTable, with names and comments resolved by
    ''' the current settings.
    ''' </summary>
    Public Function getTableDataTable(iSettings As TypSettings, iTableXML As String, iLogPath As String, ByRef oTableRec As DataTable) As Boolean
        Dim bRet As Boolean = False
        ' A missing tableinfo, header or details element, or a missing child in any detail, raises
        ' and leaves oTableRec unchanged.
        On Error GoTo catch_exception

        Dim xmlD_Table As New XmlDocument
        Dim vXmlHeader As XmlElement
        Dim vXmlDetails As XmlElement
        Dim vXmlDetail As XmlNodeList


        xmlD_Table.InnerXml = iTableXML

        ' The document must contain a tableinfo element, which is cast to XmlElement.
        Dim xmlRoot As XmlElement = CType(xmlD_Table.DocumentElement.SelectNodes("//tableinfo").Item(0), System.Xml.XmlElement)
        vXmlHeader = xmlRoot.SelectNodes("header").Item(0)
        vXmlDetails = xmlRoot.SelectNodes("details").Item(0)
        vXmlDetail = vXmlDetails.SelectNodes("detail")

        ' The raw tableid from the file is the key for the sub-info lookup below.
        Dim vTableId As String = vXmlHeader.SelectNodes("tableid").Item(0).InnerText
        Dim vName As String = ""
        Dim vComment As String = ""
        Dim vColInfo As clsSubInfo.TableColCsvCols
        Dim vOrgXmlColCnt As Long = 0
        ' vTbl takes its columns from modGetData.getInitTableData. It must include no, id, name,
        ' comment, type, pk, null, code, defval, seqopt and join.
        Dim vTbl As DataTable = modGetData.getInitTableData

        Dim vRMake As DataRow

        ' When there are no detail elements, the empty table with the right columns is returned.
        If vXmlDetail.Count <> 0 Then

            Dim venumD As IEnumerator = vXmlDetail.GetEnumerator
            Do While venumD.MoveNext = True
                ' The item is typed Object, so the SelectNodes calls on it are late-bound.
                Dim vXmlDetailItem As Object = venumD.Current

                ' no is renumbered 1 to n in document order; the stored no values are ignored.
                vOrgXmlColCnt = vOrgXmlColCnt + 1

                vRMake = vTbl.NewRow
                vRMake.Item("no") = vOrgXmlColCnt.ToString
                ' id is copied unchanged.
                vRMake.Item("id") = vXmlDetailItem.SelectNodes("id").item(0).InnerText
                ' name is decoded and then trimmed, while comment is decoded but not trimmed.
                vName = System.Net.WebUtility.HtmlDecode(vXmlDetailItem.SelectNodes("name").item(0).InnerText).Trim
                vComment = System.Net.WebUtility.HtmlDecode(vXmlDetailItem.SelectNodes("comment").item(0).InnerText)

                vColInfo = pSubInfo.getColInfo(vTableId, vRMake.Item("id"))
                ' A CSV name overrides everything and brings the CSV comment with it. Otherwise,
                ' with ColComentToName set, the comment becomes the name (the id when the comment
                ' is empty) and the comment is cleared. Without that setting, name and comment
                ' stay as stored, and a blank name falls back to the id.
                If vColInfo.Name = "" Then
                    If iSettings.ColComentToName Then
                        'コメント項目からのコード定義をしない場合、名称をidに設定
                        If vComment = "" Then
                            vRMake.Item("name") = vRMake.Item("id")
                        Else
                            vRMake.Item("name") = vComment
                        End If
                        vRMake.Item("comment") = ""
                    Else
                        vRMake.Item("name") = vName
                        vRMake.Item("comment") = vComment
                        If vRMake.Item("name").Trim = "" Then
                            vRMake.Item("name") = vRMake.Item("id")
                        End If
                    End If
                Else
                    vRMake.Item("name") = vColInfo.Name
                    vRMake.Item("comment") = vColInfo.Comment
                End If

                ' type, pk, null and seqopt are copied as stored, while defval is decoded.
                vRMake.Item("type") = vXmlDetailItem.SelectNodes("type").item(0).InnerText

                vRMake.Item("pk") = vXmlDetailItem.SelectNodes("pk").item(0).InnerText

                vRMake.Item("null") = vXmlDetailItem.SelectNodes("null").item(0).InnerText
                ' code and join always start empty here.
                vRMake.Item("code") = ""
                vRMake.Item("defval") = System.Net.WebUtility.HtmlDecode(vXmlDetailItem.SelectNodes("defval").item(0).InnerText)
                vRMake.Item("seqopt") = vXmlDetailItem.SelectNodes("seqopt").item(0).InnerText
                vRMake.Item("join") = ""
                ' Rows are added in document order.
                vTbl.Rows.Add(vRMake)

            Loop
            If TypeOf (venumD) Is IDisposable Then
                TryCast(venumD, IDisposable).Dispose()
            End If
        End If

        ' oTableRec is assigned only when every detail succeeded.
        oTableRec = vTbl
        Return True
catch_exception:

        Call writeLog(iLogPath, "table info  xml > data exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        Return bRet
    End Function

    ''' <summary>
    ''' Loads every stored view into a collection holding viewid, viewname, objtypeno, viewformula
    ''' and usetablelist.
    ''' </summary>
    Public Function GetViewInfoALL(iLogPath As String) As VB.Collection()

        ' Failures in this function, such as a view file without viewid or usetablelist, jump to
        ' the handler below.
        On Error GoTo catch_exception

        ' vView_CNT is the next slot to fill, and it ends equal to the number of views loaded.
        Dim vView_CNT As Long = 0
        Dim vWK_ViewXML As String = ""
        ' One XmlDocument is refilled for each file.
        Dim vXmlDoc As New XmlDocument
        Dim vFileName As String = ""
        Dim vItem As VB.Collection
        ' The array starts with one empty slot. If no view file loads, it is returned as a single
        ' Nothing, which creTableXML_HTML treats as the end of the list.
        Dim vViewItemList() As VB.Collection = System.Array.CreateInstance(GetType(VB.Collection), 1)

        Dim vXmlRoot As System.Xml.XmlNode
        Dim vXmlHeader As System.Xml.XmlNode
        Dim vXmlId As System.Xml.XmlNode
        Dim vXmlName As System.Xml.XmlNode
        Dim vXmlObjTypeNo As System.Xml.XmlNode
        Dim vXmlFormula As System.Xml.XmlNode
        Dim vXmlUseTablist As System.Xml.XmlNode
        ' Every file in viewxml is visited, and each name is upper-cased and reloaded through
        ' loadFileXML with .xml appended. A missing folder raises and returns Nothing.
        Dim vAll_VW As String() = System.IO.Directory.GetFiles(pCurrentPath + ".\..\output\viewxml\") '20220921
        ' Directory.GetFiles returns every file in the folder, whatever its extension.
        For Each vFileName In vAll_VW
            ' When loadFileXML cannot read a file it returns False, and that file is skipped
            ' without using a slot. loadFileXML logs a parse failure itself, and the loop carries
            ' on.
            If loadFileXML(EnmDBObjectType.View, System.IO.Path.GetFileNameWithoutExtension(vFileName).ToUpper, iLogPath, vWK_ViewXML) = True Then
                ' The loaded text replaces the previous file's content in the shared document.
                vXmlDoc.InnerXml = vWK_ViewXML

                vXmlRoot = vXmlDoc.DocumentElement.SelectNodes("//viewinfo").Item(0)
                ' A path starting with // searches the whole document from the root, whatever node
                ' SelectNodes is called on. The header, id, name, type, formula and table list
                ' found are the first of each anywhere in the file.
                vXmlHeader = CType(vXmlRoot, System.Xml.XmlElement).SelectNodes("//header").Item(0)
                vXmlId = vXmlHeader.SelectNodes("//viewid").Item(0)
                vXmlName = vXmlHeader.SelectNodes("//viewname").Item(0)
                vXmlObjTypeNo = vXmlHeader.SelectNodes("//objtypeno").Item(0)
                vXmlFormula = vXmlHeader.SelectNodes("//viewformula").Item(0)
                vXmlUseTablist = vXmlHeader.SelectNodes("//usetablelist").Item(0)
                ' Each view gets a new collection keyed viewid, viewname, objtypeno, viewformula
                ' and usetablelist.
                vItem = New VB.Collection
                vItem.Add(vXmlId.InnerText, "viewid")
                vItem.Add(WebUtility.HtmlDecode(vXmlName.InnerText), "viewname")
                vItem.Add(vXmlObjTypeNo.InnerText, "objtypeno")
                vItem.Add(WebUtility.HtmlDecode(vXmlFormula.InnerText), "viewformula")
                ' The list is split on commas: T1,T2 gives two entries, and an empty list gives
                ' one empty entry.
                vItem.Add(vXmlUseTablist.InnerText.Split({","}, StringSplitOptions.None), "usetablelist")
                ' The first view fills the existing slot 0, and each later view grows the array by
                ' one, so three views give an array of three.
                ReDim Preserve vViewItemList(vView_CNT)
                vViewItemList(vView_CNT) = vItem
                vView_CNT = vView_CNT + 1
            End If
        Next

        ' When no view could be read, the single Nothing slot is returned.
        Return vViewItemList

catch_exception:

        Call writeLog(iLogPath, "get all viewxml exception : " & CStr(Err.Number) & " : " & Err.Description, True)

        ' Any error returns Nothing, unlike the one-slot array returned when the folder holds no
        ' readable view.
        Return Nothing '20221003
    End Function

    ''' <summary>
    ''' Reads DatabaseDefine.xml into TypSettings. There is no error handler, so a missing section
    ''' or element raises to the caller. Flags are True only for the text 1.
    ''' </summary>
    Public Function getSettingsXML() As TypSettings

        Dim vTypSettings As TypSettings
        ' vTypSettings starts with the defaults of New TypSettings, and those defaults are
        ' returned unchanged when no file exists.
        vTypSettings = New TypSettings

        Dim vSettingsFile As String = pCurrentPath + ".\DatabaseDefine.xml"


        ' With no settings file, defaults from New TypSettings are returned.
        If System.IO.File.Exists(vSettingsFile) = False Then
            getSettingsXML = vTypSettings
            Exit Function
        End If

        Dim xmlD_settings As New XmlDocument
        Dim xmlRoot As XmlElement
        Dim vInputElement As XmlElement
        Dim vOutputElement As XmlElement
        Dim vOptionElement As XmlElement
        Dim vSSHConElement As XmlElement

        Dim vDBType As String
        Dim vPassword_strText As String

        ' The file must be well-formed, or the parse error raises to the caller.
        xmlD_settings.Load(vSettingsFile)

        ' A missing settings element leaves xmlRoot as Nothing, and the section lookups below then
        ' raise.
        xmlRoot = xmlD_settings.DocumentElement.SelectNodes("//settings").Item(0)

        ' All four sections must be present, and a missing one raises at its first use.
        vInputElement = xmlRoot.SelectNodes("inputinfo").Item(0)
        vOutputElement = xmlRoot.SelectNodes("outputinfo").Item(0)
        vOptionElement = xmlRoot.SelectNodes("optioninfo").Item(0)
        vSSHConElement = xmlRoot.SelectNodes("sshconnectinfo").Item(0)

        ' clsSimple3Des decrypts both stored passwords.
        Dim vEncrypt As clsSimple3Des = New clsSimple3Des

        vPassword_strText = ""

        xmlD_settings.Load(vSettingsFile)

        ' dbtype is read as text and converted only when it is not empty.
        vDBType = vInputElement.SelectNodes("dbtype").Item(0).InnerText

        ' An empty dbtype falls back to MySQL.
        If vDBType <> "" Then
            ' A non-numeric dbtype makes CLng raise.
            vTypSettings.Dbtype = CType(CLng(vDBType), EnmDB)
        Else
            vTypSettings.Dbtype = EnmDB.MySQL
        End If

        ' portno, hostip, dbname and tnsname are copied as text.
        vTypSettings.Port = vInputElement.SelectNodes("portno").Item(0).InnerText
        vTypSettings.Host = vInputElement.SelectNodes("hostip").Item(0).InnerText
        vTypSettings.Dbname = vInputElement.SelectNodes("dbname").Item(0).InnerText
        vTypSettings.Tns = vInputElement.SelectNodes("tnsname").Item(0).InnerText
        ' schemaflg, like every flag below, is True only for the text 1. A value of 0, an empty
        ' value or any other text gives False.
        If vInputElement.SelectNodes("schemaflg").Item(0).InnerText = "1" Then
            vTypSettings.SchemaSw = True
        Else
            vTypSettings.SchemaSw = False
        End If
        vTypSettings.Schema = vInputElement.SelectNodes("schema").Item(0).InnerText
        vTypSettings.Userid = vInputElement.SelectNodes("userid").Item(0).InnerText

        vPassword_strText = vInputElement.SelectNodes("password").Item(0).InnerText

        ' Only a non-empty password is decrypted, and an empty one stays empty.
        If vPassword_strText <> "" Then
            vTypSettings.Password_text = vEncrypt.DecryptData(vPassword_strText)
        Else
            vTypSettings.Password_text = ""
        End If

        ' a5erpath and sqlitepath are copied as text.
        vTypSettings.A5ERPath = vInputElement.SelectNodes("a5erpath").Item(0).InnerText
        If vInputElement.SelectNodes("a5ermysql8overflg").Item(0).InnerText = "1" Then
            vTypSettings.A5ERMySQL8OverSw = True
        Else
            vTypSettings.A5ERMySQL8OverSw = False
        End If
        vTypSettings.SQLitePath = vInputElement.SelectNodes("sqlitepath").Item(0).InnerText
        If vInputElement.SelectNodes("addtablecolflg").Item(0).InnerText = "1" Then
            vTypSettings.AddTableColSw = True
        Else
            vTypSettings.AddTableColSw = False
        End If
        If vInputElement.SelectNodes("synonymsflg").Item(0).InnerText = "1" Then
            vTypSettings.SynonymsSw = True
        Else
            vTypSettings.SynonymsSw = False
        End If
        vTypSettings.ExcelDefinePath = vInputElement.SelectNodes("exceldefinepath").Item(0).InnerText
        ' The string is converted to the enum through its numeric value, so an empty or
        ' non-numeric string raises.
        vTypSettings.ExcelDefineType = CType(vInputElement.SelectNodes("exceldefinetype").Item(0).InnerText, EnmInExcel)
        vTypSettings.ExcelDbtype = CType(vInputElement.SelectNodes("exceldefinedbtype").Item(0).InnerText, EnmDBWeb)
        If vInputElement.SelectNodes("exceldefinechkflg").Item(0).InnerText = "1" Then
            vTypSettings.ExcelDefineCheckSw = True
        Else
            vTypSettings.ExcelDefineCheckSw = False
        End If
        If vInputElement.SelectNodes("exceldefinechkflg2").Item(0).InnerText = "1" Then
            vTypSettings.ExcelDefineBetweenSheetCheckSw = True
        Else
            vTypSettings.ExcelDefineBetweenSheetCheckSw = False
        End If
        If vInputElement.SelectNodes("addexceldefineflg").Item(0).InnerText = "1" Then
            vTypSettings.AddExcelDefineSw = True
        Else
            vTypSettings.AddExcelDefineSw = False
        End If
        vTypSettings.AddExcelDefinePath = vInputElement.SelectNodes("addexceldefinepath").Item(0).InnerText
        vTypSettings.AddExcelDefineType = CType(vInputElement.SelectNodes("addexceldefinetype").Item(0).InnerText, EnmInExcel)
        ' This path is never stored, so it is empty after every load.
        vTypSettings.AddExcelDefineResultPath = ""

        If vOutputElement.SelectNodes("outhtmlflg").Item(0).InnerText = "1" Then
            vTypSettings.OutHTML = True
        Else
            vTypSettings.OutHTML = False
        End If
        ' htmlcolorset is copied as text.
        vTypSettings.OutHTMLColor = vOutputElement.SelectNodes("htmlcolorset").Item(0).InnerText
        If vOutputElement.SelectNodes("outexcelflg").Item(0).InnerText = "1" Then
            vTypSettings.OutEXCEL = True
        Else
            vTypSettings.OutEXCEL = False
        End If
        ' excelpapersize must be numeric text.
        vTypSettings.OutPaper = CType(vOutputElement.SelectNodes("excelpapersize").Item(0).InnerText, EnmPaperSize)
        vTypSettings.OutCreDate = vOutputElement.SelectNodes("exceloutdate").Item(0).InnerText
        If vOutputElement.SelectNodes("exceloutdatesystemflg").Item(0).InnerText = "1" Then
            vTypSettings.OutCreDateNow = True
        Else
            vTypSettings.OutCreDateNow = False
        End If
        ' excelversion is copied as text, and excelveroptflg sets OutVersionOpt.
        vTypSettings.OutVersionT = vOutputElement.SelectNodes("excelversion").Item(0).InnerText
        If vOutputElement.SelectNodes("excelveroptflg").Item(0).InnerText = "1" Then
            vTypSettings.OutVersionOpt = True
        Else
            vTypSettings.OutVersionOpt = False
        End If
        If vOutputElement.SelectNodes("exceldetveroutflg").Item(0).InnerText = "1" Then
            vTypSettings.OutVer = True
        Else
            vTypSettings.OutVer = False
        End If
        If vOutputElement.SelectNodes("exceldettagoutflg").Item(0).InnerText = "1" Then
            vTypSettings.OutTag = True
        Else
            vTypSettings.OutTag = False
        End If

        ' definever and htmltitle are decoded after reading. setSettingsXML writes both encoded
        ' into InnerXml.
        vTypSettings.Version = WebUtility.HtmlDecode(vOptionElement.SelectNodes("definever").Item(0).InnerText)
        ' defineveropt must be numeric text.
        vTypSettings.VersionOpt = CType(vOptionElement.SelectNodes("defineveropt").Item(0).InnerText, EnmVerOpt)
        ' VersionDisp is derived from Version and VersionOpt each time and is not kept in the
        ' file.
        vTypSettings.VersionDisp = getVersionDisp(vTypSettings.Version, vTypSettings.VersionOpt)
        vTypSettings.HtmlPageTitle = WebUtility.HtmlDecode(vOptionElement.SelectNodes("htmltitle").Item(0).InnerText)
        If vOptionElement.SelectNodes("colcommenttonameflg").Item(0).InnerText = "1" Then
            vTypSettings.ColComentToName = True
        Else
            vTypSettings.ColComentToName = False
        End If
        If vOptionElement.SelectNodes("colnametocommentflg").Item(0).InnerText = "1" Then
            vTypSettings.ColNameToComment = True
        Else
            vTypSettings.ColNameToComment = False
        End If
        If vOptionElement.SelectNodes("createtablecsvflg").Item(0).InnerText = "1" Then
            vTypSettings.CreTableCsv = True
        Else
            vTypSettings.CreTableCsv = False
        End If
        ' idupperlower, logpicmode and logpicmodelvl pass through emptyRepValue with 0 before the
        ' enum cast. The other enum fields are cast directly.
        vTypSettings.IdUpperLower = CType(emptyRepValue(vOptionElement.SelectNodes("idupperlower").Item(0).InnerText, 0), EnmUpLo)
        If vOptionElement.SelectNodes("backupflg").Item(0).InnerText = "1" Then
            vTypSettings.FileBackupSw = True
        Else
            vTypSettings.FileBackupSw = False
        End If

        ' exclusiontables is copied as a single text value.
        vTypSettings.ExclusionTables = vOptionElement.SelectNodes("exclusiontables").Item(0).InnerText

        If vOptionElement.SelectNodes("targetview").Item(0).InnerText = "1" Then
            vTypSettings.TargetView = True
        Else
            vTypSettings.TargetView = False
        End If
        If vOptionElement.SelectNodes("targetseq").Item(0).InnerText = "1" Then
            vTypSettings.TargetSequence = True
        Else
            vTypSettings.TargetSequence = False
        End If
        If vOptionElement.SelectNodes("targettrigger").Item(0).InnerText = "1" Then
            vTypSettings.TargetTrigger = True
        Else
            vTypSettings.TargetTrigger = False
        End If
        If vOptionElement.SelectNodes("targetfunction").Item(0).InnerText = "1" Then
            vTypSettings.TargetFunc = True
        Else
            vTypSettings.TargetFunc = False
        End If
        If vOptionElement.SelectNodes("logpicenabled").Item(0).InnerText = "1" Then
            vTypSettings.LogoPicEnabled = True
        Else
            vTypSettings.LogoPicEnabled = False
        End If

        ' logpicfilepath is copied as text.
        vTypSettings.LogoPicFilePath = vOptionElement.SelectNodes("logpicfilepath").Item(0).InnerText
        vTypSettings.LogoPicMode = CType(emptyRepValue(vOptionElement.SelectNodes("logpicmode").Item(0).InnerText, 0), EnmLogoMode)
        vTypSettings.LogoPicModeLvl = CType(emptyRepValue(vOptionElement.SelectNodes("logpicmodelvl").Item(0).InnerText, 0), EnmLogoModeLvl)


        ' sshflg follows the same rule, where only the text 1 gives True.
        If vSSHConElement.SelectNodes("sshflg").Item(0).InnerText = "1" Then
            vTypSettings.SshSw = True
        Else
            vTypSettings.SshSw = False
        End If
        ' sshtype 1 selects password login, and any other value, including empty, selects key-file
        ' login.
        If vSSHConElement.SelectNodes("sshtype").Item(0).InnerText = EnmSshOpt.Password Then
            vTypSettings.SshOpt = EnmSshOpt.Password
        Else
            vTypSettings.SshOpt = EnmSshOpt.AuthKey
        End If
        ' hostip, userid and password here come from the sshconnectinfo section, not from
        ' inputinfo.
        vTypSettings.SshHost = vSSHConElement.SelectNodes("hostip").Item(0).InnerText
        vTypSettings.SshUser = vSSHConElement.SelectNodes("userid").Item(0).InnerText

        vPassword_strText = vSSHConElement.SelectNodes("password").Item(0).InnerText

        ' As with the database password, only a non-empty value is decrypted.
        If vPassword_strText <> "" Then
            vTypSettings.SshPassword = vEncrypt.DecryptData(vPassword_strText)
        Else
            vTypSettings.SshPassword = ""
        End If
        vTypSettings.SshAuthKeyFilePath = vSSHConElement.SelectNodes("authkeyfilepath").Item(0).InnerText

        ' By this point every element that setSettingsXML writes has been read, apart from the two
        ' it writes without a reader.
        Return vTypSettings

    End Function

    ''' <summary>
    ''' Writes every element getSettingsXML reads, replacing the whole file. A renamed or moved
    ''' element must be changed in both places. Errors are not caught, and True is returned only
    ''' after Save.
    ''' </summary>
    Public Function setSettingsXML(iSettings As TypSettings) As Boolean
        ' bRet stays False until Save completes.
        Dim bRet As Boolean

        ' This is the same path that getSettingsXML reads.
        Dim vSettingsFile As String = pCurrentPath + ".\DatabaseDefine.xml"

        bRet = False

        ' A new document is built in full, and nothing is merged from the existing file.
        Dim xmlD_settings As New XmlDocument
        ' The root is settings, which getSettingsXML finds through //settings.
        Dim xmlRoot As XmlElement = xmlD_settings.CreateElement("settings")
        Dim vInputElement As XmlElement = xmlD_settings.CreateElement("inputinfo")
        Dim vOutputElement As XmlElement = xmlD_settings.CreateElement("outputinfo")
        Dim vOptionElement As XmlElement = xmlD_settings.CreateElement("optioninfo")
        Dim vSSHConElement As XmlElement = xmlD_settings.CreateElement("sshconnectinfo")

        Dim vDBtypeElement As XmlElement = xmlD_settings.CreateElement("dbtype")
        Dim vPortnoElement As XmlElement = xmlD_settings.CreateElement("portno")
        Dim vHostipElement As XmlElement = xmlD_settings.CreateElement("hostip")
        Dim vDBnameElement As XmlElement = xmlD_settings.CreateElement("dbname")
        Dim vTnsnameElement As XmlElement = xmlD_settings.CreateElement("tnsname")
        Dim vSchemaElement As XmlElement = xmlD_settings.CreateElement("schema")
        Dim vSchemaflgElement As XmlElement = xmlD_settings.CreateElement("schemaflg")
        Dim vUseridElement As XmlElement = xmlD_settings.CreateElement("userid")

        Dim vPasswordElement As XmlElement = xmlD_settings.CreateElement("password")
        Dim vA5ERPathElement As XmlElement = xmlD_settings.CreateElement("a5erpath")
        Dim vA5ERMySQL8OverflgElement As XmlElement = xmlD_settings.CreateElement("a5ermysql8overflg")
        Dim vSQLitePathElement As XmlElement = xmlD_settings.CreateElement("sqlitepath")
        Dim vAddTablecolflgElement As XmlElement = xmlD_settings.CreateElement("addtablecolflg")
        Dim vSynonymsflgElement As XmlElement = xmlD_settings.CreateElement("synonymsflg")
        Dim vExceldefinepathElement As XmlElement = xmlD_settings.CreateElement("exceldefinepath")
        Dim vExceldefinetypeElement As XmlElement = xmlD_settings.CreateElement("exceldefinetype")
        Dim vExceldefinedbtypeElement As XmlElement = xmlD_settings.CreateElement("exceldefinedbtype")
        Dim vExceldefinechkflgElement As XmlElement = xmlD_settings.CreateElement("exceldefinechkflg")
        Dim vExceldefinechkflgElement2 As XmlElement = xmlD_settings.CreateElement("exceldefinechkflg2")
        Dim vAddexceldefineflgElement As XmlElement = xmlD_settings.CreateElement("addexceldefineflg")
        Dim vAddexceldefinepathElement As XmlElement = xmlD_settings.CreateElement("addexceldefinepath")
        Dim vAddexceldefinetypeElement As XmlElement = xmlD_settings.CreateElement("addexceldefinetype")

        Dim vOuthtmlflgElement As XmlElement = xmlD_settings.CreateElement("outhtmlflg")
        Dim vHtmlcolorsetElement As XmlElement = xmlD_settings.CreateElement("htmlcolorset")
        Dim vOutexcelflgElement As XmlElement = xmlD_settings.CreateElement("outexcelflg")
        Dim vExceltypeElement As XmlElement = xmlD_settings.CreateElement("exceltype")
        Dim vExcelpapersizeElement As XmlElement = xmlD_settings.CreateElement("excelpapersize")
        Dim vExcelversionElement As XmlElement = xmlD_settings.CreateElement("excelversion")
        Dim vExcelveroptflgElement As XmlElement = xmlD_settings.CreateElement("excelveroptflg")
        Dim vExceloutdateElement As XmlElement = xmlD_settings.CreateElement("exceloutdate")
        Dim vExceloutdatesystemflgElement As XmlElement = xmlD_settings.CreateElement("exceloutdatesystemflg")
        Dim vExceloutveroptflgElement As XmlElement = xmlD_settings.CreateElement("exceloutveroptflg")
        Dim vExcelverdetoutflgElement As XmlElement = xmlD_settings.CreateElement("exceldetveroutflg")
        Dim vExceltagdetoutflgElement As XmlElement = xmlD_settings.CreateElement("exceldettagoutflg")

        Dim vHtmltitleElement As XmlElement = xmlD_settings.CreateElement("htmltitle")
        Dim vDeVerElement As XmlElement = xmlD_settings.CreateElement("definever")
        Dim vDeveroptElement As XmlElement = xmlD_settings.CreateElement("defineveropt")
        Dim vColcommenttonameflgElement As XmlElement = xmlD_settings.CreateElement("colcommenttonameflg")
        Dim vColnametocommentflgElement As XmlElement = xmlD_settings.CreateElement("colnametocommentflg")
        Dim vCretablecsvflgElement As XmlElement = xmlD_settings.CreateElement("createtablecsvflg")
        Dim vBackupflgElement As XmlElement = xmlD_settings.CreateElement("backupflg")
        Dim vIdupperlowerElement As XmlElement = xmlD_settings.CreateElement("idupperlower")
        Dim vExctablesElement As XmlElement = xmlD_settings.CreateElement("exclusiontables")
        Dim vTargetviewElement As XmlElement = xmlD_settings.CreateElement("targetview")
        Dim vTargetTriggerElement As XmlElement = xmlD_settings.CreateElement("targettrigger")
        Dim vTargetFuncElement As XmlElement = xmlD_settings.CreateElement("targetfunction")
        Dim vTargetSeqElement As XmlElement = xmlD_settings.CreateElement("targetseq")
        Dim vLogoPicEnabledElement As XmlElement = xmlD_settings.CreateElement("logpicenabled")
        Dim vLogoPicFilePathElement As XmlElement = xmlD_settings.CreateElement("logpicfilepath")
        Dim vLogoPicModeElement As XmlElement = xmlD_settings.CreateElement("logpicmode")
        Dim vLogoPicModeLvlElement As XmlElement = xmlD_settings.CreateElement("logpicmodelvl")

        Dim vSshflgElement As XmlElement = xmlD_settings.CreateElement("sshflg")
        Dim vSshtypeElement As XmlElement = xmlD_settings.CreateElement("sshtype")
        ' hostip, userid and password also exist under inputinfo. getSettingsXML selects them
        ' relative to each section, so the repeated names do not clash.
        Dim vHostipsshElement As XmlElement = xmlD_settings.CreateElement("hostip")
        Dim vUseridsshElement As XmlElement = xmlD_settings.CreateElement("userid")
        Dim vPasswordsshElement As XmlElement = xmlD_settings.CreateElement("password")
        Dim vAuthkeyfilepathElement As XmlElement = xmlD_settings.CreateElement("authkeyfilepath")

        Dim vEncrypt As clsSimple3Des = New clsSimple3Des

        ' Sections are attached in the order inputinfo, outputinfo, optioninfo, sshconnectinfo.
        xmlRoot.AppendChild(vInputElement)
        xmlRoot.AppendChild(vOutputElement)
        xmlRoot.AppendChild(vOptionElement)
        xmlRoot.AppendChild(vSSHConElement)

        ' The element order inside each section is fixed here. getSettingsXML selects elements by
        ' name and does not depend on it.
        vInputElement.AppendChild(vDBtypeElement)
        vInputElement.AppendChild(vPortnoElement)
        vInputElement.AppendChild(vHostipElement)
        vInputElement.AppendChild(vDBnameElement)
        vInputElement.AppendChild(vTnsnameElement)
        vInputElement.AppendChild(vSchemaElement)
        vInputElement.AppendChild(vSchemaflgElement)
        vInputElement.AppendChild(vUseridElement)
        vInputElement.AppendChild(vPasswordElement)
        vInputElement.AppendChild(vA5ERPathElement)
        vInputElement.AppendChild(vA5ERMySQL8OverflgElement)
        vInputElement.AppendChild(vSQLitePathElement)
        vInputElement.AppendChild(vAddTablecolflgElement)
        vInputElement.AppendChild(vSynonymsflgElement)
        vInputElement.AppendChild(vExceldefinepathElement)
        vInputElement.AppendChild(vExceldefinetypeElement)
        vInputElement.AppendChild(vExceldefinedbtypeElement)
        vInputElement.AppendChild(vExceldefinechkflgElement)
        vInputElement.AppendChild(vExceldefinechkflgElement2)
        vInputElement.AppendChild(vAddexceldefineflgElement)
        vInputElement.AppendChild(vAddexceldefinepathElement)
        vInputElement.AppendChild(vAddexceldefinetypeElement)

        vOutputElement.AppendChild(vOuthtmlflgElement)
        vOutputElement.AppendChild(vHtmlcolorsetElement)
        vOutputElement.AppendChild(vOutexcelflgElement)
        vOutputElement.AppendChild(vExceltypeElement)
        vOutputElement.AppendChild(vExcelpapersizeElement)
        vOutputElement.AppendChild(vExcelversionElement)
        vOutputElement.AppendChild(vExcelveroptflgElement)
        vOutputElement.AppendChild(vExceloutdateElement)
        vOutputElement.AppendChild(vExceloutdatesystemflgElement)
        vOutputElement.AppendChild(vExceloutveroptflgElement)
        vOutputElement.AppendChild(vExcelverdetoutflgElement)
        vOutputElement.AppendChild(vExceltagdetoutflgElement)

        vOptionElement.AppendChild(vHtmltitleElement) '2022.5.13
        vOptionElement.AppendChild(vDeVerElement)
        vOptionElement.AppendChild(vDeveroptElement)
        vOptionElement.AppendChild(vColcommenttonameflgElement)
        vOptionElement.AppendChild(vColnametocommentflgElement)
        vOptionElement.AppendChild(vCretablecsvflgElement)
        vOptionElement.AppendChild(vBackupflgElement)
        vOptionElement.AppendChild(vIdupperlowerElement)
        vOptionElement.AppendChild(vExctablesElement)
        vOptionElement.AppendChild(vTargetviewElement)
        vOptionElement.AppendChild(vTargetTriggerElement)
        vOptionElement.AppendChild(vTargetFuncElement)
        vOptionElement.AppendChild(vTargetSeqElement)
        vOptionElement.AppendChild(vLogoPicEnabledElement)
        vOptionElement.AppendChild(vLogoPicFilePathElement)
        vOptionElement.AppendChild(vLogoPicModeElement)
        vOptionElement.AppendChild(vLogoPicModeLvlElement)

        vSSHConElement.AppendChild(vSshflgElement)
        vSSHConElement.AppendChild(vSshtypeElement)
        vSSHConElement.AppendChild(vHostipsshElement)
        vSSHConElement.AppendChild(vUseridsshElement)
        vSSHConElement.AppendChild(vPasswordsshElement)
        vSSHConElement.AppendChild(vAuthkeyfilepathElement)

        ' DBタイプ
        vDBtypeElement.InnerText = iSettings.Dbtype
        ' ポート番号
        vPortnoElement.InnerText = iSettings.Port
        ' ホスト
        vHostipElement.InnerText = iSettings.Host
        ' DB名
        vDBnameElement.InnerText = iSettings.Dbname
        ' TNS名
        vTnsnameElement.InnerText = iSettings.Tns
        ' スキーマ
        vSchemaElement.InnerText = iSettings.Schema
        ' スキーマ使用
        If iSettings.SchemaSw = True Then
            ' Every Boolean is written as the text 1 or 0, the form that getSettingsXML tests for.
            vSchemaflgElement.InnerText = "1"
        Else
            vSchemaflgElement.InnerText = "0"
        End If
        ' ユーザーID
        vUseridElement.InnerText = iSettings.Userid
        ' パスワード
        vPasswordElement.InnerText = vEncrypt.EncryptData(iSettings.Password_text)
        ' A5ER定義所の場所
        vA5ERPathElement.InnerText = iSettings.A5ERPath
        ' A5ER定義所の場所 MySQL8.0以降
        If iSettings.A5ERMySQL8OverSw = True Then
            vA5ERMySQL8OverflgElement.InnerText = "1"
        Else
            vA5ERMySQL8OverflgElement.InnerText = "0"
        End If
        ' SQLite定義所の場所
        vSQLitePathElement.InnerText = iSettings.SQLitePath
        ' テーブル定義にカラムの追加使用
        If iSettings.AddTableColSw = True Then
            vAddTablecolflgElement.InnerText = "1"
        Else
            vAddTablecolflgElement.InnerText = "0"
        End If
        ' 同義語読込み
        If iSettings.SynonymsSw = True Then
            vSynonymsflgElement.InnerText = "1"
        Else
            vSynonymsflgElement.InnerText = "0"
        End If
        ' Excel定義所の場所
        vExceldefinepathElement.InnerText = iSettings.ExcelDefinePath
        ' Excel定義所のタイプ
        vExceldefinetypeElement.InnerText = iSettings.ExcelDefineType
        ' Enum values are written as their numeric text and turned back into enums with CLng or
        ' CType when read.
        vExceldefinedbtypeElement.InnerText = iSettings.ExcelDbtype
        If iSettings.ExcelDefineCheckSw = True Then
            vExceldefinechkflgElement.InnerText = "1"
        Else
            vExceldefinechkflgElement.InnerText = "0"
        End If
        If iSettings.ExcelDefineBetweenSheetCheckSw = True Then
            vExceldefinechkflgElement2.InnerText = "1"
        Else
            vExceldefinechkflgElement2.InnerText = "0"
        End If
        ' 追加定義書読込み
        If iSettings.AddExcelDefineSw = True Then
            vAddexceldefineflgElement.InnerText = "1"
        Else
            vAddexceldefineflgElement.InnerText = "0"
        End If
        ' 追加定義書所の場所 
        vAddexceldefinepathElement.InnerText = iSettings.AddExcelDefinePath
        ' 追加定義書所のタイプ
        vAddexceldefinetypeElement.InnerText = iSettings.AddExcelDefineType
        ' HTMLフラグ
        If iSettings.OutHTML = True Then
            vOuthtmlflgElement.InnerText = "1"
        Else
            vOuthtmlflgElement.InnerText = "0"
        End If
        ' カラー
        vHtmlcolorsetElement.InnerText = iSettings.OutHTMLColor
        ' EXCELフラグ
        If iSettings.OutEXCEL = True Then
            vOutexcelflgElement.InnerText = "1"
        Else
            vOutexcelflgElement.InnerText = "0"
        End If
        ' exceltype repeats ExcelDefineType; getSettingsXML does not read it back.
        vExceltypeElement.InnerText = iSettings.ExcelDefineType
        ' EXCEL用紙サイズ
        vExcelpapersizeElement.InnerText = iSettings.OutPaper
        ' excelversion is written as text.
        vExcelversionElement.InnerText = iSettings.OutVersionT
        If iSettings.OutVersionOpt = True Then
            vExcelveroptflgElement.InnerText = "1"
        Else
            vExcelveroptflgElement.InnerText = "0"
        End If
        vExceloutdateElement.InnerText = iSettings.OutCreDate
        If iSettings.OutCreDateNow = True Then
            vExceloutdatesystemflgElement.InnerText = "1"
        Else
            vExceloutdatesystemflgElement.InnerText = "0"
        End If
        ' exceloutveroptflg is written from the same OutVersionOpt as excelveroptflg, and
        ' getSettingsXML reads only excelveroptflg.
        If iSettings.OutVersionOpt = True Then
            vExceloutveroptflgElement.InnerText = "1"
        Else
            vExceloutveroptflgElement.InnerText = "0"
        End If
        If iSettings.OutVer = True Then
            vExcelverdetoutflgElement.InnerText = "1"
        Else
            vExcelverdetoutflgElement.InnerText = "0"
        End If
        If iSettings.OutTag = True Then
            vExceltagdetoutflgElement.InnerText = "1"
        Else
            vExceltagdetoutflgElement.InnerText = "0"
        End If
        ' The title and version go through the encode-then-InnerXml round trip, so the file holds
        ' their plain text, escaped once on save.
        vHtmltitleElement.InnerXml = WebUtility.HtmlEncode(iSettings.HtmlPageTitle)
        vDeVerElement.InnerXml = WebUtility.HtmlEncode(iSettings.Version)
        ' defineveropt is written as its numeric text.
        vDeveroptElement.InnerText = iSettings.VersionOpt
        If iSettings.ColComentToName = True Then
            vColcommenttonameflgElement.InnerText = "1"
        Else
            vColcommenttonameflgElement.InnerText = "0"
        End If
        If iSettings.ColNameToComment = True Then
            vColnametocommentflgElement.InnerText = "1"
        Else
            vColnametocommentflgElement.InnerText = "0"
        End If
        If iSettings.CreTableCsv = True Then
            vCretablecsvflgElement.InnerText = "1"
        Else
            vCretablecsvflgElement.InnerText = "0"
        End If
        If iSettings.FileBackupSw = True Then
            vBackupflgElement.InnerText = "1"
        Else
            vBackupflgElement.InnerText = "0"
        End If
        ' IdUpperLower is written as numeric text and read back through emptyRepValue.
        vIdupperlowerElement.InnerText = iSettings.IdUpperLower

        vExctablesElement.InnerText = iSettings.ExclusionTables

        If iSettings.TargetView = True Then
            vTargetviewElement.InnerText = "1"
        Else
            vTargetviewElement.InnerText = "0"
        End If
        If iSettings.TargetSequence = True Then
            vTargetSeqElement.InnerText = "1"
        Else
            vTargetSeqElement.InnerText = "0"
        End If
        If iSettings.TargetTrigger = True Then
            vTargetTriggerElement.InnerText = "1"
        Else
            vTargetTriggerElement.InnerText = "0"
        End If
        If iSettings.TargetFunc = True Then
            vTargetFuncElement.InnerText = "1"
        Else
            vTargetFuncElement.InnerText = "0"
        End If
        If iSettings.LogoPicEnabled = True Then
            vLogoPicEnabledElement.InnerText = "1"
        Else
            vLogoPicEnabledElement.InnerText = "0"
        End If
        ' The logo path is written as text, and the mode and level as their numeric values.
        vLogoPicFilePathElement.InnerText = iSettings.LogoPicFilePath
        vLogoPicModeElement.InnerText = iSettings.LogoPicMode
        vLogoPicModeLvlElement.InnerText = iSettings.LogoPicModeLvl

        If iSettings.SshSw = True Then
            vSshflgElement.InnerText = "1"
        Else
            vSshflgElement.InnerText = "0"
        End If
        ' SshOpt is written as its numeric value, which getSettingsXML compares with
        ' EnmSshOpt.Password.
        vSshtypeElement.InnerText = iSettings.SshOpt
        vHostipsshElement.InnerText = iSettings.SshHost
        vUseridsshElement.InnerText = iSettings.SshUser
        ' パスワード
        vPasswordsshElement.InnerText = vEncrypt.EncryptData(iSettings.SshPassword)
        vAuthkeyfilepathElement.InnerText = iSettings.SshAuthKeyFilePath

        ' The root is attached once, after all sections have been filled.
        xmlD_settings.AppendChild(xmlRoot)
        ' Save overwrites DatabaseDefine.xml in full, with both passwords encrypted.
        xmlD_settings.Save(vSettingsFile)

        ' This point is reached only when Save did not raise.
        bRet = True

        Return bRet

    End Function

    Public Function creTestOutFileXML(iDBObjectType As EnmDBObjectType, iObjectId As String, inXML As String, Optional iPre As String = "") As Boolean

    End Function
End Module
