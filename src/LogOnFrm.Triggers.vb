Imports System.Data.SqlClient
Imports Autofac.Core
Imports C1.Win.C1FlexGrid
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.CAEL
Imports CYBELIO.Trends.Utils.Common
Imports Serilog
Imports Serilog.Core
Imports Serilog.Events
Imports Serilog.Exceptions
Imports Serilog.Exceptions.Core
Imports TrendsEvents.Health
Imports Autofac
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Utils
Imports Microsoft.Win32
Imports System.Linq
Imports System.Net.Mail
Imports CYBELIO.Winforms
Imports TrendsEvents
Imports UpdaterApi

Partial Friend Class LogOnFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each trigger is created only when no trigger of that exact name exists. An existing trigger
    ''' is never altered, so a changed body here reaches databases that already have the trigger
    ''' only under a new name.
    ''' </summary>
    Private Sub checkTriggers()
        ' A single Try covers every check, so an exception from any query or CREATE stops the
        ' sequence at that step. Triggers earlier in the list stay created, and those later in the
        ' list are neither checked nor created until a later call gets past the failing step.
        Try
            ' The same variable holds each existence query and then, when needed, the CREATE
            ' TRIGGER text. Each block overwrites it before use, so no text carries over from one
            ' trigger to the next.
            Dim sql As String
            ' One DataAccess object serves every query and command in the method. The Using block
            ' disposes it on the way out, including when an exception jumps to the Catch below.
            Using da As New DataAccess(logger)
                ' sys.objects is scoped to the current database, so both the check and the
                ' creation apply to whatever database the DataAccess connection points at. The
                ' name here must match the one in the CREATE statement exactly, dot included. If
                ' the two drift apart, the check never finds the trigger and the CREATE is
                ' attempted on every call.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'DetailEditDelete1.0' AND [type] = 'TR'"
                ' Only the row count is used; the SELECT * columns are never read. Any returned
                ' row means the trigger exists and the block is skipped, and zero rows means it is
                ' created now.
                If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                    ' For each DELETE statement, at most one row goes to the withholding history
                    ' because of TOP 1. DetailEditHistory gets every deleted row whose amount and
                    ' monthly amount are both non-zero, and rows with a zero in either column are
                    ' not recorded.
                    sql = "create TRIGGER [dbo].[DetailEditDelete1.0]
                                ON [dbo].empl_payees
                                FOR DELETE
                            AS
                            SET NOCOUNT ON;
                            BEGIN
      
                                  insert into PayrollAdditionalWithholdingsOrTempAdjustmentHistory(EMPL_autoinc_key, PRAT_autoinc_key, PAYE_AUTOINC_KEY, Amount, DateChanged, last_User, AddedOnAction)
                                  select top 1 new.EMPL_autoinc_key, new.prat_autoinc_key, new.PAYE_autoinc_key, new.empy_amount,  getdate(), new.EMPY_last_user, 'Delete'
                                      FROM deleted AS new
                                    WHERE new.empy_amount <> 0 and new.paye_autoinc_key in (SELECT PAYE_Autoinc_key FROM pyrl_payees, pyee_comps 
                                                        WHERE PAYE_dr_or_cr = 'D' AND PYCP_type = 'A' AND PYCP_notax = 0 
                                                        AND PYCP_nofica = 0 AND PAYE_Genled_Code = '201' 
                                                        AND pyrl_payees.pycp_autoinc_key = pyee_comps.pycp_autoinc_key
                                                        union all
                                                        SELECT PAYE_Autoinc_key FROM pyrl_payees, 
                                                                                    pyee_comps WHERE PAYE_dr_or_cr = 'D' AND PYCP_type='A' 
                                                                                    AND PYCP_notax = 0 AND PYCP_nofica = 0 AND PAYE_Genled_Code = '200' 
                                                                                    AND pyrl_payees.pycp_autoinc_key = pyee_comps.pycp_autoinc_key
                                                        union all
                                                        SELECT PAYE_Autoinc_key FROM pyrl_payees where PAYE_genled_code <> 0 and Vend_id_num = 0 and PAYE_temp_YN = -1);
    

                                  insert into DetailEditHistory(PRAT_autoinc_key, PAYE_autoinc_key, EMPY_amount, EMPY_last_user, EMPY_datetime, EMPL_Autoinc_Key, EMPY_TEMP_ADJ_AMOUNT, EMPY_MONTHLY_AMOUNT, AddedOnAction)
                                  select deleted.prat_autoinc_key, deleted.PAYE_autoinc_key, deleted.EMPY_amount, deleted.EMPY_last_user, getdate(), deleted.EMPL_Autoinc_Key, deleted.EMPY_TEMP_ADJ_AMOUNT,  deleted.EMPY_MONTHLY_AMOUNT, 'Delete'
                                  FROM deleted where  deleted.empy_amount <> 0 and deleted.empy_monthly_amount <> 0;
                            END;"
                    ' CREATE TRIGGER must be the first statement of its batch in SQL Server, which
                    ' is why each trigger goes through its own ExecuteCommand call rather than one
                    ' combined script. Everything after AS, including SET NOCOUNT ON, becomes the
                    ' trigger body. FOR DELETE acts as AFTER DELETE, so the removed rows are only
                    ' visible through the deleted pseudo-table when the body runs.
                    da.ExecuteCommand(sql, Nothing, 120)
                End If
                ' The insert trigger relies on the Delete rows written by DetailEditDelete1.0.
                ' Take one edit that keeps an amount at 50. The delete logs a Delete row of 50 and
                ' the insert logs an Insert row of 50. The first UPDATE leaves the Insert row
                ' alone because it has a partner. The first DELETE removes the Delete row because
                ' the amounts match. The second DELETE then removes the now-unpaired Insert row,
                ' so nothing remains. If the amount goes from 50 to 75, neither DELETE applies and
                ' both rows stay.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'DetailEditInsert1.0' AND [type] = 'TR'"
                ' For a brand-new payee row there is no Delete row within the window, so the first
                ' UPDATE relabels its Insert row as AddNew. The later DELETE only looks at rows
                ' still labelled Insert, so it leaves that row in place. The UPDATE and both
                ' partner-count checks scan the whole history table rather than just the rows
                ' inserted now. Because a negative DATEDIFF is also under 2, a Delete row stamped
                ' after the Insert row counts as a partner too.
                If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                    ' Edits to a payee amount arrive as a delete followed by an insert, and this
                    ' trigger pairs them. A Delete row pairs with an Insert row when both have the
                    ' same employee, authorization and payee keys and DATEDIFF in whole seconds is
                    ' under 2. For example, a delete logged at 10:00:00.9 and an insert at
                    ' 10:00:01.2 give 1 and pair up, but 10:00:00.1 and 10:00:02.0 give 2 and do
                    ' not.
                    sql = "create TRIGGER [dbo].[DetailEditInsert1.0]
                                ON [dbo].[EMPL_PAYEES]
                                FOR insert
                            AS
                            SET NOCOUNT ON;
                            BEGIN

                                  insert into PayrollAdditionalWithholdingsOrTempAdjustmentHistory(EMPL_autoinc_key, PRAT_autoinc_key, PAYE_AUTOINC_KEY, Amount, DateChanged, last_User, AddedOnAction)
                                  select top 1 new.EMPL_autoinc_key, new.prat_autoinc_key, new.PAYE_autoinc_key, new.empy_amount,  getdate(), new.EMPY_last_user, 'Insert'
                                      FROM empl_payees AS s
                                    JOIN inserted AS new ON new.PRAT_autoinc_key = s.PRAT_autoinc_key
                                    WHERE new.empy_amount <> 0 and new.EMPL_Autoinc_Key = s.EMPL_Autoinc_Key and new.EMPL_Autoinc_Key = s.EMPL_Autoinc_Key and new.PAYE_autoinc_key in (SELECT PAYE_Autoinc_key FROM pyrl_payees, pyee_comps 
                                                        WHERE PAYE_dr_or_cr = 'D' AND PYCP_type = 'A' AND PYCP_notax = 0 
                                                        AND PYCP_nofica = 0 AND PAYE_Genled_Code = '201' 
                                                        AND pyrl_payees.pycp_autoinc_key = pyee_comps.pycp_autoinc_key
                                                        union all
                                                        SELECT PAYE_Autoinc_key FROM pyrl_payees, 
                                                                                    pyee_comps WHERE PAYE_dr_or_cr = 'D' AND PYCP_type='A' 
                                                                                    AND PYCP_notax = 0 AND PYCP_nofica = 0 AND PAYE_Genled_Code = '200' 
                                                                                    AND pyrl_payees.pycp_autoinc_key = pyee_comps.pycp_autoinc_key
                                                        union all
                                                        SELECT PAYE_Autoinc_key FROM pyrl_payees where PAYE_genled_code <> 0 and Vend_id_num = 0 and PAYE_temp_YN = -1);

                                  insert into DetailEditHistory(PRAT_autoinc_key, PAYE_autoinc_key, EMPY_amount, EMPY_last_user, EMPY_datetime, EMPL_Autoinc_Key, EMPY_TEMP_ADJ_AMOUNT, EMPY_MONTHLY_AMOUNT, AddedOnAction)
                                  select inserted.prat_autoinc_key, inserted.PAYE_autoinc_key, inserted.EMPY_amount, inserted.EMPY_last_user, getdate(), inserted.EMPL_Autoinc_Key, inserted.EMPY_TEMP_ADJ_AMOUNT,  inserted.EMPY_MONTHLY_AMOUNT, 'Insert'
                                  FROM inserted where inserted.empy_amount <> 0 and inserted.empy_monthly_amount <> 0;

                                  update d set addedonaction = 'AddNew' from detailedithistory d where d.AddedOnAction = 'Insert' and (select count(*) from DetailEditHistory d2 where d2.PRAT_autoinc_key = d.prat_autoinc_key and d2.PAYE_autoinc_key = d.PAYE_autoinc_key and d2.EMPL_Autoinc_Key = d.EMPL_Autoinc_Key and Datediff(s,d2.EMPY_datetime, d.EMPY_datetime) < 2 and d2.AddedOnAction = 'Delete') = 0;

                                  delete d from detailedithistory d, inserted i where  Datediff(s,i.EMPY_datetime, d.EMPY_datetime) < 2  and i.prat_autoinc_key = d.prat_autoinc_key and i.PAYE_autoinc_key = d.PAYE_autoinc_key and d.EMPY_amount = i.empy_amount and i.EMPL_Autoinc_Key = d.EMPL_Autoinc_Key and AddedOnAction = 'Delete';
     
                                  delete d from detailedithistory d where d.AddedOnAction = 'Insert' and (select count(*) from DetailEditHistory d2 where d2.PRAT_autoinc_key = d.prat_autoinc_key and d2.PAYE_autoinc_key = d.PAYE_autoinc_key and d2.EMPL_Autoinc_Key = d.EMPL_Autoinc_Key  and Datediff(s,d2.EMPY_datetime, d.EMPY_datetime) < 2  and d2.AddedOnAction = 'Delete') = 0;

                                  update d set addedonaction = 'AddNew' from PayrollAdditionalWithholdingsOrTempAdjustmentHistory d where d.AddedOnAction = 'Insert' and (select count(*) from PayrollAdditionalWithholdingsOrTempAdjustmentHistory d2 where d2.PRAT_autoinc_key = d.prat_autoinc_key and d2.PAYE_autoinc_key = d.PAYE_autoinc_key and d2.EMPL_Autoinc_Key = d.EMPL_Autoinc_Key  and Datediff(s,d2.DateChanged, d.DateChanged) < 2  and d2.AddedOnAction = 'Delete') = 0;

                                  delete d from PayrollAdditionalWithholdingsOrTempAdjustmentHistory d, inserted i where  Datediff(s,d.DateChanged, i.EMPY_datetime) < 2 and i.prat_autoinc_key = d.prat_autoinc_key and i.PAYE_autoinc_key = d.PAYE_autoinc_key and d.Amount = i.empy_amount and i.EMPL_Autoinc_Key = d.EMPL_Autoinc_Key and AddedOnAction = 'Delete';
     
                                 delete d from PayrollAdditionalWithholdingsOrTempAdjustmentHistory d where d.AddedOnAction = 'Insert' and (select count(*) from PayrollAdditionalWithholdingsOrTempAdjustmentHistory d2 where d2.PRAT_autoinc_key = d.prat_autoinc_key and d2.PAYE_autoinc_key = d.PAYE_autoinc_key and d2.EMPL_Autoinc_Key = d.EMPL_Autoinc_Key and Datediff(s,d2.DateChanged, d.datechanged) < 2  and d2.AddedOnAction = 'Delete') = 0;
                            END;"
                    ' In DetailEditHistory, the amount-match DELETE measures time from the
                    ' EMPY_datetime column of the inserted empl_payees row, while the history rows
                    ' carry getdate() from when they were logged. Pairing unchanged amounts
                    ' therefore depends on that column holding a time close to the moment of the
                    ' edit. The withholding-history statements repeat the same three steps using
                    ' DateChanged and Amount. As with every trigger here, an error raised inside
                    ' the body aborts the INSERT on empl_payees that fired it.
                    da.ExecuteCommand(sql, Nothing, 120)
                End If
                ' The audit row comes from a three-way join matched on PRAT_autoinc_key: pyrl_auth
                ' supplies the stored row, inserted the new values and deleted the old ones. Both
                ' the old and the new EMPL_Autoinc_Key must equal the stored one. An update that
                ' moves an authorization to a different employee therefore writes no salary
                ' history.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'PyrlAuthEdit1.0' AND [type] = 'TR'"
                ' From and To come from the same UPDATE statement, so they hold the values just
                ' before and just after that one statement, not the values since the last logged
                ' change. A multi-row UPDATE writes a history row for each matched row whose
                ' account key or yearly amount changed.
                If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                    ' Rows are logged only when the account key or the yearly amount differs.
                    ' Because <> yields unknown when NULL is involved, a change to or from NULL is
                    ' not recorded.
                    sql = "create TRIGGER [dbo].[PyrlAuthEdit1.0]
                                ON [dbo].pyrl_auth
                                AFTER UPDATE
                            AS
                            SET NOCOUNT ON;
                            BEGIN
      
                                  insert into PayrollAuthorizationSalaryHistory(EMPL_autoinc_key, PRAT_autoinc_key, ACTR_autoinc_keyFrom, ACTR_autoinc_keyTo, PRAT_yearly_amtFrom, PRAT_yearly_amtTo, PRAT_last_user, PRAT_datetime)
                                  select old.EMPL_autoinc_key, old.prat_autoinc_key, old.actr_autoinc_key, new.actr_autoinc_key, old.PRAT_yearly_amt, new.PRAT_yearly_amt, new.PRAT_last_user, getdate()
                                      FROM pyrl_auth AS s
                                    JOIN inserted AS new ON new.PRAT_autoinc_key = s.PRAT_autoinc_key
                                    JOIN deleted AS old ON old.PRAT_autoinc_key = s.PRAT_autoinc_key
                                    WHERE old.EMPL_Autoinc_Key = s.EMPL_Autoinc_Key and new.EMPL_Autoinc_Key = s.EMPL_Autoinc_Key and (new.actR_autoinc_key <> old.ACTR_autoinc_key or new.PRAT_yearly_amt <> old.PRAT_yearly_amt);
                            END;"
                    da.ExecuteCommand(sql, Nothing, 120)
                End If
                ' Old and new rows pair on employee key and fiscal year, so each year row is
                ' compared only with its own previous version. An UPDATE that changes
                ' EMBY_Fis_Year finds no old row for the new year and logs nothing, even if the
                ' retirement code changed in the same statement. The logged fiscal year is taken
                ' from the old row, which for paired rows equals the new one.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'EmployeeTRSOffsetEdit1.0' AND [type] = 'TR'"
                ' Each history row records From and To for both the retirement code and the
                ' fractional day, even when only one of them changed. The user is taken from the
                ' new row.
                If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                    ' Only retirement code or fractional day changes are logged, with the same
                    ' NULL limits as the <> comparisons above. The inner join on empl_private
                    ' drops any employee without a row in that table.
                    sql = "create TRIGGER [dbo].[EmployeeTRSOffsetEdit1.0]
                            ON [dbo].[empl_by_year]
                            AFTER UPDATE
                            AS
                            SET NOCOUNT ON;
                            BEGIN

                                insert into TRSOffsetChangeHistory
                                (
                                    EMPL_autoinc_key,
                                    EMBY_Fis_Year,
                                    EMBY_rtmt_code_From,
                                    EMBY_rtmt_code_To,
                                    EMBY_frac_day_From,
                                    EMBY_frac_day_To,
                                    EMBY_Last_User,
                                    DateTimeStamp
                                )
                                select old.EMPL_autoinc_key,
                                       old.EMBY_Fis_Year,
                                       old.EMBY_rtmt_code,
                                       new.EMBY_rtmt_code,
                                       old.EMBY_frac_day,
                                       new.EMBY_frac_day,
                                       new.Emby_Last_User,
                                       getdate()
                                FROM empl_private AS s
                                    JOIN inserted AS new
                                        ON new.EMPL_autoinc_key = s.EMPL_autoinc_key
                                    JOIN deleted AS old
                                        ON old.EMPL_autoinc_key = s.EMPL_autoinc_key
                                           AND old.EMBY_Fis_Year = new.EMBY_Fis_Year
                                WHERE (
                                          new.EMBY_rtmt_code <> old.EMBY_rtmt_code
                                          or new.EMBY_frac_day <> old.EMBY_frac_day
                                      );

                            END;"
                    da.ExecuteCommand(sql, Nothing, 120)
                End If
                ' Both inserts join inserted and deleted on EMPL_autoinc_key alone, so each
                ' updated employee row is compared with its own previous version. A change to any
                ' one column in a group copies that group's whole set of From and To pairs. For
                ' example, changing only the number of dependents from 2 to 3 also writes
                ' identical From and To values for every other W-4 column.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'EmployeeW4Edit1.0' AND [type] = 'TR'"
                ' The column lists are matched by position. In the bank insert, DateTimeStamp is
                ' listed before empv_last_user, and the SELECT supplies getdate() before
                ' new.empv_last_user to match. A new column must therefore go in at the same
                ' position in both lists.
                If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                    ' One UPDATE on EMPL_PRIVATE can write a W-4 history row, a bank history row,
                    ' both, or neither. Each insert checks only its own column group. NULL changes
                    ' are not caught by <>.
                    sql = "create TRIGGER [dbo].[EmployeeW4Edit1.0]
                                    ON [dbo].[EMPL_PRIVATE]
                                    AFTER UPDATE
                                AS
                                SET NOCOUNT ON;
                                BEGIN
      
                                      insert into EmployeeW4History(EMPL_autoinc_key, empv_martl_statFrom, empv_martl_statTo, empv_num_depsFrom, empv_num_depsTo, empv_use_okla_w4From, empv_use_okla_w4To,empv_okla_martl_statusFrom, empv_okla_martl_statusTo,empv_okla_num_depsFrom,empv_okla_num_depsTo,empv_use_fed_w4From,empv_use_fed_w4To,empv_fed_w4_amountFrom,empv_fed_w4_amountTo,empv_fed_w4_deductFrom,empv_fed_w4_deductTo,empv_fed_w4_dependentFrom,empv_fed_w4_dependentTo,empv_fed_w4_step1From,empv_fed_w4_step1To,empv_last_user,DateTimeStamp)
                                      select old.EMPL_autoinc_key, old.EMPV_martl_stat, new.EMPV_martl_stat, old.EMPV_num_deps, new.EMPV_num_deps, old.Empv_Use_Okla_W4, new.Empv_Use_Okla_W4, old.Empv_Okla_Martl_Stat, new.Empv_Okla_Martl_Stat, old.Empv_Okla_Num_Deps, new.Empv_Okla_Num_Deps, old.Empv_Use_Fed_W4, new.Empv_Use_Fed_W4, old.Empv_Fed_W4_Amount, new.Empv_Fed_W4_Amount, old.Empv_Fed_W4_Deduct, new.Empv_Fed_W4_Deduct, old.Empv_Fed_W4_Dependent, new.Empv_Fed_W4_Dependent, old.Empv_Fed_W4_Step1, new.Empv_Fed_W4_Step1, new.empv_last_user, getdate()
                                        FROM empl_private AS s
                                        JOIN inserted AS new ON new.EMPL_autoinc_key = s.EMPL_autoinc_key
                                        JOIN deleted AS old ON old.EMPL_autoinc_key = s.EMPL_autoinc_key
                                        WHERE (new.EMPV_martl_stat <> old.EMPV_martl_stat or new.EMPV_num_deps <> old.EMPV_num_deps or new.Empv_Use_Okla_W4 <> old.Empv_Use_Okla_W4 or new.Empv_Okla_Martl_Stat <> old.Empv_Okla_Martl_Stat or new.Empv_Okla_Num_Deps <> old.Empv_Okla_Num_Deps or new.Empv_Use_Fed_W4 <> old.Empv_Use_Fed_W4 or new.Empv_Fed_W4_Amount <> old.Empv_Fed_W4_Amount or new.Empv_Fed_W4_Deduct <> old.Empv_Fed_W4_Deduct or new.Empv_Fed_W4_Dependent <> old.Empv_Fed_W4_Dependent or new.Empv_Fed_W4_Step1 <> old.Empv_Fed_W4_Step1);


                                        insert into EmployeeBankHistory(EMPL_autoinc_key, EMPV_DD_transnum1From, EMPV_DD_transnum1To, EMPV_DD_acctnum1From, EMPV_DD_acctnum1To, EMPV_DD_accttype1From, EMPV_DD_accttype1To,EMPV_DD_acctname1From, EMPV_DD_acctname1To,EMPV_DD_transnum2From,EMPV_DD_transnum2To,EMPV_DD_acctnum2From,EMPV_DD_acctnum2To,EMPV_DD_accttype2From,EMPV_DD_accttype2To,EMPV_DD_acctname2From,EMPV_DD_acctname2To,EMPV_DD_amt2From,EMPV_DD_amt2To,DateTimeStamp,empv_last_user)
                                      select old.EMPL_autoinc_key, old.EMPV_DD_transnum1, new.EMPV_DD_transnum1, old.EMPV_DD_acctnum1, new.EMPV_DD_acctnum1, old.EMPV_DD_accttype1, new.EMPV_DD_accttype1, old.EMPV_DD_acctname1, new.EMPV_DD_acctname1, old.EMPV_DD_transnum2, new.EMPV_DD_transnum2, old.EMPV_DD_acctnum2, new.EMPV_DD_acctnum2, old.EMPV_DD_accttype2, new.EMPV_DD_accttype2, old.EMPV_DD_acctname2, new.EMPV_DD_acctname2, old.EMPV_DD_amt2, new.EMPV_DD_amt2, getdate(),new.empv_last_user
                                        FROM empl_private AS s
                                        JOIN inserted AS new ON new.EMPL_autoinc_key = s.EMPL_autoinc_key
                                        JOIN deleted AS old ON old.EMPL_autoinc_key = s.EMPL_autoinc_key
                                        WHERE (new.EMPV_DD_transnum1 <> old.EMPV_DD_transnum1 or new.EMPV_DD_acctnum1 <> old.EMPV_DD_acctnum1 or new.EMPV_DD_accttype1 <> old.EMPV_DD_accttype1 or new.EMPV_DD_acctname1 <> old.EMPV_DD_acctname1 or new.EMPV_DD_transnum2 <> old.EMPV_DD_transnum2 or new.EMPV_DD_acctnum2 <> old.EMPV_DD_acctnum2 or new.EMPV_DD_accttype2 <> old.EMPV_DD_accttype2 or new.EMPV_DD_acctname2 <> old.EMPV_DD_acctname2 or new.EMPV_DD_amt2 <> old.EMPV_DD_amt2);
                                END;"
                    ' Both inserts run within the transaction of the UPDATE that fired them. An
                    ' error in either one rolls back the employee update together with any history
                    ' row the other insert has already written.
                    da.ExecuteCommand(sql, Nothing, 120)
                End If

                ' Rows pair on VEND_id_num, so an update that changes a vendor's id number finds
                ' no matching old row and writes no audit entry. Each audit row copies every
                ' listed new and old value, whichever of them changed. Changes to Vend_Info
                ' columns outside the WHERE list are not audited.
                sql = "SELECT * FROM sys.objects WHERE [name] = N'VendInfo_AuditInsert1.0' AND [type] = 'TR'"
                ' ChangeDate is a whole-day count from SQL Server's zero date, so it is stored as
                ' an integer rather than a date. ChangeTime is 12-hour text with an AM/PM marker,
                ' for example 02:05:09 PM, because hh is the 12-hour format. Last_User stores a
                ' numeric value such as '17' as 17 and falls back to 32 for text that does not
                ' convert, such as 'admin'. Vend_Datetime, the full GETDATE() value, is the column
                ' trg_CleanVendAudit reads.
                If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                    ' Columns are compared through ISNULL(..., ''), so a change between NULL and
                    ' an empty string is not logged, but a change from NULL to a value is. The
                    ' INSERT and SELECT lists are matched by position, so adding a column means
                    ' adding it at the same place in both lists.
                    sql = "CREATE TRIGGER [VendInfo_AuditInsert1.0]
                        ON Vend_Info
                        AFTER UPDATE
                        AS
                        BEGIN
                            SET NOCOUNT ON;

                            -- Insert into Vend_Audit only if at least one column value has changed
                            INSERT INTO Vend_Audit (
                                Vend_id_num,
                                Vend_Name,
                                Vend_Addr1,
                                Vend_Addr2,
                                Vend_City,
                                Vend_State,
                                Vend_Zip_Code,
                                Vend_Zip_Code_Ext,
                                Vend_Country,
                                Vend_Phone,
                                Vend_fax,
                                Vend_email_addr,
                                Vend_Acct_Number,
                                Vend_Remit_Name,
                                Vend_Remit_Addr,
                                Vend_Remit_Addr2,
                                Vend_Remit_City,
                                Vend_Remit_State,
                                Vend_Remit_ZipCode,
                                Vend_Remit_ZipCode_Ext,
                                Old_Vend_Name,
                                Old_Vend_Addr1,
                                Old_Vend_Addr2,
                                Old_Vend_City,
                                Old_Vend_State,
                                Old_Vend_Zip_Code,
                                Old_Vend_Zip_Code_Ext,
                                Old_Vend_Country,
                                Old_Vend_Phone,
                                Old_Vend_fax,
                                Old_Vend_email_addr,
                                Old_Vend_Acct_Number,
                                Old_Vend_Remit_Name,
                                Old_Vend_Remit_Addr,
                                Old_Vend_Remit_Addr2,
                                Old_Vend_Remit_City,
                                Old_Vend_Remit_State,
                                Old_Vend_Remit_ZipCode,
                                Old_Vend_Remit_ZipCode_Ext,
                                ChangeDate,
                                ChangeTime,
                                Last_User,
                                Vend_Datetime
                            )
                            SELECT 
                                i.VEND_id_num,
                                i.VEND_name,
                                i.VEND_addr1,
                                i.VEND_addr2,
                                i.VEND_city,
                                i.VEND_state,
                                i.VEND_zip_code,
                                i.VEND_zip_code_ext,
                                i.VEND_country,
                                i.VEND_phone,
                                i.VEND_fax,
                                i.VEND_email_addr,
                                i.VEND_acct_number,
                                i.Vend_Remit_Name,
                                i.VEND_remit_addr,
                                i.VEND_remit_addr2,
                                i.VEND_remit_city,
                                i.VEND_remit_state,
                                i.VEND_remit_zipcode,
                                i.VEND_remit_zipcode_ext,
                                d.VEND_name,
                                d.VEND_addr1,
                                d.VEND_addr2,
                                d.VEND_city,
                                d.VEND_state,
                                d.VEND_zip_code,
                                d.VEND_zip_code_ext,
                                d.VEND_country,
                                d.VEND_phone,
                                d.VEND_fax,
                                d.VEND_email_addr,
                                d.VEND_acct_number,
                                d.Vend_Remit_Name,
                                d.VEND_remit_addr,
                                d.VEND_remit_addr2,
                                d.VEND_remit_city,
                                d.VEND_remit_state,
                                d.VEND_remit_zipcode,
                                d.VEND_remit_zipcode_ext,
                                DATEDIFF(DAY, 0, GETDATE()),            -- ChangeDate
                                FORMAT(GETDATE(), 'hh:mm:ss tt'),        -- ChangeTime
                                ISNULL(TRY_CAST(i.VEND_last_user AS INT), 32),  -- Last_User as int, defaulting to 32 if conversion fails
                                GETDATE()                                -- Vend_Datetime
                            FROM 
                                Inserted i
                            INNER JOIN 
                                Deleted d ON i.VEND_id_num = d.VEND_id_num
                            WHERE 
                                -- Check if any column has changed
                                ISNULL(i.VEND_name, '') <> ISNULL(d.VEND_name, '') OR
                                ISNULL(i.VEND_addr1, '') <> ISNULL(d.VEND_addr1, '') OR
                                ISNULL(i.VEND_addr2, '') <> ISNULL(d.VEND_addr2, '') OR
                                ISNULL(i.VEND_city, '') <> ISNULL(d.VEND_city, '') OR
                                ISNULL(i.VEND_state, '') <> ISNULL(d.VEND_state, '') OR
                                ISNULL(i.VEND_zip_code, '') <> ISNULL(d.VEND_zip_code, '') OR
                                ISNULL(i.VEND_zip_code_ext, '') <> ISNULL(d.VEND_zip_code_ext, '') OR
                                ISNULL(i.VEND_country, '') <> ISNULL(d.VEND_country, '') OR
                                ISNULL(i.VEND_phone, '') <> ISNULL(d.VEND_phone, '') OR
                                ISNULL(i.VEND_fax, '') <> ISNULL(d.VEND_fax, '') OR
                                ISNULL(i.VEND_email_addr, '') <> ISNULL(d.VEND_email_addr, '') OR
                                ISNULL(i.VEND_acct_number, '') <> ISNULL(d.VEND_acct_number, '') OR
                                ISNULL(i.Vend_Remit_Name, '') <> ISNULL(d.Vend_Remit_Name, '') OR
                                ISNULL(i.VEND_remit_addr, '') <> ISNULL(d.VEND_remit_addr, '') OR
                                ISNULL(i.VEND_remit_addr2, '') <> ISNULL(d.VEND_remit_addr2, '') OR
                                ISNULL(i.VEND_remit_city, '') <> ISNULL(d.VEND_remit_city, '') OR
                                ISNULL(i.VEND_remit_state, '') <> ISNULL(d.VEND_remit_state, '') OR
                                ISNULL(i.VEND_remit_zipcode, '') <> ISNULL(d.VEND_remit_zipcode, '') OR
                                ISNULL(i.VEND_remit_zipcode_ext, '') <> ISNULL(d.VEND_remit_zipcode_ext, '');
                        END;"
                    ' The trigger fires only AFTER UPDATE, so inserting or deleting a vendor
                    ' writes nothing to Vend_Audit.
                    da.ExecuteCommand(sql, Nothing, 120)
                End If

                    ' The remaining checks are indented one level deeper but sit in the same Using
                    ' block and Try. They share the same DataAccess object and the same
                    ' stop-on-first-exception behaviour.
                    sql = "SELECT * FROM sys.objects WHERE [name] = N'trg_DeleteOldMessages' AND [type] = 'TR'"
                    ' The DELETE is not limited to the inserted rows: each insert clears every
                    ' message in the table older than 60 days. With GETDATE() at day 100, messages
                    ' sent before day 40 are removed. An inserted message whose SentAt is already
                    ' older than the cutoff is removed in the same statement. Rows with a NULL
                    ' SentAt never satisfy the comparison and stay.
                    If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                        ' Old messages are purged only when a new message is inserted, so the
                        ' table can hold older rows until the next insert.
                        sql = "CREATE TRIGGER trg_DeleteOldMessages
                                ON SupportMessages
                                AFTER INSERT
                                AS
                                BEGIN
                                        -- Delete messages older than 60 days
                                        DELETE FROM SupportMessages
                                        WHERE SentAt < DATEADD(DAY, -60, GETDATE());

                                END;"
                        ' This body has no SET NOCOUNT ON, so the row count of its DELETE is sent
                        ' to the client along with the count of the INSERT that fired it. The same
                        ' is true of the cleanup triggers below.
                        da.ExecuteCommand(sql, Nothing, 120)
                    End If
                    ' The trigger runs after the insert or update, so MAX already includes the
                    ' rows just written. Inserting a year-15 row into a table whose highest year
                    ' is 10 sets the cutoff to 14. That removes every row from years 10 through 13
                    ' in the same statement.
                    sql = "SELECT * FROM sys.objects WHERE [name] = N'trg_CleanOldBudgAuditEntries' AND [type] = 'TR'"
                    ' The trigger listens only to INSERT and UPDATE, so its own DELETE on
                    ' Budg_Audit does not fire it again; the same holds for the cleanup triggers
                    ' below. A NULL budg_audit_fisyr never compares below the cutoff, so such rows
                    ' are kept.
                    If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                        ' Retention follows the newest fiscal year in the table, not the clock. If
                        ' the highest year is 10, rows from year 8 and lower are removed. On an
                        ' empty table MAX is NULL and nothing is deleted.
                        sql = "CREATE TRIGGER trg_CleanOldBudgAuditEntries
                                ON [dbo].[Budg_Audit]
                                AFTER INSERT, UPDATE
                                AS
                                BEGIN
                                    DECLARE @MaxFiscalYear INT;

                                    -- Get the highest fiscal year currently in the table
                                    SELECT @MaxFiscalYear = MAX(budg_audit_fisyr) FROM [dbo].[Budg_Audit];

                                    -- Delete entries that are not in the current or previous fiscal year
                                    DELETE FROM [dbo].[Budg_Audit]
                                    WHERE budg_audit_fisyr < @MaxFiscalYear - 1;
                                END;"
                        da.ExecuteCommand(sql, Nothing, 120)
                    End If
                    ' PyrlAuthEdit1.0 stamps every history row with getdate(), so age here is
                    ' measured from when the salary change was logged. A row logged 181 days
                    ' before the firing statement is removed, and one logged 179 days before
                    ' stays.
                    sql = "SELECT * FROM sys.objects WHERE [name] = N'trg_CleanPayrollAuthHistory' AND [type] = 'TR'"
                    If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                        ' Each salary history insert from PyrlAuthEdit1.0 purges rows older than
                        ' 180 days.
                        sql = "CREATE TRIGGER trg_CleanPayrollAuthHistory
                                ON [dbo].[PayrollAuthorizationSalaryHistory]
                                AFTER INSERT, UPDATE
                                AS
                                BEGIN
                                        -- Delete messages older than 180 days
                                        DELETE FROM PayrollAuthorizationSalaryHistory
                                        WHERE prat_datetime < DATEADD(DAY, -180, GETDATE());
                                END;"
                        ' The purge also runs after an UPDATE to the history table. Editing any
                        ' stored row therefore clears rows past the cutoff even when no salary
                        ' change is being logged.
                        da.ExecuteCommand(sql, Nothing, 120)
                    End If
                    ' Age is measured from DateChanged, which the DetailEdit triggers set to
                    ' getdate(). A row stamped 181 days ago is deleted, and one stamped 179 days
                    ' ago stays.
                    sql = "SELECT * FROM sys.objects WHERE [name] = N'trg_CleanPayrollAdditionalWithholdingHistory' AND [type] = 'TR'"
                    If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                        ' This fires on the inserts and AddNew updates made by the DetailEdit
                        ' triggers, so each payee change also purges withholding history older
                        ' than 180 days.
                        sql = "CREATE TRIGGER trg_CleanPayrollAdditionalWithholdingHistory
                                ON [dbo].[PayrollAdditionalWithholdingsOrTempAdjustmentHistory]
                                AFTER INSERT, UPDATE
                                AS
                                BEGIN
                                        -- Delete messages older than 180 days
                                        DELETE FROM PayrollAdditionalWithholdingsOrTempAdjustmentHistory
                                        WHERE datechanged < DATEADD(DAY, -180, GETDATE());
                                END;"
                        ' DELETE is not among this trigger's events, so neither its own purge nor
                        ' the pairing deletes in DetailEditInsert1.0 fire it.
                        da.ExecuteCommand(sql, Nothing, 120)
                    End If
                    ' Age is measured from Vend_Datetime, the full GETDATE() written by
                    ' VendInfo_AuditInsert1.0, not from the integer ChangeDate or the text
                    ' ChangeTime. An entry logged 701 days before the firing statement is removed,
                    ' and one logged 699 days before stays.
                    sql = "SELECT * FROM sys.objects WHERE [name] = N'trg_CleanVendAudit' AND [type] = 'TR'"
                    If da.GetDataTable(sql, Nothing, 120).Rows.Count() = 0 Then
                        ' Despite the 180 in the inner comment, the cutoff used is 700 days.
                        sql = "CREATE TRIGGER trg_CleanVendAudit
                                ON [dbo].[vend_audit]
                                AFTER INSERT, UPDATE
                                AS
                                BEGIN
                                        -- Delete messages older than 180 days
                                        DELETE FROM [Vend_Audit]
                                        WHERE Vend_Datetime < DATEADD(DAY, -700, GETDATE());
                                END;"
                        ' Reaching this point means every trigger in the list either already
                        ' existed or was created in this call. An earlier exception would have
                        ' sent control to the Catch before this step.
                        da.ExecuteCommand(sql, Nothing, 120)
                    End If
            End Using
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller carries on whether or not
            ' the triggers exist.
            logger.Here.Error(ex, "An error has occurred adding or modifying a Trigger.")
        End Try
    End Sub
End Class
