''' <summary>
''' Defines the key names for the application's settings, grouped into nested classes for input,
''' output, option and SSH tunnel details. Settings is the outermost key, and each nested class
''' gives its own Parent key next to the keys that belong under it. Several key texts repeat across
''' groups: hostip, userid and password appear in both InputInfo and SshTunnelInfo. A key can
''' therefore only be told apart together with its group's Parent.
''' </summary>
Public Class C_SETTINGS_TAG
    Public Const Settings As String = "settings"

    '▽A-001
    Public Class InputInfo
        ''' <summary>
        ''' Group key for the connection details and Excel import settings that follow.
        ''' </summary>
        Public Const Parent As String = "inputinfo"
        Public Const DBType As String = "dbtype"
        Public Const PortNo As String = "portno"
        Public Const HostIP As String = "hostip"
        Public Const DBName As String = "dbname"
        ' 20231015 Upd 接続IDをTNS情報→接続名に変更 -------------->>>>>
        ' 20231010 　Oracle TNS対応
        Public Const TNSName As String = "tnsname"
        ' 20231015 -------------<<<<<
        Public Const Schema As String = "schema"
        Public Const SchemaFlg As String = "schemaflg"      ' DBへのログインに使用したスキーマの「そのユーザ全体」設定
        Public Const UserId As String = "userid"
        Public Const Password As String = "password"
        ''' <summary>
        ''' The key text a5erpath is shorter than the identifier. The string, not the identifier, is
        ''' the key, so renaming the constant leaves the key as it is, but editing the text changes
        ''' it.
        ''' </summary>
        Public Const A5ERFilePath As String = "a5erpath"
        Public Const A5ERMySQL8OverFlg As String = "a5ermysql8overflg"      ' 20240227 Add
        Public Const SQLiteFilePath As String = "sqlitepath"                ' 20231020 SQLite対応
        Public Const AddTableColFlg As String = "addtablecolflg"            ' 20231010 追加テーブル定義ファイルにテーブル/カラム情報出力フラグ
        Public Const SynonymsFlg As String = "synonymsflg"  ' 20231010 同義語出力フラグ
        ' 20231105 Add 既存定義情報Excelインポート機能の追加 --------------------------------------------------------<<<<<
        Public Const ExcelDefinePath As String = "exceldefinepath"                  '既存定義書Excelファイル
        Public Const ExcelDefineType As String = "exceldefinetype"                  '既存定義書Excel設定タイプ
        Public Const ExcelDefineDBType As String = "exceldefinedbtype"              '既存定義書Excelが対象とするDB種類 20240111 Add
        ''' <summary>
        ''' ExcelDefineChkFlg and ExcelDefineChkFlg2 are two distinct keys whose texts differ only
        ''' by the trailing 2.
        ''' </summary>
        Public Const ExcelDefineChkFlg As String = "exceldefinechkflg"              '変更点チェックフラグ
        Public Const ExcelDefineChkFlg2 As String = "exceldefinechkflg2"            '変更点チェックフラグ 20240109 Add
        ' 20231105 ----------------------------------------------------------------------------------------------------------->>>>>
        ' 20231109 Add 追加定義情報Excelインポート機能の追加 --------------------------------------------------------<<<<<
        Public Const AddExcelDefineFlg As String = "addexceldefineflg"              '追加定義書Excelファイル使用
        Public Const AddExcelDefinePath As String = "addexceldefinepath"            '追加定義書Excelファイル
        Public Const AddExcelDefineType As String = "addexceldefinetype"            '追加定義書Excel設定タイプ
        ' 20231109 ----------------------------------------------------------------------------------------------------------->>>>>
    End Class
    '△A-001
    Public Class OutputInfo
        ''' <summary>
        ''' Group key for output settings; its constants cover HTML and Excel output.
        ''' </summary>
        Public Const Parent As String = "outputinfo"
        Public Const OutHtmlFlg As String = "outhtmlflg"
        ' 20231218 Add
        Public Const HtmlColorSet As String = "htmlcolorset"
        Public Const OutExcelFlg As String = "outexcelflg"
        Public Const ExcelType As String = "exceltype"
        Public Const ExcelPaperSize As String = "excelpapersize"    ' 20231210 Add
        ''' <summary>
        ''' The text excelversion is longer than the identifier ExcelVer, so search by the string
        ''' when tracing this key.
        ''' </summary>
        Public Const ExcelVer As String = "excelversion"
        Public Const ExcelVerOptFlg As String = "excelveroptflg" ' 20240512 Add
        Public Const ExcelOutDate As String = "exceloutdate"     ' 20240512 Add
        Public Const ExcelOutDateSystemFlg As String = "exceloutdatesystemflg" ' 20240512 Add
        ''' <summary>
        ''' ExcelOutVerOptFlg and ExcelVerOptFlg are different keys despite their similar names.
        ''' </summary>
        Public Const ExcelOutVerOptFlg As String = "exceloutveroptflg" ' 20240705 Add
        Public Const ExcelDetVerOutFlg As String = "exceldetveroutflg" ' 20240702 Add IBM-i対応
        Public Const ExcelDetTagOutFlg As String = "exceldettagoutflg" ' 20240919 Add
    End Class
    '▽A-004 for FileID
    Public Class OptionInfo
        Public Const Parent As String = "optioninfo"
        Public Const HtmlTitle As String = "htmltitle"
        ''' <summary>
        ''' This is lowercase definever, a different text from C_XML_TAG.DefineVer (defineVer), so
        ''' the two do not share a key.
        ''' </summary>
        Public Const DefineVer As String = "definever"
        Public Const DefineVerOpt As String = "defineveropt"    ' 20230405 Add
        Public Const DefineVerDisp As String = "defineverdisp"
        ' 20220622 追加
        Public Const ColCommentToNameFlg As String = "colcommenttonameflg"  ' カラムコメントをカラム名に設定する
        Public Const ColNameToCommentFlg As String = "colnametocommentflg"  ' カラム名をカラムコメントに設定する
        Public Const CreateTableCsvFlg As String = "createtablecsvflg"
        Public Const BackupFlg As String = "backupflg"  ' 20220706
        Public Const IdUpperLower As String = "idupperlower"  ' 20230502 add
        ' 20220706
        Public Const ExclusionTables As String = "exclusiontables" ' 除外テーブル
        ' 20220926
        Public Const TargetView As String = "targetview"  ' ビュー対象フラグ
        Public Const TargetTrigger As String = "targettrigger"  ' トリガー対象フラグ
        Public Const TargetFunction As String = "targetfunction"  ' ファンクション対象フラグ
        Public Const TargetSeq As String = "targetseq"  ' シーケンス対象フラグ add 20230608
        ' 20231225
        Public Const LogoPicEnabled As String = "logpicenabled"
        Public Const LogoPicFilePath As String = "logpicfilepath"
        Public Const LogoPicMode As String = "logpicmode"
        ' 20240514 Add
        Public Const LogoPicModeLvl As String = "logpicmodelvl"
    End Class
    '△A-004 for FileID
    '▽A-005 for SSHトンネル対応
    Public Class SshTunnelInfo
        ''' <summary>
        ''' The group key is sshconnectinfo, which does not follow the class name SshTunnelInfo.
        ''' </summary>
        Public Const Parent As String = "sshconnectinfo"
        Public Const SshFlg As String = "sshflg"
        Public Const SshType As String = "sshtype"
        Public Const HostIP As String = "hostip"
        Public Const UserId As String = "userid"
        Public Const Password As String = "password"
        Public Const AuthKeyFilePath As String = "authkeyfilepath"
    End Class
End Class
