Imports Ionic.Zip

Namespace CYBELIO.Trends.Data.BLL
    Public NotInheritable Class GeneralLookupsBLL
        Private Sub New()
        End Sub

        ''' <summary>Extracts every entry of a (password-protected) zip archive into a folder, overwriting.</summary>
        Public Shared Sub UnzipFile(zipPath As String, extractFolder As String, password As String)
            Using zip = ZipFile.Read(zipPath)
                zip.Password = password
                zip.ExtractAll(extractFolder, ExtractExistingFileAction.OverwriteSilently)
            End Using
        End Sub

        ''' <summary>The width in pixels of the text drawn in that font.</summary>
        Public Shared Function WidthOfText(text As String, fontName As String, fontSize As Single) As Integer
            Using font As New Font(fontName, fontSize)
                Return TextRenderer.MeasureText(text, font).Width
            End Using
        End Function
    End Class
End Namespace
