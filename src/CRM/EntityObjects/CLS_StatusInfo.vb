' Holds a status record identified by Id and Code, with a nested FieldName class giving the stored
' field names; Id is stored as "num_doc".
Option Explicit On
Option Infer Off
Option Strict On

Namespace CRM.EntityObjects
Public Class CLS_StatusInfo

#Region " Nested Class Field Name "

    ''' <summary>
    ''' Contains the names of the status fields
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Code As String = "Code"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
    End Class
#End Region

#Region " Public Constructor "

    Public Sub New()
    End Sub


#End Region

#Region " Public Propertys "
    Public Property Id As Long
    ''' <summary>
    ''' Text properties start as empty strings, so unset ones read as "" rather than Nothing.
    ''' </summary>
    Public Property Code As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
#End Region
End Class
End Namespace
