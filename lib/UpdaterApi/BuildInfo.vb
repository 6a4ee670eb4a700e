Namespace UpdaterApi.Dto
    ''' <summary>One build of a product, as the update service describes it and as the build file records it.</summary>
    Public Class BuildInfo
        Public Property BuildId As Integer
        Public Property Version As String = ""
        Public Property Mandatory As Boolean
    End Class
End Namespace
