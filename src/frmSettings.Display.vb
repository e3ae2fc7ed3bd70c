' Moves settings between a TypSettings record and the settings form. dispSettings copies each
' field into its control, getSettings builds a new record from the controls, and the event
' handlers keep visibility and enabled state in step with the choices made. The combo boxes are
' bound to dictionaries whose Key is shown and whose Value becomes SelectedValue, so the ini
' routines must fill them before dispSettings selects by value or index. dispSettings finishes by
' running the DB type and Excel handlers itself, so the layout matches the loaded values. The form
' fields pDBType, pPort, pExcelExits and pCurrentPath are shared across these handlers.
Imports System.Text.RegularExpressions

Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    Public Structure typTblCol
        Dim sTableId As String
        Dim sColId As String
    End Structure

    ''' <summary>
    ''' [メソッド]HTMLテーブル色選択コンボボックスセット(jsの色をセット---)
    ''' </summary>
    Private Sub iniColorSetComboBox(combo As ComboBox)
        '*** 項目初期化
        combo.Items.Clear()

        '*** 見出し設定
        combo.DisplayMember = "Key"
        ' Binding a dictionary yields KeyValuePair items, so Key becomes the shown text and Value
        ' becomes SelectedValue. The other combo routines here rely on the same pair.
        combo.ValueMember = "Value"

        '*** 名称、没定義データ設定
        Dim dic As New Dictionary(Of String, String)
        ' Both key and value are the color-set name from clsHtmlColor.HtmlColor, so SelectedValue
        ' returns that name, which getSettings stores as OutHTMLColor.
        Dim wHtmlColor As New clsHtmlColor
        For Each itm As KeyValuePair(Of String, DataTable) In wHtmlColor.HtmlColor
            dic(itm.Key) = itm.Key
        Next

        ' ComboBox.DataSource needs a list source and a Dictionary is not one, so it is wrapped in
        ' a BindingSource with no data member.
        combo.DataSource = New BindingSource(dic, Nothing)
        ' Preselects the first color set. At least one entry must exist, because index 0 is out of
        ' range on an empty list.
        combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' [メソッド]ロゴ:アニメーションコンボボックスセット
    ''' </summary>
    Private Sub iniLogoPicModeComboBox(combo As ComboBox)
        '*** 項目初期化
        combo.DataSource = Nothing
        ' Items cannot be changed while a DataSource is bound, so the binding is removed just
        ' above first. This lets the routine rebuild a combo that is already bound.
        combo.Items.Clear()

        '*** 見出し設定
        combo.DisplayMember = "Key"
        combo.ValueMember = "Value"

        '*** 名称、没定義データ設定
        Dim dic As New Dictionary(Of String, Integer)
        ' Each mode's display name maps to its enum number. Assigning through the indexer means
        ' two modes with the same name would leave one entry holding the later value, rather than
        ' throwing.
        dic(getLogoModeName(EnmLogoMode.None)) = CInt(EnmLogoMode.None)
        dic(getLogoModeName(EnmLogoMode.Vibration)) = CInt(EnmLogoMode.Vibration)
        dic(getLogoModeName(EnmLogoMode.Seesaw)) = CInt(EnmLogoMode.Seesaw)
        dic(getLogoModeName(EnmLogoMode.HeartBeat)) = CInt(EnmLogoMode.HeartBeat)

        combo.DataSource = New BindingSource(dic, Nothing)
        ' Starts with nothing selected; dispSettings picks the mode afterwards by index.
        combo.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' [メソッド]ロゴ:アニメーションレベルコンボボックスセット
    ''' </summary>
    Private Sub iniLogoPicModeLvlComboBox(combo As ComboBox, iMode As EnmLogoMode)
        '*** 項目初期化
        combo.DataSource = Nothing
        combo.Items.Clear()

        '*** 見出し設定
        combo.DisplayMember = "Key"
        combo.ValueMember = "Value"

        '*** 名称、没定義データ設定
        Dim dic As New Dictionary(Of String, Integer)
        ' The level list depends on the mode. None gets a single entry with empty text and value
        ' -1, Vibration gets Slowly, Normal, Fast and Random, and every other mode gets only the
        ' first three.
        Select Case iMode
            Case EnmLogoMode.None
                dic("") = -1
            Case EnmLogoMode.Vibration
                dic(getLogoModeLvlName(EnmLogoModeLvl.Slowly)) = CInt(EnmLogoModeLvl.Slowly)
                dic(getLogoModeLvlName(EnmLogoModeLvl.Normal)) = CInt(EnmLogoModeLvl.Normal)
                dic(getLogoModeLvlName(EnmLogoModeLvl.Fast)) = CInt(EnmLogoModeLvl.Fast)
                dic(getLogoModeLvlName(EnmLogoModeLvl.Random)) = CInt(EnmLogoModeLvl.Random)
            Case Else
                dic(getLogoModeLvlName(EnmLogoModeLvl.Slowly)) = CInt(EnmLogoModeLvl.Slowly)
                dic(getLogoModeLvlName(EnmLogoModeLvl.Normal)) = CInt(EnmLogoModeLvl.Normal)
                dic(getLogoModeLvlName(EnmLogoModeLvl.Fast)) = CInt(EnmLogoModeLvl.Fast)
        End Select

        combo.DataSource = New BindingSource(dic, Nothing)
        ' Left unselected so the caller can choose the level by value afterwards.
        combo.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' [メソッド]環境設定情報セット
    ''' </summary>
    ''' <param name="iSettings">設定情報</param>
    Private Sub dispSettings(ByVal iSettings As TypSettings)
        ' Two patterns for a stamp in parentheses inside VersionDisp. rgVer matches digits shaped
        ' (dddd/dd/dd dd:dd:dd). rgDate matches the date alone, shaped (dddd/dd/dd), with the
        ' closing parenthesis right after the day.
        Dim rgVer As New Regex("\([0-9]{4}/[0-9]{2}/[0-9]{2} [0-9]{2}:[0-9]{2}:[0-9]{2}\)")
        Dim rgDate As New Regex("\([0-9]{4}/[0-9]{2}/[0-9]{2}\)")
        ' Dbtype is checked with IsNumeric before CInt, so a non-numeric stored value falls back
        ' to -1 instead of throwing on conversion. -1 is the same number
        ' cmbDBType_SelectedIndexChanged uses for no type.
        If IsNumeric(iSettings.Dbtype) Then
            cmbDBType.SelectedValue = CInt(iSettings.Dbtype)
        Else
            cmbDBType.SelectedValue = -1
        End If
        chkCommentName.Checked = iSettings.ColComentToName
        chkNameComment4DDL.Checked = iSettings.ColNameToComment
        chkAutoCreateTableCsv.Checked = iSettings.CreTableCsv

        chkBackup.Checked = iSettings.FileBackupSw
        txtServer.Text = iSettings.Host
        ' This port is only provisional. The cmbDBType_SelectedIndexChanged call at the end of
        ' this method sets nudPort again: to pPort when the selected type equals pDBType, and
        ' otherwise to that type's default port.
        nudPort.Value = iSettings.Port
        txtTNS.Text = iSettings.Tns
        txtDBName.Text = iSettings.Dbname

        txtSchema.Text = iSettings.Schema
        chkSchema.Checked = iSettings.SchemaSw

        txtUserID.Text = iSettings.Userid
        txtPassword.Text = iSettings.Password_text

        txtERPath.Text = iSettings.A5ERPath
        chkMySQL8Over.Checked = iSettings.A5ERMySQL8OverSw

        chkSynonym.Checked = iSettings.SynonymsSw

        txtSQLitePath.Text = iSettings.SQLitePath

        chkAddColSheet.Checked = iSettings.AddTableColSw
        ' Same numeric guard as for Dbtype, repeated for the input Excel class, the Excel DB type
        ' and the additional Excel class.
        If IsNumeric(iSettings.ExcelDefineType) Then
            cmbInExcelClass.SelectedValue = CInt(iSettings.ExcelDefineType)
        Else
            cmbInExcelClass.SelectedValue = -1
        End If
        If IsNumeric(iSettings.ExcelDbtype) Then
            cmbExcelDB.SelectedValue = CInt(iSettings.ExcelDbtype)
        Else
            cmbExcelDB.SelectedValue = -1
        End If
        txtExcelPath.Text = iSettings.ExcelDefinePath
        chkExcelDefineCheck.Checked = iSettings.ExcelDefineCheckSw
        ' Set after chkExcelDefineCheck, whose CheckedChanged handler forces this box on or off
        ' when the main box changes. Assigning it second lets the stored value be the one that
        ' remains.
        chkExcelDefineSheetBetweenCheck.Checked = iSettings.ExcelDefineBetweenSheetCheckSw

        chkAddTable.Checked = iSettings.AddExcelDefineSw
        If IsNumeric(iSettings.AddExcelDefineType) Then
            cmbAddExcelClass.SelectedValue = CInt(iSettings.AddExcelDefineType)
        Else
            cmbAddExcelClass.SelectedValue = -1
        End If
        txtAddExcelPath.Text = iSettings.AddExcelDefinePath

        chkHTML.Checked = iSettings.OutHTML
        ' Key and value of each color item are the same name, so assigning the text picks the
        ' color set by its name.
        cmbColor.Text = iSettings.OutHTMLColor

        chkEXCEL.Checked = iSettings.OutEXCEL

        ' Only the two A4 sizes are recognised; any other OutPaper value leaves both radio buttons
        ' as they were.
        If iSettings.OutPaper = EnmPaperSize.A4H_1 Then
            rdoA4H.Checked = True
        ElseIf iSettings.OutPaper = EnmPaperSize.A4V_1 Then
            rdoA4V.Checked = True
        End If
        chkCoverDate.Checked = iSettings.OutCreDateNow
        txtCoverDate.Text = iSettings.OutCreDate
        chkOptionVer.Checked = iSettings.OutVersionOpt
        txtCoverVer.Text = iSettings.OutVersionT

        chkVerOut.Checked = iSettings.OutVer
        chkTagOut.Checked = iSettings.OutTag

        txtTitle.Text = iSettings.HtmlPageTitle

        ' Splits VersionDisp into bare version text and a stamp option. For example, with text
        ' followed by a space and a stamp shaped (dddd/dd/dd dd:dd:dd), rgVer matches and
        ' rdoDateTime is chosen. Replace then removes the matched stamp and Trim drops the space,
        ' leaving the version alone. A date-only stamp chooses rdoDate the same way. Text with no
        ' stamp is kept whole under rdoNoneTS, as is an empty or null value.
        If String.IsNullOrEmpty(iSettings.VersionDisp) Then
            txtVersion.Text = ""
            rdoNoneTS.Checked = True
        ElseIf rgVer.Match(iSettings.VersionDisp).Success Then
            rdoDateTime.Checked = True
            txtVersion.Text = Trim(Replace(iSettings.VersionDisp,
                                           rgVer.Match(iSettings.VersionDisp).Value, ""))
        ElseIf rgDate.Match(iSettings.VersionDisp).Success Then
            rdoDate.Checked = True
            txtVersion.Text = Trim(Replace(iSettings.VersionDisp,
                                           rgDate.Match(iSettings.VersionDisp).Value, ""))
        Else
            rdoNoneTS.Checked = True
            txtVersion.Text = Trim(iSettings.VersionDisp)
        End If

        ' Any value other than None or Upper, not only Lower, selects the lower-case option;
        ' getSettings maps the same three buttons back.
        Select Case iSettings.IdUpperLower
            Case EnmUpLo.None
                rdoNone.Checked = True
            Case EnmUpLo.Upper
                rdoUpper.Checked = True
            Case Else
                rdoLower.Checked = True
        End Select

        txtExclusionTables.Text = iSettings.ExclusionTables
        chkDispView.Checked = iSettings.TargetView
        chkDispSequence.Checked = iSettings.TargetSequence
        chkDispTrigger.Checked = iSettings.TargetTrigger
        chkDispFunction.Checked = iSettings.TargetFunc

        'ロゴ設定
        chkLogo.Checked = iSettings.LogoPicEnabled
        txtLogoPath.Text = iSettings.LogoPicFilePath
        ' The preview is loaded only for an existing file. Otherwise ImageLocation is left as it
        ' was, while the path text above is still shown.
        If IO.File.Exists(iSettings.LogoPicFilePath) Then
            pbxLogo.ImageLocation = iSettings.LogoPicFilePath
        End If
        cmbLogoModeLvl.Enabled = True
        ' The mode is restored by list position rather than by bound value, matching getSettings,
        ' which saves cmbLogoMode.SelectedIndex.
        cmbLogoMode.SelectedIndex = iSettings.LogoPicMode
        ' The level, by contrast, is chosen by its bound enum number, so it is selected only if
        ' that number is in the level list currently bound.
        cmbLogoModeLvl.SelectedValue = CInt(iSettings.LogoPicModeLvl)

        'SSHトンネル関係
        chkSshTunnel.Checked = iSettings.SshSw
        ' Any SshOpt other than Password selects the key-file option.
        If iSettings.SshOpt = EnmSshOpt.Password Then
            rdoPassword.Checked = True
        Else
            rdoAuthKeyFile.Checked = True
        End If
        txtSshHost.Text = iSettings.SshHost
        txtSshUser.Text = iSettings.SshUser
        txtSshPassword.Text = iSettings.SshPassword
        txtAuthKeyFilePath.Text = iSettings.SshAuthKeyFilePath

        'データソースタイプバージョン表示制御
        Me.txtVersion_Leave(Nothing, Nothing)

        'データソースタイプコントロール制御
        cmbDBType_SelectedIndexChanged(Nothing, Nothing)

        'Excel定義書追加処理
        addExcelDefine()

    End Sub

    ''' <summary>
    ''' [イベント]DB種別変更：選択した種別が使う入力項目だけを表示し、SSHタブの有効無効を切り替える
    ''' </summary>
    Private Sub cmbDBType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDBType.SelectedIndexChanged
        '*** 未選択は -1（どの種別の項目も出さない）
        Dim iDBType As EnmDB = CType(-1, EnmDB)
        ' SelectedValue is read only when an item is selected; otherwise the type stays -1. That
        ' value matches none of the comparisons below, so all server, file and Excel-source
        ' controls are hidden and the port is left as it is.
        If cmbDBType.SelectedIndex <> -1 Then iDBType = CType(cmbDBType.SelectedValue, EnmDB)

        '*** サーバー・ポート・DB（SQLServerW は ユーザー・パスワードなし、Oracle(TNS) は TNS・ユーザー・パスワードのみ）
        Dim blnServer As Boolean = (iDBType = EnmDB.MySQL Or iDBType = EnmDB.PostgreSQL Or iDBType = EnmDB.OracleH Or
                                    iDBType = EnmDB.SQLServerW Or iDBType = EnmDB.SQLServer)
        ' User and password go with the server types except SQLServerW, plus Oracle, which has no
        ' server fields but uses TNS. For example, SQLServerW shows server, port and DB name
        ' without credentials. Oracle shows TNS, user and password only, and OracleH shows the
        ' server fields with credentials.
        Dim blnUser As Boolean = (blnServer And iDBType <> EnmDB.SQLServerW) Or iDBType = EnmDB.Oracle
        Dim blnExcel As Boolean = (iDBType = EnmDB.Excel)

        lblServer.Visible = blnServer : txtServer.Visible = blnServer
        lblPort.Visible = blnServer : nudPort.Visible = blnServer
        lblDB.Visible = blnServer : txtDBName.Visible = blnServer
        ' TNS appears only for Oracle and the schema controls only for PostgreSQL; synonyms are
        ' offered for both Oracle variants.
        lblTNS.Visible = (iDBType = EnmDB.Oracle) : txtTNS.Visible = (iDBType = EnmDB.Oracle)
        lblSchema.Visible = (iDBType = EnmDB.PostgreSQL) : txtSchema.Visible = (iDBType = EnmDB.PostgreSQL) : chkSchema.Visible = (iDBType = EnmDB.PostgreSQL)
        lblUser.Visible = blnUser : txtUserID.Visible = blnUser
        lblPass.Visible = blnUser : txtPassword.Visible = blnUser
        chkSynonym.Visible = (iDBType = EnmDB.Oracle Or iDBType = EnmDB.OracleH)

        '*** A5ER / SQLite ファイル
        lblERPath.Visible = (iDBType = EnmDB.A5M2) : txtERPath.Visible = (iDBType = EnmDB.A5M2) : btnERSel.Visible = (iDBType = EnmDB.A5M2)
        chkMySQL8Over.Visible = (iDBType = EnmDB.A5M2)
        lblSQLitePath.Visible = (iDBType = EnmDB.SQLite) : txtSQLitePath.Visible = (iDBType = EnmDB.SQLite) : btnSQLiteSel.Visible = (iDBType = EnmDB.SQLite)

        '*** Excel定義書（入力DB・クラス・ファイル・チェック）、Excel定義書入力時は追加Excelなし
        lblExcelDB.Visible = blnExcel : cmbExcelDB.Visible = blnExcel
        lblInExcelType.Visible = blnExcel : cmbInExcelClass.Visible = blnExcel
        lblExcelPath.Visible = blnExcel : txtExcelPath.Visible = blnExcel : btnExcelSel.Visible = blnExcel
        chkExcelDefineCheck.Visible = blnExcel : chkExcelDefineSheetBetweenCheck.Visible = blnExcel
        ' The additional Excel definition controls appear only when pExcelExits is set and the
        ' source is not Excel itself. addExcelDefine later decides whether they are enabled.
        Dim blnAddExcel As Boolean = pExcelExits And Not blnExcel
        chkAddTable.Visible = blnAddExcel
        lblAddExcelType.Visible = blnAddExcel : cmbAddExcelClass.Visible = blnAddExcel
        lblAddExcelPath.Visible = blnAddExcel : txtAddExcelPath.Visible = blnAddExcel : btnAddExcelSel.Visible = blnAddExcel
        '*** table-col.csv 追加設定は SQLite だけが使う
        chkAddColSheet.Visible = (iDBType = EnmDB.SQLite)

        '*** ポート：保存済みの種別なら保存値、それ以外は種別の既定値
        If blnServer Then
            ' The saved port pPort is shown only when the chosen type is the saved type pDBType;
            ' any other server type gets its default. For example, with MySQL saved on a custom
            ' port, switching to PostgreSQL shows C_PORT_POSTGRESQL, and switching back restores
            ' the custom port. The final branch covers both SQLServer and SQLServerW, the only
            ' other types that set blnServer.
            If iDBType = pDBType Then
                nudPort.Value = pPort
            ElseIf iDBType = EnmDB.MySQL Then
                nudPort.Value = C_PORT_MYSQL
            ElseIf iDBType = EnmDB.PostgreSQL Then
                nudPort.Value = C_PORT_POSTGRESQL
            ElseIf iDBType = EnmDB.OracleH Then
                nudPort.Value = C_PORT_ORACLE
            Else
                nudPort.Value = C_PORT_SQLSERVER
            End If
        End If

        '*** SSHトンネル対応DB種類ならTab有効
        tabConnect.Enabled = judgeSshConnect(iDBType)
    End Sub

    ''' <summary>
    ''' [メソッド]設定情報取得
    ''' </summary>
    ''' <returns>設定情報</returns>
    Private Function getSettings() As TypSettings

        Dim rtn As New TypSettings
        ' With no selection, SelectedValue is Nothing and CInt turns it into 0, not -1. The other
        ' CInt reads of combo values below behave the same.
        rtn.Dbtype = CInt(cmbDBType.SelectedValue)
        rtn.Host = Trim(txtServer.Text)
        ' The decimal from the NumericUpDown is narrowed to UInt16, so only values from 0 to 65535
        ' convert without an overflow error.
        rtn.Port = CType(nudPort.Value, UInt16)
        rtn.Tns = Trim(txtTNS.Text)
        ' For SQLite the database name is the file-name part of the chosen path, so
        ' C:\data\sample.db gives sample.db. Other types take the DB name box.
        If rtn.Dbtype = EnmDB.SQLite Then
            '*** SQLite
            rtn.Dbname = IO.Path.GetFileName(Trim(txtSQLitePath.Text))
        Else
            rtn.Dbname = Trim(txtDBName.Text)
        End If

        rtn.SchemaSw = chkSchema.Checked
        ' The schema text is kept only while its switch is on. With the switch off an empty string
        ' is stored, whatever the box holds.
        If rtn.SchemaSw Then
            rtn.Schema = Trim(txtSchema.Text)
        Else
            rtn.Schema = ""
        End If

        rtn.Userid = Trim(txtUserID.Text)
        ' Unlike the other text fields, the password is stored untrimmed, so leading and trailing
        ' spaces are kept.
        rtn.Password_text = txtPassword.Text

        rtn.A5ERPath = Trim(txtERPath.Text)
        rtn.A5ERMySQL8OverSw = chkMySQL8Over.Checked

        rtn.SQLitePath = Trim(txtSQLitePath.Text)

        rtn.AddTableColSw = chkAddColSheet.Checked
        rtn.SynonymsSw = chkSynonym.Checked

        rtn.ExcelDefinePath = Trim(txtExcelPath.Text)
        rtn.ExcelDefineType = CInt(cmbInExcelClass.SelectedValue)
        rtn.ExcelDbtype = CInt(cmbExcelDB.SelectedValue)

        rtn.ExcelDefineCheckSw = chkExcelDefineCheck.Checked
        rtn.ExcelDefineBetweenSheetCheckSw = chkExcelDefineSheetBetweenCheck.Checked

        rtn.AddExcelDefineSw = chkAddTable.Checked
        rtn.AddExcelDefineType = CInt(cmbAddExcelClass.SelectedValue)
        rtn.AddExcelDefinePath = Trim(txtAddExcelPath.Text)

        rtn.OutHTML = chkHTML.Checked
        ' SelectedValue is the color-set name, as bound in iniColorSetComboBox.
        rtn.OutHTMLColor = CStr(cmbColor.SelectedValue)

        rtn.OutEXCEL = chkEXCEL.Checked

        ' If neither radio button is checked, OutPaper keeps the value of a fresh TypSettings.
        If rdoA4H.Checked Then
            rtn.OutPaper = EnmPaperSize.A4H_1
        ElseIf rdoA4V.Checked Then
            rtn.OutPaper = EnmPaperSize.A4V_1
        End If

        ' The cover date text is stored whatever the checkbox says, and OutCreDateNow is saved
        ' next to it as its own flag. The cover version text and OutVersionOpt below follow the
        ' same pattern.
        rtn.OutCreDate = txtCoverDate.Text
        If chkCoverDate.Checked Then
            rtn.OutCreDateNow = True
        Else
            rtn.OutCreDateNow = False
        End If
        rtn.OutVersionT = txtCoverVer.Text
        If chkOptionVer.Checked Then
            rtn.OutVersionOpt = True
        Else
            rtn.OutVersionOpt = False
        End If
        rtn.OutVer = chkVerOut.Checked
        rtn.OutTag = chkTagOut.Checked

        rtn.HtmlPageTitle = Trim(txtTitle.Text)

        rtn.Version = Trim(txtVersion.Text)
        ' The option comes from whichever stamp button is checked, with the final Else standing
        ' for rdoDateTime. dispSettings picks the button back from the stamp found in VersionDisp.
        If rdoNoneTS.Checked Then
            '*** None(空・バージョンなし）
            rtn.VersionOpt = EnmVerOpt.VerNone
        ElseIf rdoDate.Checked Then
            '*** Date(${Version}(日付))
            rtn.VersionOpt = EnmVerOpt.VerDate
        Else
            '*** DateTime(${Version}(時刻))
            rtn.VersionOpt = EnmVerOpt.VerTime
        End If
        rtn.VersionDisp = Trim(txtVersionDisp.Text)

        '*** テーブル単位 定義CSV出力対応
        If chkAutoCreateTableCsv.Checked Then
            rtn.CreTableCsv = "1"
        Else
            rtn.CreTableCsv = "0"
        End If

        '*** コメント/名称項目入れ替え
        rtn.ColComentToName = chkCommentName.Checked
        rtn.ColNameToComment = chkNameComment4DDL.Checked

        rtn.CreTableCsv = chkAutoCreateTableCsv.Checked

        '*** バックアップ処理対応
        rtn.FileBackupSw = chkBackup.Checked

        '*** ID大小文字対応
        If rdoNone.Checked Then
            ' Mirrors dispSettings: None and Upper are explicit, and anything else, rdoLower
            ' included, is saved as Lower.
            rtn.IdUpperLower = EnmUpLo.None
        ElseIf rdoUpper.Checked Then
            rtn.IdUpperLower = EnmUpLo.Upper
        Else
            rtn.IdUpperLower = EnmUpLo.Lower
        End If

        '*** 除外テーブル対応
        rtn.ExclusionTables = txtExclusionTables.Text
        rtn.TargetView = chkDispView.Checked
        rtn.TargetTrigger = chkDispTrigger.Checked
        rtn.TargetFunc = chkDispFunction.Checked
        rtn.TargetSequence = chkDispSequence.Checked

        'ロゴ設定
        rtn.LogoPicEnabled = chkLogo.Checked
        rtn.LogoPicFilePath = txtLogoPath.Text
        ' The mode is saved as the list index, so dispSettings restores it with SelectedIndex.
        ' With no mode selected the index is -1, which reaches emptyRepValue as the text -1. The
        ' level on the next line is saved as its bound value instead.
        rtn.LogoPicMode = CInt(emptyRepValue(CStr(cmbLogoMode.SelectedIndex), CStr(0)))
        rtn.LogoPicModeLvl = CInt(emptyRepValue(CStr(cmbLogoModeLvl.SelectedValue), CStr(0)))

        'SSHトンネル関係
        rtn.SshSw = chkSshTunnel.Checked
        ' With neither button checked, SshOpt keeps its default value.
        If rdoPassword.Checked Then
            rtn.SshOpt = EnmSshOpt.Password
        ElseIf rdoAuthKeyFile.Checked Then
            rtn.SshOpt = EnmSshOpt.AuthKey
        End If
        rtn.SshHost = Trim(txtSshHost.Text)
        rtn.SshUser = Trim(txtSshUser.Text)

        ' The SSH password is trimmed, unlike the database password above.
        rtn.SshPassword = Trim(txtSshPassword.Text)

        rtn.SshAuthKeyFilePath = Trim(txtAuthKeyFilePath.Text)

        ' The result is returned by assigning to the function name.
        getSettings = rtn
    End Function

    ''' <summary>
    ''' [メソッド]SSHトンネル表示不活性処理
    ''' </summary>
    Private Sub subDispSshCtl()
        ' Tunnel off disables every SSH control. Tunnel on enables host, user and password, and
        ' enables the key-file path and its browse button only when the password option is not
        ' checked.
        If chkSshTunnel.Checked Then
            rdoPassword.Enabled = True
            rdoAuthKeyFile.Enabled = True
            lblSshHost.Enabled = True
            txtSshHost.Enabled = True
            lblSshUser.Enabled = True
            txtSshUser.Enabled = True
            lblSshPass.Enabled = True
            txtSshPassword.Enabled = True
            If rdoPassword.Checked Then
                lblAuthKeyFile.Enabled = False
                txtAuthKeyFilePath.Enabled = False
                btnAuthKeyFileSel.Enabled = False
            Else
                lblAuthKeyFile.Enabled = True
                txtAuthKeyFilePath.Enabled = True
                btnAuthKeyFileSel.Enabled = True
            End If
        Else
            rdoPassword.Enabled = False
            rdoAuthKeyFile.Enabled = False
            lblSshHost.Enabled = False
            txtSshHost.Enabled = False
            lblSshUser.Enabled = False
            txtSshUser.Enabled = False
            lblSshPass.Enabled = False
            txtSshPassword.Enabled = False
            lblAuthKeyFile.Enabled = False
            txtAuthKeyFilePath.Enabled = False
            btnAuthKeyFileSel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Draws each tab header itself. The header rectangle is filled with the system menu color and
    ''' its caption is drawn centered, in bold for the selected tab and regular for the rest.
    ''' </summary>
    Private Sub tabSettings_DrawItem(sender As Object, e As DrawItemEventArgs) Handles tabSettings.DrawItem
        Dim sislectColor As SolidBrush        '選択されたタブ用の色
        Dim textColor As SolidBrush        '文字色用の色
        Dim font As Font          'タブごとの色設定

        If Me.tabSettings.SelectedIndex = e.Index Then
            '選択されているタブのインデックスと描画されているインデックスが同じ時            
            sislectColor = New SolidBrush(SystemColors.Menu)
            textColor = New SolidBrush(SystemColors.InfoText)
            font = New Font(Me.tabSettings.Font.FontFamily, Me.tabSettings.Font.Size, FontStyle.Bold)
        Else
            sislectColor = New SolidBrush(SystemColors.Menu)
            textColor = New SolidBrush(SystemColors.InfoText)
            font = New Font(Me.tabSettings.Font.FontFamily, Me.tabSettings.Font.Size, FontStyle.Regular)
        End If
        Dim sf As New StringFormat
        ' The text box is the tab bounds moved down 4 pixels, which lowers the caption; only
        ' horizontal centering is set on the StringFormat.
        Dim rctxt As New RectangleF(e.Bounds.X, e.Bounds.Y + 4, e.Bounds.Width, e.Bounds.Height) '文字の位置を調整するための座標指定 
        sf.Alignment = StringAlignment.Center                   '文字を中央に浮かせる

        'すべてのタブを塗りつぶす
        e.Graphics.FillRectangle(sislectColor, e.Bounds)
        '文字列を書く
        e.Graphics.DrawString(Me.tabSettings.TabPages(e.Index).Text, font, textColor, rctxt, sf)

        ' Brushes, font and StringFormat are created on every paint, so they are disposed here
        ' each time.
        sislectColor.Dispose()
        textColor.Dispose()
        font.Dispose()
        sf.Dispose()
    End Sub

    '******************************************************************************
    '*   処理概要       : 除外Tableテキストエンター無効
    '*
    '*   返り値         : なし
    '*   備考           : なし
    '******************************************************************************
    Private Sub txtExclusionTables_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtExclusionTables.KeyDown
        ' SuppressKeyPress stops the Enter keystroke from reaching the text box, so pressing Enter
        ' adds nothing to the exclusion list.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            e.Handled = True
        End If
    End Sub

    Private Sub cmbInExcelClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbInExcelClass.SelectedIndexChanged
        Dim msg As String = ""

        ' When the source is Excel, the box lists sheets to exclude, and the tooltip names the
        ' sheets excluded anyway; those differ between the A5M2 class and the other classes. For
        ' database sources it lists tables in CSV form, with * allowed as the tooltip says. This
        ' runs only when the Excel class selection changes.
        If Me.cmbDBType.SelectedValue = EnmDB.Excel Then

            lblExclusionTables.Text = "Exclusion Sheets (csv) :"
            If Me.cmbInExcelClass.SelectedValue = EnmInExcel.A5M2 Then
                msg = "除外シートを指定してください" & vbCrLf &
                    "　※以下シートは指定しなくても除外されます" & vbCrLf &
                    "　　サマリ" & vbCrLf &
                    "　　テーブル一覧" & vbCrLf &
                    "　　エンティティ一覧" & vbCrLf &
                    "　　ERRWARN"
            Else

                msg = "除外シートを指定してください" & vbCrLf &
                    "　※以下シートは指定しなくても除外されます" & vbCrLf &
                    "　　COVER" & vbCrLf &
                    "　　LIST" & vbCrLf &
                    "　　ERRWARN"
            End If
            ToolTipSettings.SetToolTip(txtExclusionTables, msg)
        Else

            lblExclusionTables.Text = "Exclusion Tables (csv) :"
            ToolTipSettings.SetToolTip(txtExclusionTables, "除外テーブルを指定してください(CSV形式/*指定可)")
        End If
    End Sub

    Private Sub chkExcelDefineCheck_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcelDefineCheck.CheckedChanged
        ' The between-sheet check depends on the main check. It is enabled and forced on with the
        ' main check, and disabled and forced off without it.
        If Me.chkExcelDefineCheck.Checked Then
            '*** Excelを読み込む場合、シート間設定チェックを入れる
            Me.chkExcelDefineSheetBetweenCheck.Enabled = True
            Me.chkExcelDefineSheetBetweenCheck.Checked = True
        Else
            Me.chkExcelDefineSheetBetweenCheck.Enabled = False
            Me.chkExcelDefineSheetBetweenCheck.Checked = False
        End If
    End Sub


    Private Sub chkAddTable_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddTable.CheckedChanged
        '*** Excel定義書追加処理
        addExcelDefine()
    End Sub

    ''' <summary>
    ''' excel定義インポート/チェック有効無効処理
    ''' </summary>
    Private Sub addExcelDefine()
        '*** Excel定義書追加処理
        If pExcelExits Then
            ' When pExcelExits is set, the additional Excel controls follow chkAddTable's state;
            ' when it is not, they are hidden whatever the checkbox says. Called from dispSettings
            ' and whenever chkAddTable changes.
            If Me.chkAddTable.Checked Then
                Me.lblAddExcelType.Enabled = True
                Me.cmbAddExcelClass.Enabled = True
                Me.lblAddExcelPath.Enabled = True
                Me.txtAddExcelPath.Enabled = True
                Me.btnAddExcelSel.Enabled = True
            Else
                Me.lblAddExcelType.Enabled = False
                Me.cmbAddExcelClass.Enabled = False
                Me.lblAddExcelPath.Enabled = False
                Me.txtAddExcelPath.Enabled = False
                Me.btnAddExcelSel.Enabled = False
            End If
        Else
            Me.chkAddTable.Visible = False
            Me.lblAddExcelType.Visible = False
            Me.cmbAddExcelClass.Visible = False
            Me.lblAddExcelPath.Visible = False
            Me.txtAddExcelPath.Visible = False
            Me.btnAddExcelSel.Visible = False
        End If
    End Sub


    Private Sub btnAddExcelSel_Click(sender As Object, e As EventArgs) Handles btnAddExcelSel.Click
        Dim sPath As String = ""
        '*** パスチェック
        If Trim(txtAddExcelPath.Text) <> "" Then
            ' The initial folder is the current path's folder if it exists, else output\excel
            ' reached relative to pCurrentPath, else pCurrentPath itself. Empty text leaves sPath
            ' empty, which Directory.Exists reports as missing, so the choice falls through.
            sPath = IO.Path.GetDirectoryName(Trim(txtAddExcelPath.Text))
        End If
        If IO.Directory.Exists(sPath) Then
            '** フォルダある場合フォルダをセット
            Me.OpenFileDialog.InitialDirectory = sPath
        Else
            If IO.Directory.Exists(String.Concat(pCurrentPath, ".\..\output\excel\")) Then
                Me.OpenFileDialog.InitialDirectory = String.Concat(pCurrentPath, ".\..\output\excel\")
            Else
                Me.OpenFileDialog.InitialDirectory = pCurrentPath
            End If
        End If
        Me.OpenFileDialog.Filter = "Excel定義書|*.xlsx"
        ' Pre-fills the current file name; the text box changes only when the dialog returns OK.
        Me.OpenFileDialog.FileName = IO.Path.GetFileName(txtAddExcelPath.Text)
        If Me.OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtAddExcelPath.Text = Me.OpenFileDialog.FileName
        End If
    End Sub


    Private Sub chkLogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogo.CheckedChanged
        ' All logo controls are enabled or disabled together with the checkbox.
        If Me.chkLogo.Checked Then
            Me.txtLogoPath.Enabled = True
            Me.btnLogoFileSel.Enabled = True
            Me.pbxLogo.Enabled = True
            Me.cmbLogoMode.Enabled = True
            Me.cmbLogoModeLvl.Enabled = True
        Else
            Me.txtLogoPath.Enabled = False
            Me.btnLogoFileSel.Enabled = False
            Me.pbxLogo.Enabled = False
            Me.cmbLogoMode.Enabled = False
            Me.cmbLogoModeLvl.Enabled = False
        End If
    End Sub


    Private Sub txtLogoPath_LostFocus(sender As Object, e As EventArgs) Handles txtLogoPath.LostFocus
        ' The old image is captured before the new one is assigned and disposed only afterwards,
        ' so the PictureBox never holds a disposed image.
        Dim wOldImage As Image = pbxLogo.Image
        ' An empty or missing path clears the preview; an existing file that is not a readable
        ' image makes Image.FromFile throw.
        If IO.File.Exists(txtLogoPath.Text) Then
            pbxLogo.Image = Image.FromFile(txtLogoPath.Text)
        Else
            pbxLogo.Image = Nothing
        End If
        '置き換えた前の画像を解放し、そのファイルのロックを外す
        If wOldImage IsNot Nothing Then wOldImage.Dispose()
    End Sub

    Private Sub btnLogoFileSel_Click(sender As Object, e As EventArgs) Handles btnLogoFileSel.Click
        Dim sPath As String = ""
        '*** パスチェック
        If Trim(txtLogoPath.Text) <> "" Then
            sPath = IO.Path.GetDirectoryName(Trim(txtLogoPath.Text))
        End If
        If IO.Directory.Exists(sPath) Then
            '** フォルダある場合フォルダをセット
            Me.OpenFileDialog.InitialDirectory = sPath
        Else
            ' Same folder fallback as the Excel browse button, but using the pic folder under
            ' pCurrentPath.
            If IO.Directory.Exists(String.Concat(pCurrentPath, ".\pic\")) Then
                Me.OpenFileDialog.InitialDirectory = String.Concat(pCurrentPath & ".\pic\")
            Else
                Me.OpenFileDialog.InitialDirectory = pCurrentPath
            End If
        End If
        Me.OpenFileDialog.Filter = "画像|*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.svg;*.webp;"
        Me.OpenFileDialog.FileName = IO.Path.GetFileName(txtLogoPath.Text)
        If Me.OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtLogoPath.Text = Me.OpenFileDialog.FileName
            ' The preview is loaded by path through ImageLocation rather than through
            ' Image.FromFile.
            Me.pbxLogo.ImageLocation = Me.OpenFileDialog.FileName
        End If
    End Sub

    Private Sub btnTestConn_Click_1(sender As Object, e As EventArgs) Handles btnTestConn.Click
        ' Any runtime error in this handler jumps to the Err label, which restores the cursor and
        ' shows the error number and description.
        On Error GoTo Err
        Dim conSettings As New TypSettings
        Dim sOutLogPath As String = pCurrentPath & ".\..\output\log\" & Format(Now(), "yyyy-MM-dd_HH-mm-ss") & "_TestConnect.log"

        Dim blnBackup As Boolean = False

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The test uses the unsaved values currently on the form, read through getSettings.
        conSettings = getSettings()

        ' Both Oracle variants need the module checked by blnOracle. If it is missing, a message
        ' is shown and the test stops before connecting.
        If conSettings.Dbtype = EnmDB.Oracle Or conSettings.Dbtype = EnmDB.OracleH Then
            If blnOracle() = False Then
                MessageBox.Show(
                        "Oracle接続モジュールなしエラー" & vbCrLf & vbCrLf &
                        ".\Oracle.ManagedDataAccess.dll が見つかりません" & vbCrLf &
                        "Oracle公式サイトよりダウンロードしてセットして下さい" & vbCrLf &
                        "　※マニュアルを参照下さい(ダウンロード方法記載しています)",
                        Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If


        ' No connection test is made for A5M2 or Excel sources, and no result message appears for
        ' them.
        If conSettings.Dbtype <> EnmDB.A5M2 And conSettings.Dbtype <> EnmDB.Excel Then
            If judgeConnectDB(conSettings, blnBackup) Then
                MessageBox.Show("接続に成功しました", "テスト接続", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("接続に失敗しました", "テスト接続", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub
' Reached only through On Error; the Exit Sub above keeps the normal path from running into it.
Err:

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MessageBox.Show(
            "例外エラーが発生しました" & vbCrLf & vbCrLf &
            Err.Number & " : " & Err.Description,
            "異常終了(テスト接続処理)",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
