' Carries one per-project permission record for the holder named by Iniciales, with a numeric
' level and a replicated flag. The nested FieldName class gives the matching column names.
Namespace CORP.EntityObjects

    Public Class CLS_ProjectPermission_Info

        Public Property Id As Integer
        Public Property ProjectKey As String
        Public Property Iniciales As String
        Public Property Permit As Boolean
        Public Property License As String
        Public Property Nivel As Integer
        Public Property Replicated As Boolean


        ''' <summary>
        ''' Column names for the properties above. Id is stored under NUM_DOC, as in the group
        ''' permission record.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const ProjectKey As String = "PROJECTKEY"
            Public Const Iniciales As String = "INICIALES"
            Public Const Permit As String = "PERMIT"
            Public Const License As String = "LICENSE"
            Public Const Nivel As String = "NIVEL"
            Public Const Replicated As String = "REPLICATED"
        End Class

    End Class


End Namespace
