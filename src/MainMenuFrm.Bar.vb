' Runs the main menu bar at runtime. A lockout timer polls a command code from the database and
' the user logoff check, then warns the user and shuts the application down over two ticks. A
' second timer fades and collapses the bar using mouse and context-menu activity, which hooked
' event handlers record in MainMenuSettings. A strip of open-module buttons is scrolled, toggled
' and pruned as module windows close, and the USER_STATUS rows are removed to match. Permission
' lookups turn menu level IDs into access levels, and the lockout path shares the mbGlobalQuit
' flag and the lockdown settings across ticks.
Imports System.ComponentModel
Imports System.Threading
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Utils.WinApi
Imports Serilog

Partial Friend Class MainMenuFrm
    Inherits Form

#Region "constants"
#End Region

#Region "Private Dim's"
    ''' <summary>
    ''' Set once a shutdown has been announced, so the next lockout tick requests exit before it
    ''' does anything else.
    ''' </summary>
    Private mbGlobalQuit As Boolean
#End Region

    'Note: if global quit is set to "Yes" reload all 3rd party .dll's (splash screen etc)
    Private Sub timerLockout_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timerLockout.Tick
        Thread.Sleep(1)

        ' Application.Exit returns after requesting the close, so the rest of this tick still
        ' runs.
        If mbGlobalQuit Then
            Windows.Forms.Application.Exit()
        End If

        Try

            Dim btFrozen As Boolean
            Dim cmdMod As Integer
            ' When SYS_INFO has no row, or the value is not an integer, cmdMod stays 0, and the
            ' Select below then clears the lockdown flag.
            Using sysDataAccess = New DataAccess(logger)
                Dim strsel As String = "SELECT SYSI_CMDMOD_UPDATE FROM SYS_INFO"
                Using dr = sysDataAccess.GetDataTable(strsel, Nothing, 120).CreateDataReader
                    If dr.Read Then
                        Integer.TryParse(CStr(dr("SYSI_CMDMOD_UPDATE")), cmdMod)
                    End If
                End Using
            End Using

            ' The lockdown flag as stored before this tick, with False passed as the fallback.
            ' Warnings below are shown only when it was still False, so each message appears once.
            btFrozen = CBool(modSettings.GetSettingDB("Trends", "Settings", "SystemLockDown", CStr(False)))

            ' The logoff check takes precedence over the command code. On the first tick it sets
            ' lockdown, warns and waits 25 seconds. The following tick reads btFrozen as True and
            ' takes the shutdown branch.
            If userLogOff() Then
                modSettings.SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(True))
                If Not btFrozen Then
                    Dim strMsg = "A Trends administrator for your institution is logging you off." &
                                vbCrLf & vbCrLf &
                                "Please save all work And Exit out Of trends." &
                                vbCrLf & vbCrLf &
                                "Trends Will Terminate In Approximately 20 Seconds."
                    MsgBox(strMsg, vbInformation, "Trends")
                    timerLockout.Interval = 25000
                    Return ' Code 0 below would clear the flag that the next tick shuts down on.
                Else
                    ' This shutdown is deliberate, so BadShutdown is stored as False before the
                    ' exit request.
                    modSettings.SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))
                    mbGlobalQuit = True
                    Dim strMsg = "Trends will now shut down."

                    MsgBox(strMsg, vbCritical + vbOKOnly, "Trends")
                    Windows.Forms.Application.Exit()
                    Return
                End If
            End If

            ' Code 0 lifts lockdown. Codes 10 and 99 set the flag and warn once but do not exit in
            ' this tick. Codes not listed here leave the stored flag as it is.
            Select Case cmdMod
                Case 0
                    modSettings.SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(False))
                Case 10, 99
                    modSettings.SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(True))
                    If Not btFrozen Then
                        Dim strMsg = "A Trends System Lockdown Is about To go into affect." &
                                      vbCrLf & vbCrLf &
                                      "Please save all work And Exit out Of trends." &
                                      vbCrLf & vbCrLf &
                                      "Trends Will Terminate In Approximately 60 Seconds."

                        MsgBox(strMsg, vbInformation, "Trends")
                    End If
                Case 50, 12, 15, 18
                    ' User 32 is exempt from codes 12, 15 and 18 but still shuts down on 50. Or
                    ' does not short-circuit, so both sides are always evaluated.
                    If (GlobalVars.UserID <> 32) Or cmdMod = 50 Then
                        modSettings.SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(True))
                        ' The stored BadShutdown setting is written False only when the in-memory
                        ' BadShutDown flag is not set.
                        If Not GlobalVars.BadShutDown Then modSettings.SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))
                        Dim strMsg = "A Trends System Lockdown Is Now In Effect." &
                                      vbCrLf & vbCrLf
                        If cmdMod = 50 Then strMsg = strMsg & "A database restoration is about to be performed." & vbCrLf & vbCrLf
                        strMsg = strMsg & "Trends Will Now Shut Down!"
                        mbGlobalQuit = True
                        ' If the process is still alive after this Exit request, mbGlobalQuit
                        ' makes the tick 5 seconds later request exit again.
                        timerLockout.Interval = 5000

                        MsgBox(strMsg, vbCritical + vbOKOnly, "Trends")
                        Windows.Forms.Application.Exit()
                        Return
                    End If
            End Select
        Catch ex As Exception
            'Continue as if nothing ever happened
        End Try

        ' The normal 10 second poll period. Every path that does not return reaches this line,
        ' including after an exception that the Catch swallowed; the 25 second logoff wait returns
        ' early so it is not overwritten.
        timerLockout.Interval = 10000
    End Sub
#Region "Hide and fade methods"
    ''' <summary>
    ''' Needs the designer controls and components to exist. The height of btnMain recorded here is
    ''' the full height that HandleHiding restores.
    ''' </summary>
    Private Sub InitHideAndFadeSettings()
        ' Hook the Mouse move event for hide and fade
        AddHandler MouseMove, AddressOf MainMenuFrm_MouseMove
        AddHandler MouseLeave, AddressOf MainMenuFrm_MouseLeave
        ' Only controls that exist at this moment are hooked. A control added later needs the
        ' single-control overload.
        HookMouseMove(Controls)
        HookContextMenuOpeningClosing()

        ' Enable the timer
        tmrHideOrFadeBar.Enabled = True
        m_FormOrigHeight = btnMain.Height
    End Sub

    ' Recurse through the controls and hook each new mousemove event
    ' This might have better luck just checking if the mouse is within the form rectangle, and recursing and hooking up
    '   the Click event for each control.....as the mouse moves to clicks....this event will be captured
    Private Sub HookMouseMove(ByVal ctls As Control.ControlCollection)
        ' Recurses depth-first through nested containers, so movement over any descendant counts
        ' as the mouse being on the bar.
        Dim ctl As Control
        For Each ctl In ctls
            AddHandler ctl.MouseMove, AddressOf MainMenuFrm_MouseMove
            AddHandler ctl.MouseLeave, AddressOf MainMenuFrm_MouseLeave
            HookMouseMove(ctl.Controls)
        Next
    End Sub

    Private Sub HookMouseMove(ByVal ctl As Control)
        AddHandler ctl.MouseMove, AddressOf MainMenuFrm_MouseMove
        AddHandler ctl.MouseLeave, AddressOf MainMenuFrm_MouseLeave
    End Sub

    ' This method is called when the mouse is over one of the controls on the form
    Private Sub MainMenuFrm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' A sender that is not a Control is ignored.
        Dim ctrl As Control = TryCast(sender, Control)
        If ctrl Is Nothing Then Return
        Dim p = PointToClient(ctrl.PointToScreen(e.Location))

        ' Called when the mouse moves over a control (not always the current form)
        MainMenuSettings.MouseOnBar = True
    End Sub

    ''' <summary>
    ''' A child's MouseLeave also fires when the mouse moves between controls. The sibling's next
    ''' MouseMove sets MouseOnBar back to True, so only leaving the whole bar stays False.
    ''' </summary>
    Private Sub MainMenuFrm_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' When leaving the form, update that the mouse is not on the form anymore, and that the 
        ' last time the mouse was on the form is "right now".
        MainMenuSettings.MouseOnBar = False
        MainMenuSettings.MouseLastSeen = DateTime.Now
    End Sub

    ''' <summary>
    ''' Hooks every ContextMenuStrip held in the designer's components container, then hooks
    ''' MainContextMenuStrip explicitly.
    ''' </summary>
    Private Sub HookContextMenuOpeningClosing()
        For Each comp As System.ComponentModel.IComponent In components.Components
            If TypeOf comp Is ContextMenuStrip Then
                AddHandler CType(comp, ContextMenuStrip).Opening, AddressOf ContextOpening
                AddHandler CType(comp, ContextMenuStrip).Closing, AddressOf ContextClosing
            End If
        Next
        AddHandler MainContextMenuStrip.Opening, AddressOf ContextOpening
        AddHandler MainContextMenuStrip.Closing, AddressOf ContextClosing
    End Sub

    ''' <summary>
    ''' While IsAnyMenuOpen is True, HandleFading and HandleHiding keep the bar fully shown. The
    ''' cast fails if the sender is not a ContextMenuStrip.
    ''' </summary>
    Private Sub ContextOpening(sender As Object, e As CancelEventArgs)
        Dim ctx As ContextMenuStrip = sender
        Console.WriteLine($"ContextOpening: {ctx.Name}")
        MainMenuSettings.IsAnyMenuOpen = True
    End Sub

    ''' <summary>
    ''' Stamping MouseLastSeen on close restarts the fade delay from the moment the menu closed, not
    ''' from the last mouse movement.
    ''' </summary>
    Private Sub ContextClosing(sender As Object, e As ToolStripDropDownClosingEventArgs)
        Dim ctx As ContextMenuStrip = sender
        MainMenuSettings.MenuLastClosed = DateTime.Now
        MainMenuSettings.MouseLastSeen = DateTime.Now
        MainMenuSettings.IsAnyMenuOpen = False
    End Sub

    ' Timer that handles fade and hide features
    Private Sub tmrHideOrFadeBar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrHideOrFadeBar.Tick
        ' Example: with FadeDelay 3, the limit is 3000 ms, so a mouse last seen 2.5 s ago counts
        ' as recent. Any error is written to the console, and the timer keeps ticking.
        Try
            ' Check if the mouse has been active recently
            Dim mouseActiveRecently As Boolean =
                (DateTime.Now - MainMenuSettings.MouseLastSeen).TotalMilliseconds <
                (MainMenuSettings.FadeDelay * 1000)


            ' Handle fade functionality
            If MainMenuSettings.DoFade Then
                HandleFading(mouseActiveRecently)
            End If


            ' Handle hide functionality
            If MainMenuSettings.DoHide Then
                HandleHiding(mouseActiveRecently)
            End If
        Catch ex As Exception
            Console.WriteLine("Error in timer tick: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick moves the opacity by one step. Example: with FadeIncrement 10 and FadedOpacity 40,
    ''' the bar goes 1.0, 0.9 … 0.4 and stops there. The floor never drops below 0.2, even for
    ''' FadedOpacity 10. Unfading adds 0.1 per tick, or jumps straight to 1 when animation is off.
    ''' </summary>
    Private Sub HandleFading(mouseActiveRecently As Boolean)
        If mouseActiveRecently OrElse MainMenuSettings.MouseOnBar OrElse
        MainMenuSettings.IsAnyMenuOpen Then
            ' Unfade due to recent activity, mouse still on bar or a menu active
            If Opacity < 1 AndAlso MainMenuSettings.DoAnimateUnFade Then
                ' This handles spreading the amount of change in opacity
                Opacity += (MainMenuSettings.FadeIncrement / 100)
            Else
                ' Make sure the opacity is not some small value on rounding
                Opacity = 1
            End If
        ElseIf Not mouseActiveRecently AndAlso
        Opacity > Math.Max(0.2, MainMenuSettings.FadedOpacity / 100) Then
            ' Continue fading because the mouse is gone and the opacity is still greater than the fade value
            Opacity = Math.Max(Math.Max(0.2, MainMenuSettings.FadedOpacity / 100),
                            Opacity - (MainMenuSettings.FadeIncrement / 100))
        End If
    End Sub

    ''' <summary>
    ''' The ?. and If() treat a missing btnMain menu as not shown; a right-click clears it. Hiding
    ''' removes HideIncrement/100*150 pixels per tick. Example: with HideIncrement 10, the step is
    ''' 15 px, so a height of 60 with HideHeight 5 goes 45, 30, 15, 5. Unhiding grows at most 20 px
    ''' per tick back to m_FormOrigHeight.
    ''' </summary>
    Private Sub HandleHiding(mouseActiveRecently As Boolean)
        Dim Menued As Boolean = If(btnMain.ContextMenuStrip?.Visible, False)
        If MainMenuSettings.MouseOnBar OrElse
                        MainMenuSettings.IsAnyMenuOpen OrElse
                         (Menued OrElse mouseActiveRecently) Then
            ' Unhide the form due to recent activity and the mouse is on the form
            If Height < m_FormOrigHeight AndAlso MainMenuSettings.DoAnimateUnhide Then
                ' This handles spreading the amount of change in height
                Height += Math.Min(20, m_FormOrigHeight - Height)
            Else
                ' Make sure the height is correct on rounding
                Height = m_FormOrigHeight
            End If
        ElseIf Not mouseActiveRecently AndAlso
               Height > MainMenuSettings.HideHeight Then
            ' Continue hiding because the mouse is gone
            ' Cut the amount of hiding by the animation step
            Height = CInt(Math.Max(MainMenuSettings.HideHeight,
                    Height - (MainMenuSettings.HideIncrement / 100) * 150))
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The wheel changes the scroll position without a button click, so the enabled state is
    ''' recomputed here.
    ''' </summary>
    Private Sub OpenModulesFlowLayoutPanel_MouseWheel(sender As Object, e As MouseEventArgs) Handles OpenModulesFlowLayoutPanel.MouseWheel
        UpdateScrollButtons()
    End Sub

    ''' <summary>
    ''' Targets 120 px left, clamped at 0. Example: 200 gives 80 and 50 gives 0. The loop reassigns
    ''' the value until it reads back as the target, or until UpdateScrollButtons disables the
    ''' button. Once disabled, the panel is snapped to Minimum.
    ''' </summary>
    Private Sub btnScrollLeft_Click(sender As Object, e As EventArgs) Handles btnScrollLeft.Click
        Dim newScrollMax As Integer
        newScrollMax = Math.Max(OpenModulesFlowLayoutPanel.HorizontalScroll.Value - 120, 0)
        OpenModulesFlowLayoutPanel.Select()
        While ((OpenModulesFlowLayoutPanel.HorizontalScroll.Value <> newScrollMax) And btnScrollLeft.Enabled)
            OpenModulesFlowLayoutPanel.HorizontalScroll.Value = newScrollMax
            UpdateScrollButtons()
        End While

        If Not btnScrollLeft.Enabled Then
            OpenModulesFlowLayoutPanel.HorizontalScroll.Value = OpenModulesFlowLayoutPanel.HorizontalScroll.Minimum
        End If

    End Sub

    Private Sub btnScrollRight_Click(sender As Object, e As EventArgs) Handles btnScrollRight.Click
        Dim newScrollMax As Integer
        ' Targets 120 px right. The loop likewise stops when the value matches or the right button
        ' becomes disabled, and a disabled button snaps the panel to Maximum.
        newScrollMax = Math.Max(OpenModulesFlowLayoutPanel.HorizontalScroll.Value + 120, 0)
        OpenModulesFlowLayoutPanel.Select()

        While ((OpenModulesFlowLayoutPanel.HorizontalScroll.Value <> newScrollMax) And btnScrollRight.Enabled)
            OpenModulesFlowLayoutPanel.HorizontalScroll.Value = newScrollMax
            UpdateScrollButtons()
        End While

        If Not btnScrollRight.Enabled Then
            OpenModulesFlowLayoutPanel.HorizontalScroll.Value = OpenModulesFlowLayoutPanel.HorizontalScroll.Maximum
        End If

    End Sub

    Private Sub OpenModulesFlowLayoutPanel_GotFocus(sender As Object, e As EventArgs) Handles OpenModulesFlowLayoutPanel.GotFocus
        UpdateScrollButtons()
    End Sub

    ''' <summary>
    ''' Left is enabled when the scrollbar is visible and Value &gt; 0. Right is enabled when
    ''' Maximum − panel Width − Value &gt; 0. Example: with Maximum 900 and Width 500, Value 300
    ''' leaves 100, so right is enabled; Value 400 leaves 0, so it is disabled. Errors are rethrown
    ''' to the caller.
    ''' </summary>
    Private Sub UpdateScrollButtons()
        Try
            Dim upperbounded As Boolean = OpenModulesFlowLayoutPanel.HorizontalScroll.Visible And (OpenModulesFlowLayoutPanel.HorizontalScroll.Value > 0)
            Dim lowerbounded As Boolean = OpenModulesFlowLayoutPanel.HorizontalScroll.Visible And (((OpenModulesFlowLayoutPanel.HorizontalScroll.Maximum - OpenModulesFlowLayoutPanel.Width) - OpenModulesFlowLayoutPanel.HorizontalScroll.Value) > 0)
            btnScrollLeft.Enabled = upperbounded
            btnScrollRight.Enabled = lowerbounded
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the button key from the DLL name. Any name containing "change" or "journal", in any
    ''' case, maps to a fixed key. The journal test runs second, so a name containing both maps to
    ''' the Journal key. updateUserStatus still gets the unmodified name, because it matches
    ''' permissions on the full DLL name.
    ''' </summary>
    Private Sub menuProxy_ModuleClosed(ByRef moduleName As String) Handles menuProxy.ModuleClosed
        Dim closedModuleName As String = moduleName.Replace("Trends", "").Replace(".dll", "")
        If closedModuleName.ToLower.Contains("change") Then closedModuleName = "OCAScodes~Change"
        If closedModuleName.ToLower.Contains("journal") Then closedModuleName = "OCAScodes~Journal"
        ' The removal goes through InvokeIfRequired so it runs on the panel's thread.
        OpenModulesFlowLayoutPanel.InvokeIfRequired(Sub()
                                                        OpenModulesFlowLayoutPanel.Controls.RemoveByKey(closedModuleName)
                                                    End Sub)
        updateUserStatus(moduleName, False)
    End Sub

    ''' <summary>
    ''' A right press detaches the menu so the right click does not pop it up. HandleHiding then
    ''' also sees no visible menu.
    ''' </summary>
    Private Sub btnMain_MouseDown(sender As Object, e As MouseEventArgs) Handles btnMain.MouseDown
        If e.Button = MouseButtons.Right Then
            btnMain.ContextMenuStrip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only a left release reattaches MainContextMenuStrip before showing the main menu.
    ''' </summary>
    Private Sub btnMain_MouseUp(sender As Object, e As MouseEventArgs) Handles btnMain.MouseUp
        OpenModulesFlowLayoutPanel.Select()
        If e.Button = MouseButtons.Left Then
            ' Assign the context menu to the button
            btnMain.ContextMenuStrip = MainContextMenuStrip
            ShowMainMenu()
        End If
    End Sub

    ''' <summary>
    ''' Places the menu at the button's bottom-left. When btnMain has no menu, the null access
    ''' throws and is swallowed, so nothing is shown.
    ''' </summary>
    Private Sub ConfigureAndShowMenu()
        Try
            ' Configure the context menu
            Dim menuStrip As ContextMenuStrip = btnMain.ContextMenuStrip
            menuStrip.Top = btnMain.Top + btnMain.Height
            menuStrip.Left = btnMain.Left
            menuStrip.Height = 500
            ' Show the context menu below the button
            menuStrip.Show(btnMain, New Point(0, btnMain.Height))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The window is brought forward before any menu is attached. Any non-left button leaves no
    ''' menu attached.
    ''' </summary>
    Private Sub btnSystemButton_MouseDown(sender As Object, e As MouseEventArgs) Handles btnNotificationButton.MouseDown
        Try
            WinApi.SetForegroundWindow(Handle.ToInt32)
            If e.Button = MouseButtons.Left Then
                ' User 32, or a session logged in as a user, gets ctxCYBELIO. Any other button
                ' detaches the menu.
                If (GlobalVars.UserID = 32) Or GlobalVars.CYBELIOLoggedInAsUser Then
                    btnNotificationButton.ContextMenuStrip = ctxCYBELIO
                Else
                    btnNotificationButton.ContextMenuStrip = NotificationCTXMnu
                End If
                ShowSystemMenu()
            Else
                btnNotificationButton.ContextMenuStrip = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For users other than 32, deletes USER_STATUS rows for each permission item whose DLL name
    ''' equals modulename exactly, keyed by user, computer and bottom-level ID. Passing online True
    ''' deletes nothing. For user 32, it deletes every row of that user with any nonzero menu key,
    ''' whatever the module or computer. Parameters are passed as alternating name and value pairs,
    ''' and errors are swallowed.
    ''' </summary>
    Private Sub updateUserStatus(ByRef modulename As String, online As Boolean)
        Try
            Dim queryString As String
            If GlobalVars.UserID <> 32 Then ' Perform this operation only if the user ID is not 32
                For Each modSet As GlobalVars.TrendsMenuPermissionItem In GlobalVars.menuPermissions
                    If modSet.TrendsDLLName = modulename Then
                        If Not online Then
                            queryString = "DELETE FROM USER_STATUS WHERE PASS_AUTOINC_KEY = @Userid and USER_COMPUTER_NAME = @PCName and BMNU_AUTOINC_KEY = @BmnuKey"
                            DataAccess.ExecuteCommand(queryString, {"@Userid", CStr(GlobalVars.UserID), "@PCName", GlobalVars.ComputerNM, "@BmnuKey", CStr(modSet.ItemBottomLevelID)}, 600)
                        End If
                    End If
                Next
            Else
                queryString = "DELETE FROM USER_STATUS WHERE PASS_AUTOINC_KEY = @Userid "
                queryString &= "And (tmnu_autoinc_key <> 0 or mmnu_autoinc_key <> 0 or "
                queryString &= "BMNU_Autoinc_Key <> 0 or smnu_autoinc_key <> 0)"
                DataAccess.ExecuteCommand(queryString, {"@Userid", CStr(GlobalVars.UserID)}, 600)
            End If
        Catch ex As Exception
        End Try
    End Sub

    'ModuleButton_Click - handles the opening and closing of a module
    Private Sub ModuleButton_Click(sender As Object, e As EventArgs)
        Try
            UpdateScrollButtons()
            Dim ButtonClicked As Button = CType(sender, Button)
            ' The button's Tag must hold a TrendsMenuItem; otherwise the cast throws and the click
            ' is ignored.
            Dim moduleTag As TrendsMenuItem = CType(ButtonClicked.Tag, TrendsMenuItem)

            'Prevent toggling during initialization
            If InitSW Then Exit Sub

            ' Depending on whether the module is already open, toggle its visibility
            If Me.AcceptButton IsNot Nothing AndAlso Me.AcceptButton.GetType() Is ButtonClicked.GetType() AndAlso CType(Me.AcceptButton, Button).Name = ButtonClicked.Name Then
                ToggleModuleVisibility(moduleTag, WinApi.ShowWindowCommands.Minimize)
                Me.AcceptButton = Nothing  ' Reset the accept button
            Else
                ToggleModuleVisibility(moduleTag, WinApi.ShowWindowCommands.Normal)
                Me.AcceptButton = ButtonClicked
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToggleModuleVisibility(trendsMenuItem As TrendsMenuItem, windowState As WinApi.ShowWindowCommands)
        Try
            Dim moduleHandle As Integer = trendsMenuItem.HWnd
            Dim moduleActionName As String = trendsMenuItem.ActionNameOne.Replace("Trends", "").Replace(".dll", "")
            ' The key format is the same one IsModuleRunning and menuProxy_ModuleClosed use. For
            ' example, ActionNameOne "TrendsAbc.dll" with ActionNameTwo "Xyz" gives "Abc~Xyz".
            Dim moduleText = $"{moduleActionName}{If(trendsMenuItem.ActionNameTwo <> "", "~" & trendsMenuItem.ActionNameTwo, "")}"
            ' Verify that the window handle is still valid
            If Not WinApi.IsWindow(CType(moduleHandle, IntPtr)) Then
                ' Removes the button for a module whose window no longer exists. The window-state
                ' calls below still run.
                OpenModulesFlowLayoutPanel.Controls.RemoveByKey(moduleText)
            End If

            ' Set the window state
            WinApi.SetWindowState(moduleHandle, windowState)

            ' Bring the window to the foreground
            If windowState <> WinApi.ShowWindowCommands.Hide Then WinApi.SetForegroundWindow(moduleHandle)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnMainMnuExitClicked()
        Close()
    End Sub

    ''' <summary>
    ''' Matches on button Text, while removal goes by key (Name). The result is True if any button's
    ''' text equals the built key, and any error gives False.
    ''' </summary>
    Private Function IsModuleRunning(ByVal trendsMod As TrendsMenuItem) As Boolean
        Try
            Dim actionName As String
            actionName = trendsMod.ActionNameOne.Replace("Trends", "")
            actionName = actionName.Replace(".dll", "")
            actionName = $"{actionName}{If(trendsMod.ActionNameTwo <> "", "~" & trendsMod.ActionNameTwo, "")}"
            Return (
                OpenModulesFlowLayoutPanel.Controls.OfType(Of Button).Where(Function(b) b.Text = actionName).ToArray.Length > 0
                )
        Catch _e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True if any button tagged with a module still has a live window. A Tag that is not a
    ''' TrendsMenuItem throws, which gives False.
    ''' </summary>
    Private Function IsModuleRunning() As Boolean
        Try
            Return (
                OpenModulesFlowLayoutPanel.Controls.OfType(Of Button).Where(Function(b) b.Tag IsNot Nothing AndAlso WinApi.IsWindow(CType(CType(b.Tag, TrendsMenuItem).HWnd, IntPtr))).ToArray.Length > 0
                )
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Outside GodMode, an empty License_Info table counts as incomplete setup and the result is
    ''' False. Yes constructs UpdateClass. No stores a clean shutdown, closes the form and ends the
    ''' process with End. Otherwise CleanMenuRecords runs and True is returned.
    ''' </summary>
    Private Function BuildTrendsMenuLegacy() As Boolean
        Dim ApproverMenu As New TrendsMenuItems
        Dim ReviewerMenu As New TrendsMenuItems
        Dim Scopecodes As String

        Scopecodes = GlobalVars.IsUserRevApprv

        Dim IsLicensed As Boolean = True
        If Not GlobalVars.GodMode Then
            Dim isFirstime As Boolean
            Dim strsel As String = "SELECT Licensed, DLL_Name FROM License_Info"
            Using dt = DataAccess.GetDataTable(strsel, Nothing, 600)
                isFirstime = If(dt Is Nothing, CType(Nothing, Boolean?), dt.Rows.Count > 0)
            End Using
            ' There is not initial setup; user has not updated
            If Not isFirstime Then
                IsLicensed = False
                Dim answer = MsgBox("Initial Setup Is Incomplete." +
                        vbCrLf + vbCrLf +
                        "You MUST Run The Autoupdater Before Continuing!" +
                        vbCrLf + vbCrLf +
                        "Run Autoupdater Now?",
                        CType(MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), "Trends")
                If answer = MsgBoxResult.Yes Then
                    ' Run
                    Dim updateobject = New UpdateClass(businessLogic, False)
                Else
                    If Not GlobalVars.BadShutDown Then
                        modSettings.SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))
                    End If
                    ' Bomb out
                    Close()
                    End
                End If
                Return IsLicensed
            End If
        End If
        CleanMenuRecords()

        Return IsLicensed
    End Function

    ''' <summary>
    ''' Treats menuProxy.Label2Value as a command. Every branch that handles one resets it to empty,
    ''' so the same value is not acted on twice. Module names are compared in lowercase.
    ''' </summary>
    Private Sub Label2_TextChanged()
        If menuProxy.Label2Value <> "" Then
            Select Case menuProxy.Label2Value
                Case "Menu"
                    If Debugger.IsAttached Then Debugger.Break()
                    menuProxy.Label2Value = ""
                Case "ButtBar"
                    menuProxy.Label2Value = ""
                Case Else
                    Dim sModule As String
                    sModule = LCase(menuProxy.Label2Value)
                    Select Case sModule
                        Case "trendsusersetup.dll~usersetuplogoff"
                            '* if the userid is being logged off then return to the Logon
                            InitSW = True
                            timerMisc.Enabled = False
                            timerNotify.Enabled = False

                            menuProxy.Label2Value = ""
                            Using logOnForm = New LogOnFrm(businessLogic)

                                If Not GlobalVars.BadShutDown Then modSettings.SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))
                                logOnForm.Tag = "FrmMain"
                                If Debugger.IsAttached Then Debugger.Break()
                                Close()
                                logOnForm.ShowDialog()
                            End Using

                            If Debugger.IsAttached Then Debugger.Break()
                            Return
                        Case Else
                            menuProxy.Label2Value = ""
                    End Select
            End Select
        End If
        Label2.Text = ""
    End Sub

#Region "Check access methods"
    ''' <summary>
    ''' GodMode gives 10. Otherwise the first permission item whose selected level ID equals access
    ''' gives 3 if it is read-only and 6 if not, and no match gives 0. Example: an item with
    ''' ItemSubLevelID 7 and ItemReadOnly True makes SubItemAccess(7) return 3.
    ''' </summary>
    Private Function CheckAccess(access As Integer, levelSelector As ItemLevelSelector) As Short
        Dim result As Short
        If GlobalVars.GodMode Then
            Return 10 ' Level 10 access
        Else
            For Each item In GlobalVars.menuPermissions
                If levelSelector(item) = access Then
                    Return CType(If(item.ItemReadOnly, 3, 6), Short)
                End If
            Next
            result = 0
        End If
        Return result
    End Function

    Private Function SubItemAccess(access As Integer) As Short
        Return CheckAccess(access, Function(item) item.ItemSubLevelID)
    End Function

    Private Function BtmItemAccess(access As Integer) As Short
        Dim result As Short
        ' These checks run before CheckAccess, so bottom-level IDs 3 and 22 return 6 for an
        ' approver or reviewer even in GodMode.
        If access = 3 AndAlso GlobalVars.UserApprover > 0 Then
            Return 6
        ElseIf access = 22 AndAlso GlobalVars.UserReviewer > 0 Then
            Return 6
        Else
            result = CheckAccess(access, Function(item) item.ItemBottomLevelID)
        End If
        Return result
    End Function

    Private Function MidItemAccess(access As Integer) As Short
        Return CheckAccess(access, Function(item) item.ItemMidLevelID)
    End Function

    Private Function TopItemAccess(access As Integer) As Short
        Return CheckAccess(access, Function(item) item.ItemTopLevelID)
    End Function
#End Region

End Class
