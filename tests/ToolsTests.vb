Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>The tools (jobs 29-31): SQL tool, User Status, Superintendent screen.</summary>
Public Class ToolsTests
    Private Const Support As String = "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key) VALUES (32, 'support', 'support', 1)"

    ''' <summary>
    ''' The SQL text a method of SQLFrm runs: the longest string literal of that method in
    ''' src/SQLFrm.vb. The form's type cannot load under Mono (its editor is WPF), so the tests run
    ''' its statements as it does, through DataAccess and SqlClient.
    ''' </summary>
    Private Shared Function SqlOf(method As String) As String
        Dim source = File.ReadAllText(Path.Combine(RepoRoot, "src", "SQLFrm.vb"))
        Dim start = Regex.Match(source, $"\b(Sub|Function) {method}\(").Index
        Dim literals As New List(Of String)
        Dim i = start
        While Not Regex.IsMatch(source.Substring(i, 12), "^End (Sub|Func)")
            If source(i) = "'"c Then
                i = source.IndexOf(vbLf, i)
            ElseIf source(i) = """"c Then
                Dim text As New Text.StringBuilder
                i += 1
                While source(i) <> """"c OrElse (i + 1 < source.Length AndAlso source(i + 1) = """"c)
                    If source(i) = """"c Then i += 1
                    text.Append(source(i))
                    i += 1
                End While
                literals.Add(text.ToString())
            End If
            i += 1
        End While
        Return literals.OrderByDescending(Function(s) s.Length).First()
    End Function

    Private Const Duplicate As String = "INSERT INTO Trtmt_Eyear_Prat (TReyPR_Fisyr, EMPL_autoinc_key, PRAT_autoinc_key, TReyer_autoinc_key, TReyPR_Type, TReyPR_Hours) VALUES (2027, 1, 1, 1, 'A', 8)"

    ''' <summary>Job 29: the SQL tool's table list, columns, statements, export and maintenance.</summary>
    <Fact>
    Public Sub SqlToolStatementsRunOnTheServer()
        Dim bl = FreshCatalog(ExampleData().Concat({Duplicate, Duplicate, Duplicate, Duplicate.Replace("'A'", "'B'")}).ToArray())
        Using da As New DataAccess(bl.Logger), cn As New SqlConnection(da.ConnectionString)
            cn.Open()
            ' Table list and the editor's column lists (GetTablesList, GetTableFieldsFromDatabase).
            Dim tables = da.GetDataTable(SqlOf("GetTablesList"), Nothing, 120).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TABLE_NAME"))).ToList()
            Assert.Contains("SYS_INFO", tables)
            Dim columns As New List(Of String)
            Using cmd As New SqlCommand(SqlOf("GetTableFieldsFromDatabase"), cn)
                cmd.Parameters.AddWithValue("@TableName", "SYS_INFO")
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        columns.Add(CStr(reader("COLUMN_NAME")))
                    End While
                End Using
            End Using
            Assert.Equal({"SYSI_id_num", "SYSI_Guid", "SYSI_name"}, columns.Take(3))

            ' A typed command (ExecuteSqlAndReturnRowsAffected) and query, then the export of the grid.
            Using cmd As New SqlCommand("update sys_info set sysi_city = 'Elsewhere'", cn)
                Assert.Equal(1, cmd.ExecuteNonQuery())
            End Using
            Dim result = da.GetDataTable("select sysi_name, sysi_city from sys_info", Nothing, 1800)
            Dim exported As String = Nothing
            Using f As New Form, grid As New DataGridView With {.Parent = f}
                f.CreateControl()
                grid.DataSource = result
                exported = grid.ToTabDelimited(True)
            End Using
            Assert.Equal($"SYSI_name{vbTab}SYSI_city{vbCrLf}Example Public Schools{vbTab}Elsewhere{vbCrLf}", exported.Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))

            ' Fragmentation check, reindex and TRS duplicate removal.
            Dim frag = da.GetDataTable(SqlOf("ddCheckFrag_Click"), Nothing, 1800)
            Assert.Contains(frag.Rows.Cast(Of DataRow)(), Function(r) CStr(r("object_name")).Equals("Trtmt_Eyear_Prat", StringComparison.OrdinalIgnoreCase))
            da.ExecuteCommand(SqlOf("ddReindex_Click"), Nothing, 1200)
            da.ExecuteCommand(SqlOf("trsDup_Click"), Nothing, 1200)
        End Using
        Assert.Equal({1, 4}, bl.DataAccess.GetDataTable("SELECT TReyPR_autoinc_key FROM Trtmt_Eyear_Prat ORDER BY 1").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>
    ''' Scramble needs cursors and table variables, which the stand-in refuses: the batch fails as a
    ''' whole with the server's message (what SQLFrm shows after "Unable to execute query:") and
    ''' changes nothing.
    ''' </summary>
    <Fact>
    Public Sub ScrambleFailsWithTheServersMessage()
        Dim bl = FreshCatalog(ExampleData())
        Dim ex = Assert.ThrowsAny(Of SqlException)(Sub()
                                                       Using da As New DataAccess(bl.Logger)
                                                           da.ExecuteCommand(String.Format(SqlOf("ddScramble_Click"), GlobalVars.DBName.Replace("'", "''")), Nothing, 1800)
                                                       End Using
                                                   End Sub)
        Assert.Contains("not supported", ex.Message)
        Assert.Equal("Example Public Schools", Scalar(bl, "SELECT SYSI_name FROM SYS_INFO"))
    End Sub
End Class
