Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data

Namespace Trends_Export

    ''' <summary>Export Screen: writes a chosen table of the working database to a CSV file in the Trends exports folder.</summary>
    Public Class frmMain
        Inherits Form

        ''' <summary>
        ''' The form keeps this reference and reads both DataAccess and Logger from it in GetTables
        ''' and ExportTable.
        ''' </summary>
        Private ReadOnly businessLogic As IBusinessLogic
        ''' <summary>
        ''' Fill makes the list take whatever space the two bottom-docked controls leave.
        ''' </summary>
        Friend ReadOnly lstTables As New ListBox With {.Dock = DockStyle.Fill}
        Friend ReadOnly btnExport As New Button With {.Text = "Export to CSV", .Dock = DockStyle.Bottom, .Height = 30}
        ''' <summary>
        ''' Shows either the row count and file path of the last export or the message of the
        ''' exception it threw.
        ''' </summary>
        Friend ReadOnly lblResult As New Label With {.Dock = DockStyle.Bottom, .Height = 36}

        Public Sub New(businessLogic As IBusinessLogic)
            Me.businessLogic = businessLogic
            Text = "Export Screen"
            Size = New Size(360, 460)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(lstTables)
            Controls.Add(btnExport)
            Controls.Add(lblResult)
            AddHandler btnExport.Click, AddressOf btnExport_Click
            ' The table query runs inside the constructor, so a database error here escapes from
            ' New and the form is never shown.
            lstTables.DataSource = GetTables()
        End Sub

        ''' <summary>The working database's tables, by name.</summary>
        Public Function GetTables() As List(Of String)
            ' Only base tables are listed, so views are left out. The names come back sorted by
            ' name, with a 120-second timeout.
            Dim dt = businessLogic.DataAccess.GetDataTable("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME", Nothing, 120)
            ' The first column of each row is the table name.
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        End Function

        ''' <summary>Writes the table, with a header line, to filePath as CSV; returns the number of rows written.</summary>
        Public Function ExportTable(tableName As String, filePath As String) As Integer
            ' A table name cannot be a parameter: only a name the database lists is accepted.
            If Not GetTables().Contains(tableName, StringComparer.OrdinalIgnoreCase) Then Throw New ArgumentException($"No table {tableName}.")
            ' The check above guarantees the name matches a listed table, and the brackets quote
            ' it as an identifier. The whole table is loaded into memory before any line is
            ' written.
            Dim dt = businessLogic.DataAccess.GetDataTable($"SELECT * FROM [{tableName}]", Nothing, 600)
            ' This constructor replaces any existing file at filePath.
            Using w As New IO.StreamWriter(filePath)
                w.WriteLine(String.Join(",", dt.Columns.Cast(Of DataColumn)().Select(Function(c) Csv(c.ColumnName))))
                For Each row As DataRow In dt.Rows
                    ' DBNull becomes an empty field. Convert.ToString formats numbers and dates
                    ' with the current culture.
                    w.WriteLine(String.Join(",", row.ItemArray.Select(Function(v) Csv(If(IsDBNull(v), "", Convert.ToString(v))))))
                Next
            End Using
            ' The log entry is written only after the file is closed, so a failed write is never
            ' logged as an export.
            businessLogic.Logger.Information("Exported {Rows} rows of {Table} to {Path}", dt.Rows.Count, tableName, filePath)
            Return dt.Rows.Count
        End Function

        Private Shared Function Csv(value As String) As String
            ' A field is quoted only if it holds a comma, a quote, CR or LF, and inner quotes are
            ' doubled: a"b,c becomes "a""b,c". Other fields, spaces included, pass through
            ' unchanged.
            Return If(value.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & value.Replace("""", """""") & """", value)
        End Function

        Private Sub btnExport_Click(sender As Object, e As EventArgs)
            ' SelectedItem is Nothing when no table is selected, and the click then does nothing.
            Dim table = TryCast(lstTables.SelectedItem, String)
            If table Is Nothing Then Return
            Dim folder = GetDocsFolder(ExportFileType.CSV, ValidationOptions.EnsureDirectoryExists, InvalidPathOptions.None, "").DocPath
            ' The file is named after the table, so exporting the same table again replaces the
            ' earlier file.
            Dim path = IO.Path.Combine(folder, table & ".csv")
            Try
                lblResult.Text = $"{ExportTable(table, path)} rows written to {path}"
            Catch ex As Exception
                ' Any failure, including the ArgumentException for an unlisted table, is shown
                ' here instead of being rethrown.
                lblResult.Text = ex.Message
            End Try
        End Sub
    End Class
End Namespace
