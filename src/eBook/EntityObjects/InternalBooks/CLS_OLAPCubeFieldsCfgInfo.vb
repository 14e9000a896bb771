' Holds display settings for one field of an OLAP cube: caption, width, format and area.
' OLAPCubeId links the field to its cube.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_OLAPCubeFieldsCfgInfo

    Public Class FieldNames
        Public Const Id As String = "num_doc"
        Public Const OLAPCubeId As String = "OLAPCubeId"
        Public Const FieldName As String = "fieldname"
        Public Const Caption As String = "caption"
        Public Const Width As String = "width"
        Public Const formatString As String = "formatString"
        Public Const formatType As String = "formatType"
        Public Const area As String = "area"
    End Class

    Public Property Id As Integer
    Public Property OLAPCubeId As Integer
    Public Property FieldName As String = String.Empty
    Public Property Caption As String = String.Empty
    ''' <summary>
    ''' Defaults to 112 until assigned, so a new object has a nonzero width before any stored value
    ''' is applied.
    ''' </summary>
    Public Property Width As Integer = 112
    Public Property formatString As String = String.Empty
    ''' <summary>
    ''' formatType and area are plain integers with no enum here.
    ''' </summary>
    Public Property formatType As Integer
    Public Property area As Integer

End Class
End Namespace
