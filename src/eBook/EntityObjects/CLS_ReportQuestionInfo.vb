' Holds one filter prompt (a "question") for a report, with a nested class of constant field
' names. ReportId pairs with "ID_CONF" and links each question to a report's Id. The class has
' only properties, with no behaviour.
Namespace eBook.EntityObjects

    Public Class CLS_ReportQuestionInfo

#Region " Names "

        Public Class FieldsNames
            Public Const Id As String = "ID"
            ''' <summary>
            ''' This differs only in case from the property FilterName.
            ''' </summary>
            Public Const FilterNAme As String = "VARIABLE"
            ''' <summary>
            ''' This constant is named Description, but it pairs with the property FilterPrompt.
            ''' </summary>
            Public Const Description As String = "DESCRIPCION"
            Public Const FieldType As String = "TIPO_DATO"
            Public Const FieldTable As String = "TABLADATO"
            Public Const FieldName As String = "CAMPO"
            ''' <summary>
            ''' The brackets are needed because Operator is a reserved word; the matching property
            ''' is CompareOperator.
            ''' </summary>
            Public Const [Operator] As String = "COMPARATIVO"
            Public Const DefaultValue As String = "DEFVALUE"
            Public Const ReportId As String = "ID_CONF"
            Public Const HelpId As String = "HELPID"
            Public Const EnviromentVariable As String = "ENVIRONMENTVARIABLE"
            Public Const Obligatorio As String = "Obligatorio"
            Public Const SoloLectura As String = "SoloLectura"
            Public Const FiltroPadre As String = "FiltroPadre"
            Public Const AyudaMultiple As String = "AyudaMultiple"
        End Class

#End Region

#Region " Attributes "

        Public Property Id As Integer
        Public Property FilterName As String
        Public Property FilterPrompt As String
        Public Property FieldType As String
        Public Property FieldTable As String
        Public Property FieldName As String
        Public Property CompareOperator As String
        Public Property DefaultValue As String
        Public Property ReportId As Integer
        Public Property HelpId As Integer
        ''' <summary>
        ''' This is an Integer, not a name, even though its field is "ENVIRONMENTVARIABLE".
        ''' </summary>
        Public Property EnvironmentVariable As Integer
        Public Property SoloLectura As Boolean
        Public Property Obligatorio As Boolean
        ''' <summary>
        ''' Only this string property starts as String.Empty; the others here start as Nothing.
        ''' </summary>
        Public Property FiltroPadre As String = String.Empty
        Public Property AyudaMultiple As Boolean

#End Region

    End Class
End Namespace
