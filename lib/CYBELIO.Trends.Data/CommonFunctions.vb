Namespace CYBELIO.Trends.Data
    Public NotInheritable Class CommonFunctions
        Private Sub New()
        End Sub

        ''' <summary>The last length characters of a value as text; Nothing and DBNull give "".</summary>
        Public Shared Function Right(value As Object, length As Integer) As String
            Dim text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
            Return If(text.Length <= length, text, text.Substring(text.Length - length))
        End Function
    End Class
End Namespace
