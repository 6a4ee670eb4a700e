' Builds the Autofac container that maps each application interface to its concrete class, so
' Program.Main can resolve IApp and everything it depends on.
Imports Autofac
Imports Serilog

Namespace Configuration
    Public Module ContainerConfig

        ''' <summary>
        ''' Setup Injection
        ''' </summary>
        ''' <returns>Container for Autofac DI.</returns>
        Public Function Configure() As IContainer
            Dim builder = New ContainerBuilder()

            builder.RegisterType(Of App).As(Of IApp)()
            builder.RegisterType(Of BusinessLogic).As(Of IBusinessLogic)
            builder.RegisterType(Of DataAccess).As(Of IDataAccess)
            builder.RegisterType(Of MainMenuSettings).As(Of IMainMenuSettings)
            ' SingleInstance means GetLogger runs once and every component asking for ILogger
            ' shares that one logger.
            builder.Register(Of ILogger)(Function(c, p) GetLogger()).SingleInstance()

            Return builder.Build()
        End Function

    End Module
End Namespace
