Namespace CYBELIO.Trends.Common.Enums
    ' Menu codes: the level letter of the dba_Menu_* table (T top, M middle, B bottom) and the row's
    ' autoinc key, as the menu click reads them ("^(T|M|B|S)\d+$", first letter = level). Keys are
    ' those of the menu rights tables; entries those tables do not hold take keys no row uses.

    Public NotInheritable Class TopMenus
        ''' <summary>
        ''' Each code here is T plus digits, so it matches the menu click's pattern and is read as a
        ''' top-level entry. For example, "T5" gives level T and key 5. FilesMenu, which comes
        ''' below, starts with F, so that pattern does not match it.
        ''' </summary>
        Public Const TrendsUpdate As String = "T0"
        Public Const TrendsHelp As String = "T1"
        Public Const TrendsAbout As String = "T2"
        Public Const TrendsExit As String = "T3"
        Public Const Applications As String = "T4"
        Public Const Reports As String = "T5"
        Public Const Utilities As String = "T6"
        Public Const AdminTools As String = "T7"
        ''' <summary>File Locations, whose entry is added under this literal code.</summary>
        Public Const FilesMenu As String = "FilesMenu"
    End Class

    ''' <summary>
    ''' Mid-level codes start with M. The numbers skip values (no M3 to M5, M8 or M19) because each
    ''' number is a row key rather than a position in the menu.
    ''' </summary>
    Public NotInheritable Class MidMenus
        Public Const AccountsPayable As String = "M1"
        Public Const Payroll As String = "M2"
        Public Const FinancialReports As String = "M6"
        Public Const SystemSetup As String = "M7"
        Public Const QueryAnalyzer As String = "M9"
        ''' <summary>
        ''' "M10" and "M1" share a prefix, so codes must be compared as whole strings. A StartsWith
        ''' test on "M1" would also match M10 to M18.
        ''' </summary>
        Public Const LogOff As String = "M10"
        Public Const DisplayCurrentUsers As String = "M11"
        Public Const MoreOptions As String = "M12"
        Public Const PayrollReports As String = "M13"
        Public Const ChangeLoginPassword As String = "M14"
        Public Const Backups As String = "M15"
        Public Const RestoreDatabase As String = "M16"
        Public Const Inventory As String = "M17"
        Public Const InventoryReports As String = "M18"
        Public Const SuperintendentScreen As String = "M20"
        Public Const PerformWorkstationBackup As String = "M21"
        Public Const SendOffsiteBackup As String = "M22"
    End Class

    ''' <summary>
    ''' Bottom-level codes start with B and also skip numbers, for example B8 to B15 and B22 to B33.
    ''' Their keys come from the menu rights tables, so renumbering them would point entries at
    ''' other rows.
    ''' </summary>
    Public NotInheritable Class BtmMenus
        Public Const Checks As String = "B1"
        Public Const Requisitions As String = "B2"
        Public Const ConvertReqstoPOs As String = "B3"
        Public Const PurchaseOrders As String = "B4"
        Public Const Payments As String = "B5"
        Public Const EmployeeInformation As String = "B6"
        Public Const PayrollQuickEntry As String = "B8"
        Public Const AccountsPayableSetup As String = "B15"
        Public Const TrendsSystemSetup As String = "B16"
        Public Const BudgetingSetup As String = "B18"
        Public Const UserSetup As String = "B21"
        Public Const ReviewRequisitions As String = "B22"
        Public Const VoidAccountsPayableCheck As String = "B33"
        Public Const ChangeOrders As String = "B37"
        Public Const VoidPayrollCheck As String = "B38"
        Public Const VendorSetup As String = "B39"
        Public Const JournalEntries As String = "B42"
        Public Const PayrollMaintenance As String = "B47"
        Public Const PayrollSetup As String = "B54"
        ''' <summary>
        ''' B60 to B68 run without a gap. For example, "B68" matches ^(T|M|B|S)\d+$ with level B and
        ''' key 68.
        ''' </summary>
        Public Const NewPayrollAuthorization As String = "B60"
        Public Const NewPayrollProcessing As String = "B61"
        Public Const NewPayrollQuickEntry As String = "B62"
        Public Const NewPayrollPurchaseOrders As String = "B63"
        Public Const Personnel As String = "B64"
        Public Const StaffDevelopment As String = "B65"
        Public Const TrendsContracts As String = "B66"
        Public Const NewPayrollEMailDDeposit As String = "B67"
        Public Const TrendsRollover As String = "B68"
    End Class
End Namespace
