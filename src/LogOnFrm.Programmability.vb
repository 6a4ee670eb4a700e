' Creates, drops or leaves in place the table types, inline functions and stored procedures this
' program needs in its SQL Server database, as one method of the logon form. The method sends a
' fixed sequence of statements through a single DataAccess. Each step first tests whether an
' object exists, either inside the T-SQL with IF EXISTS or by reading a row count back through
' GetDataTable. Changed bodies go out under new versioned names while the older names are dropped,
' except fn_BudgetSyncData, which is rebuilt on every run. All steps share one Try, so the first
' failure skips the rest and is only logged.
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CybelioWindows
Imports CybelioWinClasses
Imports Utils.Core
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Business.POFunctions
Imports CYBELIO.Trends.Business.PayrollFunctions
Imports System.ComponentModel

Imports CYBELIO.Trends.Common.Utils
Imports UpdateClient.Services
Imports Autofac
Imports TrendsBudgetCodeService.Common
Imports UpdaterApi.Dto

Partial Friend Class LogOnFrm
    Inherits Form

#Region "Methods"
    ''' <summary>
    ''' Runs the whole provisioning sequence, and order matters in two places: fn_BudgetSyncData
    ''' must be dropped before its guarded create, and each older procedure name is dropped before
    ''' or next to the create of its successor. Objects already in the database are never altered
    ''' here, because every create is guarded by a name test. Editing a body string therefore has no
    ''' effect on a database that already holds that name, unless the name changes or a drop is
    ''' added ahead of the create.
    ''' </summary>
    Private Sub checkProgrammabilitySQL()
        ' The version is compared as text, so only the exact strings "2000" and "2005" skip
        ' provisioning; any other value runs every step. CREATE TYPE ... AS TABLE is not available
        ' on SQL Server before 2008, so sending these statements to either of those engines would
        ' fail on the first step.
        If ActualSQLEngineVersion = "2000" Or ActualSQLEngineVersion = "2005" Then
            ' Returns before the Try, so nothing is sent and nothing is logged for these engines;
            ' the database keeps whatever objects it already has.
            Exit Sub
        End If
        ' A single handler surrounds every step. An exception from any ExecuteCommand or
        ' GetDataTable ends the sequence there, so objects later in the list are not created on
        ' that run. They are attempted again only when this method is next called.
        Try
            ' One command variable holds each statement in turn; every step overwrites it before
            ' use, so no text carries over from one step to the next.
            Dim cmd As String

            ' All steps go through this one DataAccess instance. Using disposes it when the block
            ' ends, and also when an exception leaves the block for the Catch below.
            Using da = New DataAccess(logger)
                ' create a cte to be used in place of where in statement
                'Types
                cmd = "IF NOT EXISTS (SELECT 1 FROM sys.types WHERE is_table_type = 1 AND name ='IdList') 
                        Begin
                             CREATE TYPE [IdList] AS TABLE
                                (
                                    [Id] int NULL
                                );
                        END"

                ' The IF NOT EXISTS test makes the step repeatable: the type is created once and
                ' later runs skip it. Because an existing type is never touched, a change to the
                ' column list in this string will not reach databases that already have IdList.
                da.ExecuteCommand(cmd)


                ' Every column of POEncumberListAuth is NOT NULL with a default: 0 for numbers and
                ' '' for the two varchar columns. A row inserted into a table variable of this
                ' type can therefore name only the columns it fills. Decimal(13,2) holds eleven
                ' digits before the point, up to 99,999,999,999.99; a larger amount overflows on
                ' insert.
                cmd = "IF not EXISTS (SELECT 1 FROM sys.types WHERE is_table_type = 1 AND name ='POEncumberListAuth') 
                        Begin
                             CREATE TYPE [POEncumberListAuth] AS TABLE
                                (
                                    [POExists] int not null default 0,
                                    [AmountLeft] decimal(13,2) not null default 0,
                                    [POLineTotal] decimal(13,2) not null default 0,
                                    [TotalAmount] decimal(13,2) not null default 0,
                                    [PODescription] varchar(255) not null default '',
                                    [Fund] int not null default 0,
                                    [AccountKey] int not null default 0,
                                    [EmployeeKey] int not null default 0,
                                    [PratKey] int not null default 0,
                                    [PayeeKey] int not null default 0,
                                    [VendorKey] int not null default 0,
                                    [PODTKey] int not null default 0,
                                    [LineType] varchar(1) not null default ''
                                );
                        END"

                ' Guarded like IdList, so a database created with an earlier column list keeps
                ' that list after this text changes.
                da.ExecuteCommand(cmd)


                ' Stored procedures
                cmd = "	if exists(Select * from information_schema.routines WHERE Specific_Name = 'fn_BudgetSyncData')
                        begin
                        declare @delete NVARCHAR(MAX);
                        set @delete = N'DROP FUNCTION dbo.fn_BudgetSyncData'
                        EXEC sp_executesql @delete;    
                        END "

                ' Drops fn_BudgetSyncData whenever any routine of that name is listed. Together
                ' with the guarded create further down, this makes it the one object rebuilt from
                ' this method's text on every run, so edits to its body take effect on the next
                ' call. The existence test matches the name in any schema, while the drop names
                ' dbo.
                da.ExecuteCommand(cmd)


                ' The name sp_ClosePayrollHourlyNegatives1.1 contains a dot, so it must stay
                ' bracketed in the DROP; otherwise SQL Server would read the dot as a separator
                ' between name parts.
                cmd = "	if exists(Select * from information_schema.routines WHERE Specific_Name = 'sp_ClosePayrollHourlyNegatives1.1')
                        begin
                        declare @delete NVARCHAR(MAX);
                        set @delete = N'DROP PROCEDURE [dbo].[sp_ClosePayrollHourlyNegatives1.1]'
                        EXEC sp_executesql @delete;    
                        END "

                ' Sent on every run; the IF inside turns it into a no-op once the 1.1 procedure is
                ' gone.
                da.ExecuteCommand(cmd)


                ' CREATE FUNCTION must be the first statement of its batch and cannot sit directly
                ' under IF, so the body is run through sp_executesql. Quotes inside the body are
                ' doubled because the body is itself an N'' literal. The function joins Empl_recs
                ' to empl_private on the employee key and keeps rows whose lowercased last name
                ' followed by lowercased first name contains @NameLike. Example: Smith and Ann
                ' give "smithann", which "thann" matches. @NameLike is not lowercased, so under a
                ' case-sensitive collation the caller must pass lowercase text.
                cmd = "IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'fn_Employee')
                        BEGIN
                            DECLARE @sql NVARCHAR(MAX);
                            SET @sql = N'create FUNCTION dbo.fn_Employee(@NameLike varchar(25))
                        RETURNS TABLE
                        AS
                        RETURN  
                        (
                            SELECT 
                                ep.empl_autoinc_key as EmployeeKey, e.EMPL_lname, e.EMPL_fname, e.EMPL_mi, ep.*, e.EMPL_addr, e.EMPL_Addr2
                            FROM
                                Empl_recs e, empl_private ep where ep.EMPL_autoinc_key = e.EMPL_autoinc_key and lower(e.empl_lname) + lower(e.empl_fname) like ''%'' + @NameLike +''%''
                        )';
                            EXEC sp_executesql @sql;
                            END"

                ' Guarded by name only, so an fn_Employee already in the database keeps its body
                ' even if the text above changes.
                da.ExecuteCommand(cmd)

                ' fn_GL returns the genl_trans rows for one encumbrance number, fund and fiscal
                ' year. Each row carries its account's actr_id_num as OCASCode, its net amount as
                ' Amount, and the vendor name and description, followed by every genl_trans
                ' column. The comma joins are inner joins, so a transaction whose account key has
                ' no acct_trans row, or whose vendor number has no vend_info row, is left out
                ' rather than returned with blanks.
                cmd = "IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'fn_GL')
                        BEGIN
                            DECLARE @sql NVARCHAR(MAX);
                            SET @sql = N'create FUNCTION dbo.fn_GL(@Fisyr integer, @Fund integer, @encnum integer)
                        RETURNS TABLE
                        AS
                        RETURN  
                        (
                            SELECT 
                                actr_id_num OCASCode, gltr_net_amount Amount, vend_name as Vendor, gltr_descr as Description, gl.*
                            FROM
                                genl_trans gl, acct_trans a, vend_info vi where a.actr_autoinc_key = gl.gltr_acct_key and vi.vend_id_num = gl.vend_id_num and gl.gltr_encnum = @encnum and gl.gltr_fisyr = @Fisyr and gl.gltr_fund = @Fund
                        )';
                            EXEC sp_executesql @sql;
                            END"

                ' When fn_GL already exists the IF NOT EXISTS branch does nothing, so this call
                ' leaves the database unchanged.
                da.ExecuteCommand(cmd)

                ' fn_PO lists one row per purc_detl line of the purchase order found by
                ' encumbrance number, fund and fiscal year. Each row has the line's account id as
                ' OCASCode, its PODT_totalp as Amount and the chosen purc_info header fields,
                ' followed by every detail column. Header and detail are linked on
                ' APPO_autoinc_key. As in fn_GL, a line with no matching account or vendor row is
                ' dropped from the result instead of being returned with nulls.
                cmd = "IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'fn_PO')
                        BEGIN
                            DECLARE @sql NVARCHAR(MAX);
                            SET @sql = N'create FUNCTION dbo.fn_PO(@Fisyr integer, @Fund integer, @encnum integer)
                        RETURNS TABLE
                        AS
                        RETURN  
                        (
                            SELECT 
                                actr_id_num OCASCode, PODT_totalp Amount, vend_name as Vendor, p.appo_gendesc, p.appo_fisyr, p.poty_id_num, p.shto_id_num, p.appo_date, p.appo_datetime, p.appo_attn, p.appo_remarks, p.appo_ven_attn, p.appo_last_user, p.orig_code, p.aprq_autoinc_key, p.bto_id_num, p.appo_nonkickrecieved , pd.*
                            FROM
                                purc_info p, purc_detl pd, acct_trans a, vend_info vi where a.actr_autoinc_key = pd.PODT_acct_key and vi.vend_id_num = p.vend_id_num and p.APPO_encnum = @encnum and p.APPO_fisyr = @Fisyr and p.appo_fund = @Fund and p.APPO_autoinc_key = pd.APPO_autoinc_key
                        )';
                            EXEC sp_executesql @sql;
                            END"

                ' An existing fn_PO is left untouched; only an absent one is created.
                da.ExecuteCommand(cmd)

                ' fn_Checks returns each chks_detl line of the checks with one number, fund and
                ' fiscal year. The header fields are repeated on every line, and acct_trans is
                ' joined through CKDT_acct_classification rather than an account-key column.
                ' Because the join is inner, a detail line with no acct_trans match is not
                ' returned.
                cmd = "IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'fn_Checks')
                        BEGIN
                            DECLARE @sql NVARCHAR(MAX);
                            SET @sql = N'create FUNCTION dbo.fn_Checks(@Fisyr integer, @Fund integer, @CheckNumber integer)
                        RETURNS TABLE
                        AS
                        RETURN  
                        (
                            SELECT 
                                actr_id_num OCASCode, c.chks_number, c.chks_fund, c.chks_fisyr, c.chks_date, c.chks_po_num, c.chks_amount, c.chks_remarks, c.chks_payee_name, c.chks_addr_line1, c.chks_addr_line2, c.chks_addr_line3, c.chks_vend_id_num, c.chks_printed_sw, c.chks_cur_period, c.orig_code, c.chks_dirdep_sw, c.chks_void_sw, c.chks_datetime, c.chks_printed_on_rpt, c.ckrg_autoinc_key, c.chks_paye_key, c.chks_printed_on_void_rpt, c.bnac_autoinc_key, cd.*
                            FROM
                                checks c, chks_detl cd, acct_trans a where a.actr_autoinc_key = cd.CKDT_acct_classification and c.CHKS_number = @checknumber and c.chks_fisyr = @Fisyr and c.CHKS_fund = @Fund and c.CHKS_autoinc_key = cd.CHKS_autoinc_key
                        )';
                            EXEC sp_executesql @sql;
                            END"

                ' Creates fn_Checks only when no routine of that name is listed.
                da.ExecuteCommand(cmd)


                ' Rebuilt on every run because of the earlier drop. AccountTransBase lists every
                ' acct_trans row with its budget key and code; the LEFT JOIN keeps accounts that
                ' have no budget, with a null code. Each total CTE then sums per account. The LEFT
                ' JOIN plus isnull inside sum gives 0 rather than null, and grouping per account
                ' first stops the five totals from multiplying each other when joined. Example:
                ' accounts A1 and A2 share budget B, A1 has type 'N' rows of 100 and 50 and A2 has
                ' none, so B's GenLedgerEncumbrance is 150 + 0 = 150.
                cmd = "	IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'fn_BudgetSyncData')
                        BEGIN
                            DECLARE @sql NVARCHAR(MAX);
                            SET @sql = N'CREATE FUNCTION dbo.fn_BudgetSyncData()
                        RETURNS TABLE
                        AS
                        RETURN  
                        (
                            WITH AccountTransBase as
                            (
                            SELECT 
                                a.ACTR_autoinc_key as AccountTransId,
                                a.ACTR_year as FY,
                                a.ACTR_acct_name as AccountTransAccountName,
                                a.ACTR_est_rev_amt as AccountTransEstRevAmt,
                                a.BUDG_autoinc_key BudgetKey,
                                b.BUDG_id_num as BudgetCode
                            FROM
                                ACCT_TRANS a
                                LEFT JOIN BUDG_INFO  b ON b.BUDG_autoinc_key = a.BUDG_autoinc_key
                            ),
                            GenLedgerEncumbTotal as (
                                SELECT
                                    ab.AccountTransId,
                                    sum(isnull(g.GLTR_net_amount,0)) as GenLedgerEncumbrance
                                FROM
                                              AccountTransBase ab
                                    LEFT JOIN GENL_TRANS g ON g.GLTR_acct_key = ab.AccountTransId AND g.GLTR_type= ''N''
                                GROUP BY
                                    ab.AccountTransId
                            ),
                            GenLedgerExpendTotal as (
                                SELECT
                                    ab.AccountTransId,
                                    sum(isnull(g.GLTR_net_amount,0)) as GenLedgerExpense 
                                FROM
                                              AccountTransBase ab
                                    LEFT JOIN GENL_TRANS g ON g.GLTR_acct_key = ab.AccountTransId AND g.GLTR_type=''E''
                                GROUP BY
                                    ab.AccountTransId
                            ),
                            ReqTablesTotal as (
                                SELECT
                                    ab.AccountTransId,
                                    sum(isnull(rd.rqdt_totalp,0)) as ReqTotal
                                FROM
                                              AccountTransBase ab
                                    LEFT JOIN req_detl rd ON rd.rqdt_acct_key = ab.AccountTransId and  rd.rqdt_status <> ''D''
                                    AND rd.aprq_autoinc_key in (select aprq_autoinc_key from req_info ri where (ri.APRQ_status = ''O'' OR ri.aprq_status = ''H''))
                                GROUP BY
                                    ab.AccountTransId
                                ),
                            InvoiceTotals as (
                                SELECT
                                    ab.AccountTransId,
                                    sum(isnull(inv.INVC_amt_paid,0)) as InvcTotal
                                FROM
                                              AccountTransBase ab
                                    LEFT JOIN invoice inv ON inv.INVC_acct_key = ab.AccountTransId 
                                    AND (invc_status=''O'' or invc_status = ''S'')
                                GROUP BY
                                    ab.AccountTransId
                                ),
                            JEntryTotals as (
                                SELECT
                                    ab.AccountTransId,
                                    sum(isnull(g.gltr_net_amount,0)) as JEntryTotal
                                FROM
                                              AccountTransBase ab
                                    LEFT JOIN GENL_TRANS g ON g.GLTR_acct_key = ab.AccountTransId 
                                    AND g.GLTR_type=''J''
                                GROUP BY
                                    ab.AccountTransId
                            ),
                            BudgetWithGenLedgerTotals as (
                                SELECT
                                    atb.BudgetKey,
                                    atb.BudgetCode,
                                    atb.FY,
                                    isnull(b.BUDG_amount,0) as BudgetAmount,
                                    isnull(b.BUDG_encamt,0) as BudgetEncumbrance,
                                    isnull(b.BUDG_waramt,0) as BudgetExpense,
                                    sum(gEnc.GenLedgerEncumbrance) as GenLedgerEncumbrance,
                                    sum(gExp.GenLedgerExpense) as GenLedgerExpense,
                                    sum(rtot.ReqTotal) as ReqTotal,
                                    sum(iTot.InvcTotal) as InvTotal,
                                    sum(jtot.JEntryTotal) as JTotal
                                FROM
                                              AccountTransBase atb
                                    LEFT JOIN BUDG_INFO b ON b.BUDG_autoinc_key = atb.BudgetKey
                                    LEFT JOIN GenLedgerEncumbTotal gEnc on gEnc.AccountTransId = atb.AccountTransId
                                    LEFT JOIN GenLedgerExpendTotal gExp on gExp.AccountTransId = atb.AccountTransId
                                    LEFT JOIN ReqTablesTotal rTot on rtot.AccountTransId	   = atb.AccountTransId
                                    LEFT JOIN InvoiceTotals  iTot on itot.AccountTransId       = atb.AccountTransId
                                    LEFT JOIN JEntryTotals   jTot on jtot.AccountTransId       = atb.AccountTransId
                                GROUP BY
                                    atb.BudgetKey,
                                    atb.BudgetCode,
                                    atb.FY,
                                    b.BUDG_amount,
                                    b.BUDG_encamt,
                                    b.BUDG_waramt
                            )
                            SELECT
                                bwt.BudgetKey,
                                bwt.BudgetCode,
                                bwt.FY,
                                bwt.BudgetAmount			as BudgetAmount,
                                bwt.BudgetEncumbrance		as BudgetEncumbrance,
                                bwt.GenLedgerEncumbrance	as GenLedgerEncumbrance,
                                bwt.BudgetExpense			as BudgetExpense,
                                bwt.GenLedgerExpense		as GenLedgerExpense,
                                bwt.ReqTotal				as RequisitionTotal,
                                bwt.InvTotal				as InvoiceTotal,
                                bwt.JTotal					as JTotal

                            FROM 
                                BudgetWithGenLedgerTotals bwt
                        )';
                            EXEC sp_executesql @sql;
                            END"

                ' Requisition totals count only detail lines whose status is not 'D' under
                ' req_info headers with status 'O' or 'H'. Invoice totals add INVC_amt_paid for
                ' status 'O' or 'S', and type 'J' rows form JTotal. The final grouping is by
                ' budget key, code, year and the three BUDG_INFO amounts, so all accounts without
                ' a budget fall into one null-key row per fiscal year. Because the preceding drop
                ' removed the function, this guarded create runs on every call that gets this far.
                da.ExecuteCommand(cmd)


                ' INFORMATION_SCHEMA.ROUTINES holds one row per routine per schema, so this query
                ' finds sp_ClosePayrollHourlyNegatives1.2 in any schema.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_ClosePayrollHourlyNegatives1.2'"
                ' The matching rows come back to the client, and Visual Basic decides whether to
                ' issue the drop. Unlike the IF EXISTS steps above, the test and the action are
                ' two separate round trips.
                Dim dt = da.GetDataTable(cmd)
                ' Drops only when exactly one row matched. A name present in two schemas gives a
                ' count of 2 and is left in place, and a missing name gives 0, so nothing is sent.
                If dt.Rows.Count = 1 Then
                    ' The DROP names dbo, so the matched routine is removed only if it lives in
                    ' dbo. If it lives elsewhere the statement fails, and the Catch skips every
                    ' later step.
                    cmd = "DROP PROCEDURE [dbo].[sp_ClosePayrollHourlyNegatives1.2]"
                    ' After this step only the 1.3 hourly procedure below remains among the names
                    ' this method installs.
                    da.ExecuteCommand(cmd)
                End If


                ' Looks for the 1.3 hourly procedure; its absence is what triggers the create
                ' below.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_ClosePayrollHourlyNegatives1.3'"

                ' Reuses dt from the previous check. Each assignment replaces the earlier table,
                ' so row counts never mix between steps.
                dt = da.GetDataTable(cmd)
                ' Created only when no row matches, so an existing 1.3 is never replaced. A change
                ' to this procedure's text needs a new number in the name plus a drop of 1.3, as
                ' is done for 1.1 and 1.2.
                If dt.Rows.Count = 0 Then

                    ' Sent as its own batch with CREATE PROCEDURE first, so unlike the functions
                    ' it needs no sp_executesql wrapper. For @selFY the procedure sums payroll
                    ' ('PR') ledger rows per account and encumbrance number, subtracts the 'E' sum
                    ' from the 'N' sum, and keeps only negative groups. The number must belong to
                    ' a pyrl_auth row of that year's payroll groups whose PRAT_cont_or_hour is not
                    ' 'C' and whose account dmv2_number equals the fund. It must also be negative
                    ' in AccountsPayableReport when grouped by formatted account string.
                    cmd = "create PROCEDURE [dbo].[sp_ClosePayrollHourlyNegatives1.3] @selFY decimal(5)
                            AS
                            BEGIN
                                SET NOCOUNT ON;
                                DECLARE @i INT,             -- iterator
                                        @rowCount INT,      --–row counter
                                        @acctkey INT,       --–looping value
                                        @Amount decimal(13, 2),
                                        @PO varchar(5),
                                        @descr varchar(255),
                                        @fund varchar(2),
                                        @fiscalYear decimal(5),
                                        @paye_autoinc_key int,
                                        @poDetailKey int,
                                        @poVendNum int,
                                        @EmployeeKey int,
                                        @ErrorMessage varchar(2000),
                                        @ErrorSeverity tinyint,
                                        @ErrorState tinyint --create temp table to store result set to loop through
                                CREATE TABLE #tempClosePOTable
                                (
                                    ID INT IDENTITY(1, 1),
                                    acctkey INT,
                                    Amount decimal(13, 2),
                                    PO varchar(5),
                                    descr varchar(255),
                                    fund varchar(2),
                                    fiscalYear decimal(5),
                                    poDetailKey int,
                                    poVendNum int,
                                    paye_autoinc_key int
                                );
                                With AccountsPayableReport
                                as (select isnull(
                                           (
                                               select vend_name
                                               from purc_info,
                                                    vend_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and vend_info.VEND_id_num = purc_info.VEND_id_num
                                                     and poty_id_num <> 2
                                           ),
                                           ''
                                                 ) as vend_name,
                                           (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                            + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                            + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                           ) as formattedAccountString,
                                           sum(GLTR_net_amount) as encAmt,
                                           0 as netAmt,
                                           convert(int, GLTR_EncNum) as gltr_encnum,
                                           GLTR_Fund,
                                           GLTR_GEN_Code,
                                           isnull(
                                           (
                                               select appo_date
                                               from purc_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and poty_id_num <> 2
                                           ),
                                           GLTR_date
                                                 ) as appo_date,
                                           ACTR_id_num
                                    FROM Genl_Trans,
                                         Acct_Trans,
                                         vend_info vi
                                    WHERE GLTR_Acct_key = ACTR_autoinc_key
                                          AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                          and GLTR_Type = 'N'
                                          AND GLTR_Fisyr = @selFY
                                          and acct_trans.ACTR_year = gltr_fisyr
                                          and gltr_gen_code = 'PR'
                                    group by GLTR_EncNum,
                                             ACTR_id_num,
                                             GLTR_Fisyr,
                                             GLTR_Fund,
                                             GLTR_date,
                                             GLTR_GEN_Code,
                                             Acct_Trans.DMV1_Number,
                                             Acct_Trans.DMV2_Number,
                                             Acct_Trans.DMV3_Number,
                                             Acct_Trans.DMV4_Number,
                                             Acct_Trans.DMV5_Number,
                                             Acct_Trans.DMV6_Number,
                                             Acct_Trans.DMV7_Number,
                                             Acct_Trans.DMV8_Number,
                                             Acct_Trans.DMV9_Number
                                    union all
                                    select isnull(
                                           (
                                               select vend_name
                                               from purc_info,
                                                    vend_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and vend_info.VEND_id_num = purc_info.VEND_id_num
                                                     and poty_id_num <> 2
                                           ),
                                           ''
                                                 ) as vend_name,
                                           (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                            + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                            + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                           ) as formattedAccountString,
                                           0 as encAmt,
                                           sum(GLTR_net_amount) as netAmt,
                                           convert(int, GLTR_EncNum) as gltr_encnum,
                                           GLTR_Fund,
                                           GLTR_GEN_Code,
                                           isnull(
                                           (
                                               select appo_date
                                               from purc_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and poty_id_num <> 2
                                           ),
                                           GLTR_date
                                                 ) as appo_date,
                                           ACTR_id_num
                                    FROM Genl_Trans,
                                         Acct_Trans,
                                         vend_info vi
                                    WHERE GLTR_Acct_key = ACTR_autoinc_key
                                          AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                          AND GLTR_Type = 'E'
                                          AND GLTR_Fisyr = @selFY
                                          and acct_trans.ACTR_year = gltr_fisyr
                                          and gltr_gen_code = 'PR'
                                    group by GLTR_EncNum,
                                             ACTR_id_num,
                                             GLTR_Fisyr,
                                             GLTR_Fund,
                                             GLTR_GEN_Code,
                                             GLTR_date,
                                             Acct_Trans.DMV1_Number,
                                             Acct_Trans.DMV2_Number,
                                             Acct_Trans.DMV3_Number,
                                             Acct_Trans.DMV4_Number,
                                             Acct_Trans.DMV5_Number,
                                             Acct_Trans.DMV6_Number,
                                             Acct_Trans.DMV7_Number,
                                             Acct_Trans.DMV8_Number,
                                             Acct_Trans.DMV9_Number
                                   ),
                                     closePO
                                AS (SELECT gltr_type,
                                           gltr_acct_key,
                                           sum(gltr_net_amount) AS EncAmount,
                                           0 AS ExpAmount,
                                           Vend_id_Num,
                                           cast(GLTR_EncNum AS integer) AS GltrEncNum,
                                           GLTR_fund,
                                           gltr_fisyr,paye_autoinc_key
                                    FROM genl_trans g
                                    WHERE gltr_fisyr = @selFY
                                          AND gltr_type <> 'J'
                                          AND GLTR_TYPE = 'N'
                                          AND GLTR_GEN_CODE = 'PR'
                                    GROUP BY gltr_acct_key,
                                             gltr_type,
                                             Vend_id_Num,
                                             cast(GLTR_EncNum AS integer),
                                             GLTR_fund,
                                             gltr_fisyr, paye_autoinc_key
                                    UNION ALL
                                    SELECT gltr_type,
                                           gltr_acct_key,
                                           0 AS EncAmt,
                                           sum(gltr_net_amount) AS ExpAmount,
                                           Vend_id_Num,
                                           cast(GLTR_EncNum AS integer) AS GltrEncNum,
                                           GLTR_fund,
                                           gltr_fisyr, paye_autoinc_key
                                    FROM genl_trans
                                    WHERE gltr_fisyr = @selFY
                                          AND gltr_type <> 'J'
                                          AND GLTR_TYPE = 'E'
                                          AND GLTR_GEN_CODE = 'PR'
                                    GROUP BY gltr_acct_key,
                                             gltr_type,
                                             Vend_id_Num,
                                             cast(GLTR_EncNum AS integer),
                                             GLTR_fund,
                                             gltr_fisyr,paye_autoinc_key
                                   ) --insert result set to tamp table instead of cursor --insert result set to tamp table instead of cursor
                                INSERT INTO #tempClosePOTable
                                (
                                    acctkey,
                                    Amount,
                                    PO,
                                    descr,
                                    fund,
                                    fiscalYear,
                                    poDetailKey,
                                    poVendNum,
                                    Paye_autoinc_key
                                )
                                SELECT gltr_acct_key AS acctKey,
                                       (sum(encamount) - sum(expamount)) * -1 AS Amount,
                                       gltrencnum AS PO,
                                       (
                                           select top 1
                                               gltr_descr
                                           from genl_trans
                                           where GLTR_acct_key = closePO.GLTR_acct_key
                                                 and GLTR_encnum = ClosePO.GltrEncNum
                                                 and GLTR_fisyr = closePO.GLTR_fisyr
                                       ) AS descr,
                                       gltr_fund AS fund,
                                       gltr_fisyr AS fiscalYear,
                                       isnull(
                                       (
                                           SELECT top 1
                                               PODT_autoinc_key
                                           FROM Purc_detl
                                           WHERE PODT_status = 'O'
                                                 AND PODT_acct_key = gltr_acct_key
                                                 AND APPO_autoinc_key IN (
                                                                             SELECT APPO_autoinc_key
                                                                             FROM PURC_INFO
                                                                             WHERE cast(APPO_encnum AS integer) = gltrencnum
                                                                                   AND APPO_fisyr = gltr_fisyr
                                                                                   AND APPO_fund = gltr_fund
                                                                         )
                                       ),
                                       0
                                             ) AS poDetailKey,
                                       isnull(
                                       (
                                           SELECT top 1
                                               VEND_ID_num
                                           FROM genl_trans
                                           WHERE gltr_fund = closePO.GLTR_fund
                                                 AND GLTR_fisyr = closePO.GLTR_fisyr
                                                 AND gltr_encnum = closePO.GltrEncNum
                                                 AND gltR_type = 'N'
                                       ),
                                       0
                                             ) AS poVendNum, paye_autoinc_key
                                FROM closePO
                                where closePo.GltrEncNum in (
                                                                select prat_encnum
                                                                from pyrl_auth,
                                                                     acct_trans a
                                                                where pyrl_auth.PRGP_autoinc_key in (
                                                                                                        select PRGP_autoinc_key
                                                                                                        from pyrl_grps
                                                                                                        where pyrl_grps.PRGP_Fiscal_Year = closepo.GLTR_fisyr
                                                                                                    )
                                                                      and PRAT_cont_or_hour <> 'C'
                                                                      and prat_encnum <> 0
                                                                      and a.actr_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                                      and actr_year = closePO.gltr_fisyr
                                                                      and a.dmv2_number = gltr_fund
                                                                group by PRAT_encnum
                                                            )
                                      and cast(closePo.GltrEncNum AS integer)in (
                                                                                    select gltr_encnum
                                                                                    from AccountsPayableReport ap1
                                                                                    where GLTR_encnum <> 0
                                                                                    group by gltr_encnum,
                                                                                             formattedAccountString
                                                                                    having (sum(encAmt) - sum(NetAmt)) < 0
                                                                                )
                                GROUP BY gltr_acct_key,
                                         gltrencnum,
                                         GLTR_fund,
                                         gltr_fisyr, paye_autoinc_key
                                HAVING (sum(encamount) - sum(expamount)) < 0
                                ORDER BY poDetailKey -- set counter to 1
                                SET @i = 1 --count number of rows
                                SET @rowCount = SCOPE_IDENTITY()
                                CREATE CLUSTERED INDEX idx_tmp
                                ON #tempClosePOTable (ID)
                                WITH FILLFACTOR = 100 --LOOP UNTIL RECORDS ARE AVAILABLE.
                                WHILE @i <= @rowCount
                                BEGIN --BEGIN TRY
                                    SELECT @acctkey = acctkey,
                                           @Amount = Amount,
                                           @PO = PO,
                                           @descr = descr,
                                           @fund = fund,
                                           @fiscalYear = fiscalYear,
                                           @poDetailKey = poDetailKey,
                                           @poVendNum = poVendNum,
                                           @paye_autoinc_key = paye_autoinc_key
                                    FROM #tempClosePOTable
                                    WHERE ID = @i

                                    if @Amount > 0
                                    begin
                                        IF isnull(
                                           (
                                               SELECT top 1
                                                   appo_autoinc_key
                                               FROM purc_info
                                               WHERE appo_fisyr = @selFY
                                                     AND appo_fund = @fund
                                                     AND APPO_encnum = @PO
                                           ),
                                           0
                                                 ) = 0
                                        begin
                                            INSERT INTO purc_info
                                            (
                                                SYSI_id_num,
                                                APPO_fisyr,
                                                appo_fund,
                                                appo_encnum,
                                                appo_status,
                                                POTY_id_num,
                                                VEND_id_num,
                                                appo_date,
                                                APPO_gendesc,
                                                ORIG_code,
                                                PRAT_autoinc_key,
                                                appo_pr_type,
                                                APPO_PR_ACTR_AUTOINC_KEY
                                            )
                                            VALUES
                                            (
                                                (
                                                    SELECT sysi_id_num FROM sys_info
                                                ),
                                                @selFY,
                                                @fund,
                                                @PO,
                                                'O',
                                                '1',
                                                @poVendNum,
                                                coalesce(
                                                (
                                                    SELECT top 1
                                                        gltr_date
                                                    FROM genl_trans
                                                    WHERE gltr_fisyr = @selFY
                                                          AND gltr_fund = @fund
                                                          AND gltr_encnum = @PO
                                                ), getdate()),
                                                'Payroll Encumbrance',
                                                'PR',
                                                (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth
                                                    WHERE prat_encnum = @PO
                                                          AND EMPL_autoinc_key =
                                                          (
                                                              select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                          )
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                ),
                                                1,
                                                @acctkey
                                            )
                                            INSERT INTO pyrl_auth_detl
                                            (
                                                PRAT_AUTOINC_KEY,
                                                EMPL_AUTOINC_KEY,
                                                APPO_AUTOINC_KEY,
                                                ACTR_AUTOINC_KEY,
                                                PRDT_NUM_OF_PERIODS,
                                                PRDT_CUR_PERIOD,
                                                PRDT_ANNUAL_AMT
                                            )
                                            VALUES
                                            (
                                                (
                                                    SELECT prat_autoinc_key
                                                    FROM purc_info
                                                    WHERE appo_encnum = @PO
                                                          AND APPO_fisyr = @selFY
                                                          AND appo_fund = @fund
                                                ),
                                                (
                                                    select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                ),
                                                (
                                                    SELECT top 1
                                                        appo_autoinc_key
                                                    FROM purc_info
                                                    WHERE appo_fisyr = @selFY
                                                          AND appo_fund = @fund
                                                          AND APPO_encnum = @PO
                                                ),
                                                (
                                                    SELECT actr_autoinc_key
                                                    FROM pyrl_auth
                                                    WHERE PRAT_autoinc_key =
                                                    (
                                                        SELECT prat_autoinc_key
                                                        FROM purc_info
                                                        WHERE appo_encnum = @PO
                                                              AND APPO_fisyr = @fiscalYear
                                                              AND appo_fund = @fund
                                                    )
                                                ),
                                                (
                                                    SELECT prat_num_months
                                                    FROM pyrl_auth
                                                    WHERE PRAT_autoinc_key =
                                                    (
                                                        SELECT prat_autoinc_key
                                                        FROM purc_info
                                                        WHERE appo_encnum = @PO
                                                              AND APPO_fisyr = @selFY
                                                              AND appo_fund = @fund
                                                    )
                                                ),
                                                0,
                                                (
                                                    SELECT PRAT_yearly_amt
                                                    FROM pyrl_auth
                                                    WHERE PRAT_autoinc_key =
                                                    (
                                                        SELECT prat_autoinc_key
                                                        FROM purc_info
                                                        WHERE appo_encnum = @PO
                                                              AND APPO_fisyr = @fiscalYear
                                                              AND appo_fund = @fund
                                                    )
                                                )
                                            ) --Update Purc detail or insert
                                        end
                                        IF @poDetailKey = 0
                                        BEGIN
                                            INSERT INTO Purc_detl
                                            (
                                                PODT_totalp,
                                                APPO_autoinc_key,
                                                PODT_status,
                                                podt_descr,
                                                PODT_acct_key,
                                                PODT_unitp,
                                                podt_qty,
                                                PODT_sequence,
                                                prat_autoinc_key,
                                                empl_autoinc_key,
                                                PAYE_AUTOINC_KEY
                                            )
                                            VALUES
                                            (   @Amount,
                                                (
                                                    SELECT top 1
                                                        appo_autoinc_key
                                                    FROM purc_info
                                                    WHERE appo_fisyr = @fiscalYear
                                                          AND appo_fund = @fund
                                                          AND APPO_encnum = @PO
                                                ),
                                                'O',
                                                @descr,
                                                @acctkey,
                                                0,
                                                0,
                                                1,
                                                (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth
                                                    WHERE prat_encnum = @PO
                                                          AND EMPL_autoinc_key =
                                                          (
                                                              select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                          )
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                ),
                                                (
                                                    select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                ),
                                                @paye_autoinc_key
                                            )
                                            SET @poDetailKey = SCOPE_IDENTITY()
                                        END
                                        ELSE
                                            UPDATE purc_detl
                                            SET podt_totalp = podt_totalp + @amount,
                                                prat_autoinc_key =
                                                (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth,
                                                         acct_trans a
                                                    WHERE prat_encnum = @PO
                                                          and a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                          and a.DMV2_number = @fund
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                ),
                                                EMPL_AUTOINC_KEY =
                                                (
                                                    SELECT top 1
                                                        EMPL_autoinc_key
                                                    FROM pyrl_auth,
                                                         acct_trans a
                                                    WHERE prat_encnum = @PO
                                                          and a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                          and a.DMV2_number = @fund
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                )
                                            WHERE PODT_autoinc_key = @poDetailKey --Insert into general trans
                                        INSERT INTO GENL_TRANS
                                        (
                                            SYSI_ID_num,
                                            VEND_ID_NUM,
                                            gltr_type,
                                            gltr_date,
                                            GLTR_encnum,
                                            GLTR_net_amount,
                                            GLTR_gen_code,
                                            GLTR_void_YN,
                                            GLTR_remark1,
                                            gltr_descr,
                                            GLTR_visible_YN,
                                            GLTR_acct_key,
                                            gltr_fund,
                                            gltr_fisyr,
                                            PODT_Autoinc_Key,
                                            paye_autoinc_key,
                                            gltr_code,
                                            prat_autoinc_key,
                                            gltr_fin_period
                                        )
                                        VALUES
                                        (
                                            (
                                                SELECT sysi_id_num FROM sys_info
                                            ),
                                            @poVendNum,
                                            'N',
                                            isnull(
                                            (
                                                select top 1
                                                    gltr_date
                                                from genl_trans
                                                where gltr_fisyr = @fiscalyear
                                                      and gltr_encnum = @PO
                                                      and gltr_type = 'N'
                                                order by gltr_date desc
                                            ),
                                            isnull(
                                            (
                                                select top 1
                                                    gltr_date
                                                from genl_trans
                                                where gltr_fisyr = @fiscalyear
                                                      and gltr_encnum = @PO
                                                      and gltr_type = 'E'
                                                order by gltr_date desc
                                            ),
                                            0
                                                  )
                                                  ),
                                            @PO,
                                            @Amount,
                                            'PR',
                                            0,
                                            'Auth-ClosePO',
                                            isnull(@descr, (select top 1
                                               gltr_descr
                                           from genl_trans
                                           where GLTR_acct_key = @acctkey
                                                 and GLTR_encnum = @PO
                                                 and GLTR_fisyr = @fiscalYear)),
                                            -1,
                                            @acctkey,
                                            @fund,
                                            @fiscalYear,
                                            @poDetailKey,
                                            isnull(nullif(@paye_autoinc_key,0), (select top 1
                                               paye_autoinc_key
                                           from genl_trans
                                           where GLTR_acct_key = @acctkey
                                                 and GLTR_encnum = @PO
                                                 and GLTR_fisyr = @fiscalYear and paye_autoinc_key <> 0)),
                                            '2',
                                            (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth,
                                                         acct_trans a
                                                    WHERE prat_encnum = @PO
                                                          and a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                          and a.DMV2_number = @fund
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                              ),
                                              1
                                        ) --Update Budget
                                        UPDATE budg_info
                                        SET budg_encamt = BUDG_encamt + @Amount
                                        WHERE BUDG_autoinc_key in (
                                                                      SELECT BUDG_autoinc_key FROM acct_trans WHERE ACTR_autoinc_key = @acctkey
                                                                  )
                                    end
                                    SET @i = @i + 1 --–-- incremental
                                END

                                DROP TABLE #tempClosePOTable
                            END"

                    ' Example: 'N' rows total 1000 and 'E' rows 1200, so 1000 - 1200 = -200 passes
                    ' HAVING and Amount is stored as 200. The loop creates a purc_info header and
                    ' pyrl_auth_detl row if no header exists, then adds 200 to the open purc_detl
                    ' line or inserts one. It then writes a type 'N' GENL_TRANS row of 200 and
                    ' raises budg_encamt by 200, so 'N' reaches 1200 and the group nets to zero.
                    ' SCOPE_IDENTITY after the ordered temp insert gives the last ID, equal to the
                    ' row count. With no rows it is null and the loop never runs.
                    da.ExecuteCommand(cmd)

                End If

                ' The same existence test, for the contract close procedure.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_ClosePayrollContractNegatives1.0'"

                ' Replaces dt with the result of the contract lookup.
                dt = da.GetDataTable(cmd)
                ' Created only when absent; like hourly 1.3, an existing copy is never refreshed
                ' from this text.
                If dt.Rows.Count = 0 Then

                    ' Identical to sp_ClosePayrollHourlyNegatives1.3 except that the pyrl_auth
                    ' filter requires PRAT_cont_or_hour = 'C' instead of anything other than 'C'.
                    ' A pyrl_auth row whose flag is null satisfies neither comparison, so neither
                    ' procedure processes its numbers. A number tied to rows of both kinds passes
                    ' both filters. Any change to the shared selection or posting logic has to be
                    ' made in both strings, under new names for each.
                    cmd = "create PROCEDURE [dbo].[sp_ClosePayrollContractNegatives1.0] @selFY decimal(5)
                            AS
                            BEGIN
                                SET NOCOUNT ON;
                                DECLARE @i INT,             -- iterator
                                        @rowCount INT,      --–row counter
                                        @acctkey INT,       --–looping value
                                        @Amount decimal(13, 2),
                                        @PO varchar(5),
                                        @descr varchar(255),
                                        @fund varchar(2),
                                        @fiscalYear decimal(5),
                                        @paye_autoinc_key int,
                                        @poDetailKey int,
                                        @poVendNum int,
                                        @EmployeeKey int,
                                        @ErrorMessage varchar(2000),
                                        @ErrorSeverity tinyint,
                                        @ErrorState tinyint --create temp table to store result set to loop through
                                CREATE TABLE #tempClosePOTable
                                (
                                    ID INT IDENTITY(1, 1),
                                    acctkey INT,
                                    Amount decimal(13, 2),
                                    PO varchar(5),
                                    descr varchar(255),
                                    fund varchar(2),
                                    fiscalYear decimal(5),
                                    poDetailKey int,
                                    poVendNum int,
                                    paye_autoinc_key int
                                );
                                With AccountsPayableReport
                                as (select isnull(
                                           (
                                               select vend_name
                                               from purc_info,
                                                    vend_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and vend_info.VEND_id_num = purc_info.VEND_id_num
                                                     and poty_id_num <> 2
                                           ),
                                           ''
                                                 ) as vend_name,
                                           (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                            + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                            + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                           ) as formattedAccountString,
                                           sum(GLTR_net_amount) as encAmt,
                                           0 as netAmt,
                                           convert(int, GLTR_EncNum) as gltr_encnum,
                                           GLTR_Fund,
                                           GLTR_GEN_Code,
                                           isnull(
                                           (
                                               select appo_date
                                               from purc_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and poty_id_num <> 2
                                           ),
                                           GLTR_date
                                                 ) as appo_date,
                                           ACTR_id_num
                                    FROM Genl_Trans,
                                         Acct_Trans,
                                         vend_info vi
                                    WHERE GLTR_Acct_key = ACTR_autoinc_key
                                          AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                          and GLTR_Type = 'N'
                                          AND GLTR_Fisyr = @selFY
                                          and acct_trans.ACTR_year = gltr_fisyr
                                          and gltr_gen_code = 'PR'
                                    group by GLTR_EncNum,
                                             ACTR_id_num,
                                             GLTR_Fisyr,
                                             GLTR_Fund,
                                             GLTR_date,
                                             GLTR_GEN_Code,
                                             Acct_Trans.DMV1_Number,
                                             Acct_Trans.DMV2_Number,
                                             Acct_Trans.DMV3_Number,
                                             Acct_Trans.DMV4_Number,
                                             Acct_Trans.DMV5_Number,
                                             Acct_Trans.DMV6_Number,
                                             Acct_Trans.DMV7_Number,
                                             Acct_Trans.DMV8_Number,
                                             Acct_Trans.DMV9_Number
                                    union all
                                    select isnull(
                                           (
                                               select vend_name
                                               from purc_info,
                                                    vend_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and vend_info.VEND_id_num = purc_info.VEND_id_num
                                                     and poty_id_num <> 2
                                           ),
                                           ''
                                                 ) as vend_name,
                                           (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                            + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                            + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                           ) as formattedAccountString,
                                           0 as encAmt,
                                           sum(GLTR_net_amount) as netAmt,
                                           convert(int, GLTR_EncNum) as gltr_encnum,
                                           GLTR_Fund,
                                           GLTR_GEN_Code,
                                           isnull(
                                           (
                                               select appo_date
                                               from purc_info
                                               where appo_fund = genl_trans.GLTR_fund
                                                     and APPO_fisyr = genl_trans.GLTR_fisyr
                                                     and APPO_encnum = genl_trans.GLTR_encnum
                                                     and poty_id_num <> 2
                                           ),
                                           GLTR_date
                                                 ) as appo_date,
                                           ACTR_id_num
                                    FROM Genl_Trans,
                                         Acct_Trans,
                                         vend_info vi
                                    WHERE GLTR_Acct_key = ACTR_autoinc_key
                                          AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                          AND GLTR_Type = 'E'
                                          AND GLTR_Fisyr = @selFY
                                          and acct_trans.ACTR_year = gltr_fisyr
                                          and gltr_gen_code = 'PR'
                                    group by GLTR_EncNum,
                                             ACTR_id_num,
                                             GLTR_Fisyr,
                                             GLTR_Fund,
                                             GLTR_GEN_Code,
                                             GLTR_date,
                                             Acct_Trans.DMV1_Number,
                                             Acct_Trans.DMV2_Number,
                                             Acct_Trans.DMV3_Number,
                                             Acct_Trans.DMV4_Number,
                                             Acct_Trans.DMV5_Number,
                                             Acct_Trans.DMV6_Number,
                                             Acct_Trans.DMV7_Number,
                                             Acct_Trans.DMV8_Number,
                                             Acct_Trans.DMV9_Number
                                   ),
                                     closePO
                                AS (SELECT gltr_type,
                                           gltr_acct_key,
                                           sum(gltr_net_amount) AS EncAmount,
                                           0 AS ExpAmount,
                                           Vend_id_Num,
                                           cast(GLTR_EncNum AS integer) AS GltrEncNum,
                                           GLTR_fund,
                                           gltr_fisyr,paye_autoinc_key
                                    FROM genl_trans g
                                    WHERE gltr_fisyr = @selFY
                                          AND gltr_type <> 'J'
                                          AND GLTR_TYPE = 'N'
                                          AND GLTR_GEN_CODE = 'PR'
                                    GROUP BY gltr_acct_key,
                                             gltr_type,
                                             Vend_id_Num,
                                             cast(GLTR_EncNum AS integer),
                                             GLTR_fund,
                                             gltr_fisyr, paye_autoinc_key
                                    UNION ALL
                                    SELECT gltr_type,
                                           gltr_acct_key,
                                           0 AS EncAmt,
                                           sum(gltr_net_amount) AS ExpAmount,
                                           Vend_id_Num,
                                           cast(GLTR_EncNum AS integer) AS GltrEncNum,
                                           GLTR_fund,
                                           gltr_fisyr, paye_autoinc_key
                                    FROM genl_trans
                                    WHERE gltr_fisyr = @selFY
                                          AND gltr_type <> 'J'
                                          AND GLTR_TYPE = 'E'
                                          AND GLTR_GEN_CODE = 'PR'
                                    GROUP BY gltr_acct_key,
                                             gltr_type,
                                             Vend_id_Num,
                                             cast(GLTR_EncNum AS integer),
                                             GLTR_fund,
                                             gltr_fisyr,paye_autoinc_key
                                   ) --insert result set to tamp table instead of cursor --insert result set to tamp table instead of cursor
                                INSERT INTO #tempClosePOTable
                                (
                                    acctkey,
                                    Amount,
                                    PO,
                                    descr,
                                    fund,
                                    fiscalYear,
                                    poDetailKey,
                                    poVendNum,
                                    Paye_autoinc_key
                                )
                                SELECT gltr_acct_key AS acctKey,
                                       (sum(encamount) - sum(expamount)) * -1 AS Amount,
                                       gltrencnum AS PO,
                                       (
                                           select top 1
                                               gltr_descr
                                           from genl_trans
                                           where GLTR_acct_key = closePO.GLTR_acct_key
                                                 and GLTR_encnum = ClosePO.GltrEncNum
                                                 and GLTR_fisyr = closePO.GLTR_fisyr
                                       ) AS descr,
                                       gltr_fund AS fund,
                                       gltr_fisyr AS fiscalYear,
                                       isnull(
                                       (
                                           SELECT top 1
                                               PODT_autoinc_key
                                           FROM Purc_detl
                                           WHERE PODT_status = 'O'
                                                 AND PODT_acct_key = gltr_acct_key
                                                 AND APPO_autoinc_key IN (
                                                                             SELECT APPO_autoinc_key
                                                                             FROM PURC_INFO
                                                                             WHERE cast(APPO_encnum AS integer) = gltrencnum
                                                                                   AND APPO_fisyr = gltr_fisyr
                                                                                   AND APPO_fund = gltr_fund
                                                                         )
                                       ),
                                       0
                                             ) AS poDetailKey,
                                       isnull(
                                       (
                                           SELECT top 1
                                               VEND_ID_num
                                           FROM genl_trans
                                           WHERE gltr_fund = closePO.GLTR_fund
                                                 AND GLTR_fisyr = closePO.GLTR_fisyr
                                                 AND gltr_encnum = closePO.GltrEncNum
                                                 AND gltR_type = 'N'
                                       ),
                                       0
                                             ) AS poVendNum, paye_autoinc_key
                                FROM closePO
                                where closePo.GltrEncNum in (
                                                                select prat_encnum
                                                                from pyrl_auth,
                                                                     acct_trans a
                                                                where pyrl_auth.PRGP_autoinc_key in (
                                                                                                        select PRGP_autoinc_key
                                                                                                        from pyrl_grps
                                                                                                        where pyrl_grps.PRGP_Fiscal_Year = closepo.GLTR_fisyr
                                                                                                    )
                                                                      and PRAT_cont_or_hour = 'C'
                                                                      and prat_encnum <> 0
                                                                      and a.actr_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                                      and actr_year = closePO.gltr_fisyr
                                                                      and a.dmv2_number = gltr_fund
                                                                group by PRAT_encnum
                                                            )
                                      and cast(closePo.GltrEncNum AS integer)in (
                                                                                    select gltr_encnum
                                                                                    from AccountsPayableReport ap1
                                                                                    where GLTR_encnum <> 0
                                                                                    group by gltr_encnum,
                                                                                             formattedAccountString
                                                                                    having (sum(encAmt) - sum(NetAmt)) < 0
                                                                                )
                                GROUP BY gltr_acct_key,
                                         gltrencnum,
                                         GLTR_fund,
                                         gltr_fisyr, paye_autoinc_key
                                HAVING (sum(encamount) - sum(expamount)) < 0
                                ORDER BY poDetailKey -- set counter to 1
                                SET @i = 1 --count number of rows
                                SET @rowCount = SCOPE_IDENTITY()
                                CREATE CLUSTERED INDEX idx_tmp
                                ON #tempClosePOTable (ID)
                                WITH FILLFACTOR = 100 --LOOP UNTIL RECORDS ARE AVAILABLE.
                                WHILE @i <= @rowCount
                                BEGIN --BEGIN TRY
                                    SELECT @acctkey = acctkey,
                                           @Amount = Amount,
                                           @PO = PO,
                                           @descr = descr,
                                           @fund = fund,
                                           @fiscalYear = fiscalYear,
                                           @poDetailKey = poDetailKey,
                                           @poVendNum = poVendNum,
                                           @paye_autoinc_key = paye_autoinc_key
                                    FROM #tempClosePOTable
                                    WHERE ID = @i

                                    if @Amount > 0
                                    begin
                                        IF isnull(
                                           (
                                               SELECT top 1
                                                   appo_autoinc_key
                                               FROM purc_info
                                               WHERE appo_fisyr = @selFY
                                                     AND appo_fund = @fund
                                                     AND APPO_encnum = @PO
                                           ),
                                           0
                                                 ) = 0
                                        begin
                                            INSERT INTO purc_info
                                            (
                                                SYSI_id_num,
                                                APPO_fisyr,
                                                appo_fund,
                                                appo_encnum,
                                                appo_status,
                                                POTY_id_num,
                                                VEND_id_num,
                                                appo_date,
                                                APPO_gendesc,
                                                ORIG_code,
                                                PRAT_autoinc_key,
                                                appo_pr_type,
                                                APPO_PR_ACTR_AUTOINC_KEY
                                            )
                                            VALUES
                                            (
                                                (
                                                    SELECT sysi_id_num FROM sys_info
                                                ),
                                                @selFY,
                                                @fund,
                                                @PO,
                                                'O',
                                                '1',
                                                @poVendNum,
                                                coalesce(
                                                (
                                                    SELECT top 1
                                                        gltr_date
                                                    FROM genl_trans
                                                    WHERE gltr_fisyr = @selFY
                                                          AND gltr_fund = @fund
                                                          AND gltr_encnum = @PO
                                                ), getdate()),
                                                'Payroll Encumbrance',
                                                'PR',
                                                (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth
                                                    WHERE prat_encnum = @PO
                                                          AND EMPL_autoinc_key =
                                                          (
                                                              select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                          )
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                ),
                                                1,
                                                @acctkey
                                            )
                                            INSERT INTO pyrl_auth_detl
                                            (
                                                PRAT_AUTOINC_KEY,
                                                EMPL_AUTOINC_KEY,
                                                APPO_AUTOINC_KEY,
                                                ACTR_AUTOINC_KEY,
                                                PRDT_NUM_OF_PERIODS,
                                                PRDT_CUR_PERIOD,
                                                PRDT_ANNUAL_AMT
                                            )
                                            VALUES
                                            (
                                                (
                                                    SELECT prat_autoinc_key
                                                    FROM purc_info
                                                    WHERE appo_encnum = @PO
                                                          AND APPO_fisyr = @selFY
                                                          AND appo_fund = @fund
                                                ),
                                                (
                                                    select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                ),
                                                (
                                                    SELECT top 1
                                                        appo_autoinc_key
                                                    FROM purc_info
                                                    WHERE appo_fisyr = @selFY
                                                          AND appo_fund = @fund
                                                          AND APPO_encnum = @PO
                                                ),
                                                (
                                                    SELECT actr_autoinc_key
                                                    FROM pyrl_auth
                                                    WHERE PRAT_autoinc_key =
                                                    (
                                                        SELECT prat_autoinc_key
                                                        FROM purc_info
                                                        WHERE appo_encnum = @PO
                                                              AND APPO_fisyr = @fiscalYear
                                                              AND appo_fund = @fund
                                                    )
                                                ),
                                                (
                                                    SELECT prat_num_months
                                                    FROM pyrl_auth
                                                    WHERE PRAT_autoinc_key =
                                                    (
                                                        SELECT prat_autoinc_key
                                                        FROM purc_info
                                                        WHERE appo_encnum = @PO
                                                              AND APPO_fisyr = @selFY
                                                              AND appo_fund = @fund
                                                    )
                                                ),
                                                0,
                                                (
                                                    SELECT PRAT_yearly_amt
                                                    FROM pyrl_auth
                                                    WHERE PRAT_autoinc_key =
                                                    (
                                                        SELECT prat_autoinc_key
                                                        FROM purc_info
                                                        WHERE appo_encnum = @PO
                                                              AND APPO_fisyr = @fiscalYear
                                                              AND appo_fund = @fund
                                                    )
                                                )
                                            ) --Update Purc detail or insert
                                        end
                                        IF @poDetailKey = 0
                                        BEGIN
                                            INSERT INTO Purc_detl
                                            (
                                                PODT_totalp,
                                                APPO_autoinc_key,
                                                PODT_status,
                                                podt_descr,
                                                PODT_acct_key,
                                                PODT_unitp,
                                                podt_qty,
                                                PODT_sequence,
                                                prat_autoinc_key,
                                                empl_autoinc_key,
                                                PAYE_AUTOINC_KEY
                                            )
                                            VALUES
                                            (   @Amount,
                                                (
                                                    SELECT top 1
                                                        appo_autoinc_key
                                                    FROM purc_info
                                                    WHERE appo_fisyr = @fiscalYear
                                                          AND appo_fund = @fund
                                                          AND APPO_encnum = @PO
                                                ),
                                                'O',
                                                @descr,
                                                @acctkey,
                                                0,
                                                0,
                                                1,
                                                (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth
                                                    WHERE prat_encnum = @PO
                                                          AND EMPL_autoinc_key =
                                                          (
                                                              select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                          )
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                ),
                                                (
                                                    select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum
                                                ),
                                                @paye_autoinc_key
                                            )
                                            SET @poDetailKey = SCOPE_IDENTITY()
                                        END
                                        ELSE
                                            UPDATE purc_detl
                                            SET podt_totalp = podt_totalp + @amount,
                                                prat_autoinc_key =
                                                (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth,
                                                         acct_trans a
                                                    WHERE prat_encnum = @PO
                                                          and a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                          and a.DMV2_number = @fund
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                ),
                                                EMPL_AUTOINC_KEY =
                                                (
                                                    SELECT top 1
                                                        EMPL_autoinc_key
                                                    FROM pyrl_auth,
                                                         acct_trans a
                                                    WHERE prat_encnum = @PO
                                                          and a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                          and a.DMV2_number = @fund
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                )
                                            WHERE PODT_autoinc_key = @poDetailKey --Insert into general trans
                                        INSERT INTO GENL_TRANS
                                        (
                                            SYSI_ID_num,
                                            VEND_ID_NUM,
                                            gltr_type,
                                            gltr_date,
                                            GLTR_encnum,
                                            GLTR_net_amount,
                                            GLTR_gen_code,
                                            GLTR_void_YN,
                                            GLTR_remark1,
                                            gltr_descr,
                                            GLTR_visible_YN,
                                            GLTR_acct_key,
                                            gltr_fund,
                                            gltr_fisyr,
                                            PODT_Autoinc_Key,
                                            paye_autoinc_key,
                                            gltr_code,
                                            prat_autoinc_key,
                                            gltr_fin_period
                                        )
                                        VALUES
                                        (
                                            (
                                                SELECT sysi_id_num FROM sys_info
                                            ),
                                            @poVendNum,
                                            'N',
                                            isnull(
                                            (
                                                select top 1
                                                    gltr_date
                                                from genl_trans
                                                where gltr_fisyr = @fiscalyear
                                                      and gltr_encnum = @PO
                                                      and gltr_type = 'N'
                                                order by gltr_date desc
                                            ),
                                            isnull(
                                            (
                                                select top 1
                                                    gltr_date
                                                from genl_trans
                                                where gltr_fisyr = @fiscalyear
                                                      and gltr_encnum = @PO
                                                      and gltr_type = 'E'
                                                order by gltr_date desc
                                            ),
                                            0
                                                  )
                                                  ),
                                            @PO,
                                            @Amount,
                                            'PR',
                                            0,
                                            'Auth-ClosePO',
                                            isnull(@descr, (select top 1
                                               gltr_descr
                                           from genl_trans
                                           where GLTR_acct_key = @acctkey
                                                 and GLTR_encnum = @PO
                                                 and GLTR_fisyr = @fiscalYear)),
                                            -1,
                                            @acctkey,
                                            @fund,
                                            @fiscalYear,
                                            @poDetailKey,
                                            isnull(nullif(@paye_autoinc_key,0), (select top 1
                                               paye_autoinc_key
                                           from genl_trans
                                           where GLTR_acct_key = @acctkey
                                                 and GLTR_encnum = @PO
                                                 and GLTR_fisyr = @fiscalYear and paye_autoinc_key <> 0)),
                                            '2',
                                            (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth,
                                                         acct_trans a
                                                    WHERE prat_encnum = @PO
                                                          and a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key
                                                          and a.DMV2_number = @fund
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                              ),
                                              1
                                        ) --Update Budget
                                        UPDATE budg_info
                                        SET budg_encamt = BUDG_encamt + @Amount
                                        WHERE BUDG_autoinc_key in (
                                                                      SELECT BUDG_autoinc_key FROM acct_trans WHERE ACTR_autoinc_key = @acctkey
                                                                  )
                                    end
                                    SET @i = @i + 1 --–-- incremental
                                END

                                DROP TABLE #tempClosePOTable
                            END"

                    ' A failure here is handled like any other step: the RollAP, refresh and later
                    ' objects are not created on this run.
                    da.ExecuteCommand(cmd)

                End If


                ' Drops sp_RollAP_1.0.0 so that the older name no longer exists once the 1.0.1
                ' procedure below is in place.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RollAP_1.0.0'"
                dt = da.GetDataTable(cmd)
                ' Exactly one match triggers the drop; zero or several matches leave the name
                ' alone.
                If dt.Rows.Count = 1 Then
                    ' The brackets keep the dotted name as a single identifier.
                    cmd = "DROP PROCEDURE [dbo].[sp_RollAP_1.0.0]"
                    da.ExecuteCommand(cmd)
                End If
                ' Looks for sp_RollAP_1.0.1, which is created below only if missing.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RollAP_1.0.1'"
                dt = da.GetDataTable(cmd)
                ' Created only when absent; an existing 1.0.1 keeps its current body.
                If dt.Rows.Count = 0 Then
                    ' Inside one transaction, sp_RollAP_1.0.1 sets both restriction years on
                    ' Ap_Info and copies Acct_Dims and Acct_Info to @selFYTo. ACCT_next_encnum,
                    ' ACCT_next_warnum and ACCT_next_jenum restart at fixed values, and dimension
                    ' values 2 to 12 are copied with the new year. Dimension 1 is rebuilt:
                    ' right(@selFYTo, 1) takes the last digit, so 2025 gives DMV1_number '5' and
                    ' description 'YEAR 2025'. Budget codes are copied only when BUDG_id_num
                    ' equals the concatenation of their twelve dimension numbers, with the first
                    ' character replaced by that digit, so '4101' becomes '5101'.
                    cmd = "create Procedure [dbo].[sp_RollAP_1.0.1]
                                @selFYFrom decimal(5),
                                @selFYTo decimal(5),
                                @DoSiteFix int,
                                @NewSite int,
                                @response varchar(512) OUTPUT
                            AS
                            BEGIN
                                SET NOCOUNT ON; --declare variables here
                                DECLARE @ErrorMessage varchar(2000),
                                        @ErrorSeverity tinyint,
                                        @ErrorState tinyint,
                                        @TopBudgKey int
                                begin try
                                    BEGIN TRANSACTION
                                    --Restrict PO/Req access by default for new AP year
                                    UPDATE Ap_Info
                                    SET apin_req_restrict_fisyr = @selFYTo,
                                        apin_po_restrict_fisyr = @selFYTo

                                    --Roll ACCT_DIMS Table
                                    INSERT INTO Acct_Dims
                                    (
                                        SYSI_ID_num,
                                        ADIM_col_number,
                                        ADIM_varname,
                                        ADIM_name,
                                        ADIM_abrev,
                                        ADIM_size,
                                        ADIM_sort_order,
                                        ADIM_used_YN,
                                        ADIM_bused_YN,
                                        ADIM_acct_type,
                                        ADIM_Year
                                    )
                                    SELECT SYSI_ID_num,
                                           ADIM_col_number,
                                           ADIM_varname,
                                           ADIM_name,
                                           ADIM_abrev,
                                           ADIM_size,
                                           ADIM_sort_order,
                                           ADIM_used_YN,
                                           ADIM_bused_YN,
                                           ADIM_acct_type,
                                           @selFYTo as NextYear
                                    FROM Acct_Dims
                                    WHERE ADIM_Year = @selFYFrom
                                    print 'Roll acct_dims success'
                                    --Roll Acct_Info 
                                    insert into Acct_Info
                                    (
                                        SYSI_ID_num,
                                        ACCT_year,
                                        ACID_id_number,
                                        BANK_autoinc_key,
                                        ACCT_next_encnum,
                                        ACCT_next_warnum,
                                        ACCT_next_jenum,
                                        ACCT_tot_approp,
                                        ACCT_tot_encumb,
                                        ACCT_tot_expend,
                                        ACCT_tot_estimated,
                                        ACCT_cash_bbal,
                                        ACCT_inv_bbal
                                    )
                                    SELECT SYSI_ID_num,
                                           @selFYTo as NextYear,
                                           ACID_id_number,
                                           BANK_autoinc_key,
                                           1,
                                           70001,
                                           0,
                                           ACCT_tot_approp,
                                           ACCT_tot_encumb,
                                           ACCT_tot_expend,
                                           ACCT_tot_estimated,
                                           ACCT_cash_bbal,
                                           ACCT_inv_bbal
                                    FROM Acct_Info
                                    WHERE acct_year = @selFYFrom
                                    print 'Roll acct Info success'
                                    --Roll Dim1 Vals	 
                                    Insert into Dim1_Vals
                                    (
                                        DMV1_rev_exp,
                                        DMV1_year,
                                        DMV1_number,
                                        DMV1_descr,
                                        DMV1_type,
                                        DMV1_invalid_YN,
                                        DMV1_federal_YN,
                                        DMV1_omit_YN,
                                        DMV1_fed_salonly,
                                        DMV1_non_standard_YN,
                                        DMV1_Last_User
                                    )
                                    SELECT DMV1_rev_exp,
                                           @selFYTo,
                                           right(@selFYTo, 1),
                                           'YEAR ' + convert(varchar, @selFYTo),
                                           DMV1_type,
                                           DMV1_invalid_YN,
                                           DMV1_federal_YN,
                                           DMV1_omit_YN,
                                           DMV1_fed_salonly,
                                           DMV1_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim1_Vals
                                    Where Dmv1_year = @selFYFrom
                                    print 'Roll dim1vals success'
                                    --Roll Dim2 Vals
                                    insert into Dim2_Vals
                                    (
                                        DMV2_rev_exp,
                                        dmv2_year,
                                        DMV2_number,
                                        DMV2_descr,
                                        DMV2_type,
                                        DMV2_invalid_YN,
                                        DMV2_federal_YN,
                                        DMV2_omit_YN,
                                        DMV2_fed_salonly,
                                        DMV2_non_standard_YN,
                                        DMV2_Last_User
                                    )
                                    SELECT DMV2_rev_exp,
                                           @selFYTo,
                                           DMV2_number,
                                           DMV2_descr,
                                           DMV2_type,
                                           DMV2_invalid_YN,
                                           DMV2_federal_YN,
                                           DMV2_omit_YN,
                                           DMV2_fed_salonly,
                                           DMV2_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim2_Vals
                                    Where Dmv2_year = @selFYFrom
                                    print 'Roll dim2vals success'
                                    --Roll Dim3 Vals
                                    insert into Dim3_Vals
                                    (
                                        DMV3_rev_exp,
                                        DMV3_year,
                                        DMV3_number,
                                        DMV3_descr,
                                        DMV3_type,
                                        DMV3_invalid_YN,
                                        DMV3_federal_YN,
                                        DMV3_omit_YN,
                                        DMV3_bdg_indcst_amt,
                                        DMV3_rpt_indcst_amt,
                                        DMV3_fed_salonly,
                                        DMV3_non_standard_YN,
                                        DMV3_Last_User
                                    )
                                    SELECT DMV3_rev_exp,
                                           @selFYTo,
                                           DMV3_number,
                                           DMV3_descr,
                                           DMV3_type,
                                           DMV3_invalid_YN,
                                           DMV3_federal_YN,
                                           DMV3_omit_YN,
                                           DMV3_bdg_indcst_amt,
                                           DMV3_rpt_indcst_amt,
                                           DMV3_fed_salonly,
                                           DMV3_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim3_Vals
                                    Where Dmv3_year = @selFYFrom
                                    print 'Roll dim3vals success'
                                    --Roll Dim4 Vals
                                    insert into Dim4_Vals
                                    (
                                        DMV4_rev_exp,
                                        DMV4_year,
                                        DMV4_number,
                                        DMV4_descr,
                                        DMV4_type,
                                        DMV4_invalid_YN,
                                        DMV4_federal_YN,
                                        DMV4_omit_YN,
                                        DMV4_fed_salonly,
                                        DMV4_non_standard_YN,
                                        DMV4_Last_User
                                    )
                                    SELECT DMV4_rev_exp,
                                           @selFYTo,
                                           DMV4_number,
                                           DMV4_descr,
                                           DMV4_type,
                                           DMV4_invalid_YN,
                                           DMV4_federal_YN,
                                           DMV4_omit_YN,
                                           DMV4_fed_salonly,
                                           DMV4_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim4_Vals
                                    Where Dmv4_year = @selFYFrom
                                    print 'Roll dim4vals success'
                                    --Roll Dim5 Vals
                                    insert into Dim5_Vals
                                    (
                                        DMV5_rev_exp,
                                        DMV5_year,
                                        DMV5_number,
                                        DMV5_descr,
                                        DMV5_type,
                                        DMV5_invalid_YN,
                                        DMV5_federal_YN,
                                        DMV5_omit_YN,
                                        DMV5_Cert_YN,
                                        DMV5_non_standard_YN,
                                        DMV5_Last_User
                                    )
                                    SELECT DMV5_rev_exp,
                                           @selFYTo,
                                           DMV5_number,
                                           DMV5_descr,
                                           DMV5_type,
                                           DMV5_invalid_YN,
                                           DMV5_federal_YN,
                                           DMV5_omit_YN,
                                           DMV5_Cert_YN,
                                           DMV5_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim5_Vals
                                    Where Dmv5_year = @selFYFrom
                                    print 'Roll di5vals success'
                                    --Roll Dim6 Vals
                                    insert into Dim6_Vals
                                    (
                                        DMV6_rev_exp,
                                        DMV6_year,
                                        DMV6_number,
                                        DMV6_descr,
                                        DMV6_type,
                                        DMV6_invalid_YN,
                                        DMV6_federal_YN,
                                        DMV6_omit_YN,
                                        DMV6_fed_salonly,
                                        DMV6_non_standard_Yn,
                                        DMV6_Last_User
                                    )
                                    SELECT DMV6_rev_exp,
                                           @selFYTo,
                                           DMV6_number,
                                           DMV6_descr,
                                           DMV6_type,
                                           DMV6_invalid_YN,
                                           DMV6_federal_YN,
                                           DMV6_omit_YN,
                                           DMV6_fed_salonly,
                                           DMV6_non_standard_YN,
                                           'RollOver' as lu
                                    FROM Dim6_Vals
                                    Where Dmv6_year = @selFYFrom
                                    print 'Roll dim6vals success'
                                    --Roll Dim7 Vals
                                    insert into Dim7_vals
                                    (
                                        DMV7_rev_exp,
                                        DMV7_year,
                                        DMV7_number,
                                        DMV7_descr,
                                        DMV7_type,
                                        DMV7_invalid_YN,
                                        DMV7_federal_YN,
                                        DMV7_omit_YN,
                                        DMV7_fed_salonly,
                                        DMV7_non_standard_YN,
                                        DMV7_Last_User
                                    )
                                    SELECT DMV7_rev_exp,
                                           @selFYTo,
                                           DMV7_number,
                                           DMV7_descr,
                                           DMV7_type,
                                           DMV7_invalid_YN,
                                           DMV7_federal_YN,
                                           DMV7_omit_YN,
                                           DMV7_fed_salonly,
                                           DMV7_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim7_Vals
                                    Where Dmv7_year = @selFYFrom
                                    print 'Roll dim7vals success'
                                    --Roll Dim8 Vals
                                    insert into Dim8_vals
                                    (
                                        dmv8_rev_exp,
                                        dmv8_year,
                                        dmv8_number,
                                        dmv8_descr,
                                        dmv8_type,
                                        dmv8_invalid_YN,
                                        dmv8_federal_YN,
                                        dmv8_omit_YN,
                                        dmv8_fed_salonly,
                                        dmv8_non_standard_YN,
                                        DMV8_Last_User
                                    )
                                    SELECT dmv8_rev_exp,
                                           @selFYTo,
                                           dmv8_number,
                                           dmv8_descr,
                                           dmv8_type,
                                           dmv8_invalid_YN,
                                           dmv8_federal_YN,
                                           dmv8_omit_YN,
                                           dmv8_fed_salonly,
                                           dmv8_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim8_Vals
                                    Where Dmv8_year = @selFYFrom
                                    print 'Roll dim8vals success'
                                    --Roll Dim9 Vals
                                    insert into Dim9_vals
                                    (
                                        dmv9_rev_exp,
                                        dmv9_year,
                                        dmv9_number,
                                        dmv9_descr,
                                        dmv9_type,
                                        dmv9_invalid_YN,
                                        dmv9_federal_YN,
                                        dmv9_omit_YN,
                                        dmv9_fed_salonly,
                                        dmv9_non_standard_YN,
                                        DMV9_Last_User
                                    )
                                    SELECT dmv9_rev_exp,
                                           @selFYTo,
                                           dmv9_number,
                                           dmv9_descr,
                                           dmv9_type,
                                           dmv9_invalid_YN,
                                           dmv9_federal_YN,
                                           dmv9_omit_YN,
                                           dmv9_fed_salonly,
                                           dmv9_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim9_Vals
                                    Where Dmv9_year = @selFYFrom
                                    print 'Roll dim9vals success'
                                    --Roll Dim10 Vals 
                                    insert into Dim10_vals
                                    (
                                        dmv10_rev_exp,
                                        dmv10_year,
                                        dmv10_number,
                                        dmv10_descr,
                                        dmv10_type,
                                        dmv10_invalid_YN,
                                        dmv10_federal_YN,
                                        dmv10_omit_YN,
                                        dmv10_fed_salonly,
                                        dmv10_non_standard_YN,
                                        DMV10_Last_User
                                    )
                                    SELECT dmv10_rev_exp,
                                           @selFYTo,
                                           dmv10_number,
                                           dmv10_descr,
                                           dmv10_type,
                                           dmv10_invalid_YN,
                                           dmv10_federal_YN,
                                           dmv10_omit_YN,
                                           dmv10_fed_salonly,
                                           dmv10_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim10_Vals
                                    Where Dmv10_year = @selFYFrom
                                    print 'Roll dim10vals success'
                                    --Roll Dim11 Vals
                                    insert into Dim11_vals
                                    (
                                        dmv11_rev_exp,
                                        dmv11_year,
                                        dmv11_number,
                                        dmv11_descr,
                                        dmv11_type,
                                        dmv11_invalid_YN,
                                        dmv11_federal_YN,
                                        dmv11_omit_YN,
                                        dmv11_fed_salonly,
                                        dmv11_non_standard_YN,
                                        DMV11_Last_User
                                    )
                                    SELECT dmv11_rev_exp,
                                           @selFYTo,
                                           dmv11_number,
                                           dmv11_descr,
                                           dmv11_type,
                                           dmv11_invalid_YN,
                                           dmv11_federal_YN,
                                           dmv11_omit_YN,
                                           dmv11_fed_salonly,
                                           dmv11_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim11_Vals
                                    Where Dmv11_year = @selFYFrom
                                    print 'Roll dim11vals success'
                                    --Roll Dim12 Vals
                                    insert into Dim12_vals
                                    (
                                        dmv12_rev_exp,
                                        dmv12_year,
                                        dmv12_number,
                                        dmv12_descr,
                                        dmv12_type,
                                        dmv12_invalid_YN,
                                        dmv12_federal_YN,
                                        dmv12_omit_YN,
                                        dmv12_fed_salonly,
                                        dmv12_non_standard_YN,
                                        DMV12_Last_User
                                    )
                                    SELECT dmv12_rev_exp,
                                           @selFYTo,
                                           dmv12_number,
                                           dmv12_descr,
                                           dmv12_type,
                                           dmv12_invalid_YN,
                                           dmv12_federal_YN,
                                           dmv12_omit_YN,
                                           dmv12_fed_salonly,
                                           dmv12_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim12_Vals
                                    Where Dmv12_year = @selFYFrom
                                    print 'Roll dim12vals success'
                                    set @TopBudgKey = isnull(
                                                      (
                                                          select max(budg_autoinc_key) from budg_info
                                                      ),
                                                      0
                                                            )
                                    print 'Retrieved top budget key'
                                    --Budg Codes rollover
                                    insert into Budg_Info
                                    (
                                        SYSI_ID_num,
                                        budg_year,
                                        BUDG_id_num,
                                        DMV1_number,
                                        DMV2_number,
                                        DMV3_number,
                                        DMV4_number,
                                        DMV5_number,
                                        DMV6_number,
                                        DMV7_number,
                                        DMV8_number,
                                        DMV9_number,
                                        DMV10_number,
                                        DMV11_number,
                                        DMV12_number,
                                        SCLV_code,
                                        PMLV_code,
                                        BUDG_amount,
                                        BUDG_reqamt,
                                        BUDG_encamt,
                                        BUDG_waramt,
                                        BUDG_descr,
                                        BUDG_exc_amt,
                                        BUDG_exc_perc,
                                        BUDG_last_user,
                                        BUDG_Shared
                                    )
                                    SELECT SYSI_ID_num,
                                           @selFYTo,
                                           right(@selFYTo, 1) + Substring(BUDG_id_num, 2, 30),
                                           right(@selFYTo, 1),
                                           DMV2_number,
                                           DMV3_number,
                                           DMV4_number,
                                           DMV5_number,
                                           DMV6_number,
                                           DMV7_number,
                                           DMV8_number,
                                           DMV9_number,
                                           DMV10_number,
                                           DMV11_number,
                                           DMV12_number,
                                           SCLV_code,
                                           PMLV_code,
                                           BUDG_amount,
                                           '0',
                                           '0',
                                           '0',
                                           BUDG_descr,
                                           BUDG_exc_amt,
                                           BUDG_exc_perc,
                                           'RollOver' as LU,
                                           BUDG_Shared
                                    FROM Budg_Info
                                    WHERE budg_year = @selFYFrom
                                          and BUDG_id_num = isnull(convert(varchar, DMV1_number), '') + isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '')
                                    order by BUDG_id_num;
                                    print 'Budget code rollover success'

                                    --Create Temp Table
                                    CREATE TABLE #tempBudgTable
                                    (
                                        ID INT IDENTITY(1, 1),
                                        DMV1_number varchar(10),
                                        DMV2_number varchar(10),
                                        DMV3_number varchar(10),
                                        DMV4_number varchar(10),
                                        DMV5_number varchar(10),
                                        DMV6_number varchar(10),
                                        DMV7_number varchar(10),
                                        DMV8_number varchar(10),
                                        DMV9_number varchar(10),
                                        DMV10_number varchar(10),
                                        DMV11_number varchar(10),
                                        DMV12_number varchar(10)
                                    );

                                    insert into #tempBudgTable
                                    (
                                        DMV1_number,
                                        DMV2_number,
                                        DMV3_number,
                                        DMV4_number,
                                        DMV5_number,
                                        DMV6_number,
                                        DMV7_number,
                                        DMV8_number,
                                        DMV9_number,
                                        DMV10_number,
                                        DMV11_number,
                                        DMV12_number
                                    )
                                    SELECT right(@selFYTo, 1),
                                           isnull(DMV2_number, ''),
                                           isnull(DMV3_number, ''),
                                           isnull(DMV4_number, ''),
                                           isnull(DMV5_number, ''),
                                           isnull(DMV6_number, ''),
                                           isnull(DMV7_number, ''),
                                           isnull(DMV8_number, ''),
                                           isnull(DMV9_number, ''),
                                           isnull(DMV10_number, ''),
                                           isnull(DMV11_number, ''),
                                           isnull(DMV12_number, '')
                                    FROM Budg_Info
                                    WHERE budg_year = @selFYFrom
                                          and BUDG_id_num = isnull(convert(varchar, DMV1_number), '') + isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '')
                                    order by BUDG_id_num;
                                    print 'Budget code temp table insert success'
                                    CREATE CLUSTERED INDEX idx_tmp
                                    ON #tempBudgTable (ID)
                                    WITH FILLFACTOR = 100

                                    if @DoSiteFix = 1
                                    begin
                                        --Roll Accounts
                                        insert into acct_trans
                                        (
                                            SYSI_ID_num,
                                            BUDG_autoinc_key,
                                            actr_type,
                                            actr_year,
                                            ACTR_id_num,
                                            dmv1_number,
                                            DMV2_number,
                                            DMV3_number,
                                            DMV4_number,
                                            DMV5_number,
                                            DMV6_number,
                                            DMV7_number,
                                            DMV8_number,
                                            DMV9_number,
                                            DMV10_number,
                                            DMV11_number,
                                            DMV12_number,
                                            ACTR_acct_name,
                                            ACTR_datetime,
                                            ACTR_last_user,
                                            ACTR_est_rev_amt,
                                            ACTR_Archived
                                        )
                                        SELECT SYSI_ID_num,
                                               isnull(
                                               (
                                                   select @TopBudgKey + ID
                                                   from #tempBudgTable
                                                   where #tempBudgTable.dmv1_number = right(@selFYTo, 1)
                                                         and #tempBudgTable.dmv2_number = acct_trans.DMV2_number
                                                         and #tempBudgTable.dmv3_number = case
                                                                                              when #tempBudgTable.dmv3_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV3_number
                                                                                          end
                                                         and #tempBudgTable.dmv4_number = case
                                                                                              when #tempBudgTable.DMV4_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV4_number
                                                                                          end
                                                         and #tempBudgTable.dmv5_number = case
                                                                                              when #tempBudgTable.dmv5_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV5_number
                                                                                          end
                                                         and #tempBudgTable.dmv6_number = case
                                                                                              when #tempBudgTable.dmv6_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV6_number
                                                                                          end
                                                         and #tempBudgTable.dmv7_number = case
                                                                                              when #tempBudgTable.dmv7_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV7_number
                                                                                          end
                                                         and #tempBudgTable.DMV8_number = case
                                                                                              when #tempBudgTable.dmv8_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV8_number
                                                                                          end
                                                         and #tempBudgTable.dmv9_number = case
                                                                                              when #tempBudgTable.dmv9_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV9_number
                                                                                          end
                                                         and #tempBudgTable.dmv10_number = case
                                                                                               when #tempBudgTable.dmv10_number = '' then
                                                                                                   ''
                                                                                               else
                                                                                                   acct_trans.DMV10_number
                                                                                           end
                                                         and #tempBudgTable.dmv11_number = case
                                                                                               when #tempBudgTable.dmv11_number = '' then
                                                                                                   ''
                                                                                               else
                                                                                                   acct_trans.DMV11_number
                                                                                           end
                                                         and #tempBudgTable.DMV12_number = case
                                                                                               when #tempBudgTable.dmv12_number = '' then
                                                                                                   ''
                                                                                               else
                                                                                                   acct_trans.DMV12_number
                                                                                           end
                                               ),
                                               0
                                                     ),
                                               actr_type,
                                               @selFYTo,
                                               right(@selFYTo, 1) + Substring(ACTR_id_num, 2, 30),
                                               right(@selFYTo, 1),
                                               DMV2_number,
                                               DMV3_number,
                                               DMV4_number,
                                               DMV5_number,
                                               DMV6_number,
                                               DMV7_number,
                                               DMV8_number,
                                               @NewSite,
                                               DMV10_number,
                                               DMV11_number,
                                               DMV12_number,
                                               ACTR_acct_name,
                                               getdate(),
                                               'Rollover',
                                               ACTR_est_rev_amt,
                                               ACTR_Archived
                                        FROM ACCT_TRANS
                                        WHERE ACTR_year = @selFYFrom
                                    end
                                    else
                                    begin
                                        --Roll Accounts
                                        insert into acct_trans
                                        (
                                            SYSI_ID_num,
                                            BUDG_autoinc_key,
                                            actr_type,
                                            actr_year,
                                            ACTR_id_num,
                                            dmv1_number,
                                            DMV2_number,
                                            DMV3_number,
                                            DMV4_number,
                                            DMV5_number,
                                            DMV6_number,
                                            DMV7_number,
                                            DMV8_number,
                                            DMV9_number,
                                            DMV10_number,
                                            DMV11_number,
                                            DMV12_number,
                                            ACTR_acct_name,
                                            ACTR_datetime,
                                            ACTR_last_user,
                                            ACTR_est_rev_amt,
                                            ACTR_Archived
                                        )
                                        SELECT SYSI_ID_num,
                                               isnull(
                                               (
                                                   select @TopBudgKey + ID
                                                   from #tempBudgTable
                                                   where #tempBudgTable.dmv1_number = right(@selFYTo, 1)
                                                         and #tempBudgTable.dmv2_number = acct_trans.DMV2_number
                                                         and #tempBudgTable.dmv3_number = case
                                                                                              when #tempBudgTable.dmv3_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV3_number
                                                                                          end
                                                         and #tempBudgTable.dmv4_number = case
                                                                                              when #tempBudgTable.DMV4_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV4_number
                                                                                          end
                                                         and #tempBudgTable.dmv5_number = case
                                                                                              when #tempBudgTable.dmv5_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV5_number
                                                                                          end
                                                         and #tempBudgTable.dmv6_number = case
                                                                                              when #tempBudgTable.dmv6_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV6_number
                                                                                          end
                                                         and #tempBudgTable.dmv7_number = case
                                                                                              when #tempBudgTable.dmv7_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV7_number
                                                                                          end
                                                         and #tempBudgTable.DMV8_number = case
                                                                                              when #tempBudgTable.dmv8_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV8_number
                                                                                          end
                                                         and #tempBudgTable.dmv9_number = case
                                                                                              when #tempBudgTable.dmv9_number = '' then
                                                                                                  ''
                                                                                              else
                                                                                                  acct_trans.DMV9_number
                                                                                          end
                                                         and #tempBudgTable.dmv10_number = case
                                                                                               when #tempBudgTable.dmv10_number = '' then
                                                                                                   ''
                                                                                               else
                                                                                                   acct_trans.DMV10_number
                                                                                           end
                                                         and #tempBudgTable.dmv11_number = case
                                                                                               when #tempBudgTable.dmv11_number = '' then
                                                                                                   ''
                                                                                               else
                                                                                                   acct_trans.DMV11_number
                                                                                           end
                                                         and #tempBudgTable.DMV12_number = case
                                                                                               when #tempBudgTable.dmv12_number = '' then
                                                                                                   ''
                                                                                               else
                                                                                                   acct_trans.DMV12_number
                                                                                           end
                                               ),
                                               0
                                                     ),
                                               actr_type,
                                               @selFYTo,
                                               right(@selFYTo, 1) + Substring(ACTR_id_num, 2, 30),
                                               right(@selFYTo, 1),
                                               DMV2_number,
                                               DMV3_number,
                                               DMV4_number,
                                               DMV5_number,
                                               DMV6_number,
                                               DMV7_number,
                                               DMV8_number,
                                               DMV9_number,
                                               DMV10_number,
                                               DMV11_number,
                                               DMV12_number,
                                               ACTR_acct_name,
                                               getdate(),
                                               'Rollover',
                                               ACTR_est_rev_amt,
                                               ACTR_Archived
                                        FROM ACCT_TRANS
                                        WHERE ACTR_year = @selFYFrom
                                    end
                                    COMMIT TRANSACTION
                                end try
                                BEGIN CATCH
                                    DECLARE @ErrorNumber INT,
                                            @ErrorLine INT,
                                            @ErrorProc nvarchar(200)
                                    -- Grab error information from SQL functions
                                    SET @ErrorSeverity = ERROR_SEVERITY()
                                    SET @ErrorNumber = ERROR_NUMBER()
                                    SET @ErrorMessage = ERROR_MESSAGE()
                                    SET @ErrorState = ERROR_STATE()
                                    SET @ErrorLine = ERROR_LINE()
                                    SET @ErrorProc = ERROR_PROCEDURE()
                                    SET @ErrorMessage
                                        = 'Problem.' + CHAR(13) + 'SQL Server Error Message is: ' + CAST(@ErrorNumber AS VARCHAR(10))
                                          + ' in procedure: ' + @ErrorProc + ' Line: ' + CAST(@ErrorLine AS VARCHAR(10)) + ' Error text: '
                                          + @ErrorMessage
                                    -- Not all errors generate an error state, to set to 1 if it's zero
                                    IF @ErrorState = 0
                                        SET @ErrorState = 1
                                    -- If the error renders the transaction as uncommittable or we have open transactions, we may want to rollback
                                    IF @@TRANCOUNT > 0
                                    BEGIN
                                        ROLLBACK TRANSACTION
                                        PRINT 'Trasaction rolled back'
                                    END
                                    SET @response = ERROR_MESSAGE()
                                    RAISERROR(@ErrorMessage, @ErrorSeverity, @ErrorState, @ErrorNumber)
                                END CATCH
                            END"

                    ' @TopBudgKey holds the highest budget key before the copy, and #tempBudgTable
                    ' repeats the copied codes in the same order. @TopBudgKey + ID is taken as
                    ' each new budget key, which holds only if the identity continues right after
                    ' that maximum. An account links to the temp row whose non-empty dimensions
                    ' equal its own; an empty one matches anything. No match gives 0, and two
                    ' matches fail the whole roll. Only @DoSiteFix = 1 replaces DMV9_number with
                    ' @NewSite. On error the transaction rolls back, @response gets the message
                    ' and RAISERROR passes it to the caller.
                    da.ExecuteCommand(cmd)

                End If

                'Refresh codes in new year that are in old year but not the new year for payroll codes only 
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RefreshPRCodesPriorToRollover_1.0.0'"
                ' Looks up the payroll refresh procedure by name; no other name for it is dropped.
                dt = da.GetDataTable(cmd)
                ' Created only when absent.
                If dt.Rows.Count = 0 Then
                    ' sp_RefreshPRCodesPriorToRollover_1.0.0 fills gaps in a target year rather
                    ' than copying it: each dimension 2 to 12 gets only the @selFYFrom numbers
                    ' missing from @selFYTo, so a second run adds no dimension values. A budget
                    ' code qualifies only if all of the following hold: its dmv5_number is between
                    ' 100 and 299, and it belongs to an account that a pyrl_auth row references in
                    ' the same year. Its id must also equal its dimension concatenation, and its
                    ' dimensions 2 to 12 must not yet be present in the target year. New ids take
                    ' the target year's last digit as their first character.
                    cmd = "create Procedure [dbo].[sp_RefreshPRCodesPriorToRollover_1.0.0]
                                @selFYFrom decimal(5),
                                @selFYTo decimal(5),
                                @response varchar(512) OUTPUT
                            AS
                            BEGIN
                                SET NOCOUNT ON; --declare variables here
                                DECLARE @ErrorMessage varchar(2000),
                                        @ErrorSeverity tinyint,
                                        @ErrorState tinyint,
                                        @TopBudgKey int
                                begin try
                                    --Roll Dim2 Vals
                                    insert into Dim2_Vals
                                    (
                                        DMV2_rev_exp,
                                        dmv2_year,
                                        DMV2_number,
                                        DMV2_descr,
                                        DMV2_type,
                                        DMV2_invalid_YN,
                                        DMV2_federal_YN,
                                        DMV2_omit_YN,
                                        DMV2_fed_salonly,
                                        DMV2_non_standard_YN,
                                        DMV2_Last_User
                                    )
                                    SELECT DMV2_rev_exp,
                                           @selFYTo,
                                           DMV2_number,
                                           DMV2_descr,
                                           DMV2_type,
                                           DMV2_invalid_YN,
                                           DMV2_federal_YN,
                                           DMV2_omit_YN,
                                           DMV2_fed_salonly,
                                           DMV2_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim2_Vals
                                    Where Dmv2_year = @selFYFrom and DMV2_number not in (select dmv2_number from dim2_vals where dmv2_year = @selFYto)

                                    print 'refresh dim2vals success'
                                    --Roll Dim3 Vals
                                    insert into Dim3_Vals
                                    (
                                        DMV3_rev_exp,
                                        DMV3_year,
                                        DMV3_number,
                                        DMV3_descr,
                                        DMV3_type,
                                        DMV3_invalid_YN,
                                        DMV3_federal_YN,
                                        DMV3_omit_YN,
                                        DMV3_bdg_indcst_amt,
                                        DMV3_rpt_indcst_amt,
                                        DMV3_fed_salonly,
                                        DMV3_non_standard_YN,
                                        DMV3_Last_User
                                    )
                                    SELECT DMV3_rev_exp,
                                           @selFYTo,
                                           DMV3_number,
                                           DMV3_descr,
                                           DMV3_type,
                                           DMV3_invalid_YN,
                                           DMV3_federal_YN,
                                           DMV3_omit_YN,
                                           DMV3_bdg_indcst_amt,
                                           DMV3_rpt_indcst_amt,
                                           DMV3_fed_salonly,
                                           DMV3_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim3_Vals
                                    Where Dmv3_year = @selFYFrom and DMV3_number not in (select dmv3_number from dim3_vals where dmv3_year = @selFYto)
                                    print 'Roll dim3vals success'
                                    --Roll Dim4 Vals
                                    insert into Dim4_Vals
                                    (
                                        DMV4_rev_exp,
                                        DMV4_year,
                                        DMV4_number,
                                        DMV4_descr,
                                        DMV4_type,
                                        DMV4_invalid_YN,
                                        DMV4_federal_YN,
                                        DMV4_omit_YN,
                                        DMV4_fed_salonly,
                                        DMV4_non_standard_YN,
                                        DMV4_Last_User
                                    )
                                    SELECT DMV4_rev_exp,
                                           @selFYTo,
                                           DMV4_number,
                                           DMV4_descr,
                                           DMV4_type,
                                           DMV4_invalid_YN,
                                           DMV4_federal_YN,
                                           DMV4_omit_YN,
                                           DMV4_fed_salonly,
                                           DMV4_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim4_Vals
                                    Where Dmv4_year = @selFYFrom and DMV4_number not in (select dmv4_number from dim4_vals where dmv4_year = @selFYto)
                                    print 'Roll dim4vals success'
                                    --Roll Dim5 Vals
                                    insert into Dim5_Vals
                                    (
                                        DMV5_rev_exp,
                                        DMV5_year,
                                        DMV5_number,
                                        DMV5_descr,
                                        DMV5_type,
                                        DMV5_invalid_YN,
                                        DMV5_federal_YN,
                                        DMV5_omit_YN,
                                        DMV5_Cert_YN,
                                        DMV5_non_standard_YN,
                                        DMV5_Last_User
                                    )
                                    SELECT DMV5_rev_exp,
                                           @selFYTo,
                                           DMV5_number,
                                           DMV5_descr,
                                           DMV5_type,
                                           DMV5_invalid_YN,
                                           DMV5_federal_YN,
                                           DMV5_omit_YN,
                                           DMV5_Cert_YN,
                                           DMV5_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim5_Vals
                                    Where Dmv5_year = @selFYFrom and DMV5_number not in (select dmv5_number from dim5_vals where dmv5_year = @selFYto)
                                    print 'Roll di5vals success'
                                    --Roll Dim6 Vals
                                    insert into Dim6_Vals
                                    (
                                        DMV6_rev_exp,
                                        DMV6_year,
                                        DMV6_number,
                                        DMV6_descr,
                                        DMV6_type,
                                        DMV6_invalid_YN,
                                        DMV6_federal_YN,
                                        DMV6_omit_YN,
                                        DMV6_fed_salonly,
                                        DMV6_non_standard_Yn,
                                        DMV6_Last_User
                                    )
                                    SELECT DMV6_rev_exp,
                                           @selFYTo,
                                           DMV6_number,
                                           DMV6_descr,
                                           DMV6_type,
                                           DMV6_invalid_YN,
                                           DMV6_federal_YN,
                                           DMV6_omit_YN,
                                           DMV6_fed_salonly,
                                           DMV6_non_standard_YN,
                                           'RollOver' as lu
                                    FROM Dim6_Vals
                                    Where Dmv6_year = @selFYFrom and DMV6_number not in (select dmv6_number from dim6_vals where dmv6_year = @selFYto)
                                    print 'Roll dim6vals success'
                                    --Roll Dim7 Vals
                                    insert into Dim7_vals
                                    (
                                        DMV7_rev_exp,
                                        DMV7_year,
                                        DMV7_number,
                                        DMV7_descr,
                                        DMV7_type,
                                        DMV7_invalid_YN,
                                        DMV7_federal_YN,
                                        DMV7_omit_YN,
                                        DMV7_fed_salonly,
                                        DMV7_non_standard_YN,
                                        DMV7_Last_User
                                    )
                                    SELECT DMV7_rev_exp,
                                           @selFYTo,
                                           DMV7_number,
                                           DMV7_descr,
                                           DMV7_type,
                                           DMV7_invalid_YN,
                                           DMV7_federal_YN,
                                           DMV7_omit_YN,
                                           DMV7_fed_salonly,
                                           DMV7_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim7_Vals
                                    Where Dmv7_year = @selFYFrom and DMV7_number not in (select dmv7_number from dim7_vals where dmv7_year = @selFYto)
                                    print 'Roll dim7vals success'
                                    --Roll Dim8 Vals
                                    insert into Dim8_vals
                                    (
                                        dmv8_rev_exp,
                                        dmv8_year,
                                        dmv8_number,
                                        dmv8_descr,
                                        dmv8_type,
                                        dmv8_invalid_YN,
                                        dmv8_federal_YN,
                                        dmv8_omit_YN,
                                        dmv8_fed_salonly,
                                        dmv8_non_standard_YN,
                                        DMV8_Last_User
                                    )
                                    SELECT dmv8_rev_exp,
                                           @selFYTo,
                                           dmv8_number,
                                           dmv8_descr,
                                           dmv8_type,
                                           dmv8_invalid_YN,
                                           dmv8_federal_YN,
                                           dmv8_omit_YN,
                                           dmv8_fed_salonly,
                                           dmv8_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim8_Vals
                                    Where Dmv8_year = @selFYFrom and DMV8_number not in (select dmv8_number from dim8_vals where dmv8_year = @selFYto)
                                    print 'Roll dim8vals success'
                                    --Roll Dim9 Vals
                                    insert into Dim9_vals
                                    (
                                        dmv9_rev_exp,
                                        dmv9_year,
                                        dmv9_number,
                                        dmv9_descr,
                                        dmv9_type,
                                        dmv9_invalid_YN,
                                        dmv9_federal_YN,
                                        dmv9_omit_YN,
                                        dmv9_fed_salonly,
                                        dmv9_non_standard_YN,
                                        DMV9_Last_User
                                    )
                                    SELECT dmv9_rev_exp,
                                           @selFYTo,
                                           dmv9_number,
                                           dmv9_descr,
                                           dmv9_type,
                                           dmv9_invalid_YN,
                                           dmv9_federal_YN,
                                           dmv9_omit_YN,
                                           dmv9_fed_salonly,
                                           dmv9_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim9_Vals
                                    Where Dmv9_year = @selFYFrom and DMV9_number not in (select dmv9_number from dim9_vals where dmv9_year = @selFYto)
                                    print 'Roll dim9vals success'
                                    --Roll Dim10 Vals 
                                    insert into Dim10_vals
                                    (
                                        dmv10_rev_exp,
                                        dmv10_year,
                                        dmv10_number,
                                        dmv10_descr,
                                        dmv10_type,
                                        dmv10_invalid_YN,
                                        dmv10_federal_YN,
                                        dmv10_omit_YN,
                                        dmv10_fed_salonly,
                                        dmv10_non_standard_YN,
                                        DMV10_Last_User
                                    )
                                    SELECT dmv10_rev_exp,
                                           @selFYTo,
                                           dmv10_number,
                                           dmv10_descr,
                                           dmv10_type,
                                           dmv10_invalid_YN,
                                           dmv10_federal_YN,
                                           dmv10_omit_YN,
                                           dmv10_fed_salonly,
                                           dmv10_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim10_Vals
                                    Where Dmv10_year = @selFYFrom and DMV10_number not in (select dmv10_number from dim10_vals where dmv10_year = @selFYto)
                                    print 'Roll dim10vals success'
                                    --Roll Dim11 Vals
                                    insert into Dim11_vals
                                    (
                                        dmv11_rev_exp,
                                        dmv11_year,
                                        dmv11_number,
                                        dmv11_descr,
                                        dmv11_type,
                                        dmv11_invalid_YN,
                                        dmv11_federal_YN,
                                        dmv11_omit_YN,
                                        dmv11_fed_salonly,
                                        dmv11_non_standard_YN,
                                        DMV11_Last_User
                                    )
                                    SELECT dmv11_rev_exp,
                                           @selFYTo,
                                           dmv11_number,
                                           dmv11_descr,
                                           dmv11_type,
                                           dmv11_invalid_YN,
                                           dmv11_federal_YN,
                                           dmv11_omit_YN,
                                           dmv11_fed_salonly,
                                           dmv11_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim11_Vals
                                    Where Dmv11_year = @selFYFrom and DMV11_number not in (select dmv11_number from dim11_vals where dmv11_year = @selFYto)
                                    print 'Roll dim11vals success'
                                    --Roll Dim12 Vals
                                    insert into Dim12_vals
                                    (
                                        dmv12_rev_exp,
                                        dmv12_year,
                                        dmv12_number,
                                        dmv12_descr,
                                        dmv12_type,
                                        dmv12_invalid_YN,
                                        dmv12_federal_YN,
                                        dmv12_omit_YN,
                                        dmv12_fed_salonly,
                                        dmv12_non_standard_YN,
                                        DMV12_Last_User
                                    )
                                    SELECT dmv12_rev_exp,
                                           @selFYTo,
                                           dmv12_number,
                                           dmv12_descr,
                                           dmv12_type,
                                           dmv12_invalid_YN,
                                           dmv12_federal_YN,
                                           dmv12_omit_YN,
                                           dmv12_fed_salonly,
                                           dmv12_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim12_Vals
                                    Where Dmv12_year = @selFYFrom and DMV12_number not in (select dmv12_number from dim12_vals where dmv12_year = @selFYto)
                                    print 'Roll dim12vals success'

                                    --Budg Codes rollover
                                    insert into Budg_Info
                                    (
                                        SYSI_ID_num,
                                        budg_year,
                                        BUDG_id_num,
                                        DMV1_number,
                                        DMV2_number,
                                        DMV3_number,
                                        DMV4_number,
                                        DMV5_number,
                                        DMV6_number,
                                        DMV7_number,
                                        DMV8_number,
                                        DMV9_number,
                                        DMV10_number,
                                        DMV11_number,
                                        DMV12_number,
                                        SCLV_code,
                                        PMLV_code,
                                        BUDG_amount,
                                        BUDG_reqamt,
                                        BUDG_encamt,
                                        BUDG_waramt,
                                        BUDG_descr,
                                        BUDG_exc_amt,
                                        BUDG_exc_perc,
                                        BUDG_last_user,
                                        BUDG_Shared
                                    )
                                    SELECT SYSI_ID_num,
                                           @selFYTo,
                                           right(@selFYTo, 1) + Substring(BUDG_id_num, 2, 30),
                                           right(@selFYTo, 1),
                                           DMV2_number,
                                           DMV3_number,
                                           DMV4_number,
                                           DMV5_number,
                                           DMV6_number,
                                           DMV7_number,
                                           DMV8_number,
                                           DMV9_number,
                                           DMV10_number,
                                           DMV11_number,
                                           DMV12_number,
                                           SCLV_code,
                                           PMLV_code,
                                           BUDG_amount,
                                           '0',
                                           '0',
                                           '0',
                                           BUDG_descr,
                                           BUDG_exc_amt,
                                           BUDG_exc_perc,
                                           'RollOver' as LU,
                                           BUDG_Shared
                                    FROM Budg_Info
                                    WHERE budg_year = @selFYFrom and dmv5_number between 100 and 299 --Payroll codes only
										  and BUDG_autoinc_key in (select BUDG_autoinc_key from acct_trans where ACTR_autoinc_key in (select a.ACTR_autoinc_key from pyrl_auth, acct_trans a where a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key and a.actr_year = budg_year))
                                          and BUDG_id_num = isnull(convert(varchar, DMV1_number), '') + isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') and isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') not in(select isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') from budg_info where budg_year = @selFYTo)
                                    order by BUDG_id_num;
                                    print 'Budget code refresh success'

                                  

                                        --Roll Accounts
                                        insert into acct_trans
                                        (
                                            SYSI_ID_num,
                                            BUDG_autoinc_key,
                                            actr_type,
                                            actr_year,
                                            ACTR_id_num,
                                            dmv1_number,
                                            DMV2_number,
                                            DMV3_number,
                                            DMV4_number,
                                            DMV5_number,
                                            DMV6_number,
                                            DMV7_number,
                                            DMV8_number,
                                            DMV9_number,
                                            DMV10_number,
                                            DMV11_number,
                                            DMV12_number,
                                            ACTR_acct_name,
                                            ACTR_datetime,
                                            ACTR_last_user,
                                            ACTR_est_rev_amt,
                                            ACTR_Archived
                                        )
                                        SELECT SYSI_ID_num,
                                               (select BUDG_autoinc_key from budg_info where left(ACTR_id_num, len(budg_id_num)) = BUDG_id_num and budg_year = @selFYTo),
                                               actr_type,
                                               @selFYTo,
                                               right(@selFYTo, 1) + Substring(ACTR_id_num, 2, 30),
                                               right(@selFYTo, 1),
                                               DMV2_number,
                                               DMV3_number,
                                               DMV4_number,
                                               DMV5_number,
                                               DMV6_number,
                                               DMV7_number,
                                               DMV8_number,
                                               DMV9_number,
                                               DMV10_number,
                                               DMV11_number,
                                               DMV12_number,
                                               ACTR_acct_name,
                                               getdate(),
                                               'Rollover',
                                               ACTR_est_rev_amt,
                                               ACTR_Archived
                                        FROM ACCT_TRANS
                                        WHERE ACTR_year = @selFYFrom and dmv5_number between 100 and 299 --Payroll codes only
										  and ACTR_autoinc_key in (select a.ACTR_autoinc_key from pyrl_auth, acct_trans a where a.ACTR_autoinc_key = pyrl_auth.ACTR_autoinc_key and a.actr_year = ACCT_TRANS.ACTR_year)
														AND isnull(convert(varchar, DMV2_number), '')  
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') not in(select isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') from ACCT_TRANS where ACTR_YEAR = @selFYTo)


										update a set a.BUDG_autoinc_key = b.BUDG_autoinc_key from acct_trans a, budg_info b
										where left(a.actr_id_num, len(budg_id_num)) = b.BUDG_id_num
										and a.actr_year = @selFYTo and b.budg_year = a.actr_year
										and ACTR_autoinc_key in  (select a.ACTR_autoinc_key from acct_trans a,
										budg_info b where actr_year = @selFYTo and b.budg_year = actr_year and b.BUDG_autoinc_key = a.BUDG_autoinc_key
										and left(actr_id_num, len(budg_id_num)) <> BUDG_id_num)


										update a set a.BUDG_autoinc_key = (select BUDG_autoinc_key from budg_info where left(ACTR_id_num, len(budg_id_num)) = BUDG_id_num and budg_year = @selFYTo)
										from acct_trans a where a.actr_year = @selFYTo and isnull(a.BUDG_autoinc_key, 0) = 0 and ACTR_acct_name <> 'Clearing Account'





                                end try
                                BEGIN CATCH
                                    DECLARE @ErrorNumber INT,
                                            @ErrorLine INT,
                                            @ErrorProc nvarchar(200)
                                    -- Grab error information from SQL functions
                                    SET @ErrorSeverity = ERROR_SEVERITY()
                                    SET @ErrorNumber = ERROR_NUMBER()
                                    SET @ErrorMessage = ERROR_MESSAGE()
                                    SET @ErrorState = ERROR_STATE()
                                    SET @ErrorLine = ERROR_LINE()
                                    SET @ErrorProc = ERROR_PROCEDURE()
                                    SET @ErrorMessage
                                        = 'Problem.' + CHAR(13) + 'SQL Server Error Message is: ' + CAST(@ErrorNumber AS VARCHAR(10))
                                          + ' in procedure: ' + @ErrorProc + ' Line: ' + CAST(@ErrorLine AS VARCHAR(10)) + ' Error text: '
                                          + @ErrorMessage
                                    -- Not all errors generate an error state, to set to 1 if it's zero
                                    IF @ErrorState = 0
                                        SET @ErrorState = 1
                                    SET @response = ERROR_MESSAGE()
                                    RAISERROR(@ErrorMessage, @ErrorSeverity, @ErrorState, @ErrorNumber)
                                END CATCH
                            END"

                    ' Accounts are copied under the same payroll filters when their dimensions 2
                    ' to 12 are not already used in the target year. Each takes the target-year
                    ' budget whose id is a prefix of the new account id, so account '5101200300'
                    ' gets budget '51012' because left('5101200300', 5) = '51012'. If two budgets
                    ' are prefixes, that subquery returns several rows and the statement fails.
                    ' Two updates then relink accounts whose budget id is not a prefix and fill
                    ' missing keys, except on 'Clearing Account' rows. No transaction is opened,
                    ' so statements that finished before an error stay in place.
                    da.ExecuteCommand(cmd)

                End If


                ' Looks up the general refresh procedure by name.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RefreshAP_1.0.0'"
                dt = da.GetDataTable(cmd)
                ' Created only when absent; no other name for it is dropped here.
                If dt.Rows.Count = 0 Then
                    ' sp_RefreshAP_1.0.0 runs the same gap-filling steps as the payroll refresh,
                    ' without the dmv5_number range or the pyrl_auth test. Every budget code and
                    ' every account of @selFYFrom qualifies, provided its dimensions 2 to 12 are
                    ' not already present in @selFYTo. Dimension values are added only where the
                    ' number is missing in the target year. Accounts are attached to budgets by
                    ' the same id-prefix rule, and the same failure applies when two budget ids
                    ' are prefixes of one account id.
                    cmd = "create Procedure [dbo].[sp_RefreshAP_1.0.0]
                                @selFYFrom decimal(5),
                                @selFYTo decimal(5),
                                @response varchar(512) OUTPUT
                            AS
                            BEGIN
                                SET NOCOUNT ON; --declare variables here
                                DECLARE @ErrorMessage varchar(2000),
                                        @ErrorSeverity tinyint,
                                        @ErrorState tinyint,
                                        @TopBudgKey int
                                begin try
                                    --Roll Dim2 Vals
                                    insert into Dim2_Vals
                                    (
                                        DMV2_rev_exp,
                                        dmv2_year,
                                        DMV2_number,
                                        DMV2_descr,
                                        DMV2_type,
                                        DMV2_invalid_YN,
                                        DMV2_federal_YN,
                                        DMV2_omit_YN,
                                        DMV2_fed_salonly,
                                        DMV2_non_standard_YN,
                                        DMV2_Last_User
                                    )
                                    SELECT DMV2_rev_exp,
                                           @selFYTo,
                                           DMV2_number,
                                           DMV2_descr,
                                           DMV2_type,
                                           DMV2_invalid_YN,
                                           DMV2_federal_YN,
                                           DMV2_omit_YN,
                                           DMV2_fed_salonly,
                                           DMV2_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim2_Vals
                                    Where Dmv2_year = @selFYFrom and DMV2_number not in (select dmv2_number from dim2_vals where dmv2_year = @selFYto)

                                    print 'refresh dim2vals success'
                                    --Roll Dim3 Vals
                                    insert into Dim3_Vals
                                    (
                                        DMV3_rev_exp,
                                        DMV3_year,
                                        DMV3_number,
                                        DMV3_descr,
                                        DMV3_type,
                                        DMV3_invalid_YN,
                                        DMV3_federal_YN,
                                        DMV3_omit_YN,
                                        DMV3_bdg_indcst_amt,
                                        DMV3_rpt_indcst_amt,
                                        DMV3_fed_salonly,
                                        DMV3_non_standard_YN,
                                        DMV3_Last_User
                                    )
                                    SELECT DMV3_rev_exp,
                                           @selFYTo,
                                           DMV3_number,
                                           DMV3_descr,
                                           DMV3_type,
                                           DMV3_invalid_YN,
                                           DMV3_federal_YN,
                                           DMV3_omit_YN,
                                           DMV3_bdg_indcst_amt,
                                           DMV3_rpt_indcst_amt,
                                           DMV3_fed_salonly,
                                           DMV3_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim3_Vals
                                    Where Dmv3_year = @selFYFrom and DMV3_number not in (select dmv3_number from dim3_vals where dmv3_year = @selFYto)
                                    print 'Roll dim3vals success'
                                    --Roll Dim4 Vals
                                    insert into Dim4_Vals
                                    (
                                        DMV4_rev_exp,
                                        DMV4_year,
                                        DMV4_number,
                                        DMV4_descr,
                                        DMV4_type,
                                        DMV4_invalid_YN,
                                        DMV4_federal_YN,
                                        DMV4_omit_YN,
                                        DMV4_fed_salonly,
                                        DMV4_non_standard_YN,
                                        DMV4_Last_User
                                    )
                                    SELECT DMV4_rev_exp,
                                           @selFYTo,
                                           DMV4_number,
                                           DMV4_descr,
                                           DMV4_type,
                                           DMV4_invalid_YN,
                                           DMV4_federal_YN,
                                           DMV4_omit_YN,
                                           DMV4_fed_salonly,
                                           DMV4_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim4_Vals
                                    Where Dmv4_year = @selFYFrom and DMV4_number not in (select dmv4_number from dim4_vals where dmv4_year = @selFYto)
                                    print 'Roll dim4vals success'
                                    --Roll Dim5 Vals
                                    insert into Dim5_Vals
                                    (
                                        DMV5_rev_exp,
                                        DMV5_year,
                                        DMV5_number,
                                        DMV5_descr,
                                        DMV5_type,
                                        DMV5_invalid_YN,
                                        DMV5_federal_YN,
                                        DMV5_omit_YN,
                                        DMV5_Cert_YN,
                                        DMV5_non_standard_YN,
                                        DMV5_Last_User
                                    )
                                    SELECT DMV5_rev_exp,
                                           @selFYTo,
                                           DMV5_number,
                                           DMV5_descr,
                                           DMV5_type,
                                           DMV5_invalid_YN,
                                           DMV5_federal_YN,
                                           DMV5_omit_YN,
                                           DMV5_Cert_YN,
                                           DMV5_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim5_Vals
                                    Where Dmv5_year = @selFYFrom and DMV5_number not in (select dmv5_number from dim5_vals where dmv5_year = @selFYto)
                                    print 'Roll di5vals success'
                                    --Roll Dim6 Vals
                                    insert into Dim6_Vals
                                    (
                                        DMV6_rev_exp,
                                        DMV6_year,
                                        DMV6_number,
                                        DMV6_descr,
                                        DMV6_type,
                                        DMV6_invalid_YN,
                                        DMV6_federal_YN,
                                        DMV6_omit_YN,
                                        DMV6_fed_salonly,
                                        DMV6_non_standard_Yn,
                                        DMV6_Last_User
                                    )
                                    SELECT DMV6_rev_exp,
                                           @selFYTo,
                                           DMV6_number,
                                           DMV6_descr,
                                           DMV6_type,
                                           DMV6_invalid_YN,
                                           DMV6_federal_YN,
                                           DMV6_omit_YN,
                                           DMV6_fed_salonly,
                                           DMV6_non_standard_YN,
                                           'RollOver' as lu
                                    FROM Dim6_Vals
                                    Where Dmv6_year = @selFYFrom and DMV6_number not in (select dmv6_number from dim6_vals where dmv6_year = @selFYto)
                                    print 'Roll dim6vals success'
                                    --Roll Dim7 Vals
                                    insert into Dim7_vals
                                    (
                                        DMV7_rev_exp,
                                        DMV7_year,
                                        DMV7_number,
                                        DMV7_descr,
                                        DMV7_type,
                                        DMV7_invalid_YN,
                                        DMV7_federal_YN,
                                        DMV7_omit_YN,
                                        DMV7_fed_salonly,
                                        DMV7_non_standard_YN,
                                        DMV7_Last_User
                                    )
                                    SELECT DMV7_rev_exp,
                                           @selFYTo,
                                           DMV7_number,
                                           DMV7_descr,
                                           DMV7_type,
                                           DMV7_invalid_YN,
                                           DMV7_federal_YN,
                                           DMV7_omit_YN,
                                           DMV7_fed_salonly,
                                           DMV7_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim7_Vals
                                    Where Dmv7_year = @selFYFrom and DMV7_number not in (select dmv7_number from dim7_vals where dmv7_year = @selFYto)
                                    print 'Roll dim7vals success'
                                    --Roll Dim8 Vals
                                    insert into Dim8_vals
                                    (
                                        dmv8_rev_exp,
                                        dmv8_year,
                                        dmv8_number,
                                        dmv8_descr,
                                        dmv8_type,
                                        dmv8_invalid_YN,
                                        dmv8_federal_YN,
                                        dmv8_omit_YN,
                                        dmv8_fed_salonly,
                                        dmv8_non_standard_YN,
                                        DMV8_Last_User
                                    )
                                    SELECT dmv8_rev_exp,
                                           @selFYTo,
                                           dmv8_number,
                                           dmv8_descr,
                                           dmv8_type,
                                           dmv8_invalid_YN,
                                           dmv8_federal_YN,
                                           dmv8_omit_YN,
                                           dmv8_fed_salonly,
                                           dmv8_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim8_Vals
                                    Where Dmv8_year = @selFYFrom and DMV8_number not in (select dmv8_number from dim8_vals where dmv8_year = @selFYto)
                                    print 'Roll dim8vals success'
                                    --Roll Dim9 Vals
                                    insert into Dim9_vals
                                    (
                                        dmv9_rev_exp,
                                        dmv9_year,
                                        dmv9_number,
                                        dmv9_descr,
                                        dmv9_type,
                                        dmv9_invalid_YN,
                                        dmv9_federal_YN,
                                        dmv9_omit_YN,
                                        dmv9_fed_salonly,
                                        dmv9_non_standard_YN,
                                        DMV9_Last_User
                                    )
                                    SELECT dmv9_rev_exp,
                                           @selFYTo,
                                           dmv9_number,
                                           dmv9_descr,
                                           dmv9_type,
                                           dmv9_invalid_YN,
                                           dmv9_federal_YN,
                                           dmv9_omit_YN,
                                           dmv9_fed_salonly,
                                           dmv9_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim9_Vals
                                    Where Dmv9_year = @selFYFrom and DMV9_number not in (select dmv9_number from dim9_vals where dmv9_year = @selFYto)
                                    print 'Roll dim9vals success'
                                    --Roll Dim10 Vals 
                                    insert into Dim10_vals
                                    (
                                        dmv10_rev_exp,
                                        dmv10_year,
                                        dmv10_number,
                                        dmv10_descr,
                                        dmv10_type,
                                        dmv10_invalid_YN,
                                        dmv10_federal_YN,
                                        dmv10_omit_YN,
                                        dmv10_fed_salonly,
                                        dmv10_non_standard_YN,
                                        DMV10_Last_User
                                    )
                                    SELECT dmv10_rev_exp,
                                           @selFYTo,
                                           dmv10_number,
                                           dmv10_descr,
                                           dmv10_type,
                                           dmv10_invalid_YN,
                                           dmv10_federal_YN,
                                           dmv10_omit_YN,
                                           dmv10_fed_salonly,
                                           dmv10_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim10_Vals
                                    Where Dmv10_year = @selFYFrom and DMV10_number not in (select dmv10_number from dim10_vals where dmv10_year = @selFYto)
                                    print 'Roll dim10vals success'
                                    --Roll Dim11 Vals
                                    insert into Dim11_vals
                                    (
                                        dmv11_rev_exp,
                                        dmv11_year,
                                        dmv11_number,
                                        dmv11_descr,
                                        dmv11_type,
                                        dmv11_invalid_YN,
                                        dmv11_federal_YN,
                                        dmv11_omit_YN,
                                        dmv11_fed_salonly,
                                        dmv11_non_standard_YN,
                                        DMV11_Last_User
                                    )
                                    SELECT dmv11_rev_exp,
                                           @selFYTo,
                                           dmv11_number,
                                           dmv11_descr,
                                           dmv11_type,
                                           dmv11_invalid_YN,
                                           dmv11_federal_YN,
                                           dmv11_omit_YN,
                                           dmv11_fed_salonly,
                                           dmv11_non_standard_YN,
                                           'RollOver' as Lu
                                    FROM Dim11_Vals
                                    Where Dmv11_year = @selFYFrom and DMV11_number not in (select dmv11_number from dim11_vals where dmv11_year = @selFYto)
                                    print 'Roll dim11vals success'
                                    --Roll Dim12 Vals
                                    insert into Dim12_vals
                                    (
                                        dmv12_rev_exp,
                                        dmv12_year,
                                        dmv12_number,
                                        dmv12_descr,
                                        dmv12_type,
                                        dmv12_invalid_YN,
                                        dmv12_federal_YN,
                                        dmv12_omit_YN,
                                        dmv12_fed_salonly,
                                        dmv12_non_standard_YN,
                                        DMV12_Last_User
                                    )
                                    SELECT dmv12_rev_exp,
                                           @selFYTo,
                                           dmv12_number,
                                           dmv12_descr,
                                           dmv12_type,
                                           dmv12_invalid_YN,
                                           dmv12_federal_YN,
                                           dmv12_omit_YN,
                                           dmv12_fed_salonly,
                                           dmv12_non_standard_YN,
                                           'RollOver' as LU
                                    FROM Dim12_Vals
                                    Where Dmv12_year = @selFYFrom and DMV12_number not in (select dmv12_number from dim12_vals where dmv12_year = @selFYto)
                                    print 'Roll dim12vals success'

                                    --Budg Codes rollover
                                    insert into Budg_Info
                                    (
                                        SYSI_ID_num,
                                        budg_year,
                                        BUDG_id_num,
                                        DMV1_number,
                                        DMV2_number,
                                        DMV3_number,
                                        DMV4_number,
                                        DMV5_number,
                                        DMV6_number,
                                        DMV7_number,
                                        DMV8_number,
                                        DMV9_number,
                                        DMV10_number,
                                        DMV11_number,
                                        DMV12_number,
                                        SCLV_code,
                                        PMLV_code,
                                        BUDG_amount,
                                        BUDG_reqamt,
                                        BUDG_encamt,
                                        BUDG_waramt,
                                        BUDG_descr,
                                        BUDG_exc_amt,
                                        BUDG_exc_perc,
                                        BUDG_last_user,
                                        BUDG_Shared
                                    )
                                    SELECT SYSI_ID_num,
                                           @selFYTo,
                                           right(@selFYTo, 1) + Substring(BUDG_id_num, 2, 30),
                                           right(@selFYTo, 1),
                                           DMV2_number,
                                           DMV3_number,
                                           DMV4_number,
                                           DMV5_number,
                                           DMV6_number,
                                           DMV7_number,
                                           DMV8_number,
                                           DMV9_number,
                                           DMV10_number,
                                           DMV11_number,
                                           DMV12_number,
                                           SCLV_code,
                                           PMLV_code,
                                           BUDG_amount,
                                           '0',
                                           '0',
                                           '0',
                                           BUDG_descr,
                                           BUDG_exc_amt,
                                           BUDG_exc_perc,
                                           'RollOver' as LU,
                                           BUDG_Shared
                                    FROM Budg_Info
                                    WHERE budg_year = @selFYFrom
                                          and BUDG_id_num = isnull(convert(varchar, DMV1_number), '') + isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') and isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') not in(select isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') from budg_info where budg_year = @selFYTo)
                                    order by BUDG_id_num;
                                    print 'Budget code refresh success'

                                  

                                        --Roll Accounts
                                        insert into acct_trans
                                        (
                                            SYSI_ID_num,
                                            BUDG_autoinc_key,
                                            actr_type,
                                            actr_year,
                                            ACTR_id_num,
                                            dmv1_number,
                                            DMV2_number,
                                            DMV3_number,
                                            DMV4_number,
                                            DMV5_number,
                                            DMV6_number,
                                            DMV7_number,
                                            DMV8_number,
                                            DMV9_number,
                                            DMV10_number,
                                            DMV11_number,
                                            DMV12_number,
                                            ACTR_acct_name,
                                            ACTR_datetime,
                                            ACTR_last_user,
                                            ACTR_est_rev_amt,
                                            ACTR_Archived
                                        )
                                        SELECT SYSI_ID_num,
                                               (select BUDG_autoinc_key from budg_info where left(ACTR_id_num, len(budg_id_num)) = BUDG_id_num and budg_year = @selFYTo),
                                               actr_type,
                                               @selFYTo,
                                               right(@selFYTo, 1) + Substring(ACTR_id_num, 2, 30),
                                               right(@selFYTo, 1),
                                               DMV2_number,
                                               DMV3_number,
                                               DMV4_number,
                                               DMV5_number,
                                               DMV6_number,
                                               DMV7_number,
                                               DMV8_number,
                                               DMV9_number,
                                               DMV10_number,
                                               DMV11_number,
                                               DMV12_number,
                                               ACTR_acct_name,
                                               getdate(),
                                               'Rollover',
                                               ACTR_est_rev_amt,
                                               ACTR_Archived
                                        FROM ACCT_TRANS
                                        WHERE ACTR_year = @selFYFrom AND isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') not in(select isnull(convert(varchar, DMV2_number), '')
                                                            + isnull(convert(varchar, DMV3_number), '') + isnull(convert(varchar, DMV4_number), '')
                                                            + isnull(convert(varchar, DMV5_number), '') + isnull(convert(varchar, DMV6_number), '')
                                                            + isnull(convert(varchar, DMV7_number), '') + isnull(convert(varchar, DMV8_number), '')
                                                            + isnull(convert(varchar, DMV9_number), '')
                                                            + isnull(convert(varchar, DMV10_number), '')
                                                            + isnull(convert(varchar, DMV11_number), '')
                                                            + isnull(convert(varchar, DMV12_number), '') from ACCT_TRANS where ACTR_YEAR = @selFYTo)


                                        update a set a.BUDG_autoinc_key = b.BUDG_autoinc_key from acct_trans a, budg_info b
                                        where left(a.actr_id_num, len(budg_id_num)) = b.BUDG_id_num
                                        and a.actr_year = @selFYTo and b.budg_year = a.actr_year
                                        and ACTR_autoinc_key in  (select a.ACTR_autoinc_key from acct_trans a,
                                        budg_info b where actr_year = @selFYTo and b.budg_year = actr_year and b.BUDG_autoinc_key = a.BUDG_autoinc_key
                                        and left(actr_id_num, len(budg_id_num)) <> BUDG_id_num)


                                        update a set a.BUDG_autoinc_key = (select BUDG_autoinc_key from budg_info where left(ACTR_id_num, len(budg_id_num)) = BUDG_id_num and budg_year = @selFYTo)
                                        from acct_trans a where a.actr_year = @selFYTo and isnull(a.BUDG_autoinc_key, 0) = 0 and ACTR_acct_name <> 'Clearing Account'





                                end try
                                BEGIN CATCH
                                    DECLARE @ErrorNumber INT,
                                            @ErrorLine INT,
                                            @ErrorProc nvarchar(200)
                                    -- Grab error information from SQL functions
                                    SET @ErrorSeverity = ERROR_SEVERITY()
                                    SET @ErrorNumber = ERROR_NUMBER()
                                    SET @ErrorMessage = ERROR_MESSAGE()
                                    SET @ErrorState = ERROR_STATE()
                                    SET @ErrorLine = ERROR_LINE()
                                    SET @ErrorProc = ERROR_PROCEDURE()
                                    SET @ErrorMessage
                                        = 'Problem.' + CHAR(13) + 'SQL Server Error Message is: ' + CAST(@ErrorNumber AS VARCHAR(10))
                                          + ' in procedure: ' + @ErrorProc + ' Line: ' + CAST(@ErrorLine AS VARCHAR(10)) + ' Error text: '
                                          + @ErrorMessage
                                    -- Not all errors generate an error state, to set to 1 if it's zero
                                    IF @ErrorState = 0
                                        SET @ErrorState = 1
                                    SET @response = ERROR_MESSAGE()
                                    RAISERROR(@ErrorMessage, @ErrorSeverity, @ErrorState, @ErrorNumber)
                                END CATCH
                            END"

                    ' As in the payroll refresh, the two closing updates repair budget links in
                    ' the target year. The CATCH reports through @response and RAISERROR without
                    ' any rollback, since no transaction was begun.
                    da.ExecuteCommand(cmd)

                End If

                ' Drops sp_RollUserCodes_1.0.0 before the 1.0.1 procedure is created.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RollUserCodes_1.0.0'"
                dt = da.GetDataTable(cmd)
                ' The drop happens only on exactly one match.
                If dt.Rows.Count = 1 Then
                    cmd = "DROP PROCEDURE [dbo].[sp_RollUserCodes_1.0.0]"
                    da.ExecuteCommand(cmd)
                End If
                ' Looks for sp_RollUserCodes_1.0.1.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RollUserCodes_1.0.1'"
                dt = da.GetDataTable(cmd)
                ' Created only when absent.
                If dt.Rows.Count = 0 Then
                    ' sp_RollUserCodes_1.0.1 carries atsc_keys links forward. For each link on a
                    ' @selFYFrom account, it finds the @selFYTo account whose id equals the source
                    ' id with the first character replaced by the target year's last digit. It
                    ' then inserts a link with the same PASS_autoinc_key and Grp_autoinc_key, so
                    ' rolling '4101' from 2024 to 2025 looks for '5101'. A link is skipped when no
                    ' such account exists (the lookup falls back to 0) or when that PASS key is
                    ' already linked to the target account. A second run therefore adds nothing
                    ' for links the first run copied.
                    cmd = "create Procedure [dbo].[sp_RollUserCodes_1.0.1]
                        @selFYFrom decimal(5)
                      , @selFYTo decimal(5)
                      , @response varchar(512) OUTPUT
                    AS
                    BEGIN
                        SET NOCOUNT ON; --declare variables here
                            DECLARE
                                @ErrorMessage          varchar(2000)
                              , @ErrorSeverity         tinyint
                              , @ErrorState            tinyint
                        begin try
                              BEGIN TRANSACTION


                             insert into atsc_keys (ACTR_autoinc_key ,PASS_autoinc_key,Grp_autoinc_key) 
                             SELECT isnull((select ACTR_autoinc_key from acct_trans a where a.ACTR_year = @selFYTo and
                             a.ACTR_id_num =  right(@selfyto, 1) + substring(acct_trans.actr_id_num,2,30)), 0),
                             ak.PASS_autoinc_key, ak.Grp_autoinc_key
                             FROM atsc_keys ak, acct_trans Where ak.actr_autoinc_key = Acct_Trans.actr_autoinc_key 
                             and ACTR_year = @selFYFrom and isnull((select ACTR_autoinc_key from acct_trans a where a.ACTR_year = @selFYTo and
                             a.ACTR_id_num =  right(@selfyto, 1) + substring(acct_trans.actr_id_num,2,30)),0) <> 0 
                             and (select count(PASS_autoinc_key) from atsc_keys where 
                             PASS_autoinc_key = ak.PASS_autoinc_key 
                             and ACTR_autoinc_key = (select ACTR_autoinc_key from acct_trans a 
                             where a.ACTR_year = @selFYTo and a.ACTR_id_num =  right(@selfyto, 1) + substring(acct_trans.actr_id_num,2,30))) = 0


                              COMMIT TRANSACTION
                        end try
                        BEGIN CATCH
                            DECLARE @ErrorNumber INT
                                  , @ErrorLine   INT
                                  , @ErrorProc   nvarchar(200)
                            -- Grab error information from SQL functions
                            SET @ErrorSeverity = ERROR_SEVERITY()
                            SET @ErrorNumber = ERROR_NUMBER()
                            SET @ErrorMessage = ERROR_MESSAGE()
                            SET @ErrorState = ERROR_STATE()
                            SET @ErrorLine = ERROR_LINE()
                            SET @ErrorProc = ERROR_PROCEDURE()
                            SET @ErrorMessage
                                = 'Problem.' + CHAR(13) + 'SQL Server Error Message is: ' + CAST(@ErrorNumber AS VARCHAR(10))
                                  + ' in procedure: ' + @ErrorProc + ' Line: ' + CAST(@ErrorLine AS VARCHAR(10)) + ' Error text: '
                                  + @ErrorMessage
                            -- Not all errors generate an error state, to set to 1 if it's zero
                            IF @ErrorState = 0
                                SET @ErrorState = 1
                            -- If the error renders the transaction as uncommittable or we have open transactions, we may want to rollback
                            IF @@TRANCOUNT > 0
                            BEGIN
                                ROLLBACK TRANSACTION
                                PRINT 'Trasaction rolled back'
                            END
                            SET @response = ERROR_MESSAGE()
                            RAISERROR(@ErrorMessage, @ErrorSeverity, @ErrorState, @ErrorNumber)
                        END CATCH
                    END"

                    ' The insert runs inside a transaction. On error the CATCH rolls it back, sets
                    ' @response and rethrows through RAISERROR.
                    da.ExecuteCommand(cmd)

                End If

                ' Checks the 1.0.0 name once more after 1.0.1 is in place, and drops it only on a
                ' single match.
                cmd = "SELECT * From INFORMATION_SCHEMA.ROUTINES WHERE Specific_Name = 'sp_RollUserCodes_1.0.0'"
                dt = da.GetDataTable(cmd)
                If dt.Rows.Count = 1 Then
                    cmd = "DROP PROCEDURE [dbo].[sp_RollUserCodes_1.0.0]"
                    da.ExecuteCommand(cmd)
                End If

                ' Drops the unnumbered fn_NegativePayrollPOs when it is listed;
                ' fn_NegativePayrollPOs1.0 below takes its place.
                cmd = "	if exists(Select * from information_schema.routines WHERE Specific_Name = 'fn_NegativePayrollPOs')
                        begin
                        declare @delete NVARCHAR(MAX);
                        set @delete = N'DROP FUNCTION dbo.fn_NegativePayrollPOs'
                        EXEC sp_executesql @delete;    
                        END "

                ' Sent on every run; the IF inside makes it a no-op when the function is absent.
                da.ExecuteCommand(cmd)


                ' This guard reads sys.objects by name, which matches an object of any type in any
                ' schema. Any object already named fn_NegativePayrollPOs1.0 therefore stops the
                ' create.
                cmd = "SELECT * FROM sys.objects WHERE name = 'fn_NegativePayrollPOs1.0'"
                dt = da.GetDataTable(cmd)
                ' Creates the function only when the lookup found no object with that name.
                If dt.Rows.Count = 0 Then
                    ' Returns the @selFY encumbrance numbers whose payroll 'N' sum minus 'E' sum
                    ' is negative for some formatted account string, the same test the close
                    ' procedures apply. The string joins DMV1 to DMV9 with spaces. Under the
                    ' default CONCAT_NULL_YIELDS_NULL setting, a null in any part makes it null,
                    ' so all such rows group together. Example: number 123 has 'N' 500 and 'E' 650
                    ' on one string; 500 - 650 = -150 < 0, so 123 is returned. A number that is
                    ' negative on two strings appears twice, and 0 never appears.
                    cmd = "create FUNCTION [dbo].[fn_NegativePayrollPOs1.0] (@selFY decimal(5))
                        RETURNS TABLE
                        AS
                        RETURN
                        (
                            With AccountsPayableReport
                            as (select isnull((select vend_name from purc_info,vend_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum and vend_info.VEND_id_num = purc_info.VEND_id_num),'') as vend_name
                                     , (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                        + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                        + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                       )                         as formattedAccountString
                                     , sum(GLTR_net_amount)      as encAmt
                                     , 0                         as netAmt
                                     , convert(int, GLTR_EncNum) as gltr_encnum
                                     , GLTR_Fund
                                     , GLTR_GEN_Code
                                     , isnull((select appo_date from purc_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum),'') as appo_date
                                     , ACTR_id_num
                                FROM Genl_Trans
                                   , Acct_Trans
                                   , vend_info vi
                                WHERE GLTR_Acct_key = ACTR_autoinc_key
                                      AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                      and GLTR_Type = 'N'
                                      AND GLTR_Fisyr = @selFY
                                      and acct_trans.ACTR_year = gltr_fisyr
                                      and gltr_gen_code = 'PR'
                                group by GLTR_EncNum
                                       , ACTR_id_num
                                       , GLTR_Fisyr
                                       , GLTR_Fund
                                       , GLTR_GEN_Code
                                       , Acct_Trans.DMV1_Number
                                       , Acct_Trans.DMV2_Number
                                       , Acct_Trans.DMV3_Number
                                       , Acct_Trans.DMV4_Number
                                       , Acct_Trans.DMV5_Number
                                       , Acct_Trans.DMV6_Number
                                       , Acct_Trans.DMV7_Number
                                       , Acct_Trans.DMV8_Number
                                       , Acct_Trans.DMV9_Number
                                union all
                                select isnull((select vend_name from purc_info,vend_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum and vend_info.VEND_id_num = purc_info.VEND_id_num),'') as vend_name
                                     , (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                        + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                        + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                       )                         as formattedAccountString
                                     , 0                         as encAmt
                                     , sum(GLTR_net_amount)      as netAmt
                                     , convert(int, GLTR_EncNum) as gltr_encnum
                                     , GLTR_Fund
                                     , GLTR_GEN_Code
                                     , isnull((select appo_date from purc_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum),'') as appo_date
                                     , ACTR_id_num
                                FROM Genl_Trans
                                   , Acct_Trans
                                   , vend_info vi
                                WHERE GLTR_Acct_key = ACTR_autoinc_key
                                      AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                      AND GLTR_Type = 'E'
                                      AND GLTR_Fisyr = @selFY
                                      and acct_trans.ACTR_year = gltr_fisyr
                                      and gltr_gen_code = 'PR'
                                group by GLTR_EncNum
                                       , ACTR_id_num
                                       , GLTR_Fisyr
                                       , GLTR_Fund
                                       , GLTR_GEN_Code
                                       , Acct_Trans.DMV1_Number
                                       , Acct_Trans.DMV2_Number
                                       , Acct_Trans.DMV3_Number
                                       , Acct_Trans.DMV4_Number
                                       , Acct_Trans.DMV5_Number
                                       , Acct_Trans.DMV6_Number
                                       , Acct_Trans.DMV7_Number
                                       , Acct_Trans.DMV8_Number
                                       , Acct_Trans.DMV9_Number
                               )
                            select gltr_encnum
                            from AccountsPayableReport ap1
                            where GLTR_encnum <> 0
                            group by gltr_encnum
                                   , formattedAccountString
                            having (sum(encAmt) - sum(NetAmt)) < 0)"

                    ' The T-SQL has no IF of its own; the row-count check above is the only guard.
                    da.ExecuteCommand(cmd)


                End If

                ' The blanket function has no number in its name and this method never drops it,
                ' so an existing copy keeps its body.
                cmd = "SELECT * FROM sys.objects WHERE name = 'fn_NegativePayrollBlankets'"
                dt = da.GetDataTable(cmd)
                ' Created only when no object of that name exists.
                If dt.Rows.Count = 0 Then
                    ' fn_NegativePayrollBlankets applies the same negative test, but only to
                    ' numbers that match a purc_info header of the same fund and fiscal year with
                    ' poty_id_num = 2. The vendor name comes from that header's vendor rather than
                    ' from the transaction's. The header join is inner, so numbers without such a
                    ' header never appear. If two such headers share number, fund and year, each
                    ' ledger row is counted once per header.
                    cmd = "create FUNCTION [dbo].fn_NegativePayrollBlankets (@selFY decimal(5))
                        RETURNS TABLE
                        AS
                        RETURN
                        (
                            With AccountsPayableReport
                            as (select vi2.vend_name
                                     , (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                        + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                        + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                       )                         as formattedAccountString
                                     , sum(GLTR_net_amount)      as encAmt
                                     , 0                         as netAmt
                                     , convert(int, GLTR_EncNum) as gltr_encnum
                                     , GLTR_Fund
                                     , GLTR_GEN_Code
                                     , appo_date
                                     , ACTR_id_num
                                FROM Genl_Trans
                                   , Acct_Trans
                                   , purc_info
                                   , vend_info vi
                                   , vend_info vi2
                                WHERE GLTR_Acct_key = ACTR_autoinc_key
                                      AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                      AND purc_info.appo_encnum = convert(int, genl_trans.gltr_encnum)
                                      and GLTR_Type = 'N'
                                      AND GLTR_Fisyr = @selFY
                                      and acct_trans.ACTR_year = gltr_fisyr
                                      and purc_info.appo_fisyr = GLTR_fisyr
                                      and purc_info.appo_fund = gltr_fund
                                      and vi2.VEND_id_num = purc_info.VEND_id_num
                                      and gltr_gen_code = 'PR'
                                      and purc_info.poty_id_num = 2 
                                group by GLTR_EncNum
                                       , ACTR_id_num
                                       , vi2.vend_name
                                       , GLTR_Fisyr
                                       , GLTR_Fund
                                       , GLTR_GEN_Code
                                       , appo_date
                                       , Acct_Trans.DMV1_Number
                                       , Acct_Trans.DMV2_Number
                                       , Acct_Trans.DMV3_Number
                                       , Acct_Trans.DMV4_Number
                                       , Acct_Trans.DMV5_Number
                                       , Acct_Trans.DMV6_Number
                                       , Acct_Trans.DMV7_Number
                                       , Acct_Trans.DMV8_Number
                                       , Acct_Trans.DMV9_Number
                                union all
                                select vi2.VEND_name             as vend_name
                                     , (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                        + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                        + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                       )                         as formattedAccountString
                                     , 0                         as encAmt
                                     , sum(GLTR_net_amount)      as netAmt
                                     , convert(int, GLTR_EncNum) as gltr_encnum
                                     , GLTR_Fund
                                     , GLTR_GEN_Code
                                     , purc_info.appo_date
                                     , ACTR_id_num
                                FROM Genl_Trans
                                   , Acct_Trans
                                   , vend_info vi
                                   , purC_info
                                   , vend_info vi2
                                WHERE GLTR_Acct_key = ACTR_autoinc_key
                                      AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                      AND GLTR_Type = 'E'
                                      AND purC_info.appo_encnum = convert(int, genl_trans.gltr_encnum)
                                      AND GLTR_Fisyr = @selFY
                                      and acct_trans.ACTR_year = gltr_fisyr
                                      and purC_info.appo_fisyr = GLTR_fisyr
                                      and purC_info.appo_fund = gltr_fund
                                      and vi2.VEND_id_num = purC_info.VEND_id_num
                                      and gltr_gen_code = 'PR'
                                      and purc_info.poty_id_num = 2 
                                group by GLTR_EncNum
                                       , ACTR_id_num
                                       , vi2.vend_name
                                       , GLTR_Fisyr
                                       , GLTR_Fund
                                       , GLTR_GEN_Code
                                       , purC_info.appo_date
                                       , Acct_Trans.DMV1_Number
                                       , Acct_Trans.DMV2_Number
                                       , Acct_Trans.DMV3_Number
                                       , Acct_Trans.DMV4_Number
                                       , Acct_Trans.DMV5_Number
                                       , Acct_Trans.DMV6_Number
                                       , Acct_Trans.DMV7_Number
                                       , Acct_Trans.DMV8_Number
                                       , Acct_Trans.DMV9_Number
                               )
                            select gltr_encnum
                            from AccountsPayableReport ap1
                            where GLTR_encnum <> 0
                            group by gltr_encnum
                                   , formattedAccountString
                            having (sum(encAmt) - sum(NetAmt)) < 0)"

                    ' Sent only when the name lookup found nothing.
                    da.ExecuteCommand(cmd)


                End If
                ' Looks up the header-creating payroll procedure, again by sys.objects name.
                cmd = "SELECT * FROM sys.objects WHERE name = 'sp_CreatePayrollPOWhenNotExists1.0'"
                dt = da.GetDataTable(cmd)
                ' Created only when absent.
                If dt.Rows.Count = 0 Then
                    ' For @selFY, sp_CreatePayrollPOWhenNotExists1.0 sums payroll 'N' and 'E' rows
                    ' per account, encumbrance number and gltr_descr. It keeps numbers tied to
                    ' pyrl_auth rows whose PRAT_cont_or_hour is not 'C', in that year's payroll
                    ' groups and fund, that have no purc_info header in the fiscal year under any
                    ' fund. There is no negativity test, so every such group is queued. The vendor
                    ' number comes from a matching 'N' row, else an 'E' row, else 0. The open
                    ' detail key must also match on description.
                    cmd = "create PROCEDURE [dbo].[sp_CreatePayrollPOWhenNotExists1.0]
                                   @selFY decimal(5)
                                AS
                                BEGIN
                                    SET NOCOUNT ON;
                                    DECLARE @i             INT     -- iterator
                                          , @rowCount      INT     --–row counter
                                          , @acctkey       INT     --–looping value
                                          , @Amount        decimal(13, 2)
                                          , @PO            varchar(5)
                                          , @description   varchar(255)
                                          , @fund          varchar(2)
                                          , @fiscalYear    decimal(5)
                                          , @poDetailKey   int
                                          , @poVendNum     int
                                          , @EmployeeKey   int
                                          , @ErrorMessage  varchar(2000)
                                          , @ErrorSeverity tinyint
                                          , @ErrorState    tinyint --create temp table to store result set to loop through
                                    CREATE TABLE #tempClosePOTable
                                    (
                                        ID INT IDENTITY(1, 1)
                                      , acctkey INT
                                      , Amount decimal(13, 2)
                                      , PO varchar(5)
                                      , [description] varchar(255)
                                      , fund varchar(2)
                                      , fiscalYear decimal(5)
                                      , poDetailKey int
                                      , poVendNum int
                                    );
                                With AccountsPayableReport
                                as (select isnull((select vend_name from purc_info,vend_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum and vend_info.VEND_id_num = purc_info.VEND_id_num and poty_id_num <> 2),'') as vend_name
                                         , (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                            + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                            + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                           )                         as formattedAccountString
                                         , sum(GLTR_net_amount)      as encAmt
                                         , 0                         as netAmt
                                         , convert(int, GLTR_EncNum) as gltr_encnum
                                         , GLTR_Fund
                                         , GLTR_GEN_Code
                                         , isnull((select appo_date from purc_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum and poty_id_num <> 2),GLTR_date) as appo_date
                                         , ACTR_id_num
                                    FROM Genl_Trans
                                       , Acct_Trans
                                       , vend_info vi
                                    WHERE GLTR_Acct_key = ACTR_autoinc_key
                                          AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                          and GLTR_Type = 'N'
                                          AND GLTR_Fisyr = @selFY
                                          and acct_trans.ACTR_year = gltr_fisyr
                                          and gltr_gen_code = 'PR'
                                    group by GLTR_EncNum
                                           , ACTR_id_num
                                           , GLTR_Fisyr
                                           , GLTR_Fund
                                           , GLTR_date
                                           , GLTR_GEN_Code
                                           , Acct_Trans.DMV1_Number
                                           , Acct_Trans.DMV2_Number
                                           , Acct_Trans.DMV3_Number
                                           , Acct_Trans.DMV4_Number
                                           , Acct_Trans.DMV5_Number
                                           , Acct_Trans.DMV6_Number
                                           , Acct_Trans.DMV7_Number
                                           , Acct_Trans.DMV8_Number
                                           , Acct_Trans.DMV9_Number
                                    union all
                                    select isnull((select vend_name from purc_info,vend_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum and vend_info.VEND_id_num = purc_info.VEND_id_num and poty_id_num <> 2),'') as vend_name
                                         , (Acct_Trans.DMV1_Number + ' ' + Acct_Trans.DMV2_Number + ' ' + Acct_Trans.DMV3_Number + ' '
                                            + Acct_Trans.DMV4_Number + ' ' + Acct_Trans.DMv5_Number + ' ' + Acct_Trans.DMV6_Number + ' '
                                            + Acct_Trans.DMV7_Number + ' ' + Acct_Trans.DMV8_Number + ' ' + Acct_Trans.DMV9_Number
                                           )                         as formattedAccountString
                                         , 0                         as encAmt
                                         , sum(GLTR_net_amount)      as netAmt
                                         , convert(int, GLTR_EncNum) as gltr_encnum
                                         , GLTR_Fund
                                         , GLTR_GEN_Code
                                         , isnull((select appo_date from purc_info where appo_fund = genl_trans.GLTR_fund and APPO_fisyr = genl_trans.GLTR_fisyr and APPO_encnum = genl_trans.GLTR_encnum and poty_id_num <> 2),GLTR_date) as appo_date
                                         , ACTR_id_num
                                    FROM Genl_Trans
                                       , Acct_Trans
                                       , vend_info vi
                                    WHERE GLTR_Acct_key = ACTR_autoinc_key
                                          AND vi.Vend_id_num = Genl_Trans.Vend_id_num
                                          AND GLTR_Type = 'E'
                                          AND GLTR_Fisyr = @selFY
                                          and acct_trans.ACTR_year = gltr_fisyr
                                          and gltr_gen_code = 'PR'
                                    group by GLTR_EncNum
                                           , ACTR_id_num
                                           , GLTR_Fisyr
                                           , GLTR_Fund
                                           , GLTR_GEN_Code
                                           , GLTR_date
                                           , Acct_Trans.DMV1_Number
                                           , Acct_Trans.DMV2_Number
                                           , Acct_Trans.DMV3_Number
                                           , Acct_Trans.DMV4_Number
                                           , Acct_Trans.DMV5_Number
                                           , Acct_Trans.DMV6_Number
                                           , Acct_Trans.DMV7_Number
                                           , Acct_Trans.DMV8_Number
                                           , Acct_Trans.DMV9_Number
                                   )
                                   , closePO
                                AS (SELECT gltr_type
                                         , gltr_acct_key
                                         , sum(gltr_net_amount)         AS EncAmount
                                         , 0                            AS ExpAmount
                                         , Vend_id_Num
                                         , cast(GLTR_EncNum AS integer) AS GltrEncNum
                                         , gltr_descr
                                         , GLTR_fund
                                         , gltr_fisyr
                                    FROM genl_trans g
                                    WHERE gltr_fisyr = @selFY
                                          AND gltr_type <> 'J'
                                          AND GLTR_TYPE = 'N'
                                          AND GLTR_GEN_CODE = 'PR'
                                    GROUP BY gltr_acct_key
                                           , gltr_type
                                           , Vend_id_Num
                                           , cast(GLTR_EncNum AS integer)
                                           , gltr_descr
                                           , GLTR_fund
                                           , gltr_fisyr
                                    UNION ALL
                                    SELECT gltr_type
                                         , gltr_acct_key
                                         , 0                            AS EncAmt
                                         , sum(gltr_net_amount)         AS ExpAmount
                                         , Vend_id_Num
                                         , cast(GLTR_EncNum AS integer) AS GltrEncNum
                                         , gltr_descr
                                         , GLTR_fund
                                         , gltr_fisyr
                                    FROM genl_trans
                                    WHERE gltr_fisyr = @selFY
                                          AND gltr_type <> 'J'
                                          AND GLTR_TYPE = 'E'
                                          AND GLTR_GEN_CODE = 'PR'
                                    GROUP BY gltr_acct_key
                                           , gltr_type
                                           , Vend_id_Num
                                           , cast(GLTR_EncNum AS integer)
                                           , gltr_descr
                                           , GLTR_fund
                                           , gltr_fisyr
                                   ) --insert result set to tamp table instead of cursor --insert result set to tamp table instead of cursor
                                    INSERT INTO #tempClosePOTable
                                    (
                                        acctkey
                                      , Amount
                                      , PO
                                      , [description]
                                      , fund
                                      , fiscalYear
                                      , poDetailKey
                                      , poVendNum
                                    )
                                   SELECT gltr_acct_key                          AS acctKey
                                     , (sum(encamount) - sum(expamount)) * -1 AS Amount
                                     , gltrencnum                             AS PO
                                     , gltr_descr                             AS [description]
                                     , gltr_fund                              AS fund
                                     , gltr_fisyr                             AS fiscalYear
                                     , isnull((
                                                  SELECT top 1
                                                      PODT_autoinc_key
                                                  FROM Purc_detl
                                                  WHERE PODT_status = 'O'
                                                        AND PODT_acct_key = gltr_acct_key
                                                        AND cast(PODT_descr AS varchar) = gltr_descr
                                                        AND APPO_autoinc_key IN (
                                                                                    SELECT APPO_autoinc_key
                                                                                    FROM PURC_INFO
                                                                                    WHERE cast(APPO_encnum AS integer) = gltrencnum
                                                                                          AND APPO_fisyr = gltr_fisyr
                                                                                          AND APPO_fund = gltr_fund
                                                                                )
                                              )
                                            , 0
                                             )                                AS poDetailKey
                                     , isnull((
                                                  SELECT top 1
                                                      VEND_ID_num
                                                  FROM genl_trans
                                                  WHERE gltr_fund = closePO.GLTR_fund
                                                        AND GLTR_fisyr = closePO.GLTR_fisyr
                                                        AND gltr_descr = closePO.gltr_descr
                                                        AND gltr_encnum = closePO.GltrEncNum
                                                        AND gltR_type = 'N'
                                              )
                                            , isnull((
                                                  SELECT top 1
                                                      VEND_ID_num
                                                  FROM genl_trans
                                                  WHERE gltr_fund = closePO.GLTR_fund
                                                        AND GLTR_fisyr = closePO.GLTR_fisyr
                                                        AND gltr_descr = closePO.gltr_descr
                                                        AND gltr_encnum = closePO.GltrEncNum
                                                        AND gltR_type = 'E'
                                              )
                                            , 0
                                             )          
                                             )                                AS poVendNum
                                FROM closePO
                                where closePo.GltrEncNum in 
                                                                (select prat_encnum
                                                                from pyrl_auth, acct_trans a
                                                                where pyrl_auth.PRGP_autoinc_key in (
                                                                                                        select PRGP_autoinc_key
                                                                                                        from pyrl_grps
                                                                                                        where pyrl_grps.PRGP_Fiscal_Year = closepo.GLTR_fisyr
                                                                                                    )
                                                                      and PRAT_cont_or_hour <> 'C' and prat_encnum <> 0 and a.actr_autoinc_key = pyrl_auth.ACTR_autoinc_key and actr_year = closePO.gltr_fisyr and a.dmv2_number = gltr_fund group by PRAT_encnum
                                                            )
                                    and cast(closePo.GltrEncNum AS integer) not in(select appo_encnum from purc_info where purc_info.APPO_fisyr = closePO.gltr_fisyr)
                                GROUP BY gltr_acct_key
                                       , gltrencnum
                                       , gltr_descr
                                       , GLTR_fund
                                       , gltr_fisyr
                                ORDER BY poDetailKey -- set counter to 1
                                    SET @i = 1 --count number of rows
                                    SET @rowCount = SCOPE_IDENTITY()
                                    CREATE CLUSTERED INDEX idx_tmp
                                    ON #tempClosePOTable (ID)
                                    WITH FILLFACTOR = 100 --LOOP UNTIL RECORDS ARE AVAILABLE.
                                    WHILE @i <= @rowCount
                                    BEGIN --BEGIN TRY
                                        SELECT @acctkey     = acctkey
                                             , @Amount      = Amount
                                             , @PO          = PO
                                             , @description = [description]
                                             , @fund        = fund
                                             , @fiscalYear  = fiscalYear
                                             , @poDetailKey = poDetailKey
                                             , @poVendNum   = poVendNum
                                        FROM #tempClosePOTable
                                        WHERE ID = @i
                                        IF isnull((
                                                      SELECT top 1
                                                          appo_autoinc_key
                                                      FROM purc_info
                                                      WHERE appo_fisyr = @selFY
                                                            AND appo_fund = @fund
                                                            AND APPO_encnum = @PO
                                                  )
                                                , 0
                                                 ) = 0
                                        begin
                                            INSERT INTO purc_info
                                            (
                                                SYSI_id_num
                                              , APPO_fisyr
                                              , appo_fund
                                              , appo_encnum
                                              , appo_status
                                              , POTY_id_num
                                              , VEND_id_num
                                              , appo_date
                                              , APPO_gendesc
                                              , ORIG_code
                                              , PRAT_autoinc_key
                                              , appo_pr_type
                                              , APPO_PR_ACTR_AUTOINC_KEY
                                            )
                                            VALUES
                                            (   (
                                                    SELECT sysi_id_num FROM sys_info
                                                )
                                              , @selFY
                                              , @fund
                                              , @PO
                                              , 'O'
                                              , '1'
                                              , @poVendNum
                                              , coalesce((
                                                             SELECT top 1
                                                                 gltr_date
                                                             FROM genl_trans
                                                             WHERE gltr_fisyr = @selFY
                                                                   AND gltr_fund = @fund
                                                                   AND gltr_encnum = @PO
                                                         ), getdate())
                                              , 'Payroll Encumbrance'
                                              , 'PR'
                                              , (
                                                    SELECT top 1
                                                        prat_autoinc_Key
                                                    FROM pyrl_auth
                                                    WHERE prat_encnum = @PO
                                                          AND EMPL_autoinc_key = (select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum)
                                                          AND PRGP_autoinc_key in (
                                                                                      SELECT PRGP_autoinc_key
                                                                                      FROM pyrl_grps
                                                                                      WHERE pyrl_grps.PRGP_Fiscal_Year = @selFY
                                                                                  )
                                                )
                                              , 1
                                              , @acctkey
                                            )
                                            INSERT INTO pyrl_auth_detl
                                            (
                                                PRAT_AUTOINC_KEY
                                              , EMPL_AUTOINC_KEY
                                              , APPO_AUTOINC_KEY
                                              , ACTR_AUTOINC_KEY
                                              , PRDT_NUM_OF_PERIODS
                                              , PRDT_CUR_PERIOD
                                              , PRDT_ANNUAL_AMT
                                            )
                                            VALUES
                                            ((
                                                 SELECT prat_autoinc_key
                                                 FROM purc_info
                                                 WHERE appo_encnum = @PO
                                                       AND APPO_fisyr = @selFY
                                                       AND appo_fund = @fund
                                             )
                                           , (select EMPL_autoinc_key from empl_recs where VEND_id_num = @poVendNum)
                                           , (
                                                 SELECT top 1
                                                     appo_autoinc_key
                                                 FROM purc_info
                                                 WHERE appo_fisyr = @selFY
                                                       AND appo_fund = @fund
                                                       AND APPO_encnum = @PO
                                             )
                                           , (
                                                 SELECT actr_autoinc_key
                                                 FROM pyrl_auth
                                                 WHERE PRAT_autoinc_key =
                                                 (
                                                     SELECT prat_autoinc_key
                                                     FROM purc_info
                                                     WHERE appo_encnum = @PO
                                                           AND APPO_fisyr = @fiscalYear
                                                           AND appo_fund = @fund
                                                 )
                                             )
                                           , (
                                                 SELECT prat_num_months
                                                 FROM pyrl_auth
                                                 WHERE PRAT_autoinc_key =
                                                 (
                                                     SELECT prat_autoinc_key
                                                     FROM purc_info
                                                     WHERE appo_encnum = @PO
                                                           AND APPO_fisyr = @selFY
                                                           AND appo_fund = @fund
                                                 )
                                             )
                                           , 0
                                           , (
                                                 SELECT PRAT_yearly_amt
                                                 FROM pyrl_auth
                                                 WHERE PRAT_autoinc_key =
                                                 (
                                                     SELECT prat_autoinc_key
                                                     FROM purc_info
                                                     WHERE appo_encnum = @PO
                                                           AND APPO_fisyr = @fiscalYear
                                                           AND appo_fund = @fund
                                                 )
                                             )
                                            ) --Update Purc detail or insert
                                        end
                                        SET @i = @i + 1 --–-- incremental
                                    END

                                    DROP TABLE #tempClosePOTable
                            END"
                    ' Each queued row creates a purc_info header ('O', POTY_id_num '1', 'Payroll
                    ' Encumbrance') and a pyrl_auth_detl row, but only when no header exists for
                    ' that year, fund and number. No detail line, ledger row or budget amount is
                    ' written. When one number has several rows, for example two accounts or two
                    ' descriptions, the header is created on the first pass and skipped after
                    ' that, because the existence test repeats on each iteration. SCOPE_IDENTITY
                    ' after the temp insert sets the loop bound, as in the close procedures.
                    da.ExecuteCommand(cmd)
                End If


            End Using

        Catch e As Exception
            ' Any failure in the sequence is logged here with its exception, and the method then
            ' returns normally, so the caller gets no sign that later objects were skipped. They
            ' are retried on the next call, since every step tests for existence first.
            logger.Here().Error(e, "An error has occurred adding a CTE.")
        End Try
    End Sub

#End Region

End Class
