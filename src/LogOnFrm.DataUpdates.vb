' Runs database maintenance for the sign-in form: it encrypts personal and banking columns across
' several tables in one pass, repairs blank ACH account numbers once, saves the chosen theme,
' refreshes tax tables and shows an archive reminder. Most routines share the form's dataAccess
' and read user, profile and key values from GlobalVars, while CheckForArchive opens its own
' DataAccess. EncryptFields and OneTimeUpdate each check stored data first, so once their work is
' recorded in the database, later sign-ins skip them. Cancel either restores credentials kept in
' control tags and runs the login again, or closes the form.
Imports System
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.Data
Imports System.Data.SqlClient

Imports Serilog

Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.BLL
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Utils.SettingsUtil
Imports CYBELIO.Utils.SFTP
Imports CYBELIO.Trends.Utils


Partial Class LogOnFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Encrypts sensitive columns in empl_recs, empl_private, vend_info, bank_accts, checks,
    ''' EmployeeBankHistory, AchAccount and AchSplit with TrendsEncryption and the
    ''' GlobalVars.ADPCGUID key. For every table it reads the rows, encrypts each value in .NET and
    ''' writes it back by row key, all inside one transaction.
    ''' </summary>
    Private Sub EncryptFields()
        Try
            Dim sql As String
            sql = "select empl_ssn, empl_fname, empl_lname, empl_autoinc_key from empl_recs"

            ' The gate looks only at the first row the server returns. A nine-character SSN such
            ' as "123456789" starts the run, and once the value is encrypted it no longer passes
            ' this test. If empl_recs is empty, Rows(0) throws and the Catch handles it before any
            ' transaction has begun.
            If dataAccess.GetDataTable(sql, Nothing, 600).Rows(0).Item("empl_ssn").ToString.Length = 9 Then
                ' One transaction over every table, so a failure leaves all of them as they were
                ' and the gate lets a later sign-in run the whole encryption again.
                dataAccess.ExecuteCommand("BEGIN TRANSACTION", Nothing, 600)

                ' The sql variable still holds the select here, so the same query runs again. The
                ' loop walks the table fetched at the start, so reassigning sql inside the loop
                ' does not change what it enumerates.
                For Each empRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows

                    ' The CASE checks the column as it stands in the database. A NULL or empty
                    ' value is written as '' rather than as the encrypted form of an empty string,
                    ' so blanks stay blank.
                    sql = String.Format("update empl_recs set empl_ssn = case when isnull(empl_ssn, '') != '' then '{0}' else '' end," &
                                         "empl_fname = case when  isnull(empl_fname, '') != '' then  '{1}' else '' end, " &
                                         "empl_lname = case  when isnull(empl_lname, '') != '' then  '{2}' else '' end " &
                                         "where empl_autoinc_key = {3}",
                                         TrendsEncryption.Encrypt(empRow.Item("empl_ssn").ToString, GlobalVars.ADPCGUID),
                                         TrendsEncryption.Encrypt(empRow.Item("empl_fname").ToString, GlobalVars.ADPCGUID),
                                         TrendsEncryption.Encrypt(empRow.Item("empl_lname").ToString, GlobalVars.ADPCGUID),
                                         empRow.Item("empl_autoinc_key"))
                    ' Each row is a separate statement keyed by empl_autoinc_key, so a table of n
                    ' employees costs n round trips, each with a 600-second timeout.
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                    ' DoEvents lets the form repaint and handle messages during these long loops,
                    ' which otherwise block the UI thread.
                    Application.DoEvents()
                Next

                ' The trigger is looked up by name and type 'TR' in sys.objects before it is
                ' dropped. When it is absent, DROP is skipped, so its absence does not throw and
                ' roll back the whole run.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'EmployeeW4Edit1.0' AND [type] = 'TR'"
                If dataAccess.GetDataTable(sql, Nothing, 600).Rows.Count = 1 Then

                    ' The drop runs after empl_recs and before the empl_private updates, inside
                    ' the same transaction.
                    sql = "DROP trigger [EmployeeW4Edit1.0]"
                    dataAccess.ExecuteCommand(sql, Nothing, 600)

                End If

                ' empl_private holds three direct-deposit slots, each with a transit number,
                ' account number and account name. That makes nine encrypted columns per row,
                ' keyed by empl_autoinc_key.
                sql = "select empv_dd_transnum1, empv_dd_transnum2, empv_dd_transnum3, empv_dd_acctnum1, empv_dd_acctnum2, empv_dd_acctnum3, empv_dd_acctname1, empv_dd_acctname2, empv_dd_acctname3, empl_autoinc_key from empl_private"
                For Each empRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update empl_private set 
                            empv_dd_transnum1 =  case when isnull(empv_dd_transnum1, '') != '' then '{0}' else '' end, empv_dd_transnum2 = case when isnull(empv_dd_transnum2, '') != '' then '{1}' else '' end, empv_dd_transnum3 =  case when isnull(empv_dd_transnum3, '') != '' then '{2}' else '' end,
                            empv_dd_acctnum1 = case when isnull(empv_dd_acctnum1, '') != '' then '{3}' else '' end, empv_dd_acctnum2 = case when isnull(empv_dd_acctnum2, '') != '' then '{4}' else '' end, empv_dd_acctnum3 = case when isnull(empv_dd_acctnum3, '') != '' then '{5}' else '' end,
                            empv_dd_acctname1 = case when isnull(empv_dd_acctname1, '') != '' then '{6}' else '' end, empv_dd_acctname2 = case when isnull(empv_dd_acctname2, '') != '' then '{7}' else '' end, empv_dd_acctname3 = case when isnull(empv_dd_acctname3, '') != '' then '{8}' else '' end
                            where empl_autoinc_key = {9}", TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum1").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum2").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum3").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum1").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum2").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum3").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname1").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname2").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname3").ToString, GlobalVars.ADPCGUID),
                                       empRow.Item("empl_autoinc_key"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)

                Next

                ' Only vendors with orig_code 'PR' are read, so vendors from other origins keep
                ' their plain name and tax ID.
                sql = "select vend_name, vend_tax_idnum, vend_id_num from vend_info where orig_code = 'PR'"
                For Each vendRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update vend_info set 
                            vend_name = case when isnull(vend_name, '') != '' then '{0}' else '' end,
                            vend_tax_idnum = case when isnull(vend_tax_idnum, '') != '' then '{1}' else '' end
                            where vend_id_num = {2}", TrendsEncryption.Encrypt(vendRow.Item("vend_name").ToString, GlobalVars.ADPCGUID),
                                        TrendsEncryption.Encrypt(vendRow.Item("vend_tax_idnum").ToString, GlobalVars.ADPCGUID),
                                        vendRow.Item("vend_id_num"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                Next

                ' Bank routing numbers and names are encrypted, keyed by bank_autoinc_key.
                sql = "select bank_rteno, bank_name, bank_autoinc_key from bank_info"
                For Each bankRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update bank_info set 
                            bank_rteno = case when isnull(bank_rteno, '') != '' then '{0}' else '' end,
                            bank_name = case when isnull(bank_name, '') != '' then '{1}' else '' end
                            where bank_autoinc_key = {2}", TrendsEncryption.Encrypt(bankRow.Item("bank_rteno").ToString, GlobalVars.ADPCGUID),
                                        TrendsEncryption.Encrypt(bankRow.Item("bank_name").ToString, GlobalVars.ADPCGUID),
                                        bankRow.Item("bank_autoinc_key"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                Next

                ' Only the account number column of bank_accts is encrypted.
                sql = "select bnac_acctno, bnac_autoinc_key from bank_accts"
                For Each acctRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update bank_accts set 
                            bnac_acctno = case when isnull(bnac_acctno, '') != '' then '{0}' else '' end
                            where bnac_autoinc_key = {1}", TrendsEncryption.Encrypt(acctRow.Item("bnac_acctno").ToString, GlobalVars.ADPCGUID),
                                        acctRow.Item("bnac_autoinc_key"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                Next

                ' As with vendors, only checks with orig_code 'PR' have their payee name
                ' encrypted.
                sql = "select chks_payee_name, chks_autoinc_key from checks where orig_code = 'PR'"
                For Each chkRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update checks set 
                            chks_payee_name = case when isnull(chks_payee_name, '') != '' then '{0}' else '' end
                            where chks_autoinc_key = {1}", TrendsEncryption.Encrypt(chkRow.Item("chks_payee_name").ToString, GlobalVars.ADPCGUID),
                                        chkRow.Item("chks_autoinc_key"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                Next


                ' Both the From and To sets are encrypted. The table has no key of its own, so a
                ' row is matched by empl_autoinc_key and the values it was read with.
                sql = "select empv_dd_transnum1From, empv_dd_transnum2From, empv_dd_acctnum1From, empv_dd_acctnum2From, empv_dd_acctname1From, empv_dd_acctname2From, empv_dd_transnum1To, empv_dd_transnum2To, empv_dd_acctnum1To, empv_dd_acctnum2To, empv_dd_acctname1To, empv_dd_acctname2To, empl_autoinc_key from EmployeeBankHistory"
                For Each empRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update EmployeeBankHistory set 
                            empv_dd_transnum1To = case when isnull(empv_dd_transnum1To, '') != '' then '{0}' else '' end, empv_dd_transnum2To = case when isnull(empv_dd_transnum2To, '') != '' then '{1}' else '' end,
                            empv_dd_acctnum1To = case when isnull(empv_dd_acctnum1To, '') != '' then '{2}' else '' end, empv_dd_acctnum2To = case when isnull(empv_dd_acctnum2To, '') != '' then '{3}' else '' end,
                            empv_dd_acctname1To = case when isnull(empv_dd_acctname1To, '') != '' then '{4}' else '' end, empv_dd_acctname2To = case when isnull(empv_dd_acctname2To, '') != '' then '{5}' else '' end,
                            empv_dd_transnum1From= case when isnull(empv_dd_transnum1From, '') != '' then '{6}' else '' end, empv_dd_transnum2From = case when isnull(empv_dd_transnum2From, '') != '' then '{7}' else '' end,
                            empv_dd_acctnum1From= case when isnull(empv_dd_acctnum1From, '') != '' then '{8}' else '' end, empv_dd_acctnum2From = case when isnull(empv_dd_acctnum2From, '') != '' then '{9}' else '' end,
                            empv_dd_acctname1From = case when isnull(empv_dd_acctname1From, '') != '' then '{10}' else '' end, empv_dd_acctname2From = case when isnull(empv_dd_acctname2From, '') != '' then '{11}' else '' end
                            where empl_autoinc_key = {12} and isnull(empv_dd_transnum1To, '') = @t1To and isnull(empv_dd_transnum2To, '') = @t2To
                            and isnull(empv_dd_acctnum1To, '') = @a1To and isnull(empv_dd_acctnum2To, '') = @a2To and isnull(empv_dd_acctname1To, '') = @n1To and isnull(empv_dd_acctname2To, '') = @n2To
                            and isnull(empv_dd_transnum1From, '') = @t1From and isnull(empv_dd_transnum2From, '') = @t2From and isnull(empv_dd_acctnum1From, '') = @a1From
                            and isnull(empv_dd_acctnum2From, '') = @a2From and isnull(empv_dd_acctname1From, '') = @n1From and isnull(empv_dd_acctname2From, '') = @n2From", TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum1To").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum2To").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum1To").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum2To").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname1To").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname2To").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum1From").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_transnum2From").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum1From").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctnum2From").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname1From").ToString, GlobalVars.ADPCGUID),
                                       TrendsEncryption.Encrypt(empRow.Item("empv_dd_acctname2From").ToString, GlobalVars.ADPCGUID),
                                       empRow.Item("empl_autoinc_key"))
                    Application.DoEvents()
                    ' The array alternates parameter names and values. Each value is the plain
                    ' text read above, and DBNull.ToString gives "", which matches isnull(col, '')
                    ' in the WHERE. When two history rows hold identical values, the first
                    ' statement encrypts both, and the second no longer matches plain text, so it
                    ' updates nothing and no row is encrypted twice.
                    dataAccess.ExecuteCommand(sql, {"@t1To", empRow.Item("empv_dd_transnum1To").ToString, "@t2To", empRow.Item("empv_dd_transnum2To").ToString,
                                              "@a1To", empRow.Item("empv_dd_acctnum1To").ToString, "@a2To", empRow.Item("empv_dd_acctnum2To").ToString,
                                              "@n1To", empRow.Item("empv_dd_acctname1To").ToString, "@n2To", empRow.Item("empv_dd_acctname2To").ToString,
                                              "@t1From", empRow.Item("empv_dd_transnum1From").ToString, "@t2From", empRow.Item("empv_dd_transnum2From").ToString,
                                              "@a1From", empRow.Item("empv_dd_acctnum1From").ToString, "@a2From", empRow.Item("empv_dd_acctnum2From").ToString,
                                              "@n1From", empRow.Item("empv_dd_acctname1From").ToString, "@n2From", empRow.Item("empv_dd_acctname2From").ToString}, 600)

                Next

                ' AchAccount and AchSplit are keyed by their own id column rather than by
                ' employee.
                sql = "select RoutingNum, AccountNum, BankName, id from AchAccount"
                For Each achRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update AchAccount set 
                            RoutingNum = case when isnull(RoutingNum, '') != '' then '{0}' else '' end,
                            AccountNum = case when isnull(AccountNum, '') != '' then '{1}' else '' end,
                            BankName = case when isnull(BankName, '') != '' then '{2}' else '' end
                            where id = {3}",
                                        TrendsEncryption.Encrypt(achRow.Item("RoutingNum").ToString, GlobalVars.ADPCGUID),
                                        TrendsEncryption.Encrypt(achRow.Item("AccountNum").ToString, GlobalVars.ADPCGUID),
                                        TrendsEncryption.Encrypt(achRow.Item("BankName").ToString, GlobalVars.ADPCGUID),
                                        achRow.Item("id"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                Next

                sql = "select RoutingNum, AccountNum, id from AchSplit"
                For Each achRow As DataRow In dataAccess.GetDataTable(sql, Nothing, 600).Rows
                    sql = String.Format("update AchSplit set 
                            RoutingNum =  case when isnull(RoutingNum, '') != '' then '{0}' else '' end,
                            AccountNum =  case when isnull(AccountNum, '') != '' then '{1}' else '' end
                            where id = {2}",
                                    TrendsEncryption.Encrypt(achRow.Item("RoutingNum").ToString, GlobalVars.ADPCGUID),
                                    TrendsEncryption.Encrypt(achRow.Item("AccountNum").ToString, GlobalVars.ADPCGUID),
                                    achRow.Item("id"))
                    Application.DoEvents()
                    dataAccess.ExecuteCommand(sql, Nothing, 600)
                Next

                ' The commit comes only after every table has been updated, so none of these
                ' changes persist without the rest.
                dataAccess.ExecuteCommand("COMMIT TRANSACTION", Nothing, 600)
            End If
            ' If any step throws, the Catch writes to the console and rolls every table back, so
            ' the gate still finds the first SSN unchanged and a later sign-in retries.
            Exit Sub
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' The @@TRANCOUNT check makes the rollback a no-op when the failure came before BEGIN
            ' TRANSACTION, for example an empty empl_recs.
            dataAccess.ExecuteCommand("IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION", Nothing, 600)
        End Try
    End Sub

    ''' <summary>
    ''' Runs an ACH account repair once per database, using the value 934 in
    ''' sys_info.sysi_testingmultiuse as the marker that it is done. The marker is written whether
    ''' the repair succeeds or fails, so it is never attempted twice.
    ''' </summary>
    Private Sub OneTimeUpdate()
        Try
            Dim sql As String
            sql = "SELECT * FROM sys_info where sysi_testingmultiuse = 934"
            ' The marker is taken as absent only when no sys_info row holds 934.
            If dataAccess.GetDataTable(sql, Nothing, 600).Rows.Count = 0 Then

                ' For each achaccount_id, the CTE ranks the splits created within the last 30
                ' days, newest first, and keeps rn = 1. Only Priority 2 accounts whose account or
                ' routing number trims to '' take that split's numbers, plus the fixed bank name
                ' 'Bank' and type 'C'. Example: with splits 5 and 20 days old, the 5-day one is
                ' copied. An account with no split in 30 days is untouched, and a NULL number
                ' makes the comparison unknown, so it is not matched either.
                sql = "WITH TopAchSplit AS (
                            SELECT 
                                s.*,
                                ROW_NUMBER() OVER (PARTITION BY s.achaccount_id ORDER BY s.createddate DESC) AS rn
                            FROM 
                                achsplit s
				                            WHERE 
                                s.createddate >= DATEADD(DAY, -30, GETDATE()) -- Filter for the last 30 days
                        )
                        update a
                        set a.bankname = 'Bank',
                        a.accounttype = 'C',
                        a.routingnum = s.routingnum,
                        a.accountnum = s.accountnum
                        FROM 
                            achaccount a
                        INNER JOIN 
                            TopAchSplit s
                            ON s.achaccount_id = a.ID AND s.rn = 1
                        WHERE 
                            a.Priority = 2
                            AND (
                                LTRIM(RTRIM(a.AccountNum)) = '' 
                                OR LTRIM(RTRIM(a.routingnum)) = '' 
                            );"
                dataAccess.ExecuteCommand(sql, Nothing, 600)

                ' Setting the marker updates every sys_info row, and the gate above then finds it
                ' on the next sign-in.
                sql = "update sys_info set sysi_testingmultiuse = 934"
                dataAccess.ExecuteCommand(sql, Nothing, 600)
            End If

        Catch ex As Exception
            Dim sql As String

            ' The marker is also written in the Catch, so a failed repair is recorded as done and
            ' not retried.
            sql = "update sys_info set sysi_testingmultiuse = 934"
            dataAccess.ExecuteCommand(sql, Nothing, 600)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the theme was applied, stored in GlobalVars.ThemeName and saved to the
    ''' settings database. Applying it first means a name the theme controller rejects throws before
    ''' the global or the saved setting changes, and the method returns False.
    ''' </summary>
    Private Function LoadTheme(ByVal themeName As String) As Boolean
        Try
            C1.Win.C1Themes.C1ThemeController.ApplicationTheme = themeName
            GlobalVars.ThemeName = themeName
            modSettings.SaveSettingDB("Trends", "Settings", "ThemeName", GlobalVars.ThemeName)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With InitSW set, Cancel rebuilds the previous session from values kept in control Tags and
    ''' clicks Login to sign back in. Otherwise it closes the form.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click

        If InitSW Then
            GlobalVars.UserName = txtC1Username.Tag.ToString

            txtC1Username.Text = txtC1Username.Tag.ToString
            txtC1Password.Text = txtC1Password.Tag.ToString

            ' Label1.Tag holds the group ID and C1PictureBox1.Tag the user ID. The Tag.ToString
            ' calls require both tags to be set.
            Dim tagText As String = Label1.Tag.ToString
            Dim tempVal As Integer = GlobalVars.UserGrpID
            ' When the tag is not a number, TryParse writes 0 into tempVal, so the global becomes
            ' 0 rather than keeping its earlier value.
            Integer.TryParse(tagText, tempVal)
            GlobalVars.UserGrpID = tempVal

            tagText = C1PictureBox1.Tag.ToString
            tempVal = GlobalVars.UserID
            Integer.TryParse(tagText, tempVal)
            GlobalVars.UserID = tempVal

            btnC1Login.PerformClick()
        Else
            ' When the session had no bad shutdown, the BadShutdown setting is saved as False
            ' before the form closes.
            If Not GlobalVars.BadShutDown Then
                modSettings.SaveSettingDB("Trends", "Settings", "BadShutdown", False)
            End If

            Hide()
            Close()
        End If

    End Sub

    ''' <summary>
    ''' Only profiles above 1 refresh the current year's tax tables. The Using block disposes the
    ''' PayrollBLL even if the update throws.
    ''' </summary>
    Private Sub UpdateTaxTables()
        If GlobalVars.UserProfile > 1 Then
            Using payrollBll As CYBELIO.Trends.Data.BLL.PayrollBLL = New CYBELIO.Trends.Data.BLL.PayrollBLL(logger, dataAccess)
                payrollBll.UpdateTaxTablesForCurrentYear()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the database needs an archive, based on the range of Acct_year values and
    ''' today's date, and warns profiles above 1.
    ''' </summary>
    Private Sub CheckForArchive()
        Dim maxYear As Short
        Dim minYear As Short
        Dim archiveNow As Boolean
        Dim sql As String

        Dim sqlDtR As DataTableReader

        'Check for last archive...
        archiveNow = False

        'Do not prompt for Archives on CYBELIO test Accounts.
        If Not GlobalVars.UserID = 32 Then

            Using archiveAccess As DataAccess = New DataAccess(logger)
                ' Archive databases, recognised by the caption or by "TRNDS" in the database name,
                ' are never checked.
                If GlobalVars.SysIdCaption = "Archive DB" Or GlobalVars.DBName.Contains("TRNDS") Then
                    'Do NOT run code on ARCHIVE DB or Archive ODBC...
                Else
                    sql = "SELECT DISTINCT MAX(Acct_year) as NewestYear, MIN(Acct_year) as OldestYear FROM Acct_Info"
                    ' MAX and MIN without GROUP BY always return exactly one row, so Read succeeds
                    ' even when Acct_Info is empty.
                    sqlDtR = archiveAccess.GetDataTable(sql, Nothing, 120).CreateDataReader()
                    If sqlDtR.Read() Then 'there should only be one record
                        ' If a value does not parse (NULL on an empty table), maxYear or minYear
                        ' stays 0, the year checks fail, and no prompt is shown.
                        Short.TryParse(sqlDtR.Item("NewestYear").ToString, maxYear)
                        Short.TryParse(sqlDtR.Item("OldestYear").ToString, minYear)

                        ' The prompt needs the newest year to equal the current year and minYear +
                        ' 10 = maxYear + 1, that is, exactly ten years held. For example, newest Y
                        ' and oldest Y−9 gives Y+1 on both sides, while oldest Y−8 does not.
                        If maxYear = Now.Year Then
                            If minYear + 10 = maxYear + 1 Then
                                ' By month: January only from day 30, February and March only on
                                ' days 1–15, April only on days 1–20, and May through December
                                ' always. Other days return False.
                                Select Case Now.Month

                                    Case 1
                                        archiveNow = False

                                        If Now.Day >= 30 Then
                                            archiveNow = True
                                        End If

                                    Case 2, 3
                                        If Now.Day <= 15 Then
                                            archiveNow = True
                                        End If

                                    Case 4
                                        If Now.Day <= 20 Then
                                            archiveNow = True
                                        End If
                                    Case Else
                                        archiveNow = True

                                End Select
                            End If
                        End If
                    End If

                End If

                'it is almost May or the data base has already been rolled forward
                If archiveNow And GlobalVars.UserProfile > 1 Then
                    ' The first message appears whenever archiveNow is set for a profile above 1.
                    ' From June on, a second, critical message follows, and each prompt is logged.
                    MsgBox("*** The Trends Database Needs To Be Archived Soon !! ***" _
                            & vbNewLine & vbNewLine & "Please Call (800) 555-0100 To Schedule This Process With CYBELIO So That" _
                            & vbNewLine & "Your Database Will Be Prepared To Roll Forward To The Next Fiscal Year." _
                            & vbNewLine & vbNewLine & "You Should Schedule This Archive Prior To May 1st To Ensure A Timely Process." _
                            & vbNewLine & vbNewLine & "If This Process Has Already Been Scheduled, Then Please Ignore This Message.", MsgBoxStyle.Exclamation, " Trends Maintenance Required")

                    If Now.Month >= 6 Then
                        MsgBox(" *** YOUR DATABASE REQUIRES AN ARCHIVE AT THIS TIME !! ***" _
                                & vbNewLine & vbNewLine & "YOU WILL BE UNABLE TO ROLL FORWARD TO THE NEXT FISCAL YEAR !!", MsgBoxStyle.Critical, "Trends Maintenance Required")
                    End If

                    logger.Here().Information("Archive prompt was displayed for this user.")

                End If

            End Using
        End If

    End Sub
End Class
