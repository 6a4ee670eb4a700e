Imports CYBELIO.Trends.Data.TrendsGlobals
Imports Serilog

Namespace CYBELIO.Trends.Data
    ''' <summary>
    ''' The database integrity check that a support code asks for at sign-in
    ''' (ImmediateAction = DBINTEGRITYCHECK): DBCC CHECKDB on the working database, reported in
    ''' Passed and the log. Without that request nothing runs.
    ''' </summary>
    Public Class CheckDatabases
        Public ReadOnly Property Ran As Boolean
        Public ReadOnly Property Passed As Boolean

        Public Sub New(dataAccess As IDataAccess, logger As ILogger)
            If GlobalVars.ImmediateAction <> TrendsAction.DBINTEGRITYCHECK Then Return
            Ran = True
            Try
                dataAccess.ExecuteCommand("DBCC CHECKDB WITH NO_INFOMSGS", Nothing, 3600)
                Passed = True
                logger.Here().Information("Integrity check of {Database} passed.", GlobalVars.DBName)
            Catch ex As Exception
                logger.Here().Error(ex, "Integrity check of {Database} failed.", GlobalVars.DBName)
            End Try
        End Sub
    End Class
End Namespace
