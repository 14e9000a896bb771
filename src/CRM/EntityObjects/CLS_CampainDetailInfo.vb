' Links one campaign to one company by their integer ids. FieldName gives the matching column
' names.
Namespace CRM.EntityObjects

    Public Class CLS_CampainDetailInfo

        Public Property Id As Integer
        Public Property CampainIdId As Integer 'Integer
        Public Property CompanyId As Integer 'Integer

        Public Class FieldName
            Public Const IdField As String = "num_doc"
            ''' <summary>
            ''' The column for CampainIdId is named CampainId.
            ''' </summary>
            Public Const Campain As String = "CampainId"
            Public Const Company As String = "CompanyId"
        End Class

    End Class


End Namespace
