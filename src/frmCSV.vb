' Writes settings and template Excel workbooks from embedded resources. One button fills a
' sub-info workbook from a chosen CSV folder, one writes that workbook blank, and one writes an A4
' portrait or landscape definition template and reshapes it through Excel automation. Each writing
' path keeps the same order: load settings from pCurrentPath, back up any existing file and stop
' if the backup fails, then overwrite the file with resource bytes. Errors are sent by On Error to
' a catchEx label that reports Err.Number and Err.Description.
Imports Microsoft.Office.Interop

Public Class frmCSV

    Private Sub frmCSV_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills the class picker before the form is shown; Button1_Click reads its selection.
        iniInExcelTypeComboBox(cmbInExcelClass)
    End Sub

    Private Sub btnCsvToExcel_Click(sender As Object, e As EventArgs) Handles btnCsvToExcel.Click
        On Error GoTo catchEx

        Dim folderDialog As FolderBrowserDialog = New FolderBrowserDialog()
        Dim selectingPath As String = ""

        Dim templeteResouce As Byte()
        Dim templeteFile As String
        Dim TableDefines As Object
        Dim backupMsg As String = ""

        folderDialog.Description = "CSVフォルダ選択"
        ' The dialog starts at the csv folder under pCurrentPath. The chosen path gets a trailing
        ' backslash so it ends in a separator, like the other folder paths built in this form.
        folderDialog.SelectedPath = pCurrentPath & ".\csv\"
        folderDialog.ShowNewFolderButton = False

        If folderDialog.ShowDialog(Me) = DialogResult.OK Then
            selectingPath = folderDialog.SelectedPath & "\"
        Else
            Exit Sub
        End If

        If MessageBox.Show("CSVから補助情報EXCELファイルを生成します。" & vbNewLine & vbNewLine & "よろしいですか。", "CSV取込", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        AppSettings(pCurrentPath)
        templeteResouce = My.Resources.DatabaseDefineSubInfo

        ' Called with True as the first argument, the result is used as a file path. The form
        ' called with False is only shown in messages.
        templeteFile = getExcelSubFileName(True, False, False, True)
        If System.IO.File.Exists(templeteFile) Then
            ' If the backup fails, the handler stops before anything is read or written, and the
            ' existing file is left where it is.
            If creExcelBackup(templeteFile) = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            backupMsg = vbNewLine & vbNewLine & "※以前のファイルはバックアップフォルダに退避しました"
        End If


        ' 設定Excelを生成
        Dim sOutLogPath As String = pCurrentPath & ".\..\output\log\" & Format(Now(), "yyyy-MM-dd_HH-mm-ss") & ".log"
        ' The log file is named by the second the run starts, so each run gets its own log. The
        ' CSV data is read before the template is written, so a read failure leaves templeteFile
        ' unwritten.
        If getSettingsAllCsvData(selectingPath, TableDefines, sOutLogPath) = False Then
            MessageBox.Show("例外エラーが発生しました" & vbNewLine & vbNewLine &
                            Err.Number & " : " &
                            Err.Description, "異常終了(CSV抽出)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' 設定ファイルをコピー
        System.IO.File.WriteAllBytes(templeteFile, templeteResouce)

        ' creExcelFile fills the fresh copy of the template with TableDefines. When it returns
        ' False, the handler ends without a success message.
        If creExcelFile(templeteFile, TableDefines, sOutLogPath) = False Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        Cursor.Current = Cursors.Default
        MessageBox.Show("設定ExcelファイルにCSV内容を取込みました" & vbNewLine & vbNewLine & "　" & getExcelSubFileName(False, False, False, True) & backupMsg, "Excel生成", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Leaving here keeps the success path from falling through into catchEx.
        Exit Sub

catchEx:
        Cursor.Current = Cursors.Default
        MessageBox.Show("例外エラーが発生しました" & vbNewLine & vbNewLine &
                        Err.Number & " : " &
                        Err.Description, "異常終了(CsvToExcel)", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub btnShaping_Click(sender As Object, e As EventArgs) Handles btnShaping.Click
        On Error GoTo catchEx
        Dim templeteFile As String
        Dim templeteContent(,) As String
        Dim templeteResouce As Byte()

        ' An empty name from getExcelSubFileName ends the handler before the resource is loaded.
        templeteFile = getExcelSubFileName(True, False, False, True)
        If templeteFile = "" Then Exit Sub

        templeteResouce = My.Resources.DatabaseDefineSubInfo

        Exit Sub
catchEx:
        Cursor.Current = Cursors.Default
        MessageBox.Show("例外エラーが発生しました" & vbNewLine & vbNewLine &
                        Err.Number & " : " &
                        Err.Description, "異常終了(Excel整形)", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error GoTo catchEx
        ' SelectedValue holds the Integer bound in iniInExcelTypeComboBox, read back as
        ' EnmInExcel. Any value below 1 counts as no choice.
        Dim inExcelType As EnmInExcel = cmbInExcelClass.SelectedValue
        Dim templeteFile As String = getTableDefineExcelFileName(False, False, False, False)
        Dim backupMsg As String = ""

        'Classの選択がされていない場合はアラート
        If inExcelType < 1 Then
            MessageBox.Show("Classを選択してください", "テンプレート定義書Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cmbInExcelClass.Select()
            Exit Sub
        End If

        ' The suffix marks the orientation, so the portrait and landscape templates are saved as
        ' separate files under the same base name.
        If inExcelType = EnmInExcel.A4V Then
            templeteFile &= "_A4縦テンプレート.xlsx"
        ElseIf inExcelType = EnmInExcel.A4H Then
            templeteFile &= "_A4横テンプレート.xlsx"
        End If

        ' This first existence check only asks for consent. The backup happens further down, after
        ' the settings are loaded.
        If System.IO.File.Exists(pCurrentPath & ".\..\output\excel\" & templeteFile) Then
            If MessageBox.Show("ファイルが既に存在します。上書きしてもよろしいですか。" & vbNewLine & vbNewLine & "　" & templeteFile, "テンプレート定義書Excel出力", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        Dim templeteResouce As Byte()
        ' A value of 1 or more that is neither A4V nor A4H leaves the name without a suffix. It
        ' also exits here, before anything is backed up or written.
        Select Case inExcelType
            Case EnmInExcel.A4V
                templeteResouce = My.Resources.DatabaseDefineTemplete_a4v_01
            Case EnmInExcel.A4H
                templeteResouce = My.Resources.DatabaseDefineTemplete_a4h_01
            Case Else
                Exit Sub
        End Select

        AppSettings(pCurrentPath)
        If System.IO.File.Exists(pCurrentPath & ".\..\output\excel\" & templeteFile) Then
            If creExcelBackup(pCurrentPath & ".\..\output\excel\" & templeteFile, True) = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            backupMsg = vbNewLine & vbNewLine & "※以前のファイルはバックアップフォルダに退避しました"
        End If

        ' 設定ファイルをコピー
        System.IO.File.WriteAllBytes(pCurrentPath & ".\..\output\excel\" & templeteFile, templeteResouce)

        Dim xlApp As New Excel.Application
        Dim xlBooks As Excel.Workbooks
        Dim xlBook As Excel.Workbook
        Dim xlSheet As Excel.Worksheet
        Dim xlSheets As Object

        xlBooks = xlApp.Workbooks
        '２ Bookの取得 
        xlBook = xlBooks.Open(pCurrentPath & ".\..\output\excel\" & templeteFile)
        ' Both XML maps are removed from the copied template, so the workbook saved below no
        ' longer carries them.
        xlBook.XmlMaps("tableinfo").Delete()
        xlBook.XmlMaps("tbllist").Delete()

        xlSheets = xlBook.Worksheets
        '３ Sheetの取得 
        xlSheet = xlSheets("LIST")
        With xlSheet
            ' Ten rows are inserted at rows 3 to 12 of LIST, and the fill colour on those rows is
            ' cleared.
            .Range("A" & 3 & ":A" & 12).EntireRow.Insert()
            .Rows(3 & ":" & 12).Interior.ColorIndex = 0
        End With
        releaseExcelObject(xlSheet)

        '３ Sheetの取得 
        xlSheet = xlSheets("TABLE")
        With xlSheet
            ' TABLE gets twenty inserted rows, at rows 7 to 26.
            .Range("A" & 7 & ":A" & 26).EntireRow.Insert()
        End With
        releaseExcelObject(xlSheet)

        '          Sheetのオブジェクトを解放              
        releaseExcelObject(xlSheets)

        ' Excelを保存する
        xlApp.DisplayAlerts = False

        ' Alerts were turned off just above, so saving over the file the book was opened from goes
        ' ahead without Excel's overwrite prompt. xlOpenXMLWorkbook keeps the .xlsx format named
        ' by the suffix.
        xlBook.SaveAs(pCurrentPath & ".\..\output\excel\" & templeteFile, Excel.XlFileFormat.xlOpenXMLWorkbook, AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)

        'Bookクローズ
        xlBook.Close()

        '              オブジェクトを解放            '
        releaseExcelObject(xlBook)
        releaseExcelObject(xlBooks)
        ' Every COM reference is released before Quit. The collect, wait, collect pair clears any
        ' wrappers still held, so the Excel process can end.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        xlApp.Quit()
        releaseExcelObject(xlApp)

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ' Starting a folder path through the shell opens it in a file window, so the user sees the
        ' saved file.
        If System.IO.Directory.Exists(pCurrentPath & ".\..\output\excel\") Then
            System.Diagnostics.Process.Start(pCurrentPath & ".\..\output\excel\")
        End If

        MessageBox.Show("テンプレート定義書Excelファイルを保存しました" & vbNewLine & vbNewLine &
                "　" & templeteFile & backupMsg,
                "テンプレート定義書Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Exit Sub
catchEx:
        ' Any of these may still be Nothing when the error came before it was assigned, so each
        ' release is guarded. A book still held is closed unsaved, and alerts are off for Quit.
        If xlSheet IsNot Nothing Then releaseExcelObject(xlSheet)
        If xlSheets IsNot Nothing Then releaseExcelObject(xlSheets)
        If xlBook IsNot Nothing Then xlBook.Close(False) : releaseExcelObject(xlBook)
        If xlBooks IsNot Nothing Then releaseExcelObject(xlBooks)

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        If xlApp IsNot Nothing Then
            xlApp.DisplayAlerts = False
            xlApp.Quit()
            releaseExcelObject(xlApp)
        End If

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        MessageBox.Show("例外エラーが発生しました" & vbNewLine & vbNewLine &
                        Err.Number & " : " &
                        Err.Description, "異常終了(テンプレート定義書Excel出力)", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub btnBlankExcel_Click(sender As Object, e As EventArgs) Handles btnBlankExcel.Click
        On Error GoTo catchEx
        Dim templeteFile As String = getExcelSubFileName(True, False, False, True)
        Dim backupMsg As String = ""

        If System.IO.File.Exists(templeteFile) Then
            If MessageBox.Show("ファイルが既に存在します。上書きしてもよろしいですか。" & vbNewLine & vbNewLine & "　" & getExcelSubFileName(False, False, False, True), "テンプレートExcel出力", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        ' These are the same DatabaseDefineSubInfo bytes that btnCsvToExcel_Click starts from,
        ' written here without any CSV content.
        Dim templeteResouce() As Byte = My.Resources.DatabaseDefineSubInfo

        ' Settings are loaded only after the overwrite prompt, so cancelling there touches
        ' nothing.
        AppSettings(pCurrentPath)
        If System.IO.File.Exists(templeteFile) Then
            If creExcelBackup(templeteFile) = False Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            backupMsg = vbNewLine & vbNewLine & "※以前のファイルはバックアップフォルダに退避しました"
        End If

        ' WriteAllBytes replaces any existing content. That is why the backup above must succeed
        ' first.
        System.IO.File.WriteAllBytes(templeteFile, templeteResouce)

        MessageBox.Show("テンプレートExcelファイルを保存しました" & vbNewLine & vbNewLine & "　" & getExcelSubFileName(False, False, False, True) & backupMsg, "テンプレートExcel出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Exit Sub
catchEx:
        MessageBox.Show("例外エラーが発生しました" & vbNewLine & vbNewLine &
                        Err.Number & " : " &
                        Err.Description, "異常終了(テンプレートExcel出力)", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Binds a Dictionary of display name to integer value through a BindingSource, so Key is shown
    ''' and Value is returned as SelectedValue. Entries are assigned by indexer, so a repeated name
    ''' would replace the earlier entry instead of throwing. Index 0 is preselected once the data
    ''' source is set.
    ''' </summary>
    Private Sub iniInExcelTypeComboBox(combo As ComboBox)
        combo.Items.Clear()

        combo.DisplayMember = "Key" '表示するメンバー
        combo.ValueMember = "Value" '値として扱うメンバー

        'コンボボックスに追加する項目の作成
        Dim addItems As New Dictionary(Of String, Integer)
        addItems(getInExcelName(EnmInExcel.A4H)) = CInt(EnmInExcel.A4H)
        addItems(getInExcelName(EnmInExcel.A4V)) = CInt(EnmInExcel.A4V)

        'リストボックスに値を設定する 
        combo.DataSource = New BindingSource(addItems, Nothing)

        'デフォルトの選択項目を設定 
        combo.SelectedIndex = 0
    End Sub

End Class
