' Stand-in for the maker's LORVAVEX.PROCNASA.CONSTANTS, which can't be had here: the table and column names
' of the spreadsheet column settings (BookConfiguration), as the library's own SQL beside their uses names them.
Namespace LORVAVEX.PROCNASA
    Public NotInheritable Class CONSTANTS
        Public NotInheritable Class TABLE_NAME
            Public Const CONF As String = "BookConfiguration"
            ''' <summary>Name of the table inside the DataSet: it must differ from CONF.</summary>
            Public Const CONFIG As String = "BookConfigurationRows"
        End Class

        Public NotInheritable Class COLUMN_NAME
            Public Const BOOK_CODE As String = "bookCode"
            Public Const TEMPLATE_CODE As String = "Templatecode"
            Public Const WORKSHEET_NAME As String = "workSheetName"
            Public Const BOOK_NAME As String = "bookName"
            Public Const LAST_IMPORTED_DATE As String = "lastImportedDate"
            Public Const LAST_FILE_IMPORTED As String = "lastFileImported"
            Public Const INCLUDE_COLUMN As String = "incCol"
            Public Const COLUMN_NAME As String = "colNAme"
            Public Const COLUMN_TYPE As String = "type"
            Public Const KEY_COLUMN As String = "keyCol"
            Public Const ORIGINAL_COLUMN As String = "origCol"
        End Class
    End Class
End Namespace
