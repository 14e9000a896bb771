Namespace Estuder.EntityObjects

    ''' <summary>
    ''' Esquema del modelo de objeto de las opciones de menu
    ''' </summary>
    Public Class CLS_MenuOptionInfo

#Region "Definicion enumeracion de campos de la tabla"
        ''' <summary>
        ''' Constantes con los nombre de los campos de la tabla
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' Property names do not always match their column names: MenuId is stored in
            ''' "IdPadre01", the "Tipo01" column holds ItemType and "archivo01" holds FileFullPath.
            ''' Map by these constants.
            ''' </summary>
            Public Const Id As String = "Id"
            Public Const MenuId As String = "IdPadre01"
            Public Const TypeId As String = "Tipo01"
            Public Const ShortDescription As String = "DescCt01"
            Public Const LongDescription As String = "DescLg01"
            Public Const Parameters As String = "Param01"
            Public Const UrlDocumentation As String = "UrlDocumentation"
            Public Const FileFullPath As String = "archivo01"
            Public Const ProgramCode As String = "ProgramCode"
        End Class
#End Region

        ''' <summary>
        ''' Text properties start as String.Empty, so a new record never holds Nothing in them.
        ''' Icon, FileData and ProgramCode have no initializer and start as Nothing.
        ''' </summary>
        Public Property Id As Integer
        Public Property MenuId As Integer
        Public Property ItemType As Integer
        Public Property FileFullPath As String = String.Empty
        Public Property ShortDescription As String = String.Empty
        Public Property LongDescription As String = String.Empty
        Public Property Parameters As String = String.Empty
        ''' <summary>
        ''' FieldName lists no column for Icon.
        ''' </summary>
        Public Property Icon As Byte()
        ''' <summary>
        ''' Informacion de auditoria. Fecha de creacion del registro
        ''' </summary>
        Public Property CreationDate As DateTime = Today

        ''' <summary>
        ''' Informacion de auditoria. Fecha de modificacion del registro
        ''' </summary>
        Public Property ModificationDate As DateTime = Today

        ''' <summary>
        ''' Informacion de auditoria. Usuario de creacion del registro
        ''' </summary>
        Public Property CreationUser As String = String.Empty

        ''' <summary>
        ''' Informacion de auditoria. Usuario de modificacion del registro
        ''' </summary>
        Public Property ModificationUser As String = String.Empty

#Region "Propiedades utilizadas para almacenar archivos"

        ''' <summary>
        ''' Fecha del archivo
        ''' </summary>
        Public Property FileDate As DateTime = Today
        ''' <summary>
        ''' Tamaño del archivo
        ''' </summary>
        Public Property FileSize As Integer
        ''' <summary>
        ''' datos del archivo
        ''' </summary>
        Public Property FileData As Byte()

#End Region

        ''' <summary>
        ''' Ruta URL facilitar la documentacion del desarrollo
        ''' </summary>
        Public Property UrlDocumentation As String = String.Empty

        ''' <summary>
        ''' Codigo del programa que ejecuta la opcion de menu
        ''' </summary>
        Public Property ProgramCode As String

    End Class
End Namespace
