' テスト共通: メイン画面をロードし、設定画面で保存したのと同じ設定ファイルから実行処理を走らせる
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module modTestCommon

    Friend Delegate Sub SetSettings(ByRef oSettings As TypSettings)

    Private pMain As frmMain

    ''' <summary>ロード済みのメイン画面</summary>
    Public Function getMain() As frmMain
        If pMain Is Nothing Then
            pMain = New frmMain
            pMain.Show()
        End If
        Return pMain
    End Function

    ''' <summary>出力フォルダ（output\iSub）の絶対パス</summary>
    Public Function outPath(iSub As String) As String
        Return Path.GetFullPath(Path.Combine(pCurrentPath.TrimEnd("\"c), "..", "output", iSub))
    End Function

    ''' <summary>既定の設定に iEdit を加えて保存し、実行ボタンと同じ処理を行う
    ''' （iSubInfoSw が False なら補助情報も初期状態に戻す）</summary>
    Public Function runGenerate(iEdit As SetSettings, Optional iSubInfoSw As Boolean = False) As String
        getMain()
        File.Delete(pCurrentPath & "DatabaseDefine.xml")
        If Not iSubInfoSw Then
            File.Delete(pCurrentPath & "excel\DatabaseDefineSubInfo.xlsx")
            If Directory.Exists(pCurrentPath & "csv") Then Directory.Delete(pCurrentPath & "csv", True)
        End If
        AppSettings(pCurrentPath)
        Dim wSettings As TypSettings = getSettingsXML()
        iEdit(wSettings)
        setSettingsXML(wSettings)
        wSettings = getSettingsXML()
        Dim wMsg As String = pMain.chkExecute(wSettings)
        If wMsg <> "" Then Return wMsg
        Return pMain.execGenerate(wSettings)
    End Function

    ''' <summary>出力 XML（output\iFolder\iFile）</summary>
    Public Function loadOutXml(iFolder As String, iFile As String) As XmlDocument
        Dim wDoc As New XmlDocument
        wDoc.Load(Path.Combine(outPath(iFolder), iFile))
        Return wDoc
    End Function

    ''' <summary>最新の DDL フォルダの全ファイルの内容</summary>
    Public Function readLatestDDL() As String
        Dim wDir As String = Directory.GetDirectories(outPath("ddl")).OrderBy(Function(d) d).Last()
        Return String.Join(vbLf, Directory.GetFiles(wDir).OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)))
    End Function

End Module
