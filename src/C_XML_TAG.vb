''' <summary>
''' Collects string keys for definition data: table columns, indexes, views, foreign keys, triggers,
''' source code, code value lists, common information and environment values. Most values are
''' lowercase, but DetailI, DetailF, DetailV, DetailT, AppVer and DefineVer keep mixed case, so any
''' case-sensitive match must use them exactly. C_DB_TAG takes several of its values from here at
''' compile time, so changing such an entry changes both classes.
''' </summary>
Public Class C_XML_TAG
    Public Const Cols As String = "cols"
    Public Const No As String = "no"
    Public Const Id As String = "id"
    Public Const Name As String = "name"
    Public Const Type As String = "type"
    Public Const PK As String = "pk"
    Public Const [Null] As String = "null"
    Public Const Code As String = "code"
    Public Const DefVal As String = "defval"
    Public Const Join As String = "join"
    Public Const Comment As String = "comment"
    Public Const SeqOpt As String = "seqopt"
    Public Const TableInfo As String = "tableinfo"
    ''' <summary>
    ''' Header, Details and Detail are three distinct keys; Details and Detail differ only by the
    ''' trailing s.
    ''' </summary>
    Public Const Header As String = "header"
    Public Const Details As String = "details"
    Public Const Detail As String = "detail"
    ''' <summary>
    ''' DetailI, DetailF, DetailV and DetailT are separate keys that differ from Detail only by a
    ''' capital suffix letter.
    ''' </summary>
    Public Const DetailI As String = "detailI"
    Public Const DetailF As String = "detailF"
    Public Const DetailV As String = "detailV"
    Public Const DetailT As String = "detailT"
    Public Const TableId As String = "tableid"
    Public Const TableName As String = "tablename"
    Public Const TableComment As String = "tablecomment"
    Public Const ViewList As String = "viewlist"
    Public Const IndexInfo As String = "indexinfo"
    Public Const IndexNo As String = "indexno"
    Public Const IndexId As String = "indexid"
    Public Const Uniq As String = "uniq"
    Public Const ColCnt As String = "colcnt"
    Public Const Col As String = "col"
    Public Const ViewInfo As String = "viewinfo"
    Public Const ViewId As String = "viewid"
    Public Const ViewName As String = "viewname"
    Public Const ViewFormula As String = "viewformula"
    Public Const ViewComment As String = "viewcomment"
    Public Const ForeignKeyInfo As String = "foreignkeyinfo"
    Public Const ForeignKeyId As String = "foreignkeyid"
    '▽ 20170321 add
    Public Const RefRev As String = "refrev"
    '△ 20170321 add
    '▽ 20180106 add
    Public Const DeleteRule As String = "deleterule"
    Public Const UpdateRule As String = "updaterule"
    '△ 20180106 add
    Public Const D_Schema As String = "d_schema"
    Public Const D_TableId As String = "d_tableid"
    Public Const D_Id As String = "d_id"
    Public Const D_RefSchema As String = "d_refschema"
    Public Const D_RefTableId As String = "d_reftableid"
    Public Const D_RefId As String = "d_refid"
    Public Const TriggerInfo As String = "triggerinfo"
    ''' <summary>
    ''' This text starts with triggerinfo, so a prefix match on TriggerInfo would also catch it.
    ''' </summary>
    Public Const TriggerInfoSub As String = "triggerinfosub"
    Public Const TriggerId As String = "triggerid"
    Public Const TriggerName As String = "triggername"
    '▽ 20180129 add トリガファンクションを別作成
    Public Const DefaultTrigger As String = "defaulttrigger"
    '△ 20180129 add トリガファンクションを別作成
    Public Const EventNo As String = "eventno"
    Public Const EventName As String = "eventname"
    Public Const Timing As String = "timing"
    ''' <summary>
    ''' The brackets make Order an escaped identifier; the key itself is plain order.
    ''' </summary>
    Public Const [Order] As String = "order"
    Public Const Source As String = "source"
    ''' <summary>
    ''' This has the same text as C_OBJ_LIST_TAG.CreateDDL but is its own literal.
    ''' </summary>
    Public Const CreateDDL As String = "createddl"  '20231104 Add トリガーのDDL情報
    Public Const TriggerComment As String = "triggercomment"
    Public Const SrcInfo As String = "srcinfo"
    Public Const SrcId As String = "srcid"
    Public Const SrcName As String = "srcname"
    ' 20240221 ソースコメントを追加
    Public Const SrcComment As String = "srccomment"
    ' 20231104 Add ソースヘッダを追加
    Public Const SrcHeader As String = "srcheader"
    Public Const Src As String = "src"
    Public Const CodeInfo As String = "codeinfo"
    Public Const CodeId As String = "codeid"
    Public Const CodeName As String = "codename"
    Public Const CodeValues As String = "codevalues"
    ''' <summary>
    ''' ValueInfo, Value and ValueName all begin with value, so only an exact match tells them
    ''' apart.
    ''' </summary>
    Public Const ValueInfo As String = "valueinfo"
    Public Const Value As String = "value"
    Public Const ValueName As String = "valuename"

    Public Const TableList As String = "tablelist"
    Public Const Schema As String = "schema"

    Public Const CommonInfo As String = "commoninfo"
    ' 20240328 Add
    Public Const InputSrc As String = "inputsrc"
    Public Const DBNumber As String = "dbnumber"
    Public Const DBTypeName As String = "dbtypename"
    Public Const DBVersion As String = "dbversion"
    ' 20240822 Add
    Public Const DBDistinguish As String = "dbdistinguish"
    ' 20240328 Add
    Public Const DBName As String = "dbname"
    ' 20230629 add
    Public Const UseTableList As String = "usetablelist"

    ' 20230802 add
    Public Const ObjId As String = "objid"
    Public Const ObjName As String = "objname"
    Public Const ObjComment As String = "objcomment"
    Public Const ObjTypeNo As String = "objtypeno"
    Public Const Tag As String = "tag"
    Public Const PrimaryKeyId As String = "primarykeyid"  ' 20240117 Add
    Public Const AddTableFlg As String = "addtableflg"
    Public Const OrgObjId As String = "orgobjid"

    ' 20240902 Add 関連オブジェクト存在情報
    Public Const ExistIdx As String = "exist_idx"
    Public Const ExistFK As String = "exist_fk"
    Public Const ExistTr As String = "exist_tr"

    ' 20231202 add
    ' Enviroment
    Public Const AppVer As String = "appVer"
    Public Const DefineVer As String = "defineVer"
    Public Const UrlLinkFlg As String = "urllinkflg"
End Class
