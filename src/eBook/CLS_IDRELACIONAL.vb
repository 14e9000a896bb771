' Records and updates rows that link a block key to a document number in the book database, each
' through its own stored procedure. Both shared methods open a fresh connection per call, run one
' non-query and return True on success. On any exception they show a message box and fall through
' to the Boolean default, False. No state is kept between calls.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace eBook
Public Class CLS_IDRELACIONAL

    Public Shared Function GUARDAR_(ByVal CVE_BLOQ As Integer, ByVal NUM_DOC As Integer) As Boolean

        Dim conn As SqlConnection = Nothing
        Dim comm As SqlCommand = Nothing
        Try
            conn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            conn.Open()
            comm = New SqlCommand
            comm.Connection = conn
            ' Allows the procedure up to 99 seconds before the command times out.
            comm.CommandTimeout = 99
            comm.CommandText = "INSERTAR_A_LA_TABLA_IDRELACIONAL"
            comm.CommandType = CommandType.StoredProcedure
            comm.Parameters.AddWithValue("@CVE_BLOQ", CVE_BLOQ)
            comm.Parameters.AddWithValue("@NUM_DOC", NUM_DOC)
            comm.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ' The error is shown and False is returned, so the caller can tell the insert failed.
            MessageBox.Show("1- GUARDAR_ EN TABLA PCIDRELACIONAL: " & ex.Message)
        Finally
            ' conn stays Nothing if its constructor threw, so each cleanup step is guarded; the
            ' command is disposed before the connection it uses.
            If conn IsNot Nothing Then conn.Close()
            If comm IsNot Nothing Then comm.Dispose()
            If conn IsNot Nothing Then conn.Dispose()
        End Try

    End Function
    Public Shared Function ACTUALIZAR_(ByVal CVE_BLOQ As Integer, ByVal NUM_DOC As Integer, ByVal CVE_ENC As Integer) As Boolean

        Dim conn As SqlConnection = Nothing
        Dim comm As SqlCommand = Nothing
        Try
            conn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            conn.Open()
            comm = New SqlCommand
            comm.Connection = conn
            comm.CommandTimeout = 99
            comm.CommandText = "ACTUALIZAR_ID_RELACIONAL"
            comm.CommandType = CommandType.StoredProcedure
            ' The CVE_BLOQ argument is passed under the procedure's @CVE_ENC_DET parameter name.
            comm.Parameters.AddWithValue("@CVE_ENC_DET", CVE_BLOQ)
            comm.Parameters.AddWithValue("@NUM_DOC", NUM_DOC)
            comm.Parameters.AddWithValue("@CVE_ENC", CVE_ENC)
            comm.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            MessageBox.Show("2- CARGAR_DATOS_REQUISICIONES_BLOQUEADAS: " & ex.Message)
        Finally
            If conn IsNot Nothing Then conn.Close()
            If comm IsNot Nothing Then comm.Dispose()
            If conn IsNot Nothing Then conn.Dispose()
        End Try

    End Function
End Class
End Namespace
