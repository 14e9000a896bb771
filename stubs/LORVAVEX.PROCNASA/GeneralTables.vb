' Stand-in for the maker's LORVAVEX.PROCNASA.Data.GeneralTables, which can't be had here: the typed table
' that describes a table's layout, one row per column.
Namespace LORVAVEX.PROCNASA.Data.GeneralTables
    Public Class DatabaseSchemaDataTable
        Inherits DataTable

        Public Sub New()
            Columns.Add("FieldName", GetType(String))
            Columns.Add("SQLTypeName", GetType(String))
            Columns.Add("DefaultValue", GetType(String))
            Columns.Add("AllowNull", GetType(Boolean))
            Columns.Add("IsIdentity", GetType(Boolean))
            Columns.Add("InitializeQuery", GetType(String))
            Columns.Add("Optional", GetType(Boolean)).DefaultValue = False
        End Sub

        Public Shadows Function NewRow() As DatabaseSchemaRow
            Return CType(MyBase.NewRow(), DatabaseSchemaRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New DatabaseSchemaRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(DatabaseSchemaRow)
        End Function
    End Class

    Public Class DatabaseSchemaRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property FieldName As String
            Get
                Return Me("FieldName")
            End Get
            Set(value As String)
                Me("FieldName") = value
            End Set
        End Property
        Public Property SQLTypeName As String
            Get
                Return Me("SQLTypeName")
            End Get
            Set(value As String)
                Me("SQLTypeName") = value
            End Set
        End Property
        Public Property DefaultValue As String
            Get
                Return Me("DefaultValue")
            End Get
            Set(value As String)
                Me("DefaultValue") = value
            End Set
        End Property
        Public Property AllowNull As Boolean
            Get
                Return Me("AllowNull")
            End Get
            Set(value As Boolean)
                Me("AllowNull") = value
            End Set
        End Property
        Public Property IsIdentity As Boolean
            Get
                Return Me("IsIdentity")
            End Get
            Set(value As Boolean)
                Me("IsIdentity") = value
            End Set
        End Property
        Public Property InitializeQuery As String
            Get
                Return Me("InitializeQuery")
            End Get
            Set(value As String)
                Me("InitializeQuery") = value
            End Set
        End Property
        Public Property [Optional] As Boolean
            Get
                Return Me("Optional")
            End Get
            Set(value As Boolean)
                Me("Optional") = value
            End Set
        End Property
    End Class
End Namespace
