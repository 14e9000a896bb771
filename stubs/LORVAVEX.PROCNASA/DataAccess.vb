' Stand-in for the maker's LORVAVEX.PROCNASA.DataAccess, which can't be had here: runs the SQL it is given
' through System.Data.SqlClient on the connection string it is given (SQL first, then the connection string).
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class SqlHelper
        Public Shared Function ExecuteScalar(sql As String, connectionString As String) As Object
            Using cn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, cn)
                cn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Lines holding only GO split the script into batches, run in turn, as SQL Server's client
        ''' tools do (the server itself takes no GO); gives the rows affected in all.</summary>
        Public Shared Function ExecuteNonQuery(sql As String, connectionString As String) As Integer
            Dim rows = -1
            Using cn As New SqlConnection(connectionString)
                cn.Open()
                For Each batch In Regex.Split(sql, "^[ \t]*go[ \t\r]*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If batch.Trim() = "" Then Continue For
                    Using cmd As New SqlCommand(batch, cn)
                        Dim n = cmd.ExecuteNonQuery()
                        If n >= 0 Then rows = Math.Max(rows, 0) + n
                    End Using
                Next
            End Using
            Return rows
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
