' Describes one email attachment: the template it belongs to, a content id and a file name. The
' nested FieldName constants give the database column for each value, so loading and saving code
' can map rows to these properties. The component-model attributes on each property decide how a
' designer property grid shows it: Id and TemplateId are hidden and read-only there, while
' ContentId and FileName are shown and editable. The attributes only affect designers; code can
' still set every property.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_EmailAttachmentInfo


    Private m_Id As Integer
    Private m_TemplateId As Integer
    Private m_ContentId As Integer
    ''' <summary>
    ''' Starts as an empty string, so FileName returns "" rather than Nothing on a new instance.
    ''' </summary>
    Private m_FileName As String = String.Empty

    ''' <summary>
    ''' The members have explicit values, so None matches the default 0 of an unset variable of this
    ''' type.
    ''' </summary>
    Enum eAttachmentType
        None = 0
        Report = 1
    End Enum

    Class FieldName
        ''' <summary>
        ''' The Id column is "num_doc", not "Id", so mapping code must use this constant rather than
        ''' the property name.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const TemplateId As String = "TemplateId"
        Public Const AttachmentType As String = "AttachmentType"
        Public Const ContentId As String = "ContentId"
        Public Const FileName As String = "FileName"
    End Class

#Region " Properties "

    <System.ComponentModel.Category("Datos")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indicates the control's id assigned in database.")>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Bindable(False)>
    <System.ComponentModel.Browsable(False)>
    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property

    <System.ComponentModel.Category("Datos")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indicates the number id of the template assigned.")>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Bindable(False)>
    <System.ComponentModel.Browsable(False)>
    Public Property TemplateId() As Integer
        Get
            Return m_TemplateId
        End Get
        Set(ByVal Value As Integer)
            m_TemplateId = Value
        End Set
    End Property


    ''' <summary>
    ''' Browsable(True) and ReadOnly(False) let a property grid show and edit this value, unlike Id
    ''' and TemplateId.
    ''' </summary>
    <System.ComponentModel.Category("Datos")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indica el nombre de la pestaña de encabezado.")>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Bindable(False)>
    <System.ComponentModel.Browsable(True)>
    Public Property ContentId As Integer
        Get
            Return m_ContentId
        End Get
        Set(value As Integer)
            m_ContentId = value
        End Set
    End Property

    <System.ComponentModel.Category("Datos")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indica la descripción larga de la página de encabezado.")>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Bindable(False)>
    <System.ComponentModel.Browsable(True)>
    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property

#End Region

End Class
End Namespace
