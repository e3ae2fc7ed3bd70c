' Prepares the settings form when it opens and keeps the cover version in step with the version
' field. The load handler fills the combo boxes, reads the saved settings, and copies them into
' form-level fields. It then shows the settings, sets up the SSH controls, and hides the
' Excel-only controls when Excel is absent. Any runtime error in loading jumps to one message box.
Imports System.Runtime.InteropServices.Marshal

Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "フォームロード"
    '===================================================================================================
    '機能：フォームロード
    '引数：sender (I)
    '   ：    e (I)
    '戻値：
    '===================================================================================================
    Private Sub frmSettings_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandle

        'コンボボックスセット
        iniDBTypeComboBox(cmbDBType)
        ' The database type starts with no item selected, as do the two Excel type combos and the
        ' Excel database combo below it.
        cmbDBType.SelectedIndex = -1

        iniInExcelTypeComboBox(cmbInExcelClass)
        cmbInExcelClass.SelectedIndex = -1

        iniExcelDBComboBox(cmbExcelDB)
        cmbExcelDB.SelectedIndex = -1

        iniInExcelTypeComboBox(cmbAddExcelClass)
        cmbAddExcelClass.SelectedIndex = -1

        '2020/01/05 Add カラーコンボボックスセット
        iniColorSetComboBox(cmbColor)
        ' The color combo starts on its first item rather than empty.
        cmbColor.SelectedIndex = 0

        '設定ファイル読込
        Dim settings As TypSettings = getSettingsXML()
        With settings
            pPort = .Port
            ' A stored type of 0 becomes -1, meaning no selection; any other value, for example 2,
            ' is kept as is.
            pDBType = If(CType(.Dbtype, Integer) = 0, CType(-1, EnmDB), .Dbtype)
            pSchema = Trim(.Schema)

            ' The pPre fields keep the raw values as read, so the database type here stays 0 when
            ' 38 turned it into -1.
            pPreSelectDB = .Dbtype
            pPreAutoCreateTableSw = .CreTableCsv
            pPreCommentToNameSw = .ColComentToName
            pPreNameToCommentSw = .ColNameToComment
            pPreExcelDefineCheck = .ExcelDefineCheckSw
            pPreExcelDefineSheetBetweenCheck = .ExcelDefineBetweenSheetCheckSw

            '画面表示
            '2020/01/17 Add ロゴモードコンボボックスセット
            iniLogoPicModeComboBox(cmbLogoMode)

            '2020/01/16 コンボ初期化
            iniLogoPicModeLvlComboBox(cmbLogoModeLvl, .LogoPicMode)
            ' This runs after the level combo has been filled from the saved logo mode.
            dispSettings(settings)

            'SSHコントロール表示内容設定
            subDispSshCtl()

            '2020/04/04 Add SSHトンネル対応DB種類ならTab有効
            tabConnect.Enabled = judgeSshConnect(.Dbtype)

        End With

        '環境にEXCELインストール無い場合、隠し項目非表示
        If pExcelExits = False Then
            ' Without Excel, HTML output is forced on and cannot be turned off.
            chkHTML.Checked = True
            chkHTML.Enabled = False

            chkAddTable.Visible = False
            chkAddTable.Checked = False

            lblAddExcelPath.Visible = False
            txtAddExcelPath.Visible = False
            lblAddExcelType.Visible = False
            cmbAddExcelClass.Visible = False
            btnAddExcelSel.Visible = False

            chkEXCEL.Visible = False
            chkEXCEL.Checked = False
            grpPaper.Visible = False
        End If

        'フォーカス
        Me.ActiveControl = cmbDBType

        'タブのオフセットを標準に戻す：.Netへ移行ではNG
        tabSettings.DrawMode = Windows.Forms.TabDrawMode.OwnerDrawFixed
        ' Exit Sub stops a normal load from falling into the error handler.
        Exit Sub

ErrorHandle:
        MessageBox.Show("例外エラーが発生しました" & vbCrLf & vbCrLf & Err.Number & " : " & Err.Description, "異常終了(設定画面起動)", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub
#End Region

    '2015/03/09 Add
#Region "バージョン入力欄を抜けた場合"
    '===================================================================================================
    '機能：バージョン入力欄を抜けた場合
    '引数：sender (I)
    '   ：    e (I)
    '戻値：
    '===================================================================================================
    Private Sub txtVersion_Leave(sender As Object, e As System.EventArgs) Handles txtVersion.Leave
        subDispVersion()

        ' The cover version copies the typed version only while the option is checked.
        If chkOptionVer.Checked = True Then
            txtCoverVer.Text = txtVersion.Text
        End If
    End Sub
#End Region

End Class
