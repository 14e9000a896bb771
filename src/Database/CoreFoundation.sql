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
IF OBJECT_ID('INTERNAL_BOOK_TABLES') IS NOT NULL
BEGIN
    INSERT INTO [INTERNAL_BOOK_TABLES] ([BOOK_NAME], [SECTION], [TABLE_NAME]) VALUES ('TemplateFilters_Sist', 'enc_tablename', 'TemplateFilters_Enc')
    INSERT INTO [INTERNAL_BOOK_TABLES] ([BOOK_NAME], [SECTION], [TABLE_NAME]) VALUES ('TemplateFilters_Sist', 'det_tablename', 'TemplateFilters_Det')
END
GO
