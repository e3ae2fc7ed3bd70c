''' <summary>
''' Manages a grid of table entries, each with ID, name, comment and tag, held in an in-memory
''' DataTable, and draws the form's tab headers itself. Load builds the empty table through
''' getInitTableCsvData, seeds two rows, binds the table to dgTable and switches the tabs to owner
''' drawing. Adding appends a blank row, makes it current and disables add and delete. When focus
''' leaves a row, RowLeave removes it if its ID is still blank and enables both buttons again.
''' Delete removes the DataTable row whose index matches the first selected grid row.
''' </summary>
Public Class frmSubInfo

    Private Sub frmSubInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any error during setup jumps to LoadErr, which shows the error number and description
        ' and returns, so the form still opens.
        On Error GoTo LoadErr

        'テーブル定義
        Dim Tbl As DataTable = getInitTableCsvData

        Dim dr As DataRow = Nothing
        ' Rows must come from Tbl.NewRow so they carry the four columns that getInitTableCsvData
        ' defines.
        dr = Tbl.NewRow()
        dr("tableid") = "T0001"
        dr("tablename") = "テーブル１"
        dr("tablecomment") = "コメント１"
        dr("tabletag") = "TAG1"
        Tbl.Rows.Add(dr)

        dr = Tbl.NewRow()
        dr("tableid") = "T0002"
        dr("tablename") = "テーブル２"
        dr("tablecomment") = "コメント２"
        dr("tabletag") = "TAG2"
        Tbl.Rows.Add(dr)


        dgTable.DataSource = Tbl

        'タブのヘッダーを独自に描画する
        tabSubInfo.DrawMode = TabDrawMode.OwnerDrawFixed

        Exit Sub

LoadErr:
        MessageBox.Show("例外エラーが発生しました" & vbCrLf & vbCrLf & Err.Number & " : " & Err.Description, "異常終了(補助情報設定画面起動)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs when focus leaves a row. A row whose trimmed ID is blank, such as one added by
    ''' btnTableAdd and never filled in, is removed after the grid has finished leaving it, and the
    ''' add and delete buttons disabled during the add are enabled again.
    ''' </summary>
    Private Sub dgTable_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgTable.RowLeave
        ' CurrentRow is still the row being left when this event fires, so its index is captured
        ' here for the deferred removal.
        Dim tab As DataTable = dgTable.DataSource
        Dim currentRow As Long = dgTable.CurrentRow.Index
        Dim row As DataGridViewRow = dgTable.Rows(currentRow)

        'IDが空の行の場合
        If Not row.Cells("tableid").Value Is Nothing AndAlso row.Cells("tableid").Value.trim = "" Then
            '追加したデータを削除し（行移動の処理中は削除できないため、移動後に削除する）
            Me.BeginInvoke(Sub() tab.Rows.RemoveAt(currentRow))
        End If

        '追加削除ボタンを有効にする
        btnTableAdd.Enabled = True
        btnTableDel.Enabled = True
    End Sub

    ''' <summary>
    ''' Columns.Add with only a name creates String columns. The other methods address cells by
    ''' these exact names.
    ''' </summary>
    Public Function getInitTableCsvData() As DataTable
        Dim csvTbl As New DataTable
        csvTbl.Columns.Add("tableid")
        csvTbl.Columns.Add("tablename")
        csvTbl.Columns.Add("tablecomment")
        csvTbl.Columns.Add("tabletag")
        Return csvTbl
    End Function

    Private Sub dgTable_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgTable.RowEnter

    End Sub

    Private Sub btnTableAdd_Click(sender As Object, e As EventArgs) Handles btnTableAdd.Click
        Dim tbl As DataTable = dgTable.DataSource

        Dim r As DataRow = tbl.NewRow()
        ' Empty strings, not DBNull, let RowLeave's Nothing check pass and Trim return "", so an
        ' unfilled row is removed.
        r("tableid") = ""
        r("tablename") = ""
        r("tablecomment") = ""
        r("tabletag") = ""
        tbl.Rows.Add(r)

        ' The new row is last, and making it current moves focus, so leaving it later raises
        ' RowLeave for it.
        dgTable.Rows(dgTable.Rows.Count - 1).Selected = True
        dgTable.CurrentCell = dgTable.SelectedRows(0).Cells(0)

        txtTableId.Text = ""
        txtTableName.Text = ""
        txtTableComment.Text = ""
        txtTableTag.Text = ""

        'データ追加中は追加削除ボタンを無効にする
        btnTableAdd.Enabled = False
        btnTableDel.Enabled = False
    End Sub

    Private Sub btnTableDel_Click(sender As Object, e As EventArgs) Handles btnTableDel.Click
        ' With no row selected, SelectedRows(0) would throw, so the handler returns early.
        If dgTable.SelectedRows.Count = 0 Then Exit Sub
        CType(dgTable.DataSource, DataTable).Rows.RemoveAt(dgTable.SelectedRows(0).Index)
    End Sub

    Private Sub btnAllTabClear_Click(sender As Object, e As EventArgs) Handles btnAllTabClear.Click

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        On Error GoTo Err

Err:
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub tabSubInfo_DrawItem(sender As Object, e As DrawItemEventArgs) Handles tabSubInfo.DrawItem
        Dim backBrush As SolidBrush
        Dim textBrush As SolidBrush
        Dim selfont As Font
        ' Both branches use the same colours. Only the weight differs, bold for the selected tab.
        If Me.tabSubInfo.SelectedIndex = e.Index Then
            '選択されているタブのヘッダーの背景の色などを指定
            backBrush = New SolidBrush(SystemColors.Menu)
            textBrush = New SolidBrush(SystemColors.InfoText)
            selfont = New Font(tabSubInfo.Font.FontFamily, tabSubInfo.Font.Size, FontStyle.Bold)
        Else
            '選択されていないタブのヘッダーの背景の色などを指定
            backBrush = New SolidBrush(SystemColors.Menu)
            textBrush = New SolidBrush(SystemColors.InfoText)
            selfont = New Font(tabSubInfo.Font.FontFamily, tabSubInfo.Font.Size, FontStyle.Regular)
        End If

        'タブの矩形やタブ名の表示位置を指定
        Dim sf As New StringFormat()
        ' The text box is moved down 4 pixels at full height and centred horizontally, so the
        ' label sits lower than the filled background.
        Dim rect As New RectangleF(e.Bounds.X, e.Bounds.Y + 4, e.Bounds.Width, e.Bounds.Height)
        sf.Alignment = StringAlignment.Center

        'タブの描画
        e.Graphics.FillRectangle(backBrush, e.Bounds)
        e.Graphics.DrawString(Me.tabSubInfo.TabPages(e.Index).Text, selfont, textBrush, rect, sf)

        ' The brushes, font and format are created on every draw call, so each one is disposed
        ' here.
        backBrush.Dispose()
        textBrush.Dispose()
        selfont.Dispose()
        sf.Dispose()
    End Sub

End Class
