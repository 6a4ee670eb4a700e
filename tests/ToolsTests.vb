Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>The tools: SQL tool, User Status, Superintendent screen.</summary>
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

    ''' <summary>The SQL tool's table list, columns, statements, export and maintenance.</summary>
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
                ' A Guid cell goes to the clipboard as text, and a grid with nothing in it leaves the clipboard alone.
                Dim ids As New DataTable
                ids.Columns.Add("id", GetType(Guid))
                ids.Rows.Add(Guid.Empty)
                grid.DataSource = ids
                grid.ExportToClipboard(True)
                Assert.Equal($"id{vbLf}{Guid.Empty}", Clipboard.GetText().Trim().Replace(vbCr, ""))
                grid.Rows(0).ExportToClipboardCurrentRow()
                Assert.Equal(Guid.Empty.ToString(), Clipboard.GetText())
                ids.Rows.Clear()
                grid.ExportToClipboard()
                Assert.Equal(Guid.Empty.ToString(), Clipboard.GetText())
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
    ''' Scramble, run as SQLFrm runs it, swaps the SSN digits in pairs, gives each employee new
    ''' names from the lists of their sex, rebuilds the payroll vendors and check payees from them and
    ''' sets school number 1 in every table that has one.
    ''' </summary>
    <Fact>
    Public Sub ScrambleRenamesEmployeesAndWhatFollowsThem()
        Dim bl = FreshCatalog(ExampleData().Concat({
            "UPDATE EMPL_Recs SET EMPL_sex = 'M', EMPL_mi = NULL, EMPL_ssn = '123-45-6789', VEND_id_num = 1",
            "INSERT INTO EMPL_Recs (EMPL_fname, EMPL_lname, EMPL_mi, EMPL_sex, EMPL_ssn, VEND_id_num) VALUES ('PAT', 'OLD', 'R', 'F', '987654321', 2)",
            "INSERT INTO vend_info (VEND_name, ORIG_code) VALUES ('USER, DEMO', 'PR')",
            "INSERT INTO vend_info (VEND_name, ORIG_code) VALUES ('OLD, PAT', 'PR')",
            "INSERT INTO Checks (CHKS_fisyr, ORIG_code, CHKS_vend_id_num, CHKS_payee_name) VALUES (2027, 'PR', 2, 'PAT R OLD')",
            "INSERT INTO acct_trans (SYSI_id_num, ACTR_year) VALUES (5, 2027)"}).ToArray())
        Dim sql = SqlOf("ddScramble_Click")
        Using da As New DataAccess(bl.Logger)
            da.ExecuteCommand(String.Format(sql, GlobalVars.DBName.Replace("'", "''")), Nothing, 1800)
        End Using
        Dim employees = bl.DataAccess.GetDataTable("SELECT e.*, v.VEND_name, v.VEND_tax_idnum FROM EMPL_Recs e JOIN vend_info v ON v.VEND_id_num = e.VEND_id_num ORDER BY 1").Rows.Cast(Of DataRow)().ToList()
        ' The lists come in this order in the batch: men's first names (0), women's (1), last names (2).
        Dim listOf = Function(name As Object, last As Boolean)
                         Dim quoted = $"SELECT '{name}'"
                         Dim at = If(last, sql.LastIndexOf(quoted, StringComparison.OrdinalIgnoreCase), sql.IndexOf(quoted, StringComparison.OrdinalIgnoreCase))
                         Return If(at < 0, -1, {"INSERT @GalNames", "INSERT @LastNames"}.Count(Function(list) sql.IndexOf(list) < at))
                     End Function
        Assert.Equal({0, 1}, employees.Select(Function(e) listOf(e("EMPL_fname"), False)))
        Assert.Equal({2, 2}, employees.Select(Function(e) listOf(e("EMPL_lname"), True)))
        Assert.Equal({"132547698", "978563412"}, employees.Select(Function(e) CStr(e("EMPL_ssn"))))
        Assert.All(employees, Sub(e) Assert.Equal($"{e("EMPL_lname")}, {e("EMPL_fname")} {e("EMPL_mi")}|{e("EMPL_ssn")}", $"{e("VEND_name")}|{e("VEND_tax_idnum")}"))
        Assert.Equal($"{employees(1)("EMPL_fname")} R {employees(1)("EMPL_lname")}", Scalar(bl, "SELECT CHKS_payee_name FROM Checks"))
        Assert.Equal("1 CYBELIO Workshop", Scalar(bl, "SELECT CAST(a.SYSI_id_num AS varchar) + ' ' + s.SYSI_name FROM acct_trans a, SYS_INFO s"))
    End Sub
    ''' <summary>Clicks an item of the bar's menu by its text.</summary>
    Friend Shared Sub ClickMenu(bar As MainMenuFrm, text As String)
        Using helper As New MenuStripHelper()
            Dim items = helper.GetAllToolStripMenuItems(bar.MainContextMenuStrip)
            Dim found = items.FirstOrDefault(Function(i) i.Text = text)
            If found Is Nothing Then Throw New Exception($"No menu item {text} among: {String.Join(", ", items.Select(Function(i) i.Text))}")
            found.PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Exit Trends, and the bar's own dialog closes too, so the program's loops end and their
    ''' timers stop with the test.
    ''' </summary>
    Private Shared Sub CloseAll()
        Application.OpenForms("MainMenuFrm")?.Close()
        For Each other In Application.OpenForms.Cast(Of Form).ToList()
            other.Close()
        Next
    End Sub

    ''' <summary>
    ''' Signs in, clicks the named item of the bar's menu and hands the window it opens to the
    ''' handler (or waits for a message box holding endingBox); then Exit Trends.
    ''' </summary>
    Public Shared Function FromMenu(bl As IBusinessLogic, user As String, item As String, handler As Action(Of Form), Optional endingBox As String = Nothing) As List(Of String)
        ' Mono keeps an exception of a BeginInvoke'd handler to itself, so it is carried out here.
        Dim failure As Exception = Nothing
        Dim clicked = False, finished = False
        ' A new start of the program: no support session left from an earlier test.
        GlobalVars.GodMode = False
        GlobalVars.UserID = 0
        ' Mono runs the timers of an earlier test's UI thread too: this call acts only on its own windows.
        Dim shown = LoginTests.SignIn(bl, user, user, Sub(f)
                                                          If finished Then Exit Sub
                                                          If TypeOf f Is MainMenuFrm Then
                                                              ' Clicked once, when the bar has built its menu and finished loading.
                                                              Dim bar = CType(f, MainMenuFrm)
                                                              Dim wait As New System.Windows.Forms.Timer With {.Interval = 100}
                                                              AddHandler wait.Tick, Sub()
                                                                                        If Module1.InitSW AndAlso Not bar.IsDisposed AndAlso Not clicked Then Exit Sub
                                                                                        wait.Stop()
                                                                                        If bar.IsDisposed OrElse clicked Then Exit Sub
                                                                                        clicked = True
                                                                                        ClickMenu(bar, item)
                                                                                    End Sub
                                                              wait.Start()
                                                          ElseIf IsMessageBox(f) Then
                                                              If Not clicked OrElse endingBox Is Nothing OrElse Not DialogText(f).Contains(endingBox) Then Exit Sub
                                                              ' Answered; the program finishes its step, then Exit Trends.
                                                              f.DialogResult = DialogResult.OK
                                                              Dim later As New System.Windows.Forms.Timer With {.Interval = 500}
                                                              AddHandler later.Tick, Sub()
                                                                                         later.Stop()
                                                                                         If Not finished Then CloseAll()
                                                                                     End Sub
                                                              later.Start()
                                                          ElseIf Not TypeOf f Is MenuBarFrm AndAlso Not TypeOf f Is SplashFrm Then
                                                              Try
                                                                  handler(f)
                                                              Catch ex As Exception
                                                                  failure = ex
                                                              Finally
                                                                  f.Close()
                                                                  CloseAll()
                                                              End Try
                                                          End If
                                                      End Sub)
        finished = True
        If failure IsNot Nothing Then Throw New Exception("The tool's handler failed", failure)
        Return shown
    End Function

    Private Shared Function GridRows(grid As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of String)
        Return Enumerable.Range(1, grid.Rows.Count - 1).Select(Function(r) $"{grid(r, 2)}@{grid(r, 3)}").ToList()
    End Function

    ''' <summary>
    ''' User Status lists the signed-in users, cleans records older than a day and gives a
    ''' ticked user's session the log-off code (45) that user's bar reads.
    ''' </summary>
    <Fact>
    Public Sub UserStatusListsCleansAndLogsOff()
        Dim bl = FreshCatalog(ExampleData().Concat({
            Support, "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key) VALUES (2, 'pat', 'pat', 1)",
            "INSERT INTO User_Status (PASS_autoinc_key, USER_Logged_In, USER_Computer_Name, USER_login) VALUES (2, 1, 'PC2', getdate())",
            "INSERT INTO User_Status (PASS_autoinc_key, USER_Logged_In, USER_Computer_Name, USER_login) VALUES (2, 1, 'OLDPC', DATEADD(day, -2, getdate()))"}).ToArray())
        Dim lists As New List(Of List(Of String))
        Dim patCode As Object = Nothing
        FromMenu(bl, "support", "User Status",
                             Sub(f)
                                 Dim status = CType(f, FrmUserStatus)
                                 lists.Add(GridRows(status.dgUserStatus))
                                 status.btnCleanStat.PerformClick()
                                 lists.Add(GridRows(status.dgUserStatus))
                                 status.dgUserStatus(lists(1).IndexOf("2@PC2") + 1, 0) = True
                                 status.btnLogOff.PerformClick()
                                 lists.Add(GridRows(status.dgUserStatus))
                                 patCode = Scalar(bl, "SELECT USER_Logged_In FROM User_Status WHERE PASS_autoinc_key = 2")
                             End Sub)
        Dim me32 = "32@" & Environment.MachineName
        Assert.Equal({me32, "2@OLDPC", "2@PC2"}.OrderBy(Function(r) r.Substring(r.IndexOf("@"))), lists(0))
        Assert.Equal({me32, "2@PC2"}.OrderBy(Function(r) r.Substring(r.IndexOf("@"))), lists(1))
        Assert.Equal({me32}, lists(2))
        Assert.Equal(45, CInt(patCode))
    End Sub

    ''' <summary>A budget row with an account linked to it, which the bar's start-up sync keeps.</summary>
    Private Shared Function Budget(year As Integer, fund As String, object5 As String, amount As Integer, req As Integer, enc As Integer, war As Integer) As String
        Return $"INSERT INTO budg_info (SYSI_id_num, BUDG_year, DMV2_number, DMV5_number, BUDG_amount, BUDG_reqamt, BUDG_encamt, BUDG_waramt) VALUES (1, {year}, '{fund}', '{object5}', {amount}, {req}, {enc}, {war}) " &
               $"INSERT INTO acct_trans (SYSI_id_num, ACTR_year, BUDG_autoinc_key) VALUES (1, {year}, SCOPE_IDENTITY())"
    End Function

    ''' <summary>
    ''' The Superintendent screen opens on the latest year with all funds, shows the four
    ''' totals and the balance, and its meters follow the chosen fund (green: share used; red: the
    ''' budget's share of an overspent amount); unticking AP leaves the payroll objects (100-299).
    ''' </summary>
    <Fact>
    Public Sub SuperintendentScreenTotalsAndMeters()
        Dim bl = FreshCatalog(ExampleData().Concat({Support,
            Budget(2025, "11", "150", 10, 0, 0, 0),
            Budget(2025, "31", "150", 20, 0, 0, 0),
            Budget(2026, "11", "300", 500, 0, 0, 0),
            Budget(2027, "11", "300", 1000, 100, 200, 300),
            Budget(2027, "11", "150", 200, 0, 0, 0),
            Budget(2027, "21", "300", 100, 50, 50, 50)}).ToArray())
        Dim seen As New List(Of String)
        FromMenu(bl, "support", "Superintendent Screen",
                 Sub(f)
                     Dim super = CType(f, SuperFrm)
                     Dim read = Sub() seen.Add($"{super.cboBudgetYear.Text}/{super.cboFund.Text}: {super.Label6.Text} {super.Label8.Text} {super.Label9.Text} {super.Label10.Text} = {super.Label11.Text} green {super.GreenProgress.FloodPercent} red {super.RedProgress.FloodPercent}")
                     read()
                     super.cboFund.SelectedIndex = 2
                     read()
                     super.cboFund.SelectedIndex = 1
                     super.chkIncludeAP.CheckState = CheckState.Unchecked
                     read()
                     ' Fund 21 has no payroll objects; 2025 lacks fund 21; 2026 has one fund, 2027 two.
                     super.cboFund.SelectedIndex = 2
                     read()
                     For Each pick In {0, 1, 2}
                         super.cboBudgetYear.SelectedIndex = pick
                         read()
                         seen.Add($"fund box {super.cboFund.Enabled}")
                     Next
                 End Sub)
        Assert.Equal({"2027/All: 1,300.00 150.00 250.00 350.00 = 550.00 green 58 red 0",
                      "2027/21: 100.00 50.00 50.00 50.00 = -50.00 green 100 red 67",
                      "2027/11: 200.00 0.00 0.00 0.00 = 200.00 green 100 red 0",
                      "2027/21: 0.00 0.00 0.00 0.00 = 0.00 green 100 red 100",
                      "2025/All: 30.00 0.00 0.00 0.00 = 30.00 green 100 red 0", "fund box True",
                      "2026/11: 0.00 0.00 0.00 0.00 = 0.00 green 100 red 100", "fund box False",
                      "2027/11: 200.00 0.00 0.00 0.00 = 200.00 green 100 red 0", "fund box True"}, seen)
    End Sub
End Class
