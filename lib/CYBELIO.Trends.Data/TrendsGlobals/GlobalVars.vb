Imports Serilog

Namespace CYBELIO.Trends.Data.TrendsGlobals
    ''' <summary>
    ''' The state shared by the whole program: the signed-in user, the system (SYS_INFO), the
    ''' workstation and the bar. The program imports this class, so its members are also used
    ''' unqualified.
    ''' </summary>
    Public Class GlobalVars

        ''' <summary>Raised when ThemeName changes.</summary>
        Public Shared Event ThemeChanged()
        ''' <summary>Raised when SysIdCaption, the text of the bar's main button, changes.</summary>
        Public Shared Event MainMenuButtonTextChanged()

        Public Shared Logger As ILogger = Log.Logger

#Region "User"
        Public Shared UserID As Integer
        Public Shared UserName As String = ""
        Public Shared UserPassword As String = ""
        Public Shared UserFullName As String = ""
        ''' <summary>0 user, 1 and up supervisor levels, 3 administrator.</summary>
        Public Shared UserProfile As Integer
        Public Shared UserGrpID As Integer
        Public Shared GrpAcctKey As Integer
        Public Shared HasAllFunds As Boolean
        Public Shared UserMFASetup As Boolean
        Public Shared PassBackupApprover As Integer
        Public Shared UserApprover As Integer
        Public Shared UserReviewer As Integer
        Public Shared UserRevLevel As Short
        Public Shared UserRevFrm As Short
        Public Shared isMando As Short
        ''' <summary>"R" reviewer, "A" approver, "" neither (APRV_Names.APRV_Level).</summary>
        Public Shared IsUserRevApprv As String = ""
        Public Shared GodMode As Boolean
        ''' <summary>The support administrator is signed in as another user.</summary>
        Public Shared CYBELIOLoggedInAsUser As Boolean
        Public Shared PayrollProcessingAccess As Boolean
        Public Shared APChecksAccess As Boolean
        Public Shared PRPurchaseOrdersAccess As Boolean
        Public Shared APPurchaseOrdersAccess As Boolean
        Public Shared menuPermissions As New List(Of TrendsMenuPermissionItem)
        ''' <summary>The funds the user may use: (1, n) number and description, (2, n) number; n from 1 to TotFunds.</summary>
        Public Shared AvailFunds(2, 0) As String
        Public Shared TotFunds As Integer
#End Region

#Region "System"
        Public Shared DBName As String = "TrendsSQL"
        Public Shared SysIdNum As Integer
        Public Shared SysIdName As String = ""
        Public Shared SysFiscalYear As Short
        Public Shared SqlEngineType As Short
        Public Shared ActualSQLEngineVersion As String = ""
        Public Shared Dist_Id_Num As String = ""
        Public Shared School_ID As String = ""
        Public Shared ServerPath As String = ""
        Public Shared ServerName As String = ""
        Public Shared SystemSMTPFrom As String = ""
        ''' <summary>The key that encrypts employee data (SYS_INFO.SYSI_Guid).</summary>
        Public Shared ADPCGUID As String = ""
        Public Shared ServiceCatalog As Integer
        Public Shared TreasurySw As Short
        Public Shared NotASchool As Boolean
        Public Shared CareerTech As Boolean
        Public Shared ArchiveDB As Boolean
        Public Shared InstMFAMandatory As Boolean
        Public Shared SystemLockDown As Boolean
        Public Shared MICRlic As Boolean
        Public Shared ImmediateAction As Short
        Public Shared TotFTPDays As Integer
        Public Shared cmdModWrkstationPath As String = ""
        ''' <summary>The SysIdNums of the schools that run special payrolls.</summary>
        Public Shared SpecialPayrollSchools As New List(Of Integer)

        ''' <summary>The licence archive of this school on the server: ServerPath\SCHOLnnn.cmp.</summary>
        Public Shared ReadOnly Property ServerLicensePath As String
            Get
                Return ServerPath.TrimEnd("\"c, "/"c) & $"\Schol{School_ID.PadLeft(3, "0"c)}.cmp"
            End Get
        End Property

        Private Shared _sysFriendlyName As String = ""
        ''' <summary>SYS_INFO.SYSI_FriendlyName; when set it is also the bar's caption.</summary>
        Public Shared Property SysFriendlyName As String
            Get
                Return _sysFriendlyName
            End Get
            Set(value As String)
                _sysFriendlyName = If(value, "")
                SysIdCaption = If(_sysFriendlyName <> "", _sysFriendlyName, SysIdName)
            End Set
        End Property

        Private Shared _sysIdCaption As String = ""
        ''' <summary>The text of the bar's main button ("Archive DB" on an archive database).</summary>
        Public Shared Property SysIdCaption As String
            Get
                Return _sysIdCaption
            End Get
            Set(value As String)
                If value = _sysIdCaption Then Return
                _sysIdCaption = If(value, "")
                RaiseEvent MainMenuButtonTextChanged()
            End Set
        End Property
#End Region

#Region "Workstation and bar"
        Public Shared ComputerNM As String = Environment.MachineName
        ''' <summary>The program's folder, ending with a backslash once Module1 has set it.</summary>
        Public Shared WrkDir As String = ""
        Public Shared WinSysDir As String = ""
        Public Shared BadShutDown As Boolean
        Public Shared AppExit As Boolean
        ''' <summary>Pending reviews, pending approvals, rejected, approved requisitions, archive due.</summary>
        Public Shared NotificationSwitches(4) As Boolean
        ''' <summary>"Light" or "Dark", after the current theme's icons.</summary>
        Public Shared ThemeDarkLight As String = "Light"

        Private Shared _themeName As String = "CybelioMacBlue"
        Public Shared Property ThemeName As String
            Get
                Return _themeName
            End Get
            Set(value As String)
                If value = _themeName Then Return
                _themeName = value
                RaiseEvent ThemeChanged()
            End Set
        End Property
#End Region

        ''' <summary>One menu entry the user may reach: its four level keys, name, access and licence.</summary>
        Public Class TrendsMenuPermissionItem
            Public Property ItemTopLevelID As Integer
            Public Property ItemMidLevelID As Integer
            Public Property ItemBottomLevelID As Integer
            Public Property ItemSubLevelID As Integer
            Public Property ItemName As String
            Public Property ItemReadOnly As Boolean
            Public Property Licensed As Boolean
            Public Property TrendsDLLName As String
        End Class
    End Class
End Namespace
