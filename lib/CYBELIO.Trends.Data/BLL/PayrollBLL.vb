Imports Serilog

Namespace CYBELIO.Trends.Data.BLL
    Public Class PayrollBLL
        Implements IDisposable

        Private ReadOnly logger As ILogger
        Private ReadOnly dataAccess As IDataAccess

        Public Sub New(logger As ILogger, dataAccess As IDataAccess)
            Me.logger = logger
            Me.dataAccess = dataAccess
        End Sub

        ''' <summary>
        ''' Tax_Limits holds one row per tax year (TXLM_year). When the current year has none, the
        ''' newest earlier year's row is copied forward as this year's, to be edited from there.
        ''' </summary>
        Public Sub UpdateTaxTablesForCurrentYear()
            ' The year comes from the local clock. The first call in a new calendar year does the
            ' copy, and later calls find that row and stop.
            Dim year = Date.Today.Year
            Dim current = dataAccess.GetDataTable("SELECT TXLM_autoinc_key FROM Tax_Limits WHERE TXLM_year = @Year", {"@Year", year}, 120)
            ' A failed query (Nothing) returns here as well, so no copy is tried when the check
            ' itself could not run.
            If current Is Nothing OrElse current.Rows.Count > 0 Then Return

            ' TOP 1 with ORDER BY TXLM_year DESC picks the newest earlier year. For example, rows
            ' for Y-2 and Y-1 with the current year Y copy the Y-1 row.
            Dim latest = dataAccess.GetDataTable("SELECT TOP 1 * FROM Tax_Limits WHERE TXLM_year < @Year ORDER BY TXLM_year DESC", {"@Year", year}, 120)
            If latest Is Nothing OrElse latest.Rows.Count = 0 Then
                logger.Here().Warning("No tax limits to carry into {Year}.", year)
                Return
            End If

            ' Only the key column is left out; every other column that SELECT * returned is copied
            ' by name.
            Dim columns = latest.Columns.Cast(Of DataColumn)().Where(Function(c) Not c.ColumnName.Equals("TXLM_autoinc_key", StringComparison.OrdinalIgnoreCase)).ToList()
            Dim args As New List(Of Object)
            For i = 0 To columns.Count - 1
                Dim value = latest.Rows(0)(columns(i))
                args.Add("@p" & i)
                ' Parameters are numbered by column position. For example, with columns TXLM_year
                ' and X, @p0 is the current year and @p1 is X's old value.
                args.Add(If(columns(i).ColumnName.Equals("TXLM_year", StringComparison.OrdinalIgnoreCase), CObj(year), value))
            Next
            ' The names are bracketed so reserved words still parse. Both lists use the same
            ' index, which keeps each name beside its value.
            dataAccess.ExecuteCommand($"INSERT INTO Tax_Limits ({String.Join(", ", columns.Select(Function(c) "[" & c.ColumnName & "]"))}) " &
                                      $"VALUES ({String.Join(", ", columns.Select(Function(c, i) "@p" & i))})", args.ToArray(), 120)
            logger.Here().Information("Tax limits of {From} carried into {Year}.", latest.Rows(0)("TXLM_year"), year)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
