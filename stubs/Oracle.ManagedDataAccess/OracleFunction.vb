' Oracle.ManagedDataAccess の代替クライアント（スタンドイン）で、ディクショナリ SQL を SQLite ファイルで
' 実行するために接続へ登録する Oracle の関数（SQL が使うもので SQLite にないもの: DECODE, TO_CHAR）。
Imports System.Data.SQLite
Imports System.Globalization
Namespace Global.Oracle.ManagedDataAccess.Client
    ''' <summary>
    ''' DECODE(式, 検索1, 結果1, ..., [既定]): NULL 同士も一致とみなす。一致がなく既定もなければ NULL。
    ''' </summary>
    Friend Class clsOracleDecode
        Inherits SQLiteFunction

        Public Overrides Function Invoke(ByVal iArgs() As Object) As Object
            For i As Integer = 1 To iArgs.Length - 2 Step 2
                If isSame(iArgs(0), iArgs(i)) Then
                    Return iArgs(i + 1)
                End If
            Next
            If iArgs.Length Mod 2 = 0 Then
                Return iArgs(iArgs.Length - 1)
            End If
            Return DBNull.Value
        End Function

        Private Function isSame(ByVal iA As Object, ByVal iB As Object) As Boolean
            If iA Is DBNull.Value Or iB Is DBNull.Value Then
                Return iA Is iB
            End If
            If TypeOf iA Is String Or TypeOf iB Is String Then
                Return Convert.ToString(iA, CultureInfo.InvariantCulture) = Convert.ToString(iB, CultureInfo.InvariantCulture)
            End If
            Return Convert.ToDecimal(iA) = Convert.ToDecimal(iB)
        End Function
    End Class

    ''' <summary>
    ''' TO_CHAR(数値, [書式]): 書式は 9 の数値書式。先頭に符号の 1 桁を取り、'99' で 3 は ' 3' になる。
    ''' 桁があふれると # で埋める。
    ''' </summary>
    Friend Class clsOracleToChar
        Inherits SQLiteFunction

        Public Overrides Function Invoke(ByVal iArgs() As Object) As Object
            If iArgs(0) Is DBNull.Value Then
                Return DBNull.Value
            End If
            If iArgs.Length < 2 Then
                Return Convert.ToString(iArgs(0), CultureInfo.InvariantCulture)
            End If
            Dim wFmt As String = iArgs(1).ToString
            Dim wValue As Decimal = Convert.ToDecimal(iArgs(0), CultureInfo.InvariantCulture)
            Dim wText As String = Math.Abs(wValue).ToString("F0", CultureInfo.InvariantCulture)
            ' Only the length of the format is used here, unlike Oracle, which also honours
            ' elements such as 0, D or FM: TO_CHAR(5, '00') gives ' 05' in Oracle but '  5' here.
            If wText.Length > wFmt.Length Then
                Return New String("#"c, wFmt.Length + 1)
            End If
            Return (If(wValue < 0, "-", "") & wText).PadLeft(wFmt.Length + 1)
        End Function
    End Class
End Namespace
