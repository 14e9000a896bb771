' Uses the library as its callers do: reads the settings, signs in a user, creates a block, loads it back
' and prints its fields and BookType.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA

Module Program
    Sub Main()
        ModFunciones.inicializaConfig()
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "ejemplo", .Iniciales = "EJ", .Nombre = "Usuario de ejemplo"}

        Dim book As New CLS_BLOQUE With {.DES_BLOQ = "Libro de ejemplo " & Now.ToString("HHmmss"), .CVE_DOC = 100, .EXCEL = True, .partialName1 = "MX"}
        Dim id = book.insert()
        Console.WriteLine("insert() -> CVE_BLOQ " & id)

        Dim loaded As New CLS_BLOQUE(id)
        For Each p In GetType(CLS_BLOQUE).GetProperties()
            If p.GetIndexParameters().Length = 0 AndAlso p.PropertyType IsNot GetType(DataTable) AndAlso Not p.Name.StartsWith("sqlCampos") Then
                Console.WriteLine("  {0,-14} {1}", p.Name, p.GetValue(loaded))
            End If
        Next
    End Sub
End Module
