Imports CYBELIO.Trends.Data
Imports Serilog

Namespace CYBELIO.Trends.Business
    ''' <summary>
    ''' Keeps the logger and data access it was given and hands them out unchanged through
    ''' IBusinessLogic; neither can be swapped after construction.
    ''' </summary>
    Public Class BusinessLogic
        Implements IBusinessLogic

        Public Sub New(logger As ILogger, dataAccess As IDataAccess)
            Me.Logger = logger
            Me.DataAccess = dataAccess
        End Sub

        Public ReadOnly Property Logger As ILogger Implements IBusinessLogic.Logger
        Public ReadOnly Property DataAccess As IDataAccess Implements IBusinessLogic.DataAccess
    End Class
End Namespace
