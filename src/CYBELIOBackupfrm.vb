' Runs a database backup through the CYBELIO backup service and shows its progress on a form.
' Backup sets the backup type and restart mode, and then shows the form. Showing the form runs
' Load, which checks that the service is alive. After that, the request is sent by the button,
' straight away, or after a one-minute lockout countdown. BackupViaService subscribes to the
' service's progress, finish and issue events and starts a background worker that tracks the
' request. Those events arrive off the UI thread, so they reach the controls through Invoke
' helpers. Closing unsubscribes the events and, depending on l_closeRestart, reopens the logon
' form or exits the application.
Imports CYBELIO.BoldCode
Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Business
Imports Serilog

Friend Class CYBELIOBackupfrm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by Backup: 0 is a workstation backup and 1 is an offsite backup. It selects the request
    ''' id, the labels and whether the offsite time is stamped.
    ''' </summary>
    Private BackupType As Int16
    Private BackupComment As String = ""
    Dim serviceBackupFinished As Boolean
    Dim catKey As Integer = GlobalVars.ServiceCatalog
    ''' <summary>
    ''' Request key returned by SendServiceBackupRequest. 0 means the send failed, so tracking never
    ''' starts.
    ''' </summary>
    Dim reqKey As Integer = 0
    Dim service As CybelioBackupService = Nothing
    ReadOnly businessLogic As IBusinessLogic
    ''' <summary>
    ''' Restart mode passed to Backup: 0 means interactive, 1 means back up at once and reopen the
    ''' logon form on close, and 2 means count down a lockout, back up and then exit the
    ''' application.
    ''' </summary>
    Dim l_closeRestart As Int16 = 0
    ''' <summary>
    ''' Maps BackupType to the service request id: 0 gives Workstation, 1 gives offsite, and any
    ''' other value gives None.
    ''' </summary>
    Public ReadOnly Property BackupTypeService As Integer
        Get
            If BackupType = 0 Then
                Return CybelioBackupService.RequestIds.Workstation
            ElseIf BackupType = 1 Then
                Return CybelioBackupService.RequestIds.offsite
            Else
                Return CybelioBackupService.RequestIds.None
            End If
        End Get
    End Property

    Sub New(ByVal businessLogic As IBusinessLogic)
        InitializeComponent()
        Me.businessLogic = businessLogic
        Me._logger = businessLogic.Logger.ForContext(Of CYBELIOBackupfrm)()
        Me._dataAccess = businessLogic.DataAccess
    End Sub

    Private ReadOnly Property logger As ILogger

    Private ReadOnly Property dataAccess As IDataAccess

    Private Sub LocalBackupFrm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' catKey is copied from GlobalVars.ServiceCatalog at construction, the same condition
        ' under which Load creates the service, so the handlers are removed only when a service
        ' object was made.
        If catKey > 0 Then
            RemoveHandler service.ReportProgress, AddressOf ServiceProgress
            RemoveHandler service.RequestFinished, AddressOf serviceRequestFinished
            RemoveHandler service.RequestIssue, AddressOf ServiceIssue
        End If
        ' In mode 1 the logon form is shown as this form closes, and in mode 2 the whole
        ' application ends.
        If l_closeRestart = 1 Then
            Dim aForm As New LogOnFrm(businessLogic)
            aForm.Show()
        ElseIf l_closeRestart = 2 Then
            ' Application.Exit raises Closing on every open form, this one too (Mono does not skip it).
            RemoveHandler Me.Closing, AddressOf LocalBackupFrm_Closing
            Application.Exit()
        End If
    End Sub

    Private Sub btnBackupDb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBackup.Click
        btnBackup.Enabled = False
        ' The button is disabled before sending, so a second click cannot issue a second request.
        ' It is not enabled again anywhere in this form.
        If GlobalVars.ServiceCatalog > 0 Then
            BackupViaService()
        End If
    End Sub

    Private Sub LocalBackupFrm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Timers on the main menu form are paused only for interactive use. FormClosing turns
        ' timerMisc and timerLockout back on under the same l_closeRestart = 0 test.
        If l_closeRestart = 0 Then
            CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerMisc.Enabled = False
            CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerNotify.Enabled = False
            CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerLockout.Enabled = False
        End If
        If GlobalVars.ServiceCatalog > 0 Then
            ' Load runs inside Me.Show in Backup, after BackupType has been set, so
            ' SetupFormService sees the chosen type.
            service = New CybelioBackupService(businessLogic)
            Dim serviceMessage = CheckBackupService()
            If serviceMessage <> "" Then
                MsgBox(serviceMessage, vbInformation, "Trends")
                ' Closing here disposes the form. Backup checks IsDisposed right after Show, so no
                ' request is sent after a failed check.
                Me.Close()
            Else
                SetupFormService()
            End If
        End If
    End Sub

    Private Sub LocalBackupFrm_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' When the bar's own closing closes this form, the bar is already gone from OpenForms (a
        ' form leaves it before its FormClosed runs); then there are no timers to restart.
        If l_closeRestart = 0 AndAlso Application.OpenForms("MainMenuFrm") IsNot Nothing Then
            CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerMisc.Enabled = True
            CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm).timerLockout.Enabled = True
        End If
        eventArgs.Cancel = Cancel

    End Sub

    Private Sub lblComment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblComment.Click
        If BackupComment <> "" Then
            BackupComment = ""
        End If
        ' InputBox returns an empty string when cancelled, so cancelling clears any earlier
        ' comment. The comment is sent with the request in BackupViaService.
        BackupComment = InputBox("Please enter a comment to be assigned to this backup.", "Backup Comment")
    End Sub

    Private Sub ServiceIssue(ByVal msg As String)
        ' Cancels the tracking worker and resets the bar to 0. The form stays open, so the message
        ' remains visible to the user.
        bgwCheckProgress.CancelAsync()
        AppendProgress(pbBackupProgress, 0)
        AppendLabel(lblProgress, msg)
        MsgBox(msg, vbInformation, "Trends Backup")
    End Sub

    Private Sub serviceRequestFinished()
        bgwCheckProgress.CancelAsync()
        ' Only offsite backups stamp sys_info with the completion time.
        If BackupType = 1 Then updateLastOffsiteTime()

        MsgBox("Backup Completed!", vbInformation, "Trends Backup")
        ' The finish event comes off the UI thread, so FormEvent marshals the close. Closing then
        ' runs and removes the event handlers.
        FormEvent(Me, True)
    End Sub

    Private Sub ServiceProgress(ByVal progress As Int32, ByVal msg As String)
        ' Values are compared first so that unchanged progress or text skips the synchronous
        ' Invoke round trip to the UI thread.
        If pbBackupProgress.Value <> progress Then
            AppendProgress(pbBackupProgress, progress)
        End If
        If lblProgress.Text <> msg Then
            AppendLabel(lblProgress, msg)
        End If
    End Sub

    Private Delegate Sub CloseformDelegate(ByVal form As Form, ByVal close As Boolean)
    ' Cross-thread call into the UI thread
    Private Sub FormEvent(ByVal form As Form, ByVal Close As Boolean)
        If form.InvokeRequired Then
            ' It's on a different thread, so use Invoke.
            Dim d As New CloseformDelegate(AddressOf FormEvent)
            form.Invoke(d, New Object() {form, Close})
        Else
            If Close Then
                form.Close()
            End If
        End If
    End Sub

    Private Delegate Sub AppendPBDelegate(ByVal PB As ProgressBar, ByVal Value As Integer)
    ' Cross-thread call into the UI thread
    Private Sub AppendProgress(ByVal PB As ProgressBar, ByVal Value As Integer)
        If PB.InvokeRequired Then
            ' It's on a different thread, so use Invoke.
            Dim d As New AppendPBDelegate(AddressOf AppendProgress)
            PB.Invoke(d, New Object() {PB, Value})
        Else
            PB.Value = Value
            Application.DoEvents()
        End If
    End Sub

    Private Delegate Sub AppendLabelDelegate(ByVal LB As Label, ByVal txt As String)
    ' Cross-thread call into the UI thread
    Private Sub AppendLabel(ByVal LB As Label, ByVal txt As String)
        If LB.InvokeRequired Then
            ' It's on a different thread, so use Invoke.
            Dim d As New AppendLabelDelegate(AddressOf AppendLabel)
            LB.Invoke(d, New Object() {LB, txt})
        Else

            LB.Text = txt
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' For example, Backup(1, 2) titles the form "Perform Offsite Backup", hides the button, runs
    ''' the 60-second lockout, and then sends an offsite request. When the backup finishes and the
    ''' form closes, the application exits.
    ''' </summary>
    Public Sub Backup(ByRef BackupId As Int16, Optional ByVal closerestart As Int16 = 0)
        If closerestart <> 0 Then
            l_closeRestart = closerestart
            btnBackup.Visible = False
        End If
        BackupType = BackupId
        If BackupId = 0 Then
            Me.Text = "Perform Workstation Backup"
        End If
        If BackupId = 1 Then
            Me.Text = "Perform Offsite Backup"
            lblLegacyBackup.Text = "This will send a 'Database Backup' to the CYBELIO Remote Server."
        End If
        Me.Show()
        ' Load closes the form when the service check fails: then no request is sent.
        If IsDisposed Then Exit Sub
        If l_closeRestart = 1 Then
            BackupViaService()
        ElseIf l_closeRestart = 2 Then
            LockoutTimer()
        End If
    End Sub

    Private Sub updateLastOffsiteTime()
        ' The stamp is this machine's local time in the form yyyy-MM-dd HH:mm:ss, written to every
        ' sys_info row because the statement has no WHERE clause.
        Dim CmdText As String = String.Format("Update sys_info set sysi_last_offsite = '{0}'", Now.ToString("yyyy-MM-dd HH:mm:ss"))
        dataAccess.ExecuteCommand(CmdText, Nothing, 600)
    End Sub

    Private Sub SetupLockoutPanel(ByVal HideLockoutPanel As Boolean)
        If HideLockoutPanel = False Then
            pnlLockout.Visible = True
            pnlLockout.Location = New System.Drawing.Point(5, 0)
        Else
            pnlLockout.Visible = False
        End If
        Application.DoEvents()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Blocks the caller for about 60 seconds. The loop spins with DoEvents so that the form keeps
    ''' painting the countdown, and then it hides the panel and sends the backup request.
    ''' </summary>
    Private Sub LockoutTimer()
        Dim sw As New Stopwatch

        SetupLockoutPanel(False)

        Dim sqltext As String
        sqltext = "UPDATE Sys_Info SET SYSI_CmdMod_Update = 10"
        businessLogic.DataAccess.ExecuteCommand(sqltext, Nothing, 600)

        sw.Start()
        ' The label is updated on every pass. A last read of sw.Elapsed can slightly exceed 60 s,
        ' and ToReadableString then shows "0 seconds".
        While sw.ElapsedMilliseconds <= 60000

            lblLockoutTimer.Text = ToReadableString(TimeSpan.FromSeconds(60) - sw.Elapsed) & " until Lockdown"
            System.Windows.Forms.Application.DoEvents()
        End While

        SetupLockoutPanel(True)
        BackupViaService()
    End Sub

    ''' <summary>
    ''' Each nonzero unit is added with a trailing comma, and the final comma is trimmed. For
    ''' example, 61 s gives "1 minute, 1 second", 60 s gives "1 minute, " trimmed to "1 minute", and
    ''' 0 gives "0 seconds". A whole unit is tested on Duration(), but the printed value is the
    ''' signed one.
    ''' </summary>
    Public Function ToReadableString(ByVal span As TimeSpan) As String
        Dim formatted As String = String.Format("{0}{1}{2}{3}",
                        If(span.Duration().Days > 0, String.Format("{0:0} day{1}, ", span.Days, If(span.Days = 1, String.Empty, "s")), String.Empty),
                        If(span.Duration().Hours > 0, String.Format("{0:0} hour{1}, ", span.Hours, If(span.Hours = 1, String.Empty, "s")), String.Empty),
                        If(span.Duration().Minutes > 0, String.Format("{0:0} minute{1}, ", span.Minutes, If(span.Minutes = 1, String.Empty, "s")), String.Empty),
                        If(span.Duration().Seconds > 0, String.Format("{0:0} second{1}", span.Seconds, If(span.Seconds = 1, String.Empty, "s")), String.Empty))
        If formatted.EndsWith(", ") Then formatted = formatted.Substring(0, formatted.Length - 2)
        If String.IsNullOrEmpty(formatted) Then formatted = "0 seconds"
        Return formatted
    End Function

    ''' <summary>
    ''' Builds the client's command line. For example, unlocked = False, not on cloud, server SRV
    ''' and the default catalog give "-Host:SRV -Catalog:TrendsSQL -Action:1 -Product:3 -Locked:1
    ''' -Cloud:0".
    ''' </summary>
    Sub shellServiceClientInterface(ByVal unlocked As Boolean, Optional ByVal override As Boolean = False)
        Dim clientPath As String
        Dim clientArgs As String

        Dim LockedInt As Int32
        Dim CloudInt As Int32

        If unlocked = True Then
            LockedInt = 0
        Else
            LockedInt = 1
        End If

        If modSettings.IsOnCloud = True Then
            CloudInt = 1
        Else
            CloudInt = 0
        End If
        Dim servername As String = modSettings.GetSettingXml("Trends", "Settings", "ServerName", "")
        Dim trendsCatalog As String = modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "TrendsSQL")
        clientPath = Path.Combine(GlobalVars.WrkDir, "CYBELIO Server Client.exe")
        clientArgs = "-Host:" & servername
        clientArgs = clientArgs & " -Catalog:" & trendsCatalog
        clientArgs = clientArgs & " -Action:1"
        clientArgs = clientArgs & " -Product:3"
        clientArgs = clientArgs & " -Locked:" & LockedInt
        clientArgs = clientArgs & " -Cloud:" & CloudInt

        If System.IO.File.Exists(clientPath) Then
            ' The End statement after launching terminates this process at once, without running
            ' form closing events.
            Process.Start(clientPath, clientArgs)
            End
        Else
            MessageBox.Show("CYBELIO Server Client doesn't exist at given path, please run an update.")
            ' When the client executable is missing, override decides whether the logon form is
            ' shown again.
            If override Then
                Dim aform As New LogOnFrm(businessLogic)
                aform.Show()
            End If

        End If

    End Sub

    Private Sub SetupFormService()
        lblServiceEnabled.Visible = True
        lblComment.Visible = True
        ' BackupType 1 (offsite) always shows the legacy label whose text Backup replaced. Other
        ' types choose the cloud or non-cloud label from IsOnCloud.
        If GlobalVars.ServiceCatalog > 0 And IsOnCloud() = True And BackupType <> 1 Then
            'service backup and on cloud
            lblServiceNoCloud.Visible = False
            lblLegacyBackup.Visible = False
            lblServiceCloud.Visible = True
        ElseIf GlobalVars.ServiceCatalog > 0 And IsOnCloud() = False And BackupType <> 1 Then
            'service backup and not on cloud
            lblServiceNoCloud.Visible = True
            lblLegacyBackup.Visible = False
            lblServiceCloud.Visible = False
        ElseIf GlobalVars.ServiceCatalog > 0 And BackupType = 1 Then
            lblServiceNoCloud.Visible = False
            lblLegacyBackup.Visible = True
            lblServiceCloud.Visible = False
        End If
    End Sub

    Private Function CheckBackupService() As String
        ' The last contact time is read before the connection test, so it is fetched even when the
        ' service turns out to be offline.
        Dim lastcontactTime As DateTime = service.ServiceTimeReturn()
        Dim CurrentServerTime As DateTime = Now()

        If service.ServiceConnected = False Then
            logger.Here().Error("CYBELIO Backup Service Database unavailable.")
            Return "It looks like the CYBELIO Backup service is offline." & vbNewLine &
                        "Please contact the CYBELIO Help desk for more information." & vbNewLine & vbNewLine &
                        "Support Number: (800)555-0100"
        ElseIf DateDiff(DateInterval.Minute, lastcontactTime, CurrentServerTime) > 6 Then
            logger.Here().Error("CYBELIO Backup Service is not running. Last contact: " & lastcontactTime)
            Return "CYBELIO Backup service is not running." & vbNewLine & vbNewLine &
                   "Please have your IT staff start the service on the server." & vbNewLine & vbNewLine &
                   "The last service contact was at: " & lastcontactTime
        Else
            Return ""
        End If
    End Function

    Private Sub BackupViaService()
        ' A catalog that is missing or a send that fails both close the form before any handlers
        ' are attached or any tracking starts.
        If service.CheckCatalogExists(catKey) = False Then
            logger.Here().Error("Service catalog is not connected to service.")
            MsgBox("The service catalog requested is not connected to the Service." & vbNewLine & vbNewLine &
                   "Please contact the CYBELIO Help desk for more information." & vbNewLine & vbNewLine &
                   "Support Number: (800)555-0100", vbInformation, "Trends Backup")
            Me.Close()
            Exit Sub
        End If

        reqKey = service.SendServiceBackupRequest(CType(BackupTypeService, CybelioBackupService.RequestIds), BackupComment, catKey)
        If reqKey = 0 Then
            logger.Here().Error("Backup Request failed to send.")
            MsgBox("CYBELIO Backup Request failed to send." & vbNewLine & vbNewLine &
                   "Please contact the CYBELIO Help desk for more information." & vbNewLine & vbNewLine &
                   "Support Number: (800)555-0100", vbInformation, "Trends Backup")
            Me.Close()
            Exit Sub
        End If

        ' Handlers are attached only after reqKey is known, just before tracking begins, so events
        ' are only handled for a request that was sent.
        AddHandler service.ReportProgress, AddressOf ServiceProgress
        AddHandler service.RequestFinished, AddressOf serviceRequestFinished
        AddHandler service.RequestIssue, AddressOf ServiceIssue
        bgwCheckProgress.RunWorkerAsync()
    End Sub

    Private Sub bgwCheckProgress_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgwCheckProgress.DoWork
        ' Runs on the worker thread. The service raises ReportProgress, RequestFinished and
        ' RequestIssue from here, which is why the handlers go through the Invoke helpers.
        service.TrackServiceRequest(catKey, reqKey)
    End Sub
End Class
