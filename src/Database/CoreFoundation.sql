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
