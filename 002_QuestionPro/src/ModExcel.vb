''' <summary>
''' Reads the text of every worksheet in an Excel workbook through COM interop and then releases the
''' COM objects. ExcelImport opens the file read-only and walks each sheet row by row, calling
''' ExcelImportCell once per column. A sheet ends at the first row whose first cell is empty.
''' ExcelReleaseObject frees each sheet and, in the Finally block, the application and workbook.
''' </summary>
Public Module ModExcel
    Public Sub ExcelReleaseObject(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Public Function ExcelImportCell(xlWordSheet As Microsoft.Office.Interop.Excel.Worksheet, Rowx As Integer, Colx As Integer) As String
        Dim Txt As String = String.Empty
        ' A column below 1, or an empty cell, gives an empty string.
        If Colx > 0 Then
            If xlWordSheet.Cells(Rowx, Colx).value IsNot Nothing Then
                Txt = xlWordSheet.Cells(Rowx, Colx).value.ToString.Trim
            End If
        End If
        Return Txt
    End Function

    Public Function ExcelImport(File As String, Cols As Integer) As List(Of String())
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim Rowx As Integer = 1, Txt() As String, LstTxt As New List(Of String())
        'Excel Type
        Dim xlApp As New Microsoft.Office.Interop.Excel.Application
        'File Type
        Dim xlWorkBook As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Try
        xlWorkBook = xlApp.Workbooks.Open(File, True, True)
        'Loop on Sheets.
        For Each xlSheet In xlWorkBook.Worksheets
            Rowx = 1
            While True
                ' Each row needs a fresh array because the list keeps references to the arrays.
                ReDim Txt(Cols - 1)
                For Colx As Integer = 1 To Cols
                    Txt(Colx - 1) = ExcelImportCell(xlSheet, Rowx, Colx)
                    ' With Cols=3, a row with a blank column 1 ends the sheet and is not added,
                    ' even if columns 2 and 3 hold values.
                    If Colx = 1 And Txt(Colx - 1) = "" Then Exit While
                Next
                LstTxt.Add(Txt)
                Rowx += 1
            End While
            ExcelReleaseObject(xlSheet)
        Next
        Finally
        ' The workbook is closed without saving.
        If xlWorkBook IsNot Nothing Then xlWorkBook.Close(False)
        xlApp.Quit()
        ExcelReleaseObject(xlApp)
        If xlWorkBook IsNot Nothing Then ExcelReleaseObject(xlWorkBook)
        End Try
        Return LstTxt
    End Function
End Module
