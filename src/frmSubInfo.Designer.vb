<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubInfo
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubInfo))
        Me.ToolTipSubInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.tabSubInfo = New System.Windows.Forms.TabControl()
        Me.tabTable = New System.Windows.Forms.TabPage()
        Me.btnTableClear = New System.Windows.Forms.Button()
        Me.btnCopyTSV = New System.Windows.Forms.Button()
        Me.btnInputTSV = New System.Windows.Forms.Button()
        Me.btnTableDel = New System.Windows.Forms.Button()
        Me.btnTableAdd = New System.Windows.Forms.Button()
        Me.btnReflect = New System.Windows.Forms.Button()
        Me.txtTableTag = New System.Windows.Forms.TextBox()
        Me.lblTableTag = New System.Windows.Forms.Label()
        Me.txtTableComment = New System.Windows.Forms.TextBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.txtTableName = New System.Windows.Forms.TextBox()
        Me.lblTableName = New System.Windows.Forms.Label()
        Me.txtTableId = New System.Windows.Forms.TextBox()
        Me.lblTableId = New System.Windows.Forms.Label()
        Me.lblTableList = New System.Windows.Forms.Label()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.dgTable = New System.Windows.Forms.DataGridView()
        Me.tabCol = New System.Windows.Forms.TabPage()
        Me.tabTableCol = New System.Windows.Forms.TabPage()
        Me.tabCode = New System.Windows.Forms.TabPage()
        Me.tabColCode = New System.Windows.Forms.TabPage()
        Me.tabTableColCode = New System.Windows.Forms.TabPage()
        Me.tabJoinCol = New System.Windows.Forms.TabPage()
        Me.tabJoinTableCol = New System.Windows.Forms.TabPage()
        Me.tabTrigger = New System.Windows.Forms.TabPage()
        Me.tabFuncProc = New System.Windows.Forms.TabPage()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnAllTabClear = New System.Windows.Forms.Button()
        Me.tableid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tablename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tablecomment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabletag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabSubInfo.SuspendLayout()
        Me.tabTable.SuspendLayout()
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTipSubInfo
        '
        Me.ToolTipSubInfo.AutoPopDelay = 10000
        Me.ToolTipSubInfo.InitialDelay = 100
        Me.ToolTipSubInfo.ReshowDelay = 100
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        Me.OpenFileDialog.Title = "A5 ER図ファイル選択"
        '
        'tabSubInfo
        '
        Me.tabSubInfo.Controls.Add(Me.tabTable)
        Me.tabSubInfo.Controls.Add(Me.tabCol)
        Me.tabSubInfo.Controls.Add(Me.tabTableCol)
        Me.tabSubInfo.Controls.Add(Me.tabCode)
        Me.tabSubInfo.Controls.Add(Me.tabColCode)
        Me.tabSubInfo.Controls.Add(Me.tabTableColCode)
        Me.tabSubInfo.Controls.Add(Me.tabJoinCol)
        Me.tabSubInfo.Controls.Add(Me.tabJoinTableCol)
        Me.tabSubInfo.Controls.Add(Me.tabTrigger)
        Me.tabSubInfo.Controls.Add(Me.tabFuncProc)
        Me.tabSubInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabSubInfo.Location = New System.Drawing.Point(11, 11)
        Me.tabSubInfo.Name = "tabSubInfo"
        Me.tabSubInfo.SelectedIndex = 0
        Me.tabSubInfo.Size = New System.Drawing.Size(564, 452)
        Me.tabSubInfo.TabIndex = 0
        '
        'tabTable
        '
        Me.tabTable.BackColor = System.Drawing.SystemColors.Control
        Me.tabTable.Controls.Add(Me.btnTableClear)
        Me.tabTable.Controls.Add(Me.btnCopyTSV)
        Me.tabTable.Controls.Add(Me.btnInputTSV)
        Me.tabTable.Controls.Add(Me.btnTableDel)
        Me.tabTable.Controls.Add(Me.btnTableAdd)
        Me.tabTable.Controls.Add(Me.btnReflect)
        Me.tabTable.Controls.Add(Me.txtTableTag)
        Me.tabTable.Controls.Add(Me.lblTableTag)
        Me.tabTable.Controls.Add(Me.txtTableComment)
        Me.tabTable.Controls.Add(Me.lblComment)
        Me.tabTable.Controls.Add(Me.txtTableName)
        Me.tabTable.Controls.Add(Me.lblTableName)
        Me.tabTable.Controls.Add(Me.txtTableId)
        Me.tabTable.Controls.Add(Me.lblTableId)
        Me.tabTable.Controls.Add(Me.lblTableList)
        Me.tabTable.Controls.Add(Me.btnDown)
        Me.tabTable.Controls.Add(Me.btnUp)
        Me.tabTable.Controls.Add(Me.dgTable)
        Me.tabTable.Location = New System.Drawing.Point(4, 22)
        Me.tabTable.Name = "tabTable"
        Me.tabTable.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTable.Size = New System.Drawing.Size(556, 426)
        Me.tabTable.TabIndex = 3
        Me.tabTable.Text = "Table"
        '
        'btnTableClear
        '
        Me.btnTableClear.Location = New System.Drawing.Point(355, 262)
        Me.btnTableClear.Name = "btnTableClear"
        Me.btnTableClear.Size = New System.Drawing.Size(68, 21)
        Me.btnTableClear.TabIndex = 512
        Me.btnTableClear.Text = "クリア"
        Me.btnTableClear.UseVisualStyleBackColor = True
        '
        'btnCopyTSV
        '
        Me.btnCopyTSV.Location = New System.Drawing.Point(281, 262)
        Me.btnCopyTSV.Name = "btnCopyTSV"
        Me.btnCopyTSV.Size = New System.Drawing.Size(68, 21)
        Me.btnCopyTSV.TabIndex = 511
        Me.btnCopyTSV.Text = "TSVコピー"
        Me.btnCopyTSV.UseVisualStyleBackColor = True
        '
        'btnInputTSV
        '
        Me.btnInputTSV.Location = New System.Drawing.Point(207, 262)
        Me.btnInputTSV.Name = "btnInputTSV"
        Me.btnInputTSV.Size = New System.Drawing.Size(68, 21)
        Me.btnInputTSV.TabIndex = 510
        Me.btnInputTSV.Text = "TSV入力"
        Me.btnInputTSV.UseVisualStyleBackColor = True
        '
        'btnTableDel
        '
        Me.btnTableDel.Location = New System.Drawing.Point(71, 268)
        Me.btnTableDel.Name = "btnTableDel"
        Me.btnTableDel.Size = New System.Drawing.Size(50, 30)
        Me.btnTableDel.TabIndex = 509
        Me.btnTableDel.Text = "削除"
        Me.btnTableDel.UseVisualStyleBackColor = True
        '
        'btnTableAdd
        '
        Me.btnTableAdd.Location = New System.Drawing.Point(15, 268)
        Me.btnTableAdd.Name = "btnTableAdd"
        Me.btnTableAdd.Size = New System.Drawing.Size(50, 30)
        Me.btnTableAdd.TabIndex = 508
        Me.btnTableAdd.Text = "追加"
        Me.btnTableAdd.UseVisualStyleBackColor = True
        '
        'btnReflect
        '
        Me.btnReflect.Location = New System.Drawing.Point(127, 268)
        Me.btnReflect.Name = "btnReflect"
        Me.btnReflect.Size = New System.Drawing.Size(50, 30)
        Me.btnReflect.TabIndex = 507
        Me.btnReflect.Text = "反映"
        Me.btnReflect.UseVisualStyleBackColor = True
        '
        'txtTableTag
        '
        Me.txtTableTag.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTableTag.Location = New System.Drawing.Point(93, 391)
        Me.txtTableTag.MaxLength = 50
        Me.txtTableTag.Name = "txtTableTag"
        Me.txtTableTag.Size = New System.Drawing.Size(448, 19)
        Me.txtTableTag.TabIndex = 21
        '
        'lblTableTag
        '
        Me.lblTableTag.AutoSize = True
        Me.lblTableTag.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTableTag.Location = New System.Drawing.Point(19, 394)
        Me.lblTableTag.Name = "lblTableTag"
        Me.lblTableTag.Size = New System.Drawing.Size(35, 12)
        Me.lblTableTag.TabIndex = 20
        Me.lblTableTag.Text = "Tag :"
        '
        'txtTableComment
        '
        Me.txtTableComment.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTableComment.Location = New System.Drawing.Point(93, 366)
        Me.txtTableComment.MaxLength = 255
        Me.txtTableComment.Name = "txtTableComment"
        Me.txtTableComment.Size = New System.Drawing.Size(448, 19)
        Me.txtTableComment.TabIndex = 19
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment.Location = New System.Drawing.Point(19, 369)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(68, 12)
        Me.lblComment.TabIndex = 18
        Me.lblComment.Text = "Comment :"
        '
        'txtTableName
        '
        Me.txtTableName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTableName.Location = New System.Drawing.Point(93, 341)
        Me.txtTableName.MaxLength = 255
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(448, 19)
        Me.txtTableName.TabIndex = 17
        '
        'lblTableName
        '
        Me.lblTableName.AutoSize = True
        Me.lblTableName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTableName.Location = New System.Drawing.Point(19, 344)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(46, 12)
        Me.lblTableName.TabIndex = 16
        Me.lblTableName.Text = "Name :"
        '
        'txtTableId
        '
        Me.txtTableId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTableId.Location = New System.Drawing.Point(93, 313)
        Me.txtTableId.MaxLength = 255
        Me.txtTableId.Name = "txtTableId"
        Me.txtTableId.Size = New System.Drawing.Size(448, 19)
        Me.txtTableId.TabIndex = 15
        '
        'lblTableId
        '
        Me.lblTableId.AutoSize = True
        Me.lblTableId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTableId.Location = New System.Drawing.Point(19, 316)
        Me.lblTableId.Name = "lblTableId"
        Me.lblTableId.Size = New System.Drawing.Size(27, 12)
        Me.lblTableId.TabIndex = 14
        Me.lblTableId.Text = "Id. :"
        '
        'lblTableList
        '
        Me.lblTableList.AutoSize = True
        Me.lblTableList.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTableList.Location = New System.Drawing.Point(13, 11)
        Me.lblTableList.Name = "lblTableList"
        Me.lblTableList.Size = New System.Drawing.Size(74, 12)
        Me.lblTableList.TabIndex = 3
        Me.lblTableList.Text = "Table List :"
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(500, 262)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(41, 21)
        Me.btnDown.TabIndex = 2
        Me.btnDown.Text = "Down"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(453, 262)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(41, 21)
        Me.btnUp.TabIndex = 1
        Me.btnUp.Text = "Up"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'dgTable
        '
        Me.dgTable.AllowUserToAddRows = False
        Me.dgTable.AllowUserToDeleteRows = False
        Me.dgTable.AllowUserToResizeRows = False
        Me.dgTable.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgTable.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.tableid, Me.tablename, Me.tablecomment, Me.tabletag})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgTable.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgTable.EnableHeadersVisualStyles = False
        Me.dgTable.Location = New System.Drawing.Point(15, 28)
        Me.dgTable.MultiSelect = False
        Me.dgTable.Name = "dgTable"
        Me.dgTable.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgTable.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgTable.RowHeadersWidth = 21
        Me.dgTable.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.LightYellow
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.WindowText
        Me.dgTable.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgTable.RowTemplate.Height = 21
        Me.dgTable.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgTable.Size = New System.Drawing.Size(526, 228)
        Me.dgTable.TabIndex = 0
        '
        'tabCol
        '
        Me.tabCol.BackColor = System.Drawing.SystemColors.Control
        Me.tabCol.Location = New System.Drawing.Point(4, 22)
        Me.tabCol.Name = "tabCol"
        Me.tabCol.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCol.Size = New System.Drawing.Size(556, 426)
        Me.tabCol.TabIndex = 1
        Me.tabCol.Text = "Col"
        '
        'tabTableCol
        '
        Me.tabTableCol.BackColor = System.Drawing.SystemColors.Control
        Me.tabTableCol.Location = New System.Drawing.Point(4, 22)
        Me.tabTableCol.Name = "tabTableCol"
        Me.tabTableCol.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTableCol.Size = New System.Drawing.Size(556, 426)
        Me.tabTableCol.TabIndex = 4
        Me.tabTableCol.Text = "TableCol"
        '
        'tabCode
        '
        Me.tabCode.BackColor = System.Drawing.SystemColors.Control
        Me.tabCode.Location = New System.Drawing.Point(4, 22)
        Me.tabCode.Name = "tabCode"
        Me.tabCode.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCode.Size = New System.Drawing.Size(556, 426)
        Me.tabCode.TabIndex = 0
        Me.tabCode.Text = "Code"
        '
        'tabColCode
        '
        Me.tabColCode.BackColor = System.Drawing.SystemColors.Control
        Me.tabColCode.Location = New System.Drawing.Point(4, 22)
        Me.tabColCode.Name = "tabColCode"
        Me.tabColCode.Padding = New System.Windows.Forms.Padding(3)
        Me.tabColCode.Size = New System.Drawing.Size(556, 426)
        Me.tabColCode.TabIndex = 2
        Me.tabColCode.Text = "ColCode"
        '
        'tabTableColCode
        '
        Me.tabTableColCode.BackColor = System.Drawing.SystemColors.Control
        Me.tabTableColCode.Location = New System.Drawing.Point(4, 22)
        Me.tabTableColCode.Name = "tabTableColCode"
        Me.tabTableColCode.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTableColCode.Size = New System.Drawing.Size(556, 426)
        Me.tabTableColCode.TabIndex = 5
        Me.tabTableColCode.Text = "TableColCode"
        '
        'tabJoinCol
        '
        Me.tabJoinCol.BackColor = System.Drawing.SystemColors.Control
        Me.tabJoinCol.Location = New System.Drawing.Point(4, 22)
        Me.tabJoinCol.Name = "tabJoinCol"
        Me.tabJoinCol.Padding = New System.Windows.Forms.Padding(3)
        Me.tabJoinCol.Size = New System.Drawing.Size(556, 426)
        Me.tabJoinCol.TabIndex = 6
        Me.tabJoinCol.Text = "JoinCol"
        '
        'tabJoinTableCol
        '
        Me.tabJoinTableCol.BackColor = System.Drawing.SystemColors.Control
        Me.tabJoinTableCol.Location = New System.Drawing.Point(4, 22)
        Me.tabJoinTableCol.Name = "tabJoinTableCol"
        Me.tabJoinTableCol.Padding = New System.Windows.Forms.Padding(3)
        Me.tabJoinTableCol.Size = New System.Drawing.Size(556, 426)
        Me.tabJoinTableCol.TabIndex = 7
        Me.tabJoinTableCol.Text = "JoinTableCol"
        '
        'tabTrigger
        '
        Me.tabTrigger.BackColor = System.Drawing.SystemColors.Control
        Me.tabTrigger.Location = New System.Drawing.Point(4, 22)
        Me.tabTrigger.Name = "tabTrigger"
        Me.tabTrigger.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTrigger.Size = New System.Drawing.Size(556, 426)
        Me.tabTrigger.TabIndex = 8
        Me.tabTrigger.Text = "Trigger"
        '
        'tabFuncProc
        '
        Me.tabFuncProc.BackColor = System.Drawing.SystemColors.Control
        Me.tabFuncProc.Location = New System.Drawing.Point(4, 22)
        Me.tabFuncProc.Name = "tabFuncProc"
        Me.tabFuncProc.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFuncProc.Size = New System.Drawing.Size(556, 426)
        Me.tabFuncProc.TabIndex = 9
        Me.tabFuncProc.Text = "FuncProc"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(477, 469)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(98, 30)
        Me.btnClose.TabIndex = 506
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(373, 469)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(98, 30)
        Me.btnSave.TabIndex = 505
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnAllTabClear
        '
        Me.btnAllTabClear.Location = New System.Drawing.Point(15, 469)
        Me.btnAllTabClear.Name = "btnAllTabClear"
        Me.btnAllTabClear.Size = New System.Drawing.Size(98, 30)
        Me.btnAllTabClear.TabIndex = 507
        Me.btnAllTabClear.Text = "全タブクリア"
        Me.btnAllTabClear.UseVisualStyleBackColor = True
        '
        'tableid
        '
        Me.tableid.DataPropertyName = "tableid"
        Me.tableid.HeaderText = "Id. *"
        Me.tableid.Name = "tableid"
        Me.tableid.ReadOnly = True
        Me.tableid.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tableid.Width = 75
        '
        'tablename
        '
        Me.tablename.DataPropertyName = "tablename"
        Me.tablename.HeaderText = "Name *"
        Me.tablename.Name = "tablename"
        Me.tablename.ReadOnly = True
        Me.tablename.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tablename.Width = 150
        '
        'tablecomment
        '
        Me.tablecomment.DataPropertyName = "tablecomment"
        Me.tablecomment.HeaderText = "Comment"
        Me.tablecomment.Name = "tablecomment"
        Me.tablecomment.ReadOnly = True
        Me.tablecomment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tablecomment.Width = 203
        '
        'tabletag
        '
        Me.tabletag.DataPropertyName = "tabletag"
        Me.tabletag.HeaderText = "Tag"
        Me.tabletag.Name = "tabletag"
        Me.tabletag.ReadOnly = True
        Me.tabletag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tabletag.Width = 60
        '
        'frmSubInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 511)
        Me.Controls.Add(Me.btnAllTabClear)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.tabSubInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SubInfo"
        Me.tabSubInfo.ResumeLayout(False)
        Me.tabTable.ResumeLayout(False)
        Me.tabTable.PerformLayout()
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTipSubInfo As ToolTip
    Friend WithEvents OpenFileDialog As OpenFileDialog
    Friend WithEvents tabSubInfo As TabControl
    Friend WithEvents tabCode As TabPage
    Friend WithEvents tabCol As TabPage
    Friend WithEvents tabColCode As TabPage
    Friend WithEvents tabTable As TabPage
    Friend WithEvents tabTableCol As TabPage
    Friend WithEvents tabTableColCode As TabPage
    Friend WithEvents tabJoinCol As TabPage
    Friend WithEvents tabJoinTableCol As TabPage
    Friend WithEvents tabTrigger As TabPage
    Friend WithEvents tabFuncProc As TabPage
    Friend WithEvents btnClose As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents dgTable As DataGridView
    Friend WithEvents btnDown As Button
    Friend WithEvents btnUp As Button
    Friend WithEvents lblTableList As Label
    Friend WithEvents txtTableId As TextBox
    Friend WithEvents lblTableId As Label
    Friend WithEvents txtTableName As TextBox
    Friend WithEvents lblTableName As Label
    Friend WithEvents txtTableComment As TextBox
    Friend WithEvents lblComment As Label
    Friend WithEvents txtTableTag As TextBox
    Friend WithEvents lblTableTag As Label
    Friend WithEvents btnReflect As Button
    Friend WithEvents btnTableDel As Button
    Friend WithEvents btnTableAdd As Button
    Friend WithEvents btnInputTSV As Button
    Friend WithEvents btnCopyTSV As Button
    Friend WithEvents btnAllTabClear As Button
    Friend WithEvents btnTableClear As Button
    Friend WithEvents tableid As DataGridViewTextBoxColumn
    Friend WithEvents tablename As DataGridViewTextBoxColumn
    Friend WithEvents tablecomment As DataGridViewTextBoxColumn
    Friend WithEvents tabletag As DataGridViewTextBoxColumn
End Class
