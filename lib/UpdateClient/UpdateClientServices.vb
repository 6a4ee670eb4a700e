Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports Serilog
Imports UpdaterApi.Dto

Namespace UpdateClient.Services.Models
    ''' <summary>An address of the update service.</summary>
    Public Class UpdateLocation
        ''' <summary>
        ''' Defaults to "" rather than Nothing, so TrimEnd in GetLatestMandatoryBuildInfo never
        ''' meets a null.
        ''' </summary>
        Public Property BaseUri As String = ""
    End Class

    ''' <summary>Who asks for updates: the site, the institution and the product.</summary>
    Public Class ClientSettings
        Public Property SiteCode As Integer
        Public Property InstitutionCode As Integer
        Public Property ProductId As Integer
        ''' <summary>
        ''' The order of this list is the order in which locations are tried.
        ''' </summary>
        Public Property UpdateLocations As New List(Of UpdateLocation)
    End Class
End Namespace

Namespace UpdateClient.Services.Helpers
    ''' <summary>The installed build, as recorded in build.json in the program's folder.</summary>
    Public Class TrendsUpdater
        Public Shared ReadOnly Property BuildFile As String
            Get
                ' This resolves against the application's base directory, not the current working
                ' directory.
                Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "build.json")
            End Get
        End Property

        ''' <summary>The installed build; BuildId 0 when no build file was written yet.</summary>
        Public Async Function GetCurrentBuildFromFile() As Task(Of BuildInfo)
            ' With no file, the result is a fresh BuildInfo: BuildId 0, Version "" and Mandatory
            ' False.
            If Not IO.File.Exists(BuildFile) Then Return New BuildInfo
            Using reader As New IO.StreamReader(BuildFile)
                ' ConfigureAwait(False) lets the rest run off the caller's synchronization
                ' context; the reader stays open until deserializing is done.
                Return New JavaScriptSerializer().Deserialize(Of BuildInfo)(Await reader.ReadToEndAsync().ConfigureAwait(False))
            End Using
        End Function
    End Class

    ''' <summary>Asks the update service about builds, trying each configured location in turn.</summary>
    Public Class ClientApiHelper
        ''' <summary>
        ''' Shared by every call. It stays Nothing until InitializeClient runs, and the fetch below
        ''' throws until then.
        ''' </summary>
        Private Shared settings As Models.ClientSettings
        ''' <summary>
        ''' This captures Log.Logger when the type is first used, so a logger configured later is
        ''' used only if passed through InitializeClient.
        ''' </summary>
        Private Shared logger As ILogger = Log.Logger
        ''' <summary>
        ''' One HttpClient is reused for every request. With three locations that all time out, a
        ''' single call can wait about 90 seconds.
        ''' </summary>
        Private Shared ReadOnly client As New HttpClient With {.Timeout = TimeSpan.FromSeconds(30)}

        Public Shared Sub InitializeClient(logger As ILogger, settings As Models.ClientSettings)
            ' A Nothing logger falls back to the global Serilog logger, so the warning calls below
            ' always have a target.
            ClientApiHelper.logger = If(logger, Log.Logger)
            ClientApiHelper.settings = settings
        End Sub

        ''' <summary>The newest build that must be installed: GET {BaseUri}/api/builds/latest-mandatory.</summary>
        Public Shared Async Function GetLatestMandatoryBuildInfo() As Task(Of BuildInfo)
            ' A precondition: InitializeClient must have been called with at least one location.
            If settings Is Nothing OrElse settings.UpdateLocations.Count = 0 Then Throw New InvalidOperationException("The update client has no update location.")
            Dim lastError As Exception = Nothing
            For Each location In settings.UpdateLocations
                ' TrimEnd drops any trailing slash, so a base of host/ and of host both join with
                ' a single slash. The three codes are integers and need no escaping.
                Dim uri = $"{location.BaseUri.TrimEnd("/"c)}/api/builds/latest-mandatory?siteCode={settings.SiteCode}&institutionCode={settings.InstitutionCode}&productId={settings.ProductId}"
                Try
                    Using response = Await client.GetAsync(uri).ConfigureAwait(False)
                        ' A status outside the 2xx range throws here, which moves on to the next
                        ' location.
                        response.EnsureSuccessStatusCode()
                        ' The first location that answers wins, and later locations are never
                        ' contacted.
                        Return New JavaScriptSerializer().Deserialize(Of BuildInfo)(Await response.Content.ReadAsStringAsync().ConfigureAwait(False))
                    End Using
                Catch ex As Exception
                    ' The exception is logged with the URI, and only the last one is kept for the
                    ' final error.
                    logger.Warning(ex, "Update service {Uri} did not answer", uri)
                    lastError = ex
                End Try
            Next
            ' This is reached only when every location failed; the inner exception is the last
            ' location's error.
            Throw New InvalidOperationException("No update location answered.", lastError)
        End Function
    End Class
End Namespace
