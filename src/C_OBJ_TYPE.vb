''' <summary>
''' Names the kinds of database objects as uppercase strings. Each synonym kind is its base text
''' followed by " SYN", so TABLE becomes "TABLE SYN". Some values contain spaces, so match them as
''' whole strings.
''' </summary>
Public Class C_OBJ_TYPE
    ' 20240514 Add 汎用リストの意味
    Public Const Common As String = "COMMON"
    Public Const Table As String = "TABLE"
    Public Const View As String = "VIEW"
    Public Const TableS As String = "TABLE SYN"
    Public Const ViewS As String = "VIEW SYN"
    ' 20231201 add
    Public Const MView As String = "MVIEW"
    Public Const MViewS As String = "MVIEW SYN"
    Public Const Index As String = "INDEX"
    ' 20240829
    Public Const ForeignKey As String = "FK"
    Public Const Trigger As String = "TRIGGER"
    Public Const Func As String = "FUNCTION"
    Public Const Proc As String = "PROCEDURE"
    Public Const Package As String = "PACKAGE"
    Public Const PackageBody As String = "PACKAGE BODY"
    Public Const Seq As String = "SEQUENCE"
End Class
