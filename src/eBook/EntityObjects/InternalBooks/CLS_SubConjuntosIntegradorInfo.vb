Imports System.ComponentModel
Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Links one sub-assembly to its integrating item. SubconjuntoName is carried along with the ids
''' for display.
''' </summary>
Public Class CLS_SubConjuntosIntegradorInfo

#Region "Class members"

    ''' <summary>
    ''' Field-name strings for each property. Id maps to "num_doc" instead of its own name, while
    ''' the other three match their property names exactly.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const IntegradorId As String = "IntegradorId"
        Public Const SubconjuntoId As String = "SubconjuntoId"
        Public Const SubconjuntoName As String = "SubconjuntoName"

    End Class

#End Region

#Region "Properties"
    ''' <summary>
    ''' The ReadOnly and Browsable attributes only tell property grids and binding tools how to show
    ''' the property; the auto-property can still be written from code. Id is hidden from browsing.
    ''' </summary>
    <Category("Datos")>
    <[ReadOnly](True)>
    <Bindable(True)>
    <Description("Indica el...")>
    <Browsable(False)>
    <DesignOnly(False)>
    Property Id As Integer

    <Category("Datos")>
    <[ReadOnly](True)>
    <Bindable(True)>
    <DesignOnly(False)>
    <Browsable(True)>
    <Description("Indica el...")>
  Property IntegradorId As Integer
  
    ''' <summary>
    ''' SubconjuntoId is hidden, while SubconjuntoName below is shown in its place.
    ''' </summary>
    <Category("Datos")>
    <[ReadOnly](True)>
    <Bindable(True)>
    <DesignOnly(False)>
    <Browsable(False)>
    <Description("Indica el...")>
  Property SubconjuntoId As Integer
    
    ''' <summary>
    ''' DisplayName makes browsing tools show this property under the caption "SubConjunto".
    ''' </summary>
    <Category("Datos")>
    <[ReadOnly](True)>
    <Bindable(True)>
    <DesignOnly(False)>
    <Browsable(True)>
    <Description("Indica el...")>
    <DisplayName("SubConjunto")>
  Property SubconjuntoName As String
    
#End Region

End Class
End Namespace
