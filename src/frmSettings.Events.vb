' Handles the settings form's user interaction: enabling and disabling input controls as
' checkboxes, radio buttons and combo boxes change, choosing file paths through the shared
' OpenFileDialog, and validating and saving on Save. Each path picker starts in the folder of the
' current text if it exists, then in a fixed subfolder under pCurrentPath, then in pCurrentPath
' itself. btnSave_Click takes a snapshot with getSettings, resets the error colours, and checks
' the fields required by the chosen DB type and options. If the checks pass and the user confirms,
' it writes with setSettingsXML and closes the form. The ini...ComboBox helpers fill combo boxes
' from dictionaries that map display names to enum values, and leave them unselected.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class frmSettings
    Inherits Form

    '****************************************************************
    '　名称：ロゴ制御　コンボボックス値変更
    '****************************************************************
    Private Sub cmbLogoMode_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' This handler has no Handles clause, so it runs only if it is attached at run time. Each
        ' listed mode refills the level combo through iniLogoPicModeLvlComboBox for that mode:
        ' None also disables the combo, and the other modes enable it. A SelectedValue that
        ' matches none of the four cases leaves the level combo unchanged.
        Select Case cmbLogoMode.SelectedValue
            Case EnmLogoMode.None
                cmbLogoModeLvl.Enabled = False
                iniLogoPicModeLvlComboBox(cmbLogoModeLvl, EnmLogoMode.None)
            Case EnmLogoMode.Vibration
                cmbLogoModeLvl.Enabled = True
                iniLogoPicModeLvlComboBox(cmbLogoModeLvl, EnmLogoMode.Vibration)
            Case EnmLogoMode.Seesaw
                cmbLogoModeLvl.Enabled = True
                iniLogoPicModeLvlComboBox(cmbLogoModeLvl, EnmLogoMode.Seesaw)
            Case EnmLogoMode.HeartBeat
                cmbLogoModeLvl.Enabled = True
                iniLogoPicModeLvlComboBox(cmbLogoModeLvl, EnmLogoMode.HeartBeat)
        End Select

    End Sub

    '****************************************************************
    '　名称：スキーマチェックボックス　クリックイベント
    '****************************************************************
    Private Sub chkSchema_CheckedChanged(sender As Object, e As EventArgs) Handles chkSchema.CheckedChanged

        ' pSchema keeps the schema while the box is unchecked. Unchecking stores non-blank text
        ' and clears the field, and checking restores it. For example, typing "public" and
        ' unchecking sets pSchema to "public", and checking again shows "public". Unchecking with
        ' a blank field leaves the earlier pSchema untouched.
        If chkSchema.Checked Then
            txtSchema.Enabled = True
            txtSchema.Text = pSchema
        Else
            txtSchema.Enabled = False
            If Trim(txtSchema.Text) <> "" Then
                pSchema = txtSchema.Text
            End If
            txtSchema.Text = ""
        End If

    End Sub

    '****************************************************************
    '　名称：ER図選択ボタン　クリックイベント
    '****************************************************************
    Private Sub btnERSel_Click(sender As Object, e As EventArgs) Handles btnERSel.Click

        ' For a bare file name, Path.GetDirectoryName gives an empty string, which
        ' Directory.Exists rejects, so the fallback folders below are used.
        Dim WK_DirPath As String = ""
        If Trim(txtERPath.Text) <> "" Then
            WK_DirPath = Path.GetDirectoryName(Trim(txtERPath.Text))
        End If

        ' The start folder is the folder of the current path if it exists, then the a5er folder
        ' under pCurrentPath, then pCurrentPath. The strings are joined without adding a
        ' separator, so with pCurrentPath "C:\app\" the candidate is "C:\app\.\a5er\", which
        ' resolves to C:\app\a5er.
        If Directory.Exists(WK_DirPath) Then
            OpenFileDialog.InitialDirectory = WK_DirPath
        Else
            If Directory.Exists(pCurrentPath & ".\a5er\") Then
                OpenFileDialog.InitialDirectory = pCurrentPath & ".\a5er\"
            Else
                OpenFileDialog.InitialDirectory = pCurrentPath
            End If
        End If
        OpenFileDialog.Filter = "ER図|*.a5er"
        ' Pre-selects the current file name, so reopening the dialog lands on the file already
        ' chosen.
        OpenFileDialog.FileName = Path.GetFileName(txtERPath.Text)

        ' Only OK replaces the text; Cancel keeps the earlier path.
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            txtERPath.Text = OpenFileDialog.FileName
        End If

    End Sub

    '****************************************************************
    '　名称：SQLiteパス選択ボタン　クリックイベント
    '****************************************************************
    Private Sub btnSQLiteSel_Click(sender As Object, e As EventArgs) Handles btnSQLiteSel.Click

        Dim WK_DirPath As String = ""
        If Trim(txtSQLitePath.Text) <> "" Then
            WK_DirPath = Path.GetDirectoryName(Trim(txtSQLitePath.Text))
        End If

        ' Uses the same start-folder order as the ER picker, with the sqlite folder under
        ' pCurrentPath as the second choice.
        If Directory.Exists(WK_DirPath) Then
            OpenFileDialog.InitialDirectory = WK_DirPath
        Else
            If Directory.Exists(pCurrentPath & ".\sqlite\") Then
                OpenFileDialog.InitialDirectory = pCurrentPath & ".\sqlite\"
            Else
                OpenFileDialog.InitialDirectory = pCurrentPath
            End If
        End If
        ' The filter accepts every extension, so any file can be picked as the SQLite database.
        OpenFileDialog.Filter = "SQLite|*.*"
        OpenFileDialog.FileName = Path.GetFileName(txtSQLitePath.Text)

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            txtSQLitePath.Text = OpenFileDialog.FileName
        End If

    End Sub

    '****************************************************************
    '　名称：Excel入力定義書選択ボタン　クリックイベント
    '****************************************************************
    Private Sub btnExcelSel_Click(sender As Object, e As EventArgs) Handles btnExcelSel.Click

        Dim WK_DirPath As String = ""
        If Trim(txtExcelPath.Text) <> "" Then
            WK_DirPath = Path.GetDirectoryName(Trim(txtExcelPath.Text))
        End If

        ' The second choice is output\excel one level above pCurrentPath. For example,
        ' "C:\app\bin\" gives "C:\app\bin\.\..\output\excel\", which is C:\app\output\excel.
        If Directory.Exists(WK_DirPath) Then
            OpenFileDialog.InitialDirectory = WK_DirPath
        Else
            If Directory.Exists(pCurrentPath & ".\..\output\excel\") Then
                OpenFileDialog.InitialDirectory = pCurrentPath & ".\..\output\excel\"
            Else
                OpenFileDialog.InitialDirectory = pCurrentPath
            End If
        End If
        OpenFileDialog.Filter = "Excel定義書|*.xlsx"
        OpenFileDialog.FileName = Path.GetFileName(txtExcelPath.Text)

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            ' btnSave_Click compares this text with the Excel output file name, so a chosen input
            ' that equals the output path is rejected at save time.
            txtExcelPath.Text = OpenFileDialog.FileName
        End If

    End Sub

    '****************************************************************
    '　名称：HTML出力チェックボックスチェックイベント　書式設定有効無効
    '****************************************************************
    Private Sub chkHTML_CheckedChanged(sender As Object, e As EventArgs) Handles chkHTML.CheckedChanged

        ' 初期表示用
        If chkEXCEL.Checked = False And chkHTML.Checked = False Then chkEXCEL.Checked = True

        ' The line above keeps at least one of HTML and Excel output on. When both are off it
        ' checks Excel, which raises chkEXCEL_CheckedChanged and recomputes the same states before
        ' this method continues. So unchecking HTML while Excel is off turns Excel on instead.
        ' cmbColor follows HTML output only.
        If chkHTML.Checked = True Then
            cmbColor.Enabled = True
        Else
            cmbColor.Enabled = False
        End If

        ' These are the Excel-only options: the paper group, cover date, cover version and detail
        ' checkboxes. The date and version text boxes are enabled only when their automatic
        ' checkbox is off, because those handlers fill and lock them. The empty Else branches
        ' leave such a text box as it is.
        If chkEXCEL.Checked = True Then
            grpPaper.Enabled = True
            lblCoverDate.Enabled = True
            If chkCoverDate.Checked = False Then
                txtCoverDate.Enabled = True
            Else
                '処理なし
            End If
            chkCoverDate.Enabled = True
            lblCoverVer.Enabled = True
            If chkOptionVer.Checked = False Then
                txtCoverVer.Enabled = True
            Else
                '処理なし
            End If
            chkOptionVer.Enabled = True
            lblDetail.Enabled = True
            chkVerOut.Enabled = True
            chkTagOut.Enabled = True
        Else
            ' With Excel off, every Excel-only control is disabled, including the date and version
            ' text boxes whatever their checkboxes say.
            grpPaper.Enabled = False
            lblCoverDate.Enabled = False
            txtCoverDate.Enabled = False
            chkCoverDate.Enabled = False
            lblCoverVer.Enabled = False
            txtCoverVer.Enabled = False
            chkOptionVer.Enabled = False
            lblDetail.Enabled = False
            chkVerOut.Enabled = False
            chkTagOut.Enabled = False
        End If

    End Sub

    '****************************************************************
    '　名称：Excel出力チェックボックスチェックイベント　書式設定有効無効
    '****************************************************************
    Private Sub chkEXCEL_CheckedChanged(sender As Object, e As EventArgs) Handles chkEXCEL.CheckedChanged

        ' This mirrors chkHTML_CheckedChanged except that it forces HTML on when both are off. The
        ' enable rules below are the same, so a change to one handler must be made in both.
        ' Unchecking Excel while HTML is off checks HTML and re-enters chkHTML_CheckedChanged,
        ' which finds one box on and only recomputes the states.
        If chkHTML.Checked = False And chkEXCEL.Checked = False Then chkHTML.Checked = True

        If chkHTML.Checked = True Then
            cmbColor.Enabled = True
        Else
            cmbColor.Enabled = False
        End If

        If chkEXCEL.Checked = True Then
            grpPaper.Enabled = True
            lblCoverDate.Enabled = True
            If chkCoverDate.Checked = False Then
                txtCoverDate.Enabled = True
            Else
                '処理なし
            End If
            chkCoverDate.Enabled = True
            lblCoverVer.Enabled = True
            If chkOptionVer.Checked = False Then
                txtCoverVer.Enabled = True
            Else
                '処理なし
            End If
            chkOptionVer.Enabled = True
            lblDetail.Enabled = True
            chkVerOut.Enabled = True
            chkTagOut.Enabled = True
        Else
            grpPaper.Enabled = False
            lblCoverDate.Enabled = False
            txtCoverDate.Enabled = False
            chkCoverDate.Enabled = False
            lblCoverVer.Enabled = False
            txtCoverVer.Enabled = False
            chkOptionVer.Enabled = False
            lblDetail.Enabled = False
            chkVerOut.Enabled = False
            chkTagOut.Enabled = False
        End If

    End Sub

    '****************************************************************
    '　名称：定義書表紙バージョンチェック時のイベント
    '****************************************************************
    Private Sub chkOptionVer_CheckedChanged(sender As Object, e As EventArgs) Handles chkOptionVer.CheckedChanged

        ' Checking copies txtVersion into the cover version and locks the field; the copy is taken
        ' only at the moment of checking. Unchecking re-enables the field but keeps the copied
        ' text.
        If chkOptionVer.Checked = True Then
            txtCoverVer.Enabled = False
            txtCoverVer.Text = txtVersion.Text
        Else
            txtCoverVer.Enabled = True
        End If

    End Sub

    '****************************************************************
    '　名称：定義書表紙更新日付チェック時のイベント
    '****************************************************************
    Private Sub chkCoverDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkCoverDate.CheckedChanged

        ' Checking stamps today's date as yyyy/MM/dd and locks the field; the date is taken when
        ' the box is checked, not when saving. Unchecking leaves that date in place and editable.
        If chkCoverDate.Checked = True Then
            txtCoverDate.Enabled = False
            txtCoverDate.Text = Format(Now(), "yyyy/MM/dd")
        Else
            txtCoverDate.Enabled = True
        End If

    End Sub

    '****************************************************************
    '　名称：バージョン制御ラジオボタン　クリックイベント
    '****************************************************************
    Private Sub rdoTimestamp_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDateTime.CheckedChanged, rdoDate.CheckedChanged, rdoNoneTS.CheckedChanged

        ' One handler serves all three radio buttons. A switch raises CheckedChanged on both the
        ' button turned off and the one turned on, so subDispVersion runs twice. That is harmless,
        ' because it reads only the current state.
        subDispVersion()

    End Sub

    '****************************************************************
    '　名称：SSH接続チェックボックス　クリックイベント
    '****************************************************************
    Private Sub chkSshTunnel_CheckedChanged(sender As Object, e As EventArgs) Handles chkSshTunnel.CheckedChanged

        ' subDispSshCtl refreshes the SSH controls from the current checkbox and radio states.
        subDispSshCtl()

    End Sub

    Private Sub rdoPassword_CheckedChanged(sender As Object, e As EventArgs) Handles rdoPassword.CheckedChanged

        ' Changing the password option refreshes the SSH controls through the same routine as the
        ' checkbox.
        subDispSshCtl()

    End Sub

    Private Sub rdoAuthKeyFile_CheckedChanged(sender As Object, e As EventArgs) Handles rdoAuthKeyFile.CheckedChanged

        ' Changing the key-file option uses the same refresh, so both authentication radios and
        ' the checkbox share one source of truth for control states.
        subDispSshCtl()

    End Sub

    '****************************************************************
    '　名称：SSH秘密鍵ファイルパス選択ボタン　クリックイベント
    '****************************************************************
    Private Sub btnAuthKeyFileSel_Click(sender As Object, e As EventArgs) Handles btnAuthKeyFileSel.Click

        Dim WK_DirPath As String = ""
        If Trim(txtAuthKeyFilePath.Text) <> "" Then
            WK_DirPath = Path.GetDirectoryName(Trim(txtAuthKeyFilePath.Text))
        End If

        ' Uses the same start-folder order as the other pickers, with sshauth under pCurrentPath
        ' as the second choice.
        If Directory.Exists(WK_DirPath) Then
            OpenFileDialog.InitialDirectory = WK_DirPath
        Else
            If Directory.Exists(pCurrentPath & ".\sshauth\") Then
                OpenFileDialog.InitialDirectory = pCurrentPath & ".\sshauth\"
            Else
                OpenFileDialog.InitialDirectory = pCurrentPath
            End If
        End If
        OpenFileDialog.Filter = "秘密鍵ファイル|*.*"
        OpenFileDialog.FileName = Path.GetFileName(Trim(txtAuthKeyFilePath.Text))

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            ' For key authentication, save checks only that this path is non-blank; it does not
            ' check that the file exists.
            txtAuthKeyFilePath.Text = OpenFileDialog.FileName
        End If

    End Sub

    '****************************************************************
    '　名称：インポートボタン　クリックイベント
    '****************************************************************
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click

    End Sub

    '****************************************************************
    '　名称：画面 保存ボタンクリックイベント
    '****************************************************************
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Any run-time error below jumps to err, whether it comes from validation, getSettings,
        ' the dialogs or setSettingsXML. The err block restores the cursor and shows Err.Number
        ' and Err.Description.
        On Error GoTo err

        Dim WK_Settings As New TypSettings
        Dim blnERR As Boolean = False
        Dim strERRFileName() As String        '除外テーブル指定配列 xxx.xxx.xxx 形式

        strERRFileName = txtExclusionTables.Text.Split(New String() {","}, StringSplitOptions.None)

        ' 項目の色を元に戻す
        cmbDBType.BackColor = System.Drawing.SystemColors.Window
        txtERPath.BackColor = System.Drawing.SystemColors.Window
        txtServer.BackColor = System.Drawing.SystemColors.Window
        nudPort.BackColor = System.Drawing.SystemColors.Window
        txtTNS.BackColor = System.Drawing.SystemColors.Window
        txtDBName.BackColor = System.Drawing.SystemColors.Window
        txtSchema.BackColor = System.Drawing.SystemColors.Window
        txtUserID.BackColor = System.Drawing.SystemColors.Window
        txtPassword.BackColor = System.Drawing.SystemColors.Window
        txtSQLitePath.BackColor = System.Drawing.SystemColors.Window
        txtExcelPath.BackColor = System.Drawing.SystemColors.Window
        cmbExcelDB.BackColor = System.Drawing.SystemColors.Window
        txtLogoPath.BackColor = System.Drawing.SystemColors.Window
        cmbLogoModeLvl.BackColor = System.Drawing.SystemColors.Window
        cmbAddExcelClass.BackColor = System.Drawing.SystemColors.Window
        txtAddExcelPath.BackColor = System.Drawing.SystemColors.Window
        txtExclusionTables.BackColor = System.Drawing.SystemColors.Window
        txtSshHost.BackColor = System.Drawing.SystemColors.Window
        txtSshUser.BackColor = System.Drawing.SystemColors.Window
        txtSshPassword.BackColor = System.Drawing.SystemColors.Window
        ' This reset list covers every control that the checks below can paint with C_ERR_BKCOLOR.
        ' A control added to the checks must be added here too, or its error colour stays after
        ' the input is corrected.
        txtAuthKeyFilePath.BackColor = System.Drawing.SystemColors.Window

        Dim strMSG As String = ""
        ' WK_ErrerFileName is passed to creExclusionTables. WK_MSG carries one extra detail line
        ' for the final error box; each check that sets it overwrites earlier text, so the last
        ' such failure is the one described.
        Dim WK_ErrerFileName As Object = New Object() {}
        Dim WK_MSG As String = ""

        ' The checks run against this snapshot from getSettings. Combo selections and the two
        ' Excel path texts are the exception: they are read straight from the controls.
        WK_Settings = getSettings()

        ' In every check, focus moves only while blnERR is still False. The caret therefore lands
        ' on the first failing field in check order, while every failing field is still painted.
        ' Here, no DB type chosen (index -1, as left by iniDBTypeComboBox) is an error.
        If cmbDBType.SelectedIndex = -1 Then
            If blnERR = False Then
                cmbDBType.Select()
            End If
            cmbDBType.BackColor = C_ERR_BKCOLOR
            blnERR = True
        End If

        ' Both Oracle types need Oracle.ManagedDataAccess.dll, which blnOracle tests for. Without
        ' it the method shows the message and exits at once, skipping all other checks, so only
        ' the DB type field is highlighted.
        If WK_Settings.Dbtype = EnmDB.Oracle Or WK_Settings.Dbtype = EnmDB.OracleH Then
            If blnOracle() = False Then
                If blnERR = False Then
                    cmbDBType.Select()
                End If
                cmbDBType.BackColor = C_ERR_BKCOLOR
                blnERR = True
                MessageBox.Show(".\Oracle.ManagedDataAccess.dll が見つかりません" + vbCrLf +
                              "Oracle公式サイトよりダウンロードしてセットして下さい" + vbCrLf +
                              "　※マニュアルを参照下さい(ダウンロード方法記載しています)", "Oracle接続モジュールなしエラー",
                              MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        Select Case WK_Settings.Dbtype

            ' A5M2 reads an ER file, so that file must exist on disk.
            Case EnmDB.A5M2
                If System.IO.File.Exists(WK_Settings.A5ERPath) = False Then
                    If blnERR = False Then
                        txtERPath.Select()
                    End If
                    txtERPath.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

            ' The server-based types share the host, port, database name, user and password
            ' checks. OracleH is validated here rather than with the TNS-based Oracle type.
            Case EnmDB.MySQL, EnmDB.PostgreSQL, EnmDB.OracleH

                If WK_Settings.Host = "" Then
                    If blnERR = False Then
                        txtServer.Select()
                    End If
                    txtServer.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Port = C_PORT_MYSQL Then
                    nudPort.Value = C_PORT_MYSQL
                End If
                If WK_Settings.Port = C_PORT_POSTGRESQL Then
                    nudPort.Value = C_PORT_POSTGRESQL
                End If
                If WK_Settings.Port = C_PORT_ORACLE Then
                    nudPort.Value = C_PORT_ORACLE
                End If

                ' Port 0 counts as unset.
                If WK_Settings.Port = 0 Then
                    If blnERR = False Then
                        nudPort.Select()
                    End If
                    nudPort.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Dbname = "" Then
                    If blnERR = False Then
                        txtDBName.Select()
                    End If
                    txtDBName.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                ' The schema is required only for PostgreSQL with the schema checkbox on; for the
                ' other types in this branch it is ignored.
                If WK_Settings.Dbtype = EnmDB.PostgreSQL And WK_Settings.SchemaSw = True Then
                    If WK_Settings.Schema = "" Then
                        If blnERR = False Then
                            txtSchema.Select()
                        End If
                        txtSchema.BackColor = C_ERR_BKCOLOR
                        blnERR = True
                    End If
                End If


                If WK_Settings.Userid = "" Then
                    If blnERR = False Then
                        txtUserID.Select()
                    End If
                    txtUserID.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Password_text = "" Then
                    If blnERR = False Then
                        txtPassword.Select()
                    End If
                    txtPassword.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

            ' For SQLite only the file's existence is checked. The detail message names the file
            ' only when this is the first error.
            Case EnmDB.SQLite
                If System.IO.File.Exists(WK_Settings.SQLitePath) = False Then
                    If blnERR = False Then
                        txtSQLitePath.Select()
                        WK_MSG = "ファイルが存在しません" + vbCrLf + vbCrLf + System.IO.Path.GetFileName(WK_Settings.SQLitePath)
                    End If
                    txtSQLitePath.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If
            ' TNS-based Oracle needs a TNS entry, a user and a password, but no host, port or
            ' database name.
            Case EnmDB.Oracle

                If WK_Settings.Tns = "" Then
                    If blnERR = False Then
                        txtTNS.Select()
                    End If
                    txtTNS.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Userid = "" Then
                    If blnERR = False Then
                        txtUserID.Select()
                    End If
                    txtUserID.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Password_text = "" Then
                    If blnERR = False Then
                        txtPassword.Select()
                    End If
                    txtPassword.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

            ' This branch checks host, port and database name only; a user ID and password are not
            ' required.
            Case EnmDB.SQLServerW
                ' 入力チェック
                If WK_Settings.Host = "" Then
                    If blnERR = False Then
                        txtServer.Select()
                    End If
                    txtServer.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Port = C_PORT_SQLSERVER Then
                    nudPort.Value = C_PORT_SQLSERVER
                End If

                If WK_Settings.Port = 0 Then
                    If blnERR = False Then
                        nudPort.Select()
                    End If
                    nudPort.BackColor = C_ERR_BKCOLOR
                    ' Besides painting the port, this puts C_PORT_SQLSERVER back in the control,
                    ' so the user sees the default next to the error colour. The snapshot still
                    ' holds 0, so this save still fails.
                    nudPort.Value = C_PORT_SQLSERVER
                    blnERR = True
                End If

                If WK_Settings.Dbname = "" Then
                    If blnERR = False Then
                        txtDBName.Select()
                    End If
                    txtDBName.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

            ' This is the same as the branch above plus the user ID and password checks, and it
            ' does not refill a zero port.
            Case EnmDB.SQLServer
                ' 入力チェック
                If WK_Settings.Host = "" Then
                    If blnERR = False Then
                        txtServer.Select()
                    End If
                    txtServer.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Port = C_PORT_SQLSERVER Then
                    nudPort.Value = C_PORT_SQLSERVER
                End If

                If WK_Settings.Port = 0 Then
                    If blnERR = False Then
                        nudPort.Select()
                    End If
                    nudPort.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Dbname = "" Then
                    If blnERR = False Then
                        txtDBName.Select()
                    End If
                    txtDBName.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Userid = "" Then
                    If blnERR = False Then
                        txtUserID.Select()
                    End If
                    txtUserID.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If WK_Settings.Password_text = "" Then
                    If blnERR = False Then
                        txtPassword.Select()
                    End If
                    txtPassword.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

            ' For Excel input, the definition file must exist. When Excel output is on, its path
            ' text must also differ from the output file name that getTableDefineExcelFileName
            ' returns. The comparison is plain string equality, so it matches only when both
            ' spellings are identical.
            Case EnmDB.Excel
                If System.IO.File.Exists(WK_Settings.ExcelDefinePath) = False Then
                    If blnERR = False Then
                        txtExcelPath.Select()
                    End If
                    txtExcelPath.BackColor = C_ERR_BKCOLOR
                    blnERR = True

                ElseIf WK_Settings.OutEXCEL = True Then
                    If txtExcelPath.Text = getTableDefineExcelFileName(True, False, False, True, False) Then
                        If blnERR = False Then
                            txtExcelPath.Select()
                        End If
                        txtExcelPath.BackColor = C_ERR_BKCOLOR
                        blnERR = True
                        WK_MSG = "　入力ファイル = 出力ファイル (フルパス一致)になってしまっています" + vbCrLf + vbCrLf + _
                                 "　　※入力ファイル名を変更するなどしてください"
                    End If
                End If

                ' The source DB kind for the Excel input must also be chosen.
                If cmbExcelDB.SelectedIndex = -1 Then
                    If blnERR = False Then
                        cmbExcelDB.Select()
                    End If
                    cmbExcelDB.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

        End Select

        ' Additional Excel definitions are checked only for non-Excel sources with
        ' AddExcelDefineSw on. A class must be chosen and the file must exist; with Excel output
        ' on, the file must not equal the output file path.
        If WK_Settings.Dbtype <> EnmDB.Excel Then
            ' ※Excel爆発としている場合は除く
            If WK_Settings.AddExcelDefineSw = True Then
                ' 追加Excel定義書のチェック
                If cmbAddExcelClass.SelectedIndex = -1 Then
                    If blnERR = False Then
                        cmbAddExcelClass.Select()
                    End If
                    cmbAddExcelClass.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If

                If System.IO.File.Exists(WK_Settings.AddExcelDefinePath) = False Then
                    If blnERR = False Then
                        txtAddExcelPath.Select()
                    End If
                    txtAddExcelPath.BackColor = C_ERR_BKCOLOR
                    blnERR = True

                ElseIf WK_Settings.OutEXCEL = True Then
                    If txtAddExcelPath.Text = getTableDefineExcelFileName(True, False, False, True, False) Then
                        If blnERR = False Then
                            txtAddExcelPath.Select()
                        End If
                        txtAddExcelPath.BackColor = C_ERR_BKCOLOR
                        blnERR = True
                        WK_MSG = "　入力ファイル = 出力ファイル (フルパス一致)になってしまっています" + vbCrLf + vbCrLf + _
                                 "　　※入力ファイル名を変更するなどしてください"
                    End If
                End If

            End If
        End If

        ' A blank exclusion list skips parsing. When creExclusionTables returns False, WK_MSG gets
        ' a leading full-width space so it lines up with the other detail messages.
        If Trim(WK_Settings.ExclusionTables) <> "" Then
            ' カンマ区切りの入力内容からしたテーブル名を取り出す
            If creExclusionTables(WK_Settings, WK_ErrerFileName, WK_MSG) = False Then
                If blnERR = False Then
                    txtExclusionTables.Select()
                End If
                txtExclusionTables.BackColor = C_ERR_BKCOLOR
                WK_MSG = "　" + WK_MSG
                blnERR = True
            End If
        End If

        ' The logo checks run only when the logo is enabled. The path must be non-blank, the file
        ' must exist, and a level must be chosen unless the mode is None. These checks and the SSH
        ' checks paint fields but do not move focus.
        If WK_Settings.LogoPicEnabled = True Then
            If WK_Settings.LogoPicFilePath.Trim() = "" Then
                txtLogoPath.BackColor = C_ERR_BKCOLOR
                blnERR = True
            Else
                If File.Exists(WK_Settings.LogoPicFilePath) = False Then
                    ' 無い場合はエラー
                    txtLogoPath.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                Else
                    If WK_Settings.LogoPicMode <> EnmLogoMode.None Then
                        If cmbLogoModeLvl.SelectedIndex = -1 Then
                            cmbLogoModeLvl.BackColor = C_ERR_BKCOLOR
                            blnERR = True
                        End If
                    End If
                End If

            End If
        End If

        ' SSH is validated only when it is switched on and the connection tab is enabled. Host and
        ' user must be non-blank, and with key authentication so must the key file path. The SSH
        ' password is not checked here.
        If WK_Settings.SshSw = True And tabConnect.Enabled = True Then
            If Trim(WK_Settings.SshHost) = "" Then
                txtSshHost.BackColor = C_ERR_BKCOLOR
                blnERR = True
            End If
            If Trim(WK_Settings.SshUser) = "" Then
                txtSshUser.BackColor = C_ERR_BKCOLOR
                blnERR = True
            End If

            If WK_Settings.SshOpt = EnmSshOpt.AuthKey Then
                If Trim(WK_Settings.SshAuthKeyFilePath) = "" Then
                    txtAuthKeyFilePath.BackColor = C_ERR_BKCOLOR
                    blnERR = True
                End If
            End If
        End If

        ' Any failure stops here with one message that includes WK_MSG. Nothing is saved, and the
        ' painted fields stay highlighted.
        If blnERR = True Then
            MessageBox.Show("入力に誤りがあります" + vbCrLf + vbCrLf + WK_MSG,
                            "保存",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        strMSG = "保存します。よろしいですか。"

        ' When pExcelExits is set and excelDefineJudge rejects the definition class, the
        ' confirmation gains a warning line, but saving is still allowed.
        If pExcelExits = True Then
            ' EXCELが作動する場合のみチェック
            If excelDefineJudge(WK_Settings) = False Then
                strMSG = strMSG + vbCrLf + vbCrLf + "　※EXCEL定義書クラス(A4横/A4縦/A5M2)の設定は間違いないでしょうか"
            End If
        End If

        If MessageBox.Show(strMSG, "保存", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' On success the form closes. On failure it stays open with all inputs kept, so the user
        ' can retry.
        If setSettingsXML(WK_Settings) = True Then
            Cursor.Current = Cursors.Default

            Me.Close()
        Else
            Cursor.Current = Cursors.Default

            MessageBox.Show("設定ファイルの保存に失敗しました", "保存",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
        End If

        ' Ends the normal path before the err label, so the exception box appears only after a
        ' jump.
        Exit Sub
err:
        Cursor.Current = Cursors.Default
        MessageBox.Show("例外エラーが発生しました" & vbCrLf & vbCrLf & _
                        Err.Number & " : " & Err.Description, "異常終了(保存処理)", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    '****************************************************************
    '　名称：画面 閉じるボタンクリックイベント
    '****************************************************************
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        ' Closes without running any checks or calling setSettingsXML.
        Me.Close()

    End Sub

    '****************************************************************
    '　名称：バージョン制御タイトル・内容表示
    '****************************************************************
    Private Sub subDispVersion()

        ' The trimmed version text and the chosen timestamp option go to getVersionDisp. When
        ' neither None nor Date is checked, including when no radio button is checked at all, the
        ' time option is used.
        Dim WK_Version As String = Trim(txtVersion.Text)

        If rdoNoneTS.Checked = True Then
            txtVersionDisp.Text = getVersionDisp(WK_Version, EnmVerOpt.VerNone)
        ElseIf rdoDate.Checked = True Then
            txtVersionDisp.Text = getVersionDisp(WK_Version, EnmVerOpt.VerDate)
        Else
            txtVersionDisp.Text = getVersionDisp(WK_Version, EnmVerOpt.VerTime)
        End If

    End Sub

    '****************************************************************
    '　名称：DB種別コンボボックスセット
    '****************************************************************
    Private Sub iniDBTypeComboBox(ByVal combo As ComboBox)

        ' The items are a Dictionary from display name to enum value, bound through a
        ' BindingSource, so each item is a KeyValuePair. DisplayMember Key shows the name, and
        ' ValueMember Value makes SelectedValue the Integer enum value. Because entries are set by
        ' indexer, two enum values with the same display name would leave only the later entry.
        Dim dic As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

        combo.Items.Clear()
        combo.DisplayMember = "Key"
        combo.ValueMember = "Value"

        dic(getDBName(EnmDB.MySQL)) = CInt(EnmDB.MySQL)
        dic(getDBName(EnmDB.PostgreSQL)) = CInt(EnmDB.PostgreSQL)
        dic(getDBName(EnmDB.SQLite)) = CInt(EnmDB.SQLite)
        'DB2は非対応
        dic(getDBName(EnmDB.Oracle)) = CInt(EnmDB.Oracle)
        dic(getDBName(EnmDB.OracleH)) = CInt(EnmDB.OracleH)
        dic(getDBName(EnmDB.SQLServerW)) = CInt(EnmDB.SQLServerW)
        dic(getDBName(EnmDB.SQLServer)) = CInt(EnmDB.SQLServer)
        dic(getDBName(EnmDB.A5M2)) = CInt(EnmDB.A5M2)

        'EXCEL定義書
        If pExcelExits Then
            ' The Excel source appears only when pExcelExits is set, so Excel-based settings
            ' cannot be chosen otherwise.
            dic(getDBName(EnmDB.Excel)) = CInt(EnmDB.Excel)
        End If

        'コンボボックスに表示
        combo.DataSource = New BindingSource(dic, Nothing)

        ' Starts with nothing selected. btnSave_Click treats index -1 on cmbDBType as an error, so
        ' a selection must be made before saving.
        combo.SelectedIndex = -1

    End Sub

    '****************************************************************
    '　名称：DB種別入力とする場合の入力DB種別コンボボックスセット
    '****************************************************************
    Private Sub iniExcelDBComboBox(ByVal combo As ComboBox)

        ' Uses the same binding scheme as iniDBTypeComboBox, but with EnmDBWeb values and names
        ' from getDBWebName, so SelectedValue holds EnmDBWeb values rather than EnmDB ones.
        Dim dic As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

        combo.Items.Clear()
        combo.DisplayMember = "Key"
        combo.ValueMember = "Value"

        dic(getDBWebName(EnmDBWeb.MySQL)) = CInt(EnmDBWeb.MySQL)
        dic(getDBWebName(EnmDBWeb.PostgreSQL)) = CInt(EnmDBWeb.PostgreSQL)
        dic(getDBWebName(EnmDBWeb.SQLite)) = CInt(EnmDBWeb.SQLite)
        dic(getDBWebName(EnmDBWeb.Oracle)) = CInt(EnmDBWeb.Oracle)
        dic(getDBWebName(EnmDBWeb.SQLServer)) = CInt(EnmDBWeb.SQLServer)

        'コンボボックスに表示
        combo.DataSource = New BindingSource(dic, Nothing)

        ' Left unselected, so the caller or the user must pick an entry.
        combo.SelectedIndex = -1

    End Sub

    '****************************************************************
    '　名称：出力Excel定義書の種類設定用コンボボックスセット
    '****************************************************************
    Private Sub iniInExcelTypeComboBox(ByVal combo As ComboBox)

        ' Uses the same scheme for the definition classes A4H, A4V and A5M2. These are the classes
        ' the save confirmation warns about when excelDefineJudge fails.
        Dim dic As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

        combo.Items.Clear()
        combo.DisplayMember = "Key"
        combo.ValueMember = "Value"

        dic(getInExcelName(EnmInExcel.A4H)) = CInt(EnmInExcel.A4H)
        dic(getInExcelName(EnmInExcel.A4V)) = CInt(EnmInExcel.A4V)
        dic(getInExcelName(EnmInExcel.A5M2)) = CInt(EnmInExcel.A5M2)

        'コンボボックスに表示
        combo.DataSource = New BindingSource(dic, Nothing)

        ' Left with no selection, like the other combo helpers.
        combo.SelectedIndex = -1

    End Sub
End Class
