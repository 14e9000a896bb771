Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Holds the settings for a book that is shown as a hierarchical tree: the toolbar permissions, the
''' field that links a child to its parent, the account length and the list of displayed fields in
''' FieldCfg.
''' </summary>
Public Class CLS_BookTreeStructCfgInfo
    ''' <summary>
    ''' These are the stored column names for each property. Some differ from the property name: Id
    ''' maps to "num_doc" and AccountCaracterNumber maps to "CaracteresCuenta", so any mapping code
    ''' must use these constants rather than the property names.
    ''' </summary>
    Class FieldName
        Public Const Id As String = "num_doc"
        Public Const BookId As String = "BookId"
        Public Const Code As String = "Code"
        Public Const Title As String = "Title"
        Public Const ParentFieldName As String = "ParentFieldName"
        Public Const AllowPrintPreview As String = "AllowPrintPreview"
        Public Const AllowExportExcel As String = "AllowExportExcel"
        Public Const AllowMoveTree As String = "AllowMoveTree"
        Public Const AllowAddNew As String = "AllowAddNew"
        Public Const AllowEdit As String = "AllowEdit"
        Public Const AllowDelete As String = "AllowDelete"
        Public Const BookCategoryId As String = "BookCategoryId"
        Public Const IsAccountingCatalog As String = "IsAccountingCatalog"
        Public Const AccountCaracterNumber As String = "CaracteresCuenta"

    End Class

    ''' <summary>
    ''' This is the backing store for FieldCfg. It stays Nothing until the getter first runs or the
    ''' setter assigns it.
    ''' </summary>
    Private _FieldCfg As List(Of CLS_BookTreeStructFieldInfo)

    ''' <summary>
    ''' The constructor body runs after the property initializers, so ParentFieldName ends as
    ''' "IdCuentaMayor" rather than its String.Empty initializer. All six Allow flags start True,
    ''' and AccountCaracterNumber starts at 10. BookCategoryId and IsAccountingCatalog keep their
    ''' type defaults of 0 and False.
    ''' </summary>
    Public Sub New()
        AllowAddNew = True
        AllowEdit = True
        AllowDelete = True
        AllowExportExcel = True
        AllowMoveTree = True
        AllowPrintPreview = True
        ParentFieldName = "IdCuentaMayor"
        AccountCaracterNumber = 10
    End Sub

    Public Property Id As Integer
    ''' <summary>
    ''' The ComponentModel attributes only affect designers and property grids. ReadOnly(True) there
    ''' blocks editing in the grid, but code can still assign the property.
    ''' </summary>
    <Category("Data")>
    <DisplayName("IdDelBook")>
    <Description("Indica el book que tiene la caracteristica de comportarse como arbol.")>
    <Browsable(True)>
    <Bindable(True)>
    <[ReadOnly](True)>
    <DesignOnly(False)>
    Public Property BookId As Integer
    <Bindable(True)>
    <[ReadOnly](True)>
    <Category("Data")>
    <DisplayName("Clave")>
    <Description("Indica el la clave de este árbol jerarquico.")>
    <Browsable(True)>
    <DesignOnly(False)>
    Public Property Code As String = String.Empty

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("Título")>
    <Description("Indica el titulo que se utilizará para el árbol.")>
    <Browsable(True)>
    <DesignOnly(False)>
    <[ReadOnly](True)>
    Public Property Title As String = String.Empty

    ''' <summary>
    ''' This names the field whose value identifies a row's parent. Each row's value here is matched
    ''' against the parent row's identifier to build the hierarchy.
    ''' </summary>
    <Bindable(True)>
    <Category("Data")>
    <DisplayName("CampoPadre")>
    <Description("Indica el nombre del campo que se utilizará como campo padre para realizar la relacion jerarquica entre los elementos..")>
    <Browsable(True)>
    <DesignOnly(False)>
    <[ReadOnly](True)>
    Public Property ParentFieldName As String = String.Empty

    ''' <summary>
    ''' Unlike the other Allow flags, this one is marked read-only for property-grid editing. Code
    ''' can still set it.
    ''' </summary>
    <Description("Indica si el botón de vista previa a la impresión deberá aparecer en el arbol.")>
    <Bindable(True)>
    <Category("Data")>
    <DisplayName("MostrarBotonVistaPrevia")>
    <Browsable(True)>
    <[ReadOnly](True)>
    <DesignOnly(False)>
    Public Property AllowPrintPreview As Boolean

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("MostrarBotonExportarAExcel")>
    <Description("Indica si el botón de exportar a excel deberá aparecer en la pantalla de este arbol.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property AllowExportExcel As Boolean

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("PermitirMoverNodos")>
    <Description("Indica si los usuarios tendran la posibilidad de mover los nodos del arbol.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property AllowMoveTree As Boolean

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("PermitirNuevos")>
    <Description("Indica si el usuario podrá agregar nuevos elementos al arbol.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property AllowAddNew As Boolean

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("PermitirEditar")>
    <Description("Indica si los usuarios podrán editar un elemento del árbol.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property AllowEdit As Boolean

    ''' <summary>
    ''' This is the list of fields to display in the tree, each described by a
    ''' CLS_BookTreeStructFieldInfo.
    ''' </summary>
    <Bindable(True)>
    <Category("Data")>
    <DisplayName("CamposDelArbol")>
    <Description("Indica los campos que se mostrarán en el arbol.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property FieldCfg As List(Of CLS_BookTreeStructFieldInfo)
        Get
            ' The list is created lazily, so the getter never returns Nothing. If Nothing is
            ' assigned through the setter, the next Get replaces it with a new empty list.
            If _FieldCfg Is Nothing Then
                _FieldCfg = New List(Of CLS_BookTreeStructFieldInfo)
            End If

            Return _FieldCfg
        End Get
        Set(value As List(Of CLS_BookTreeStructFieldInfo))
            ' The caller's list is stored as is, not copied. Later changes made through either
            ' reference are seen by both.
            _FieldCfg = value
        End Set
    End Property

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("PermitirEliminar")>
    <Description("Indica si los usuarios podrán eliminar un elemento del árbol.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property AllowDelete As Boolean

    ''' <summary>
    ''' These two properties have no designer attributes, so property grids treat them with default
    ''' settings.
    ''' </summary>
    Public Property BookCategoryId As Integer
    Public Property IsAccountingCatalog As Boolean

    ''' <summary>
    ''' This defaults to 10 in the constructor.
    ''' </summary>
    <Bindable(True)>
    <Category("Data")>
    <DisplayName("Caracteres Cuenta")>
    <Description("Indica la cantidad de caracteres o dígitos asignados para la cuenta contable.")>
    <Browsable(True)>
    <[ReadOnly](False)>
    <DesignOnly(False)>
    Public Property AccountCaracterNumber As Integer

End Class

''' <summary>
''' Describes one field shown in a tree. TreeCfgId holds the id of the tree it belongs to.
''' </summary>
Public Class CLS_BookTreeStructFieldInfo
    ''' <summary>
    ''' The stored column names differ from some property names: FieldDescription maps to
    ''' "FieldDesc" and Order maps to "ColOrder".
    ''' </summary>
    Class FieldNames
        Public Const Id As String = "num_doc"
        Public Const TreeCfgId As String = "TreeCfgId"
        Public Const FieldName As String = "FieldName"
        Public Const FieldDescription As String = "FieldDesc"
        Public Const Order As String = "ColOrder"
    End Class

    ''' <summary>
    ''' Nothing is initialized here. The strings start empty through their initializers, and the
    ''' integers start at 0.
    ''' </summary>
    Public Sub New()

    End Sub

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("IdDelArbol")>
    <Description("Indica el id del arbol al cual pertenece")>
    <Browsable(True)>
    <[ReadOnly](True)>
    <DesignOnly(False)>
    Public Property TreeCfgId As Integer

    Public Property Id As Integer

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("Campo")>
    <Description("Indica el nombre del campo.")>
    <Browsable(True)>
    <[ReadOnly](True)>
    <DesignOnly(False)>
    Public Property FieldName As String = String.Empty

    <Bindable(True)>
    <Category("Data")>
    <DisplayName("Descripción")>
    <Description("Indica la descripción del campo.")>
    <Browsable(True)>
    <[ReadOnly](True)>
    <DesignOnly(False)>
    Public Property FieldDescription As String = String.Empty

    ''' <summary>
    ''' This defaults to 0, so fields added without setting it all share the same order value.
    ''' </summary>
    <Bindable(True)>
    <Category("Data")>
    <DisplayName("Orden")>
    <Description("Indica el orden de este campo.")>
    <Browsable(True)>
    <[ReadOnly](True)>
    <DesignOnly(False)>
    Public Property Order As Integer
End Class


End Namespace
