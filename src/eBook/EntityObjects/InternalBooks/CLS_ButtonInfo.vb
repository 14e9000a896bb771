' Holds the data for one configurable button entry: which program and section it belongs to, its
' label and icon, and what it runs (an executable, a stored procedure or an internal element)
' along with their parameters. FieldName supplies the column names used to read or write each
' value. The enums give the allowed codes for programs, sections and process kinds. The
' ComponentModel attributes on the properties decide which values a property grid or binding
' shows, under which label, and as read-only.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ButtonInfo

    ''' <summary>
    ''' The column names do not always match the property names: Id maps to "num_doc", and several
    ''' columns carry an "e" prefix that ExeFullPath, StoredProcedure and ExeParameters lack. Always
    ''' look a column up through these constants, not through the property name.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const ProgramName As String = "eProgramName"
        Public Const ProgramSectionName As String = "eProgramSectionName"
        Public Const ProcessType As String = "eProcessType"
        Public Const Order As String = "eOrder"
        Public Const ExeFullPath As String = "ExeFullPath"
        Public Const StoredProcedure As String = "StoredProcedure"
        Public Const Prompt As String = "ePrompt"
        Public Const Description As String = "eDescription"
        Public Const IconPath As String = "eIconPath"
        Public Const ExeParameters As String = "ExeParameters"

        ''' <summary>
        ''' No property in this class has either of these names; the closest are MinetraOptionType
        ''' and OptionTypeId.
        ''' </summary>
        Public Const OptionType As String = "OptionType"
        Public Const IdOptionType As String = "IdOptionType"
        Public Const IdConfiguracion As String = "IdConfiguracion"
        Public Const MinetraParameters As String = "MinetraParameters"
        Public Const UpdateAfterExecution As String = "UpdateAfterExecution"
        Public Const Enabled As String = "Enabled"

    End Class

    ''' <summary>
    ''' The values are explicit and skip 7 to 12. Converting an integer in that range, such as 9,
    ''' gives an eProgramName with no named member rather than an error.
    ''' </summary>
    Public Enum eProgramName
        Facturak = 0
        CRM = 1
        Publecom = 2
        Integrador = 3
        Semaforo = 4
        Guardata = 5
        CicloDeFirmas = 6
        Minetra = 13
    End Enum

    ''' <summary>
    ''' The numbering runs on across programs, so a section value alone identifies its section, for
    ''' example 6 is SemaforoPrincipal. ProgramSectionName is stored as a String, not as this enum.
    ''' </summary>
    Public Enum eSectionProgramName
        'Facturak
        ClientManagement = 0
        ClientEdit = 1

        'Integrador
        IntegradorPrincipal = 2
        IntegradorDetalle = 3

        'Minetra
        ConfiguracionArbolJerarquico = 4
        AgendaCalendario = 5

        'Semaforo
        SemaforoPrincipal = 6

        'Ciclo traba
        Subconjunto = 7
        Reportes = 8
        SubconjuntoGridDetalle = 9
    End Enum

    ''' <summary>
    ''' The values are implicit: None is 0, Exe is 1, StoredProcedure is 2 and ElementoDeMinetra is
    ''' 3. Inserting a member renumbers every member after it.
    ''' </summary>
    Public Enum eType
        None
        Exe
        StoredProcedure
        ElementoDeMinetra
    End Enum

    #Region "Properties"
    ''' <summary>
    ''' ReadOnly(True) only makes property grids and designers treat the value as read-only; code
    ''' can still assign the auto-property.
    ''' </summary>
    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property Id As Integer

    ''' <summary>
    ''' The value is kept as a String rather than eProgramName. The String.Empty initializer means a
    ''' new instance never returns Nothing here.
    ''' </summary>
    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Nombre Programa")>
    Public Property ProgramName As String = String.Empty

    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property IdConfiguracion As Integer

    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Seccion Programa")>
    Public Property ProgramSectionName As String = String.Empty

    ''' <summary>
    ''' Browsable(False) keeps this value out of a property grid while it stays available to code
    ''' and binding.
    ''' </summary>
    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property Order As Short

    ''' <summary>
    ''' ExeFullPath, StoredProcedure and MinetraOptionType each describe one kind of target.
    ''' ProcessType indicates which of them applies.
    ''' </summary>
    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property ExeFullPath As String = String.Empty

    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property StoredProcedure As String = String.Empty

    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Nombre del Botón")>
    Public Property Prompt As String = String.Empty

    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Uso del Botón")>
    Public Property Description As String = String.Empty

    ''' <summary>
    ''' A new instance starts at eType.None (0) because no initializer is given.
    ''' </summary>
    <Description("Indica el..."),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Tipo de Proceso")>
    Public Property ProcessType As CLS_ButtonInfo.eType

    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property IconPath As String = String.Empty

    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property ExeParameters As String = String.Empty

    ''' <summary>
    ''' A new instance starts at the zero value of CLS_OptionTypeInfo.eMinetraElement.
    ''' </summary>
    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property MinetraOptionType As CLS_OptionTypeInfo.eMinetraElement

    <Description(""),
    Bindable(False),
    Browsable(False),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True)>
    Public Property OptionTypeId As String = String.Empty

    ''' <summary>
    ''' This property has no attributes, so a property grid shows it with default settings and
    ''' allows editing. Unlike the other strings it has no initializer and starts as Nothing.
    ''' </summary>
    Public Property MinetraParameters As String

    <Description("Indica si se actualizara el gridview"),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Actualizar despues de Ejecutar")>
    Public Property UpdateAfterExecution As Boolean

    ''' <summary>
    ''' A property grid labels this value "Visible", while code and the "Enabled" column use the
    ''' name Enabled.
    ''' </summary>
    <Description("Indica si el control estara visible"),
    Bindable(True),
    Browsable(True),
    Category("Datos"),
    DesignOnly(False),
    [ReadOnly](True),
    DisplayName("Visible")>
    Public Property Enabled As Boolean

    #End Region

End Class
End Namespace
