' Oracle.ManagedDataAccess（Oracle の .NET マネージドデータアクセス）の代替クライアント（スタンドイン）。
' プログラムのディクショナリ SQL を変えずに、Oracle のデータディクショナリ役の SQLite ファイル
' （USER_TABLES などのビュー名の表を持つ）で System.Data.SQLite を通して実行する。
' 接続文字列の Data Source が SQLite ファイルを指す: TNS 名はそのままファイルのパス、
' 直接接続の host:port/dbname は dbname の部分がファイルのパス。
' プログラムが呼ぶメンバーだけを持つ。
Imports System.Data
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Text.RegularExpressions
Namespace Global.Oracle.ManagedDataAccess.Client
    Public Class OracleConnection
        Implements IDisposable
        Public Property ConnectionString As String
        Friend pConn As SQLiteConnection

        Public Sub Open()
            Dim wBuilder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim wSource As String = wBuilder("data source").ToString
            ' host:port/dbname（直接接続）なら dbname、それ以外（TNS 名）はそのままをファイルとする
            Dim wMatch As Match = Regex.Match(wSource, "^[^:/\\]+:\d+/(.+)$")
            If wMatch.Success Then
                wSource = wMatch.Groups(1).Value
            End If
            ' 見つからない TNS 名で Oracle の接続が失敗するのと同じく、ファイルがなければ失敗させる
            pConn = New SQLiteConnection(New SQLiteConnectionStringBuilder With {.DataSource = wSource, .FailIfMissing = True}.ConnectionString)
            pConn.Open()
            ' SQL が使う Oracle の関数で SQLite にないもの
            pConn.BindFunction(New SQLiteFunctionAttribute("DECODE", -1, FunctionType.Scalar), New clsOracleDecode)
            pConn.BindFunction(New SQLiteFunctionAttribute("TO_CHAR", -1, FunctionType.Scalar), New clsOracleToChar)
        End Sub

        Public Sub Close()
            pConn?.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            pConn?.Dispose()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Friend pList As New List(Of KeyValuePair(Of String, Object))

        Public Sub Add(ByVal iName As String, ByVal iValue As Object)
            pList.Add(New KeyValuePair(Of String, Object)(iName, iValue))
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable
        Public Property Connection As OracleConnection
        Public Property CommandText As String
        Public Property BindByName As Boolean
        Public Property InitialLONGFetchSize As Integer
        Public ReadOnly Property Parameters As New OracleParameterCollection

        ''' <summary>
        ''' CommandText を SQLite で実行できる形にし、バインド値を ? の順に oValues へ入れる。
        ''' </summary>
        Friend Function getSQLiteSql(ByRef oValues As List(Of Object)) As String
            Dim wSql As String = CommandText
            ' Oracle は NULL を最大として並べる（SQLite は最小）: 文末の ORDER BY の各項目に、昇順なら
            ' NULLS LAST、降順なら NULLS FIRST を付ける
            Dim wOrder As Match = Regex.Match(wSql, "\bORDER\s+BY\s", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            If wOrder.Success AndAlso wSql.Substring(wOrder.Index).Split("("c).Length = wSql.Substring(wOrder.Index).Split(")"c).Length Then
                Dim wItems As New List(Of String)
                Dim wDepth As Integer = 0
                Dim wStart As Integer = wOrder.Index + wOrder.Length
                For i As Integer = wStart To wSql.Length
                    If i = wSql.Length OrElse (wSql(i) = ","c And wDepth = 0) Then
                        Dim wItem As String = wSql.Substring(wStart, i - wStart).TrimEnd
                        If Not Regex.IsMatch(wItem, "\sNULLS\s+(FIRST|LAST)$", RegexOptions.IgnoreCase) Then
                            wItem &= If(Regex.IsMatch(wItem, "\sDESC$", RegexOptions.IgnoreCase), " NULLS FIRST", " NULLS LAST")
                        End If
                        wItems.Add(wItem)
                        wStart = i + 1
                    ElseIf wSql(i) = "("c Then
                        wDepth += 1
                    ElseIf wSql(i) = ")"c Then
                        wDepth -= 1
                    End If
                Next
                wSql = wSql.Substring(0, wOrder.Index + wOrder.Length) & String.Join(",", wItems)
            End If
            ' ROWNUM による件数の制限（ROWNUM = n）は条件を 1 = 1 にして LIMIT にする
            Dim wRowNum As Match = Regex.Match(wSql, "\bROWNUM\s*=\s*(\d+)", RegexOptions.IgnoreCase)
            If wRowNum.Success Then
                wSql = wSql.Substring(0, wRowNum.Index) & "1 = 1" & wSql.Substring(wRowNum.Index + wRowNum.Length) & " LIMIT " & wRowNum.Groups(1).Value
            End If
            ' :name を ? にする。BindByName なら名前で、そうでなければ出てくる順に Add の順で値を当てる
            Dim wValues As New List(Of Object)
            Dim wNo As Integer = 0
            wSql = Regex.Replace(wSql, "'(?:[^']|'')*'|:(\w+)",
                Function(iMatch As Match) As String
                    If Not iMatch.Groups(1).Success Then
                        Return iMatch.Value
                    End If
                    Dim wFound As Integer = wNo
                    If BindByName Then
                        wFound = Parameters.pList.FindIndex(Function(iParam) String.Equals(iParam.Key, iMatch.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
                    End If
                    If wFound < 0 Or wFound >= Parameters.pList.Count Then
                        Throw New InvalidOperationException("ORA-01008: バインドされていない変数があります (:" & iMatch.Groups(1).Value & ")")
                    End If
                    wValues.Add(Parameters.pList(wFound).Value)
                    wNo += 1
                    Return "?"
                End Function)
            oValues = wValues
            Return wSql
        End Function

        ''' <summary>
        ''' Dispose does nothing in this stub, unlike ODP.NET's OracleCommand, which releases the
        ''' command's resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OracleCommand

        ''' <summary>
        ''' SelectCommand を実行し、結果を iTable に入れる。列名は Oracle と同じく大文字、NULL は DBNull、
        ''' 数値は Decimal（NUMBER）。Oracle に空文字列はないので '' も DBNull。LONG 列（宣言型が LONG で
        ''' 始まる列）は InitialLONGFetchSize が 0 以上ならその文字数までを返す（-1 なら全部）。
        ''' </summary>
        Public Function Fill(ByVal iTable As DataTable) As Integer
            Dim wValues As List(Of Object) = Nothing
            Dim wCount As Integer = 0
            ' This Fill runs on pConn as it stands, so Open must have been called first; an
            ' ADO.NET data adapter instead opens a closed connection itself and closes it again
            ' afterwards.
            Using wCmd As New SQLiteCommand(SelectCommand.getSQLiteSql(wValues), SelectCommand.Connection.pConn)
                For Each wValue As Object In wValues
                    wCmd.Parameters.Add(New SQLiteParameter With {.Value = wValue})
                Next
                Using wReader As SQLiteDataReader = wCmd.ExecuteReader
                    For i As Integer = 0 To wReader.FieldCount - 1
                        ' In this stub each result column is added anew and typed Object, so
                        ' filling a table that already has such a column throws
                        ' DuplicateNameException; ADO.NET's Fill reuses existing columns and gives
                        ' new ones the result's types.
                        iTable.Columns.Add(wReader.GetName(i).ToUpper, GetType(Object))
                    Next
                    While wReader.Read
                        Dim wRow(wReader.FieldCount - 1) As Object
                        For i As Integer = 0 To wReader.FieldCount - 1
                            Select Case wReader.GetFieldAffinity(i)
                                Case TypeAffinity.Null
                                    wRow(i) = DBNull.Value
                                Case TypeAffinity.Int64
                                    wRow(i) = CDec(wReader.GetInt64(i))
                                Case TypeAffinity.Double
                                    wRow(i) = CDec(wReader.GetDouble(i))
                                Case TypeAffinity.Text
                                    Dim wText As String = wReader.GetString(i)
                                    If SelectCommand.InitialLONGFetchSize >= 0 And wText.Length > SelectCommand.InitialLONGFetchSize _
                                        And wReader.GetDataTypeName(i).StartsWith("LONG", StringComparison.OrdinalIgnoreCase) Then
                                        wText = wText.Substring(0, SelectCommand.InitialLONGFetchSize)
                                    End If
                                    wRow(i) = If(wText = "", DBNull.Value, CObj(wText))
                                Case Else
                                    wRow(i) = wReader.GetValue(i)
                            End Select
                        Next
                        iTable.Rows.Add(wRow)
                        wCount += 1
                    End While
                End Using
            End Using
            Return wCount
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
