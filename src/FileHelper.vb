''' <summary>
''' Opens an Explorer window on the folder where exports of a given type are saved, and adds
''' DataGridView extensions that turn grid data into tab-delimited text. Each exported row joins its
''' cells with tabs. Nothing and DBNull cells become empty text, and Guid cells are formatted
''' through GuidsToString. Every value is trimmed, and the uncommitted new row is skipped.
''' ExportToClipboard and ToTabDelimited build the same lines, which can be led by a line of column
''' header texts, and end each line with a line break. The first sends the text to the clipboard and
''' the second returns it.
''' </summary>
Public Module FileHelper

    Friend Function OpenTrendsSaveLocation(ByVal trendsFileType As modSettings.ExportFileType) As Boolean

        ' The folder is requested with EnsureDirectoryExists and InvalidPathOptions.Throw, and its
        ' DocPath is wrapped in quotes so a path with spaces reaches Explorer's /e switch as one
        ' argument.
        System.Diagnostics.Process.Start("explorer.exe", String.Format("/e, ""{0}""",
                                                 modSettings.GetDocsFolder(trendsFileType, modSettings.ValidationOptions.EnsureDirectoryExists, modSettings.InvalidPathOptions.Throw, "").DocPath))
        ' Nothing converts to the Boolean default, so callers receive False whatever Explorer
        ' does.
        Return Nothing

    End Function

End Module

'Code is based on sample code https://docs.microsoft.com/en-us/dotnet/framework/winforms/advanced/how-to-export-the-content-of-datagridview-to-the-clipboard
Module DataGridViewExtensions

    <Runtime.CompilerServices.Extension()>
    Public Sub ExportToClipboardCurrentRow(ByVal row As DataGridViewRow)
        If Not row.IsNewRow Then
            Dim delimiter = vbTab
            ' For cells "a", Nothing and " b " this gives "a" & vbTab & "" & vbTab & "b", with no
            ' line ending after it, unlike the whole-grid exports.
            Dim text = String.Join(delimiter, Array.ConvertAll(row.Cells.Cast(Of DataGridViewCell).ToArray(), Function(c As DataGridViewCell) If(c.Value Is Nothing OrElse IsDBNull(c.Value), "", GuidsToString(c.Value).Trim())))
            Clipboard.SetText(text)
        End If
    End Sub

    'NOTES: https://stackoverflow.com/a/35955997
    <Runtime.CompilerServices.Extension()>
    Public Sub ExportToClipboard(ByVal sender As DataGridView, Optional ByVal IncludeHeader As Boolean = False)

        Dim sb As New System.Text.StringBuilder()

        Dim colCollection = sender.Columns.Cast(Of DataGridViewColumn)()

        If (IncludeHeader) Then
            sb.Append(String.Join(vbTab, colCollection.Select(Function(column) column.HeaderText)))
        End If

        Dim rows = From row In sender.Rows
                   Where Not CType(row, DataGridViewRow).IsNewRow
                   Select New With {
                           row,
                           .RowItem = String.Join(vbTab, Array.ConvertAll(CType(row, DataGridViewRow).Cells.Cast(Of DataGridViewCell).ToArray(), Function(c As DataGridViewCell) If(c.Value Is Nothing OrElse IsDBNull(c.Value), "", GuidsToString(c.Value).Trim())))
                   }

        Dim rowList = rows.Select(Function(b) b.RowItem).ToList

        If IncludeHeader Then
            ' The header is inserted only after the row texts are built, so it lands as the first
            ' line.
            rowList.Insert(0, sb.ToString)
        End If

        Dim L = New System.Text.StringBuilder
        For Each s As String In rowList
            ' AppendLine adds a line break after every line, including the last, so non-empty
            ' output always ends with one.
            L.AppendLine(s)
        Next

        ' With no data rows and no header the text is empty, and Clipboard.SetText rejects empty
        ' text with ArgumentNullException, so the clipboard is then left unchanged.
        If L.Length > 0 Then Clipboard.SetText(L.ToString())

    End Sub

    ''' <summary>
    ''' Exports to a tab delimited string, optionally with a header
    ''' </summary>
    ''' <param name="sender">A datagridview</param>
    ''' <returns>Tab delimited grid data</returns>
    ''' <remarks>The same as Export to clipboard but this returns the
    ''' tab delimited string instead of sending it to the system clipboard</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ToTabDelimited(ByVal sender As DataGridView, Optional ByVal IncludeHeader As Boolean = False) As String

        Try
            Dim sb As New System.Text.StringBuilder()

            Dim colCollection = sender.Columns.Cast(Of DataGridViewColumn)()

            If (IncludeHeader) Then
                sb.Append(String.Join(vbTab, colCollection.Select(Function(column) column.HeaderText)))
            End If

            Dim rows = From row In sender.Rows
                       Where Not CType(row, DataGridViewRow).IsNewRow
                       Select New With {
                               row,
                               .RowItem = String.Join(vbTab, Array.ConvertAll(CType(row, DataGridViewRow).Cells.Cast(Of DataGridViewCell).ToArray(), Function(c As DataGridViewCell) If(c.Value Is Nothing OrElse IsDBNull(c.Value), "", GuidsToString(c.Value).Trim())))
                       }


            Dim rowList = rows.Select(Function(b) b.RowItem).ToList

            If IncludeHeader Then
                rowList.Insert(0, sb.ToString)
            End If

            Dim L = New System.Text.StringBuilder
            For Each s As String In rowList
                L.AppendLine(s)
            Next

            ' When the grid has no committed rows and no header is requested, the result is an
            ' empty string.
            ToTabDelimited = L.ToString


        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Function GuidsToString(ByVal value As Object) As String
        ' A boxed Guid is formatted with its own ToString because CStr does not convert Guid
        ' values. Every other value goes through CStr.
        If TypeOf (value) Is System.Guid Then
            Return CType(value, Guid).ToString
        Else
            Return CStr(value)
        End If
    End Function

End Module
