' Signatures only, no behaviour.
Imports System.Collections
Namespace Global.Microsoft.Office.Interop.Excel
    Public Enum XlFileFormat
        xlOpenXMLWorkbook = 51
    End Enum
    Public Enum XlDirection
        xlUp = -4162
    End Enum
    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
    End Enum
    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum
    Public Class Application
        Public ReadOnly Property Workbooks As Workbooks
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Property DisplayAlerts As Boolean
        Public Sub Quit()
        End Sub
    End Class
    Public Class Workbooks
        Public Function Open(Filename As String) As Workbook
            Throw New NotImplementedException()
        End Function
        Public Function Add() As Workbook
            Throw New NotImplementedException()
        End Function
        Public Sub Close()
        End Sub
    End Class
    Public Class Workbook
        Public ReadOnly Property Worksheets As Sheets
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property XmlMaps As XmlMaps
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub SaveAs(Filename As Object, Optional FileFormat As Object = Nothing, Optional AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
        End Sub
        Public Sub Close(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class
    Public Class Sheets
        Implements IEnumerable
        Public ReadOnly Property Count As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class
    Public Class Worksheet
        Public Property Name As String
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
        End Sub
        Public Sub Delete()
        End Sub
        Public Sub Activate()
        End Sub
    End Class
    Public Class Range
        Public Property Value As Object
        Public ReadOnly Property Text As Object
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Row As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Font As Font
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property EntireRow As Range
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing) As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Function Find(What As Object) As Range
            Throw New NotImplementedException()
        End Function
        Public Sub Delete()
        End Sub
        Public Sub Insert()
        End Sub
    End Class
    Public Class Font
        Public Property Size As Object
        Public Property Underline As Object
    End Class
    Public Class Interior
        Public Property ColorIndex As Object
    End Class
    Public Class Hyperlinks
        Public Function Add(Anchor As Object, Address As String, Optional SubAddress As Object = Nothing, Optional ScreenTip As Object = Nothing, Optional TextToDisplay As Object = Nothing) As Object
            Throw New NotImplementedException()
        End Function
    End Class
    Public Class XmlMaps
        Default Public ReadOnly Property Item(Index As Object) As XmlMap
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class
    Public Class XmlMap
        Public Property AdjustColumnWidth As Boolean
        Public Function ImportXml(XmlData As String, Optional Overwrite As Object = Nothing) As Integer
            Throw New NotImplementedException()
        End Function
        Public Function Import(Url As String, Optional Overwrite As Object = Nothing) As Integer
            Throw New NotImplementedException()
        End Function
        Public Sub Delete()
        End Sub
    End Class
End Namespace
