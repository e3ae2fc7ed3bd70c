' Reads an A5ER text file line by line into a typA5ERInfo that holds the database type, one unit
' for each [Entity] or [View] section that gives a PName, and one foreign key for each [Relation]
' section that names its table. The other public functions then take that object back as if it
' were a database connection. getConnectionA5ER must run first, and its oConn result is the iCon
' that getTableListA5ER, getTableInfoA5ER, getIndexInfoA5ER, getForeignKeyInfoA5ER and
' getViewInfoA5ER read. getTableListA5ER yields one row per unit sorted by id, and each of the
' other readers takes such a row as iTableH and finds the unit or keys whose id equals its objid.
' While parsing, the current section and the unit or key being filled are kept as local state and
' stored when the next header or the end of the file arrives, and values pass through
' encCommaA5ER, editSequenceCol and encodeSpecialWordA5ER on the way.
Imports DatabaseDefine.modCommon
Imports System.IO

Module modAccessA5ER

    ''' <summary>
    ''' Section headers are compared with the whole header line, so a header matches only when the
    ''' line is exactly this text.
    ''' </summary>
    Private Const C_A5ER_SEC_MANAGER = "[Manager]"
    Private Const C_A5ER_SEC_ENTITY = "[Entity]"
    Private Const C_A5ER_SEC_VIEW = "[View]"
    Private Const C_A5ER_SEC_RELATION = "[Relation]"

    ''' <summary>
    ''' Searched for anywhere in a [Manager] line; the text after the first "=" is then upper-cased
    ''' and matched against the C_A5ER_DB_ values below.
    ''' </summary>
    Private Const C_A5ER_KEY_DB_TYPE = "RDBMSTypeName"
    ''' <summary>
    ''' Matched anywhere in an [Entity] line once the earlier branches have had their turn, so any
    ''' remaining line that contains this word is parsed as a column, even an index line whose value
    ''' contains it.
    ''' </summary>
    Private Const C_A5ER_KEY_FIELD = "Field"
    ''' <summary>
    ''' Used twice: as a line-start key for the id of an entity or view, and in [Relation] sections,
    ''' found anywhere in the line, as the foreign key name.
    ''' </summary>
    Private Const C_A5ER_KEY_TBL_ID = "PName"
    Private Const C_A5ER_KEY_TBL_NAME = "LName"
    ''' <summary>
    ''' Lines that start with this key are taken by a branch that does nothing, so their values
    ''' never reach the later branches that search for other key words anywhere in the line.
    ''' </summary>
    Private Const C_A5ER_KEY_TBL_NAME_COM = "LNameByComment"
    Private Const C_A5ER_KEY_TBL_COMMENT = "Comment"
    Private Const C_A5ER_KEY_TBL_TAG = "Tag"
    Private Const C_A5ER_KEY_TBL_IDX = "Index"
    Private Const C_A5ER_KEY_VIEW_QUERY = "Query"
    ''' <summary>
    ''' In a relation, Entity1 gives the referenced table and Entity2 the table that holds the key
    ''' columns; Fields1 and Fields2 list their columns in matching order.
    ''' </summary>
    Private Const C_A5ER_KEY_ENTITY1 = "Entity1"
    Private Const C_A5ER_KEY_ENTITY2 = "Entity2"
    Private Const C_A5ER_KEY_RELATION_TYPE1 = "RelationType1"
    Private Const C_A5ER_KEY_RELATION_TYPE2 = "RelationType2"
    Private Const C_A5ER_KEY_FIELDS1 = "Fields1"
    Private Const C_A5ER_KEY_FIELDS2 = "Fields2"

    ''' <summary>
    ''' Substrings of the upper-cased type name, tried in this order with the first hit winning;
    ''' MARIA maps to the same DB number as MYSQL but keeps its own type name.
    ''' </summary>
    Private Const C_A5ER_DB_MYSQL = "MYSQL"
    Private Const C_A5ER_DB_MARIA = "MARIA"
    Private Const C_A5ER_DB_POST = "POST"
    Private Const C_A5ER_DB_ORACLE = "ORA"
    Private Const C_A5ER_DB_SQLSERV = "MICROSOFT"

    Private Const C_A5ER_NOT_NULL = "NOT NULL"

    Private Const C_FK_ID_DUPLICATION = "_dup"


    '******************************************************************************
    '  getConnectionA5ER関数
    '     機能: A5ERファイルから読んだデータをもとに、コネクションを生成する
    '     引数: iSettings    : (I)設定値クラス
    '           oConn        : (O)コネクション
    '           oVersion     : (O)バージョン
    '           oDBTypeName  : (O)DBの種類の名前
    '     戻値: True:成功、False:失敗
    '******************************************************************************
    Public Function getConnectionA5ER(ByVal iSettings As TypSettings, _
                                   ByRef oConn As Object, _
                                   ByRef oVersion As String, _
                                   ByRef oDBTypeName As String) As Boolean

        ' Only the setting decides the version and the file is not consulted, so "8" is reported
        ' even for a model of another database type.
        If iSettings.A5ERMySQL8OverSw = True Then
            oVersion = "8"
        Else
            oVersion = ""
        End If

        ' Collects the DB type while parsing and receives the unit and key arrays at the end; it
        ' is handed back through oConn.
        Dim dataA5er As New typA5ERInfo
        Dim equalPos As Long
        Dim picData As String
        Dim colDefData As Object

        ' unitLineCnt numbers the Field lines of the current entity from 0, indexLineCnt counts
        ' its indexes, and indexOnId counts the indexes that are given generated names; all three
        ' restart at each header.
        Dim unitLineCnt As Long = 0
        Dim indexLineCnt As Long = 0
        Dim section As String = ""
        ' Holds the PName of the current section. While it stays empty the section's unit is not
        ' stored, and it also feeds generated index names.
        Dim name As String = ""
        Dim indexOnId As Long = 0
        Dim chrBuf As Object
        Dim rowDt As DataRow
        ' Both work arrays start with no elements and grow one slot at a time with ReDim Preserve
        ' as sections are stored.
        Dim unitWork(-1) As typA5ERUnitInfo
        Dim unitWorkCnt As Long = 0
        Dim unitInfo As New typA5ERUnitInfo
        Dim indexInfo As New typA5ERIndexInfo
        Dim fkInfo As New typA5ERForeignKeyInfo
        Dim fkWork(-1) As typA5ERForeignKeyInfo
        Dim fkCnt As Long = 0

        ' When the file does not exist nothing is parsed, yet the function still returns True with
        ' empty arrays and whatever DB type name a new typA5ERInfo holds.
        If File.Exists(iSettings.A5ERPath) Then
            For Each line In File.ReadLines(iSettings.A5ERPath)
                ' Lines starting with "#" and empty lines are skipped in every section.
                If Mid(line, 1, 1) = "#" Or line = "" Then Continue For

                ' A header line closes the section before it: that section's unit and key are
                ' stored first, and then the state is reset for the new section.
                If System.Text.RegularExpressions.Regex.IsMatch(line, "^\[.*\]$") Then
                    '----------------
                    ' セクション変換
                    '----------------
                    If name <> "" Then
                        '1つ前のテーブルのカラム情報を付加する。
                        ReDim Preserve unitWork(unitWorkCnt)
                        ' Only sections that supplied a PName store a unit, so [Manager] and
                        ' [Relation] sections store nothing here. unitInfo is replaced before any
                        ' further line is read, so later lines never alter the stored entry.
                        unitWork(unitWorkCnt) = unitInfo
                        unitWorkCnt += 1
                    End If
                    ' A relation is stored only when its Entity2 line gave a table id.
                    If fkInfo.TableId <> "" Then
                        ' Unnamed keys are numbered by their position among the stored keys, so
                        ' the third stored key (fkCnt = 2) becomes FK_XXX_ID_0002.
                        If fkInfo.ForeignKeyId.Trim = "" Then
                            '外部キー名がない場合は、OAで命名する。
                            fkInfo.ForeignKeyId = "FK_XXX_ID_" & fkCnt.ToString("0000")
                        End If
                        ReDim Preserve fkWork(fkCnt)
                        fkWork(fkCnt) = fkInfo
                        fkCnt += 1
                    End If
                    unitLineCnt = 0
                    indexLineCnt = 0
                    indexOnId = 0
                    name = ""
                    ' The header text itself becomes the current section, which the branches below
                    ' compare with the section constants.
                    section = line
                    unitInfo = New typA5ERUnitInfo("")
                    fkInfo = New typA5ERForeignKeyInfo("")

                ElseIf section = C_A5ER_SEC_MANAGER And line.IndexOf(C_A5ER_KEY_DB_TYPE) > -1 Then
                    '----------------
                    '  DB種類の設定
                    '----------------
                    equalPos = line.IndexOf("=")
                    ' equalPos is zero-based while Mid is one-based, so equalPos + 2 is the first
                    ' character after "=". For "RDBMSTypeName=MySQL", equalPos is 13 and Mid
                    ' starts at 15, giving "MySQL" before upper-casing; the length asked for is
                    ' one more than remains, and Mid simply stops at the end.
                    picData = Mid(line, equalPos + 2, Len(line) - equalPos).ToUpper

                    ' If no case matches, DBNumber and DBTypeName keep their earlier values.
                    Select Case True

                        Case picData.IndexOf(C_A5ER_DB_MYSQL) > -1
                            dataA5er.DBNumber = modCommon.EnmDBWeb.MySQL
                            dataA5er.DBTypeName = "MySQL"

                        Case picData.IndexOf(C_A5ER_DB_MARIA) > -1
                            dataA5er.DBNumber = modCommon.EnmDBWeb.MySQL
                            dataA5er.DBTypeName = "MariaDB"

                        Case picData.IndexOf(C_A5ER_DB_POST) > -1
                            dataA5er.DBNumber = modCommon.EnmDBWeb.PostgreSQL
                            dataA5er.DBTypeName = "PostgreSQL"

                        Case picData.IndexOf(C_A5ER_DB_ORACLE) > -1
                            dataA5er.DBNumber = modCommon.EnmDBWeb.Oracle
                            dataA5er.DBTypeName = "Oracle"

                        Case picData.IndexOf(C_A5ER_DB_SQLSERV) > -1
                            dataA5er.DBNumber = modCommon.EnmDBWeb.SQLServer
                            dataA5er.DBTypeName = "SQL Server"
                    End Select

                ElseIf (section = C_A5ER_SEC_ENTITY Or section = C_A5ER_SEC_VIEW) And line.StartsWith(C_A5ER_KEY_TBL_ID & "=") Then
                    '----------------------------------
                    ' エンティティもしくはビューのID
                    '----------------------------------
                    equalPos = line.IndexOf("=")
                    ' Double quotes are removed before escapes are decoded, so only \Q escapes
                    ' survive as quote characters; PName="M_USER" gives M_USER.
                    picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                    name = picData
                    unitInfo.Id = picData
                    ' The section alone decides whether the unit is a table or a view.
                    If section = C_A5ER_SEC_ENTITY Then
                        unitInfo.ObjectType = EnmDBObjectType.Table
                    Else
                        unitInfo.ObjectType = EnmDBObjectType.View
                    End If

                ElseIf (section = C_A5ER_SEC_ENTITY Or section = C_A5ER_SEC_VIEW) And line.StartsWith(C_A5ER_KEY_TBL_NAME_COM & "=") Then
                    '----------------------------------
                    ' エンティティもしくはビューの名称(物理名が設定されていない場合は論理名称)
                    '----------------------------------

                Else

                    ' The entity and view keys must start the line, so a field or query that
                    ' contains such a word is not taken for them. The other keys are searched for
                    ' anywhere in the line, so the order of these branches decides which one
                    ' takes a line.
                    If (section = C_A5ER_SEC_ENTITY Or section = C_A5ER_SEC_VIEW) And line.StartsWith(C_A5ER_KEY_TBL_NAME & "=") Then
                        '----------------------------------
                        ' エンティティもしくはビューの名称
                        '----------------------------------
                        equalPos = line.IndexOf("=")
                        ' Uses the same extraction as the PName branch; if a section has several
                        ' LName lines, the last one wins, and the same holds for Comment and Tag.
                        picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                        unitInfo.Name = picData

                    ElseIf (section = C_A5ER_SEC_ENTITY Or section = C_A5ER_SEC_VIEW) And line.StartsWith(C_A5ER_KEY_TBL_COMMENT & "=") Then

                        ' エンティティもしくはビューのコメント
                        equalPos = line.IndexOf("=")
                        picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                        unitInfo.Comment = picData

                    ElseIf (section = C_A5ER_SEC_ENTITY Or section = C_A5ER_SEC_VIEW) And line.StartsWith(C_A5ER_KEY_TBL_TAG & "=") Then

                        ' エンティティもしくはビューのタグ
                        equalPos = line.IndexOf("=")
                        picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                        unitInfo.Tag = picData

                    ElseIf section = C_A5ER_SEC_ENTITY And line.IndexOf(C_A5ER_KEY_FIELD) > -1 Then
                        '----------------------------------
                        ' エンティティのフィールド定義
                        '----------------------------------
                        equalPos = line.IndexOf("=")
                        ' encCommaA5ER drops the quotes and turns commas inside quoted values into
                        ' [comma], so the split on "," that follows cuts only between fields, and
                        ' escapes are decoded afterwards. editSequenceCol then rewrites the type
                        ' and default in the split array, which must hold at least seven values
                        ' because positions 0 to 6 are read.
                        picData = encodeSpecialWordA5ER(encCommaA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1)), False)

                        '----------------------------
                        ' auto_incrementとnextvalを変換
                        '----------------------------
                        colDefData = editSequenceCol(picData.Split({","}, StringSplitOptions.None), iSettings.IdUpperLower)

                        ' Split positions used below: 0 logical name, 1 id, 2 type, 3 not-null
                        ' flag, 4 primary key flag, 5 default, 6 comment.
                        rowDt = unitInfo.ColInfo.NewRow
                        rowDt("no") = unitLineCnt
                        ' [comma] is turned back into "," in the name, type, default and comment,
                        ' so decimal(10[comma]2) reads decimal(10,2) again; the id is stored as
                        ' split.
                        rowDt("name") = colDefData(0).Replace("[comma]", ",")
                        rowDt("id") = colDefData(1)
                        rowDt("type") = colDefData(2).Replace("[comma]", ",")
                        ' Any non-empty text in the not-null or primary key position sets the
                        ' flag, and only an empty value clears it.
                        If colDefData(3) <> "" Then
                            rowDt("null") = "No"
                        Else
                            rowDt("null") = ""
                        End If
                        If colDefData(4) <> "" Then
                            rowDt("pk") = "PK"
                        Else
                            rowDt("pk") = ""
                        End If
                        rowDt("defval") = colDefData(5).Replace("[comma]", ",")
                        rowDt("comment") = colDefData(6).Replace("[comma]", ",")
                        ' seqopt is always empty for columns read from this file.
                        rowDt("seqopt") = ""
                        unitInfo.ColInfo.Rows.Add(rowDt)
                        unitLineCnt += 1

                    ElseIf section = C_A5ER_SEC_ENTITY And line.IndexOf(C_A5ER_KEY_TBL_IDX) > -1 Then
                        '----------------------------------
                        ' エンティティのインデックス定義
                        '----------------------------------
                        equalPos = line.IndexOf("=")
                        ' Everything after the first "=" is kept with quotes removed, so for
                        ' Index=IX_NAME=0,COL1,COL2 the split below gives IX_NAME, 0, COL1 and
                        ' COL2.
                        picData = Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", "")

                        chrBuf = picData.Split({"=", ","}, StringSplitOptions.None)
                        ' Generated index names use the current PName, so they depend on the PName
                        ' line coming before the Index lines; the second unnamed index of M_USER
                        ' becomes IX_XXX_ID_M_USER_0002.
                        If chrBuf(0) = "" Then
                            '----------------------------------
                            '     インデックス名が無い場合の処理
                            '----------------------------------
                            indexOnId += 1
                            chrBuf(0) = "IX_XXX_ID_" & name & "_" & indexOnId.ToString("0000")
                        End If
                        indexInfo = New typA5ERIndexInfo("")
                        indexInfo.IndexId = chrBuf(0)
                        ' Only "0" marks a non-unique index; any other flag, even an empty one,
                        ' gives "1".
                        If chrBuf(1) = "0" Then
                            indexInfo.Uniq = "0"
                        Else
                            indexInfo.Uniq = "1"
                        End If
                        ' Column entries start at split position 2 and are numbered from 1, so
                        ' COL1 gets no 1 and COL2 gets no 2.
                        For ii As Long = 2 To UBound(chrBuf)
                            rowDt = indexInfo.Cols.NewRow
                            rowDt("no") = (ii - 1).ToString
                            rowDt("id") = chrBuf(ii).ToString
                            ' The column's logical name is looked up among the Field rows already
                            ' read, so a column whose Field line comes after the Index line gets
                            ' an empty comment.
                            Dim dr() As DataRow = unitInfo.ColInfo.Select("id = '" & rowDt("id") & "'")
                            If dr.Length <> 0 Then
                                rowDt("comment") = dr(0)("name")
                            Else
                                rowDt("comment") = ""
                            End If
                            indexInfo.Cols.Rows.Add(rowDt)
                        Next
                        ' The unit's index array grows in file order.
                        ReDim Preserve unitInfo.Indexs(indexLineCnt)
                        unitInfo.Indexs(indexLineCnt) = indexInfo
                        indexLineCnt += 1

                    ElseIf section = C_A5ER_SEC_VIEW And line.IndexOf(C_A5ER_KEY_VIEW_QUERY) > -1 Then
                        '----------------------------------
                        ' ビューの定義
                        '----------------------------------
                        equalPos = line.IndexOf("=")
                        ' Backticks are removed as well as double quotes, so quoted names reach
                        ' the view formula bare; escapes are decoded last, so \Q still yields a
                        ' quote.
                        picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", "").Replace("`", ""), False)
                        unitInfo.Formula = picData

                    ElseIf section = C_A5ER_SEC_RELATION Then

                        '----------------------------------
                        ' フォーリンキーの情報
                        '----------------------------------
                        Select Case True
                            ' Select Case True takes the first matching key. Because matching is
                            ' by substring anywhere in the line, a value that contains an earlier
                            ' key word is taken by that earlier case.
                            Case line.IndexOf(C_A5ER_KEY_ENTITY1) > -1
                                equalPos = line.IndexOf("=")
                                picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                                fkInfo.RefTableId = picData

                            Case line.IndexOf(C_A5ER_KEY_ENTITY2) > -1
                                equalPos = line.IndexOf("=")
                                picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                                fkInfo.TableId = picData

                            Case line.IndexOf(C_A5ER_KEY_RELATION_TYPE1) > -1
                                equalPos = line.IndexOf("=")
                                picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                                fkInfo.RelType1 = picData

                            Case line.IndexOf(C_A5ER_KEY_RELATION_TYPE2) > -1
                                equalPos = line.IndexOf("=")
                                picData = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)
                                fkInfo.RelType2 = picData

                            ' Fields1=ID,CODE splits into ID and CODE; Fields2 gives the key's own
                            ' columns, and getForeignKeyInfoA5ER pairs the two lists by position.
                            Case line.IndexOf(C_A5ER_KEY_FIELDS1) > -1
                                equalPos = line.IndexOf("=")
                                picData = Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", "")
                                chrBuf = picData.Split({"=", ","}, StringSplitOptions.None)
                                fkInfo.RefCols = chrBuf

                            Case line.IndexOf(C_A5ER_KEY_FIELDS2) > -1
                                equalPos = line.IndexOf("=")
                                picData = Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", "")
                                chrBuf = picData.Split({"=", ","}, StringSplitOptions.None)
                                fkInfo.Cols = chrBuf

                            ' Tried last, so a line is read as the key's name only when no other
                            ' relation key word occurs in it.
                            Case line.IndexOf(C_A5ER_KEY_TBL_ID) > -1
                                equalPos = line.IndexOf("=")
                                fkInfo.ForeignKeyId = encodeSpecialWordA5ER(Mid(line, equalPos + 2, Len(line) - equalPos - 1).Replace("""", ""), False)

                        End Select
                    End If
                End If
            Next

            ' The last section has no following header, so it is stored here under the same rules
            ' as above.
            If name <> "" Then
                '最後のテーブルのカラム情報を付加する。
                ReDim Preserve unitWork(unitWorkCnt)
                unitWork(unitWorkCnt) = unitInfo
            End If
            If fkInfo.TableId <> "" Then
                If fkInfo.ForeignKeyId.Trim = "" Then
                    '外部キー名がない場合は、OAで命名する。
                    fkInfo.ForeignKeyId = "FK_XXX_ID_" & fkCnt.ToString("0000")
                End If
                ReDim Preserve fkWork(fkCnt)
                fkWork(fkCnt) = fkInfo
            End If
        End If

        ' unitWork and fkWork start empty, so when nothing is stored, each holds no element.
        dataA5er.UnitInfo = unitWork
        dataA5er.FKInfo = fkWork

        ' oConn is the typA5ERInfo itself, which the other public functions take back as iCon.
        oDBTypeName = dataA5er.DBTypeName
        oConn = dataA5er

        ' The result is True on every path, including a missing file.
        getConnectionA5ER = True
    End Function

    ''' <summary>
    ''' Rewrites the type (position 2) and default (position 5) of a split column. unitRec is the
    ''' same array as iColInfo, so the caller's array changes too, and later checks read values that
    ''' earlier steps have already rewritten. Examples: type "int auto_increment" with an empty
    ''' default becomes type "int" with default auto_increment; type "bigint" with default
    ''' nextval('s') becomes serial8 with an empty default; a default that contains nextval without
    ''' starting with it becomes ALWAYS. The case of the words written follows retUpperLower with
    ''' iIdUpperLower.
    ''' </summary>
    Private Function editSequenceCol(ByVal iColInfo As Object, ByVal iIdUpperLower As EnmUpLo)
        Dim unitRec
        unitRec = iColInfo
        If iColInfo(2).ToString.IndexOf("auto_increment") > -1 Then
            unitRec(2) = iColInfo(2).ToString.Replace("auto_increment", "").Trim
            unitRec(5) = retUpperLower("auto_increment", iIdUpperLower)
        End If
        ' The leading-nextval test ignores case, but the fallback nextval test and the
        ' auto_increment and identity tests are case-sensitive.
        If Mid(iColInfo(5).ToString, 1, 7).ToLower = "nextval" Then
            ' Only a type that is exactly bigint, in any case, gets serial8; bigint with extra
            ' text gets serial.
            If iColInfo(2).ToString.ToLower = "bigint" Then
                unitRec(2) = retUpperLower("serial8", iIdUpperLower)
            Else
                unitRec(2) = retUpperLower("serial", iIdUpperLower)
            End If
            unitRec(5) = ""

        ElseIf iColInfo(5).ToString.IndexOf("nextval") > -1 Then
            '---------------------
            ' オラクル
            '---------------------
            unitRec(5) = retUpperLower("ALWAYS", iIdUpperLower)
        End If

        If iColInfo(2).ToString.IndexOf("identity") > -1 Then
            'IDENTITYを変換
            unitRec(2) = iColInfo(2).ToString.Replace("identity", "").Trim
            unitRec(5) = retUpperLower("identity", iIdUpperLower)
        End If

        editSequenceCol = unitRec
    End Function

    ''' <summary>
    ''' The name depends only on iIdx, padded to four digits, so 7 gives FK_XXX_ID_0007; the DB type
    ''' and key info arguments do not affect it.
    ''' </summary>
    Private Function creForeignKeyId(ByVal iDBtype As EnmDBWeb, _
                                     ByVal iForeignKeyInfo As Object, _
                                     ByVal iIdx As Long) As String
        '----------------------------------------
        '外部キー名がない場合は、SSで命名する。
        '----------------------------------------
        creForeignKeyId = "FK_XXX_ID_" & iIdx.ToString("0000")
    End Function

    ''' <summary>
    ''' Decodes the file's escapes: \n becomes CRLF, \Q a double quote and \q a single quote,
    ''' matched case-sensitively. iSw does not change the result.
    ''' </summary>
    Private Function encodeSpecialWordA5ER(iWord As String, Optional iSw As Boolean = True) As String
        encodeSpecialWordA5ER = iWord.Replace("\n", vbCrLf).Replace("\Q", """").Replace("\q", "'")
    End Function

    '****************************************************************************************************
    '  getTableListA5ER関数
    '     機能: テーブル/ビュー一覧を作成する。
    '     引数: iCon        : (O)コネクション
    '           iSettings   : (I)設定値クラス
    '           oTableList  : (O)テーブル一覧
    '     戻値: True:成功、False:失敗
    '****************************************************************************************************
    Public Function getTableListA5ER(ByRef iCon As typA5ERInfo, _
                                     ByVal iSettings As TypSettings, _
                                     ByRef oTableList As DataTable) As Boolean

        ' getInitTableList supplies the empty table whose columns are filled below.
        Dim dt As DataTable = getInitTableList()
        Dim row As DataRow

        For Each a5 In iCon.UnitInfo
            row = dt.NewRow
            row("objid") = a5.Id
            row("objname") = a5.Name
            row("objcomment") = a5.Comment
            row("tag") = a5.Tag
            ' Fields the file does not provide get fixed values: an empty schema, an empty primary
            ' key id, an empty original id and DDL, and "0" in the flag columns.
            row("schema") = ""
            ' objtypeno holds the Table or View value that the section set during parsing.
            row("objtypeno") = a5.ObjectType
            row("primarykeyid") = ""
            row("addtableflg") = CStr(0)
            row("orgobjid") = ""
            row("createddl") = ""
            row("exist_idx") = CStr(0)
            row("exist_fk") = CStr(0)
            row("exist_tr") = CStr(0)
            dt.Rows.Add(row)
        Next
        ' Sorting through a DataView and ToTable yields a new table ordered by objid, so callers
        ' see the units by id rather than in file order.
        Dim dv = New DataView(dt)
        dv.Sort = "objid"

        oTableList = dv.ToTable

        getTableListA5ER = True

        Select Case iSettings.DBType
            Case EnmDBWeb.SQLServer
            '------------------
            '  SQL Server
            '------------------

            Case EnmDBWeb.Oracle
            '------------------
            '   Oracle
            '------------------

            Case EnmDBWeb.MySQL
            '------------------
            '  MySQL
            '------------------
            Case EnmDBWeb.PostgreSQL

        End Select
    End Function

    '****************************************************************************************************
    '  getTableInfoA5ER関数
    '     機能: テーブル情報を作成する。
    '     引数: iCon        : (O)コネクション
    '           iSettings   : (I)設定値クラス
    '           iTableH     : (I)テーブルヘッダー
    '           oTableInfo  : (O)テーブル定義
    '     戻値: True:成功、False:失敗
    '****************************************************************************************************
    Public Function getTableInfoA5ER(ByRef iCon As typA5ERInfo, _
                                     ByVal iSettings As TypSettings, _
                                     ByVal iTableH As DataRow, _
                                     ByRef oTableInfo As Collection) As Boolean

        Dim tableInfo As typA5ERUnitInfo
        Dim wkInfo As Collection
        tableInfo = New typA5ERUnitInfo("")
        wkInfo = New Collection
        ' The keys are fixed names that the callers read; objtypeno is stored under "objttypeno",
        ' spelled as it stands.
        wkInfo.Add(iTableH("objid"), "tableid")
        wkInfo.Add(iTableH("objname"), "tablename")
        wkInfo.Add(iTableH("objtypeno"), "objttypeno")
        wkInfo.Add(iTableH("objcomment"), "tblcomment")
        wkInfo.Add(iTableH("tag"), "tag")
        wkInfo.Add(iTableH("schema"), "schema")
        wkInfo.Add(iTableH("primarykeyid"), "primarykeyid")

        ' Units are matched by id and the first match is taken. If none matches, tableInfo stays
        ' the empty unit made above, and that unit's ColInfo is what gets passed on.
        For Each a5 In iCon.UnitInfo
            If a5.Id = iTableH("objid") Then
                '------------------------
                ' テーブル/ビューが一致
                '------------------------
                tableInfo = a5
                Exit For
            End If
        Next

        ' ColInfo rows carry no, name, id, type, null, pk, defval, comment and seqopt, as
        ' getConnectionA5ER filled them.
        wkInfo.Add(tableInfo.ColInfo, "tableinfo")

        oTableInfo = wkInfo

        getTableInfoA5ER = True

        Select Case iSettings.DBType
            Case EnmDBWeb.SQLServer
            '------------------
            '  SQL Server
            '------------------

            Case EnmDBWeb.Oracle
            '------------------
            '   Oracle
            '------------------

            Case EnmDBWeb.MySQL
            '------------------
            '  MySQL
            '------------------
            Case EnmDBWeb.PostgreSQL

        End Select
    End Function

    '****************************************************************************************************
    '  getIndexInfoA5ER関数
    '     機能: インデックス定義を作成する。
    '     引数: iCon          : (O)コネクション
    '           iSettings     : (I)設定値クラス
    '           iTableH       : (I)テーブルヘッダー
    '           oIndexInfo    : (O)インデックス定義
    '     戻値: True:成功、False:失敗
    '****************************************************************************************************
    Public Function getIndexInfoA5ER(ByRef iCon As typA5ERInfo, _
                                     ByVal iSettings As TypSettings, _
                                     ByVal iTableH As DataRow, _
                                     ByRef oIndexInfo() As Collection) As Boolean

        Dim wkInfo(-1) As Collection
        Dim wkRec As New Collection
        Dim wkIdx As Long = 0
        Dim tableInfo As New typA5ERUnitInfo("")

        ' Same first-match lookup by id as in getTableInfoA5ER.
        For Each a5 In iCon.UnitInfo
            If a5.Id = iTableH("objid") Then
                '------------------------
                ' テーブル/ビューが一致
                '------------------------
                tableInfo = a5
                Exit For
            End If
        Next

        ' Each index becomes its own Collection with the keys indexid, uniq ("0" or "1") and cols,
        ' whose rows hold no, id and comment.
        For Each indexInfo In tableInfo.Indexs
            wkRec.Add(indexInfo.IndexId, "indexid")
            wkRec.Add(indexInfo.Uniq, "uniq")
            wkRec.Add(indexInfo.Cols, "cols")

            ReDim Preserve wkInfo(wkIdx)
            wkInfo(wkIdx) = wkRec
            wkIdx += 1
            ' A new Collection after each store keeps the stored entries separate.
            wkRec = New Collection
        Next
        oIndexInfo = wkInfo

        getIndexInfoA5ER = True

        Select Case iSettings.DBType
            Case EnmDBWeb.SQLServer
            '------------------
            '  SQL Server
            '------------------

            Case EnmDBWeb.Oracle
            '------------------
            '   Oracle
            '------------------

            Case EnmDBWeb.MySQL
            '------------------
            '  MySQL
            '------------------
            Case EnmDBWeb.PostgreSQL

        End Select
    End Function

    '****************************************************************************************************
    '  getForeignKeyInfoA5ER関数
    '     機能: フォーリンキー定義を作成する。
    '     引数: iCon            : (O)コネクション
    '           iSettings       : (I)設定値クラス
    '           iTableH         : (I)テーブルヘッダー
    '           oForeignKeyInfo : (O)フォーリンキー定義
    '     戻値: True:成功、False:失敗
    '****************************************************************************************************
    Public Function getForeignKeyInfoA5ER(ByRef iCon As typA5ERInfo, _
                                          ByVal iSettings As TypSettings, _
                                          ByVal iTableH As DataRow, _
                                          ByRef oForeignKeyInfo() As Collection) As Boolean

        Dim accForeignKeyInfo(-1) As typA5ERForeignKeyInfo
        Dim foreignKeyInfo As typA5ERForeignKeyInfo
        Dim afForeignKeyCnt As Long = 0

        Dim wkInfo(-1) As Collection
        Dim wkBuf As String
        Dim wkCnt As Long
        Dim wkRec As New Collection
        Dim a5 As typA5ERForeignKeyInfo
        Dim wkDr As DataRow
        Dim cols As DataTable

        ' A key is kept when the row's table is on either side of it and its RelType1 is "1" and
        ' RelType2 is "3"; all other relations are left out.
        For Each a5 In iCon.FKInfo
            '----------------------------------------------------------------------
            ' テーブル/ビュー定義の一致と参照元のフォーリンキー定義を作成する
            '----------------------------------------------------------------------
            If a5.TableId = iTableH("objid") Or a5.RefTableId = iTableH("objid") Then
                If a5.RelType1 = "1" And a5.RelType2 = "3" Then
                    ReDim Preserve accForeignKeyInfo(afForeignKeyCnt)
                    accForeignKeyInfo(afForeignKeyCnt) = a5
                    afForeignKeyCnt += 1
                End If
            End If
        Next

        ' The counter is reused to index the output array.
        afForeignKeyCnt = 0
        For Each foreignKeyInfo In accForeignKeyInfo
            wkRec.Add(foreignKeyInfo.ForeignKeyId, "foreignkeyid")
            wkRec.Add(foreignKeyInfo.OnDelete, "deleterule")
            wkRec.Add(foreignKeyInfo.OnUpdate, "updaterule")
            ' refrev is "0" when the row's table holds the key columns and "1" when it is only the
            ' referenced table; a table that references itself gets "0".
            If foreignKeyInfo.TableId = iTableH("objid") Then
                wkBuf = "0"
            Else
                wkBuf = "1"
            End If
            wkRec.Add(wkBuf, "refrev")

            cols = getInitForeignKeyData()
            ' Cols and RefCols are paired by position, so RefCols needs at least as many entries
            ' as Cols. Fields2=USER_ID with Fields1=ID gives one row with id USER_ID and refid ID.
            For wkCnt = 0 To UBound(foreignKeyInfo.Cols)
                wkDr = cols.NewRow
                wkDr("schema") = ""
                wkDr("tableid") = foreignKeyInfo.TableId
                wkDr("id") = foreignKeyInfo.Cols(wkCnt)
                wkDr("refschema") = ""
                wkDr("reftableid") = foreignKeyInfo.RefTableId
                wkDr("refid") = foreignKeyInfo.RefCols(wkCnt)
                cols.Rows.Add(wkDr)
            Next
            wkRec.Add(cols, "cols")
            ReDim Preserve wkInfo(afForeignKeyCnt)
            wkInfo(afForeignKeyCnt) = wkRec
            afForeignKeyCnt += 1
            wkRec = New Collection
        Next
        oForeignKeyInfo = wkInfo

        getForeignKeyInfoA5ER = True

        Select Case iSettings.DBType
            Case EnmDBWeb.SQLServer
            '------------------
            '  SQL Server
            '------------------

            Case EnmDBWeb.Oracle
            '------------------
            '   Oracle
            '------------------

            Case EnmDBWeb.MySQL
            '------------------
            '  MySQL
            '------------------
            Case EnmDBWeb.PostgreSQL

        End Select
    End Function

    '****************************************************************************************************
    '  getViewInfoA5ER関数
    '     機能: ビュー定義を作成する。
    '     引数: iCon        : (O)コネクション
    '           iSettings   : (I)設定値クラス
    '           iTableH     : (I)テーブルヘッダ
    '           iTableList  : (O)テーブル一覧
    '           oViewInfo   : (O)ビュー定義
    '     戻値: True:成功、False:失敗
    '****************************************************************************************************
    Public Function getViewInfoA5ER(ByRef iCon As typA5ERInfo, _
                                    ByVal iSettings As TypSettings, _
                                    ByVal iTableH As DataRow, _
                                    ByVal iTableList As DataTable, _
                                    ByRef oViewInfo As Collection) As Boolean

        Dim viewInfo As typA5ERUnitInfo
        Dim useTableList() As String = {}
        Dim wkInfo As Collection
        viewInfo = New typA5ERUnitInfo("")
        wkInfo = New Collection

        ' Same first-match lookup; an unmatched id leaves the empty unit, and that unit's Formula
        ' is what gets passed on.
        For Each a5 In iCon.UnitInfo
            If a5.Id = iTableH("objid") Then
                '------------------------
                ' テーブル/ビューが一致
                '------------------------
                viewInfo = a5
                Exit For
            End If
        Next

        wkInfo.Add(iTableH("objid"), "viewid")
        wkInfo.Add(viewInfo.Formula, "viewformula")
        ' getUseTables receives the formula and the full table list, and the names it returns are
        ' joined with commas.
        useTableList = getUseTables(iSettings,
                                    viewInfo.Formula,
                                    iTableList)
        wkInfo.Add(String.Join(",", useTableList), "viewusetablelist")
        oViewInfo = wkInfo

        getViewInfoA5ER = True

        Select Case iSettings.DBType
            Case EnmDBWeb.SQLServer
            '------------------
            '  SQL Server
            '------------------

            Case EnmDBWeb.Oracle
            '------------------
            '   Oracle
            '------------------

            Case EnmDBWeb.MySQL
            '------------------
            '  MySQL
            '------------------
            Case EnmDBWeb.PostgreSQL

        End Select

    End Function

    '****************************************************************************************************
    '  getDBTypeWeb関数
    '     機能: DBの種類を取得する
    '     引数: iConn    : (I)コネクション
    '     戻値: DB_ORACLE                        : Oracle
    '           DB_MYSQL                        : MySql
    '           DB_SQL_SERVER                    : SQL Server
    '           DB_POSTGRE                        : PostgreSQL
    '****************************************************************************************************
    Public Function getDBTypeWeb(ByVal iConn As Object) As EnmDBWeb
        ' Reads the item "DBType" from iConn through late binding on its default member and
        ' converts it to EnmDBWeb.
        getDBTypeWeb = CType(iConn("DBType"), EnmDBWeb)
    End Function

    '===============================================================================
    '   機種依存文字変換（get）
    '       契機    ：  取得時
    '       条件    ：  エンコードを行う場合
    '       対象列  ：  定義(columns)
    '                   制約(constraints)
    '                   INDEX(indexes)の式
    '       理由    ：  連結で使用するカンマを区切り文字として保持する時用の
    '                   特殊文字に変換
    '===============================================================================
    Public Function encCommaA5ER(ByVal iData As String) As String
        ' Only quoted values are carried into the result, without their quotes and with inner
        ' commas written as [comma]; text between a closing quote and the next opening quote is
        ' copied as it is. Text before the first quote and after the last closing quote is
        ' dropped, and so is a value whose opening quote has no partner. Example: "a,b","c"
        ' becomes a[comma]b,c.
        Dim oDataWk As String
        Dim fgBgn As Boolean = False
        Dim spstart As Integer = 1
        Dim sp_bgn_pos As Integer
        Dim sp_end_pos As Long
        Dim bgn_point As Long
        Dim len_char As Long
        Dim data As String = ""

        ' Starting sp_end_pos at the length makes the between-quotes length negative at the first
        ' opening quote, which is why leading text is never copied.
        sp_end_pos = iData.Length
        Do While True
            ' InStr positions are one-based, and spstart moves one past each quote found, so
            ' quotes are taken strictly in turn as opening and closing.
            sp_bgn_pos = InStr(spstart, iData, """", CompareMethod.Text)
            If sp_bgn_pos <= 0 Then
                '-------------------------------
                '  文字変換対象文字が存在しない
                '-------------------------------
                Exit Do
            End If
            If fgBgn = True Then
                '-----------------------
                '  終了のダブルクォート
                '-----------------------
                sp_end_pos = sp_bgn_pos - 1
                ' For "a,b" opened at position 1 and closed at 5, bgn_point is 2 and sp_end_pos is
                ' 4, giving the three characters a,b.
                len_char = sp_end_pos - bgn_point + 1
                If len_char > 0 Then
                    oDataWk = Mid$(iData, bgn_point, len_char)
                Else
                    oDataWk = ""                    '２つのダブルクォートが連続している場合、空にする
                End If
                data = data & oDataWk.Replace(",", "[comma]")

                fgBgn = False
            Else
                '-----------------------
                '  開始のダブルクォート
                '-----------------------
                bgn_point = sp_bgn_pos + 1
                ' This is the length of the text between the previous closing quote and this
                ' opening quote. After a closing quote at 5, an opening quote at 7 gives 8 - 2 - 6
                ' + 1 = 1, which copies the comma at position 6.
                len_char = bgn_point - 2 - (sp_end_pos + 2) + 1
                If len_char > 0 Then
                    oDataWk = Mid$(iData, sp_end_pos + 2, len_char)
                    data = data & oDataWk
                End If
                fgBgn = True
            End If

            spstart = sp_bgn_pos + 1                        '検索開始位置を更新
        Loop

        encCommaA5ER = data
    End Function


End Module
