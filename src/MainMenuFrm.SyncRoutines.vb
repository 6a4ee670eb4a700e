Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing
Imports CYBELIO.Trends.Data
Imports Serilog

Partial Class MainMenuFrm
    Inherits Form

    ''' <summary>
    ''' This is Async Sub, so callers cannot await it. Every failure is caught below, so no
    ''' exception leaves the method.
    ''' </summary>
    Private Async Sub doSyncRoutines()
        ' Each script runs on its own connection with no shared transaction. If one throws, the
        ' scripts already run stay committed and the later ones are skipped.
        Try

            ' Links every acct_trans row whose BUDG_autoinc_key is NULL or 0 to a budg_info row,
            ' creating that row when none matches; then drops the rows it made ('??' codes, no
            ' amount) that no acct_trans row uses.
            Dim script1 As String = "
            DECLARE 
                @NewBUDG_autoinc_key INT,
                @ACTR_autoinc_key INT,
                @ACTR_year INT,
                @ACTR_id_num VARCHAR(50),
                @DMV1_number varchar(5),
                @DMV2_number varchar(5),
                @DMV3_number varchar(5),
                @DMV4_number varchar(5),
                @DMV5_number varchar(5),
                @DMV6_number varchar(5),
                @DMV7_number varchar(5),
                @DMV8_number varchar(5),
                @DMV9_number varchar(5),
                @DMV10_number varchar(5),
                @DMV11_number varchar(5),
                @DMV12_number varchar(5),
                @Sysi_id_num VARCHAR(3);

            DECLARE AcctCursor CURSOR FOR
            SELECT sysi_id_num,
                   ACTR_autoinc_key,
                   ACTR_year,
                   ACTR_id_num,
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
            FROM acct_trans
            WHERE nullif(BUDG_autoinc_key, 0) IS NULL;

            OPEN AcctCursor;

            FETCH NEXT FROM AcctCursor INTO @Sysi_id_num, @ACTR_autoinc_key, @ACTR_year, @ACTR_id_num, 
                   @DMV1_number, @DMV2_number, @DMV3_number, @DMV4_number, @DMV5_number, @DMV6_number, 
                   @DMV7_number, @DMV8_number, @DMV9_number, @DMV10_number, @DMV11_number, @DMV12_number;

            WHILE @@FETCH_STATUS = 0
            BEGIN
                DECLARE @Use_DMV1 BIT,
                        @Use_DMV2 BIT,
                        @Use_DMV3 BIT,
                        @Use_DMV4 BIT,
                        @Use_DMV5 BIT,
                        @Use_DMV6 BIT,
                        @Use_DMV7 BIT,
                        @Use_DMV8 BIT,
                        @Use_DMV9 BIT,
                        @Use_DMV10 BIT,
                        @Use_DMV11 BIT,
                        @Use_DMV12 BIT;

                DECLARE @BudgId INT;

                DECLARE @DMVUsage TABLE (
                    Use_DMV1 BIT,
                    Use_DMV2 BIT,
                    Use_DMV3 BIT,
                    Use_DMV4 BIT,
                    Use_DMV5 BIT,
                    Use_DMV6 BIT,
                    Use_DMV7 BIT,
                    Use_DMV8 BIT,
                    Use_DMV9 BIT,
                    Use_DMV10 BIT,
                    Use_DMV11 BIT,
                    Use_DMV12 BIT
                );

                DELETE FROM @DMVUsage;

                INSERT INTO @DMVUsage
                SELECT *
                FROM (
                    SELECT 
                        'Use_DMV' + CAST(ADIM_col_number AS VARCHAR) AS DMV_Column,
                        CASE WHEN ISNULL(ADIM_bused_YN, 0) = -1 THEN 1 ELSE 0 END AS IsUsed
                    FROM 
                        ACCT_DIMS
                    WHERE 
                        ADIM_acct_type = 'E'
                        AND ADIM_year = @ACTR_year
                ) AS SourceData
                PIVOT (
                    MAX(IsUsed)
                    FOR DMV_Column IN (
                        [Use_DMV1], [Use_DMV2], [Use_DMV3], [Use_DMV4], [Use_DMV5], 
                        [Use_DMV6], [Use_DMV7], [Use_DMV8], [Use_DMV9], [Use_DMV10], 
                        [Use_DMV11], [Use_DMV12]
                    )
                ) AS PivotedData;

                SELECT 
                    @Use_DMV1 = Use_DMV1,
                    @Use_DMV2 = Use_DMV2,
                    @Use_DMV3 = Use_DMV3,
                    @Use_DMV4 = Use_DMV4,
                    @Use_DMV5 = Use_DMV5,
                    @Use_DMV6 = Use_DMV6,
                    @Use_DMV7 = Use_DMV7,
                    @Use_DMV8 = Use_DMV8,
                    @Use_DMV9 = Use_DMV9,
                    @Use_DMV10 = Use_DMV10,
                    @Use_DMV11 = Use_DMV11,
                    @Use_DMV12 = Use_DMV12
                FROM @DMVUsage;

                set @BudgId = 0;

                SELECT TOP 1 
                       @BudgId = BUDG_autoinc_key
                FROM budg_info
                WHERE budg_year = @ACTR_year
                AND BUDG_id_num = CASE WHEN @Use_DMV1 = 1 THEN ISNULL(CAST(@DMV1_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV2 = 1 THEN ISNULL(CAST(@DMV2_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV3 = 1 THEN ISNULL(CAST(@DMV3_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV4 = 1 THEN ISNULL(CAST(@DMV4_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV5 = 1 THEN ISNULL(CAST(@DMV5_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV6 = 1 THEN ISNULL(CAST(@DMV6_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV7 = 1 THEN ISNULL(CAST(@DMV7_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV8 = 1 THEN ISNULL(CAST(@DMV8_number AS VARCHAR), '') ELSE '' END +
                                  CASE WHEN @Use_DMV9 = 1 THEN ISNULL(CAST(@DMV9_number AS VARCHAR), '') ELSE '' END;

                IF @BudgId > 0 
                BEGIN 
                    UPDATE acct_trans 
                    SET BUDG_autoinc_key = @BudgId 
                    WHERE ACTR_autoinc_key = @ACTR_autoinc_key;
                END
                ELSE
                BEGIN
                    IF NOT ISNULL(@ACTR_id_num, '123') = '123' AND @BudgId = 0
                    BEGIN
                        INSERT INTO budg_info (
                            BUDG_year,
                            BUDG_id_num,
                            sysi_id_num,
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
                            PMLV_code,      
                            SCLV_code,
                            BUDG_amount,
                            BUDG_reqamt,
                            BUDG_encamt,
                            BUDG_waramt,
                            BUDG_descr,
                            BUDG_exc_amt,
                            BUDG_exc_perc,
                            BUDG_datetime,
                            BUDG_last_user,
                            BUDG_Shared
                        )
                        VALUES (
                            @ACTR_year,
                            CASE WHEN @Use_DMV1 = 1 THEN ISNULL(CAST(@DMV1_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV2 = 1 THEN ISNULL(CAST(@DMV2_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV3 = 1 THEN ISNULL(CAST(@DMV3_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV4 = 1 THEN ISNULL(CAST(@DMV4_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV5 = 1 THEN ISNULL(CAST(@DMV5_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV6 = 1 THEN ISNULL(CAST(@DMV6_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV7 = 1 THEN ISNULL(CAST(@DMV7_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV8 = 1 THEN ISNULL(CAST(@DMV8_number AS VARCHAR), '') ELSE '' END +
                            CASE WHEN @Use_DMV9 = 1 THEN ISNULL(CAST(@DMV9_number AS VARCHAR), '') ELSE '' END,
                            @Sysi_id_num,
                            CASE WHEN @Use_DMV1 = 1 THEN @DMV1_number ELSE NULL END,
                            CASE WHEN @Use_DMV2 = 1 THEN @DMV2_number ELSE NULL END,
                            CASE WHEN @Use_DMV3 = 1 THEN @DMV3_number ELSE NULL END,
                            CASE WHEN @Use_DMV4 = 1 THEN @DMV4_number ELSE NULL END,
                            CASE WHEN @Use_DMV5 = 1 THEN @DMV5_number ELSE NULL END,
                            CASE WHEN @Use_DMV6 = 1 THEN @DMV6_number ELSE NULL END,
                            CASE WHEN @Use_DMV7 = 1 THEN @DMV7_number ELSE NULL END,
                            CASE WHEN @Use_DMV8 = 1 THEN @DMV8_number ELSE NULL END,
                            CASE WHEN @Use_DMV9 = 1 THEN @DMV9_number ELSE NULL END,
                            CASE WHEN @Use_DMV10 = 1 THEN @DMV10_number ELSE NULL END,
                            CASE WHEN @Use_DMV11 = 1 THEN @DMV11_number ELSE NULL END,
                            CASE WHEN @Use_DMV12 = 1 THEN @DMV12_number ELSE NULL END,
                            '??', 
                            '??',
                            0,
                            0, 
                            0,
                            0,
                            '', 
                            0,
                            0,
                            GETDATE(), 
                            '32',
                            0 
                        );

                        SELECT @NewBUDG_autoinc_key = SCOPE_IDENTITY();

                        UPDATE acct_trans
                        SET BUDG_autoinc_key = @NewBUDG_autoinc_key
                        WHERE ACTR_autoinc_key = @ACTR_autoinc_key;
                    END
                END

                FETCH NEXT FROM AcctCursor INTO @Sysi_id_num, @ACTR_autoinc_key, @ACTR_year, @ACTR_id_num, 
                       @DMV1_number, @DMV2_number, @DMV3_number, @DMV4_number, @DMV5_number, @DMV6_number, 
                       @DMV7_number, @DMV8_number, @DMV9_number, @DMV10_number, @DMV11_number, @DMV12_number;
            END

            DELETE FROM budg_info WHERE PMLV_code = '??' AND BUDG_amount = 0 AND BUDG_autoinc_key NOT IN (SELECT BUDG_autoinc_key FROM acct_trans);

            CLOSE AcctCursor;
            DEALLOCATE AcctCursor;"

            ' A new SqlConnection is made per script from DataAccess.ConnectionString. The Using
            ' blocks dispose the command and the connection even when the script throws, so the
            ' connection is released before the Catch logs the error.
            Using connDestination As New SqlConnection(DataAccess.ConnectionString)
                ' script1 goes to the server as one batch. The budget code it matches and inserts
                ' is built from DMV1 to DMV9 only. Each value counts only when ACCT_DIMS marks its
                ' dimension used (ADIM_bused_YN = -1) for account type 'E' in the row's year.
                ' DMV10 to DMV12 are copied into a new row but never enter the code. Example: with
                ' only dimensions 1 and 3 used, DMV1 '10' and DMV3 '200' give BUDG_id_num '10200'.
                ' Rows with no match and an ACTR_id_num that is NULL or '123' are left unlinked.
                Using command As New SqlCommand(script1, connDestination)
                    ' Awaiting lets the UI thread keep handling messages while the server works,
                    ' and the continuation comes back to that thread, so each script starts only
                    ' after the one before it has finished. SELECT TOP 1 has no ORDER BY, so when
                    ' several budg_info rows share the year and code, which key gets linked is not
                    ' determined.
                    Await connDestination.OpenAsync()
                    ' This runs with the default 30-second command timeout. If the cursor runs
                    ' longer, the timeout throws and the error is logged in the Catch block.
                    Await command.ExecuteNonQueryAsync()
                End Using
            End Using

            ' Fills current-year job rows that have zero hours per week with the employee's
            ' prior-year row, but only when that prior row has nonzero hours.
            Dim Script_ISI_14 As String = "declare @Fisyr integer
								set @Fisyr = (select SYSI_fisyr from sys_info)

								update t1 set 
								t1.trjob_poscode = t2.TRJOB_POSCODE,
								t1.Trpos_Code = t2.Trpos_Code,
								t1.Trjob_Ftime = t2.Trjob_Ftime,
								t1.Trjob_Descr = t2.Trjob_Descr,
								t1.Trjob_Hrs_pw = t2.Trjob_Hrs_pw,
								t1.Trjob_Firstday = DateAdd(year, 1,t2.Trjob_Firstday),
								t1.Trjob_Lastday = DateAdd(year, 1,t2.Trjob_Lastday),
								t1.Trjob_Status = 'R',
								t1.Trjob_Class = t2.Trjob_Class,
								t1.TRJOB_DAYS_REQUIRED = t2.TRJOB_DAYS_REQUIRED,
								t1.TRJOB_DAYS_WORKED = t2.TRJOB_DAYS_REQUIRED
								from trtmt_job_info t1 
								inner join trtmt_job_info t2 on t1.Empl_autoinc_key = t2.Empl_autoinc_key
								and t2.TRJOB_FisYR = @Fisyr - 1 and t1.TRJOB_FisYR = @Fisyr and t1.TRJOB_HRS_PW = 0 and t2.TRJOB_HRS_PW <> 0"

            ' SYSI_fisyr is read with a scalar subquery, so sys_info must hold exactly one row.
            ' More rows raise an error, which lands in the Catch and skips the two remaining
            ' scripts. No rows leave @Fisyr NULL, so nothing matches and nothing is updated.
            Using connDestination As New SqlConnection(DataAccess.ConnectionString)
                ' Example: with SYSI_fisyr N, an employee's year-N rows with zero hours take the
                ' position, class, description and hours of a year N-1 row that has nonzero hours.
                ' The first and last days move one year later, the status becomes 'R', and days
                ' worked is set to the prior row's days required, not its days worked.
                Using command As New SqlCommand(Script_ISI_14, connDestination)
                    ' The join is on the employee key alone, so every zero-hour current row of
                    ' that employee receives the same values. When the employee has several
                    ' qualifying prior-year rows, the statement does not determine which one
                    ' supplies them.
                    Await connDestination.OpenAsync()
                    ' Like the other scripts, this uses the default 30-second command timeout of
                    ' SqlCommand.
                    Await command.ExecuteNonQueryAsync()
                End Using
            End Using

            ' Keeps only the lowest TRJD_autoinc_key in each group of equal TRJD_Fisyr,
            ' Empl_autoinc_key, Prat_autoinc_key, TRJOB_Autoinc_key and TRJD_Hist_Sw. Example:
            ' keys 5, 9 and 12 in one group leave only 5.
            Dim remove_duplicate_rows As String = "WITH CTE_Duplicates AS (
                        SELECT 
                            TRJD_autoinc_key,
                            ROW_NUMBER() OVER (PARTITION BY TRJD_Fisyr, Empl_autoinc_key, Prat_autoinc_key, TRJOB_Autoinc_key, TRJD_Hist_Sw 
                                               ORDER BY TRJD_autoinc_key) AS RowNum
                        FROM 
                            [dbo].[TRTMT_JOB_Detl]
                    )
                    DELETE FROM CTE_Duplicates
                    WHERE RowNum > 1;
                    "

            ' The CTE has no WHERE, so every run scans the whole of TRTMT_JOB_Detl, and the DELETE
            ' through the CTE removes the rows from that table itself.
            Using connDestination As New SqlConnection(DataAccess.ConnectionString)
                ' PARTITION BY treats NULLs as equal, so rows with NULLs in the same grouping
                ' columns also count as duplicates of each other.
                Using command As New SqlCommand(remove_duplicate_rows, connDestination)
                    ' A second run finds only RowNum 1 rows left, so repeating this step changes
                    ' nothing.
                    Await connDestination.OpenAsync()
                    ' An exception here also skips the banking update that follows, while the
                    ' deletions already made stay in place.
                    Await command.ExecuteNonQueryAsync()
                End Using
            End Using

            ' Copies the first direct-deposit set from EMPL_PRIVATE into the Priority 1 achaccount
            ' row.
            Dim UpdateFCBankinginformation As String = "update a
                    set a.AccountNum = e.EMPV_DD_acctnum1,
                        a.RoutingNum = e.EMPV_DD_transnum1,
                        a.AccountType = e.EMPV_DD_accttype1,
                        a.BankName = e.EMPV_DD_acctname1
                    FROM achaccount a
                        INNER JOIN EMPL_PRIVATE e
                            ON e.EMPL_autoinc_key = a.Empl_autoinc_key
                    WHERE a.Priority = 1
                          AND (
                                  a.AccountNum <> e.empv_dd_acctnum1
                                  OR a.routingnum <> e.empv_dd_transnum1
                                  OR a.accounttype <> e.empv_dd_accttype1
                                  or a.BankName <> e.EMPV_DD_acctname1
                              );"

            ' Only existing Priority 1 achaccount rows that have a matching EMPL_PRIVATE row are
            ' changed. No achaccount row is created, and rows of other priorities are untouched.
            Using connDestination As New SqlConnection(DataAccess.ConnectionString)
                ' Each <> test is unknown when either side is NULL, so a NULL in one of the four
                ' pairs does not by itself cause an update. A row is rewritten only when some pair
                ' holds two different non-NULL values, and then all four columns are copied, NULLs
                ' included.
                Using command As New SqlCommand(UpdateFCBankinginformation, connDestination)
                    ' This is the last of the four scripts, so it runs only when the three before
                    ' it completed without an exception.
                    Await connDestination.OpenAsync()
                    ' The row count from ExecuteNonQueryAsync is discarded, so nothing reports how
                    ' many accounts changed.
                    Await command.ExecuteNonQueryAsync()
                End Using
            End Using

        Catch ex As Exception
            ' Only ex.Message is logged, not the exception itself, so the stack trace and any
            ' inner exceptions are not recorded. The two vbCrLf pairs put a blank line between the
            ' fixed text and the message. The user is not told, and the method simply ends.
            logger.Here().Error(String.Format("An error occurred in doSyncRoutines in main menu form. {0}Error:{1}", vbCrLf & vbCrLf, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' It is declared Async but contains no Await, so it runs to completion on the caller's thread
    ''' before returning. It sets control properties, so it must be called on the UI thread. An
    ''' exception thrown here does not reach the caller but is raised on the form's synchronization
    ''' context.
    ''' </summary>
    Private Async Sub setMainButtonText()

        ' When the caption is empty the button is left as it is, but the bar is still refreshed.
        If TrendsGlobals.GlobalVars.SysIdCaption <> "" Then
            ' Centring the text lets the 70 extra pixels fall on both sides of it. The width is
            ' set before RefreshBar runs because RefreshBar places the notification and scroll
            ' buttons from btnMain.Left + btnMain.Width.
            btnMain.TextAlign = ContentAlignment.MiddleCenter
            ' The caption is trimmed and then given two leading spaces. A caption of only spaces
            ' passes the test above and leaves just those two spaces.
            btnMain.Text = String.Format("  {0}", TrendsGlobals.GlobalVars.SysIdCaption.Trim)
            ' The width is the measured text, leading spaces included, plus 70. Example: text
            ' measuring 120 gives a width of 190.
            btnMain.Width = 70 + BLL.GeneralLookupsBLL.WidthOfText(btnMain.Text, btnMain.Font.Name, btnMain.Font.Size)
        End If

        ' Runs whether or not the caption changed the button.
        RefreshBar()
    End Sub

End Class
