-- Schema of the tables and procedures that the library reads and writes, in SQL Server's dialect and
-- their plainest working form. The SQL Server stand-in (stubs/SqlServer) runs it when it starts.

-- Workspace sessions (CLS_SESS_WS, CLS_SESS_VARS)
CREATE TABLE [user_session_ws_config] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [ws_report_id] INT NOT NULL,
    [user] VARCHAR(20) NOT NULL,
    [chain_1] NVARCHAR(4000), [chain_2] NVARCHAR(4000), [chain_3] NVARCHAR(4000),
    [sqlstatement_1] NVARCHAR(4000), [sqlstatement_2] NVARCHAR(4000), [sqlstatement_3] NVARCHAR(4000),
    [old_prompts] NVARCHAR(4000),
    [dinamic_filters] NVARCHAR(4000),
    [info_1] NVARCHAR(4000), [info_2] NVARCHAR(4000), [info_3] NVARCHAR(4000)
)
GO
CREATE TABLE [user_sessions] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [user] VARCHAR(20) NOT NULL,
    [opened] DATETIME DEFAULT GETDATE(),
    [Closed] BIT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [user_sessions_vars] (
    [SessionId] INT NOT NULL,
    [VarName] VARCHAR(100) NOT NULL,
    [VarValue] NVARCHAR(4000)
)
GO

-- Relational ids of block documents (CLS_IDRELACIONAL)
CREATE TABLE [PCIDRELACIONAL] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [CVE_BLOQ] INT NOT NULL,
    [NUM_DOC] INT NOT NULL,
    [CVE_ENC] INT NULL
)
GO
CREATE PROCEDURE INSERTAR_A_LA_TABLA_IDRELACIONAL @CVE_BLOQ INT, @NUM_DOC INT
AS
    INSERT INTO [PCIDRELACIONAL] ([CVE_BLOQ], [NUM_DOC]) VALUES (@CVE_BLOQ, @NUM_DOC)
GO
CREATE PROCEDURE ACTUALIZAR_ID_RELACIONAL @CVE_ENC_DET INT, @NUM_DOC INT, @CVE_ENC INT
AS
    UPDATE [PCIDRELACIONAL] SET [CVE_ENC] = @CVE_ENC WHERE [CVE_BLOQ] = @CVE_ENC_DET AND [NUM_DOC] = @NUM_DOC
GO

-- Blocks (books) and their areas (CLS_BLOQUE, CLS_WORKSPACE, ...)
CREATE TABLE [BLOQUES_AREAS] (
    [CVE_AREA_BLOQUE] INT NOT NULL PRIMARY KEY,
    [TAB_ENC] VARCHAR(128),
    [TAB_DET] VARCHAR(128)
)
GO
CREATE TABLE [BLOQUES] (
    [CVE_BLOQ] INT IDENTITY(1,1) PRIMARY KEY,
    [DES_BLOQ] VARCHAR(50) NOT NULL,
    [NOM_BLOQ] VARCHAR(50),
    [CVE_DOC] INT,
    [AREA] INT NOT NULL DEFAULT 0,
    [FHA_CREA] DATETIME DEFAULT GETDATE(),
    [FHA_CIERR] DATETIME NULL,
    [ULT_ACC] DATETIME DEFAULT GETDATE(),
    [FOL_INIT] INT DEFAULT 0,
    [FOL_ACT] INT DEFAULT 0,
    [PUESTO] INT DEFAULT 0,
    [ESTATUS] CHAR(1) DEFAULT 'A',
    [ULT_PASW] VARCHAR(50),
    [REPORTE] VARCHAR(50),
    [BLQXMES] VARCHAR(2) DEFAULT 'NO',
    [REPBLQ] VARCHAR(50),
    [PROOPC] VARCHAR(50),
    [PAROPC] VARCHAR(50),
    [PROOBG] VARCHAR(50),
    [PAROBG] VARCHAR(50),
    [BOOKVIRTUAL] INT DEFAULT 0,
    [AREATRABAJO] BIT DEFAULT 0,
    [INTERNO] BIT DEFAULT 0,
    [EXCEL] BIT DEFAULT 0,
    [PareNames1] VARCHAR(50), [PareNames2] VARCHAR(50), [PareNames3] VARCHAR(50), [PareNames4] VARCHAR(50), [PareNames5] VARCHAR(50),
    [List_Id1] INT DEFAULT 0,
    [List_Id2] INT DEFAULT 0,
    [folder] VARCHAR(255),
    [TAB_ENC] VARCHAR(128),
    [TAB_DET] VARCHAR(128),
    [AREA_TRABAJO] VARCHAR(128),
    [WORKSPACE_QUERY] NVARCHAR(MAX),
    [SAVE_QUERY] NVARCHAR(MAX),
    [DELETE_QUERY] NVARCHAR(MAX)
)
GO
-- Area 0 is where insert() leaves a new block.
INSERT INTO [BLOQUES_AREAS] ([CVE_AREA_BLOQUE], [TAB_ENC], [TAB_DET]) VALUES (0, '', '')
GO
CREATE TABLE [BOOK_MISSION_LINK] (
    [TRACKING_ID] VARCHAR(50),
    [REPORT_ID] INT,
    [ESTATUS] CHAR(1) DEFAULT 'A'
)
GO

-- Blocks: template fields, views, help tables and the password-protection tables of a book
-- (CLS_BLOQUE, ModFunciones, CloushCA.CLS_TAB_EST). IMPORT_L1_<block> tables are made per block by the import.
CREATE TABLE [Campos] (
    [cve_campo] INT IDENTITY(1,1) PRIMARY KEY,
    [nom_tabla] VARCHAR(128),
    [nom_campo] VARCHAR(128) NOT NULL,
    [descripcion] VARCHAR(100),
    [tipo_dato] INT DEFAULT 0,
    [campo_obligatorio] VARCHAR(1) DEFAULT '0',
    [campo_plantilla] INT DEFAULT 0,
    [tipo_seccion] VARCHAR(2),
    [activo] BIT DEFAULT 1
)
GO
-- cve_bloq holds the template (CVE_DOC) the field belongs to.
CREATE TABLE [book_camposbloque] (
    [cve_bloq] INT NOT NULL,
    [fieldkey] INT NOT NULL,
    [numerator] INT DEFAULT 0,
    [ENCABEZADO] BIT DEFAULT 0
)
GO
CREATE TABLE [DOCFS] (
    [CVE_DOC] INT NOT NULL,
    [NOM_VISTA] VARCHAR(128),
    [DESCRIPCION] VARCHAR(100)
)
GO
CREATE TABLE [TAB_EST] (
    [Tab_id] INT IDENTITY(1,1) PRIMARY KEY,
    [Clave] VARCHAR(20),
    [Descrip] VARCHAR(100),
    [TabNom] VARCHAR(128),
    [Campo1] VARCHAR(128), [Campo2] VARCHAR(128), [Campo3] VARCHAR(128),
    [Campo4] VARCHAR(128), [Campo5] VARCHAR(128), [Campo6] VARCHAR(128),
    [Header1] VARCHAR(50), [Header2] VARCHAR(50), [Header3] VARCHAR(50),
    [Header4] VARCHAR(50), [Header5] VARCHAR(50), [Header6] VARCHAR(50),
    [BLQMulti] INT,
    [FilterId] INT,
    [Estatus] INT DEFAULT 1
)
GO
-- One row per book; one column per password table, holding its row count.
CREATE TABLE [Books_In] (
    [Book] INT NOT NULL PRIMARY KEY,
    [Modules] INT NOT NULL DEFAULT 0,
    [TabPassBook] INT DEFAULT 0,
    [TabPuessBook] INT DEFAULT 0,
    [TabGroupsBook] INT DEFAULT 0
)
GO
CREATE TABLE [TabPassBook] (
    [Template] VARCHAR(50), [Book] INT, [User] VARCHAR(20), [Groupid] VARCHAR(50), [Accid] VARCHAR(50),
    [Accuser] VARCHAR(50), [Accname] VARCHAR(100), [Initial] VARCHAR(20), [ldescprc] VARCHAR(100),
    [Fldname] VARCHAR(128), [Set_Type] VARCHAR(20), [Usercode] VARCHAR(50), [FireFunct] VARCHAR(50)
)
GO
CREATE TABLE [TabPuessBook] (
    [Template] VARCHAR(50), [Book] INT, [User] VARCHAR(20), [Groupid] VARCHAR(50),
    [Ldescprc] VARCHAR(100), [hasFunc] VARCHAR(20), [Usercode] VARCHAR(50)
)
GO
CREATE TABLE [TabGroupsBook] (
    [Template] VARCHAR(50), [Book] INT, [User] VARCHAR(20), [Groupid] VARCHAR(50),
    [Ldescprc] VARCHAR(100), [hasFunc] VARCHAR(20), [Usercode] VARCHAR(50)
)
GO

-- Prompt configuration and spreadsheet import settings (CLS_CONFIGIMPORTEXCEL, CLS_FILE_VIRTUAL_CNF, CLS_EXCEL_IMPORT_CNF)
-- hdr0000 holds the id of the config book, the block whose TAB_ENC is the prompt table.
CREATE TABLE [hdr0000] (
    [bookId] INT NOT NULL
)
GO
CREATE TABLE [Config] (
    [ConfigName] VARCHAR(50) NOT NULL,
    [ConfigValue] VARCHAR(128),
    [BookId] INT
)
GO
CREATE TABLE [BookPromptConfig] (
    [BookID] INT,
    [IMPORT_AUD_USUARIO] VARCHAR(20),
    [IMPORT_AUD_FECHA] DATETIME,
    [ListOrder] INT,
    [Prompt] VARCHAR(100),
    [HelpId] INT,
    [TemplateId] INT NOT NULL
)
GO
-- A report's prompts; insertPromptsinReport writes every column in this order.
CREATE TABLE [BookReportVariables] (
    [varFieldID] INT NOT NULL,
    [PromptId] INT NOT NULL,
    [Prompt] VARCHAR(100),
    [Help1] VARCHAR(1), [Help2] VARCHAR(1), [Help3] VARCHAR(1), [Help4] VARCHAR(1), [Help5] VARCHAR(1),
    [PromptInclude] VARCHAR(1),
    [NombreUsuario] VARCHAR(50)
)
GO
INSERT INTO [Config] ([ConfigName], [ConfigValue]) VALUES ('tabla_config', 'BookPromptConfig')
INSERT INTO [Config] ([ConfigName], [ConfigValue]) VALUES ('BookReportVariables', 'BookReportVariables')
GO
-- The prompt-configuration book: its area's TAB_ENC is the prompt table, and hdr0000 holds its block's id.
INSERT INTO [BLOQUES_AREAS] ([CVE_AREA_BLOQUE], [TAB_ENC], [TAB_DET]) VALUES (1, 'BookPromptConfig', '')
INSERT INTO [BLOQUES] ([DES_BLOQ], [AREA]) VALUES ('Configuracion de preguntas', 1)
INSERT INTO [hdr0000] ([bookId]) SELECT [CVE_BLOQ] FROM [BLOQUES] WHERE [AREA] = 1
GO
CREATE TABLE [BookConfiguration] (
    [Code] INT IDENTITY(1,1) PRIMARY KEY,
    [bookCode] INT,
    [Templatecode] INT NOT NULL,
    [workSheetName] VARCHAR(100),
    [bookName] VARCHAR(100),
    [lastImportedDate] DATETIME NOT NULL DEFAULT GETDATE(),
    [lastFileImported] VARCHAR(255),
    [incCol] VARCHAR(1),
    [colNAme] VARCHAR(128),
    [type] VARCHAR(50),
    [keyCol] VARCHAR(128),
    [origCol] VARCHAR(128)
)
GO
CREATE TABLE [BookImportConfig] (
    [bookCode] INT NOT NULL,
    [templateCode] INT NOT NULL,
    [SheetName] VARCHAR(100),
    [bookname] VARCHAR(100),
    [lastimportdate] DATETIME NOT NULL DEFAULT GETDATE(),
    [lastfileimported] VARCHAR(255),
    [IncludeColumn] VARCHAR(1),
    [ColumnName] VARCHAR(128),
    [ColumnType] VARCHAR(50),
    [templateHeader] INT,
    [headergidx] INT
)
GO
CREATE TABLE [bookImportintestation] (
    [templateCode] INT NOT NULL,
    [templateHeader] INT NOT NULL,
    [headergidx] INT
)
GO
CREATE TABLE [m_bk_books] (
    [code] INT NOT NULL PRIMARY KEY,
    [description] VARCHAR(100)
)
GO
CREATE TABLE [m_bk_topics] (
    [code] INT NOT NULL PRIMARY KEY,
    [description] VARCHAR(100)
)
GO
-- commonTemplate < 0: a template of its own; > 0: a common template.
CREATE TABLE [m_bk_tp_templates] (
    [code] INT NOT NULL PRIMARY KEY,
    [description] VARCHAR(100),
    [topicCode] INT,
    [commonTemplate] INT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [m_bk_tp_columns] (
    [templateCode] INT,
    [topicCode] INT,
    [code] VARCHAR(50),
    [description] VARCHAR(100),
    [type] VARCHAR(50),
    [idx] INT,
    [ColumnType] VARCHAR(50)
)
GO

-- Templates, their fields, field help, header tabs and internal books (CLS_PLANTILLA, CLS_ControlBase,
-- CLS_GridColumnBase, CLS_TEMPLATEENCPAGES, CLS_INTERNALBOOKSTRUCT, CLS_INTERNALBOOK)
CREATE SCHEMA ebook
GO
CREATE TABLE ebook.[TEMPLATECONFIGS] (
    [id] INT IDENTITY(1,1) PRIMARY KEY,
    [template_id] INT,
    [template_desc] VARCHAR(50) NOT NULL,
    [template_longitud] INT DEFAULT 256,
    [parent_template_id] INT DEFAULT 0,
    [template_type] INT DEFAULT 0,
    [template_user] VARCHAR(50),
    [template_block] INT DEFAULT 0,
    [template_status] CHAR(1) DEFAULT 'A',
    [common_template] INT DEFAULT 0
)
GO
-- A template is the document of an internal book: DOCUMENTO and PLANTILLA find it by name, PLANTILLA with its block.
CREATE VIEW [DOCUMENTO] AS
    SELECT [id] AS [CVE_DOC], [template_desc] AS [DESC_DOC], CASE [template_status] WHEN 'A' THEN 'ACTIVO' ELSE 'INACTIVO' END AS [ESTADO]
    FROM ebook.[TEMPLATECONFIGS]
GO
CREATE VIEW [PLANTILLA] AS
    SELECT d.[CVE_DOC] AS [CVE_PLA], d.[DESC_DOC], d.[ESTADO], b.[CVE_BLOQ] AS [TIPO_BLOQ]
    FROM [DOCUMENTO] d LEFT JOIN [BLOQUES] b ON b.[CVE_DOC] = d.[CVE_DOC]
GO
CREATE PROCEDURE eb_saveplantilla @TIPO_DOC INT, @DESC_DOC VARCHAR(50), @ULT_PASW VARCHAR(50), @ALTO_PNLENC INT, @PLANTILLAPADRE INT,
    @CVE_BLOQ INT, @ESTATUS CHAR(1), @CommonTemplate INT, @accion VARCHAR(10)
AS
    DECLARE @id INT
    IF @accion = 'insert'
    BEGIN
        INSERT INTO ebook.[TEMPLATECONFIGS] ([template_desc], [template_longitud], [parent_template_id], [template_type], [template_user], [template_block], [template_status], [common_template])
        VALUES (@DESC_DOC, @ALTO_PNLENC, @PLANTILLAPADRE, @TIPO_DOC, @ULT_PASW, @CVE_BLOQ, @ESTATUS, @CommonTemplate)
        SET @id = SCOPE_IDENTITY()
        UPDATE ebook.[TEMPLATECONFIGS] SET [template_id] = @id WHERE [id] = @id
    END
    SELECT @id AS [CVE_DOC]
GO
CREATE PROCEDURE eb_get_template_conf @id INT
AS
    SELECT [template_type] AS [TIPO_DOC], [template_desc] AS [DESC_DOC], [template_user] AS [ULT_PASW], [template_longitud] AS [ALTO_PNLENC],
        [parent_template_id] AS [PLANTILLAPADRE], [template_block] AS [CVE_BLOQ], [template_status] AS [ESTATUS]
    FROM ebook.[TEMPLATECONFIGS] WHERE [id] = @id
GO
-- Action 4 deletes the template (CLS_PLANTILLA.deletelog passes its id twice).
CREATE PROCEDURE eb_save_import_configuration @template_id INT, @book_id INT, @accion INT
AS
    IF @accion = 4
        DELETE FROM ebook.[TEMPLATECONFIGS] WHERE [id] = @template_id
    SELECT @@ROWCOUNT
GO
-- The views of a template are the templates made from it.
CREATE PROCEDURE eb_views_fromTemplate @id INT
AS
    SELECT [template_id], [template_desc] FROM ebook.[TEMPLATECONFIGS] WHERE [parent_template_id] = @id ORDER BY [template_desc]
GO
-- Header fields of a template (CLS_ControlBase.Insert/Update_): capture fields carry cmdtype, text fields a letter,
-- data fields neither.
CREATE TABLE [baseNG_ControlesEbook] (
    [composite_ID] INT IDENTITY(1,1) PRIMARY KEY,
    [ID] INT, [idPlantilla] INT, [descripcion] VARCHAR(50), [cmdtype] VARCHAR(1), [configuracion] INT DEFAULT 0,
    [obligatorio] VARCHAR(1), [posX] INT, [posY] INT, [idLinkaCapitulo] INT, [longitud] INT, [tabindex] INT, [width] INT,
    [nombreColumna] VARCHAR(50), [campo_padre] VARCHAR(50), [campo_filtro] VARCHAR(50), [NombreCampoBNG] VARCHAR(50),
    [EsCampoLlaveBNG] VARCHAR(2), [tablaBNG] INT DEFAULT 0, [oculto] VARCHAR(2), [ActualizaChecka] VARCHAR(2), [password] VARCHAR(2),
    [TablaPassword] INT, [webservice] VARCHAR(50), [duplicado] VARCHAR(2), [multiple] VARCHAR(2), [sololectura] VARCHAR(2),
    [esCampoBase] VARCHAR(1), [relacional] VARCHAR(2), [nombre] VARCHAR(50), [documentacion] VARCHAR(200),
    [validacion] VARCHAR(200), [formula] VARCHAR(1000), [letra] VARCHAR(2), [OrdenCalculo] INT, [LinkToBook] INT, [LinkaVista] INT,
    [validacionEspecial] VARCHAR(200), [funcionEspecial] VARCHAR(200), [funcionAutomatica] VARCHAR(200), [DefValue] VARCHAR(200),
    [HourType] INT, [PAGEINDEX] INT, [multilinea] VARCHAR(1), [FieldIsEmail] INT, [EnvironmentVariable] INT,
    [DisplayFormat] VARCHAR(50), [FunctionInParameters] VARCHAR(200), [FunctionOutParameters] VARCHAR(200)
)
GO
CREATE TABLE [baseNG_ControlesEbookPlantilla] (
    [composite_ID] INT, [nombre] VARCHAR(50), [descripcion] VARCHAR(50), [configuracion] INT DEFAULT 0, [longitud] INT, [width] INT,
    [campo_padre] VARCHAR(50), [campo_filtro] VARCHAR(50), [NombreCampoBNG] VARCHAR(50), [EsCampoLlaveBNG] VARCHAR(2), [tablaBNG] INT,
    [password] VARCHAR(2), [tablapassword] INT, [webservice] VARCHAR(50), [duplicado] VARCHAR(2), [multiple] VARCHAR(2),
    [relacional] VARCHAR(2), [documentacion] VARCHAR(200), [validacion] VARCHAR(200), [formula] VARCHAR(1000), [OrdenCalculo] INT,
    [LinkToBook] INT, [LinkaVista] INT, [validacionEspecial] VARCHAR(200), [funcionEspecial] VARCHAR(200),
    [funcionAutomatica] VARCHAR(200), [HourType] INT, [multilinea] VARCHAR(1), [FieldIsEmail] INT,
    [FunctionInParameters] VARCHAR(200), [FunctionOutParameters] VARCHAR(200)
)
GO
-- A field with a library table (tablaBNG) is shown as a list.
CREATE PROCEDURE eb_getTemplateFields @id INT, @tipo_sec VARCHAR(20) = NULL
AS
    SELECT CASE WHEN [tablaBNG] > 0 THEN 1 ELSE 0 END AS [ESLIBRERIA], [descripcion] AS [NOMBRE], [obligatorio] AS [OBLIGATORIO], [configuracion] AS [CONFIGURACION],
        [campo_padre] AS [CAMPOPADRE], [campo_filtro] AS [CAMPOFILTRO], [tablaBNG] AS [TABLA_BNG], [NombreCampoBNG] AS [NOMBRE_CAMPO_BNG],
        [EsCampoLlaveBNG] AS [ES_CAMPO_LLAVE_BNG], [idPlantilla] AS [Id_Template], [oculto] AS [Oculto], [sololectura] AS [SoloLectura],
        [longitud] AS [Longitud], [width] AS [WIDTH], [tabindex] AS [TABINDEX], [composite_ID] AS [ID_Datos], [duplicado] AS [Duplicado],
        [multiple] AS [ESMULTIPLE], [esCampoBase] AS [ESCAMPOBASE], [relacional] AS [RELACIONADO], [nombre] AS [CLAVE], [documentacion] AS [DOCUMENTACION],
        [validacionEspecial] AS [VALIDACIONESP], [funcionEspecial] AS [FUNCIONESP], [funcionAutomatica] AS [FUNCIONAUTO], [DefValue], [HourType] AS [UseTime]
    FROM [baseNG_ControlesEbook] WHERE [idPlantilla] = @id AND [cmdtype] IS NOT NULL ORDER BY [tabindex]
GO
CREATE PROCEDURE eb_getTemplateImage @id INT, @tipo_sec VARCHAR(20) = NULL
AS
    SELECT [descripcion] AS [IMAGENES], [obligatorio] AS [Mandatory], [configuracion] AS [CONFIGURACION], [campo_padre] AS [CAMPOPADRE],
        [campo_filtro] AS [CAMPOFILTRO], [tablaBNG] AS [TABLA_BNG], [NombreCampoBNG] AS [NOMBRE_CAMPO_BNG], [EsCampoLlaveBNG] AS [ES_CAMPO_LLAVE_BNG],
        [idPlantilla] AS [Id_Template], [oculto] AS [Oculto], [sololectura] AS [SoloLectura], [tabindex] AS [TABINDEX], [password] AS [Password],
        [TablaPassword] AS [TABLAPASSW], [composite_ID] AS [ID_Datos], [webservice] AS [WebService], [duplicado] AS [Duplicado], [esCampoBase] AS [ESCAMPOBASE],
        [relacional] AS [RELACIONADO], [nombre] AS [CLAVE], [documentacion] AS [DOCUMENTACION], [validacionEspecial] AS [VALIDACIONESP],
        [funcionEspecial] AS [FUNCIONESP], [funcionAutomatica] AS [FUNCIONAUTO]
    FROM [baseNG_ControlesEbook] WHERE [idPlantilla] = @id AND [cmdtype] IS NULL AND [letra] IS NULL ORDER BY [tabindex]
GO
CREATE PROCEDURE eb_getTemplateText @id INT, @tipo_sec VARCHAR(20) = NULL
AS
    SELECT [descripcion] AS [TEMPLATETEXT_DESC], [obligatorio] AS [Mandatory], [configuracion] AS [CONFIGURACION], [campo_padre] AS [CAMPOPADRE],
        [campo_filtro] AS [CAMPOFILTRO], [tablaBNG] AS [TABLA_BNG], [NombreCampoBNG] AS [NOMBRE_CAMPO_BNG], [EsCampoLlaveBNG] AS [ES_CAMPO_LLAVE_BNG],
        [idPlantilla] AS [Id_Template], [oculto] AS [Oculto], [sololectura] AS [SoloLectura], [tabindex] AS [TABINDEX], [validacion] AS [Validacion],
        [composite_ID] AS [TABLEDATAID], [formula] AS [Formula], [OrdenCalculo] AS [ORDENCALCULO], [letra] AS [Letra], [esCampoBase] AS [ESCAMPOBASE],
        [relacional] AS [RELACIONADO], [nombre] AS [CLAVE], [documentacion] AS [DOCUMENTACION], [validacionEspecial] AS [VALIDACIONESP],
        [funcionEspecial] AS [FUNCIONESP], [funcionAutomatica] AS [FUNCIONAUTO], [LinkaVista] AS [LINKAVISTA], [DefValue]
    FROM [baseNG_ControlesEbook] WHERE [idPlantilla] = @id AND [cmdtype] IS NULL AND [letra] IS NOT NULL ORDER BY [tabindex]
GO
-- Grid columns of a template (CLS_GridColumnBase)
CREATE TABLE [TPLANTILLACAMPOS] (
    [ID_DATOS] INT IDENTITY(1,1) PRIMARY KEY,
    [ID] INT, [ID_PLANTILLA] INT, [DESCRIPCION] VARCHAR(50), [TIPO] VARCHAR(10), [CONFIGURACION] INT DEFAULT 0, [OBLIGATORIO] VARCHAR(1),
    [LONGITUD] INT, [TABINDEX] INT, [ANCHO] INT, [NOMBRECOLUMNA] VARCHAR(50), [CAMPO_PADRE] VARCHAR(50), [CAMPO_FILTRO] VARCHAR(50),
    [NOMBRE_CAMPO_BNG] VARCHAR(50), [ES_CAMPO_LLAVE_BNG] VARCHAR(2), [TABLA_BNG] INT, [OCULTO] VARCHAR(2), [ACTUALIZA_CHEK] VARCHAR(2),
    [PASSWORD] VARCHAR(2), [TABLAPASSWORD] INT, [WS] VARCHAR(50), [DUPLICADO] VARCHAR(2), [MULTIPLE] VARCHAR(2), [SOLO_LECTURA] VARCHAR(2),
    [RELACIONAL] VARCHAR(2), [NOMBRE] VARCHAR(50), [DOCUMENTACION] VARCHAR(200), [VALIDACION] VARCHAR(200), [FORMULA] VARCHAR(1000),
    [LETRA] VARCHAR(2), [ORDEN_CALCULO] INT, [LINKTOBOOK] INT, [LINKTOVIEW] INT, [TOTALIZABLE] INT, [VALIDACION_ESPECIAL] VARCHAR(200),
    [FUNCION_ESPECIAL] VARCHAR(200), [FUNCION_AUTOMATICA] VARCHAR(200), [DEFVALUE] VARCHAR(200), [HOURTYPE] INT, [ENVIRONMENTVARIABLE] INT,
    [DISPLAYFORMAT] VARCHAR(50), [FUNCTIONINPARAMETERS] VARCHAR(200), [FUNCTIONOUTPARAMETERS] VARCHAR(200)
)
GO
-- Field help: the help table (TAB_EST) chosen for a template's field
CREATE TABLE [TEMPLATEFIELDHELP] (
    [TEMPLATE_ID] INT NOT NULL,
    [FIELD_NAME] VARCHAR(50) NOT NULL,
    [HELP_TAB_ID] INT NOT NULL
)
GO
CREATE PROCEDURE eb_saveHelpInfo @tabId INT, @templateCode INT, @fieldName VARCHAR(50)
AS
    DELETE FROM [TEMPLATEFIELDHELP] WHERE [TEMPLATE_ID] = @templateCode AND [FIELD_NAME] = @fieldName
    INSERT INTO [TEMPLATEFIELDHELP] ([TEMPLATE_ID], [FIELD_NAME], [HELP_TAB_ID]) VALUES (@templateCode, @fieldName, @tabId)
GO
CREATE PROCEDURE eb_getHelpInfo @templateCode INT, @fieldName VARCHAR(50)
AS
    SELECT h.[HELP_TAB_ID], t.[Descrip] AS [HELP_DESC]
    FROM [TEMPLATEFIELDHELP] h LEFT JOIN [TAB_EST] t ON t.[Tab_id] = h.[HELP_TAB_ID]
    WHERE h.[TEMPLATE_ID] = @templateCode AND h.[FIELD_NAME] = @fieldName
GO
CREATE PROCEDURE eb_getHelpTableData @tabId INT, @maxRows INT
AS
    SELECT TOP (@maxRows) [TabNom] AS [HELP_TABLE_SOURCE], [Campo1] AS [HELP_SOURCE_FIELD] FROM [TAB_EST] WHERE [Tab_id] = @tabId
GO
-- Internal books: the fields each registers (by template id for BOOK_DOC, by block id for BOOK_DET), and the tables
-- each stores its rows in (internal_tables2, by the book's DOCUMENTO id once the book is made).
CREATE TABLE [INTERNAL_BOOK_BLOQUE] (
    [COD_BLOQ] INT NOT NULL,
    [NOMBRE_CAMPO] VARCHAR(150) NOT NULL,
    [NOMBRE_CLAVE] VARCHAR(100),
    [TIPO_DATO] VARCHAR(50),
    [ESTADO] VARCHAR(10) DEFAULT 'ACTIVO'
)
GO
CREATE TABLE [INTERNAL_BOOK_TABLES] (
    [BOOK_NAME] VARCHAR(50) NOT NULL,
    [SECTION] VARCHAR(20) NOT NULL,
    [TABLE_NAME] VARCHAR(128) NOT NULL
)
GO
CREATE VIEW [internal_tables2] AS
    SELECT d.[CVE_DOC] AS [it2_it_id], t.[SECTION] AS [it2_section], t.[TABLE_NAME] AS [it2_value]
    FROM [INTERNAL_BOOK_TABLES] t JOIN [DOCUMENTO] d ON d.[DESC_DOC] = t.[BOOK_NAME]
GO
-- Header tabs of the templates (book TemplatePages_Sist): one table holds the tabs and their state (MOD -4 = deleted).
CREATE TABLE [TEMPLATEPAGES] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [num_doc] INT,
    [TemplateId] INT NOT NULL,
    [PageName] VARCHAR(50) NOT NULL,
    [PageDescription] VARCHAR(500),
    [PageOrder] INT DEFAULT 0,
    [AUTHOR_INPUT] VARCHAR(50),
    [MOD] INT DEFAULT 0
)
GO
INSERT INTO [INTERNAL_BOOK_TABLES] ([BOOK_NAME], [SECTION], [TABLE_NAME]) VALUES ('TemplatePages_Sist', 'enc_tablename', 'TEMPLATEPAGES')
INSERT INTO [INTERNAL_BOOK_TABLES] ([BOOK_NAME], [SECTION], [TABLE_NAME]) VALUES ('TemplatePages_Sist', 'det_tablename', 'TEMPLATEPAGES')
GO

-- Template filters (CLS_TEMPLATEFILTERS): header and detail rows of the internal book
-- TemplateFilters_Sist, whose table names internal_tables2 gives. rtfd_ask is compared with 1 (an int).
CREATE TABLE [TemplateFilters_Enc] (
    [rtf_id] INT IDENTITY(1,1) PRIMARY KEY,
    [rtf_dateupd] DATETIME,
    [rtf_user] VARCHAR(50),
    [tpl_id] INT,
    [rtf_filter] VARCHAR(4000),
    [rtf_querydesc] VARCHAR(1000),
    [rtf_modified_query] BIT DEFAULT 0,
    [rtf_deleted] BIT NOT NULL DEFAULT 0
)
GO
CREATE TABLE [TemplateFilters_Det] (
    [rtfd_id] INT IDENTITY(1,1) PRIMARY KEY,
    [rtf_id] INT NOT NULL,
    [rtf_dateupd] DATETIME,
    [rtf_user] VARCHAR(50),
    [rtfd_name] VARCHAR(150),
    [rtfd_concat] VARCHAR(3),
    [rtfd_descfield] VARCHAR(150),
    [rtfd_field] VARCHAR(128),
    [rtfd_typefield] VARCHAR(50),
    [rtfd_typesec] VARCHAR(10),
    [rtfd_operator] VARCHAR(20),
    [rtfd_value] VARCHAR(1000),
    [rtfd_ask] INT DEFAULT 0,
    [rtfd_deleted] BIT NOT NULL DEFAULT 0
)
GO
-- The tables of the internal book TemplateFilters_Sist (internal_tables2 reads them once checkBookStruct made the book).
INSERT INTO [INTERNAL_BOOK_TABLES] ([BOOK_NAME], [SECTION], [TABLE_NAME]) VALUES ('TemplateFilters_Sist', 'enc_tablename', 'TemplateFilters_Enc')
INSERT INTO [INTERNAL_BOOK_TABLES] ([BOOK_NAME], [SECTION], [TABLE_NAME]) VALUES ('TemplateFilters_Sist', 'det_tablename', 'TemplateFilters_Det')
GO

-- Reports and workspaces (CLS_Reportes, CLS_WORKSPACE, CLS_BLOQUE.refreshWorkSpace, ModFunciones.reconstructEnc).
-- A workspace's own tables are named by its block: the header table BLOQUES_AREAS.TAB_ENC (Account, the
-- report's columns, CVE_DOC, Encrip, [User]), its per-user copy <TAB_ENC>_<Iniciales>, ELB_<TAB_ENC> (the
-- workspace query's columns, among them CVE_DOC, CONS, BG, CVE_BLOQ, FOL_ACT, BG_IMPORT, ULT_PASW, ULT_ACC and
-- AUTHOR_UPDATE), eLbMisProcess<CVE_BLOQ> (the workspace report) and the procedure eBookmisProcess<cve_campo>,
-- which gives the workspace's filter rows in the columns of CONSULTAS_PREGUNTAS.
CREATE TABLE [CONSULTAS] (
    [id] INT IDENTITY(1,1) PRIMARY KEY,
    [Descripcion] VARCHAR(100) NOT NULL,
    [SQL_CONSULTA1] NVARCHAR(4000), [SQL_CONSULTA2] NVARCHAR(4000), [SQL_CONSULTA3] NVARCHAR(4000),
    [base] BIT DEFAULT 0,
    [reporte1] NVARCHAR(4000), [reporte2] NVARCHAR(4000), [reporte3] NVARCHAR(4000),
    [reporte_x] INT DEFAULT 1,
    [IDTABLERO] INT DEFAULT 0,
    [commonTemplate] BIT DEFAULT 0,
    [CAMPO6] VARCHAR(128),
    [IDESTATUS] CHAR(1) NOT NULL DEFAULT 'A'
)
GO
-- The questions a report asks before it runs (ID_CONF = CONSULTAS.id).
CREATE TABLE [CONSULTAS_PREGUNTAS] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [ID_CONF] INT NOT NULL,
    [VARIABLE] VARCHAR(50) NOT NULL,
    [DESCRIPCION] VARCHAR(100),
    [COMPARATIVO] VARCHAR(20),
    [TIPO_DATO] VARCHAR(20),
    [TABLADATO] VARCHAR(128),
    [CAMPO] VARCHAR(128),
    [DEFVALUE] VARCHAR(100)
)
GO
-- The workspace columns that CLS_BLOQUE.refreshWorkSpace reads besides the blocks' own.
ALTER TABLE [BLOQUES] ADD [cve_campo] INT NULL, [ReportEncrypt] BIT NULL
GO
-- One report, or every active one when no id is given.
CREATE PROCEDURE SP_REPORTE_CONS @id INT = NULL
AS
    SELECT [id], [Descripcion], [SQL_CONSULTA1], [SQL_CONSULTA2], [SQL_CONSULTA3], [base], [reporte1], [reporte2], [reporte3],
           [reporte_x], [IDTABLERO], [CAMPO6], [IDESTATUS], [commonTemplate]
    FROM [CONSULTAS] WHERE [IDESTATUS] = 'A' AND (@id IS NULL OR [id] = @id) ORDER BY [id]
GO
-- A new report; gives back its id.
CREATE PROCEDURE SP_REPORT_CONS @Descripcion VARCHAR(100), @SQL_CONSULTA1 NVARCHAR(4000), @SQL_CONSULTA2 NVARCHAR(4000),
    @SQL_CONSULTA3 NVARCHAR(4000), @base BIT, @reporte1 NVARCHAR(4000), @reporte2 NVARCHAR(4000), @reporte3 NVARCHAR(4000),
    @reporte_x INT, @IDTABLERO INT, @commonTemplate BIT, @CAMPO6 VARCHAR(128), @IDESTATUS CHAR(1)
AS
    INSERT INTO [CONSULTAS] ([Descripcion], [SQL_CONSULTA1], [SQL_CONSULTA2], [SQL_CONSULTA3], [base], [reporte1], [reporte2], [reporte3],
                             [reporte_x], [IDTABLERO], [commonTemplate], [CAMPO6], [IDESTATUS])
    VALUES (@Descripcion, @SQL_CONSULTA1, @SQL_CONSULTA2, @SQL_CONSULTA3, @base, @reporte1, @reporte2, @reporte3,
            @reporte_x, @IDTABLERO, @commonTemplate, @CAMPO6, ISNULL(@IDESTATUS, 'A'))
    SELECT CAST(SCOPE_IDENTITY() AS INT)
GO
CREATE PROCEDURE SP_REPORT_PARAM_CONS @id INT
AS
    SELECT [VARIABLE], [DESCRIPCION], [COMPARATIVO], [TIPO_DATO], [TABLADATO], [CAMPO], [DEFVALUE], [ID_CONF]
    FROM [CONSULTAS_PREGUNTAS] WHERE [ID_CONF] = @id ORDER BY [ID]
GO
-- Logical delete of a catalogue row; catalogue 43 is the reports. Gives back the rows marked.
CREATE PROCEDURE SP_DLT_CATALOGO @id INT, @catalogo INT
AS
    UPDATE [CONSULTAS] SET [IDESTATUS] = 'B' WHERE [id] = @id AND @catalogo = 43
    SELECT @@ROWCOUNT
GO
