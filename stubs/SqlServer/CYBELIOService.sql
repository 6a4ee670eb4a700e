-- Stands in for Microsoft SQL Server: the backup service's catalog (CYBELIOService), as
-- CybelioBackupService and CYBELIOBackupfrm use it. Load with --load CYBELIOService=CYBELIOService.sql

-- Catalogs the service backs up: CAT_NAME is the database (catalog) name on this server.
CREATE TABLE [dbo].[CATALOGS] (
    [CAT_AUTOINC_KEY] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CAT_NAME] [nvarchar](128) NOT NULL
)
GO

-- The service's heartbeat: one row, CYBELIO_DATETIME kept current by the service.
CREATE TABLE [dbo].[ADPCSYSTEM] (
    [CYBELIO_DATETIME] [datetime] NULL
)
GO

-- One row per request: rqid_type is CybelioBackupService.RequestIds; the service reports
-- req_percent (0, 10, 100) and sets req_complete to 1 when done.
CREATE TABLE [dbo].[Requests] (
    [req_autoinc_key] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [rqid_type] [int] NOT NULL,
    [req_comment] [varchar](255) NULL,
    [cat_autoinc_key] [int] NOT NULL,
    [req_percent] [int] NOT NULL DEFAULT (0),
    [req_complete] [int] NOT NULL DEFAULT (0)
)
GO
