' Holds one employee or user record as a plain data object with settable properties and no
' behavior. A nested class supplies a string constant for each property.
Namespace eBook.EntityObjects.DefaultBooks

    Public Class CLS_EmployeeUserInfo

        ''' <summary>
        ''' Each constant's value equals its property's name, except Id. That lets code refer to a
        ''' field by constant instead of a literal string.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' This value differs from the property name, so a key built from the name "Id" will
            ''' not match this constant.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const RFC As String = "RFC"
            Public Const NumEmpleado As String = "NumEmpleado"
            Public Const ClientId As String = "ClientId"
            Public Const IsActive As String = "IsActive"
            Public Const IsWhoDecides As String = "IsWhoDecides"
            Public Const City As String = "City"
            Public Const District As String = "District"
            Public Const Email As String = "Email"
            Public Const Extension As String = "Extension"
            Public Const Fax As String = "Fax"
            Public Const FaxExtension As String = "FaxExtension"
            Public Const Name As String = "Name"
            Public Const Password As String = "Password"
            Public Const Position As String = "Position"
            Public Const PostCode As String = "PostCode"
            Public Const StateId As String = "StateId"
            Public Const Street As String = "Street"
            Public Const Telephone As String = "Telephone"
            Public Const Telephone2 As String = "Telephone2"
            Public Const UserName As String = "UserName"
            Public Const DirectoryCode As String = "DirectoryCode"
            Public Const Empresa As String = "Empresa"
            Public Const Notas As String = "Notas"
            Public Const AdminUser As String = "AdminUser"
            Public Const ClaveCliente As String = "ClaveCliente"
            Public Const EnvioAutomatico As String = "EnvioAutomatico"
        End Class

        ''' <summary>
        ''' Integer properties such as Id, ClientId and StateId start at 0 when not assigned.
        ''' </summary>
        Public Property Id As Integer
        ''' <summary>
        ''' String properties with a String.Empty initializer start as an empty string rather than
        ''' Nothing.
        ''' </summary>
        Public Property RFC As String = String.Empty
        Public Property NumEmpleado As String = String.Empty
        Public Property ClientId As Integer
        Public Property IsActive As Boolean
        Public Property IsWhoDecides As Boolean
        Public Property City As String = String.Empty
        Public Property District As String = String.Empty
        Public Property Email As String = String.Empty
        ''' <summary>
        ''' Extension is an Integer, defaulting to 0, while FaxExtension is a String.
        ''' </summary>
        Public Property Extension() As Integer
        Public Property Fax As String = String.Empty
        Public Property FaxExtension As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property Position As String = String.Empty
        Public Property PostCode As String = String.Empty
        Public Property StateId As Integer
        Public Property Street As String = String.Empty
        Public Property Telephone As String = String.Empty
        Public Property Telephone2 As String = String.Empty
        Public Property UserName As String = String.Empty
        ''' <summary>
        ''' DirectoryCode, Empresa and Notas have no initializer, so they stay Nothing until set and
        ''' need a null check before string use.
        ''' </summary>
        Public Property DirectoryCode As String
        Public Property Empresa As String
        Public Property Notas As String
        ''' <summary>
        ''' AdminUser is an Integer rather than a Boolean and defaults to 0.
        ''' </summary>
        Public Property AdminUser As Integer
        Public Property ClaveCliente As String = String.Empty
        ''' <summary>
        ''' The explicit False matches the Boolean default.
        ''' </summary>
        Public Property EnvioAutomatico As Boolean = False
    End Class
End Namespace
