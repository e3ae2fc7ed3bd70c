''' <summary>
''' Column keys for a table-list tag record. Each value is its member name in lower case; changing
''' one changes the key that readers and writers of that field use.
''' </summary>
Public Class C_TBL_LIST_TAG

    ''' <summary>
    ''' テーブルID
    ''' </summary>
    Public Const TableId As String = "tableid"

    ''' <summary>
    ''' テーブル名
    ''' </summary>
    Public Const TableName As String = "tablename"

    ''' <summary>
    ''' テーブルコメント
    ''' </summary>
    Public Const TableComment As String = "tablecomment"

    ''' <summary>
    ''' タグ
    ''' </summary>
    Public Const Tag As String = "tag"

    ''' <summary>
    ''' オブジェクト種別
    ''' </summary>
    Public Const ObjectTypeNo As String = "objecttypeno"

    ''' <summary>
    ''' スキーマ
    ''' </summary>
    Public Const Schema As String = "schema"

    ''' <summary>
    ''' 主キーID
    ''' </summary>
    Public Const PrimaryKeyId As String = "primarykeyid"

    ''' <summary>
    ''' テーブル追加フラグ
    ''' </summary>
    Public Const AddTableFlg As String = "addtableflg"

End Class
