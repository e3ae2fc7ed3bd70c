Imports System.IO
''' <summary>
''' HTML色設定（デフォルト）データ
''' </summary>
''' <remarks></remarks>
Public Class clsHtmlColor

    '-----<<< define area >>>-----
    Private Const C_DATA_TBL_NM As String = "ColorSet"
    Private Const C_DATA_TBL_COL_ID As String = "colorid"
    Private Const C_DATA_TBL_COL_CODE As String = "colorcode"

    '-----<<< variable area >>>-----
    Public ReadOnly HtmlColor As Dictionary(Of String, DataTable)

    '-----<<< function area >>>-----
    Public Sub New()
        HtmlColor = getColorData()
    End Sub

    Private Function getColorData() As Dictionary(Of String, DataTable)
        Dim subName As String = "getColorData"
        Dim watColorData As String = My.Resources.htmlcolorset      'htmlcolorset.csv データ
        Dim funcRtn As Dictionary(Of String, DataTable)
        Dim colorData As Dictionary(Of String, DataTable) = New Dictionary(Of String, DataTable)
        Dim dt As DataTable

        ' The resource is split on CRLF only. The first line holds the ids that outputCSS uses as
        ' placeholders, and each later line is one color set.
        Dim workColData() As String = watColorData.Split({vbCrLf}, StringSplitOptions.None)
        Dim workColorName As String
        Dim workTitleSet() As String = {}
        Dim workColorSet() As String = {}
        Dim workOneColorSet() As String = {}

        ' タイトル(全角日本語表記エイリアス)
        workTitleSet = workColData(0).Split({","}, StringSplitOptions.None)
        Dim ncolm As Long = workTitleSet.Length

        For nrow As Long = 1 To workColData.Length - 1
            workColorSet = workColData(nrow).Split({","}, StringSplitOptions.None)

            ' Lines whose field count differs from the header are skipped, such as an empty
            ' trailing line.
            If workColorSet.Length = ncolm Then
                workColorName = workColorSet(ncolm - 1)
                ' Only fields 0 to 28 are copied, so a row needs at least 29 fields or indexing
                ' throws. With a 30-field header, fields 0 to 28 become 29 rows and field 29
                ' supplies the name.
                For ncol As Long = 0 To 28
                    ReDim Preserve workOneColorSet(ncol)
                    ' Removes stray LF characters left inside a field after the CRLF split.
                    workOneColorSet(ncol) = workColorSet(ncol).Replace(vbLf, "")
                Next
                dt = setColor(workTitleSet, workOneColorSet)

                ' If two lines carry the same set name, Add throws ArgumentException.
                colorData.Add(workColorName, dt)
            End If
        Next

        funcRtn = colorData

        Return funcRtn
    End Function

    Private Function setColor(ByVal iTitleSet, ByVal iColorSet) As DataTable
        Dim subName As String = "setColor"
        Dim funcRtn As DataTable
        Dim dt As DataTable = New DataTable(C_DATA_TBL_NM)
        Dim dr As DataRow

        With dt
            .Columns.Add(C_DATA_TBL_COL_ID)
            .Columns.Add(C_DATA_TBL_COL_CODE)
        End With

        ' The loop follows the color array, so header ids past index 28, including the name
        ' column, get no row.
        For n As Long = 0 To iColorSet.Length - 1
            dr = dt.NewRow()
            dr(C_DATA_TBL_COL_ID) = iTitleSet(n)
            ' 色コード
            dr(C_DATA_TBL_COL_CODE) = iColorSet(n)
            dt.Rows.Add(dr)
        Next

        funcRtn = dt

        Return funcRtn
    End Function

    Public Function outputCSS(ByVal iOutputCssPath As String _
                              , ByVal iColorName As String) As Boolean
        Dim subName As String = "outputCSS"
        Dim funcRtn As Boolean = False
        ' An unknown color name makes Item throw KeyNotFoundException instead of returning False.
        Dim dt As DataTable = HtmlColor.Item(iColorName)
        Dim output As String = My.Resources.define
        Dim secKeyWord As String = ""

        For Each dr In dt.Rows
            ' Each row replaces every occurrence of its bracketed id in the define resource: a row
            ' with id X and code Y turns [X] into Y.
            secKeyWord = "[" & dr(C_DATA_TBL_COL_ID) & "]"
            output = output.Replace(secKeyWord, dr(C_DATA_TBL_COL_CODE))
        Next

        ' WriteAllText creates or overwrites the file. Any I/O failure propagates, so True is
        ' returned only after a completed write.
        File.WriteAllText(iOutputCssPath, output)

        funcRtn = True
        Return funcRtn
    End Function

End Class
