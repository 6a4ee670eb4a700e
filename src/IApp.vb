' Declares an application contract that exposes its business logic and a Run entry point.
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data

Public Interface IApp
    ReadOnly Property BusinessLogic As IBusinessLogic
    Sub Run()
End Interface
