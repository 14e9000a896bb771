' Stand-in for the maker's LORVAVEX.PROCNASA.DataAccess, which can't be had here: runs the SQL it is given
' through System.Data.SqlClient on the connection string it is given (SQL first, then the connection string).
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class SqlHelper
        Public Shared Function ExecuteScalar(sql As String, connectionString As String) As Object
            Using cn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, cn)
                cn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Shared Function ExecuteNonQuery(sql As String, connectionString As String) As Integer
            Using cn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, cn)
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Shared Function ExecuteDatatable(sql As String, connectionString As String) As DataTable
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(sql, connectionString)
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class

    ''' <summary>A SqlDataAdapter over one connection, with update commands built from its SELECT.</summary>
    Public Class CLS_DATA
        Private ReadOnly mConnectionString As String
        Public Property DataAdapter As SqlDataAdapter

        Public Sub New(connectionString As String)
            mConnectionString = connectionString
        End Sub

        Public Sub SetDataAdapter_(sql As String)
            DataAdapter = New SqlDataAdapter(sql, mConnectionString)
            Dim builder As New SqlCommandBuilder(DataAdapter)
        End Sub
    End Class
End Namespace
