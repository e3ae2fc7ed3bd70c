' Declares clsSubInfo; its fields and methods come from its partial declaration.
Imports System.Data.OleDb

Public Class clsSubInfo
End Class
