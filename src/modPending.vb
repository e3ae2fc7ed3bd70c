' TODO 一時的なビルド用の仮関数（各担当が正しい場所に実装して、このファイルを削除する）
Module modPending
    Public Function getConnectionExcel(iSettings As TypSettings, ByRef conn As Object, ByRef oVersion As String, ByRef oDBTypeName As String, ByRef oWarnSw As Boolean, iLogPath As String) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Function getAddExcelDefine(iSettings As TypSettings, ByRef excelAddTables As Collection, ByRef warnSw As Boolean, iLogPath As String) As Boolean
        Throw New NotImplementedException()
    End Function
End Module
