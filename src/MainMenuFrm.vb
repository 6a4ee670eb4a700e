' Main toolbar form. The constructor applies the theme and starts a background loop that refreshes
' the bar on the UI thread every two seconds. The Load handler builds the legacy menu, then runs
' sync routines, fiscal-year dimension checks and account checks, each logging its own failures.
' The MFA prompt runs after all of them. RegisterMainMenuProxy unregisters and then re-registers a
' helper executable that sits beside the application.
Imports System.ServiceProcess
Imports C1.Win.C1FlexGrid.Util.MVVM
Imports C1.Win.C1Command
Imports Serilog
Imports CYBELIO.Winforms
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Business.Services
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Data.DataStores
Imports CYBELIO.Trends.Business.V1.Models.Auth
Imports UpdateClient.Services
Imports CYBELIO.Utils.SFTP
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Utils.WinApi

Partial Friend Class MainMenuFrm
    Inherits Form

    Dim WithEvents btnMain As Button
    Dim WithEvents HideOrFadeContextMenu As ContextMenuStrip
    Dim WithEvents mnuItemAutoHide As ToolStripMenuItem
    Dim WithEvents mnuItemAutoFade As ToolStripMenuItem
    Private WithEvents ctxCYBELIO As ContextMenuStrip
    Private WithEvents tsTextBox As ToolStripTextBox
    Private WithEvents cboUsers As ToolStripComboBox
    Private WithEvents ToolTip1 As ToolTip
    Private WithEvents Com1Open As OpenFileDialog
    Public WithEvents tmrHideOrFadeBar As Timer
    Public WithEvents timerLockout As Timer
    Public WithEvents timerNotify As Timer
    ''' <summary>
    ''' Enabled only in the Load handler, once the menu structure has been built successfully.
    ''' </summary>
    Public WithEvents timerMisc As Timer
    Public WithEvents timerNotificationFlash As Timer

    Private Property BoldCodeStamp As Date

    ''' <summary>
    ''' Read from Module1 once, when the form is constructed; the Load handler writes MouseLastSeen
    ''' through it.
    ''' </summary>
    Private ReadOnly Property MainMenuSettings As MainMenuSettings = Module1.MainMenuSettings

    Private Property LoadName As String

    Private Property DataAccess As IDataAccess

    ''' <summary>
    ''' Sent to the form's own handle in Load, so F12 becomes the hotkey that activates this window.
    ''' </summary>
    Private Const WM_SETHOTKEY As Integer = &H32
    Private Const VK_F12 As Integer = &H7B

    Private notificationPlayed As Boolean = False

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Keeps every extended style from the base parameters and adds one more bit.
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run before setTheme and the menu-strip naming, because both touch
    ''' controls it creates. The theme handler is subscribed first, then applied once so the initial
    ''' look matches.
    ''' </summary>
    Public Sub New(businessLogic As IBusinessLogic)
        InitializeComponent()
        Me.businessLogic = businessLogic
        logger = businessLogic.Logger.ForContext(Of MainMenuFrm)()
        Me.DataAccess = businessLogic.DataAccess
        AddHandler GlobalVars.ThemeChanged, AddressOf setTheme
        MainContextMenuStrip.Name = "MainContextMenuStrip"
        setTheme()
        ' Never ends. Each RefreshBar call is marshalled to the UI thread and skipped once AppExit
        ' is set. Exceptions are swallowed so a failed refresh cannot stop later ones.
        Task.Run(Sub()
                     While True
                         Try
                             Me.InvokeIfRequired(Sub()
                                                     If Not GlobalVars.AppExit Then
                                                         RefreshBar()
                                                     End If
                                                 End Sub)
                         Catch ex As Exception
                         End Try
                         Threading.Thread.Sleep(2000)
                     End While
                 End Sub)
        InitHideAndFadeSettings()
    End Sub

    ''' <summary>
    ''' Returns True only when registration finishes within the timeout. A failed or timed-out
    ''' unregistration is just logged. A registration exception is rethrown wrapped. A timeout, or a
    ''' missing executable, returns False.
    ''' </summary>
    Private Function RegisterMainMenuProxy() As Boolean
        Dim strMainMenuProxy As String = IO.Path.Combine(Application.StartupPath, "MainMenuProxy.exe")

        If IO.File.Exists(strMainMenuProxy) Then
            Try
                logger.Here().Information($"Unregistering MainMenuProxy '{strMainMenuProxy}'.")
                Dim sproc As Process = Process.Start(strMainMenuProxy, "/unregserver")
                ' 20 * 1000 is 20000 ms. WaitForExit returns False on timeout and leaves the
                ' process running.
                If sproc.WaitForExit(20 * 1000) Then
                    logger.Here().Information($"MainMenuProxy successfully unregistered.")
                Else
                    logger.Here().Warning($"Unable to unregister MainMenuProxy.")
                End If
            Catch ex As Exception
                logger.Here().Warning(ex, $"Exception while unregistering MainMenuProxy")
            End Try
            Try
                logger.Here().Information($"Registering MainMenuProxy '{strMainMenuProxy}'.")
                Dim sproc As Process = Process.Start(strMainMenuProxy, "/regserver")
                If sproc.WaitForExit(20 * 1000) Then
                    logger.Here().Information($"MainMenuProxy successfully registered.")
                    Return True
                Else
                    logger.Here().Error($"Unable to register MainMenuProxy.")
                End If
            Catch ex As Exception
                logger.Here().Error(ex, $"Exception while registering MainMenuProxy")
                Throw New Exception("Exception while registering MainMenuProxy", ex)
            End Try
        Else
            logger.Here().Error($"Cannot find '{strMainMenuProxy}'.")
            MessageBox.Show("Cannot find MainMenuProxy.exe.  Please contact Trends support.", "Trends", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Exit is only requested; the function still returns False to its caller.
            Application.Exit()
        End If
    End Function


    Private Sub MainMenuFrm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try


            ' Stays True while the menu is built and is cleared only on the success path.
            InitSW = True
            setMainButtonText()

            If (GlobalVars.UserID = 32) Or GlobalVars.CYBELIOLoggedInAsUser Then
                CYBELIOSpecific()
            End If

            AddHandler GlobalVars.MainMenuButtonTextChanged, AddressOf setMainButtonText

            CYBELIO.Trends.Utils.WinApi.WinApi.SendMessage(Me.Handle.ToInt32, WM_SETHOTKEY, VK_F12, 0)
            ' Declares a local DataAccess that shadows the form's property, so the update below
            ' uses this instance, which is disposed at End Using.
            Using DataAccess = New DataAccess(logger)
                Dim MainMenuSQL As String

                modSettings.SaveSettingDB("Trends", "Settings", "MICRLic", True)
                Me.Show()

                ' On failure the shutdown flag may be saved, the form closed, and End stops the
                ' whole process at once, so nothing after this runs.
                If Not BuildTrendsMenuLegacy() Then
                    logger.Here().Fatal("Failed to build menu structure.")
                    If GlobalVars.BadShutDown = False Then modSettings.SaveSettingDB("Trends", "Settings", "BadShutdown", False)
                    Me.Close()
                    End
                Else
                    ' Parameterized update that resets the lock-request count to 0 for the
                    ' logged-in user's row.
                    MainMenuSQL = "UPDATE Passwrds Set Pass_Locked_ReqNum = 0 WHERE Pass_autoinc_Key = @Pass_autoinc_Key"
                    DataAccess.ExecuteCommand(MainMenuSQL, {"@Pass_autoinc_Key", GlobalVars.UserID}, 120)
                    InitSW = False
                    timerMisc.Enabled = True
                End If

                Me.Label3.Text = ""
                IsFormLoaded = True
            End Using
            ' Runs outside the Using block, after the menu is built and the form is marked loaded.
            doSyncRoutines()
            MainMenuSettings.MouseLastSeen = Date.Now


            Try
                'Check to see if we need an auto dim update
                If (GlobalVars.UserProfile >= 1) And (GlobalVars.CareerTech = False) And (GlobalVars.ArchiveDB = False) Then


                    Dim MyFilesVerify As String
                    Dim OtherFileVerify As String

                    ' The year is prefixed to the file name, so a fiscal year of 30 checks
                    ' 30Dim_Verify.txt and then 31Dim_Verify.txt in the work directory.
                    MyFilesVerify = IO.Path.Combine(GlobalVars.WrkDir, GlobalVars.SysFiscalYear & "Dim_Verify.txt")
                    OtherFileVerify = IO.Path.Combine(GlobalVars.WrkDir, (GlobalVars.SysFiscalYear + 1) & "Dim_Verify.txt")

                    If System.IO.File.Exists(MyFilesVerify) Then
                        Dim fileReader As System.IO.FileInfo = New System.IO.FileInfo(MyFilesVerify)

                        ' The file's last write time goes in at minute precision, and the year
                        ' decides which dimensions get updated.
                        If DoWeNeedDimUpdate(fileReader.LastWriteTime.ToString("yyyy-MM-dd HH:mm"), GlobalVars.SysFiscalYear) Then
                            doDimUpdate(GlobalVars.SysFiscalYear)
                        End If
                    End If

                    ' The next year is checked on its own, so both years can be updated in one
                    ' load.
                    If System.IO.File.Exists(OtherFileVerify) Then
                        Dim fileReader As System.IO.FileInfo = New System.IO.FileInfo(OtherFileVerify)

                        If DoWeNeedDimUpdate(fileReader.LastWriteTime.ToString("yyyy-MM-dd HH:mm"), GlobalVars.SysFiscalYear + 1) Then
                            doDimUpdate(GlobalVars.SysFiscalYear + 1)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Only the message is logged, and the rest of the load continues.
                logger.Here().Error($"An error occurred doing an auto dim update in form load of main menu. {vbNewLine}{vbNewLine}" _
                                    & $"Error:{ex.Message}")

            End Try


            Try
                ' Both checks share one Try, so a throw in the first skips the second.
                CheckForAccountsUsedThatDontMatchFiscalYear()
                CheckForAccountsUsedThatDontExist()
            Catch ex As Exception
                logger.Here().Error($"An error occurred doing check of dims outside of fiscal years. {vbNewLine}{vbNewLine}" _
                                    & $"Error:{ex.Message}")

            End Try


        Catch ex As Exception
            ' The MFA block below sits outside this Try, so it runs even when the load steps fail.
            logger.Here().Error($"An error occurred. {vbNewLine}{vbNewLine}" _
                                    & $"Error:{ex.Message}")

        End Try


        Try
            ' The optional-MFA path applies only to users with payroll-processing access, and
            ' never for school ID "568". The two conditions differ on InstMFAMandatory, so at most
            ' one prompt appears.
            If GlobalVars.InstMFAMandatory = False And GlobalVars.PayrollProcessingAccess = True And GlobalVars.UserMFASetup = False And Not GlobalVars.School_ID = "568" Then
                MessageBox.Show("Please set up Multi Factor Authentication (MFA) and restart Trends to regain access to the restricted payroll screens." & vbNewLine & vbNewLine & "You can access this setup screen by navigating to: " & vbNewLine & "Trends > Utilities > Setup Multi Factor Authentication" & vbNewLine & vbNewLine & "You will now be redirected to the MFA setup screen.", "Trends Security Manager")

                Dim mfaFrm As New CYBELIO.Trends.Winforms.Forms.frmMFASetup(businessLogic)

                ' Shown modelessly, so the Load handler finishes while the setup form stays open.
                mfaFrm.Show()
            End If

            ' When MFA is mandated, any user without MFA set up is prompted, whatever their
            ' payroll access.
            If GlobalVars.InstMFAMandatory = True And GlobalVars.UserMFASetup = False Then
                MessageBox.Show("Please set up Multi Factor Authentication (MFA) and restart Trends to regain access to the restricted payroll screens." & vbNewLine & vbNewLine & "You can access this setup screen by navigating to: " & vbNewLine & "Trends > Utilities > Setup Multi Factor Authentication" & vbNewLine & vbNewLine & "You will now be redirected to the MFA setup screen. This requirement has been mandated by an administrator at your school.", "Trends Security Manager")

                Dim mfaFrm As New CYBELIO.Trends.Winforms.Forms.frmMFASetup(businessLogic)

                mfaFrm.Show()
            End If

        Catch ex As Exception
            logger.Here().Error($"An error occurred doing MFA Check. {vbNewLine}{vbNewLine}" _
                                    & $"Error:{ex.Message}")

        End Try
    End Sub

End Class
