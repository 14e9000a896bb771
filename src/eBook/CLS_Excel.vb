Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace eBook
    ''' <summary>Spreadsheet (.xlsx) files written from DataTables, through NPOI.</summary>
    Public NotInheritable Class CLS_Excel
        ''' <summary>
        ''' Writes the table to the .xlsx file at path (".xlsx" is added when the path lacks it): one header row
        ''' of column names, then one row per data row; numbers, dates and booleans keep their type.
        ''' Returns the number of data rows written, or -1 when the file could not be written.
        ''' </summary>
        Public Shared Function Save2ExcelFile(ByVal table As DataTable, ByVal path As String) As Integer
            Try
                If Not path.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then path &= ".xlsx"
                Dim libro As New XSSFWorkbook()
                Dim hoja As ISheet = libro.CreateSheet(WorkbookUtil.CreateSafeSheetName(If(String.IsNullOrEmpty(table.TableName), "Hoja1", table.TableName)))
                Dim estiloFecha As ICellStyle = libro.CreateCellStyle()
                estiloFecha.DataFormat = libro.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss")
                Dim fila As IRow = hoja.CreateRow(0)
                For c As Integer = 0 To table.Columns.Count - 1
                    fila.CreateCell(c).SetCellValue(table.Columns(c).ColumnName)
                Next
                For r As Integer = 0 To table.Rows.Count - 1
                    fila = hoja.CreateRow(r + 1)
                    For c As Integer = 0 To table.Columns.Count - 1
                        Dim valor As Object = table.Rows(r)(c)
                        If IsDBNull(valor) OrElse valor Is Nothing Then Continue For
                        Dim celda As ICell = fila.CreateCell(c)
                        Select Case Type.GetTypeCode(valor.GetType())
                            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                celda.SetCellValue(Convert.ToDouble(valor))
                            Case TypeCode.DateTime
                                celda.SetCellValue(CDate(valor))
                                celda.CellStyle = estiloFecha
                            Case TypeCode.Boolean
                                celda.SetCellValue(CBool(valor))
                            Case Else
                                celda.SetCellValue(valor.ToString())
                        End Select
                    Next
                Next
                Using archivo As New IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.Write)
                    libro.Write(archivo)
                End Using
                Return table.Rows.Count
            Catch ex As Exception
                MessageBox.Show("Error al guardar el archivo de Excel " & path & " : " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End Try
        End Function
    End Class
End Namespace
