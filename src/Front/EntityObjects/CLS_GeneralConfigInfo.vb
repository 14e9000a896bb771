' Maps one general configuration record, stored under the book name held in BookName, to integer
' properties, with a Field_ constant giving the stored field name behind each property.
Namespace Front.EntityObjects
    Public Class CLS_GeneralConfigInfo
        Public Const BookName As String = "iFrontGeneralConfig"

        ''' <summary>
        ''' The record id is stored in "num_doc", while every other field's stored name equals its
        ''' property name.
        ''' </summary>
        Public Const Field_Id As String = "num_doc"
        Public Const Field_Tab_EstBookId As String = "Tab_EstBookId"
        Public Const Field_Tabcia73BookId As String = "Tabcia73BookId"
        Public Const Field_Db_DatosBookId As String = "Db_DatosBookId"
        Public Const Field_Db_CapctBookId As String = "Db_CapctBookId"
        Public Const Field_Tab_tcBookId As String = "Tab_tcBookId"
        Public Const Field_Tab_htBookId As String = "Tab_htBookId"
        Public Const Field_TabConfBookId As String = "TabConfBookId"
        Public Const Field_FR240010BookId As String = "FR240010BookId"

        ''' <summary>
        ''' All properties are Int32 with no initializer, so each reads 0 until assigned.
        ''' </summary>
        Public Property Id() As Int32
        Public Property Tab_EstBookId() As Int32
        Public Property Tabcia73BookId() As Int32
        Public Property Db_DatosBookId() As Int32
        Public Property Db_CapctBookId() As Int32
        Public Property Tab_tcBookId() As Int32

        Public Property Tab_htBookId() As Int32

        Public Property TabConfBookId() As Int32

        Public Property FR240010BookId() As Int32
    End Class

End Namespace
