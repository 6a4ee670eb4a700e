' Plain stand-ins for the suite's own .NET modules, which cannot be had here: each opens a blank
' start form. The menu bar opens them by reflection (MainMenuFrm.GetModuleType). Each is the
' shared TrendsModuleBase under its own name and title: the name is what its closing reports, the
' title what its start form shows.
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Common

Namespace TrendsFinancialReports
    ''' <summary>
    ''' Each class here has only a constructor that takes an IBusinessLogic. There is no
    ''' parameterless constructor, so any code that creates one must pass exactly one such argument.
    ''' </summary>
    Public Class FinancialReportsModule
        Inherits TrendsModuleBase
        ''' <summary>
        ''' The business logic object goes to the base constructor unchanged; this class keeps no
        ''' state of its own.
        ''' </summary>
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Financial Reports")
        End Sub
    End Class
End Namespace

Namespace TrendsSystemSetup
    ''' <summary>
    ''' The full type name is the namespace plus the class, here
    ''' TrendsSystemSetup.TrendsSystemSetupModule.
    ''' </summary>
    Public Class TrendsSystemSetupModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Trends System Setup")
        End Sub
    End Class
End Namespace

Namespace TrendsBudget
    ''' <summary>
    ''' The title passed below is "Budgeting Setup", which differs from the Budget part of the class
    ''' name.
    ''' </summary>
    Public Class TrendsBudgetModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Budgeting Setup")
        End Sub
    End Class
End Namespace

Namespace TrendsRequisitions
    ''' <summary>
    ''' The class name repeats its namespace, so its full name is
    ''' TrendsRequisitions.TrendsRequisitions, with no Module suffix.
    ''' </summary>
    Public Class TrendsRequisitions
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Requisitions")
        End Sub
    End Class
End Namespace

Namespace TrendsReqReviewer
    ''' <summary>
    ''' This follows the same pattern as Requisitions: the namespace and class share the name
    ''' TrendsReqReviewer.
    ''' </summary>
    Public Class TrendsReqReviewer
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Requisitions Review")
        End Sub
    End Class
End Namespace

Namespace TrendsReqConvert
    ''' <summary>
    ''' The title spells out Requisitions Convert; the class name uses the shortened ReqConvert.
    ''' </summary>
    Public Class TrendsReqConvert
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Requisitions Convert")
        End Sub
    End Class
End Namespace

Namespace TrendsPayrollAuthorization
    ''' <summary>
    ''' The namespace and class are both TrendsPayrollAuthorization; the title drops the Trends
    ''' prefix.
    ''' </summary>
    Public Class TrendsPayrollAuthorization
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Payroll Authorization")
        End Sub
    End Class
End Namespace

Namespace TrendsEmployeeInformation
    ''' <summary>
    ''' This one carries the Module suffix, like the system setup, budget and payroll maintenance
    ''' classes.
    ''' </summary>
    Public Class TrendsEmployeeInformationModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Employee Information")
        End Sub
    End Class
End Namespace

Namespace TrendsPayrollEmail
    ''' <summary>
    ''' The full name is TrendsPayrollEmail.TrendsPayrollEmail; the title is "Payroll Email".
    ''' </summary>
    Public Class TrendsPayrollEmail
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Payroll Email")
        End Sub
    End Class
End Namespace

Namespace TrendsPurchaseOrdersPR
    ''' <summary>
    ''' Despite the PurchaseOrdersPR name, the title shown is "Payroll Purchase Orders".
    ''' </summary>
    Public Class TrendsPurchaseOrdersPRModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Payroll Purchase Orders")
        End Sub
    End Class
End Namespace

Namespace TrendsPurchaseOrdersAP
    ''' <summary>
    ''' The AP class is titled simply "Purchase Orders", with no AP in the title.
    ''' </summary>
    Public Class TrendsPurchaseOrdersAP
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Purchase Orders")
        End Sub
    End Class
End Namespace

Namespace TrendsPayrollMaintenance
    ''' <summary>
    ''' The title "Payroll Maintenance" matches the class name minus its Trends prefix and Module
    ''' suffix.
    ''' </summary>
    Public Class TrendsPayrollMaintenanceModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Payroll Maintenance")
        End Sub
    End Class
End Namespace

Namespace TrendsPayrollQuickEntry
    ''' <summary>
    ''' This is titled "Payroll Quick Entry"; the constructor has the same single-argument shape as
    ''' every other class here.
    ''' </summary>
    Public Class TrendsPayrollQuickEntryModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Payroll Quick Entry")
        End Sub
    End Class
End Namespace

Namespace TrendsPaymentsAP
    ''' <summary>
    ''' The full name is TrendsPaymentsAP.TrendsPaymentsAP; the title is just "Payments".
    ''' </summary>
    Public Class TrendsPaymentsAP
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Payments")
        End Sub
    End Class
End Namespace

Namespace TrendsAccountsPayableSetup
    ''' <summary>
    ''' The title spells out "Accounts Payable Setup", which the class name also contains.
    ''' </summary>
    Public Class TrendsAccountsPayableSetupModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Accounts Payable Setup")
        End Sub
    End Class
End Namespace

Namespace TrendsRollover
    ''' <summary>
    ''' This is one of the titles that keeps the word Trends: "Trends Rollover".
    ''' </summary>
    Public Class TrendsRolloverModule
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Trends Rollover")
        End Sub
    End Class
End Namespace

Namespace TrendsUserSetup
    ''' <summary>
    ''' The namespace and class are both TrendsUserSetup, titled "User Setup".
    ''' </summary>
    Public Class TrendsUserSetup
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "User Setup")
        End Sub
    End Class
End Namespace

Namespace TrendsInventory
    ''' <summary>
    ''' The full name is TrendsInventory.TrendsInventory.
    ''' </summary>
    Public Class TrendsInventory
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Inventory")
        End Sub
    End Class
End Namespace

Namespace TrendsInventoryReports
    ''' <summary>
    ''' This one follows the same pattern as the class above it, titled "Inventory Reports".
    ''' </summary>
    Public Class TrendsInventoryReports
        Inherits TrendsModuleBase
        Public Sub New(businessLogic As IBusinessLogic)
            MyBase.New(businessLogic, "Inventory Reports")
        End Sub
    End Class
End Namespace
