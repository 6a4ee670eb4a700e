Namespace CYBELIO.Trends.Common

    ''' <summary>How a module shows itself when loaded.</summary>
    Public Enum ModuleLoadStyle
        ''' <summary>Opens the module's start form as a window of its own, owned by the caller's form.</summary>
        StartForm
    End Enum

    ''' <summary>The .NET modules: the value is the menu key less 998000 (e.g. 998024 is Requisitions).</summary>
    Public Enum TrendsModules
        PaymentsAP = 1
        Budget = 2
        DimSetup = 5
        EmpInfo = 6
        FinancialReports = 7
        SystemSetup = 8
        Inventory = 9
        InventoryReports = 10
        PayrollAuth = 11
        PurchaseOrdersPR = 13
        PayrollQuickEntry = 14
        PurchaseOrdersAP = 18
        Email = 19
        PayrollMaintenance = 20
        Requisitions = 24
        ReqConvert = 25
        ReqReviewer = 26
        UserSetup = 28
        Rollover = 31
    End Enum

    ''' <summary>A menu entry's action type: 0 opens a sub-menu; the others run the entry.</summary>
    Public Enum TrendsMenuType
        ContextMenu = 0
        StreamLineMenu = 1
    End Enum

    Public Class ModuleLoadOptions
        Public Sub New(loadStyle As ModuleLoadStyle, startupForm As String, owner As IWin32Window)
            Me.LoadStyle = loadStyle
            Me.StartupForm = startupForm
            Me.Owner = owner
        End Sub

        Public ReadOnly Property LoadStyle As ModuleLoadStyle
        ''' <summary>The name of the form to open; blank or Nothing for the module's main form.</summary>
        Public ReadOnly Property StartupForm As String
        Public ReadOnly Property Owner As IWin32Window
    End Class

    ''' <summary>A module that the menu bar loads into this process.</summary>
    Public Interface ITrendsModule
        ''' <summary>Opens the module and returns the handle of its window (0 when nothing opened).</summary>
        Function LoadModule(options As ModuleLoadOptions) As Integer
        ''' <summary>Raised when the module's window closes; the argument is the module class's name.</summary>
        Event ModuleClosing As EventHandler(Of String)
    End Interface

    ''' <summary>
    ''' The shared body of the .NET modules: each opens its start form, a window titled with the
    ''' module's name, and reports its closing.
    ''' </summary>
    Public MustInherit Class TrendsModuleBase
        Implements ITrendsModule, IDisposable

        Private WithEvents startForm As Form

        Protected Sub New(businessLogic As Business.IBusinessLogic, title As String)
            Me.BusinessLogic = businessLogic
            Me.Title = title
        End Sub

        Public ReadOnly Property BusinessLogic As Business.IBusinessLogic
        Public ReadOnly Property Title As String

        Public Event ModuleClosing As EventHandler(Of String) Implements ITrendsModule.ModuleClosing

        Public Function LoadModule(options As ModuleLoadOptions) As Integer Implements ITrendsModule.LoadModule
            If startForm Is Nothing OrElse startForm.IsDisposed Then
                Dim formName = If(String.IsNullOrEmpty(options.StartupForm), "frmMain", options.StartupForm)
                startForm = New Form With {.Name = formName, .Text = Title, .StartPosition = FormStartPosition.CenterScreen,
                                           .Size = New Size(900, 600)}
                BusinessLogic?.Logger?.Information("Module {Module} opens {Form}", Me.GetType().Name, formName)
            End If
            Dim ownerForm = TryCast(options.Owner, Form)
            If options.LoadStyle = ModuleLoadStyle.StartForm AndAlso ownerForm IsNot Nothing Then startForm.Owner = ownerForm
            startForm.Show()
            startForm.Activate()
            Return startForm.Handle.ToInt32()
        End Function

        Private Sub startForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles startForm.FormClosed
            RaiseEvent ModuleClosing(Me, Me.GetType().Name)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If startForm IsNot Nothing AndAlso Not startForm.IsDisposed Then startForm.Dispose()
            startForm = Nothing
        End Sub
    End Class
End Namespace
