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

-- Prompt configuration and spreadsheet import settings (CLS_CONFIGIMPORTEXCEL, CLS_FILE_VIRTUAL_CNF, model.vb)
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
