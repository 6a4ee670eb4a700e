' Runs the logon form's startup in a fixed order: it clears a global flag, hides any visible main
' menu, stores the system directory, prefills the saved user name, shows the form, checks the
' tables once, refreshes the updater executable and, when built for a preselected user, logs that
' user in. Each helper except CheckForUpdater logs its failure and rethrows, so LogOnFrm_Load
' stops at the first failing step and shows one message. Both constructors take the business logic
' object and derive the logger and data access from it, so they must run before any load step uses
' them.
Imports System.ComponentModel
Imports System.Threading
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data
Imports CYBELIO.WPF
Imports CYBELIO.Trends.Utils
Imports C1.Win.C1FlexGrid.Design
Imports Autofac
Imports CYBELIO.ThemeManagement
Imports System.Security.Policy
Imports System.Runtime.InteropServices
Imports C1.Win.C1Input
Imports CYBELIO.Winforms
Imports CYBELIO.Trends.Winforms

Imports Serilog

Partial Class LogOnFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by the two-argument constructor and read by HandleTesterLogin as the last load
    ''' step.
    ''' </summary>
    Dim CYBELIOTester As Boolean = False

    Dim CYBELIOTesterSelectedUser As String = ""

    Dim LastUserNameLoginAttemptName As String = ""
    Dim FailedLoginCounterPhone As Integer = 0
    Dim FailedLoginCounterTOTP As Integer = 0
    Dim FailedLoginCounterPassword As Integer = 0
    ''' <summary>
    ''' Keeps the table check to at most one run per form instance, even if Load fires more than
    ''' once.
    ''' </summary>
    Dim CheckTablesExecuted As Boolean = False
    Dim MFA_Code As String = ""
    Dim MFA_Method As Integer = 0
    Dim MFA_Phone As String = ""
    Dim MFA_Secret As String = ""
    Dim MFA_Phone_Sent_Count As Integer = 0
    Dim MFA_Pass_Autoinc_key As Integer = 0
    Dim smsButtonTimerCounter As Integer = 0

    ''' <summary>
    ''' Returns the instance taken from businessLogic in the constructor.
    ''' </summary>
    Private ReadOnly Property dataAccess As IDataAccess
        Get
            Return _dataAccess
        End Get
    End Property

    ''' <summary>
    ''' ConfigureUI shows the form before the table check and updater download, so the window is
    ''' visible while they run. The preselected-user login comes last so it happens after all setup.
    ''' A thrown error skips every later step.
    ''' </summary>
    Private Sub LogOnFrm_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Try
            InitializeGlobalSettings()
            HandleMainMenuVisibility()
            SetWinSysDir()
            LoadUserSettings()
            ConfigureUI()
            CheckTablesIfNeeded()
            CheckForUpdater()
            HandleTesterLogin()

        Catch ex As Exception
            logger.Here().Error($"Error in LogOnFrm_Load: {ex.Message}")
            MessageBox.Show("An error occurred during form load. Please check the logs for details.")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every load, so the flag is False at the start of each logon.
    ''' </summary>
    Private Sub InitializeGlobalSettings()
        Try
            TrendsGlobals.GlobalVars.GodMode = False
        Catch ex As Exception
            logger.Here().Error($"Error in InitializeGlobalSettings: {ex.Message}")
            Throw
        End Try
    End Sub


    Private Sub HandleMainMenuVisibility()
        Try
            ' Only MainMenuFrm is tested for being open and visible; MenuBarFrm is hidden together
            ' with it without its own check.
            If Application.OpenForms("MainMenuFrm") IsNot Nothing AndAlso Application.OpenForms("MainMenuFrm").Visible Then
                Application.OpenForms("MainMenuFrm").Visible = False
                Application.OpenForms("MenuBarFrm").Visible = False
            End If
        Catch ex As Exception
            logger.Here().Error($"Error in HandleMainMenuVisibility: {ex.Message}")
            Throw
        End Try
    End Sub

    Private Sub SetWinSysDir()
        Try
            TrendsGlobals.GlobalVars.WinSysDir = Environment.GetFolderPath(Environment.SpecialFolder.System)
            ' Right yields the final character, so "C:\Windows\System32" becomes
            ' "C:\Windows\System32\" and a path that already ends in "\" is left alone. Mono has
            ' no system folder and gives "", which becomes "\".
            If Strings.Right(TrendsGlobals.GlobalVars.WinSysDir, 1) <> "\" Then
                TrendsGlobals.GlobalVars.WinSysDir = TrendsGlobals.GlobalVars.WinSysDir & "\"
            End If
            ' Saves the normalized path, with its trailing backslash, to the settings store.
            SaveSettingDB("Trends", "Settings", "WinSysPath", TrendsGlobals.GlobalVars.WinSysDir)
        Catch ex As Exception
            logger.Here().Error($"Error in SetWinSysDir: {ex.Message}")
            Throw
        End Try
    End Sub

    Private Sub LoadUserSettings()
        Try
            ' An empty string is used when no user name was saved.
            txtC1Username.Text = GetSettingDB(My.Application.Info.AssemblyName, "StartUp", "UserName", "")
            ' When InitSW is set, the current global user identity is copied into the Tag
            ' properties of four controls.
            If InitSW Then
                txtC1Username.Tag = TrendsGlobals.GlobalVars.UserName
                txtC1Password.Tag = TrendsGlobals.GlobalVars.UserPassword
                Label1.Tag = TrendsGlobals.GlobalVars.UserGrpID
                C1PictureBox1.Tag = TrendsGlobals.GlobalVars.UserID
            End If
        Catch ex As Exception
            logger.Here().Error($"Error in LoadUserSettings: {ex.Message}")
            Throw
        End Try
    End Sub

    Private Sub ConfigureUI()
        Try
            ' Hides the settings button for cloud installations.
            If IsOnCloud = True Then
                btnSettings.Visible = False
            End If
            ' Load runs before the form is shown, and Focus has no effect on a control that is not
            ' visible, so the form is shown first.
            Me.Show()
            txtC1Password.Focus()
        Catch ex As Exception
            logger.Here().Error($"Error in ConfigureUI: {ex.Message}")
            Throw
        End Try
    End Sub

    Private Sub CheckTablesIfNeeded()
        Try

            If Not CheckTablesExecuted Then
                Dim checkTablesTrends As New CheckTables
                checkTablesTrends.CheckTablesTrends(dataAccess, logger)
                CheckTablesExecuted = True
            End If
        Catch ex As Exception
            logger.Here().Error($"Error in CheckTablesIfNeeded: {ex.Message}")
            Throw
        End Try
    End Sub

    Private Sub HandleTesterLogin()
        Try
            If CYBELIOTester Then
                CYBELIOLogin(CYBELIOTesterSelectedUser)
            End If
        Catch ex As Exception
            logger.Here().Error($"Error in HandleTesterLogin: {ex.Message}")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Checks for updater executable and downloads if needed.
    ''' </summary>
    Private Sub CheckForUpdater()
        Try
            ' Construct the path to the UpdateClient.exe file in the WrkDir directory
            Dim updaterPath As String = IO.Path.Combine(TrendsGlobals.GlobalVars.WrkDir, "UpdateClient.exe")
            ' Get the last modification date of the UpdateClient.exe file
            Dim lastDate As Date = IO.File.GetLastWriteTime(updaterPath).Date

            Dim CreatedDate As Date = IO.File.GetCreationTime(updaterPath).Date

            ' Check if the UpdateClient.exe file is missing or
            ' if its creation date is before 4/25/2024
            If Not IO.File.Exists(updaterPath) Or (DateTime.Compare(CreatedDate, New Date(2024, 4, 25)) < 0) Then
                ' Delete the existing UpdateClient.exe file
                If IO.File.Exists(updaterPath) Then
                    IO.File.Delete(updaterPath)
                End If
                ' Download the UpdateClient.exe file from
                ' the SFTP site
                Dim SFTPC As New SFTPClass(SFTPClass.LoginAs.DataTier,
                                          SFTPClass.FTPDirectory.UpdateClient,
                                          TrendsGlobals.GlobalVars.SysIdNum,
                                          TrendsGlobals.GlobalVars.ADPCGUID,
                                          False)

                SFTPC.downloadFileSingle("UpdateClient.exe", updaterPath)
                ' Stamps the creation time with the current time so the new file passes the cutoff
                ' test on the next load and is not downloaded again.
                System.IO.File.SetCreationTime(updaterPath, System.DateTime.Now)

            End If
        Catch ex As Exception
            ' Any error is logged at Information level and swallowed, so an updater problem never
            ' stops the logon, unlike the other load steps.
            logger.Here().Information(ex.Message)
        End Try
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams

        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' ORs one extended-style bit into the styles the base form already requests and keeps
            ' the others.
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property
    ''' <summary>
    ''' The logger is bound to LogOnFrm as its context. The theme is loaded and the login timer
    ''' enabled before the form is shown.
    ''' </summary>
    Public Sub New(ByVal businessLogic As IBusinessLogic)
        Me.InitializeComponent()
        Me.businessLogic = businessLogic
        logger = businessLogic.Logger.ForContext(Of LogOnFrm)()
        Me._dataAccess = businessLogic.DataAccess
        LoadLastTheme()
        loginTimer.Enabled = True
    End Sub


    Public Sub New(ByVal businessLogic As IBusinessLogic, ByVal UserName As String)
        Me.InitializeComponent()
        Me.businessLogic = businessLogic
        logger = businessLogic.Logger.ForContext(Of LogOnFrm)()
        Me._dataAccess = businessLogic.DataAccess
        LoadLastTheme()
        loginTimer.Enabled = True
        ' ToUpper makes this match case-insensitive; the alias is replaced by a fixed account name
        ' before it is stored.
        If UserName.ToUpper() = "CYBELIO ADMIN" Then UserName = "HEO2DVR"
        CYBELIOTesterSelectedUser = UserName
        CYBELIOTester = True

        ' An empty user name ends the whole application at once with End, before the form ever
        ' loads.
        If UserName = "" Then End
    End Sub

End Class
