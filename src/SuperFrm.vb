' Shows budget totals for a chosen budget year and fund by summing the budget, requisition,
' encumbrance and warrant amounts in Budg_Info. Loading fills the year combo and picks the last
' year, then fills the fund combo for that year with an extra "All" row at the top. Later changes
' of year, fund or the AP/payroll check boxes lead to FillAmounts, but only once IsFormLoaded is
' set, so binding during load runs no queries. FillAmounts writes the formatted sums to labels and
' sets two progress meters from the ratio of spending to budget.
Imports System.Data.SqlClient
Imports CYBELIO.Trends.Data
Imports Serilog

Partial Friend Class SuperFrm
    Inherits System.Windows.Forms.Form

    Dim businessLogic As IBusinessLogic
    Private ReadOnly logger As ILogger

    Public Sub New(businessLogic As IBusinessLogic)
        MyBase.New()

        InitializeComponent()

        Me.businessLogic = businessLogic
        ' Tags every log entry from this form with the SuperFrm context.
        logger = businessLogic.Logger.ForContext(Of SuperFrm)()
    End Sub

    ''' <summary>
    ''' Set only at the end of a load that did not throw; every change handler tests it before
    ''' querying.
    ''' </summary>
    Public Property IsFormLoaded As Boolean = False

    Private Sub SuperFrm_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Using da = New DataAccess(logger)
                Dim dt As DataTable
                Dim Sql As String

                Sql = "SELECT DISTINCT Budg_Year FROM Budg_Info ORDER BY Budg_Year"

                dt = da.GetDataTable(Sql, Nothing, 120)

                cboBudgetYear.DataSource = dt
                cboBudgetYear.DisplayMember = "Budg_Year"
                cboBudgetYear.ValueMember = "Budg_Year"
            End Using

            ' Years come back in ascending order, so the last item is the latest year; with no
            ' rows this sets -1, leaving nothing selected.
            cboBudgetYear.SelectedIndex = cboBudgetYear.Items.Count - 1

            If cboBudgetYear.Items.Count = 1 Then
                cboBudgetYear.Enabled = False
            End If

            ' Must follow the year selection, because the fund query reads the selected year.
            FillCboFunds()

            ' A count of 2 means "All" plus exactly one fund, so that fund is chosen and locked;
            ' otherwise "All" at index 0 is chosen.
            If cboFund.Items.Count = 2 Then
                cboFund.SelectedIndex = 1
                cboFund.Enabled = False
            Else
                cboFund.SelectedIndex = 0
            End If

            IsFormLoaded = True
        Catch ex As Exception
            logger.Here().Error(ex, "Unable to pull budget information.")
            MessageBox.Show("Unable to pull budget information.")
        End Try

        ' With no year to show (no budget rows, or the years failed to load) there is nothing to sum.
        If cboBudgetYear.SelectedIndex >= 0 Then FillAmounts()
    End Sub

    ''' <summary>
    ''' Rebinds the fund combo to the distinct funds of the selected year, with an "All" row
    ''' inserted at index 0 that FillAmounts treats as no fund filter; funds 10 and 20 give All, 10,
    ''' 20.
    ''' </summary>
    Private Sub FillCboFunds()
        Using da = New DataAccess(logger)
            Dim Sql As String
            Dim dt As DataTable
            Dim NewRow As DataRow

            Sql = "SELECT DISTINCT DMV2_Number FROM Budg_Info where budg_year = @BudgetYear " &
                  "ORDER BY DMV2_Number"

            dt = da.GetDataTable(Sql, New String() {"@BudgetYear", cboBudgetYear.SelectedValue.ToString()}, 120)
            NewRow = dt.NewRow
            NewRow.Item(0) = "All"
            dt.Rows.InsertAt(NewRow, 0)

            ' Clearing and rebinding move the selected index, so the handler is detached meanwhile
            ' to keep FillAmounts from running against a half-bound combo after load.
            RemoveHandler cboFund.SelectedIndexChanged, AddressOf cboFund_SelectedIndexChanged
            cboFund.DataSource = Nothing
            cboFund.DataSource = dt
            cboFund.DisplayMember = "DMV2_Number"
            cboFund.ValueMember = "DMV2_Number"
            AddHandler cboFund.SelectedIndexChanged, AddressOf cboFund_SelectedIndexChanged
        End Using
    End Sub

    ''' <summary>
    ''' Keeps at least one box checked: unchecking AP while payroll is unchecked re-checks payroll,
    ''' whose own handler then refreshes the sums.
    ''' </summary>
    Private Sub chkIncludeAP_CheckStateChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles chkIncludeAP.CheckStateChanged
        If IsFormLoaded Then
            If (chkIncludePayroll.CheckState = System.Windows.Forms.CheckState.Unchecked) And (chkIncludeAP.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
                chkIncludePayroll.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                FillAmounts()
            End If
        End If
    End Sub

    Private Sub chkIncludePayroll_CheckStateChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles chkIncludePayroll.CheckStateChanged
        If IsFormLoaded Then
            If (chkIncludePayroll.CheckState = System.Windows.Forms.CheckState.Unchecked) And (chkIncludeAP.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
                chkIncludeAP.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                FillAmounts()
            End If
        End If
    End Sub

    Private Sub cboBudgetYear_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles cboBudgetYear.SelectedIndexChanged
        If IsFormLoaded Then
            ' The current fund is remembered before the list is rebuilt so it can be reselected
            ' for the new year.
            If cboFund.Items.Count > 0 Then
                Dim FundValue As String
                FundValue = cboFund.SelectedValue.ToString
                FillCboFunds()
                If cboFund.Items.Count = 2 Then
                    cboFund.SelectedIndex = 1
                    cboFund.Enabled = False
                Else
                    ' A fund the new year lacks leaves no selection, so "All" is taken instead.
                    cboFund.Enabled = True
                    cboFund.SelectedValue = FundValue
                    If cboFund.SelectedIndex < 0 Then cboFund.SelectedIndex = 0
                End If
                FillAmounts()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an optional fund filter and a DMV5 range filter, runs one aggregate query, then fills
    ''' the labels and the two meters.
    ''' </summary>
    Private Sub FillAmounts()
        Dim Sql As String
        Dim WarrantAmount As Decimal
        Dim ReqEncAmount As Decimal
        Dim BudAmount As Decimal
        Dim dr As DataTableReader
        Dim FundWhereClause As String
        Dim PayrollWhereClause As String
        Dim Params As String()

        ' Index 0 is "All", so only a real fund adds the filter and its parameter; otherwise
        ' FundWhereClause stays Nothing, which the & operator joins as an empty string.
        If cboFund.SelectedIndex > 0 Then
            FundWhereClause = " AND Cast(DMV2_number as Integer) = @Fund"
            Params = New String() {"@BudgetYear", cboBudgetYear.SelectedValue.ToString(), "@Fund", cboFund.SelectedValue.ToString()}
        Else
            Params = New String() {"@BudgetYear", cboBudgetYear.SelectedValue.ToString()}
        End If

        ' Both boxes checked means no DMV5 filter; AP alone keeps codes below 100 or above 299;
        ' the remaining case keeps 100 through 299, so code 150 falls in the second group and 300
        ' in the first.
        If (chkIncludeAP.CheckState = System.Windows.Forms.CheckState.Checked) And (chkIncludePayroll.CheckState = System.Windows.Forms.CheckState.Checked) Then
            PayrollWhereClause = ""
        ElseIf chkIncludeAP.CheckState = System.Windows.Forms.CheckState.Checked Then
            PayrollWhereClause = " AND (Cast(DMV5_Number as Integer) < 100 OR Cast(DMV5_Number as Integer) > 299)"
        Else
            PayrollWhereClause = " AND (Cast(DMV5_Number as Integer) > 99 AND Cast(DMV5_Number as Integer) < 300)"
        End If

        ' With no matching rows each SUM is NULL, so ISNULL turns it into 0.
        Sql = "SELECT ISNULL(SUM(Budg_Amount), 0) as BudgAmt, ISNULL(SUM(BUDG_reqamt), 0) as ReqAmt, ISNULL(SUM(BUDG_encamt), 0) as EncAmt, ISNULL(SUM(BUDG_waramt), 0) as WarAmt FROM Budg_Info WHERE BUDG_year = @BudgetYear" & FundWhereClause & PayrollWhereClause

        Using da = New DataAccess(logger)
            dr = da.GetDataTable(Sql, Params, 120).CreateDataReader
        End Using

        While dr.Read
            Label6.Text = Format(dr.Item("BudgAmt"), "###,###,###,###,###,##0.00")
            Label8.Text = Format(dr.Item("ReqAmt"), "###,###,###,###,###,##0.00")
            Label9.Text = Format(dr.Item("EncAmt"), "###,###,###,###,###,##0.00")
            Label10.Text = Format(dr.Item("WarAmt"), "###,###,###,###,###,##0.00")
            ' Spending is requisitions plus encumbrances plus warrants, and the remaining balance
            ' below is budget minus that.
            ReqEncAmount = CDec(dr.Item("ReqAmt")) + CDec(dr.Item("EncAmt")) + CDec(dr.Item("WarAmt"))
            BudAmount = dr.Item("BudgAmt")
            Label11.Text = Format(BudAmount - ReqEncAmount, "###,###,###,###,##0.00")

            ' Green shows spending as a share of budget when under budget, red shows budget as a
            ' share of spending when over: budget 1000 with spending 250 gives green 25 and red 0,
            ' while spending 1250 gives green 100 and red 80.
            If BudAmount > ReqEncAmount Then
                ' A zero budget that still exceeds spending means spending is negative, so the
                ' meters are set to green 0 and red 100.
                If BudAmount = 0 Then
                    GreenProgress.FloodPercent = 0
                    RedProgress.FloodPercent = 100
                ElseIf ReqEncAmount = 0 Then
                    GreenProgress.FloodPercent = 100
                    RedProgress.FloodPercent = 0
                Else
                    RedProgress.FloodPercent = 0
                    GreenProgress.FloodPercent = (ReqEncAmount / BudAmount) * 100
                End If
            ElseIf BudAmount <= 0 Then
                GreenProgress.FloodPercent = 100
                RedProgress.FloodPercent = 100
                MsgBox("Total Budget Amount is currently less than or equal to Zero." & vbCrLf & vbCrLf & " Percentage amounts on graph meters will both show 100 Percent until corrected.", vbOKOnly + vbExclamation, "Trends Superintendent's Screen")
            Else
                If ReqEncAmount = 0 Then
                    GreenProgress.FloodPercent = 0
                    RedProgress.FloodPercent = 0
                Else
                    GreenProgress.FloodPercent = 100
                    RedProgress.FloodPercent = (BudAmount / ReqEncAmount) * 100
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Recomputes the sums for the newly chosen fund once the form has loaded.
    ''' </summary>
    Private Sub cboFund_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles cboFund.SelectedIndexChanged
        If IsFormLoaded Then
            FillAmounts()
        End If
    End Sub

    Private Sub btnExit_Click(eventSender As Object, eventArgs As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
