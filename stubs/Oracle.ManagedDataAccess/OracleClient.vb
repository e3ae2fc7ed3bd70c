' Oracle.ManagedDataAccess の代替（スタンドイン）: コンパイル用の最小の型（実装は後続で追加）
Imports System.Data
Namespace Global.Oracle.ManagedDataAccess.Client
    Public Class OracleConnection
        Implements IDisposable
        Public Property ConnectionString As String
        Public Sub Open()
        End Sub
        Public Sub Close()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
    Public Class OracleParameterCollection
        Public Function Add(name As String, value As Object) As Object
            Return Nothing
        End Function
    End Class
    Public Class OracleCommand
        Implements IDisposable
        Public Property Connection As OracleConnection
        Public Property CommandText As String
        Public Property BindByName As Boolean
        Public Property InitialLONGFetchSize As Integer
        Public ReadOnly Property Parameters As New OracleParameterCollection
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
    Public Class OracleDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OracleCommand
        Public Function Fill(dt As DataTable) As Integer
            Return 0
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
