' Stand-in for the maker's LORVAVEX.COMUN constants, which can't be had here: the values this library reads.
Namespace LORVAVEX
    Public Module COMUN
        ' No CFDI account is known here: the defaults stay empty until the calling program sets them.
        Public Const k_CFDIeUserName As String = ""
        Public Const k_CFDIePassword As String = ""
        Public Const k_NombreImportedDirectory As String = "Imported"
        Public Const k_SeriePagDefault As String = "PAG"
    End Module
End Namespace
