Imports CYBELIO.Trends.Data
Imports Serilog

Namespace CYBELIO.Trends.Business
    ''' <summary>The services a form or module needs: the shared logger and the data access.</summary>
    Public Interface IBusinessLogic
        ReadOnly Property Logger As ILogger
        ReadOnly Property DataAccess As IDataAccess
    End Interface
End Namespace
