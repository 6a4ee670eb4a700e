Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.TrendsGlobals

Namespace CYBELIO.BoldCode

    ''' <summary>
    ''' Brings a fiscal year's dimension values (dim1_vals … dim12_vals) up to the state's code list.
    ''' </summary>
    Public Class BoldCode
        Private ReadOnly businessLogic As IBusinessLogic

        Public Sub New(businessLogic As IBusinessLogic)
            Me.businessLogic = businessLogic
        End Sub

        ''' <summary>
        ''' Reads the code list file (one value a line: dimension number|code|description; blank lines
        ''' and lines starting with # are skipped) and adds each value missing from that year's
        ''' dimension table, for the dimensions acct_dims lists for the year. With
        ''' replaceDescriptions, values already there take the file's description. Then stamps the
        ''' year's BoldCodeGM_updates row with the time and the number of values in the file.
        ''' </summary>
        ''' <param name="fileDate">The file's date as the caller saw it, for the log.</param>
        ''' <param name="showMessages">Tell the user how many values were added or changed.</param>
        ''' <returns>The number of values added or changed.</returns>
        Public Function DimensionUpdateASYNC(filePath As String, year As Integer, fileDate As String, showMessages As Boolean, replaceDescriptions As Boolean) As Task(Of Integer)
            Return Task.Run(Function() DimensionUpdate(filePath, year, fileDate, showMessages, replaceDescriptions))
        End Function

        Private Function DimensionUpdate(filePath As String, year As Integer, fileDate As String, showMessages As Boolean, replaceDescriptions As Boolean) As Integer
            Dim da = businessLogic.DataAccess
            Dim log = businessLogic.Logger
            log.Information("Dimension update for {Year} from {File} ({FileDate})", year, filePath, fileDate)

            Dim usedDims As New HashSet(Of Integer)
            For Each row As DataRow In da.GetDataTable("SELECT ADIM_col_number FROM acct_dims WHERE ADIM_year = @Year", {"@Year", year}, 600).Rows
                usedDims.Add(CInt(row(0)))
            Next

            Dim valuesInFile = 0, changed = 0
            For Each line In IO.File.ReadAllLines(filePath)
                If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
                Dim parts = line.Split({"|"c}, 3)
                Dim dimNumber As Integer
                If parts.Length < 3 OrElse Not Integer.TryParse(parts(0).Trim(), dimNumber) OrElse dimNumber < 1 OrElse dimNumber > 12 Then
                    log.Warning("Dimension update: line skipped: {Line}", line)
                    Continue For
                End If
                valuesInFile += 1
                If Not usedDims.Contains(dimNumber) Then Continue For

                Dim code = parts(1).Trim(), descr = Left(parts(2).Trim(), 60)
                Dim p = $"DMV{dimNumber}_"
                Dim args As Object() = {"@Year", year, "@Number", code, "@Descr", descr, "@User", Left(GlobalVars.UserName, 20)}
                Dim existing = da.DBLookupValue($"SELECT {p}descr FROM dim{dimNumber}_vals WHERE {p}year = @Year AND {p}number = @Number", args, 600)
                If existing Is Nothing OrElse IsDBNull(existing) Then
                    da.ExecuteCommand($"INSERT INTO dim{dimNumber}_vals ({p}year, {p}number, {p}descr, {p}Last_User) VALUES (@Year, @Number, @Descr, @User)", args, 600)
                    changed += 1
                ElseIf replaceDescriptions AndAlso CStr(existing) <> descr Then
                    da.ExecuteCommand($"UPDATE dim{dimNumber}_vals SET {p}descr = @Descr, {p}Last_User = @User WHERE {p}year = @Year AND {p}number = @Number", args, 600)
                    changed += 1
                End If
            Next

            da.ExecuteCommand("UPDATE BoldCodeGM_updates SET BCGM_UPDT_LastUpdate = getdate(), BCGM_UPDT_dimnum = @Count WHERE BCGM_UPDT_Fisyr = @Year",
                              {"@Count", valuesInFile, "@Year", year}, 600)
            log.Information("Dimension update for {Year}: {Changed} of {Count} values added or changed", year, changed, valuesInFile)
            If showMessages Then MessageBox.Show($"{changed} dimension values added or changed for {year}.", "Trends")
            Return changed
        End Function
    End Class
End Namespace
