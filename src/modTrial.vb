' Two routines drive Excel through COM interop, each starting its own Excel instance and reporting
' the outcome with a message box and a True or False result. fncTrial opens a workbook, imports an
' XML file through the workbook's XML map named tblinfo and saves the result under a second file
' name. getExcel1 opens another workbook and walks every worksheet, finding the last filled row in
' column C and then fetching each column-B cell from row 3 down to that row. Each routine releases
' every COM object it holds and quits Excel on both the normal path and the Err_Trap path.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Module modTrial

    Public Function fncTrial() As Boolean

        On Error GoTo Err_Trap

        Dim appXL As Excel.Application = Nothing
        Dim wbXL As Excel.Workbook = Nothing
        Dim wbsXL As Excel.Workbooks = Nothing
        Dim wbs As Object = Nothing

        appXL = New Excel.Application

        wbXL = appXL.Workbooks.Open("D:\zzHome\Programming\DatabaseDefine\90.other\XMLSchema.xlsx")

        ' If the workbook has no map called tblinfo, the error sends control to Err_Trap before
        ' any file is written.
        wbs = wbXL.XmlMaps.Item("tblinfo")

        wbs.Import(Url:="D:\zzHome\Programming\DatabaseDefine\90.other\M0002.xml")

        Dim csXL2 As String = "D:\zzHome\Programming\DatabaseDefine\90.other\XMLSchema2.xlsx"
        ' The old output is deleted first so that SaveAs never meets an existing file of that
        ' name.
        If IO.File.Exists(csXL2) Then
            IO.File.Delete(csXL2)
        End If

        wbXL.SaveAs(csXL2)
        wbXL.Close()

        ' Collecting twice around WaitForPendingFinalizers clears any temporary COM wrappers
        ' before Excel is told to quit.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        appXL.Quit()

        ' The map is released first, then the workbook, then the application, so inner objects go
        ' before the objects that own them.
        Runtime.InteropServices.Marshal.FinalReleaseComObject(wbs)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(wbXL)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(appXL)

        wbs = Nothing
        wbXL = Nothing
        appXL = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        MsgBox("OK")

        Return True

Err_Trap:
        ' Only the references assigned before the failure are released. The workbook is closed
        ' unsaved and Excel is quit first, so no hidden Excel process is left.
        If wbs IsNot Nothing Then
            Runtime.InteropServices.Marshal.FinalReleaseComObject(wbs)
        End If
        If wbXL IsNot Nothing Then
            wbXL.Close(False)
            Runtime.InteropServices.Marshal.FinalReleaseComObject(wbXL)
        End If
        If appXL IsNot Nothing Then
            appXL.Quit()
            Runtime.InteropServices.Marshal.FinalReleaseComObject(appXL)
        End If

        wbs = Nothing
        wbXL = Nothing
        appXL = Nothing

        MsgBox("ERROR : " & Err.Number.ToString & ", " & Err.Description)
        Return False

    End Function

    Public Function getExcel1() As Boolean
        On Error GoTo Err_Trap

        Dim appXL As Excel.Application = New Excel.Application
        Dim wbsXL As Excel.Workbooks = appXL.Workbooks
        Dim wbXL As Excel.Workbook = wbsXL.Open("D:\zzHome\Programming\DatabaseDefine\gitwork\DatabaseDefine\src\DatabaseDefine\bin\Debug\excel\DatabaseDefine.xlsx")
        Dim wss As Object = wbXL.Worksheets

        Dim objRg As Excel.Range
        Dim ws As Excel.Worksheet
        Dim objRg2 As Object, objLD As Object
        Dim objRgSub As Object
        Dim lgRow As Long
        Dim lgIdx As Long
        For Each ws In wss
            objRg = ws.Rows
            ' Rows.Count gives the sheet's last row number, so this is the bottom cell of column
            ' C. For example, with data in C3:C20, End(xlUp) from there stops at C20 and lgRow
            ' becomes 20.
            objRg2 = ws.Cells(objRg.Count, 3)
            objLD = ws.Range(objRg2.Address(False, False))
            lgRow = objLD.[End](Excel.XlDirection.xlUp).Row

            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objRg)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objRg2)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objLD)

            objRg = Nothing
            objRg2 = Nothing
            objLD = Nothing

            ' Rows 1 and 2 are skipped. If column C's last filled row is above 3, the loop runs
            ' zero times.
            For lgIdx = 3 To lgRow
                objRg2 = ws.Cells(lgIdx, 2)

                ' Each cell wrapper is released in the same pass, so long sheets do not pile up
                ' COM references.
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objRg2)

                objRg2 = Nothing
            Next

            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ws)

            ws = Nothing
        Next

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wss)
        wss = Nothing

        wbXL.Close()

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wbXL)
        wbXL = Nothing

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wbsXL)
        wbsXL = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ' Quit comes only after the workbook and its Workbooks collection are released, so no
        ' reference keeps the Excel process alive.
        appXL.Quit()

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(appXL)

        appXL = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()

        MsgBox("OK")

        Return True

Err_Trap:
        ' ブックを保存せずに閉じ、Excel を終了してから解放する
        If wbXL IsNot Nothing Then
            wbXL.Close(False)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wbXL)
        End If
        If appXL IsNot Nothing Then
            appXL.Quit()
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(appXL)
        End If
        MsgBox("ERROR : " & Err.Number.ToString & ", " & Err.Description)
        Return False
    End Function


End Module
