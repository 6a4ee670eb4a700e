Imports Serilog

Namespace CYBELIO.Trends.Data
    ''' <summary>Adds the tables and columns this library relies on when a database lacks them.</summary>
    Public Class CheckTables
        Private Shared ReadOnly Statements As String() = {
            "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Trends_Settings') " &
                "CREATE TABLE Trends_Settings (Set_ComputerName varchar(100) NOT NULL, Set_AppName varchar(100) NOT NULL, " &
                "Set_Section varchar(100) NOT NULL, Set_Key varchar(100) NOT NULL, Set_Value varchar(4000) NULL)",
            "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'sys_info' AND COLUMN_NAME = 'SYSI_Guid') " &
                "ALTER TABLE [DBO].sys_info ADD SYSI_Guid varchar(36) NULL"}

        ''' <summary>Runs each check; one that fails is logged and the others still run.</summary>
        Public Sub CheckTablesTrends(dataAccess As IDataAccess, logger As ILogger)
            For Each statement In Statements
                Try
                    dataAccess.ExecuteCommand(statement, Nothing, 120)
                Catch ex As Exception
                    logger.Here().Error(ex, "Table check failed: {Sql}", statement)
                End Try
            Next
        End Sub
    End Class
End Namespace
