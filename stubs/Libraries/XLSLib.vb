' Stand-in for the maker's library XLSLib, which is not to be had: Write_Excel writes a table as an
' Excel workbook (.xls) through the package NPOI.
Imports System.IO
Imports NPOI.HSSF.UserModel

Namespace XLSLib

    Public Class clsXLSLib

        ''' <summary>
        ''' Writes one sheet: a header row of the column names, then a row for each data row.
        ''' </summary>
        Public Sub Write_Excel(ByVal file As String, ByVal table As DataTable)
            Dim book As New HSSFWorkbook
            Dim sheet = book.CreateSheet("Daten")
            Dim header = sheet.CreateRow(0)
            For col As Integer = 0 To table.Columns.Count - 1
                header.CreateCell(col).SetCellValue(table.Columns(col).ColumnName)
            Next
            For row As Integer = 0 To table.Rows.Count - 1
                Dim line = sheet.CreateRow(row + 1)
                For col As Integer = 0 To table.Columns.Count - 1
                    line.CreateCell(col).SetCellValue(table.Rows(row)(col).ToString())
                Next
            Next
            Using stream As New FileStream(file, FileMode.Create)
                book.Write(stream)
            End Using
        End Sub

    End Class

End Namespace
