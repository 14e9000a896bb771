' Stand-in for the maker's CloushCA.CLS_TAB_EST, which can't be had here: the definition of one help table
' ("tabla de estructura"), read by its id from TAB_EST (the columns CLS_TabEstInfo.FieldName names), and its
' F4 help list.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA

Namespace CloushCA
    Public Class CLS_TAB_EST
        Public Property TABNOM As String = ""
        Public Property DESCRIP As String = ""
        Public Property CAMPO1 As String = ""
        Public Property CAMPO2 As String = ""
        Public Property CAMPO3 As String = ""
        Public Property CAMPO4 As String = ""

        ''' <summary>Reads help table id; an id with no row leaves every name empty.</summary>
        Public Sub New(ByVal id As Integer)
            Using cn As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK),
                  cmd As New SqlCommand("SELECT TabNom, Descrip, Campo1, Campo2, Campo3, Campo4 FROM TAB_EST WHERE Tab_id = @id", cn)
                cmd.Parameters.AddWithValue("@id", id)
                cn.Open()
                Using rd = cmd.ExecuteReader()
                    If rd.Read() Then
                        TABNOM = rd("TabNom").ToString.Trim
                        DESCRIP = rd("Descrip").ToString.Trim
                        CAMPO1 = rd("Campo1").ToString.Trim
                        CAMPO2 = rd("Campo2").ToString.Trim
                        CAMPO3 = rd("Campo3").ToString.Trim
                        CAMPO4 = rd("Campo4").ToString.Trim
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>Shows the help table's rows (its CAMPO1..4 columns) in the F4 list: the row picked, or Nothing.</summary>
        Public Function showSimpleHelp() As DataRow
            If TABNOM = "" OrElse CAMPO1 = "" Then Return Nothing
            Dim campos = String.Join(", ", {CAMPO1, CAMPO2, CAMPO3, CAMPO4}.Where(Function(c) c <> ""))
            Dim dt = DataAccess.SqlHelper.ExecuteDatatable("SELECT " & campos & " FROM " & TABNOM, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Return Funciones.ayudaF4x_(dt, String.Empty, DESCRIP, CAMPO1, CAMPO2, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
        End Function
    End Class
End Namespace
