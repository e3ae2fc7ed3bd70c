Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTipSettings = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkEXCEL = New System.Windows.Forms.CheckBox()
        Me.chkMySQL8Over = New System.Windows.Forms.CheckBox()
        Me.chkAutoCreateTableCsv = New System.Windows.Forms.CheckBox()
        Me.chkCommentName = New System.Windows.Forms.CheckBox()
        Me.chkNameComment4DDL = New System.Windows.Forms.CheckBox()
        Me.txtExclusionTables = New System.Windows.Forms.TextBox()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.txtAuthKeyFilePath = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.chkExcelDefineCheck = New System.Windows.Forms.CheckBox()
        Me.chkExcelDefineSheetBetweenCheck = New System.Windows.Forms.CheckBox()
        Me.chkBackup = New System.Windows.Forms.CheckBox()
        Me.chkAddTable = New System.Windows.Forms.CheckBox()
        Me.chkSynonym = New System.Windows.Forms.CheckBox()
        Me.pbxLogo = New System.Windows.Forms.PictureBox()
        Me.chkDispView = New System.Windows.Forms.CheckBox()
        Me.chkDispSequence = New System.Windows.Forms.CheckBox()
        Me.chkDispTrigger = New System.Windows.Forms.CheckBox()
        Me.chkDispFunction = New System.Windows.Forms.CheckBox()
        Me.chkAddColSheet = New System.Windows.Forms.CheckBox()
        Me.chkLogo = New System.Windows.Forms.CheckBox()
        Me.tabSettings = New System.Windows.Forms.TabControl()
        Me.tabInOut = New System.Windows.Forms.TabPage()
        Me.gpbOutput = New System.Windows.Forms.GroupBox()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.cmbColor = New System.Windows.Forms.ComboBox()
        Me.chkOptionVer = New System.Windows.Forms.CheckBox()
        Me.lblCoverVer = New System.Windows.Forms.Label()
        Me.chkCoverDate = New System.Windows.Forms.CheckBox()
        Me.lblCoverDate = New System.Windows.Forms.Label()
        Me.txtCoverVer = New System.Windows.Forms.TextBox()
        Me.txtCoverDate = New System.Windows.Forms.TextBox()
        Me.lblDetail = New System.Windows.Forms.Label()
        Me.chkTagOut = New System.Windows.Forms.CheckBox()
        Me.chkVerOut = New System.Windows.Forms.CheckBox()
        Me.grpPaper = New System.Windows.Forms.GroupBox()
        Me.rdoA4V = New System.Windows.Forms.RadioButton()
        Me.rdoA4H = New System.Windows.Forms.RadioButton()
        Me.chkHTML = New System.Windows.Forms.CheckBox()
        Me.gpbInput = New System.Windows.Forms.GroupBox()
        Me.btnSQLiteSel = New System.Windows.Forms.Button()
        Me.lblSQLitePath = New System.Windows.Forms.Label()
        Me.txtSQLitePath = New System.Windows.Forms.TextBox()
        Me.btnAddExcelSel = New System.Windows.Forms.Button()
        Me.lblAddExcelPath = New System.Windows.Forms.Label()
        Me.txtAddExcelPath = New System.Windows.Forms.TextBox()
        Me.lblAddExcelType = New System.Windows.Forms.Label()
        Me.cmbAddExcelClass = New System.Windows.Forms.ComboBox()
        Me.lblInExcelType = New System.Windows.Forms.Label()
        Me.cmbInExcelClass = New System.Windows.Forms.ComboBox()
        Me.btnExcelSel = New System.Windows.Forms.Button()
        Me.txtExcelPath = New System.Windows.Forms.TextBox()
        Me.lblExcelPath = New System.Windows.Forms.Label()
        Me.lblExcelDB = New System.Windows.Forms.Label()
        Me.cmbExcelDB = New System.Windows.Forms.ComboBox()
        Me.chkSchema = New System.Windows.Forms.CheckBox()
        Me.txtSchema = New System.Windows.Forms.TextBox()
        Me.lblSchema = New System.Windows.Forms.Label()
        Me.btnERSel = New System.Windows.Forms.Button()
        Me.lblERPath = New System.Windows.Forms.Label()
        Me.nudPort = New System.Windows.Forms.NumericUpDown()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPass = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.txtTNS = New System.Windows.Forms.TextBox()
        Me.lblTNS = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.cmbDBType = New System.Windows.Forms.ComboBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.txtERPath = New System.Windows.Forms.TextBox()
        Me.tabOption = New System.Windows.Forms.TabPage()
        Me.gpbOption = New System.Windows.Forms.GroupBox()
        Me.grpObject = New System.Windows.Forms.GroupBox()
        Me.txtLogoPath = New System.Windows.Forms.TextBox()
        Me.btnLogoFileSel = New System.Windows.Forms.Button()
        Me.cmbLogoMode = New System.Windows.Forms.ComboBox()
        Me.cmbLogoModeLvl = New System.Windows.Forms.ComboBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblRegexT = New System.Windows.Forms.Label()
        Me.lblExclusionTables = New System.Windows.Forms.Label()
        Me.grpUpLo = New System.Windows.Forms.GroupBox()
        Me.rdoLower = New System.Windows.Forms.RadioButton()
        Me.rdoUpper = New System.Windows.Forms.RadioButton()
        Me.rdoNone = New System.Windows.Forms.RadioButton()
        Me.gpbVersion = New System.Windows.Forms.GroupBox()
        Me.grpTimestamp = New System.Windows.Forms.GroupBox()
        Me.rdoDateTime = New System.Windows.Forms.RadioButton()
        Me.rdoDate = New System.Windows.Forms.RadioButton()
        Me.rdoNoneTS = New System.Windows.Forms.RadioButton()
        Me.txtVersionDisp = New System.Windows.Forms.TextBox()
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.tabConnect = New System.Windows.Forms.TabPage()
        Me.txtSshHost = New System.Windows.Forms.TextBox()
        Me.lblSshHost = New System.Windows.Forms.Label()
        Me.grpSshTunnel = New System.Windows.Forms.GroupBox()
        Me.rdoAuthKeyFile = New System.Windows.Forms.RadioButton()
        Me.rdoPassword = New System.Windows.Forms.RadioButton()
        Me.chkSshTunnel = New System.Windows.Forms.CheckBox()
        Me.btnAuthKeyFileSel = New System.Windows.Forms.Button()
        Me.lblAuthKeyFile = New System.Windows.Forms.Label()
        Me.txtSshPassword = New System.Windows.Forms.TextBox()
        Me.lblSshPass = New System.Windows.Forms.Label()
        Me.txtSshUser = New System.Windows.Forms.TextBox()
        Me.lblSshUser = New System.Windows.Forms.Label()
        Me.btnTestConn = New System.Windows.Forms.Button()
        CType(Me.pbxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSettings.SuspendLayout()
        Me.tabInOut.SuspendLayout()
        Me.gpbOutput.SuspendLayout()
        Me.grpPaper.SuspendLayout()
        Me.gpbInput.SuspendLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabOption.SuspendLayout()
        Me.gpbOption.SuspendLayout()
        Me.grpObject.SuspendLayout()
        Me.grpUpLo.SuspendLayout()
        Me.gpbVersion.SuspendLayout()
        Me.grpTimestamp.SuspendLayout()
        Me.tabConnect.SuspendLayout()
        Me.grpSshTunnel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(115, 522)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(69, 30)
        Me.btnImport.TabIndex = 501
        Me.btnImport.Text = "取込"
        Me.btnImport.UseVisualStyleBackColor = True
        Me.btnImport.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(284, 522)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(98, 30)
        Me.btnSave.TabIndex = 502
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(388, 522)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(98, 30)
        Me.btnClose.TabIndex = 503
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        Me.OpenFileDialog.Title = "A5 ER図ファイル選択"
        '
        'ToolTipSettings
        '
        Me.ToolTipSettings.AutoPopDelay = 10000
        Me.ToolTipSettings.InitialDelay = 100
        Me.ToolTipSettings.ReshowDelay = 100
        '
        'chkEXCEL
        '
        Me.chkEXCEL.AutoSize = True
        Me.chkEXCEL.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEXCEL.Location = New System.Drawing.Point(17, 53)
        Me.chkEXCEL.Name = "chkEXCEL"
        Me.chkEXCEL.Size = New System.Drawing.Size(64, 16)
        Me.chkEXCEL.TabIndex = 84
        Me.chkEXCEL.Text = "EXCEL"
        Me.ToolTipSettings.SetToolTip(Me.chkEXCEL, "EXCEL定義書ではビューは出力対象外です")
        Me.chkEXCEL.UseVisualStyleBackColor = True
        '
        'chkMySQL8Over
        '
        Me.chkMySQL8Over.AutoSize = True
        Me.chkMySQL8Over.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMySQL8Over.Location = New System.Drawing.Point(88, 133)
        Me.chkMySQL8Over.Name = "chkMySQL8Over"
        Me.chkMySQL8Over.Size = New System.Drawing.Size(115, 16)
        Me.chkMySQL8Over.TabIndex = 24
        Me.chkMySQL8Over.Text = "MySQL8.0 Over"
        Me.ToolTipSettings.SetToolTip(Me.chkMySQL8Over, "MySQL 8.0 以上の場合のみチェックをつけてください(MariaDBは不要)")
        Me.chkMySQL8Over.UseVisualStyleBackColor = True
        '
        'chkAutoCreateTableCsv
        '
        Me.chkAutoCreateTableCsv.AutoSize = True
        Me.chkAutoCreateTableCsv.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAutoCreateTableCsv.Location = New System.Drawing.Point(187, 171)
        Me.chkAutoCreateTableCsv.Name = "chkAutoCreateTableCsv"
        Me.chkAutoCreateTableCsv.Size = New System.Drawing.Size(163, 16)
        Me.chkAutoCreateTableCsv.TabIndex = 113
        Me.chkAutoCreateTableCsv.Text = "Table List Auto Create"
        Me.ToolTipSettings.SetToolTip(Me.chkAutoCreateTableCsv, "対象テーブルを自動的に抽出する")
        Me.chkAutoCreateTableCsv.UseVisualStyleBackColor = True
        '
        'chkCommentName
        '
        Me.chkCommentName.AutoSize = True
        Me.chkCommentName.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkCommentName.Checked = True
        Me.chkCommentName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCommentName.Location = New System.Drawing.Point(15, 171)
        Me.chkCommentName.Name = "chkCommentName"
        Me.chkCommentName.Size = New System.Drawing.Size(160, 16)
        Me.chkCommentName.TabIndex = 112
        Me.chkCommentName.Text = "Use comment as name"
        Me.ToolTipSettings.SetToolTip(Me.chkCommentName, "コメント情報を論理名として定義書を生成する")
        Me.chkCommentName.UseVisualStyleBackColor = True
        '
        'chkNameComment4DDL
        '
        Me.chkNameComment4DDL.AutoSize = True
        Me.chkNameComment4DDL.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNameComment4DDL.Checked = True
        Me.chkNameComment4DDL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNameComment4DDL.Location = New System.Drawing.Point(16, 193)
        Me.chkNameComment4DDL.Name = "chkNameComment4DDL"
        Me.chkNameComment4DDL.Size = New System.Drawing.Size(219, 16)
        Me.chkNameComment4DDL.TabIndex = 115
        Me.chkNameComment4DDL.Text = "Set name as comment (for DDL)"
        Me.ToolTipSettings.SetToolTip(Me.chkNameComment4DDL, "論理名をコメント情報にセットしたDDLを生成する")
        Me.chkNameComment4DDL.UseVisualStyleBackColor = True
        '
        'txtExclusionTables
        '
        Me.txtExclusionTables.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExclusionTables.Location = New System.Drawing.Point(12, 289)
        Me.txtExclusionTables.MaxLength = 500
        Me.txtExclusionTables.Multiline = True
        Me.txtExclusionTables.Name = "txtExclusionTables"
        Me.txtExclusionTables.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtExclusionTables.Size = New System.Drawing.Size(292, 90)
        Me.txtExclusionTables.TabIndex = 132
        Me.ToolTipSettings.SetToolTip(Me.txtExclusionTables, "除外テーブルを指定してください(CSV形式/*指定可)")
        '
        'txtVersion
        '
        Me.txtVersion.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVersion.Location = New System.Drawing.Point(73, 20)
        Me.txtVersion.MaxLength = 100
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(233, 19)
        Me.txtVersion.TabIndex = 105
        Me.ToolTipSettings.SetToolTip(Me.txtVersion, "表示用バージョンラベル")
        '
        'txtAuthKeyFilePath
        '
        Me.txtAuthKeyFilePath.BackColor = System.Drawing.SystemColors.Window
        Me.txtAuthKeyFilePath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAuthKeyFilePath.Location = New System.Drawing.Point(111, 155)
        Me.txtAuthKeyFilePath.MaxLength = 300
        Me.txtAuthKeyFilePath.Name = "txtAuthKeyFilePath"
        Me.txtAuthKeyFilePath.Size = New System.Drawing.Size(226, 19)
        Me.txtAuthKeyFilePath.TabIndex = 311
        Me.ToolTipSettings.SetToolTip(Me.txtAuthKeyFilePath, "pem形式の秘密鍵ファイル")
        '
        'txtTitle
        '
        Me.txtTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTitle.Location = New System.Drawing.Point(103, 21)
        Me.txtTitle.MaxLength = 100
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(337, 19)
        Me.txtTitle.TabIndex = 102
        Me.ToolTipSettings.SetToolTip(Me.txtTitle, "HTMLページタイトル(ブラウザタブ表示文字)")
        '
        'chkExcelDefineCheck
        '
        Me.chkExcelDefineCheck.AutoSize = True
        Me.chkExcelDefineCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcelDefineCheck.Checked = True
        Me.chkExcelDefineCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExcelDefineCheck.Location = New System.Drawing.Point(210, 253)
        Me.chkExcelDefineCheck.Name = "chkExcelDefineCheck"
        Me.chkExcelDefineCheck.Size = New System.Drawing.Size(138, 16)
        Me.chkExcelDefineCheck.TabIndex = 69
        Me.chkExcelDefineCheck.Text = "ExcelDefine Check"
        Me.ToolTipSettings.SetToolTip(Me.chkExcelDefineCheck, "取込時にカラム必須チェックや重複カラムチェック実施する")
        Me.chkExcelDefineCheck.UseVisualStyleBackColor = True
        '
        'chkExcelDefineSheetBetweenCheck
        '
        Me.chkExcelDefineSheetBetweenCheck.AutoSize = True
        Me.chkExcelDefineSheetBetweenCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcelDefineSheetBetweenCheck.Checked = True
        Me.chkExcelDefineSheetBetweenCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExcelDefineSheetBetweenCheck.Location = New System.Drawing.Point(111, 206)
        Me.chkExcelDefineSheetBetweenCheck.Name = "chkExcelDefineSheetBetweenCheck"
        Me.chkExcelDefineSheetBetweenCheck.Size = New System.Drawing.Size(160, 16)
        Me.chkExcelDefineSheetBetweenCheck.TabIndex = 70
        Me.chkExcelDefineSheetBetweenCheck.Text = "Check between sheets"
        Me.ToolTipSettings.SetToolTip(Me.chkExcelDefineSheetBetweenCheck, "取込時に同一カラムのシート間差異チェック実施する")
        Me.chkExcelDefineSheetBetweenCheck.UseVisualStyleBackColor = True
        '
        'chkBackup
        '
        Me.chkBackup.AutoSize = True
        Me.chkBackup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkBackup.Checked = True
        Me.chkBackup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBackup.Location = New System.Drawing.Point(367, 171)
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.Size = New System.Drawing.Size(68, 16)
        Me.chkBackup.TabIndex = 114
        Me.chkBackup.Text = "Backup"
        Me.ToolTipSettings.SetToolTip(Me.chkBackup, "html/Excel/SubInfo のバックアップ実施有無")
        Me.chkBackup.UseVisualStyleBackColor = True
        '
        'chkAddTable
        '
        Me.chkAddTable.AutoSize = True
        Me.chkAddTable.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddTable.Location = New System.Drawing.Point(31, 212)
        Me.chkAddTable.Name = "chkAddTable"
        Me.chkAddTable.Size = New System.Drawing.Size(85, 16)
        Me.chkAddTable.TabIndex = 60
        Me.chkAddTable.Text = "Add Table"
        Me.ToolTipSettings.SetToolTip(Me.chkAddTable, "論理テーブル(Excel)追加する")
        Me.chkAddTable.UseVisualStyleBackColor = True
        '
        'chkSynonym
        '
        Me.chkSynonym.AutoSize = True
        Me.chkSynonym.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSynonym.Checked = True
        Me.chkSynonym.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSynonym.Location = New System.Drawing.Point(111, 183)
        Me.chkSynonym.Name = "chkSynonym"
        Me.chkSynonym.Size = New System.Drawing.Size(164, 16)
        Me.chkSynonym.TabIndex = 28
        Me.chkSynonym.Text = "Also targets Synonyms"
        Me.ToolTipSettings.SetToolTip(Me.chkSynonym, "シノニムも対象にする")
        Me.chkSynonym.UseVisualStyleBackColor = True
        '
        'pbxLogo
        '
        Me.pbxLogo.BackColor = System.Drawing.SystemColors.Window
        Me.pbxLogo.Enabled = False
        Me.pbxLogo.Location = New System.Drawing.Point(135, 389)
        Me.pbxLogo.Name = "pbxLogo"
        Me.pbxLogo.Size = New System.Drawing.Size(216, 58)
        Me.pbxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbxLogo.TabIndex = 138
        Me.pbxLogo.TabStop = False
        Me.ToolTipSettings.SetToolTip(Me.pbxLogo, "200px/53px ( x1  x2  x3 ... )")
        '
        'chkDispView
        '
        Me.chkDispView.AutoSize = True
        Me.chkDispView.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDispView.Checked = True
        Me.chkDispView.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDispView.Location = New System.Drawing.Point(18, 22)
        Me.chkDispView.Name = "chkDispView"
        Me.chkDispView.Size = New System.Drawing.Size(53, 16)
        Me.chkDispView.TabIndex = 141
        Me.chkDispView.Text = "View"
        Me.ToolTipSettings.SetToolTip(Me.chkDispView, "html/Excel/SubInfo のバックアップ実施有無")
        Me.chkDispView.UseVisualStyleBackColor = True
        '
        'chkDispSequence
        '
        Me.chkDispSequence.AutoSize = True
        Me.chkDispSequence.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDispSequence.Checked = True
        Me.chkDispSequence.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDispSequence.Location = New System.Drawing.Point(18, 78)
        Me.chkDispSequence.Name = "chkDispSequence"
        Me.chkDispSequence.Size = New System.Drawing.Size(81, 16)
        Me.chkDispSequence.TabIndex = 144
        Me.chkDispSequence.Text = "Sequence"
        Me.ToolTipSettings.SetToolTip(Me.chkDispSequence, "html/Excel/SubInfo のバックアップ実施有無")
        Me.chkDispSequence.UseVisualStyleBackColor = True
        Me.chkDispSequence.Visible = False
        '
        'chkDispTrigger
        '
        Me.chkDispTrigger.AutoSize = True
        Me.chkDispTrigger.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDispTrigger.Checked = True
        Me.chkDispTrigger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDispTrigger.Location = New System.Drawing.Point(18, 44)
        Me.chkDispTrigger.Name = "chkDispTrigger"
        Me.chkDispTrigger.Size = New System.Drawing.Size(67, 16)
        Me.chkDispTrigger.TabIndex = 142
        Me.chkDispTrigger.Text = "Trigger"
        Me.ToolTipSettings.SetToolTip(Me.chkDispTrigger, "html/Excel/SubInfo のバックアップ実施有無")
        Me.chkDispTrigger.UseVisualStyleBackColor = True
        '
        'chkDispFunction
        '
        Me.chkDispFunction.AutoSize = True
        Me.chkDispFunction.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDispFunction.Checked = True
        Me.chkDispFunction.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDispFunction.Location = New System.Drawing.Point(18, 66)
        Me.chkDispFunction.Name = "chkDispFunction"
        Me.chkDispFunction.Size = New System.Drawing.Size(87, 16)
        Me.chkDispFunction.TabIndex = 143
        Me.chkDispFunction.Text = "Func/Proc"
        Me.ToolTipSettings.SetToolTip(Me.chkDispFunction, "html/Excel/SubInfo のバックアップ実施有無")
        Me.chkDispFunction.UseVisualStyleBackColor = True
        '
        'chkAddColSheet
        '
        Me.chkAddColSheet.AutoSize = True
        Me.chkAddColSheet.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddColSheet.Location = New System.Drawing.Point(111, 192)
        Me.chkAddColSheet.Name = "chkAddColSheet"
        Me.chkAddColSheet.Size = New System.Drawing.Size(313, 16)
        Me.chkAddColSheet.TabIndex = 25
        Me.chkAddColSheet.Text = "Add table columns to the ""table-col.csv"" sheet"
        Me.ToolTipSettings.SetToolTip(Me.chkAddColSheet, "取得した物理カラムを補助情報""table-col.csv""シートに追加する")
        Me.chkAddColSheet.UseVisualStyleBackColor = True
        '
        'chkLogo
        '
        Me.chkLogo.AutoSize = True
        Me.chkLogo.Location = New System.Drawing.Point(10, 389)
        Me.chkLogo.Name = "chkLogo"
        Me.chkLogo.Size = New System.Drawing.Size(60, 16)
        Me.chkLogo.TabIndex = 150
        Me.chkLogo.Text = "Logo :"
        Me.chkLogo.UseVisualStyleBackColor = True
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.tabInOut)
        Me.tabSettings.Controls.Add(Me.tabOption)
        Me.tabSettings.Controls.Add(Me.tabConnect)
        Me.tabSettings.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabSettings.Location = New System.Drawing.Point(9, 6)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(480, 510)
        Me.tabSettings.TabIndex = 0
        '
        'tabInOut
        '
        Me.tabInOut.BackColor = System.Drawing.SystemColors.Control
        Me.tabInOut.Controls.Add(Me.gpbOutput)
        Me.tabInOut.Controls.Add(Me.gpbInput)
        Me.tabInOut.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabInOut.Location = New System.Drawing.Point(4, 22)
        Me.tabInOut.Name = "tabInOut"
        Me.tabInOut.Padding = New System.Windows.Forms.Padding(3)
        Me.tabInOut.Size = New System.Drawing.Size(472, 484)
        Me.tabInOut.TabIndex = 0
        Me.tabInOut.Text = "Input/Output"
        '
        'gpbOutput
        '
        Me.gpbOutput.Controls.Add(Me.lblColor)
        Me.gpbOutput.Controls.Add(Me.cmbColor)
        Me.gpbOutput.Controls.Add(Me.chkOptionVer)
        Me.gpbOutput.Controls.Add(Me.lblCoverVer)
        Me.gpbOutput.Controls.Add(Me.chkCoverDate)
        Me.gpbOutput.Controls.Add(Me.lblCoverDate)
        Me.gpbOutput.Controls.Add(Me.txtCoverVer)
        Me.gpbOutput.Controls.Add(Me.txtCoverDate)
        Me.gpbOutput.Controls.Add(Me.lblDetail)
        Me.gpbOutput.Controls.Add(Me.chkTagOut)
        Me.gpbOutput.Controls.Add(Me.chkVerOut)
        Me.gpbOutput.Controls.Add(Me.grpPaper)
        Me.gpbOutput.Controls.Add(Me.chkEXCEL)
        Me.gpbOutput.Controls.Add(Me.chkHTML)
        Me.gpbOutput.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gpbOutput.Location = New System.Drawing.Point(9, 291)
        Me.gpbOutput.Name = "gpbOutput"
        Me.gpbOutput.Size = New System.Drawing.Size(450, 187)
        Me.gpbOutput.TabIndex = 80
        Me.gpbOutput.TabStop = False
        Me.gpbOutput.Text = "Output"
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(94, 24)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(70, 12)
        Me.lblColor.TabIndex = 82
        Me.lblColor.Text = "Color Set :"
        '
        'cmbColor
        '
        Me.cmbColor.BackColor = System.Drawing.SystemColors.Window
        Me.cmbColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbColor.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbColor.FormattingEnabled = True
        Me.cmbColor.Location = New System.Drawing.Point(169, 20)
        Me.cmbColor.Name = "cmbColor"
        Me.cmbColor.Size = New System.Drawing.Size(121, 20)
        Me.cmbColor.TabIndex = 83
        '
        'chkOptionVer
        '
        Me.chkOptionVer.AutoSize = True
        Me.chkOptionVer.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOptionVer.Location = New System.Drawing.Point(344, 136)
        Me.chkOptionVer.Name = "chkOptionVer"
        Me.chkOptionVer.Size = New System.Drawing.Size(63, 16)
        Me.chkOptionVer.TabIndex = 93
        Me.chkOptionVer.Text = "Option"
        Me.chkOptionVer.UseVisualStyleBackColor = True
        '
        'lblCoverVer
        '
        Me.lblCoverVer.AutoSize = True
        Me.lblCoverVer.Location = New System.Drawing.Point(37, 135)
        Me.lblCoverVer.Name = "lblCoverVer"
        Me.lblCoverVer.Size = New System.Drawing.Size(99, 12)
        Me.lblCoverVer.TabIndex = 91
        Me.lblCoverVer.Text = "バージョン(表紙) :"
        '
        'chkCoverDate
        '
        Me.chkCoverDate.AutoSize = True
        Me.chkCoverDate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkCoverDate.Location = New System.Drawing.Point(344, 111)
        Me.chkCoverDate.Name = "chkCoverDate"
        Me.chkCoverDate.Size = New System.Drawing.Size(60, 16)
        Me.chkCoverDate.TabIndex = 90
        Me.chkCoverDate.Text = "Today"
        Me.chkCoverDate.UseVisualStyleBackColor = True
        '
        'lblCoverDate
        '
        Me.lblCoverDate.AutoSize = True
        Me.lblCoverDate.Location = New System.Drawing.Point(38, 112)
        Me.lblCoverDate.Name = "lblCoverDate"
        Me.lblCoverDate.Size = New System.Drawing.Size(88, 12)
        Me.lblCoverDate.TabIndex = 88
        Me.lblCoverDate.Text = "作成日(表紙) :"
        '
        'txtCoverVer
        '
        Me.txtCoverVer.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCoverVer.Location = New System.Drawing.Point(141, 132)
        Me.txtCoverVer.MaxLength = 30
        Me.txtCoverVer.Name = "txtCoverVer"
        Me.txtCoverVer.Size = New System.Drawing.Size(195, 19)
        Me.txtCoverVer.TabIndex = 92
        '
        'txtCoverDate
        '
        Me.txtCoverDate.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCoverDate.Location = New System.Drawing.Point(141, 107)
        Me.txtCoverDate.MaxLength = 10
        Me.txtCoverDate.Name = "txtCoverDate"
        Me.txtCoverDate.Size = New System.Drawing.Size(195, 19)
        Me.txtCoverDate.TabIndex = 89
        Me.txtCoverDate.Text = "2019/12/31"
        '
        'lblDetail
        '
        Me.lblDetail.AutoSize = True
        Me.lblDetail.Location = New System.Drawing.Point(38, 163)
        Me.lblDetail.Name = "lblDetail"
        Me.lblDetail.Size = New System.Drawing.Size(39, 12)
        Me.lblDetail.TabIndex = 94
        Me.lblDetail.Text = "明細 :"
        '
        'chkTagOut
        '
        Me.chkTagOut.AutoSize = True
        Me.chkTagOut.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTagOut.Location = New System.Drawing.Point(192, 162)
        Me.chkTagOut.Name = "chkTagOut"
        Me.chkTagOut.Size = New System.Drawing.Size(69, 16)
        Me.chkTagOut.TabIndex = 96
        Me.chkTagOut.Text = "タグ出力"
        Me.chkTagOut.UseVisualStyleBackColor = True
        '
        'chkVerOut
        '
        Me.chkVerOut.AutoSize = True
        Me.chkVerOut.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkVerOut.Location = New System.Drawing.Point(81, 162)
        Me.chkVerOut.Name = "chkVerOut"
        Me.chkVerOut.Size = New System.Drawing.Size(100, 16)
        Me.chkVerOut.TabIndex = 95
        Me.chkVerOut.Text = "バージョン出力"
        Me.chkVerOut.UseVisualStyleBackColor = True
        '
        'grpPaper
        '
        Me.grpPaper.Controls.Add(Me.rdoA4V)
        Me.grpPaper.Controls.Add(Me.rdoA4H)
        Me.grpPaper.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpPaper.Location = New System.Drawing.Point(90, 52)
        Me.grpPaper.Name = "grpPaper"
        Me.grpPaper.Size = New System.Drawing.Size(150, 49)
        Me.grpPaper.TabIndex = 85
        Me.grpPaper.TabStop = False
        Me.grpPaper.Text = "サイズ"
        '
        'rdoA4V
        '
        Me.rdoA4V.AutoSize = True
        Me.rdoA4V.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoA4V.Location = New System.Drawing.Point(79, 23)
        Me.rdoA4V.Name = "rdoA4V"
        Me.rdoA4V.Size = New System.Drawing.Size(49, 16)
        Me.rdoA4V.TabIndex = 87
        Me.rdoA4V.Text = "A4縦"
        Me.rdoA4V.UseVisualStyleBackColor = True
        '
        'rdoA4H
        '
        Me.rdoA4H.AutoSize = True
        Me.rdoA4H.Checked = True
        Me.rdoA4H.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoA4H.Location = New System.Drawing.Point(21, 23)
        Me.rdoA4H.Name = "rdoA4H"
        Me.rdoA4H.Size = New System.Drawing.Size(49, 16)
        Me.rdoA4H.TabIndex = 86
        Me.rdoA4H.TabStop = True
        Me.rdoA4H.Text = "A4横"
        Me.rdoA4H.UseVisualStyleBackColor = True
        '
        'chkHTML
        '
        Me.chkHTML.AutoSize = True
        Me.chkHTML.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHTML.Location = New System.Drawing.Point(17, 23)
        Me.chkHTML.Name = "chkHTML"
        Me.chkHTML.Size = New System.Drawing.Size(58, 16)
        Me.chkHTML.TabIndex = 81
        Me.chkHTML.Text = "HTML"
        Me.chkHTML.UseVisualStyleBackColor = True
        '
        'gpbInput
        '
        Me.gpbInput.Controls.Add(Me.chkAddColSheet)
        Me.gpbInput.Controls.Add(Me.btnSQLiteSel)
        Me.gpbInput.Controls.Add(Me.lblSQLitePath)
        Me.gpbInput.Controls.Add(Me.txtSQLitePath)
        Me.gpbInput.Controls.Add(Me.chkSynonym)
        Me.gpbInput.Controls.Add(Me.btnAddExcelSel)
        Me.gpbInput.Controls.Add(Me.lblAddExcelPath)
        Me.gpbInput.Controls.Add(Me.txtAddExcelPath)
        Me.gpbInput.Controls.Add(Me.lblAddExcelType)
        Me.gpbInput.Controls.Add(Me.cmbAddExcelClass)
        Me.gpbInput.Controls.Add(Me.chkAddTable)
        Me.gpbInput.Controls.Add(Me.chkExcelDefineCheck)
        Me.gpbInput.Controls.Add(Me.chkExcelDefineSheetBetweenCheck)
        Me.gpbInput.Controls.Add(Me.lblInExcelType)
        Me.gpbInput.Controls.Add(Me.cmbInExcelClass)
        Me.gpbInput.Controls.Add(Me.btnExcelSel)
        Me.gpbInput.Controls.Add(Me.txtExcelPath)
        Me.gpbInput.Controls.Add(Me.lblExcelPath)
        Me.gpbInput.Controls.Add(Me.lblExcelDB)
        Me.gpbInput.Controls.Add(Me.cmbExcelDB)
        Me.gpbInput.Controls.Add(Me.chkMySQL8Over)
        Me.gpbInput.Controls.Add(Me.chkSchema)
        Me.gpbInput.Controls.Add(Me.txtSchema)
        Me.gpbInput.Controls.Add(Me.lblSchema)
        Me.gpbInput.Controls.Add(Me.btnERSel)
        Me.gpbInput.Controls.Add(Me.lblERPath)
        Me.gpbInput.Controls.Add(Me.nudPort)
        Me.gpbInput.Controls.Add(Me.lblPort)
        Me.gpbInput.Controls.Add(Me.txtPassword)
        Me.gpbInput.Controls.Add(Me.lblPass)
        Me.gpbInput.Controls.Add(Me.txtUserID)
        Me.gpbInput.Controls.Add(Me.lblUser)
        Me.gpbInput.Controls.Add(Me.txtDBName)
        Me.gpbInput.Controls.Add(Me.lblDB)
        Me.gpbInput.Controls.Add(Me.txtTNS)
        Me.gpbInput.Controls.Add(Me.lblTNS)
        Me.gpbInput.Controls.Add(Me.txtServer)
        Me.gpbInput.Controls.Add(Me.cmbDBType)
        Me.gpbInput.Controls.Add(Me.lblServer)
        Me.gpbInput.Controls.Add(Me.lblType)
        Me.gpbInput.Controls.Add(Me.txtERPath)
        Me.gpbInput.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gpbInput.Location = New System.Drawing.Point(9, 7)
        Me.gpbInput.Name = "gpbInput"
        Me.gpbInput.Size = New System.Drawing.Size(450, 278)
        Me.gpbInput.TabIndex = 1
        Me.gpbInput.TabStop = False
        Me.gpbInput.Text = "Input"
        '
        'btnSQLiteSel
        '
        Me.btnSQLiteSel.Location = New System.Drawing.Point(404, 165)
        Me.btnSQLiteSel.Name = "btnSQLiteSel"
        Me.btnSQLiteSel.Size = New System.Drawing.Size(26, 21)
        Me.btnSQLiteSel.TabIndex = 24
        Me.btnSQLiteSel.Text = ".."
        Me.btnSQLiteSel.UseVisualStyleBackColor = True
        '
        'lblSQLitePath
        '
        Me.lblSQLitePath.AutoSize = True
        Me.lblSQLitePath.Location = New System.Drawing.Point(30, 170)
        Me.lblSQLitePath.Name = "lblSQLitePath"
        Me.lblSQLitePath.Size = New System.Drawing.Size(53, 12)
        Me.lblSQLitePath.TabIndex = 22
        Me.lblSQLitePath.Text = "SQLite :"
        '
        'txtSQLitePath
        '
        Me.txtSQLitePath.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQLitePath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSQLitePath.Location = New System.Drawing.Point(88, 167)
        Me.txtSQLitePath.MaxLength = 300
        Me.txtSQLitePath.Name = "txtSQLitePath"
        Me.txtSQLitePath.Size = New System.Drawing.Size(317, 19)
        Me.txtSQLitePath.TabIndex = 23
        '
        'btnAddExcelSel
        '
        Me.btnAddExcelSel.Enabled = False
        Me.btnAddExcelSel.Location = New System.Drawing.Point(403, 226)
        Me.btnAddExcelSel.Name = "btnAddExcelSel"
        Me.btnAddExcelSel.Size = New System.Drawing.Size(26, 21)
        Me.btnAddExcelSel.TabIndex = 65
        Me.btnAddExcelSel.Text = ".."
        Me.btnAddExcelSel.UseVisualStyleBackColor = True
        '
        'lblAddExcelPath
        '
        Me.lblAddExcelPath.AutoSize = True
        Me.lblAddExcelPath.Enabled = False
        Me.lblAddExcelPath.Location = New System.Drawing.Point(58, 231)
        Me.lblAddExcelPath.Name = "lblAddExcelPath"
        Me.lblAddExcelPath.Size = New System.Drawing.Size(46, 12)
        Me.lblAddExcelPath.TabIndex = 63
        Me.lblAddExcelPath.Text = "Excel :"
        '
        'txtAddExcelPath
        '
        Me.txtAddExcelPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtAddExcelPath.Enabled = False
        Me.txtAddExcelPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddExcelPath.Location = New System.Drawing.Point(122, 228)
        Me.txtAddExcelPath.MaxLength = 300
        Me.txtAddExcelPath.Name = "txtAddExcelPath"
        Me.txtAddExcelPath.Size = New System.Drawing.Size(282, 19)
        Me.txtAddExcelPath.TabIndex = 64
        '
        'lblAddExcelType
        '
        Me.lblAddExcelType.AutoSize = True
        Me.lblAddExcelType.Enabled = False
        Me.lblAddExcelType.Location = New System.Drawing.Point(58, 254)
        Me.lblAddExcelType.Name = "lblAddExcelType"
        Me.lblAddExcelType.Size = New System.Drawing.Size(47, 12)
        Me.lblAddExcelType.TabIndex = 67
        Me.lblAddExcelType.Text = "Class :"
        '
        'cmbAddExcelClass
        '
        Me.cmbAddExcelClass.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAddExcelClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAddExcelClass.Enabled = False
        Me.cmbAddExcelClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAddExcelClass.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbAddExcelClass.FormattingEnabled = True
        Me.cmbAddExcelClass.Location = New System.Drawing.Point(110, 249)
        Me.cmbAddExcelClass.Name = "cmbAddExcelClass"
        Me.cmbAddExcelClass.Size = New System.Drawing.Size(71, 20)
        Me.cmbAddExcelClass.TabIndex = 68
        '
        'lblInExcelType
        '
        Me.lblInExcelType.AutoSize = True
        Me.lblInExcelType.Location = New System.Drawing.Point(29, 65)
        Me.lblInExcelType.Name = "lblInExcelType"
        Me.lblInExcelType.Size = New System.Drawing.Size(47, 12)
        Me.lblInExcelType.TabIndex = 9
        Me.lblInExcelType.Text = "Class :"
        '
        'cmbInExcelClass
        '
        Me.cmbInExcelClass.BackColor = System.Drawing.SystemColors.Window
        Me.cmbInExcelClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInExcelClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbInExcelClass.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbInExcelClass.FormattingEnabled = True
        Me.cmbInExcelClass.Location = New System.Drawing.Point(88, 59)
        Me.cmbInExcelClass.Name = "cmbInExcelClass"
        Me.cmbInExcelClass.Size = New System.Drawing.Size(132, 20)
        Me.cmbInExcelClass.TabIndex = 10
        '
        'btnExcelSel
        '
        Me.btnExcelSel.Location = New System.Drawing.Point(404, 132)
        Me.btnExcelSel.Name = "btnExcelSel"
        Me.btnExcelSel.Size = New System.Drawing.Size(26, 21)
        Me.btnExcelSel.TabIndex = 8
        Me.btnExcelSel.Text = ".."
        Me.btnExcelSel.UseVisualStyleBackColor = True
        '
        'txtExcelPath
        '
        Me.txtExcelPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtExcelPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExcelPath.Location = New System.Drawing.Point(88, 134)
        Me.txtExcelPath.MaxLength = 300
        Me.txtExcelPath.Name = "txtExcelPath"
        Me.txtExcelPath.Size = New System.Drawing.Size(317, 19)
        Me.txtExcelPath.TabIndex = 7
        '
        'lblExcelPath
        '
        Me.lblExcelPath.AutoSize = True
        Me.lblExcelPath.Location = New System.Drawing.Point(30, 137)
        Me.lblExcelPath.Name = "lblExcelPath"
        Me.lblExcelPath.Size = New System.Drawing.Size(46, 12)
        Me.lblExcelPath.TabIndex = 6
        Me.lblExcelPath.Text = "Excel :"
        '
        'lblExcelDB
        '
        Me.lblExcelDB.AutoSize = True
        Me.lblExcelDB.Location = New System.Drawing.Point(29, 39)
        Me.lblExcelDB.Name = "lblExcelDB"
        Me.lblExcelDB.Size = New System.Drawing.Size(31, 12)
        Me.lblExcelDB.TabIndex = 11
        Me.lblExcelDB.Text = "DB :"
        '
        'cmbExcelDB
        '
        Me.cmbExcelDB.BackColor = System.Drawing.SystemColors.Window
        Me.cmbExcelDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExcelDB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbExcelDB.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbExcelDB.FormattingEnabled = True
        Me.cmbExcelDB.Location = New System.Drawing.Point(88, 33)
        Me.cmbExcelDB.Name = "cmbExcelDB"
        Me.cmbExcelDB.Size = New System.Drawing.Size(147, 20)
        Me.cmbExcelDB.TabIndex = 12
        '
        'chkSchema
        '
        Me.chkSchema.AutoSize = True
        Me.chkSchema.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSchema.Location = New System.Drawing.Point(414, 170)
        Me.chkSchema.Name = "chkSchema"
        Me.chkSchema.Size = New System.Drawing.Size(15, 14)
        Me.chkSchema.TabIndex = 14
        Me.chkSchema.UseVisualStyleBackColor = True
        '
        'txtSchema
        '
        Me.txtSchema.Enabled = False
        Me.txtSchema.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSchema.Location = New System.Drawing.Point(88, 167)
        Me.txtSchema.MaxLength = 100
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.Size = New System.Drawing.Size(320, 19)
        Me.txtSchema.TabIndex = 13
        '
        'lblSchema
        '
        Me.lblSchema.AutoSize = True
        Me.lblSchema.Location = New System.Drawing.Point(30, 170)
        Me.lblSchema.Name = "lblSchema"
        Me.lblSchema.Size = New System.Drawing.Size(59, 12)
        Me.lblSchema.TabIndex = 12
        Me.lblSchema.Text = "Schema :"
        '
        'btnERSel
        '
        Me.btnERSel.Location = New System.Drawing.Point(404, 156)
        Me.btnERSel.Name = "btnERSel"
        Me.btnERSel.Size = New System.Drawing.Size(26, 21)
        Me.btnERSel.TabIndex = 21
        Me.btnERSel.Text = ".."
        Me.btnERSel.UseVisualStyleBackColor = True
        '
        'lblERPath
        '
        Me.lblERPath.AutoSize = True
        Me.lblERPath.Location = New System.Drawing.Point(30, 161)
        Me.lblERPath.Name = "lblERPath"
        Me.lblERPath.Size = New System.Drawing.Size(55, 12)
        Me.lblERPath.TabIndex = 19
        Me.lblERPath.Text = "～.a5er :"
        '
        'nudPort
        '
        Me.nudPort.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nudPort.Location = New System.Drawing.Point(285, 18)
        Me.nudPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(51, 19)
        Me.nudPort.TabIndex = 5
        Me.nudPort.Value = New Decimal(New Integer() {65535, 0, 0, 0})
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(241, 20)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(38, 12)
        Me.lblPort.TabIndex = 4
        Me.lblPort.Text = "Port :"
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(88, 142)
        Me.txtPassword.MaxLength = 50
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(341, 19)
        Me.txtPassword.TabIndex = 18
        '
        'lblPass
        '
        Me.lblPass.AutoSize = True
        Me.lblPass.Location = New System.Drawing.Point(30, 145)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(42, 12)
        Me.lblPass.TabIndex = 17
        Me.lblPass.Text = "Pass :"
        '
        'txtUserID
        '
        Me.txtUserID.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserID.Location = New System.Drawing.Point(88, 117)
        Me.txtUserID.MaxLength = 50
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(341, 19)
        Me.txtUserID.TabIndex = 16
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(30, 120)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(41, 12)
        Me.lblUser.TabIndex = 15
        Me.lblUser.Text = "User :"
        '
        'txtDBName
        '
        Me.txtDBName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDBName.Location = New System.Drawing.Point(88, 92)
        Me.txtDBName.MaxLength = 100
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(341, 19)
        Me.txtDBName.TabIndex = 11
        '
        'lblDB
        '
        Me.lblDB.AutoSize = True
        Me.lblDB.Location = New System.Drawing.Point(30, 95)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(31, 12)
        Me.lblDB.TabIndex = 10
        Me.lblDB.Text = "DB :"
        '
        'txtTNS
        '
        Me.txtTNS.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTNS.Location = New System.Drawing.Point(88, 73)
        Me.txtTNS.MaxLength = 50
        Me.txtTNS.Name = "txtTNS"
        Me.txtTNS.Size = New System.Drawing.Size(341, 19)
        Me.txtTNS.TabIndex = 9
        '
        'lblTNS
        '
        Me.lblTNS.AutoSize = True
        Me.lblTNS.Location = New System.Drawing.Point(30, 76)
        Me.lblTNS.Name = "lblTNS"
        Me.lblTNS.Size = New System.Drawing.Size(38, 12)
        Me.lblTNS.TabIndex = 8
        Me.lblTNS.Text = "TNS :"
        '
        'txtServer
        '
        Me.txtServer.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtServer.Location = New System.Drawing.Point(88, 48)
        Me.txtServer.MaxLength = 100
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(341, 19)
        Me.txtServer.TabIndex = 7
        '
        'cmbDBType
        '
        Me.cmbDBType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDBType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDBType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbDBType.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbDBType.FormattingEnabled = True
        Me.cmbDBType.Location = New System.Drawing.Point(88, 17)
        Me.cmbDBType.Name = "cmbDBType"
        Me.cmbDBType.Size = New System.Drawing.Size(147, 20)
        Me.cmbDBType.TabIndex = 3
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(30, 51)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(52, 12)
        Me.lblServer.TabIndex = 6
        Me.lblServer.Text = "Server :"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(30, 20)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(42, 12)
        Me.lblType.TabIndex = 2
        Me.lblType.Text = "Type :"
        '
        'txtERPath
        '
        Me.txtERPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtERPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtERPath.Location = New System.Drawing.Point(88, 158)
        Me.txtERPath.MaxLength = 300
        Me.txtERPath.Name = "txtERPath"
        Me.txtERPath.Size = New System.Drawing.Size(317, 19)
        Me.txtERPath.TabIndex = 20
        '
        'tabOption
        '
        Me.tabOption.BackColor = System.Drawing.SystemColors.Control
        Me.tabOption.Controls.Add(Me.gpbOption)
        Me.tabOption.Location = New System.Drawing.Point(4, 22)
        Me.tabOption.Name = "tabOption"
        Me.tabOption.Padding = New System.Windows.Forms.Padding(3)
        Me.tabOption.Size = New System.Drawing.Size(472, 484)
        Me.tabOption.TabIndex = 1
        Me.tabOption.Text = "Option"
        '
        'gpbOption
        '
        Me.gpbOption.Controls.Add(Me.grpObject)
        Me.gpbOption.Controls.Add(Me.txtLogoPath)
        Me.gpbOption.Controls.Add(Me.chkLogo)
        Me.gpbOption.Controls.Add(Me.btnLogoFileSel)
        Me.gpbOption.Controls.Add(Me.cmbLogoMode)
        Me.gpbOption.Controls.Add(Me.cmbLogoModeLvl)
        Me.gpbOption.Controls.Add(Me.pbxLogo)
        Me.gpbOption.Controls.Add(Me.chkBackup)
        Me.gpbOption.Controls.Add(Me.txtTitle)
        Me.gpbOption.Controls.Add(Me.lblTitle)
        Me.gpbOption.Controls.Add(Me.chkNameComment4DDL)
        Me.gpbOption.Controls.Add(Me.lblRegexT)
        Me.gpbOption.Controls.Add(Me.lblExclusionTables)
        Me.gpbOption.Controls.Add(Me.txtExclusionTables)
        Me.gpbOption.Controls.Add(Me.grpUpLo)
        Me.gpbOption.Controls.Add(Me.chkAutoCreateTableCsv)
        Me.gpbOption.Controls.Add(Me.chkCommentName)
        Me.gpbOption.Controls.Add(Me.gpbVersion)
        Me.gpbOption.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gpbOption.Location = New System.Drawing.Point(8, 5)
        Me.gpbOption.Name = "gpbOption"
        Me.gpbOption.Size = New System.Drawing.Size(455, 473)
        Me.gpbOption.TabIndex = 100
        Me.gpbOption.TabStop = False
        Me.gpbOption.Text = "Option"
        '
        'grpObject
        '
        Me.grpObject.Controls.Add(Me.chkDispFunction)
        Me.grpObject.Controls.Add(Me.chkDispTrigger)
        Me.grpObject.Controls.Add(Me.chkDispSequence)
        Me.grpObject.Controls.Add(Me.chkDispView)
        Me.grpObject.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpObject.Location = New System.Drawing.Point(318, 274)
        Me.grpObject.Name = "grpObject"
        Me.grpObject.Size = New System.Drawing.Size(122, 93)
        Me.grpObject.TabIndex = 140
        Me.grpObject.TabStop = False
        Me.grpObject.Text = "Target Object"
        '
        'txtLogoPath
        '
        Me.txtLogoPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtLogoPath.Enabled = False
        Me.txtLogoPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLogoPath.Location = New System.Drawing.Point(10, 406)
        Me.txtLogoPath.MaxLength = 300
        Me.txtLogoPath.Name = "txtLogoPath"
        Me.txtLogoPath.Size = New System.Drawing.Size(102, 19)
        Me.txtLogoPath.TabIndex = 151
        '
        'btnLogoFileSel
        '
        Me.btnLogoFileSel.Enabled = False
        Me.btnLogoFileSel.Location = New System.Drawing.Point(111, 405)
        Me.btnLogoFileSel.Name = "btnLogoFileSel"
        Me.btnLogoFileSel.Size = New System.Drawing.Size(18, 21)
        Me.btnLogoFileSel.TabIndex = 152
        Me.btnLogoFileSel.Text = ".."
        Me.btnLogoFileSel.UseVisualStyleBackColor = True
        '
        'cmbLogoMode
        '
        Me.cmbLogoMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLogoMode.Enabled = False
        Me.cmbLogoMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbLogoMode.FormattingEnabled = True
        Me.cmbLogoMode.Items.AddRange(New Object() {"Fast", "Slow", "Random"})
        Me.cmbLogoMode.Location = New System.Drawing.Point(12, 432)
        Me.cmbLogoMode.Name = "cmbLogoMode"
        Me.cmbLogoMode.Size = New System.Drawing.Size(60, 20)
        Me.cmbLogoMode.TabIndex = 153
        Me.cmbLogoMode.Visible = False
        '
        'cmbLogoModeLvl
        '
        Me.cmbLogoModeLvl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLogoModeLvl.Enabled = False
        Me.cmbLogoModeLvl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbLogoModeLvl.FormattingEnabled = True
        Me.cmbLogoModeLvl.Items.AddRange(New Object() {"Fast", "Slow", "Random"})
        Me.cmbLogoModeLvl.Location = New System.Drawing.Point(73, 432)
        Me.cmbLogoModeLvl.Name = "cmbLogoModeLvl"
        Me.cmbLogoModeLvl.Size = New System.Drawing.Size(53, 20)
        Me.cmbLogoModeLvl.TabIndex = 154
        Me.cmbLogoModeLvl.Visible = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(17, 24)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(80, 12)
        Me.lblTitle.TabIndex = 101
        Me.lblTitle.Text = "HTML Title :"
        '
        'lblRegexT
        '
        Me.lblRegexT.AutoSize = True
        Me.lblRegexT.Location = New System.Drawing.Point(192, 274)
        Me.lblRegexT.Name = "lblRegexT"
        Me.lblRegexT.Size = New System.Drawing.Size(107, 12)
        Me.lblRegexT.TabIndex = 131
        Me.lblRegexT.Text = "※ a-zA-Z0-9-_*"
        '
        'lblExclusionTables
        '
        Me.lblExclusionTables.AutoSize = True
        Me.lblExclusionTables.Location = New System.Drawing.Point(10, 274)
        Me.lblExclusionTables.Name = "lblExclusionTables"
        Me.lblExclusionTables.Size = New System.Drawing.Size(145, 12)
        Me.lblExclusionTables.TabIndex = 130
        Me.lblExclusionTables.Text = "Exclusion Table (csv) :"
        '
        'grpUpLo
        '
        Me.grpUpLo.Controls.Add(Me.rdoLower)
        Me.grpUpLo.Controls.Add(Me.rdoUpper)
        Me.grpUpLo.Controls.Add(Me.rdoNone)
        Me.grpUpLo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpUpLo.Location = New System.Drawing.Point(12, 215)
        Me.grpUpLo.Name = "grpUpLo"
        Me.grpUpLo.Size = New System.Drawing.Size(263, 50)
        Me.grpUpLo.TabIndex = 120
        Me.grpUpLo.TabStop = False
        Me.grpUpLo.Text = "ID. Upper/Lower"
        '
        'rdoLower
        '
        Me.rdoLower.AutoSize = True
        Me.rdoLower.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoLower.Location = New System.Drawing.Point(164, 21)
        Me.rdoLower.Name = "rdoLower"
        Me.rdoLower.Size = New System.Drawing.Size(85, 16)
        Me.rdoLower.TabIndex = 123
        Me.rdoLower.Text = "ABC → abc"
        Me.rdoLower.UseVisualStyleBackColor = True
        '
        'rdoUpper
        '
        Me.rdoUpper.AutoSize = True
        Me.rdoUpper.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoUpper.Location = New System.Drawing.Point(73, 21)
        Me.rdoUpper.Name = "rdoUpper"
        Me.rdoUpper.Size = New System.Drawing.Size(85, 16)
        Me.rdoUpper.TabIndex = 122
        Me.rdoUpper.Text = "abc → ABC"
        Me.rdoUpper.UseVisualStyleBackColor = True
        '
        'rdoNone
        '
        Me.rdoNone.AutoSize = True
        Me.rdoNone.Checked = True
        Me.rdoNone.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoNone.Location = New System.Drawing.Point(17, 21)
        Me.rdoNone.Name = "rdoNone"
        Me.rdoNone.Size = New System.Drawing.Size(49, 16)
        Me.rdoNone.TabIndex = 121
        Me.rdoNone.TabStop = True
        Me.rdoNone.Text = "None"
        Me.rdoNone.UseVisualStyleBackColor = True
        '
        'gpbVersion
        '
        Me.gpbVersion.Controls.Add(Me.grpTimestamp)
        Me.gpbVersion.Controls.Add(Me.txtVersionDisp)
        Me.gpbVersion.Controls.Add(Me.lblDisplay)
        Me.gpbVersion.Controls.Add(Me.lblLabel)
        Me.gpbVersion.Controls.Add(Me.txtVersion)
        Me.gpbVersion.Location = New System.Drawing.Point(15, 48)
        Me.gpbVersion.Name = "gpbVersion"
        Me.gpbVersion.Size = New System.Drawing.Size(425, 112)
        Me.gpbVersion.TabIndex = 103
        Me.gpbVersion.TabStop = False
        Me.gpbVersion.Text = "Version"
        '
        'grpTimestamp
        '
        Me.grpTimestamp.Controls.Add(Me.rdoDateTime)
        Me.grpTimestamp.Controls.Add(Me.rdoDate)
        Me.grpTimestamp.Controls.Add(Me.rdoNoneTS)
        Me.grpTimestamp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpTimestamp.Location = New System.Drawing.Point(317, 14)
        Me.grpTimestamp.Name = "grpTimestamp"
        Me.grpTimestamp.Size = New System.Drawing.Size(97, 89)
        Me.grpTimestamp.TabIndex = 106
        Me.grpTimestamp.TabStop = False
        Me.grpTimestamp.Text = "Timestamp"
        '
        'rdoDateTime
        '
        Me.rdoDateTime.AutoSize = True
        Me.rdoDateTime.Checked = True
        Me.rdoDateTime.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoDateTime.Location = New System.Drawing.Point(17, 64)
        Me.rdoDateTime.Name = "rdoDateTime"
        Me.rdoDateTime.Size = New System.Drawing.Size(72, 16)
        Me.rdoDateTime.TabIndex = 109
        Me.rdoDateTime.TabStop = True
        Me.rdoDateTime.Text = "DateTime"
        Me.rdoDateTime.UseVisualStyleBackColor = True
        '
        'rdoDate
        '
        Me.rdoDate.AutoSize = True
        Me.rdoDate.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoDate.Location = New System.Drawing.Point(17, 42)
        Me.rdoDate.Name = "rdoDate"
        Me.rdoDate.Size = New System.Drawing.Size(47, 16)
        Me.rdoDate.TabIndex = 108
        Me.rdoDate.Text = "Date"
        Me.rdoDate.UseVisualStyleBackColor = True
        '
        'rdoNoneTS
        '
        Me.rdoNoneTS.AutoSize = True
        Me.rdoNoneTS.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoNoneTS.Location = New System.Drawing.Point(17, 20)
        Me.rdoNoneTS.Name = "rdoNoneTS"
        Me.rdoNoneTS.Size = New System.Drawing.Size(49, 16)
        Me.rdoNoneTS.TabIndex = 107
        Me.rdoNoneTS.Text = "None"
        Me.rdoNoneTS.UseVisualStyleBackColor = True
        '
        'txtVersionDisp
        '
        Me.txtVersionDisp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVersionDisp.Location = New System.Drawing.Point(73, 45)
        Me.txtVersionDisp.Name = "txtVersionDisp"
        Me.txtVersionDisp.ReadOnly = True
        Me.txtVersionDisp.Size = New System.Drawing.Size(233, 19)
        Me.txtVersionDisp.TabIndex = 111
        Me.txtVersionDisp.TabStop = False
        '
        'lblDisplay
        '
        Me.lblDisplay.AutoSize = True
        Me.lblDisplay.Location = New System.Drawing.Point(15, 48)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(58, 12)
        Me.lblDisplay.TabIndex = 110
        Me.lblDisplay.Text = "Display :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Location = New System.Drawing.Point(15, 23)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(45, 12)
        Me.lblLabel.TabIndex = 104
        Me.lblLabel.Text = "Label :"
        '
        'tabConnect
        '
        Me.tabConnect.BackColor = System.Drawing.SystemColors.Control
        Me.tabConnect.Controls.Add(Me.txtSshHost)
        Me.tabConnect.Controls.Add(Me.lblSshHost)
        Me.tabConnect.Controls.Add(Me.grpSshTunnel)
        Me.tabConnect.Controls.Add(Me.chkSshTunnel)
        Me.tabConnect.Controls.Add(Me.btnAuthKeyFileSel)
        Me.tabConnect.Controls.Add(Me.lblAuthKeyFile)
        Me.tabConnect.Controls.Add(Me.txtAuthKeyFilePath)
        Me.tabConnect.Controls.Add(Me.txtSshPassword)
        Me.tabConnect.Controls.Add(Me.lblSshPass)
        Me.tabConnect.Controls.Add(Me.txtSshUser)
        Me.tabConnect.Controls.Add(Me.lblSshUser)
        Me.tabConnect.Location = New System.Drawing.Point(4, 22)
        Me.tabConnect.Name = "tabConnect"
        Me.tabConnect.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConnect.Size = New System.Drawing.Size(472, 484)
        Me.tabConnect.TabIndex = 2
        Me.tabConnect.Text = "SSH"
        '
        'txtSshHost
        '
        Me.txtSshHost.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSshHost.Location = New System.Drawing.Point(111, 79)
        Me.txtSshHost.MaxLength = 100
        Me.txtSshHost.Name = "txtSshHost"
        Me.txtSshHost.Size = New System.Drawing.Size(248, 19)
        Me.txtSshHost.TabIndex = 305
        '
        'lblSshHost
        '
        Me.lblSshHost.AutoSize = True
        Me.lblSshHost.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSshHost.Location = New System.Drawing.Point(40, 82)
        Me.lblSshHost.Name = "lblSshHost"
        Me.lblSshHost.Size = New System.Drawing.Size(66, 12)
        Me.lblSshHost.TabIndex = 304
        Me.lblSshHost.Text = "SSH Host:"
        '
        'grpSshTunnel
        '
        Me.grpSshTunnel.Controls.Add(Me.rdoAuthKeyFile)
        Me.grpSshTunnel.Controls.Add(Me.rdoPassword)
        Me.grpSshTunnel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpSshTunnel.Location = New System.Drawing.Point(121, 17)
        Me.grpSshTunnel.Name = "grpSshTunnel"
        Me.grpSshTunnel.Size = New System.Drawing.Size(186, 47)
        Me.grpSshTunnel.TabIndex = 301
        Me.grpSshTunnel.TabStop = False
        '
        'rdoAuthKeyFile
        '
        Me.rdoAuthKeyFile.AutoSize = True
        Me.rdoAuthKeyFile.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoAuthKeyFile.Location = New System.Drawing.Point(102, 18)
        Me.rdoAuthKeyFile.Name = "rdoAuthKeyFile"
        Me.rdoAuthKeyFile.Size = New System.Drawing.Size(69, 16)
        Me.rdoAuthKeyFile.TabIndex = 303
        Me.rdoAuthKeyFile.Text = "鍵ファイル"
        Me.rdoAuthKeyFile.UseVisualStyleBackColor = True
        '
        'rdoPassword
        '
        Me.rdoPassword.AutoSize = True
        Me.rdoPassword.Checked = True
        Me.rdoPassword.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoPassword.Location = New System.Drawing.Point(16, 18)
        Me.rdoPassword.Name = "rdoPassword"
        Me.rdoPassword.Size = New System.Drawing.Size(70, 16)
        Me.rdoPassword.TabIndex = 302
        Me.rdoPassword.TabStop = True
        Me.rdoPassword.Text = "パスワード"
        Me.rdoPassword.UseVisualStyleBackColor = True
        '
        'chkSshTunnel
        '
        Me.chkSshTunnel.AutoSize = True
        Me.chkSshTunnel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSshTunnel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSshTunnel.Location = New System.Drawing.Point(14, 17)
        Me.chkSshTunnel.Name = "chkSshTunnel"
        Me.chkSshTunnel.Size = New System.Drawing.Size(90, 16)
        Me.chkSshTunnel.TabIndex = 300
        Me.chkSshTunnel.Text = "SSHトンネル"
        Me.chkSshTunnel.UseVisualStyleBackColor = True
        '
        'btnAuthKeyFileSel
        '
        Me.btnAuthKeyFileSel.Location = New System.Drawing.Point(333, 155)
        Me.btnAuthKeyFileSel.Name = "btnAuthKeyFileSel"
        Me.btnAuthKeyFileSel.Size = New System.Drawing.Size(26, 21)
        Me.btnAuthKeyFileSel.TabIndex = 312
        Me.btnAuthKeyFileSel.Text = ".."
        Me.btnAuthKeyFileSel.UseVisualStyleBackColor = True
        '
        'lblAuthKeyFile
        '
        Me.lblAuthKeyFile.AutoSize = True
        Me.lblAuthKeyFile.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAuthKeyFile.Location = New System.Drawing.Point(40, 158)
        Me.lblAuthKeyFile.Name = "lblAuthKeyFile"
        Me.lblAuthKeyFile.Size = New System.Drawing.Size(64, 12)
        Me.lblAuthKeyFile.TabIndex = 310
        Me.lblAuthKeyFile.Text = "鍵ファイル :"
        '
        'txtSshPassword
        '
        Me.txtSshPassword.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSshPassword.Location = New System.Drawing.Point(111, 129)
        Me.txtSshPassword.MaxLength = 50
        Me.txtSshPassword.Name = "txtSshPassword"
        Me.txtSshPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSshPassword.Size = New System.Drawing.Size(248, 19)
        Me.txtSshPassword.TabIndex = 309
        '
        'lblSshPass
        '
        Me.lblSshPass.AutoSize = True
        Me.lblSshPass.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSshPass.Location = New System.Drawing.Point(40, 132)
        Me.lblSshPass.Name = "lblSshPass"
        Me.lblSshPass.Size = New System.Drawing.Size(42, 12)
        Me.lblSshPass.TabIndex = 308
        Me.lblSshPass.Text = "Pass :"
        '
        'txtSshUser
        '
        Me.txtSshUser.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSshUser.Location = New System.Drawing.Point(111, 104)
        Me.txtSshUser.MaxLength = 50
        Me.txtSshUser.Name = "txtSshUser"
        Me.txtSshUser.Size = New System.Drawing.Size(248, 19)
        Me.txtSshUser.TabIndex = 307
        '
        'lblSshUser
        '
        Me.lblSshUser.AutoSize = True
        Me.lblSshUser.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSshUser.Location = New System.Drawing.Point(40, 107)
        Me.lblSshUser.Name = "lblSshUser"
        Me.lblSshUser.Size = New System.Drawing.Size(41, 12)
        Me.lblSshUser.TabIndex = 306
        Me.lblSshUser.Text = "User :"
        '
        'btnTestConn
        '
        Me.btnTestConn.Location = New System.Drawing.Point(11, 522)
        Me.btnTestConn.Name = "btnTestConn"
        Me.btnTestConn.Size = New System.Drawing.Size(98, 30)
        Me.btnTestConn.TabIndex = 500
        Me.btnTestConn.Text = "テスト接続"
        Me.btnTestConn.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(498, 564)
        Me.Controls.Add(Me.btnTestConn)
        Me.Controls.Add(Me.tabSettings)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnImport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        CType(Me.pbxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSettings.ResumeLayout(False)
        Me.tabInOut.ResumeLayout(False)
        Me.gpbOutput.ResumeLayout(False)
        Me.gpbOutput.PerformLayout()
        Me.grpPaper.ResumeLayout(False)
        Me.grpPaper.PerformLayout()
        Me.gpbInput.ResumeLayout(False)
        Me.gpbInput.PerformLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabOption.ResumeLayout(False)
        Me.gpbOption.ResumeLayout(False)
        Me.gpbOption.PerformLayout()
        Me.grpObject.ResumeLayout(False)
        Me.grpObject.PerformLayout()
        Me.grpUpLo.ResumeLayout(False)
        Me.grpUpLo.PerformLayout()
        Me.gpbVersion.ResumeLayout(False)
        Me.gpbVersion.PerformLayout()
        Me.grpTimestamp.ResumeLayout(False)
        Me.grpTimestamp.PerformLayout()
        Me.tabConnect.ResumeLayout(False)
        Me.tabConnect.PerformLayout()
        Me.grpSshTunnel.ResumeLayout(False)
        Me.grpSshTunnel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
