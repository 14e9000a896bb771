' A plain record of a table-like entry, with a code, description, table name, six numbered field
' and header strings, two integer ids and a status, plus a nested FieldName class that gives each
' property a string constant under the same member name.
Namespace eBook.EntityObjects
    Public Class CLS_TabEstInfo

#Region "Enums"

        ''' <summary>
        ''' No explicit values are set, so Inactive is 0 and Active is 1.
        ''' </summary>
        Public Enum eStatus
            Inactive
            Active
        End Enum

#End Region

#Region "Propiedades"

        Public Property Id As Integer

        Public Property Code As String


        Public Property Description As String

        Public Property TableName As String

        ''' <summary>
        ''' The class does not tie FieldN to HeaderN.
        ''' </summary>
        Public Property Field1 As String
        Public Property Field2 As String

        Public Property Field3 As String

        Public Property Field4 As String

        Public Property Field5 As String

        Public Property Field6 As String

        Public Property Header1 As String

        Public Property Header2 As String

        Public Property Header3 As String

        Public Property Header4 As String

        Public Property Header5 As String

        Public Property Header6 As String

        ''' <summary>
        ''' MultipleBookId and FilterId default to 0 when unset.
        ''' </summary>
        Public Property MultipleBookId As Integer

        Public Property FilterId As Integer
        ''' <summary>
        ''' Status starts as Active on construction, while every string property starts as Nothing.
        ''' </summary>
        Public Property Status As eStatus = eStatus.Active

#End Region

#Region "FieldNames"

        ''' <summary>
        ''' Most constant values differ from their property names (Id is "Tab_id"), so look up by
        ''' these constants, never by property name.
        ''' </summary>
        Class FieldName
            Public Const Id As String = "Tab_id"
            Public Const Code As String = "Clave"
            Public Const Description As String = "Descrip"
            Public Const TableName As String = "TabNom"

            Public Const Field1 As String = "Campo1"
            Public Const Field2 As String = "Campo2"
            Public Const Field3 As String = "Campo3"
            Public Const Field4 As String = "Campo4"
            Public Const Field5 As String = "Campo5"
            Public Const Field6 As String = "Campo6"

            Public Const Header1 As String = "Header1"
            Public Const Header2 As String = "Header2"
            Public Const Header3 As String = "Header3"
            Public Const Header4 As String = "Header4"
            Public Const Header5 As String = "Header5"
            Public Const Header6 As String = "Header6"

            Public Const MultipleBookId As String = "BLQMulti"
            Public Const FilterId As String = "FilterId"
            Public Const Status As String = "Estatus"
        End Class

#End Region
    End Class
End Namespace
