' Holds a replication report entry for one hotel and processing date; the Field_ constants give
' the stored field names, with Id stored as "num_doc".
Option Explicit On
Option Infer Off
Option Strict On

Namespace CRM.EntityObjects
Public Class CLS_ReplicationReportInfo

#Region "Constantes"
    Public Const Field_Id As String = "num_doc"
    Public Const Field_ProcessDate As String = "ProcessDate"
    Public Const Field_HotelId As String = "HotelId"
    Public Const Field_Comment As String = "Comment"
    Public Const Field_HasError As String = "HasError"
#End Region

#Region "Propiedades"
    Public Property Id As Integer
    ''' <summary>
    ''' Starts at 1 January 1900 rather than the Date default of year 1.
    ''' </summary>
    Public Property ProcessDate As Date = New Date(1900, 1, 1)
    Public Property HotelId As Integer
    Public Property Comment As String = String.Empty
    Public Property HasError As Boolean

#End Region

End Class
End Namespace
