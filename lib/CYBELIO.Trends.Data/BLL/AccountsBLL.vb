Imports CYBELIO.Trends.Data.Models
Imports Serilog

Namespace CYBELIO.Trends.Data.BLL
    ''' <summary>Accounts (acct_trans) by fiscal year and account number.</summary>
    Public Class AccountsBLL
        Implements IDisposable

        Private ReadOnly logger As ILogger
        Private ReadOnly dataAccess As IDataAccess

        Public Sub New(logger As ILogger, dataAccess As IDataAccess)
            Me.logger = logger
            Me.dataAccess = dataAccess
        End Sub

        ''' <summary>The account's ACTR_autoinc_key in that fiscal year, or 0 when there is none.</summary>
        Public Function GetAccountId(fiscalYear As Integer, account As String) As Integer
            ' The lookup matches year and account number together, so the same account number in
            ' another fiscal year has a different key. DBLookupValue gives Nothing both when no
            ' row matches and when the query fails.
            Dim id = dataAccess.DBLookupValue("SELECT ACTR_autoinc_key FROM acct_trans WHERE ACTR_year = @Year AND ACTR_id_num = @Account",
                                              {"@Year", fiscalYear, "@Account", account}, 600)
            ' Nothing and DBNull both become 0, so the caller sees 0 whether the account is
            ' missing or the lookup could not run.
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function

        ''' <summary>Adds the account and returns its new key (0 when it cannot be read back).</summary>
        Public Function AddAccount(account As AccountsModel) As Integer
            ' ExecuteCommand rethrows on failure, so a failed insert never reaches the read-back
            ' below. Archived is stored as 1 or 0, and ACTR_datetime takes the local clock time.
            dataAccess.ExecuteCommand("INSERT INTO acct_trans (SYSI_id_num, ACTR_year, ACTR_id_num, ACTR_type, ACTR_acct_name, ACTR_est_rev_amt, ACTR_archived, ACTR_datetime, ACTR_last_user) " &
                                      "VALUES (@SysId, @Year, @Account, @Type, @Name, @EstRev, @Archived, @Now, @User)",
                                      {"@SysId", account.SYSI_id_num, "@Year", account.FiscalYear, "@Account", account.Account, "@Type", account.ACTR_type,
                                       "@Name", account.Description, "@EstRev", account.ACTR_est_rev_amt, "@Archived", If(account.Archived, 1, 0),
                                       "@Now", Now, "@User", account.ACTR_last_user}, 600)
            logger.Here().Information("Account {Account} added for {Year}", account.Account, account.FiscalYear)
            ' The new key comes from a second lookup on year and account number, not from the
            ' INSERT statement itself.
            Return GetAccountId(account.FiscalYear, account.Account)
        End Function

        ''' <summary>
        ''' Nothing is released here; the data access passed in is left open.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
