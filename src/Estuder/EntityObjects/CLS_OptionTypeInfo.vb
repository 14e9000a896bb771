Namespace Estuder.EntityObjects

    ''' <summary>
    ''' Esquema del modelo de objeto de las opciones de menu
    ''' </summary>
    Public Class CLS_OptionTypeInfo

#Region "Definicion enumeracion de campos de la tabla"
        ''' <summary>
        ''' Constantes con los nombre de los campos de la tabla
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "Id"
            ''' <summary>
            ''' The "tipo02" column maps to OptionType and "icon02" to Icon. Here Icon is a path
            ''' string, not a byte array.
            ''' </summary>
            Public Const Name As String = "tipo02"
            Public Const Path As String = "ruta02"
            Public Const IconPath As String = "icon02"
        End Class
#End Region

        Public Property Id As Integer
        Public Property OptionType As String = String.Empty
        Public Property Path As String = String.Empty
        Public Property Icon As String = String.Empty

        ''' <summary>
        ''' Lista de los Tipos de Elementos de Minetra
        ''' </summary>
        Public Enum eMinetraElement
            ''' <summary>
            ''' Members take implicit values from 0 (None = 0, Book = 1 ... ListaDeTareas = 8).
            ''' Adding or reordering members renumbers the members after them.
            ''' </summary>
            None
            Book
            Vista
            Reporte
            CuboDeDatos
            Subconjunto
            Integrador
            Procedimiento
            ListaDeTareas
        End Enum

    End Class
End Namespace
