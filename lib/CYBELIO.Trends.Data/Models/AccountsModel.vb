Namespace CYBELIO.Trends.Data.Models
    ''' <summary>One account of acct_trans for one fiscal year.</summary>
    Public Class AccountsModel
        Public Property SYSI_id_num As Integer
        Public Property FiscalYear As Integer
        ''' <summary>The account number (ACTR_id_num).</summary>
        Public Property Account As String = ""
        ''' <summary>E expense, R revenue (ACTR_type).</summary>
        Public Property ACTR_type As String = ""
        Public Property Archived As Boolean
        ''' <summary>The account name (ACTR_acct_name).</summary>
        Public Property Description As String = ""
        Public Property ACTR_est_rev_amt As Decimal
        Public Property ACTR_last_user As String = ""
    End Class
End Namespace
