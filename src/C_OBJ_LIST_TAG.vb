''' <summary>
''' Holds the string keys for one entry in an object list: identity, name, comment, type number,
''' schema, flags, DDL text and existence markers for indexes, foreign keys and triggers. C_XML_TAG
''' repeats these texts as separate literals, not aliases.
''' </summary>
Public Class C_OBJ_LIST_TAG
    Public Const ObjId As String = "objid"
    Public Const ObjName As String = "objname"
    Public Const ObjComment As String = "objcomment"
    Public Const ObjTypeNo As String = "objtypeno"
    Public Const Tag As String = "tag"
    Public Const Schema As String = "schema"
    Public Const PrimaryKeyId As String = "primarykeyid"  ' 20240117 Add
    Public Const AddTableFlg As String = "addtableflg"
    Public Const OrgObjId As String = "orgobjid"
    Public Const CreateDDL As String = "createddl"  ' 20231104 Add Type of ForeignKey and Add DDL of Trigger
    ' 20240902 Add 関連オブジェクト存在情報
    Public Const ExistIdx As String = "exist_idx"
    Public Const ExistFK As String = "exist_fk"
    Public Const ExistTr As String = "exist_tr"
End Class
