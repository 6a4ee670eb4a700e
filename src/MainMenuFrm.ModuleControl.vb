' Starts menu modules from the main menu form, deletes menu permission rows whose parent is no
' longer in the menu tree, and flashes the notification bell. ModuleControl routes a menu item by
' numeric key range or DLL name. It checks payroll locks through CanUserRunMod and other module
' preconditions, then adds a module button or toggles a loaded one through menuProxy.
' CleanMenuRecords reads the four-level menu tree and deletes orphaned Group_Menus and Menu_Access
' rows. The flash timer swaps the bell image on each tick, using CompareImages to tell which image
' is showing, while PlayNotification sets the shared notificationPlayed flag so the sound plays
' once per alert.
Imports System.Net
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Utils.Encryption
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Winforms
Imports C1.Win.C1Themes
Imports System.Threading
Imports System.ComponentModel
Imports CYBELIO.WPF
Imports System.Reflection
Imports System.Net.WebRequestMethods

Partial Class MainMenuFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DLLName is ByRef, so the "~" suffix appended below is seen by the caller. Initialize chooses
    ''' between adding a new toolbar button and toggling a module already loaded, which passes
    ''' ButtonState to menuProxy.DLLVisibleToggle.
    ''' </summary>
    Private Sub ModuleControl(trendMenuItem As TrendsMenuItem, ByRef DLLName As String, ByRef Initialize As Boolean, ByRef ButtonState As Short, Optional ByRef ActionNameTwo As String = "")
        Try

            'If Prepayment is active then turn off as we are starting new module.
            SaveSettingDB("Trends", "Settings", "g_int_ActivityFundSW", False)
            ' ActionNameTwo is appended only when the name has no "~" yet; e.g. "Foo.dll" with
            ' "Edit" becomes "Foo.dll~Edit", and a second call leaves it unchanged.
            If ActionNameTwo <> "" And CShort(InStr(DLLName, "~")) = 0 Then DLLName = DLLName + "~" + ActionNameTwo
            Console.WriteLine($"DLLVisibleToggle({DLLName})")
            ' Keys 998000 to 998999 use the .NET button path and return here, skipping the
            ' name-based Select below. CanUserRunMod(61) still blocks payroll authorization while
            ' payroll is in progress.
            If trendMenuItem.NumericKey >= 998000 AndAlso trendMenuItem.NumericKey < 999000 Then
                If trendMenuItem.ActionNameOne = "TrendsNewPayrollAuth.dll" And CanUserRunMod(ItemKey:=61) = False Then
                    MsgBox("A user is in payroll processing, please wait to get into Payroll Authorization screen.", vbInformation, "Trends Menu")
                    SplashFrm.CloseSplash()
                Else
                    If Initialize Then
                        AddModButtonToBarDotNet(trendMenuItem)
                        SplashFrm.CloseSplash()
                        Application.DoEvents()
                    End If
                End If
                Exit Sub
            Else
                ' The match is on the whole name, lowercased with ".dll" removed, so
                ' "TrendsReqReviewer.dll" matches "trendsreqreviewer", while a name carrying a
                ' suffix such as "trendsreqreviewer~x" falls to Case Else.
                Select Case DLLName.ToLower().Replace(".dll", "")
                    Case "trendsnewpayrollauth"
                        If Not CanUserRunMod(ItemKey:=61) Then
                            MsgBox("A user is in payroll processing, please wait to get into Payroll Authorization screen.", vbInformation, "Trends Menu")
                            SplashFrm.CloseSplash()
                        Else
                            If Initialize Then AddModButtonToBar(trendMenuItem) Else Stop
                        End If
                    Case "trendsreqreviewer"
                        ' The reviewer opens when ChkReqsStatus reports requisitions. Otherwise
                        ' system 845 is asked whether to go on anyway, with No as the default
                        ' button, and any other system only gets the message.
                        If ChkReqsStatus() Then
                            If Initialize = True Then
                                AddModButtonToBar(trendMenuItem)
                            Else
                                menuProxy.DLLVisibleToggle(DLLName, ButtonState, Nothing)
                            End If
                        Else
                            If GlobalVars.SysIdNum <> 845 Then
                                SplashFrm.CloseSplash()
                                MsgBox("You Currently Don't Have Any Requisitions To Review!", vbExclamation, "Trends")
                            Else
                                If MsgBox("You Currently Don't Have Any Requisitions To Review!" & vbCrLf & vbCrLf &
                                       " Would You Like To Proceed Into The Reviewer Module ?", vbQuestion + vbYesNo + vbDefaultButton2, "Trends") = vbYes Then
                                    If Initialize = True Then
                                        AddModButtonToBar(trendMenuItem)
                                    Else
                                        menuProxy.DLLVisibleToggle(DLLName, ButtonState, Nothing)
                                    End If
                                Else
                                    SplashFrm.CloseSplash()
                                End If
                            End If
                        End If
                    Case "trendsrequisition"
                        ' The requisition module needs an approver; without one the splash closes
                        ' first, the message is shown and no button is added.
                        If ApproverExists() Then
                            If Initialize = True Then
                                AddModButtonToBar(trendMenuItem)
                            Else
                                menuProxy.DLLVisibleToggle(DLLName, ButtonState, Nothing)
                            End If
                        Else
                            SplashFrm.CloseSplash()
                            MsgBox("You must setup an Approver to Use the Requistion Module" & vbCrLf & vbCrLf &
                                   " Please correct this via User Setup then Try Again !",
                                    vbExclamation, "Trends MainMenu")
                        End If
                    Case Else
                        If Initialize Then AddModButtonToBar(trendMenuItem) Else Stop
                End Select
            End If
            ' Initialize paths close the splash here even when a branch above already closed it;
            ' DoEvents then processes pending window messages.
            If Initialize Then SplashFrm.CloseSplash()
            Application.DoEvents()

        Catch ex As Exception
            ' Errors are logged with the possibly suffixed DLLName and are not rethrown; on the
            ' Initialize path the splash still closes.
            logger.Here().Error(ex, $"Error in DLLControl for: {DLLName}")
            If Initialize Then
                SplashFrm.CloseSplash()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when payroll processing is flagged for the current SysIdNum and ItemKey
    ''' is one of the listed payroll keys; all other cases return True. ItemKey is a String compared
    ''' against numeric cases by implicit conversion, so callers pass numbers such as 61.
    ''' </summary>
    Private Function CanUserRunMod(ByRef ItemKey As String) As Boolean
        Dim strSqlSelect As String
        Dim booPrinInProg As Boolean

        strSqlSelect = "SELECT PRIN_in_progress FROM Payr_Info WHERE SYSI_id_num = @SysIDNum"
        ' The lookup result becomes a string and then an implicit Boolean, so the stored value
        ' must convert, e.g. "True"/"False" or a numeric string where nonzero means True.
        booPrinInProg = DataAccess.DBLookupValue(strSqlSelect, {"@SysIDNum", GlobalVars.SysIdNum}, 30).ToString()

        If booPrinInProg Then
            ' If payroll in processing, disable payroll related modules to avoid corrupted data
            Select Case ItemKey
                Case 1, 6, 7, 8, 9, 38, 54, 60, 61, 62, 63, 67
                    CanUserRunMod = False
                    Exit Function
                Case Else
            End Select
        End If
        CanUserRunMod = True
    End Function

    Private Sub CleanMenuRecords()
        Dim sSql As New Text.StringBuilder
        sSql.Append("SELECT ")
        ' UNION ALL takes column names from this first SELECT. For the lower levels, the columns
        ' from * fill ParentKey, AutoIncKey and the rest by position, so each table's layout must
        ' line up with this list.
        sSql.Append("	1 as [Level], 'T' & TMNU_autoinc_key  as Code, '' as ParentCode, 0 as ParentKey, TMNU_autoinc_key as [AutoIncKey], TMNU_descr as [Description], TMNU_order as [Order], TMNU_icon as [Icon], TMNU_mandatory as [Mandatory], TMNU_show_modal as [ShowModal], TMNU_action_name_one as [ActionNameOne], TMNU_action_type as [ActionType], TMNU_user_log_id as [UserLogId], TMNU_Width as [Width], TMNU_allow_multi_chk as [AllowMultiCheck], TMNU_action_name_two as [ActionNameTwo], TMNU_action_name_three as [ActionNameThree], TMNU_action_var_one as [ActionVarOne], TMNU_action_var_two as [ActionVarTwo], TMNU_action_var_three as [ActionVarThree], TMNU_State as [State], TMNU_FundsReq as [FundsRequired], TMNU_ReadOnlyAccess as [ReadOnlyAccess], TMNU_WriteOnlyAccess as [WriteOnlyAccess] ")
        sSql.Append("	FROM dba_Menu_Top ")
        sSql.Append("UNION ALL SELECT ")
        sSql.Append("	2 as 'Level', 'M' & MMNU_autoinc_key  as Code, 'T' & TMNU_autoinc_key as ParentCode, * ")
        ' Keys in a NOT IN list are left out of the tree, so below they count as missing and their
        ' children's rows are deleted; e.g. excluding mid menu 8 removes rows with a bottom key
        ' whose mid key is 8.
        sSql.Append("	FROM dba_Menu_Mid WHERE MMNU_autoinc_key NOT IN (8) ")
        sSql.Append("UNION ALL SELECT ")
        sSql.Append("	3 as 'Level', 'B' & BMNU_autoinc_key  as Code, 'M' & MMNU_autoinc_key as ParentCode, * ")
        sSql.Append("	FROM dba_Menu_Btm WHERE BMNU_autoinc_key NOT IN (25, 40, 41, 56) ")
        sSql.Append("UNION ALL SELECT ")
        sSql.Append("	4 as 'Level', 'S' & SMNU_autoinc_key  as Code, 'B' & BMNU_autoinc_key as ParentCode, * ")
        sSql.Append("	FROM dba_Menu_Sub WHERE SMNU_autoinc_key NOT IN (16, 17) ")

        Dim topMenuIds As New List(Of Integer)
        Dim midMenuIds As New List(Of Integer)
        Dim btmMenuIds As New List(Of Integer)
        Dim subMenuIds As New List(Of Integer)

        ' The reader works over an in-memory table, so the builder can be cleared here and reused
        ' for the delete batch.
        Using dr As DataTableReader = DataAccess.GetMenuDataTable(sSql.ToString(), Nothing, 30).CreateDataReader()
            sSql.Clear()
            If dr.HasRows Then
                ' Only AutoIncKey is kept for each level; the value goes through a string into an
                ' Integer list by implicit conversion.
                While dr.Read()
                    ' Level, Code, ParentCode, ParentKey, AutoIncKey
                    Select Case dr("Level").ToString()
                        Case "1" : topMenuIds.Add(dr("AutoIncKey").ToString())
                        Case "2" : midMenuIds.Add(dr("AutoIncKey").ToString())
                        Case "3" : btmMenuIds.Add(dr("AutoIncKey").ToString())
                        Case "4" : subMenuIds.Add(dr("AutoIncKey").ToString())
                    End Select
                End While
            Else
                ' With no menu rows, nothing is deleted.
                Return
            End If
        End Using

        ' Each pair of deletes removes rows that sit below a level (child key > 0) and whose
        ' parent at that level is no longer in the tree. Each pair covers both Group_Menus and
        ' Menu_Access, for top, mid and bottom parents in turn.
        sSql.Append("DELETE FROM Group_Menus WHERE GPMN_mmnu_autoinckey > 0 AND ")
        sSql.AppendLine($"GPMN_tmnu_autoinckey Not IN ({ String.Join(", ", topMenuIds)});")
        sSql.Append("DELETE FROM Menu_Access WHERE MNAC_mmnu_autoinckey > 0 AND ")
        sSql.AppendLine($"MNAC_tmnu_autoinckey NOT IN ({ String.Join(", ", topMenuIds)});")

        sSql.Append("DELETE FROM Group_Menus WHERE GPMN_bmnu_autoinckey > 0 And ")
        sSql.AppendLine($"GPMN_mmnu_autoinckey Not IN ({ String.Join(", ", midMenuIds)});")
        sSql.Append("DELETE FROM Menu_Access WHERE MNAC_bmnu_autoinckey > 0 And ")
        sSql.AppendLine($"MNAC_mmnu_autoinckey Not IN ({ String.Join(", ", midMenuIds)});")

        sSql.Append("DELETE FROM Group_Menus WHERE GPMN_smnu_autoinckey > 0 AND ")
        sSql.AppendLine($"GPMN_bmnu_autoinckey Not IN ({ String.Join(", ", btmMenuIds)});")
        sSql.Append("DELETE FROM Menu_Access WHERE MNAC_smnu_autoinckey > 0 AND ")
        sSql.AppendLine($"MNAC_bmnu_autoinckey NOT IN ({ String.Join(", ", btmMenuIds)});")
        ' All six deletes run as one batch, with a larger timeout argument (600) than the read
        ' (30).
        DataAccess.ExecuteCommand(sSql.ToString(), Nothing, 600)

    End Sub

    ''' <summary>
    ''' Each tick alternates the bell between the coloured icon named from NotificationIconColor and
    ''' a white or grey outline chosen by the theme, which makes the button flash.
    ''' </summary>
    Private Sub timerNotificationFlash_Tick(sender As Object, e As EventArgs) Handles timerNotificationFlash.Tick

        Dim notificationIconResourceName As String = "Bell_" & MainMenuSettings.NotificationIconColor & "_Outline_32x"
        Dim currentImage = DirectCast(My.Resources.Resources.ResourceManager.GetObject(
         notificationIconResourceName, My.Resources.Resources.Culture), Image)
        Dim alternateImage As Image

        Dim flashIncrement = MainMenuSettings.FlashIncrement
        Dim notificationSound = MainMenuSettings.NotificationSound

        Thread.Sleep(1)

        ' A value below 1 is clamped to 1 and written back, so the interval set below is at least
        ' 1000 ms.
        If flashIncrement < 1 Then
            MainMenuSettings.FlashIncrement = 1
            flashIncrement = 1
        End If

        ' The sound plays once per alert; timerNotify_Tick resets notificationPlayed when nothing is pending.
        If notificationSound And Not notificationPlayed Then
            PlayNotification()
        End If

        ' The interval is in milliseconds, so a FlashIncrement of 3 gives a tick every 3000 ms.
        timerNotificationFlash.Interval = flashIncrement * 1000
        If MainMenuSettings.NotificationFlash Then
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then
                alternateImage = DirectCast(My.Resources.Resources.ResourceManager.GetObject("Bell_White_Outline_32x",
                                            My.Resources.Resources.Culture), Image)
                ' When the button already shows the coloured icon it switches to the outline;
                ' otherwise it goes back to the coloured one. If the coloured resource is missing,
                ' CompareImages returns False and the image is left as it is.
                If CompareImages(btnNotificationButton.Image, currentImage) Then
                    btnNotificationButton.Image = alternateImage
                Else
                    If currentImage IsNot Nothing Then
                        btnNotificationButton.Image = currentImage
                    End If
                End If
            Else
                alternateImage = DirectCast(My.Resources.Resources.ResourceManager.GetObject("Bell_Grey_Outline_32x",
                                            My.Resources.Resources.Culture), Image)
                If CompareImages(btnNotificationButton.Image, currentImage) Then
                    If currentImage IsNot Nothing Then
                        btnNotificationButton.Image = alternateImage
                    End If
                ElseIf currentImage IsNot Nothing Then
                    btnNotificationButton.Image = currentImage
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares by pixel content. It returns False when either image is Nothing or at the first
    ''' differing pixel. Width comes from img1 and height from img2, so both images need the same
    ''' size, and a W×H image costs up to W×H GetPixel calls on each. Callers pass Image values,
    ''' which convert to Bitmap implicitly.
    ''' </summary>
    Private Function CompareImages(img1 As Bitmap, img2 As Bitmap) As Boolean
        If img1 Is Nothing OrElse img2 Is Nothing Then Return False
        For x As Integer = 0 To img1.Width - 1
            For y As Integer = 0 To img2.Height - 1
                If img1.GetPixel(x, y) <> img2.GetPixel(x, y) Then
                    Return False
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Plays the system Exclamation sound and sets notificationPlayed, which the flash tick checks
    ''' so the same alert does not sound again.
    ''' </summary>
    Private Sub PlayNotification()
        System.Media.SystemSounds.Exclamation.Play()
        notificationPlayed = True
    End Sub

End Class
