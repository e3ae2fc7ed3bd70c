' Holds program-wide state, constants and helpers for reading database object definitions from a
' live connection, an A5ER source or an Excel definition and writing them out as HTML, Excel or
' CSV. Module-level fields such as pDBType, pPort, pCurrentPath and pSubInfo are single shared
' copies that other modules set and read. TypSettings carries every user option, while
' typCommonInfo, the typA5ER structures, typForeignKeyInfo and the trigger and source structures
' hold table, index, key and code metadata. Free text is stored with encodeWord, which swaps
' punctuation for bracketed tokens such as [comma]. It is turned back per target with decodeWord
' (Excel or HTML) or decodeWordJS (script literals), while encodeCSV and decodeCSV only protect
' commas for the files that getCsvFile and getCsv read back. The remaining helpers write logs,
' clear output folders, format version text, apply identifier case rules and test a database
' connection, optionally through an SSH tunnel.
Imports Renci.SshNet
Imports System.Data.Common


''' <summary>
''' Public fields here exist once for the whole process and are visible to every module. Fields with
''' an initializer get that value when the module is first used; the rest keep their type's default
''' (Nothing, False or 0) until other code assigns them.
''' </summary>
Module modCommon

    ''' <summary>
    ''' メイン画面タイトル
    ''' </summary>
    ''' <remarks></remarks>
    Public pMainFromText As String
    ''' <summary>
    ''' 前回選択DB
    ''' </summary>
    ''' <remarks></remarks>
    Public pPreSelectDB As EnmDB
    ''' <summary>
    ''' 対象DB種類
    ''' </summary>
    ''' <remarks></remarks>
    Public pDBType As EnmDB
    ''' <summary>
    ''' 接続ポート
    ''' </summary>
    ''' <remarks></remarks>
    Public pPort As UShort
    ''' <summary>
    ''' カレントパス
    ''' </summary>
    ''' <remarks></remarks>
    Public pCurrentPath As String
    ''' <summary>
    ''' サブ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public pSubInfo As clsSubInfo

    ''' <summary>
    ''' エクセルサブバージョン
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SUB_VER As String = "i250401"
    ''' <summary>
    ''' エクセルサブバージョン出力セル
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SUB_VER_CELL As String = "D1"


    ''' <summary>
    ''' CSV出力時のカンマエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_COMMA As String = "[comma]"
    ''' <summary>
    ''' CSV出力時のクォートエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_QUOTE As String = "[quote]"
    ''' <summary>
    ''' CSV出力時のダブルクォートエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_DBL_QUOTE As String = "[dblquote]"
    ''' <summary>
    ''' CSV出力時のバッククォートエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_BK_QUOTE As String = "[bkquote]"
    ''' <summary>
    ''' CSV出力時の￥（バックスラッシュ）エンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_YEN_MARK As String = "[yenmark]"
    ''' <summary>
    ''' CSV出力時のピリオドエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_PERIOD As String = "[period]"
    ''' <summary>
    ''' CSV出力時のハッシュキーエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_HASHKEY As String = "[hashkey]"
    ''' <summary>
    ''' CSV出力時のコロンエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_COLON As String = "[colon]"
    ''' <summary>
    ''' CSV出力時のセミコロンエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_SEMICOLON As String = "[semicolon]"
    ''' <summary>
    ''' CSV出力時のイコールエンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_EQUAL As String = "[equal]"
    ''' <summary>
    ''' CSV出力時の改行エンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_CRLF As String = "[crlf]"
    ''' <summary>
    ''' CSV出力時の開き括弧エンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_LT As String = "[lt]"
    ''' <summary>
    ''' CSV出力時の閉じ括弧エンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CSV_GT As String = "[gt]"

    ''' <summary>
    ''' データなし用定数
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_NO_DATA As String = "XXXXXX"

    ''' <summary>
    ''' XML出力共通キー名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_OUTPUT_XML_COMMON As String = "commoninfo"
    ''' <summary>
    ''' XML出力用キー名：DBType
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_DB_TYPE As String = "DBType"
    ''' <summary>
    ''' XML出力用キー名：テーブル一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLE_LIST As String = "TableList"
    ''' <summary>
    ''' XML出力用キー名：テーブル一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLES As String = "Tables"
    ''' <summary>
    ''' XML出力用キー名：シート名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_SHEET_NAME As String = "SheetName"
    ''' <summary>
    ''' XML出力用キー名：テーブルID
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLE_ID As String = "TableId"
    ''' <summary>
    ''' XML出力用キー名：テーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLE_NAME As String = "TableName"
    ''' <summary>
    ''' XML出力用キー名：コメント
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLE_COMMENT As String = "Comment"
    ''' <summary>
    ''' XML出力用キー名：タグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLE_TAG As String = "Tag"
    ''' <summary>
    ''' XML出力用キー名：オブジェクトタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_OBJ_TYPE As String = "ObjType"
    ''' <summary>
    ''' XML出力用キー名：テーブル情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_TABLE_INFO As String = "TableInfo"
    ''' <summary>
    ''' XML出力用キー名：インデックス情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_INDEX_INFO As String = "IndexInfo"
    ''' <summary>
    ''' XML出力用キー名：ビュー情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_VIEW_INFO As String = "ViewInfo"
    ''' <summary>
    ''' XML出力用キー名：外部キー情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_FOREIGN_KEYS As String = "ForeignKeys"
    ''' <summary>
    ''' XML出力用キー名：外部キーID
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_FOREIGN_KEY_ID As String = "ForeignKeyId"
    ''' <summary>
    ''' XML出力用キー名：FK参照
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_FOREIGN_KEY_COLS As String = "ForeignKeyCols"
    ''' <summary>
    ''' XML出力用キー名：FK元
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_KEY_FOREIGN_KEY_COLS_R As String = "ForeignKeyColsR"

    ''' <summary>
    ''' コマンドライン引数：リンクワードを使用しない
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_CMD_ARG_NOT_LINK_WORD = "taltetradatabasedefine6789"

    ''' <summary>
    ''' XMLタグ：リンクタグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_XML_TAG_LINK_SW = "urllinkflg"

    ''' <summary>
    ''' PostgreSQL公開スキーマ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_POSTGRESQL_PUBLIC As String = "public"

    ''' <summary>
    ''' 日本国カルチャーコード(共通)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_JAPAN_CULTURE As String = "ja-JP"

    ''' <summary>
    ''' エクセルシート：表紙
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_COVER As String = "COVER"
    ''' <summary>
    ''' エクセルシート：目次
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_LIST As String = "LIST"
    ''' <summary>
    ''' エクセルシート：テーブル
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_TABLE As String = "TABLE"
    ''' <summary>
    ''' エクセルシート：エラーワーニング一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_ERR_WARN As String = "ERRWARN"

    ''' <summary>
    ''' A5M2シート名：サマリ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_A5_SUMMARY As String = "サマリ"
    ''' <summary>
    ''' A5M2シート名：テーブル一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_A5_LIST As String = "テーブル一覧"
    ''' <summary>
    ''' A5M2シート名：エンティティ一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_SHEET_A5_LIST2 As String = "エンティティ一覧"

    ''' <summary>
    ''' A5M2：テーブルラベル：ビューのソース
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_VIEW As String = "ビューのソース"
    ''' <summary>
    ''' A5M2：テーブルラベル：テーブル情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_TABLE = "テーブル情報"
    ''' <summary>
    ''' A5M2：テーブルラベル：エンティティ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_ENTITY = "エンティティ情報"
    ''' <summary>
    ''' A5M2：ラベル：論理テーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_LOGI_TBL = "論理テーブル名"
    ''' <summary>
    ''' A5M2：ラベル：物理テーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_PHYSI_TBL = "物理テーブル名"
    ''' <summary>
    ''' A5M2：ラベル：論理名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_LOGI_COL = "論理名"
    ''' <summary>
    ''' A5M2：ラベル：物理名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_PHYSI_COL = "物理名"
    ''' <summary>
    ''' A5M2：ラベル：カラム情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_COLUMN = "カラム情報"
    ''' <summary>
    ''' A5M2：ラベル：インデックス情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_INDEX = "インデックス情報"
    ''' <summary>
    ''' A5M2：ラベル：制約情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_CTRL = "制約情報"
    ''' <summary>
    ''' A5M2：ラベル：外部キー情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_FK = "外部キー情報"
    ''' <summary>
    ''' A5M2：ラベル：外部キー情報(PK側)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_FK_PK = "外部キー情報(PK側)"
    ''' <summary>
    ''' A5M2：ラベル：トリガー情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_A5_TRIGGER = "トリガー情報"

    ''' <summary>
    ''' Dad-api：テーブルラベル：テーブル定義書
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_DD_DEFINE = "テーブル定義書"
    ''' <summary>
    ''' Dad-api：テーブルラベル：項目名
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_DD_COL_NAME = "項目名"
    ''' <summary>
    ''' Dad-api：テーブルラベル：初期値
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_DD_INI_VAL = "初期値"
    ''' <summary>
    ''' Dad-api：テーブルラベル：更新者
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_DD_UPDATE = "更新者"
    ''' <summary>
    ''' Dad-api：テーブルラベル：説明
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_EXCEL_LABEL_DD_EXPLAIN = "説明"

    ''' <summary>
    ''' フォーマットリンク出力セル
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_LINK_FORMAT_CELL As String = "C1"

    ''' <summary>
    ''' 差分用シート：バージョン
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_NAME_VERSION As String = "VERSION"
    ''' <summary>
    ''' 差分用シート：作成日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_NAME_CREATED_DATE As String = "CREATED_DATE"

    ''' <summary>
    ''' テンプレート：一覧情報開始位置
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_TEMPLETE_LST_ROW_ST As Integer = 3
    ''' <summary>
    ''' テンプレート：各種テーブル情報開始位置
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_TEMPLETE_TBL_ROW_ST As Integer = 7

    ''' <summary>
    ''' シェルコマンド
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_ON As String = "1"
    ''' <summary>
    ''' シェルコマンド
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_OFF As String = "0"

    ''' <summary>
    ''' Oracle接続DLLファイル
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_ODP_NET_DLL_PATH As String = ".\Oracle.ManagedDataAccess.dll"
    ''' <summary>
    ''' Oracle接続DLL
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DLL_ERR_TITLE As String = "Oracle接続モジュールなしエラー"
    ''' <summary>
    ''' Oracle接続DLL
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DLL_ERR_MSG As String = ".\Oracle.ManagedDataAccess.dll が見つかりません" & vbCrLf &
                                           "Oracle公式サイトよりダウンロードしてセットして下さい" & vbCrLf &
                                           "　※マニュアルを参照下さい(ダウンロード方法記載しています)"

    ''' <summary>
    ''' A5ERデータカラムピッチ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_COL_ST As Integer = 2
    ''' <summary>
    ''' A5ERデータ行ピッチ
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_ROW_ST As Integer = 3

    ''' <summary>
    ''' MySQLデフォルトポート
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_PORT_MYSQL As Integer = 3306
    ''' <summary>
    ''' Oracleデフォルトポート
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_PORT_ORACLE As Integer = 1521
    ''' <summary>
    ''' PostgreSQLデフォルトポート
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_PORT_POSTGRESQL As Integer = 5432
    ''' <summary>
    ''' SQLServerデフォルトポート
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_PORT_SQLSERVER As Integer = 1433

    ''' <summary>
    ''' DB種類：MySQL
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_TYPE_NAME_MYSQL As String = "MySQL"
    ''' <summary>
    ''' DB種類：MariaDB
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_TYPE_NAME_MARIADB As String = "MariaDB"
    ''' <summary>
    ''' DB種類：PostgreSQL
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_TYPE_NAME_POSTGRESQL As String = "PostgreSQL"
    ''' <summary>
    ''' DB種類：SQLite
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_TYPE_NAME_SQLite As String = "SQLite"
    ''' <summary>
    ''' DB種類：Oracle
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_TYPE_NAME_ORACLE As String = "Oracle"
    ''' <summary>
    ''' DB種類：SQLServer
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_DB_TYPE_NAME_SQLSERER As String = "SQL Server"

    ''' <summary>
    ''' A5M2 PKパターン
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_A5M2_PRE_FK_ID As String = "FK_XXX_ID_"
    ''' <summary>
    ''' A5M2 IXパターン
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_A5M2_PRE_IX_ID As String = "IX_XXX_ID_"

    ''' <summary>
    ''' コマンド引数 LOGO
    ''' </summary>
    ''' <remarks></remarks>
    Public Const C_LOGO As String = "logo"
    ''' <summary>
    ''' 前回：オートテーブル設定定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pPreAutoCreateTableSw As Boolean = False
    ''' <summary>
    ''' 前回：コメントをカラム名設定定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pPreCommentToNameSw As Boolean = False
    ''' <summary>
    ''' 前回：カラム名をコメント設定定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pPreNameToCommentSw As Boolean = False
    ''' <summary>
    ''' 前回：Excel定義書チェック定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pPreExcelDefineCheck As Boolean = False
    ''' <summary>
    ''' 前回：Excel定義書項目間チェック定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pPreExcelDefineSheetBetweenCheck As Boolean = False
    ''' <summary>
    ''' 日本国カルチャーコード(現実行)ユーザー環境のカルチャー判定用
    ''' </summary>
    ''' <remarks></remarks>
    Public pCultureJapanFlg As Boolean = True
    ''' <summary>
    ''' エクセル存在確認フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public pExcelExits As Boolean = False
    ''' <summary>
    ''' effeXML定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pSchema As String = ""
    ''' <summary>
    ''' effLog定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pLogFile As String = ""
    ''' <summary>
    ''' effコマンド定数
    ''' </summary>
    ''' <remarks></remarks>
    Public pCommandLineArg As String = ""

    ''' <summary>
    ''' effVERSION
    ''' </summary>
    ''' <remarks></remarks>
    Public C_VERSION = Left(System.Windows.Forms.Application.ProductVersion, System.Windows.Forms.Application.ProductVersion.Length - 2)
    ''' <summary>
    ''' effCSVファイル数(csvファイル削除用)
    ''' </summary>
    ''' <remarks></remarks>
    Public C_CSV_FILE_CNT = 8

    ''' <summary>
    ''' These two messages are Public fields declared without an As clause rather than Const, so
    ''' they are Object-typed and any code can reassign them.
    ''' </summary>
    Public C_PROCESS_STOP_MSG = "処理を中断しました"
    Public C_EXCEPTION_MSG_TYPE_EXIST = "選択肢が不明です"

    ''' <summary>
    ''' Numbering starts at A5M2 = 0 and skips 4: MySQL 1, PostgreSQL 2, SQLite 3, Oracle 5, OracleH
    ''' 6, SQLServerW 7, SQLServer 8, Excel 9. Only MySQL, PostgreSQL, SQLite and Oracle share
    ''' numbers with EnmDBWeb; EnmDB.SQLServer is 8 while EnmDBWeb.SQLServer is 6. Convert between
    ''' the two by mapping, as judgeUpperLower does, not by casting.
    ''' </summary>
    Public Enum EnmDB
        A5M2
        MySQL
        PostgreSQL
        SQLite
        ''' <summary>
        ''' The explicit 5 leaves 4 unused, and OracleH, SQLServerW, SQLServer and Excel count on
        ''' from it as 6 to 9.
        ''' </summary>
        Oracle = 5
        OracleH
        SQLServerW
        SQLServer
        Excel
    End Enum

    ''' <summary>
    ''' Starts at 1 with no zero member, so an unassigned EnmDBWeb variable holds 0, which no Select
    ''' Case over these members matches. In judgeUpperLower that case ends with ReservedUpper set to
    ''' False.
    ''' </summary>
    Public Enum EnmDBWeb
        MySQL = 1
        PostgreSQL
        SQLite
        ''' <summary>
        ''' Oracle = 5 skips 4 so that it lines up with EnmDB.Oracle; SQLServer then takes 6.
        ''' </summary>
        Oracle = 5
        SQLServer
    End Enum

    ''' <summary>
    ''' DB, A5ER and EXCEL are 1 to 3 and NONE is 9, the starting value set by typCommonInfo's
    ''' constructor.
    ''' </summary>
    Public Enum EnmInputSrc
        DB = 1
        A5ER
        EXCEL
        NONE = 9
    End Enum

    ''' <summary>
    ''' decodeWord restores angle brackets literally only for EXCEL; HTML and any other value get
    ''' the escaped forms.
    ''' </summary>
    Public Enum EnmOutType
        HTML = 1
        EXCEL
    End Enum

    ''' <summary>
    ''' 出力用紙タイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnmPaperSize
        ''' <summary>
        ''' A4H_1 is 1 and A4V_1 is 2, so the default 0 of an unset OutPaper is not a member.
        ''' </summary>
        A4H_1 = 1
        A4V_1
    End Enum

    ''' <summary>
    ''' PK, IX and FK are 1, 2 and 3; no member is 0.
    ''' </summary>
    Public Enum EnmSystemIdType
        PK = 1
        IX
        FK
    End Enum

    ''' <summary>
    ''' getVersionDisp reads this value. VerNone adds nothing, VerDate adds the current date as
    ''' yyyy/MM/dd, and VerTime adds the date and time as yyyy/MM/dd HH:mm:ss.
    ''' </summary>
    Public Enum EnmVerOpt
        VerNone = 0
        VerDate
        VerTime
    End Enum

    ''' <summary>
    ''' retUpperLower handles None and Upper explicitly and sends every other value, Lower included,
    ''' to lower case. judgeUpperLower chooses ReservedUpper from the same three values.
    ''' </summary>
    Public Enum EnmUpLo
        None = 0
        Upper
        Lower
    End Enum

    ''' <summary>
    ''' A4H, A4V and A5M2 are 1 to 3; this type is used for both ExcelDefineType and
    ''' AddExcelDefineType in TypSettings.
    ''' </summary>
    Public Enum EnmInExcel
        A4H = 1
        A4V
        A5M2
    End Enum

    ''' <summary>
    ''' TypSettings is a value type. Passing it ByVal, as judgeConnectDB does, gives the callee its
    ''' own copy, so changes made there, such as SshBoundHost and SshBoundPort, are not seen by the
    ''' caller. judgeUpperLower takes it ByRef, so its write to ReservedUpper is kept.
    ''' </summary>
    Structure TypSettings
        ''' <summary>
        ''' 対象DB
        ''' </summary>
        ''' <remarks></remarks>
        Public Dbtype As EnmDB
        ''' <summary>
        ''' DB接続用_ホスト
        ''' </summary>
        ''' <remarks></remarks>
        Public Host As String
        ''' <summary>
        ''' DB接続用_ポート
        ''' </summary>
        ''' <remarks></remarks>
        Public Port As UShort
        ''' <summary>
        ''' Oracle DB接続用_Tns
        ''' </summary>
        ''' <remarks></remarks>
        Public Tns As String
        ''' <summary>
        ''' DB接続用_DB名
        ''' </summary>
        ''' <remarks></remarks>
        Public Dbname As String
        ''' <summary>
        ''' DB接続用_スキーマ一覧
        ''' </summary>
        ''' <remarks></remarks>
        Public Schema As String
        ''' <summary>
        ''' DB接続用_スキーマスイッチメインメインテーブル作成
        ''' </summary>
        ''' <remarks></remarks>
        Public SchemaSw As Boolean
        ''' <summary>
        ''' DB接続用_ユーザーID
        ''' </summary>
        ''' <remarks></remarks>
        Public Userid As String
        ''' <summary>
        ''' DB接続用_パスワード
        ''' </summary>
        ''' <remarks></remarks>
        Public Password_text As String
        ''' <summary>
        ''' A5ER_ファイルのパス
        ''' </summary>
        ''' <remarks></remarks>
        Public A5ERPath As String
        ''' <summary>
        ''' A5ER_MySQL8.0以降
        ''' </summary>
        ''' <remarks></remarks>
        Public A5ERMySQL8OverSw As Boolean
        ''' <summary>
        ''' シノニムを含めるスイッチ
        ''' </summary>
        ''' <remarks></remarks>
        Public SynonymsSw As Boolean
        ''' <summary>
        ''' Excel定義書_ファイル名
        ''' </summary>
        ''' <remarks></remarks>
        Public ExcelDefinePath As String
        ''' <summary>
        ''' Excel定義書_タイプ
        ''' </summary>
        ''' <remarks></remarks>
        Public ExcelDefineType As EnmInExcel
        ''' <summary>
        ''' Excel定義書_DB識別
        ''' </summary>
        ''' <remarks></remarks>
        Public ExcelDbtype As EnmDBWeb
        ''' <summary>
        ''' Excel定義書_チェックスイッチ
        ''' </summary>
        ''' <remarks></remarks>
        Public ExcelDefineCheckSw As Boolean
        ''' <summary>
        ''' Excel定義書_項目間チェックスイッチ
        ''' </summary>
        ''' <remarks></remarks>
        Public ExcelDefineBetweenSheetCheckSw As Boolean
        ''' <summary>
        ''' Excel定義書_チェックエラーの設定ファイル
        ''' </summary>
        ''' <remarks></remarks>
        Public ExcelDefineResultPath As String
        ''' <summary>
        ''' Excel定義書_追加分がある場合
        ''' </summary>
        ''' <remarks></remarks>
        Public AddExcelDefineSw As Boolean
        ''' <summary>
        ''' Excel定義書_追加分がある場合のタイプ
        ''' </summary>
        ''' <remarks></remarks>
        Public AddExcelDefineType As EnmInExcel
        ''' <summary>
        ''' Excel定義書_ファイル名
        ''' </summary>
        ''' <remarks></remarks>
        Public AddExcelDefinePath As String
        ''' <summary>
        ''' Excel定義書_チェックエラーの設定ファイル
        ''' </summary>
        ''' <remarks></remarks>
        Public AddExcelDefineResultPath As String
        ''' <summary>
        ''' SQLite DB参照ファイル
        ''' </summary>
        ''' <remarks></remarks>
        Public SQLitePath As String
        ''' <summary>
        ''' CSVのカラム数を統一
        ''' </summary>
        ''' <remarks></remarks>
        Public AddTableColSw As Boolean
        ''' <summary>
        ''' 出力_HTML
        ''' </summary>
        ''' <remarks></remarks>
        Public OutHTML As Boolean
        ''' <summary>
        ''' 出力_HTML_各種出力時の色
        ''' </summary>
        ''' <remarks></remarks>
        Public OutHTMLColor As String
        ''' <summary>
        ''' 出力_EXCEL
        ''' </summary>
        ''' <remarks></remarks>
        Public OutEXCEL As Boolean
        ''' <summary>
        ''' 出力_EXCEL_用紙
        ''' </summary>
        ''' <remarks></remarks>
        Public OutPaper As EnmPaperSize
        ''' <summary>
        ''' 出力_ファイル作成日
        ''' </summary>
        ''' <remarks></remarks>
        Public OutCreDate As String
        ''' <summary>
        ''' 出力_ファイル作成日_現在日時
        ''' </summary>
        ''' <remarks></remarks>
        Public OutCreDateNow As Boolean
        ''' <summary>
        ''' 出力_バージョン入力欄(手入力)
        ''' </summary>
        ''' <remarks></remarks>
        Public OutVersionT As String
        ''' <summary>
        ''' 出力_バージョン入力欄(手動入力用オプション選択)
        ''' </summary>
        ''' <remarks></remarks>
        Public OutVersionOpt As Boolean
        ''' <summary>
        ''' 出力_バージョン記載
        ''' </summary>
        ''' <remarks></remarks>
        Public OutVer As Boolean
        ''' <summary>
        ''' 出力_タグ記載
        ''' </summary>
        ''' <remarks></remarks>
        Public OutTag As Boolean
        ''' <summary>
        ''' 出力_バージョン
        ''' </summary>
        ''' <remarks></remarks>
        Public Version As String
        ''' <summary>バージョンオプション</summary>
        Public VersionOpt As EnmVerOpt
        ''' <summary>HTMLタグに記載するカレントバージョン</summary>
        Public VersionDisp As String
        ''' <summary>HTMLタグに記載するタイトルバージョン</summary>
        Public HtmlPageTitle As String
        ''' <summary>
        ''' 出力_フィールド名コメント反映
        ''' </summary>
        ''' <remarks></remarks>
        Public ColComentToName As Boolean
        ''' <summary>
        ''' 出力_コメントフィールドへ転記
        ''' </summary>
        ''' <remarks></remarks>
        Public ColNameToComment As Boolean
        ''' <summary>
        ''' 出力_CSV
        ''' </summary>
        ''' <remarks></remarks>
        Public CreTableCsv As Boolean
        ''' <summary>
        ''' 大文字小文字
        ''' </summary>
        ''' <remarks></remarks>
        Public IdUpperLower As EnmUpLo
        ''' <summary>
        ''' 前回作成物のファイルバックアップ
        ''' </summary>
        ''' <remarks></remarks>
        Public FileBackupSw As Boolean
        ''' <summary>
        ''' 予約語を大文字にするかのスイッチ
        ''' </summary>
        ''' <remarks></remarks>
        Public ReservedUpper As Boolean
        ''' <summary>
        ''' 除外テーブル選択
        ''' </summary>
        ''' <remarks></remarks>
        Public ExclusionTables As String
        ''' <summary>
        ''' ビュー出力
        ''' </summary>
        ''' <remarks></remarks>
        Public TargetView As Boolean
        ''' <summary>
        ''' トリガー出力
        ''' </summary>
        ''' <remarks></remarks>
        Public TargetTrigger As Boolean
        ''' <summary>
        ''' ファンクション出力
        ''' </summary>
        ''' <remarks></remarks>
        Public TargetFunc As Boolean
        ''' <summary>
        ''' シーケンス出力
        ''' </summary>
        ''' <remarks></remarks>
        Public TargetSequence As Boolean
        ''' <summary>
        ''' ロゴ表示
        ''' </summary>
        ''' <remarks></remarks>
        Public LogoPicEnabled As Boolean
        ''' <summary>
        ''' ロゴ画像パス
        ''' </summary>
        ''' <remarks></remarks>
        Public LogoPicFilePath As String
        ''' <summary>
        ''' ロゴ画像モード
        ''' </summary>
        ''' <remarks></remarks>
        Public LogoPicMode As EnmLogoMode
        ''' <summary>
        ''' ロゴ画像程度
        ''' </summary>
        ''' <remarks></remarks>
        Public LogoPicModeLvl As EnmLogoModeLvl
        ''' <summary>
        ''' SSH スイッチ
        ''' </summary>
        ''' <remarks></remarks>
        Public SshSw As Boolean
        ''' <summary>
        ''' SSH 認証方式
        ''' </summary>
        ''' <remarks></remarks>
        Public SshOpt As EnmSshOpt
        ''' <summary>
        ''' SSH ホスト名
        ''' </summary>
        ''' <remarks></remarks>
        Public SshHost As String
        ''' <summary>
        ''' SSH ユーザー名
        ''' </summary>
        ''' <remarks></remarks>
        Public SshUser As String
        ''' <summary>
        ''' SSH パスワード
        ''' </summary>
        ''' <remarks></remarks>
        Public SshPassword As String
        ''' <summary>
        ''' SSH 秘密鍵ファイルパス
        ''' </summary>
        ''' <remarks></remarks>
        Public SshAuthKeyFilePath As String
        ''' <summary>
        ''' SSH ローカル側ホスト名
        ''' </summary>
        ''' <remarks></remarks>
        Public SshBoundHost As String
        ''' <summary>
        ''' SSH ローカル側ポート
        ''' </summary>
        ''' <remarks></remarks>
        Public SshBoundPort As UInt16
    End Structure

    ''' <summary>
    ''' ロゴ画像モード
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnmLogoMode
        ''' <summary>
        ''' None = 0 is the value of an unset LogoPicMode; Vibration, Seesaw and HeartBeat follow as
        ''' 1 to 3.
        ''' </summary>
        None = 0
        Vibration
        Seesaw
        HeartBeat
    End Enum

    ''' <summary>
    ''' ロゴ画像モード程度
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnmLogoModeLvl
        ''' <summary>
        ''' None = 0 is the value of an unset LogoPicModeLvl; Slowly through Random are 1 to 4.
        ''' </summary>
        None = 0
        Slowly
        Normal
        Fast
        Random
    End Enum

    ''' <summary>
    ''' SSH認証方式選択
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnmSshOpt
        ''' <summary>
        ''' Password is 1 and AuthKey is 2, with no zero member. judgeConnectDB tests only for
        ''' Password, so AuthKey, 0 or any other value takes the private key file path.
        ''' </summary>
        Password = 1
        AuthKey
    End Enum

    ''' <summary>
    ''' トリガー発生イベント番号
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnmTrigerEventNo
        ''' <summary>
        ''' Insert, Update and Delete are 1 to 3, and Unknown is 0 even though it is listed last, so
        ''' an unset variable of this type reads as Unknown.
        ''' </summary>
        Insert = 1
        Update
        Delete
        Unknown = 0
    End Enum

    ''' <summary>
    ''' Values run Common 0, Table 1, TableSyn 2, View 3 and ViewSyn 4, then MView 5 through Seq 14.
    ''' TypSrcInfo.sSrcType is declared with this type.
    ''' </summary>
    Public Enum EnmDBObjectType
        ''' <summary> 該当なし、空文字 </summary>
        Common = 0
        ''' <summary> Table本体 </summary>
        Table
        ''' <summary> Tableシノニム </summary>
        TableSyn
        ''' <summary> View本体 </summary>
        View
        ''' <summary> Viewシノニム</summary>
        ViewSyn
        ''' <summary>
        ''' The explicit 5 equals the value MView would get anyway, so the numbering stays
        ''' continuous and the members after it count on from 5.
        ''' </summary>
        MView = 5
        MViewSyn
        Index
        ForeignKey
        Trigger
        Func
        Proc
        Package
        PackageBody
        Seq
    End Enum

    ''' <summary>関数 共通 引数</summary>
    Structure typCommonInfo
        ''' <summary>入力元</summary>
        Public InputSrc As EnmInputSrc
        ''' <summary>DB番号</summary>
        Public DBNumber As EnmDBWeb
        ''' <summary>DB名</summary>
        Public DBTypeName As String
        ''' <summary>DBバージョン</summary>
        Public DBVersion As String
        ''' <summary>DB固有スイッチ(大文字小文字)</summary>
        Public DBDistinguish As Boolean
        ''' <summary>DB名称</summary>
        Public DBName As String
        ''' <summary>一覧組み立て、コマンドラインオプション</summary>
        Public ObjectList As DataTable
        ''' <summary>空生成</summary>
        Sub New(iSettings As TypSettings)
            ' These defaults are set only through this constructor. A typCommonInfo declared
            ' without New leaves InputSrc at 0, which is not a member of EnmInputSrc, and
            ' ObjectList as Nothing.
            Me.InputSrc = EnmInputSrc.NONE
            ' The display name on the next line is looked up from this converted EnmDBWeb number,
            ' so these two assignments must stay in this order.
            Me.DBNumber = modTableDefine.getDbType(iSettings.Dbtype)
            Me.DBTypeName = modTableDefine.getDBWebName(Me.DBNumber)
            Me.DBVersion = ""
            Me.DBDistinguish = False
            Me.DBName = iSettings.Dbname
            ' Each call builds its own empty list table. A DataTable is a reference type, so
            ' copies of this structure share and change the same table.
            Me.ObjectList = modGetData.getInitTableList()
        End Sub
    End Structure

    ''' <summary>A5ER 関数 引数</summary>
    Structure typA5ERInfo
        ''' <summary>DB番号</summary>
        ''' <remarks></remarks>
        Public DBNumber As EnmDBWeb
        ''' <summary>DB名</summary>
        ''' <remarks></remarks>
        Public DBTypeName As String
        ''' <summary>DBバージョン</summary>
        ''' <remarks></remarks>
        Public DBVersion As String
        ''' <summary>テーブルカラム情報</summary>
        ''' <remarks></remarks>
        Public UnitInfo() As typA5ERUnitInfo
        ''' <summary>外部キー情報</summary>
        ''' <remarks></remarks>
        Public FKInfo() As typA5ERForeignKeyInfo        '外部キー用情報
        ''' <summary>空生成</summary>
        Sub New(iDBNum As EnmDBWeb)
            ' UnitInfo and FKInfo start as empty arrays rather than Nothing, so UBound gives -1
            ' and a For Each over them runs zero times until elements are added.
            Me.DBNumber = iDBNum
            Me.DBTypeName = ""
            Me.DBVersion = ""
            Me.UnitInfo = {}
            Me.FKInfo = {}
        End Sub
    End Structure

    ''' <summary>
    ''' DB ユニット情報
    ''' </summary>
    ''' <remarks></remarks>
    Structure typA5ERUnitInfo
        ''' <summary>切分け用ID</summary>
        ''' <remarks></remarks>
        Public Id As String
        ''' <summary>物理名</summary>
        ''' <remarks></remarks>
        Public Name As String
        ''' <summary>テーブルコメント</summary>
        ''' <remarks></remarks>
        Public Comment As String
        ''' <summary>タグ</summary>
        ''' <remarks></remarks>
        Public Tag As String
        ''' <summary>オブジェクトタイプ</summary>
        ''' <remarks></remarks>
        Public ObjectType As String
        ''' <summary>各種情報</summary>
        ''' <remarks></remarks>
        Public ColInfo As DataTable
        ''' <summary>定義、ビューのソース等</summary>
        ''' <remarks></remarks>
        Public Formula As String
        ''' <summary>制約情報・インデックス情報</summary>
        ''' <remarks></remarks>
        Public Indexs() As typA5ERIndexInfo
        ''' <summary>空生成</summary>
        Sub New(iId As String)
            ' ColInfo gets a new empty table from getInitTableData for each unit, so two units
            ' share a column table only when the structure itself is copied.
            Me.Id = iId
            Me.Name = ""
            Me.Comment = ""
            Me.Tag = ""
            Me.ColInfo = modGetData.getInitTableData()
            Me.Formula = ""
            Me.Indexs = {}
        End Sub
    End Structure

    ''' <summary>
    ''' インデックスタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Structure typA5ERIndexInfo
        ''' <summary>インデックスタイプ</summary>
        ''' <remarks></remarks>
        Public IndexId As String
        ''' <summary>相依区分 (ユニークorユニークでない)</summary>
        ''' <remarks></remarks>
        Public Uniq As String
        ''' <summary>各種情報</summary>
        ''' <remarks></remarks>
        Public Cols As DataTable
        ''' <summary>
        ''' 空生成
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(iId As String)
            ' Uniq starts as the text "0", not a number, and Cols gets its own empty table from
            ' getInitIndexData.
            Me.IndexId = iId
            Me.Uniq = "0"
            Me.Cols = modGetData.getInitIndexData()
        End Sub
    End Structure

    ''' <summary>
    ''' FOREIGN KEY 情報
    ''' </summary>
    ''' <remarks></remarks>
    Structure typA5ERForeignKeyInfo
        '''<summary>切分け用ID</summary>
        Public ForeignKeyId As String
        '''<summary>テーブル</summary>
        Public TableId As String
        '''<summary>テーブルカラム群</summary>
        Public Cols() As String
        '''<summary>制約先テーブル</summary>
        Public RefTableId As String
        '''<summary>制約先テーブルカラム群</summary>
        Public RefCols() As String
        '''<summary>削除時</summary>
        Public OnDelete As String
        '''<summary>更新時</summary>
        Public OnUpdate As String
        '''<summary>FROMタイプ</summary>
        Public RelType1 As String
        '''<summary>TOタイプ</summary>
        Public RelType2 As String
        ''' <summary>
        ''' 空生成
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(iId As String)
            ' Every string field starts as "" and both column arrays start with zero elements, so
            ' comparisons and length checks work without null checks.
            Me.ForeignKeyId = iId
            Me.TableId = ""
            Me.Cols = {}
            Me.RefTableId = ""
            Me.RefCols = {}
            Me.OnDelete = ""
            Me.OnUpdate = ""
            Me.RelType1 = ""
            Me.RelType2 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' This structure has no constructor, so a new typCodeTable has CodeId and TableId as Nothing
    ''' until they are assigned.
    ''' </summary>
    Structure typCodeTable
        '''<summary>codeid</summary>
        Public CodeId As String
        '''<summary>TableID</summary>
        Public TableId() As String
    End Structure

    ''' <summary> エクセル読み込み情報 </summary>
    ''' <remarks></remarks>
    Structure TypTableColInfo
        '''<summary>シート名</summary>
        Public Property sSheetName As String
        '''<summary>テーブルID</summary>
        Public Property sTableId As String
        '''<summary>カラムID</summary>
        Public Property sColId As String
        '''<summary>物理カラム名</summary>
        Public Property sColName As String
        '''<summary>型</summary>
        Public Property sColType As String
        '''<summary>ソートキー</summary>
        Public Property sSortKey As String
        '''<summary>読み込み時カラム位置</summary>
        Public Property lColNo As Long
    End Structure

    ''' <summary> 各外部キー情報 </summary>
    ''' <remarks></remarks>
    Structure typForeignKeyInfo
        '''<summary>切分け用ID</summary>
        Public ForeignKeyId As String
        '''<summary>削除時影響(restrict,cascade)</summary>
        Public OnDelete As String
        '''<summary>更新時影響(restric,cascade)</summary>
        Public OnUpdate As String
        '''<summary>スキーマ</summary>
        Public Schema As String
        '''<summary>テーブル</summary>
        Public TableId As String
        '''<summary>テーブルカラム群</summary>
        Public Cols() As String
        '''<summary>制約先テーブル</summary>
        Public RefTableId As String
        '''<summary>制約先スキーマ</summary>
        Public RefSchema As String
        '''<summary>制約先テーブルカラム群</summary>
        Public RefCols() As String
        ''' <summary>
        ''' 空生成
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(iId As String)
            ' Same empty starting state as typA5ERForeignKeyInfo. Schema and RefSchema are not set
            ' here and stay Nothing until assigned.
            Me.ForeignKeyId = iId
            Me.TableId = ""
            Me.Cols = {}
            Me.RefTableId = ""
            Me.RefCols = {}
            Me.OnDelete = ""
            Me.OnUpdate = ""
        End Sub
    End Structure

    ''' <summary> 各トリガー情報 </summary>
    ''' <remarks></remarks>
    Structure TypTriggerInfo
        '''<summary>トリガーID</summary>
        Public Property sId As String
        '''<summary>トリガー名</summary>
        Public Property sName As String
        '''<summary>イベントNO[1,2,3]</summary>
        Public Property sEventNo As String
        '''<summary>テーブルID</summary>
        Public Property sTableId As String
        '''<summary>タイミング</summary>
        Public Property sTiming As String
        '''<summary>順序</summary>
        Public Property iOrder As Integer
        '''<summary>更新/参照したテーブルカラム</summary>
        Public Property sSource As String
        '''<summary>作成SQL</summary>
        Public Property sCreateDDL As String
        '''<summary>トリガーコメント</summary>
        Public Property sTriggerComment As String
        '''<summary>使用テーブル</summary>
        Public Property sUseTableIds As String
    End Structure

    ''' <summary> 各トリガーHTML用情報 </summary>
    ''' <remarks></remarks>
    Structure TypTriggerHTMLInfo
        '''<summary>トリガーID</summary>
        Public Property sTriggerId As String
        '''<summary>トリガーXML</summary>
        Public Property sTriggerXML As String
        '''<summary>トリガーSrc</summary>
        Public Property sTriggerSrc As String
    End Structure

    ''' <summary> 各ソース情報 </summary>
    ''' <remarks></remarks>
    Structure TypSrcInfo
        '''<summary>タイプ</summary>
        Public Property sSrcType As EnmDBObjectType
        '''<summary>関数、プロシージャID</summary>
        Public Property sSrcId As String
        '''<summary>関数、プロシジャ名</summary>
        Public Property sSrcName As String
        '''<summary>関数、プロシージャヘッダ</summary>
        Public Property sSrcH As String
        '''<summary>関数、プロシージャ Formula</summary>
        Public Property sSrc As String
        '''<summary>関数、プロシージャコメント</summary>
        Public Property sSrcComment As String
        '''<summary>スキーマ</summary>
        Public Property sSchema As String
        '''<summary>使用テーブル</summary>
        Public Property sUseTableIds As String
    End Structure

    ''' <summary>
    ''' Result carrier with two auto-properties; as a structure it starts with GetDataSuccess False
    ''' and OutputTimestamp Nothing.
    ''' </summary>
    Public Structure TypExecResult
        ''' <summary>DB結果取得:失敗</summary>
        Public Property GetDataSuccess As Boolean
        ''' <summary>出力時刻</summary>
        Public Property OutputTimestamp As String
    End Structure

    ''' <summary>
    ''' Builds the version text: the typed version, the timestamp chosen by iVerOpt, or both as
    ''' "typed (timestamp)". For example, iVersion "1.2" with VerDate gives "1.2 (" followed by
    ''' today's date as yyyy/MM/dd and ")". iVersion "" with VerTime gives only the date and time,
    ''' and "" with VerNone gives "".
    ''' </summary>
    Public Function getVersionDisp(ByVal iVersion As String, ByVal iVerOpt As EnmVerOpt) As String
        Dim sReturn As String = ""
        Dim sVersion As String = ""

        sVersion = iVersion

        ' sReturn stays "" for VerNone and for any value outside the enum, because no Case matches
        ' and nothing else sets it.
        Select Case iVerOpt
            Case EnmVerOpt.VerNone
                sReturn = ""
            Case EnmVerOpt.VerDate
                sReturn = Format(Now, "yyyy/MM/dd")
            Case EnmVerOpt.VerTime
                sReturn = Format(Now, "yyyy/MM/dd HH:mm:ss")
        End Select

        '画面入力値が空の場合
        If sVersion = "" Then
            ' When no version was typed, the result is the timestamp alone, or "" when VerNone
            ' left sReturn empty.
            sVersion = sReturn
        Else
            If sReturn <> "" Then
                ' Only a non-empty timestamp is appended, so with VerNone the typed version comes
                ' back unchanged.
                sVersion = sVersion & " (" & sReturn & ")"
            End If
        End If

        Return sVersion

    End Function

    ''' <summary>
    ''' Prepares one field for a comma-separated line. It trims the field, turns commas into the
    ''' [comma] token that decodeCSV turns back, and flattens line breaks to spaces so the field
    ''' stays on one line. Quotes and other characters are left as they are. A Nothing argument
    ''' throws at .Trim.
    ''' </summary>
    Public Function encodeCSV(ByVal iText As String, Optional blnOneSpace As Boolean = False) As String
        Dim sReturn As String

        sReturn = iText.Trim
        sReturn = sReturn.Replace(",", C_CSV_COMMA)
        ' CRLF is replaced before lone CR and LF, so a two-character line break becomes one space
        ' rather than two.
        sReturn = sReturn.Replace(vbCrLf, " ")
        sReturn = sReturn.Replace(vbCr, " ")
        sReturn = sReturn.Replace(vbLf, " ")

        If blnOneSpace Then
            ' Each Replace makes one left-to-right pass, so the result depends on run length. For
            ' 7 spaces, the Space(5) pass leaves 1 plus 2 spaces (3 in all), the Space(4) pass
            ' finds nothing, and the Space(3) pass leaves 1. Line breaks were already turned into
            ' spaces above, so they are shortened here too.
            sReturn = sReturn.Replace(Space(5), Space(1)).Replace(Space(4), Space(1)).Replace(Space(3), Space(1)).Replace(Space(2), Space(1))
        End If

        Return sReturn
    End Function

    Public Function decodeCSV(ByVal iText As String) As String

        ' Only the comma token is reversed; spaces that encodeCSV put in place of line breaks stay
        ' spaces. getCsvFile applies this to each field after splitting, so an encoded comma never
        ' splits a field.
        Return Replace(iText, C_CSV_COMMA, ",")

    End Function

    ''' <summary>
    ''' Swaps twelve punctuation characters for bracketed tokens; for example, "a.b=c" becomes
    ''' "a[period]b[equal]c". The tokens contain only letters and brackets, none of which is
    ''' replaced, so the order of the steps does not matter and no token is encoded twice. Text that
    ''' already spells a token, such as a literal "[period]", passes through unchanged and is later
    ''' read as a period by the decoders.
    ''' </summary>
    Public Function encodeWord(ByVal iText As String) As String
        Dim sReturn As String

        sReturn = iText
        sReturn = Replace(sReturn, ",", C_CSV_COMMA)
        sReturn = Replace(sReturn, "'", C_CSV_QUOTE)
        sReturn = Replace(sReturn, """", C_CSV_DBL_QUOTE)
        sReturn = Replace(sReturn, "`", C_CSV_BK_QUOTE)
        sReturn = Replace(sReturn, "\", C_CSV_YEN_MARK)
        sReturn = Replace(sReturn, ".", C_CSV_PERIOD)
        sReturn = Replace(sReturn, "#", C_CSV_HASHKEY)
        sReturn = Replace(sReturn, ":", C_CSV_COLON)
        sReturn = Replace(sReturn, ";", C_CSV_SEMICOLON)
        sReturn = Replace(sReturn, "=", C_CSV_EQUAL)
        sReturn = Replace(sReturn, "<", C_CSV_LT)
        sReturn = Replace(sReturn, ">", C_CSV_GT)

        ' Turns a Nothing from the Replace chain into "", so callers always get a string back.
        If sReturn Is Nothing Then
            encodeWord = ""
        Else
            encodeWord = sReturn
        End If

    End Function
    ''' <summary>
    ''' ワード文字列をデコードする関数
    ''' </summary>
    ''' <param name="iText">変換する文字列</param>
    ''' <param name="iOutType">出力型式</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks></remarks>
    Public Function decodeWord(ByVal iText As String, ByVal iOutType As EnmOutType) As String
        ' Reverses encodeWord for display. Every token except [lt] and [gt] becomes its original
        ' character; the two angle-bracket tokens follow iOutType. For example, "a[period]b[lt]c"
        ' gives "a.b<c" for EXCEL and "a.b&lt;c" for HTML.
        Dim sReturn As String

        sReturn = iText
        sReturn = Replace(sReturn, C_CSV_COMMA, ",")
        sReturn = Replace(sReturn, C_CSV_BK_QUOTE, "`")
        sReturn = Replace(sReturn, C_CSV_YEN_MARK, "\")
        sReturn = Replace(sReturn, C_CSV_PERIOD, ".")
        sReturn = Replace(sReturn, C_CSV_HASHKEY, "#")
        sReturn = Replace(sReturn, C_CSV_COLON, ":")
        sReturn = Replace(sReturn, C_CSV_SEMICOLON, ";")
        sReturn = Replace(sReturn, C_CSV_EQUAL, "=")
        sReturn = Replace(sReturn, C_CSV_QUOTE, "'")
        sReturn = Replace(sReturn, C_CSV_DBL_QUOTE, """")

        ' For Excel, angle brackets are restored as they are. For HTML they become &lt; and &gt;,
        ' so a name containing them shows as text and is not read as markup.
        If iOutType = EnmOutType.EXCEL Then
            sReturn = Replace(sReturn, C_CSV_LT, "<")
            sReturn = Replace(sReturn, C_CSV_GT, ">")
        Else
            sReturn = Replace(sReturn, C_CSV_LT, "&lt;")
            sReturn = Replace(sReturn, C_CSV_GT, "&gt;")
        End If
        ' Same Nothing guard as in encodeWord, so the result is never Nothing.
        If sReturn Is Nothing Then
            decodeWord = ""
        Else
            decodeWord = sReturn
        End If

    End Function

    ''' <summary>
    ''' ワード文字列をJavaScript用にデコードする関数
    ''' </summary>
    ''' <param name="iText">変換する文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks></remarks>
    Public Function decodeWordJS(ByVal iText As String, Optional ByVal iFlg As Boolean = True) As String
        ' Reverses encodeWord for use inside a script string literal. Quote tokens become \' and
        ' \", the backslash token becomes \\, and the rest become their plain characters, with
        ' angle brackets restored unescaped; for example, "it[quote]s" becomes "it\'s". With iFlg
        ' True the comma token becomes "\,". With iFlg False it is not replaced at all, and
        ' "[comma]" stays in the text.
        Dim sReturn As String

        sReturn = iText
        If iFlg Then
            sReturn = Replace(sReturn, C_CSV_COMMA, "\,")
        End If
        sReturn = Replace(sReturn, C_CSV_QUOTE, "\'")
        sReturn = Replace(sReturn, C_CSV_DBL_QUOTE, "\""")
        sReturn = Replace(sReturn, C_CSV_BK_QUOTE, "`")
        ' The backslash token becomes two backslashes, so the script literal yields one backslash.
        ' The backslashes added by the quote steps above are part of the replacement text, not
        ' tokens, so this step does not double them.
        sReturn = Replace(sReturn, C_CSV_YEN_MARK, "\\")
        sReturn = Replace(sReturn, C_CSV_PERIOD, ".")
        sReturn = Replace(sReturn, C_CSV_HASHKEY, "#")
        sReturn = Replace(sReturn, C_CSV_COLON, ":")
        sReturn = Replace(sReturn, C_CSV_SEMICOLON, ";")
        sReturn = Replace(sReturn, C_CSV_EQUAL, "=")
        sReturn = Replace(sReturn, C_CSV_LT, "<")
        sReturn = Replace(sReturn, C_CSV_GT, ">")

        If sReturn Is Nothing Then
            decodeWordJS = ""
        Else
            decodeWordJS = sReturn
        End If

    End Function

    ''' <summary>
    ''' Normalises every line break to CRLF in three passes: CRLF to LF, LF to CR, then CR to CRLF.
    ''' Traced on a CRLF b LF c CR d: the first pass gives a LF b LF c CR d, the second a CR b CR c
    ''' CR d, and the third a CRLF b CRLF c CRLF d. Without the first pass, an existing CRLF would
    ''' become CR CR and then two CRLFs.
    ''' </summary>
    Public Function changeNewLineCRLF(ByVal iText As String) As String
        'CR->CR+LFに変換(メモ帳等では改行されません)

        Return Replace(Replace(Replace(iText, vbCrLf, vbLf), vbLf, vbCr), vbCr, vbCrLf)

    End Function

    ''' <summary>
    ''' Deletes every file directly inside iDirPath; subdirectories and their contents are not
    ''' touched. A missing directory counts as success. Any error jumps to L0, which logs it and
    ''' returns False, and files deleted before the failure stay deleted.
    ''' </summary>
    Public Function dirFileAllDelete(ByVal iDirPath As String, ByVal iLogPath As String) As Boolean
        On Error GoTo L0
        Dim iFileList() As String

        If System.IO.Directory.Exists(iDirPath) = False Then
            Return True
        End If

        iFileList = System.IO.Directory.GetFiles(iDirPath)

        For Each sFile As String In iFileList
            System.IO.File.Delete(sFile)
        Next

        ' This Return keeps the success path from running on into the L0 handler.
        Return True

L0:

        ' This line runs while the error is being handled, so if writeLog itself fails, that new
        ' error goes to the caller instead of being caught.
        writeLog(iLogPath, "csv delete exception : " & iDirPath & " : " & Err.Number & " : " & Err.Description)
        Return False

    End Function

    ''' <summary>
    ''' ファイル正規表現削除
    ''' </summary>
    ''' <param name="iDirPath">ディレクトリ</param>
    ''' <param name="iRegex">削除パターン</param>
    ''' <param name="iLogPath">ログパス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function dirFileRegexDelete(ByVal iDirPath As String, ByVal iRegex As String, ByVal iLogPath As String) As Boolean
        ' Works like dirFileAllDelete but deletes only the top-level files whose path, as returned
        ' by GetFiles and so beginning with iDirPath, contains a match for iRegex. The Regex is
        ' built after On Error, so an invalid pattern is logged and returns False instead of
        ' throwing. For example, "\.csv$" deletes "out\a.csv" but keeps "out\a.csv.bak".
        On Error GoTo L0
        Dim iFileList() As String
        Dim reg As New System.Text.RegularExpressions.Regex(iRegex)

        If System.IO.Directory.Exists(iDirPath) = False Then
            Return True
        End If

        iFileList = System.IO.Directory.GetFiles(iDirPath)

        For Each sFile As String In iFileList
            ' A match counts only if it is non-empty. A pattern that can match nothing, such as
            ' "x*", finds an empty first match on a path that does not start with x, and that file
            ' is kept.
            If reg.Match(sFile).ToString() <> "" Then
                System.IO.File.Delete(sFile)
            End If
        Next

        Return True

L0:

        writeLog(iLogPath, "csv regex delete exception : " & iDirPath & " : " & Err.Number & " : " & Err.Description)
        Return False

    End Function

    ''' <summary>
    ''' Reads a comma-separated file into oCsvList as an Object array with one String array per
    ''' line, turning [comma] tokens in each field back into commas. Each line keeps however many
    ''' fields it has. A missing file gives an empty array, and the function still returns True. An
    ''' empty line gives a one-element array holding "".
    ''' </summary>
    Public Function getCsvFile(ByVal iCsvPath As String, ByVal iCsvColCnt As Long, ByRef oCsvList As Object, Optional ByVal iDotSw As Boolean = True) As Boolean
        Dim sStr() As String
        Dim sReadText() As Object = {}
        Dim lLine As Long
        Dim i As Long

        If System.IO.File.Exists(iCsvPath) Then
            lLine = 0
            For Each sTmp As String In System.IO.File.ReadLines(iCsvPath)
                sStr = sTmp.Split({","}, StringSplitOptions.None)
                For i = 0 To UBound(sStr)
                    sStr(i) = decodeCSV(sStr(i))
                Next
                ' The array grows by one slot per line, so each row's index is its line number
                ' counted from 0.
                ReDim Preserve sReadText(lLine)
                sReadText(lLine) = sStr
                lLine = lLine + 1
            Next
        End If

        oCsvList = sReadText
        Return True

    End Function

    ''' <summary>
    ''' CSVファイルを文字列配列に変換
    ''' </summary>
    ''' <param name="iCsvPath">CSVファイルパス</param>
    ''' <param name="iColCnt">CSV列数</param>
    ''' <returns>CSVファイル情報(配列)</returns>
    ''' <remarks></remarks>
    Public Function getCsv(ByVal iCsvPath As String, ByVal iColCnt As Long) As String()()
        ' Reads a comma-separated file into a jagged array with exactly iColCnt fields per row:
        ' short lines are padded with "" and long lines are cut. With iColCnt 3, "a,b" gives
        ' {"a","b",""} and "a,b,c,d" gives {"a","b","c"}. Fields are returned as stored, with
        ' [comma] tokens not decoded. There is no existence check, so a missing file throws from
        ' ReadLines to the caller.
        Dim sReadText(-1)() As String
        Dim sStr() As String = {}
        Dim lMaxColNo As Long
        Dim lLine As Long = 0
        Dim lCol As Long

        ' A column count of 0 or less returns the empty array without opening the file.
        If iColCnt <= 0 Then
            getCsv = sReadText
            Exit Function
        End If
        For Each sTmp As String In System.IO.File.ReadLines(iCsvPath)
            ReDim sStr(-1)
            sStr = sTmp.Split({","}, StringSplitOptions.None)
            lMaxColNo = UBound(sStr)
            ' The outer array grows with Preserve so earlier rows are kept, and the new row is
            ' then allocated at full width before it is filled.
            ReDim Preserve sReadText(lLine)
            ReDim sReadText(lLine)(iColCnt - 1)
            For lCol = 0 To iColCnt - 1
                ' lMaxColNo is the last index Split produced; every position past it is filled
                ' with "".
                If lCol > lMaxColNo Then
                    sReadText(lLine)(lCol) = ""
                Else
                    sReadText(lLine)(lCol) = sStr(lCol)
                End If
            Next
            lLine = lLine + 1
        Next

        Return sReadText

    End Function

    ''' <summary>
    ''' Appends one line to iLogPath, creating the file if it is missing, in UTF-8 without a byte
    ''' order mark. The line is prefixed with "[yyyy/MM/dd HH:mm:ss] " unless iTimestampSw is False.
    ''' It always returns True; failures to open or write surface as exceptions to the caller.
    ''' </summary>
    Public Function writeLog(ByVal iLogPath As String, ByVal iOutText As String, Optional ByVal iTimestampSw As Boolean = True) As Boolean

        Dim objEncoding As System.Text.Encoding = New System.Text.UTF8Encoding(False)
        Dim objWriter As New System.IO.StreamWriter(iLogPath, True, objEncoding)
        Dim sLogText As String

        If iTimestampSw Then
            sLogText = "[" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "] " & iOutText
        Else
            sLogText = iOutText
        End If

        objWriter.WriteLine(sLogText)
        ' The writer is closed on every call, so no handle on the log is held between calls.
        objWriter.Close()
        objWriter.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Replaces the whole file with iOutText in UTF-8 without a byte order mark. WriteLine adds a
    ''' line break after the text, so the file always ends with one.
    ''' </summary>
    Public Function overwriteFile(ByVal iFilePath As String, ByVal iOutText As String) As Boolean

        Dim objEncoding As System.Text.Encoding = New System.Text.UTF8Encoding(False)
        Dim objWriter As New System.IO.StreamWriter(iFilePath, False, objEncoding)

        objWriter.WriteLine(iOutText)
        objWriter.Close()
        objWriter.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Returns iRepVal when iTarStr is the String.Empty instance, and iTarStr otherwise. Is
    ''' compares references, not text, and a Nothing argument is returned unchanged.
    ''' </summary>
    Public Function emptyRepValue(ByVal iTarStr As String, ByVal iRepVal As String) As String

        If iTarStr Is String.Empty Then
            Return iRepVal
        Else
            Return iTarStr
        End If

    End Function

    ''' <summary>
    ''' Reports whether the Oracle access library file exists. The path is pCurrentPath followed
    ''' directly by ".\Oracle.ManagedDataAccess.dll", so pCurrentPath must be set before the call
    ''' and must end with a path separator; for example, "D:\tool\" gives
    ''' "D:\tool\.\Oracle.ManagedDataAccess.dll".
    ''' </summary>
    Public Function blnOracle() As Boolean
        Dim blnReturn As Boolean = False
        If (System.IO.File.Exists(pCurrentPath & C_ODP_NET_DLL_PATH) = True) Then
            blnReturn = True
        End If

        Return blnReturn
    End Function

    ''' <summary>
    ''' Applies the case rule to an identifier. None returns it unchanged, Upper upper-cases it, and
    ''' Lower or any value outside the enum lower-cases it. ToUpper and ToLower use the current
    ''' culture. A Nothing id throws for Upper and Lower but comes back as Nothing for None.
    ''' </summary>
    Public Function retUpperLower(ByVal iId As String, ByVal iUpLo As EnmUpLo) As String
        Dim sReturn As String
        Select Case iUpLo
            Case EnmUpLo.None
                sReturn = iId
            Case EnmUpLo.Upper
                sReturn = iId.ToUpper
            Case Else
                sReturn = iId.ToLower
        End Select
        Return sReturn
    End Function

    ''' <summary>
    ''' Pulls a dotted version number out of free text. It tries patterns with five dots down to
    ''' none and keeps the first non-empty match. Traced on "Ver 10.4.2-x": the five-, four- and
    ''' three-dot patterns find nothing, and the two-dot pattern matches "10.4.2". Each part is
    ''' [0-9]*, so parts may be empty. The dot-free pattern matches at position 0, so text that
    ''' starts with a non-digit and has no dot, such as "v8", gives "".
    ''' </summary>
    Public Function getVersionNo(ByVal iVersionText As String) As String
        Dim objVerReg6 As New System.Text.RegularExpressions.Regex("[0-9]*\.[0-9]*\.[0-9]*\.[0-9]*\.[0-9]*\.[0-9]*")
        Dim objVerReg5 As New System.Text.RegularExpressions.Regex("[0-9]*\.[0-9]*\.[0-9]*\.[0-9]*\.[0-9]*")
        Dim objVerReg4 As New System.Text.RegularExpressions.Regex("[0-9]*\.[0-9]*\.[0-9]*\.[0-9]*")
        Dim objVerReg3 As New System.Text.RegularExpressions.Regex("[0-9]*\.[0-9]*\.[0-9]*")
        Dim objVerReg2 As New System.Text.RegularExpressions.Regex("[0-9]*\.[0-9]*")
        Dim objVerReg1 As New System.Text.RegularExpressions.Regex("[0-9]*")
        ' Trim throws on Nothing, so callers must pass a string; whitespace-only text returns "".
        Dim sVersion As String = iVersionText.Trim()
        Dim sReturn As String

        If sVersion = "" Then
            sReturn = ""
        Else
            sReturn = objVerReg6.Match(sVersion).ToString
            If sReturn = "" Then sReturn = objVerReg5.Match(sVersion).ToString
            If sReturn = "" Then sReturn = objVerReg4.Match(sVersion).ToString
            If sReturn = "" Then sReturn = objVerReg3.Match(sVersion).ToString
            If sReturn = "" Then sReturn = objVerReg2.Match(sVersion).ToString
            If sReturn = "" Then sReturn = objVerReg1.Match(sVersion).ToString
        End If
        Return sReturn

    End Function

    ''' <summary>
    ''' 物理名Check
    ''' </summary>
    ''' <param name="iId">物理ID</param>
    ''' <remarks></remarks>
    Public Function chkPhysicalId(ByVal iId As String) As Boolean
        ' Accepts an id made only of ASCII letters, digits, underscore and hyphen. The pattern
        ' always matches at position 0, possibly with an empty match, so the match equals the
        ' trimmed id only when every character is allowed. "user_id" passes, while "user id" fails
        ' because the match stops at "user". An empty or all-space id passes, because the empty
        ' match equals the empty trimmed text.
        Dim blnReturn As Boolean = False
        Dim objNameReg As New System.Text.RegularExpressions.Regex("[0-9a-zA-Z_-]*")
        Dim iTextId = objNameReg.Match(Trim(iId)).ToString()
        If (Trim(iId) = iTextId) Then
            blnReturn = True
        End If
        Return blnReturn
    End Function

    ''' <summary>
    ''' 設定ファイルのDB番号・設定から大文字小文字判定
    ''' </summary>
    ''' <param name="ioSettings">設定ファイル</param>
    ''' <remarks></remarks>
    Public Function judgeUpperLower(ByRef ioSettings As TypSettings) As Boolean
        ' Sets ioSettings.ReservedUpper from the database kind and IdUpperLower, then returns
        ' blnResult. With iDBVersion False, MySQL and Oracle give True for None and Upper and
        ' False for Lower, while PostgreSQL and SQLServer give True only for Upper. SQLite has no
        ' case in the second Select, so SQLite, like any unmapped type, leaves ReservedUpper
        ' False.
        Dim eDBWeb As EnmDBWeb
        Dim blnReturn As Boolean
        Dim blnResult As Boolean = True
        Dim iDBVersion As Boolean = False

        '大文字小文字判定 DB番号振り分け
        Select Case ioSettings.Dbtype
            Case EnmDB.MySQL
                eDBWeb = EnmDBWeb.MySQL
            Case EnmDB.PostgreSQL
                eDBWeb = EnmDBWeb.PostgreSQL
            Case EnmDB.SQLite
                eDBWeb = EnmDBWeb.SQLite
            ' Both Oracle variants map to one EnmDBWeb value, and both SQL Server variants to
            ' another, so the rules below treat each pair alike.
            Case EnmDB.Oracle, EnmDB.OracleH
                eDBWeb = EnmDBWeb.Oracle
            Case EnmDB.SQLServerW, EnmDB.SQLServer
                eDBWeb = EnmDBWeb.SQLServer
            Case Else
                ' The remaining EnmDB values, EnmDB.A5M2 and EnmDB.Excel among them, take their
                ' number from getDbType. If it returns none of the listed values, eDBWeb stays 0
                ' and no rule below applies.
                Select Case modTableDefine.getDbType(ioSettings.Dbtype)
                    Case EnmDBWeb.MySQL
                        eDBWeb = EnmDBWeb.MySQL
                    Case EnmDBWeb.PostgreSQL
                        eDBWeb = EnmDBWeb.PostgreSQL
                    Case EnmDBWeb.SQLite
                        eDBWeb = EnmDBWeb.SQLite
                    Case EnmDBWeb.Oracle
                        eDBWeb = EnmDBWeb.Oracle
                    Case EnmDBWeb.SQLServer
                        eDBWeb = EnmDBWeb.SQLServer
                End Select
        End Select

        Select Case eDBWeb
            Case EnmDBWeb.MySQL
                ' blnResult, the return value, is set False only inside the iDBVersion True
                ' branches for MySQL and SQLServer, and only for Upper or Lower.
                If iDBVersion = True Then
                    '8.0以降upper/None可、DB情報参照からupper/lower取得
                    'DB接続時のバージョンを考慮
                    '8.0以降に変更
                    Select Case ioSettings.IdUpperLower
                        Case EnmUpLo.None
                            blnReturn = True
                        Case EnmUpLo.Upper
                            blnResult = False
                            blnReturn = True
                        Case EnmUpLo.Lower
                            blnResult = False
                            blnReturn = False
                    End Select
                Else
                    '8.0以降以外upper/None可、DB情報参照からupper/lower取得
                    '7.x以前に変更
                    Select Case ioSettings.IdUpperLower
                        Case EnmUpLo.None
                            blnReturn = True
                        Case EnmUpLo.Upper
                            blnReturn = True
                        Case EnmUpLo.Lower
                            blnReturn = False
                    End Select
                End If
            Case EnmDBWeb.Oracle
                Select Case ioSettings.IdUpperLower
                    Case EnmUpLo.None
                        blnReturn = True
                    Case EnmUpLo.Upper
                        blnReturn = True
                    Case EnmUpLo.Lower
                        blnReturn = False
                End Select
            ' PostgreSQL defaults to False; only an explicit Upper turns ReservedUpper on.
            Case EnmDBWeb.PostgreSQL
                '基本False
                Select Case ioSettings.IdUpperLower
                    Case EnmUpLo.None
                        blnReturn = False
                    Case EnmUpLo.Upper
                        blnReturn = True
                    Case EnmUpLo.Lower
                        blnReturn = False
                End Select
            Case EnmDBWeb.SQLServer
                If iDBVersion = True Then
                    'False固定
                    '今回保留とする
                    Select Case ioSettings.IdUpperLower
                        Case EnmUpLo.None
                            blnReturn = False
                        Case EnmUpLo.Upper
                            blnResult = False
                            blnReturn = False
                        Case EnmUpLo.Lower
                            blnResult = False
                            blnReturn = False
                    End Select
                Else
                    '基本False
                    Select Case ioSettings.IdUpperLower
                        Case EnmUpLo.None
                            blnReturn = False
                        Case EnmUpLo.Upper
                            blnReturn = True
                        Case EnmUpLo.Lower
                            blnReturn = False
                    End Select
                End If

        End Select

        ' The write goes through ByRef, so the caller's settings keep this flag. blnReturn starts
        ' False, so a case that no rule matched writes False.
        ioSettings.ReservedUpper = blnReturn

        Return blnResult

    End Function

    ''' <summary>
    ''' Tests whether the configured database accepts a connection and returns True only if
    ''' getConnection succeeds; EnmDB.A5M2 and EnmDB.Excel return False at once without connecting.
    ''' When SshSw is set, an SSH session and a local port forward to Host:Port are opened first,
    ''' the local copy of the settings gets the bound host and port, and the tunnel is torn down
    ''' after the test. oDistinguish is filled only for EnmDB.MySQL and EnmDB.SQLServer; every other
    ''' type, EnmDB.SQLServerW included, leaves it False.
    ''' </summary>
    Public Function judgeConnectDB(ByVal iSettings As TypSettings, ByRef oDistinguish As Boolean) As Boolean
        Dim blnDummy As Boolean
        On Error GoTo L0
        Dim VerifyOK As Boolean
        Dim sqlCon As Object
        Dim sErrCD As String
        Dim sErrMSG As String

        Dim objConnectionInfo As ConnectionInfo
        Dim objclient As SshClient
        Dim objForwardedPort As ForwardedPortLocal

        ' sqlCon is declared As Object and used late-bound: after a True result this code calls
        ' Close on it, and the error path calls Dispose when it is IDisposable.
        sqlCon = New Object
        sErrCD = ""
        sErrMSG = ""
        ' The result is set False up front, so every early Exit Function, including the EnmDB.A5M2
        ' and EnmDB.Excel exit below, reports failure.
        judgeConnectDB = False
        oDistinguish = False

        If iSettings.Dbtype = EnmDB.A5M2 _
            Or iSettings.Dbtype = EnmDB.Excel Then
            Exit Function
        End If

        If iSettings.SshSw Then
            If iSettings.SshOpt = EnmSshOpt.Password Then
                objConnectionInfo = New PasswordConnectionInfo(iSettings.SshHost, iSettings.SshUser, iSettings.SshPassword)
                objclient = New SshClient(objConnectionInfo)
            Else
                ' Key-file authentication passes SshPassword as the passphrase for the key file at
                ' SshAuthKeyFilePath.
                objConnectionInfo = New PrivateKeyConnectionInfo(iSettings.SshHost, iSettings.SshUser, New PrivateKeyFile(iSettings.SshAuthKeyFilePath, iSettings.SshPassword))
                objclient = New SshClient(objConnectionInfo)
            End If

            objclient.Connect()
            objForwardedPort = New ForwardedPortLocal("127.0.0.1", iSettings.Host, iSettings.Port)
            objclient.AddForwardedPort(objForwardedPort)
            objForwardedPort.Start()

            ' These writes go to the ByVal copy of the settings that is passed to getConnection
            ' next; the caller's TypSettings is not changed.
            iSettings.SshBoundHost = objForwardedPort.BoundHost
            iSettings.SshBoundPort = objForwardedPort.BoundPort
        End If

        VerifyOK = getConnection(iSettings, "", sqlCon, sErrCD, sErrMSG, blnDummy, False)
        If VerifyOK Then
            If iSettings.Dbtype = EnmDB.MySQL Then
                ' Only these two types get a case-sensitivity answer; both helpers run before
                ' Close, while the connection is still open.
                oDistinguish = judgeDistinguishMySQL(sqlCon)
            ElseIf iSettings.Dbtype = EnmDB.SQLServer Then
                oDistinguish = judgeDistinguishSQLServer(sqlCon, iSettings)
            End If
            ' The database connection is closed before the tunnel is stopped, because the
            ' connection runs through that tunnel.
            sqlCon.Close()
            judgeConnectDB = True
        End If

        ' Without SSH nothing else was opened and objForwardedPort and objclient were never
        ' assigned, so the function returns here with its result already set.
        If Not iSettings.SshSw Then Exit Function
        ' Teardown runs in the reverse order of setup: stop the forward, remove it from the
        ' client, then disconnect the session.
        objForwardedPort.Stop()
        objclient.RemoveForwardedPort(objForwardedPort)
        objclient.Disconnect()

        Exit Function

' Any error above lands here and returns False. The locals are Nothing until assigned, so the
' checks skip anything that was never created. The plain Object placeholder is not IDisposable, so
' Dispose runs only when a real connection object was put into sqlCon.
L0:
        ' エラー時も DB 接続と SSH トンネルを閉じる
        If TypeOf sqlCon Is IDisposable Then sqlCon.Dispose()
        If objForwardedPort IsNot Nothing Then objForwardedPort.Stop()
        If objclient IsNot Nothing Then objclient.Disconnect()
        Return False

    End Function

End Module
