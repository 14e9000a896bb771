Namespace eBook
    ''' <summary>Constants that the eBook classes share.</summary>
    Public Module ModConstantes
        Public Const LINEBREAK As String = vbCrLf

        ''' <summary>The licence serial that unlocks the spreadsheet options: none is valid here.</summary>
        Public ReadOnly ExcelOptLicenseSerie As String = Nothing

        ''' <summary>The reserved field names, as the list of CLS_CamposReservadosxx holds them.</summary>
        Public ReadOnly Property ReservedNames As String()
            Get
                Using lista As New CLS_CamposReservadosxx
                    Return lista.lstCamposReservados.Items.Cast(Of String).ToArray()
                End Using
            End Get
        End Property
    End Module

    ''' <summary>Field types of a saved filter row, as CTRL_FILTRO.tipoCampo holds them, upper-cased.</summary>
    Public NotInheritable Class cte_enumTipoDato
        Public Const fecha As String = "SYSTEM.DATETIME"
        Public Const texto As String = "SYSTEM.STRING"
        Public Const numeros As String = "SYSTEM.INT16"
    End Class

    ''' <summary>Operators of a filter row that take a range rather than one value.</summary>
    Public NotInheritable Class cte_enumTipoSeleccion
        Public Const between As String = "BETWEEN"
    End Class
End Namespace
