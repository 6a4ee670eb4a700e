Namespace CYBELIO.Trends.Data.TrendsGlobals
    ''' <summary>The state shared by the whole program: the signed-in user, the system and the bar.</summary>
    Public Class GlobalVars
        Public Shared DBName As String = "TrendsSQL"
    End Class
End Namespace
