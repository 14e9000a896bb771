' Carries one record pairing a project code with a group code, a permit flag and a license. The
' nested FieldName class gives the column name for each property.
Namespace CORP.EntityObjects

    Public Class CLS_ProjectGroupPermission_Info
    
        Public Property Id As Integer
        Public Property ProjectCode As String
        Public Property GroupCode As String
        Public Property Permit As Boolean
        Public Property License As String


        ''' <summary>
        ''' Column names keyed by property name. Id maps to NUM_DOC, not to a column named Id.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const ProjectCode As String = "PROJECT_CODE"
            Public Const GroupCode As String = "GROUP_CODE"
            Public Const Permit As String = "PERMIT"
            Public Const License As String = "LICENSE"
        End Class

    End Class


End Namespace
