''' <summary>
''' Collects the string keys for database object details: columns, tables, indexes, views and
''' foreign keys. Entries set from C_XML_TAG are compile-time aliases and always carry that class's
''' text. The rest are their own literals, even where the text matches a C_XML_TAG entry, so editing
''' one class does not update the other.
''' </summary>
Public Class C_DB_TAG
    Public Const Cols As String = "cols"
    Public Const No As String = "no"
    Public Const Id As String = "id"
    Public Const RefId As String = "refid"
    Public Const Name As String = "name"
    Public Const Type As String = "type"
    Public Const PK As String = "pk"
    ''' <summary>
    ''' The brackets make Null an escaped identifier; the key itself is the lowercase text.
    ''' </summary>
    Public Const [Null] As String = "null"
    Public Const Code As String = "code"
    Public Const DefVal As String = "defval"
    Public Const Join As String = "join"
    Public Const Comment As String = "comment"
    Public Const SeqOpt As String = "seqopt"
    ''' <summary>
    ''' This key follows C_XML_TAG.TableInfo because the constant is evaluated from it at compile
    ''' time.
    ''' </summary>
    Public Const TableInfo As String = C_XML_TAG.TableInfo
    Public Const TableId As String = C_XML_TAG.TableId
    Public Const RefTableId As String = "reftableid"
    Public Const TableName As String = C_XML_TAG.TableName
    ''' <summary>
    ''' This is not aliased: its text differs from C_XML_TAG.TableComment, so the two are distinct
    ''' keys.
    ''' </summary>
    Public Const TableComment As String = "tblcomment"
    Public Const Tag As String = "tag"
    Public Const ObjTypeNo As String = "objttypeno"
    Public Const Schema As String = "schema"
    Public Const RefSchema As String = "refschema"
    Public Const PrimaryKeyId As String = "primarykeyid"
    Public Const AddTableFlg As String = "addtableflg"
    ''' <summary>
    ''' The identifier says table, but the text is the same as C_OBJ_LIST_TAG.OrgObjId, and the text
    ''' is what acts as the key.
    ''' </summary>
    Public Const OrgTableId As String = "orgobjid"
    Public Const IndexInfo As String = C_XML_TAG.IndexInfo
    Public Const IndexId As String = C_XML_TAG.IndexId
    Public Const Uniq As String = C_XML_TAG.Uniq
    Public Const ViewInfo As String = C_XML_TAG.ViewInfo
    Public Const ViewId As String = C_XML_TAG.ViewId
    Public Const ViewFormula As String = "viewformula"
    Public Const ViewTag As String = "viewtag"
    ' 20240222 Add ビュー同士のテーブル相関関係樹形図作成用
    Public Const ViewUseTableList As String = "viewusetablelist"  '使用テーブルリスト
    Public Const ForeignKeyInfo As String = C_XML_TAG.ForeignKeyInfo
    Public Const ForeignKeyId As String = C_XML_TAG.ForeignKeyId
    '▽ 20170321 add
    Public Const RefRev As String = "refrev"
    '△ 20170321 add
    '▽ 20180106 add
    Public Const DeleteRule As String = "deleterule"
    Public Const UpdateRule As String = "updaterule"
    '△ 20180106 add
End Class
