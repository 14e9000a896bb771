' Links one executive to one sales office by id; the nested FieldName constants give the stored
' field names, with the link's own Id stored as "num_doc".
Option Explicit On
Option Infer Off
Option Strict On

Namespace CRM.EntityObjects
Public Class CLS_SalesOffice_ExecutiveInfo

#Region " Nested Class Field Name "

    ''' <summary>
    ''' Contains the names of the sales office executive fields
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const SalesOfficeId As String = "SalesOfficeId"
        Public Const ExecutiveId As String = "ExecutiveId"
    End Class
#End Region

#Region " Public Constructor "

    Public Sub New()

    End Sub


#End Region

#Region " Public Propertys "
    Public Property Id As Integer
    ''' <summary>
    ''' Holds a sales office Id, which the office record declares as Long.
    ''' </summary>
    Public Property SalesOfficeId As Integer
    Public Property ExecutiveId As Integer
#End Region
End Class
End Namespace
