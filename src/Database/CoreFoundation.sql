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
