' Holds plain data records for program parameters, project variables and schedule activity types.
' Each record is paired with a nested class of string constants that give the database column name
' for each property. The records only store values and run no logic of their own. Most constants
' equal their property names, but a few map to differently named columns.
Namespace eBook.EntityObjects.InternalBooks

    ''' <summary>
    ''' The string properties here have no initializer, so they stay Nothing until set, unlike the
    ''' ones in CLS_ProjectVariableInfo.
    ''' </summary>
    Public Class CLS_ProgramParametersInfo

        Public Property Id As Int32
        Public Property ProcedureId As Int32
        Public Property Type As String
        Public Property Name As String
        Public Property Description As String
        Public Property FieldType As String
        Public Property Comparator As String
        Public Property DefaultValue As String
        Public Property EnvironmentVariable As Int32
        Public Property IdHelp As Int32
        Public Property Mandatory As Boolean
        Public Property Read_Only As Boolean

        ''' <summary>
        ''' There is one constant per property. Id maps to the column NUM_DOC and Read_Only maps to
        ''' ReadOnly, and each other constant repeats its property name.
        ''' </summary>
        Public Class DataBaseFieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const FieldType As String = "FieldType"
            Public Const Comparator As String = "Comparator"
            Public Const DefaultValue As String = "DefaultValue"
            Public Const ProcedureId As String = "ProcedureId"
            Public Const Type As String = "Type"
            Public Const EnvironmentVariable As String = "EnvironmentVariable"
            Public Const IdHelp As String = "IdHelp"
            Public Const Mandatory As String = "Mandatory"
            Public Const Read_Only As String = "ReadOnly"
        End Class

    End Class

    ''' <summary>
    ''' The string properties start as String.Empty, so reading an unset one gives an empty string
    ''' rather than Nothing. NumeroValue starts at 0 and FechaValue at the default Date value.
    ''' </summary>
    Public Class CLS_ProjectVariableInfo

        Public Property Id As Int32
        Public Property ProgramName As String = String.Empty
        Public Property SectionName As String = String.Empty
        Public Property VariableName As String = String.Empty
        Public Property VariableType As String = String.Empty
        Public Property ValueType As String = String.Empty
        Public Property ClaveValue As String = String.Empty
        Public Property TextoValue As String = String.Empty
        Public Property NumeroValue As Double
        ''' <summary>
        ''' This public field stores FechaValue, so assigning either the field or the property
        ''' changes the same value.
        ''' </summary>
        Public m_FechaValue As Date

        Public Property FechaValue() As Date
            Get
                Return m_FechaValue
            End Get
            Set(ByVal Value As Date)
                m_FechaValue = Value
            End Set
        End Property

        ''' <summary>
        ''' This public field stores FileValue. Unlike the other string values in this class it has
        ''' no initializer, so it starts as Nothing.
        ''' </summary>
        Public m_FileValue As String
        Public Property FileValue() As String
            Get
                Return m_FileValue
            End Get
            Set(ByVal Value As String)
                m_FileValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Id maps to Num_doc, which differs in case from the NUM_DOC used for Id in the other two
        ''' classes. Every other constant equals its property name.
        ''' </summary>
        Public Class DBFieldName

            Public Const Id As String = "Num_doc"
            Public Const ProgramName As String = "ProgramName"
            Public Const SectionName As String = "SectionName"
            Public Const VariableName As String = "VariableName"
            Public Const VariableType As String = "VariableType"
            Public Const ValueType As String = "ValueType"
            Public Const ClaveValue As String = "ClaveValue"
            Public Const TextoValue As String = "TextoValue"
            Public Const NumeroValue As String = "NumeroValue"
            Public Const FechaValue As String = "FechaValue"
            Public Const FileValue As String = "FileValue"

        End Class

    End Class

    Public Class CLS_ScheduleActivityTypeInfo

        Public Property Id As Int32
        Public Property Name As String = String.Empty

        ''' <summary>
        ''' Name maps to the column DescrTipo, not to a column called Name.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Name As String = "DescrTipo"
        End Class

    End Class

End Namespace
