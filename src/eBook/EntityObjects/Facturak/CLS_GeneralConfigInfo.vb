' Holds one general configuration record as plain data, with no logic of its own. The nested
' FieldName class supplies the string key for each setting. The enums give the choices for several
' settings. The auto-properties carry the values and their defaults. Every default is set by a
' property initializer, so it is evaluated again each time an instance is constructed. That
' includes the values built from the current directory and from Funciones.Codifica_. Some choice
' settings are typed as their enum and others as Integer, so callers must handle both forms.
Namespace eBook.EntityObjects.Facturak


    Public Class CLS_GeneralConfigInfo
        ''' <summary>
        ''' String keys for the settings. Most constants hold the same text as the property with the
        ''' same name. The exceptions are Id, whose key is "num_doc"; MostrarFhaGenerarCFD, whose
        ''' key is "FhaGenerarCFD"; and ModoAgenciasAuto, whose key is "AgenciasAuto". For those
        ''' three, a key cannot be derived from the property name.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const CFDVersion As String = "CFDVersion"
            Public Const MostrarFhaGenerarCFD As String = "FhaGenerarCFD"
            Public Const FechaContabilizacion As String = "FechaContabilizacion"
            Public Const ModoAgenciasAuto As String = "AgenciasAuto"
            Public Const PSECFDI As String = "PSECFDI"
            Public Const CFDIEnProduccion As String = "CFDIEnProduccion"
            Public Const UserName As String = "UserName"
            Public Const Password As String = "Password"
            Public Const ImportedDirectory As String = "ImportedDirectory"
            Public Const OldDaysAllowedForImport As String = "OldDaysAllowedForImport"
            Public Const AllowImportUnauthorized As String = "AllowImportUnauthorized"
            Public Const ImportCFDIdentity As String = "ImportCFDIdentity"
            Public Const SendCFDIToMinetra As String = "SendCFDIToMinetra"
            Public Const ImportProcessPrefacturas As String = "ImportProcessPrefacturas"
            Public Const ImportInputDirectory As String = "ImportInputDirectory"
            Public Const ValidateforWebService As String = "ValidateforWebService"
            Public Const NoDecimalesCFD As String = "NoDecimalesCFD"
            Public Const IdIntegrador As String = "IdIntegrador"
            Public Const ValidateXMLforWebService As String = "ValidateXMLforWebService"
            Public Const CxCContabilizaAutomatica As String = "CxCContabilizaAutomatica"

            Public Const HideExchangeRateXML As String = "HideExchangeRateXML"
            Public Const RegimenFiscal As String = "RegimenFiscal"

            Public Const Konesh_cuenta As String = "Konesh_cuenta"
            Public Const Konesh_token As String = "Konesh_token"
            Public Const Konesh_usuario As String = "Konesh_usuario"
            Public Const Konesh_password As String = "Konesh_password"

            Public Const IdVistaFacturasFijas As String = "IdVistaFacturasFijas"
            Public Const IdGuardataProject As String = "IdGuardataProject"
            Public Const IsDigitalizadorFacturak As String = "IsDigitalizadorFacturak"
            Public Const IsDigitalizadorValidaNET As String = "IsDigitalizadorValidaNET"
            Public Const IsAutomaticSending2Guardata As String = "IsAutomaticSending2Guardata"
            Public Const ImportProcessSortBy As String = "ImportProcessSortBy"
            Public Const SavePDFInDB As String = "SavePDFInDB"
            Public Const FieldsOperation As String = "FieldsOperation"
            Public Const IsPDFRequired As String = "IsPDFRequired"
            Public Const FormatOutputName As String = "FormatOutputName"
            Public Const IsAutoSendAcuse As String = "IsAutoSendAcuse"
            Public Const SeEnviaAlGenerar As String = "SeEnviaAlGenerar"
            Public Const SeImprimeAlGenerar As String = "SeImprimeAlGenerar"


            Public Const IdProjectHistorial As String = "IdProjectHistorial"
            Public Const CierreDiarioActivo As String = "CierreDiarioActivo"
            Public Const ConservaNombreOriginal As String = "ConservaNombreOriginal"
            Public Const SeEnviaCC As String = "SeEnviaCC"
            Public Const ValInterna As String = "ValInterna"
            Public Const ValidarSoloEnSAT As String = "ValidarSoloEnSAT"
            Public Const IdSINFProject As String = "IdSINFProject"
            Public Const CuentaPagoDefault As String = "CuentaPagoDefault"
            Public Const ValListas As String = "ValListas"
            ''' <summary>
            ''' The constant's name is spelled feedBackprocess, but its value "FeedBackProcess"
            ''' matches the property FeedBackProcess exactly.
            ''' </summary>
            Public Const feedBackprocess As String = "FeedBackProcess"
            Public Const SerieNCAnticipo As String = "SerieNCAnticipo"
            Public Const AppendTaxAlways As String = "AppendTaxAlways"
            Public Const GenericPDF As String = "GenericPDF"
            Public Const idCxCProcesoDeContabilizacion As String = "idCxCProcesoDeContabilizacion"
            Public Const SeriePAGDefault As String = "SeriePAGDefault"
            Public Const TipoPagoClientes As String = "TipoPagoClientes"
            Public Const CorreosPago As String = "CorreosPago"
            Public Const PSECFDIconsultas As String = "PSECFDIconsultas"
            Public Const CuentasPropinas As String = "CuentasPropinas"
        End Class

        ''' <summary>
        ''' None of these enums assign explicit values, so their members are numbered from 0 in
        ''' declaration order. Here Version_2_CFD_2010 is 0 and Version_3_3_CFDI_PAC_2017 is 4.
        ''' Inserting or reordering members shifts every later number and changes the meaning of any
        ''' integer already stored.
        ''' </summary>
        Public Enum eCFDVersion
            Version_2_CFD_2010
            Version_3_CFDI_PAC
            Version_2_2_CFD_2012
            Version_3_2_CFDI_PAC_2012
            Version_3_3_CFDI_PAC_2017
        End Enum

        Public Enum eTipoClientePago
            DefaultC
            OASIS
            HoteleroGenerico
        End Enum

        Public Enum eCxC_IdProcesoDeContabilizacion
            CxC_FacturakStandard
            CxC_AsientoAldevia
            CxC_AsientoDorlaTix
        End Enum

        Public Enum eFeedBackProcessValNet
            None
            ValidaNet_To_MsDynamicsGP
        End Enum

        ''' <summary>
        ''' AñoMes uses a non-ASCII letter in its identifier, so code that refers to it by name must
        ''' keep that exact spelling.
        ''' </summary>
        Public Enum eImportProcessSortBy
            RFC
            RazonSocial
            AñoMes
            Año
        End Enum

        ''' <summary>
        ''' Member 0 is the default for both PSECFDI and PSECFDIconsultas.
        ''' </summary>
        Public Enum ePSECFDI
            Edicom
            Konesh
            Ecodex
            SolucionFactible
            ComercioDigital
            FacturaInteligente
            FactureHoy
            InvoiceOne
        End Enum

        ''' <summary>
        ''' By declaration order, Ninguno is 0, Excel is 1 and Navision_XML is 4. The
        ''' ImportProcessPrefacturas property holds these as plain integers.
        ''' </summary>
        Public Enum eImportProcessPrefacturas
            Ninguno
            Excel
            Hampton_OnQ
            Micros_POS
            Navision_XML

        End Enum

        ''' <summary>
        ''' Id and FechaContabilizacion have no initializer, so a new instance starts with 0 and
        ''' False.
        ''' </summary>
        Public Property Id As Integer
        Public Property CFDVersion As eCFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version_2_CFD_2010
        Public Property FechaContabilizacion As Boolean
        Public Property MostrarFhaGenerarCFD As Boolean = False
        Public Property ModoAgenciasAuto As Boolean = False
        Public Property PSECFDI As ePSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Edicom
        ''' <summary>
        ''' The UserName and Password defaults are copied from constants in LORVAVEX.COMUN when the
        ''' instance is created.
        ''' </summary>
        Public Property UserName As String = Global.LORVAVEX.COMUN.k_CFDIeUserName
        Public Property Password As String = Global.LORVAVEX.COMUN.k_CFDIePassword
        Public Property CFDIEnProduccion As Boolean = False
        ''' <summary>
        ''' Environment.CurrentDirectory is read when each instance is built. If the working
        ''' directory changes, later instances get a different default. ImportInputDirectory is
        ''' built from the same expression, so both properties start at the same folder unless one
        ''' of them is set.
        ''' </summary>
        Public Property ImportedDirectory As String = IO.Path.Combine(Environment.CurrentDirectory, Global.LORVAVEX.COMUN.k_NombreImportedDirectory)
        ''' <summary>
        ''' Defaults to 30. The value is not range-checked, so zero or negative numbers are
        ''' accepted.
        ''' </summary>
        Public Property OldDaysAllowedForImport As Integer = 30
        Public Property AllowImportUnauthorized As Boolean = False
        Public Property ImportCFDIdentity As Boolean = False
        Public Property SendCFDIToMinetra As Boolean = True
        ''' <summary>
        ''' This property is typed Integer even though its default comes from an enum. Visual Basic
        ''' widens the enum to Integer, giving 0. Any integer can be assigned, including one that
        ''' matches no member.
        ''' </summary>
        Public Property ImportProcessPrefacturas As Integer = CLS_GeneralConfigInfo.eImportProcessPrefacturas.Ninguno
        Public Property ImportInputDirectory As String = IO.Path.Combine(Environment.CurrentDirectory, Global.LORVAVEX.COMUN.k_NombreImportedDirectory)
        Public Property ValidateforWebService As Boolean = True
        Public Property ValidateXMLforWebService As Boolean = True
        Public Property CxCContabilizaAutomatica As Boolean = False
        ''' <summary>
        ''' Defaults to 2. Like other numeric settings here, it has no bounds check.
        ''' </summary>
        Public Property NoDecimalesCFD As Integer = 2
        Public Property HideExchangeRateXML As Boolean = False
        ''' <summary>
        ''' The default is whatever Funciones.Codifica_ returns for this literal. The call runs
        ''' again on every construction.
        ''' </summary>
        Public Property IdIntegrador As String = LORVAVEX.PROCNASA.Funciones.Codifica_("EN19-81-54-12-28")
        Public Property RegimenFiscal As String = String.Empty

        ''' <summary>
        ''' Each of these four defaults is also the return value of Funciones.Codifica_ for its
        ''' literal, computed per instance.
        ''' </summary>
        Public Property Konesh_cuenta As String = LORVAVEX.PROCNASA.Funciones.Codifica_("808567")
        Public Property Konesh_token As String = LORVAVEX.PROCNASA.Funciones.Codifica_("728231ed0a0d3b0eff850bab21153932")
        Public Property Konesh_usuario As String = LORVAVEX.PROCNASA.Funciones.Codifica_("abraham")
        Public Property Konesh_password As String = LORVAVEX.PROCNASA.Funciones.Codifica_("ho3D-y_Ay!")

        ''' <summary>
        ''' These two flags are independent Booleans. Nothing here stops both from being True at
        ''' once.
        ''' </summary>
        Public Property IsDigitalizadorFacturak As Boolean = False
        Public Property IsDigitalizadorValidaNET As Boolean = False

        Public Property IdVistaFacturasFijas As Integer
        Public Property IdGuardataProject As Integer
        Public Property IsAutomaticSending2Guardata As Boolean = False
        Public Property SavePDFInDB As Boolean = False
        ''' <summary>
        ''' Stored as an Integer. The default 0 corresponds to eImportProcessSortBy.RFC, and 3 would
        ''' be Año.
        ''' </summary>
        Public Property ImportProcessSortBy As Integer = CLS_GeneralConfigInfo.eImportProcessSortBy.RFC
        Public Property FieldsOperation As String = String.Empty
        Public Property IsPDFRequired As Boolean = False
        Public Property FormatOutputName As String = String.Empty
        Public Property IsAutoSendAcuse As Boolean = False
        Public Property SeEnviaAlGenerar As Boolean = False
        Public Property SeImprimeAlGenerar As Boolean = False
        Public Property CierreDiarioActivo As Boolean = False
        Public Property IdProjectHistorial As Integer
        Public Property ConservaNombreOriginal As Boolean = False
        Public Property SeEnviaCC As Boolean = False
        Public Property ValInterna As String = String.Empty
        Public Property ValidarSoloEnSAT As Boolean = True
        Public Property IdSINFProject As Integer
        Public Property CuentaPagoDefault As String = String.Empty
        Public Property ValListas As String = String.Empty
        ''' <summary>
        ''' Unlike ImportProcessSortBy, this setting is typed as its enum. Its default None is
        ''' member 0.
        ''' </summary>
        Public Property FeedBackProcess As eFeedBackProcessValNet = CLS_GeneralConfigInfo.eFeedBackProcessValNet.None
        Public Property SerieNCAnticipo As String = String.Empty
        Public Property AppendTaxAlways As Boolean = True
        Public Property GenericPDF As Boolean = False
        ''' <summary>
        ''' Another Integer setting initialized from an enum. The default 0 is CxC_FacturakStandard,
        ''' and 2 would be CxC_AsientoDorlaTix.
        ''' </summary>
        Public Property idCxCProcesoDeContabilizacion As Integer = CLS_GeneralConfigInfo.eCxC_IdProcesoDeContabilizacion.CxC_FacturakStandard
        ''' <summary>
        ''' The default is copied from LORVAVEX.COMUN.k_SeriePagDefault at construction.
        ''' </summary>
        Public Property SeriePAGDefault As String = LORVAVEX.COMUN.k_SeriePagDefault
        ''' <summary>
        ''' DefaultC is member 0, so this initializer gives the same value as leaving the property
        ''' uninitialized.
        ''' </summary>
        Public Property TipoPagoClientes As eTipoClientePago = CLS_GeneralConfigInfo.eTipoClientePago.DefaultC
        Public Property CorreosPago As String = String.Empty
        ''' <summary>
        ''' There is no initializer, so this starts at member 0, the same member PSECFDI defaults
        ''' to. The two properties are still set independently, and changing one does not affect the
        ''' other.
        ''' </summary>
        Public Property PSECFDIconsultas As ePSECFDI
        ''' <summary>
        ''' Like the other String settings defaulting to String.Empty, this starts empty rather than
        ''' Nothing.
        ''' </summary>
        Public Property CuentasPropinas As String = String.Empty

    End Class


End Namespace
