' Run copies the injected business logic's data access and logger into modSettings first, then
' passes the same business logic to NewMain.
Imports CYBELIO.Trends.Business

Public Class App
	Implements IApp

	Public Sub New(ByVal businessLogic As IBusinessLogic)
		Me.BusinessLogic = businessLogic
	End Sub

	Public ReadOnly Property BusinessLogic As IBusinessLogic Implements IApp.BusinessLogic

	Public Sub Run() Implements IApp.Run
		modSettings.DataAccess = Me.BusinessLogic.DataAccess
		modSettings.Logger = Me.BusinessLogic.Logger
		NewMain(BusinessLogic)
	End Sub
End Class
