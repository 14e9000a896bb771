' Holds a sales office record, with a nested FieldName class giving the stored field names; Id
' maps to "num_doc" while the other names match their properties.
Option Explicit On
Option Infer Off
Option Strict On

Namespace CRM.EntityObjects
Public Class CLS_SalesOfficeInfo

#Region " Nested Class Field Name "

    ''' <summary>
    ''' Contains the names of the sales office fields
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
    End Class
#End Region

#Region " Public Constructor "

    Public Sub New()
    End Sub


#End Region

#Region " Public Propertys "
    ''' <summary>
    ''' Id is Long here, whereas the sales office executive link uses Integer ids.
    ''' </summary>
    Public Property Id As Long
    Public Property Name As String
    Public Property Description As String
#End Region
End Class
End Namespace
