' Stand-in for the maker's LORVAVEX.PROCNASA.Funciones helpers, which can't be had here: the members this
' library calls.
Namespace LORVAVEX.PROCNASA
    Public Module Funciones
        ''' <summary>Encodes a stored credential so that it is not kept as plain text (Base64 of its UTF-8 bytes).</summary>
        Public Function Codifica_(ByVal s As String) As String
            Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(s))
        End Function

        ''' <summary>Doubles single quotes so that a value can stand inside a SQL literal.</summary>
        Public Function sqlEscape(ByVal s As String) As String
            If s Is Nothing Then Return String.Empty
            Return s.Replace("'", "''")
        End Function

        ''' <summary>Makes a file path usable: backslashes become the platform's separator and the folder exists.</summary>
        Public Function mod_path_(ByVal path As String) As String
            Dim p = path.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Dim dir = IO.Path.GetDirectoryName(p)
            If Not String.IsNullOrEmpty(dir) Then IO.Directory.CreateDirectory(dir)
            Return p
        End Function

        ''' <summary>The F4 help list: shows the rows of dt in a modal list and returns the row picked, or Nothing.</summary>
        Public Function ayudaF4x_(dt As DataTable, filter As String, title As String, keyField As String, descField As String,
                                  p6 As String, p7 As String, p8 As String, p9 As String, p10 As String, p11 As String) As DataRow
            Using frm As New Form With {.Text = title, .Width = 400, .Height = 300, .StartPosition = FormStartPosition.CenterScreen}
                Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                   .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .DataSource = dt}
                Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                frm.Controls.Add(grid)
                frm.Controls.Add(ok)
                frm.AcceptButton = ok
                If frm.ShowDialog() <> DialogResult.OK OrElse grid.CurrentRow Is Nothing Then Return Nothing
                Return CType(grid.CurrentRow.DataBoundItem, DataRowView).Row
            End Using
        End Function
    End Module
End Namespace
