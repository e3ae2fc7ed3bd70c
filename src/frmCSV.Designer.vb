<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCSV
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCSV))
        Me.btnCsvToExcel = New System.Windows.Forms.Button()
        Me.btnBlankExcel = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnShaping = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblInExcelType = New System.Windows.Forms.Label()
        Me.cmbInExcelClass = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'btnCsvToExcel
        '
        Me.btnCsvToExcel.AccessibleDescription = ""
        Me.btnCsvToExcel.Location = New System.Drawing.Point(25, 119)
        Me.btnCsvToExcel.Name = "btnCsvToExcel"
        Me.btnCsvToExcel.Size = New System.Drawing.Size(191, 38)
        Me.btnCsvToExcel.TabIndex = 6
        Me.btnCsvToExcel.Text = "CSV→Excel生成"
        Me.ToolTip.SetToolTip(Me.btnCsvToExcel, "既存の補助情報CSVからExcelを生成します")
        Me.btnCsvToExcel.UseVisualStyleBackColor = True
        '
        'btnBlankExcel
        '
        Me.btnBlankExcel.Location = New System.Drawing.Point(25, 12)
        Me.btnBlankExcel.Name = "btnBlankExcel"
        Me.btnBlankExcel.Size = New System.Drawing.Size(191, 38)
        Me.btnBlankExcel.TabIndex = 1
        Me.btnBlankExcel.Text = "テンプレートExcel(補助用)"
        Me.ToolTip.SetToolTip(Me.btnBlankExcel, "ブランクのExcelファイルを出力します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "直接CSVファイルを編集するよりExcelファイルを編集＞取り込みしてCSVを生成する方法を推奨します")
        Me.btnBlankExcel.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(234, 119)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(191, 38)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        Me.OpenFileDialog.Filter = "Excel|DatabaseDefine*.xlsx"
        '
        'btnShaping
        '
        Me.btnShaping.AccessibleDescription = ""
        Me.btnShaping.Location = New System.Drawing.Point(25, 65)
        Me.btnShaping.Name = "btnShaping"
        Me.btnShaping.Size = New System.Drawing.Size(191, 35)
        Me.btnShaping.TabIndex = 3
        Me.btnShaping.Text = "補助情報Excel整形"
        Me.ToolTip.SetToolTip(Me.btnShaping, "Excel補助情報を重複排除/ソートして出力しなおします" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(table.csvは重複排除のみでソートされません)")
        Me.btnShaping.UseVisualStyleBackColor = True
        Me.btnShaping.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(234, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(191, 38)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "テンプレートExcel(取込用)"
        Me.ToolTip.SetToolTip(Me.Button1, "ブランクのExcelファイルを出力します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "直接CSVファイルを編集するよりExcelファイルを編集＞取り込みしてCSVを生成する方法を推奨します")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblInExcelType
        '
        Me.lblInExcelType.AutoSize = True
        Me.lblInExcelType.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInExcelType.Location = New System.Drawing.Point(261, 68)
        Me.lblInExcelType.Name = "lblInExcelType"
        Me.lblInExcelType.Size = New System.Drawing.Size(47, 12)
        Me.lblInExcelType.TabIndex = 4
        Me.lblInExcelType.Text = "Class :"
        '
        'cmbInExcelClass
        '
        Me.cmbInExcelClass.BackColor = System.Drawing.SystemColors.Window
        Me.cmbInExcelClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInExcelClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbInExcelClass.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbInExcelClass.FormattingEnabled = True
        Me.cmbInExcelClass.Location = New System.Drawing.Point(314, 65)
        Me.cmbInExcelClass.Name = "cmbInExcelClass"
        Me.cmbInExcelClass.Size = New System.Drawing.Size(111, 20)
        Me.cmbInExcelClass.TabIndex = 5
        '
        'frmCSV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 179)
        Me.Controls.Add(Me.lblInExcelType)
        Me.Controls.Add(Me.cmbInExcelClass)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnShaping)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnBlankExcel)
        Me.Controls.Add(Me.btnCsvToExcel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCSV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Utility"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCsvToExcel As Button
    Friend WithEvents btnBlankExcel As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents OpenFileDialog As OpenFileDialog
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents btnShaping As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents lblInExcelType As Label
    Friend WithEvents cmbInExcelClass As ComboBox
End Class
