Imports System.Reflection
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Common.CustomEventArgs
Imports CYBELIO.Trends.Common.Enums
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Utils.WinApi
Imports TrendsFinancialReports
Imports TrendsSystemSetup
Imports TrendsBudget
Imports TrendsRequisitions
Imports TrendsReqReviewer
Imports TrendsReqConvert
Imports TrendsPayrollAuthorization
Imports TrendsEmployeeInformation
Imports TrendsPayrollEmail
Imports TrendsPurchaseOrdersPR
Imports TrendsPurchaseOrdersAP
Imports TrendsPayrollMaintenance
Imports TrendsPayrollQuickEntry
Imports TrendsPaymentsAP
Imports TrendsAccountsPayableSetup
Imports TrendsRollover
Imports TrendsUserSetup
Imports TrendsInventory
Imports TrendsInventoryReports

Partial Friend Class MainMenuFrm
    Inherits Form

#Region "Dynamically Opening Modules"
    Private Function InitializeModuleButton(menuItem As TrendsMenuItem) As Button
        Dim moduleName = menuItem.ActionNameOne.Replace("Trends", "").Replace(".dll", "")

        Dim moduleButton As New C1.Win.C1Input.C1Button() With {
        .Text = System.Text.RegularExpressions.Regex.Replace(menuItem.Text, "&([\w])", "$1"),
        .Name = $"{moduleName}{If(menuItem.ActionNameTwo <> "", "~" & menuItem.ActionNameTwo, "")}",
        .AutoSize = True,
        .Enabled = False,
        .Height = btnMain.Height - 4,
        .Margin = New Padding With {.All = 2},
        .Top = 0,
        .UseVisualStyleBackColor = True,
        .UseVisualStyleForeColor = True,
        .VisualStyle = CType(6, C1.Win.C1Input.VisualStyle),
        .VisualStyleBaseStyle = CType(5, C1.Win.C1Input.VisualStyle),
        .Tag = menuItem
    }

        C1ThemeController1.SetTheme(moduleButton, "(default)")

        AddHandler moduleButton.Click, AddressOf ModuleButton_Click
        HookMouseMove(moduleButton)
        Return moduleButton
    End Function

    Private Function LoadModule(menuItem As TrendsMenuItem, moduleButton As Button) As Boolean
        menuItem.HWnd = menuProxy.LoadModule(moduleButton.Name)
        WinApi.SetForegroundWindow(menuItem.HWnd)
        ' A handle of zero or less counts as a failed load. SetForegroundWindow above is called
        ' before this check.
        Return menuItem.HWnd > 0
    End Function

    Private Function AddModButtonToBarDotNet(menuItem As TrendsMenuItem) As Boolean
        Try
            ' Create and configure the button
            Dim moduleButton As New C1.Win.C1Input.C1Button()
            ConfigureButton(moduleButton, menuItem)
            OpenModulesFlowLayoutPanel.Controls.Add(moduleButton) ' Add to OpenModulesFlowLayoutPanel directly
            Console.WriteLine($"Button named '{moduleButton.Name}' added to bar.") ' For debugging
            AdjustFlowLayoutPanel()
            ' Load and activate the module
            menuItem.HWnd = 0 ' skip any looking for running instances in LoadModule
            If LoadAndInitializeModule(menuItem) Then
                moduleButton.Tag = menuItem ' Set the Tag property for later usage
                moduleButton.Enabled = True
                SplashFrm.CloseSplash()
                ' Lets pending paint messages run so the bar shows the enabled button once the
                ' splash has closed.
                Application.DoEvents()
                Return True
            End If
            OpenModulesFlowLayoutPanel.Controls.Remove(moduleButton)
        Catch ex As Exception
            Console.WriteLine("Error adding module button: " & ex.Message)
        End Try

        Return False
    End Function

    Private Sub ConfigureButton(moduleButton As C1.Win.C1Input.C1Button, menuItem As TrendsMenuItem)
        ' Every occurrence of "Trends" and ".dll" is removed, not only the prefix and suffix. For
        ' example, "TrendsBudget.dll" becomes "Budget", and with ActionNameTwo "X" the name
        ' becomes "Budget~X".
        Dim moduleName = menuItem.ActionNameOne.Replace("Trends", "").Replace(".dll", "")
        ' Drops the mnemonic ampersand before a word character, e.g. "&Budget" shows as "Budget".
        moduleButton.Text = System.Text.RegularExpressions.Regex.Replace(menuItem.Text, "&([\w])", "$1")
        moduleButton.Name = $"{moduleName}{If(menuItem.ActionNameTwo <> "", "~" & menuItem.ActionNameTwo, "")}"
        moduleButton.AutoSize = True
        ' The button stays disabled until its module loads. If loading fails, the caller removes
        ' it from the bar.
        moduleButton.Enabled = False
        ' With a 2-pixel margin on each side, the button's outer height matches btnMain, e.g. 30
        ' gives 26 + 2 + 2.
        moduleButton.Height = btnMain.Height - 4
        moduleButton.Margin = New Padding With {.All = 2}
        moduleButton.Top = 0
        moduleButton.UseVisualStyleBackColor = True
        moduleButton.UseVisualStyleForeColor = True
        moduleButton.VisualStyle = CType(6, C1.Win.C1Input.VisualStyle)
        moduleButton.VisualStyleBaseStyle = CType(5, C1.Win.C1Input.VisualStyle)
        moduleButton.Tag = menuItem

        C1ThemeController1.SetTheme(moduleButton, "(default)")

        AddHandler moduleButton.Click, AddressOf ModuleButton_Click
        HookMouseMove(moduleButton)
    End Sub

    Private Sub AdjustFlowLayoutPanel()
        ' The extra scroll bar height puts the panel's horizontal scroll bar past the container's
        ' height.
        OpenModulesFlowLayoutPanel.Height = OpenModulesFlpContainer.Height + SystemInformation.HorizontalScrollBarHeight

        ' Scroll to the right to see the new button
        OpenModulesFlowLayoutPanel.HorizontalScroll.Value = OpenModulesFlowLayoutPanel.HorizontalScroll.Maximum
        UpdateScrollButtons()
        OpenModulesFlowLayoutPanel.Refresh() ' Force repaint
    End Sub

    ''' <summary>
    ''' Loads the specified Trends module based on the provided menu item data, instantiates the module, and attaches an event handler for module disposal handling.
    ''' </summary>
    ''' <param name="menuItem">The Trends menu item containing information about the module to be loaded, including the numeric key to identify the specific module.</param>
    ''' <returns>True if the module is successfully loaded and initialized, otherwise False.</returns>
    Private Function LoadAndInitializeModule(menuItem As TrendsMenuItem) As Boolean
        Try
            ' Dynamically resolve the module type based on TrendsModules enum
            Dim moduleType As Type = GetModuleType(menuItem.NumericKey - 998000)
            If moduleType Is Nothing Then
                Console.WriteLine("Module type not found.")
                Return False
            End If

            ' Initialize the module with dependencies
            Dim moduleInstance As ITrendsModule = CType(Activator.CreateInstance(moduleType, businessLogic), ITrendsModule)
            menuItem.HWnd = moduleInstance.LoadModule(New ModuleLoadOptions(ModuleLoadStyle.StartForm, menuItem.NetModuleStartupForm, Me))
            ' The handler is attached only after LoadModule returns, so a ModuleClosing raised
            ' during LoadModule does not reach this form.
            AddHandler moduleInstance.ModuleClosing, AddressOf TrendsModule_Disposing
            ' Success requires a positive window handle from the module.
            Return menuItem.HWnd > 0

        Catch ex As Exception
            Console.WriteLine("Error loading module: " & ex.Message)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Retrieves the corresponding type definition for a given TrendsModules enumeration value, representing different modules within the Trends system.
    ''' </summary>
    ''' <param name="moduleTrends">The TrendsModules enumeration value that identifies a specific module within the Trends system.</param>
    ''' <returns>The Type object that represents the type of the module associated with the given TrendsModules value.</returns>
    Private Function GetModuleType(moduleTrends As TrendsModules) As Type
        Select Case moduleTrends
            Case TrendsModules.FinancialReports
                Return GetType(FinancialReportsModule)
            Case TrendsModules.SystemSetup
                Return GetType(TrendsSystemSetupModule)
            Case TrendsModules.Budget
                Return GetType(TrendsBudgetModule)
            Case TrendsModules.Requisitions
                Return GetType(TrendsRequisitions.TrendsRequisitions)
            Case TrendsModules.ReqReviewer
                Return GetType(TrendsReqReviewer.TrendsReqReviewer)
            Case TrendsModules.ReqConvert
                Return GetType(TrendsReqConvert.TrendsReqConvert)
            Case TrendsModules.PayrollAuth
                Return GetType(TrendsPayrollAuthorization.TrendsPayrollAuthorization)
            Case TrendsModules.EmpInfo
                Return GetType(TrendsEmployeeInformationModule)
            Case TrendsModules.Email
                Return GetType(TrendsPayrollEmail.TrendsPayrollEmail)
            Case TrendsModules.PurchaseOrdersPR
                Return GetType(TrendsPurchaseOrdersPRModule)
            Case TrendsModules.PurchaseOrdersAP
                Return GetType(TrendsPurchaseOrdersAP.TrendsPurchaseOrdersAP)
            Case TrendsModules.PayrollMaintenance
                Return GetType(TrendsPayrollMaintenanceModule)
            Case TrendsModules.PayrollQuickEntry
                Return GetType(TrendsPayrollQuickEntryModule)
            Case TrendsModules.PaymentsAP
                Return GetType(TrendsPaymentsAP.TrendsPaymentsAP)
            Case TrendsModules.DimSetup
                Return GetType(TrendsAccountsPayableSetupModule)
            Case TrendsModules.Rollover
                Return GetType(TrendsRolloverModule)
            Case TrendsModules.UserSetup
                Return GetType(TrendsUserSetup.TrendsUserSetup)
            Case TrendsModules.Inventory
                Return GetType(TrendsInventory.TrendsInventory)
            Case TrendsModules.InventoryReports
                Return GetType(TrendsInventoryReports.TrendsInventoryReports)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Handles the event triggered when a Trends module is disposed, removes associated controls and event handlers, and resets user status.
    ''' </summary>
    ''' <param name="sender">The object that triggered the disposal event, typically the instance of the module being disposed.</param>
    ''' <param name="e">The string value that contains additional context or information about the module being disposed.</param>
    Private Sub TrendsModule_Disposing(sender As Object, e As String)
        Dim moduleKey As String = e
        ' Trends dll name to trends file name
        Dim exceptionList As New Dictionary(Of String, String) From {
            {"TrendsBudgetModule", "Budget"},
            {"TrendsSystemSetupModule", "GblSetup"},
            {"FinancialReportsModule", "FinancialReports"},
            {"TrendsRequisitions", "Requisition"},
            {"TrendsReqReviewer", "ReqReviewer"},
            {"TrendsReqConvert", "ReqConv"},
            {"TrendsPayrollAuthorization", "NewPayrollAuth"},
            {"TrendsEmployeeInformationModule", "EmpInfo"},
            {"TrendsPayrollEmail", "PyrlDDEmail"},
            {"TrendsPayrollMaintenanceModule", "PayrollMaint"},
            {"TrendsPurchaseOrdersPRModule", "NewPayrPurcOrdr"},
            {"TrendsPurchaseOrdersAP", "PurcOrdr"},
            {"TrendsPayrollQuickEntryModule", "NewQuikPayroll"},
            {"TrendsPaymentsAP", "AuthPymt"},
            {"TrendsAccountsPayableSetupModule", "DimSetup"},
            {"TrendsRolloverModule", "Rollover"},
            {"TrendsUserSetup", "UserSetup"},
            {"TrendsInventory", "Inventory"},
            {"TrendsInventoryReports", "InventoryReports"}
        }
        ' See if our name is in the exception returned and if so, then replace it with the correct name
        If exceptionList.ContainsKey(moduleKey) Then
            ' Replace the old name with the new name
            moduleKey = exceptionList(moduleKey)
        End If
        ' Find the correct button using LINQ
        For Each moduleButton As Button In OpenModulesFlowLayoutPanel.Controls.OfType(Of Button)()
            Dim menuItem As TrendsMenuItem = TryCast(moduleButton.Tag, TrendsMenuItem)
            ' Only buttons with NumericKey above 990000 are considered. The Name is compared
            ' whole, so the mapped key must equal the name built in ConfigureButton, including any
            ' "~" suffix.
            If menuItem IsNot Nothing AndAlso menuItem.NumericKey > 990000 AndAlso moduleButton.Name = moduleKey Then
                ' Control changes are marshalled to the panel's thread in case the closing event
                ' arrives from another thread.
                OpenModulesFlowLayoutPanel.InvokeIfRequired(
                    Sub()
                        OpenModulesFlowLayoutPanel.Controls.Remove(moduleButton)
                        ' Removing a control from the collection does not dispose it, so it is
                        ' disposed explicitly.
                        moduleButton.Dispose()
                    End Sub
                )
                ' Remove event handlers
                RemoveEventHandlers(sender)

                ' Dispose of the module instance
                If TypeOf sender Is IDisposable Then
                    DirectCast(sender, IDisposable).Dispose()
                End If
                sender = Nothing

                ' Finally, update user status
                Dim moduleName As String = $"Trends{moduleKey}.dll"
                updateUserStatus(moduleName, False)
                ' Returning straight after the removal ends the loop, so the control collection is
                ' not enumerated again after it changes. The fallback below runs only when no
                ' button matched.
                Return
            End If
        Next
        ' Invoke the module button removal on the UI thread if required
        OpenModulesFlowLayoutPanel.InvokeIfRequired(
           Sub()
               Dim foundButton As Button = OpenModulesFlowLayoutPanel.Controls _
                      .OfType(Of Button)() _
                      .FirstOrDefault(Function(b)
                                          Dim buttonItem As TrendsMenuItem = TryCast(b.Tag, TrendsMenuItem)
                                          Return buttonItem IsNot Nothing AndAlso buttonItem.NumericKey > 990000 AndAlso b.Name = moduleKey
                                      End Function)

               If foundButton IsNot Nothing Then
                   OpenModulesFlowLayoutPanel.Controls.Remove(foundButton)
                   foundButton.Dispose()
               End If
           End Sub
        )
        Console.WriteLine($"TrendsModule_Disposing({e})")
        ' Remove event handlers
        RemoveEventHandlers(sender)

        sender = Nothing

        ' Finally, update user status
        Dim moduleName2 As String = $"Trends{moduleKey}.dll"
        updateUserStatus(moduleName2, False)
    End Sub

    ''' <summary>
    ''' Removes all registered event handlers from a given module instance to prevent memory leaks and ensure proper cleanup during module disposal.
    ''' </summary>
    ''' <param name="moduleInstance">The instance of the module from which to remove all event handlers.</param>
    Private Sub RemoveEventHandlers(moduleInstance As Object)
        If moduleInstance Is Nothing Then Return

        Dim moduleType As Type = moduleInstance.GetType()
        Dim events() As EventInfo = moduleType.GetEvents(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)

        For Each evt As EventInfo In events
            ' The Try is per event, so one event that fails to detach does not stop the rest from
            ' being cleared.
            Try
                ' Only events whose backing delegate field has the same name as the event are
                ' cleared. For any other event the field lookup returns Nothing and the event is
                ' skipped.
                Dim field As FieldInfo = moduleType.GetField(evt.Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If field IsNot Nothing Then
                    Dim eventDelegate As [Delegate] = TryCast(field.GetValue(moduleInstance), [Delegate])
                    If eventDelegate IsNot Nothing Then
                        ' GetInvocationList returns a snapshot, so removing handlers inside this
                        ' loop does not disturb the iteration.
                        For Each handler As [Delegate] In eventDelegate.GetInvocationList()
                            evt.RemoveEventHandler(moduleInstance, handler)
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Handle any exceptions that might occur during event handler removal
                Console.WriteLine($"Error removing event handler for {evt.Name}: {ex.Message}")
            End Try
        Next
    End Sub
#End Region

#Region "checks for if user has reqs"

    'Return True if user has new Requisitions to review
    Private Function ChkReqsStatus() As Boolean
        Dim SQLString As String
        Dim sqlParams As String()

        ' This branch is tested first, so when isMando is 0 the reviewer level and reviewer-from
        ' values are not consulted.
        If GlobalVars.isMando = 0 Then
            'If user has reviewer level above 2 (copied from req reviewer module) - or isnt a mando employee (most users)
            SQLString = "Select APRQ_Status from req_info, req_Aprv " &
                "where SysI_ID_Num = @sysID" &
                " and APRQ_Status = 'O'" &
                " and RQAP_approved = 0 " &
                "and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key " &
                "AND APRV_AutoInc_Key = @UserReviewer" &
                " AND Req_Info.APRQ_reqnum NOT IN " &
                "(SELECT APRQ_ReqNum FROM Passwrds, req_info WHERE req_info.APRQ_ReqNum = Passwrds.Pass_Locked_ReqNum)"
            sqlParams = New String() {"@sysID", CStr(GlobalVars.SysIdNum),
                                      "@UserReviewer", CStr(GlobalVars.UserReviewer)}

        ElseIf GlobalVars.UserRevLevel > 0 Then
            ' A req counts only if no other reviewer on it is still unapproved, apart from
            ' mandatory reviewers whose type is at or below the user's level. For example, at
            ' level 1 a mandatory type 2 reviewer blocks it and a type 1 reviewer does not.
            If GlobalVars.UserRevLevel < 3 Then
                SQLString = "Select * from Aprv_Names, req_info, req_Aprv " &
                    "WHERE Req_Info.SysI_ID_Num = @sysID" &
                    " and APRQ_Status = 'O' AND RQAP_approved = 0 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key " &
                    "AND Aprv_Names.APRV_AutoInc_Key = @UserReviewer" &
                    " AND Req_Aprv.APRQ_AutoInc_Key NOT IN (SELECT Req_Aprv.APRQ_AutoInc_Key FROM Aprv_Names, req_info, req_Aprv " &
                    "WHERE Req_Info.SysI_ID_Num = @sysID" &
                    " and APRQ_Status = 'O' AND Aprv_Names.APRV_AutoInc_Key <> @UserReviewer" &
                    " AND RQAP_approved <> 1 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND (APRV_Mando_Rev = 0 OR (APRV_Mando_Type > @RevLevel)) AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key)"
            Else
                ' At level 3 or above, another unapproved reviewer blocks the req if not
                ' mandatory, or if mandatory with a type above both 2 and the user's level. For
                ' example, at level 3 type 4 blocks and type 3 does not.
                SQLString = "Select * from Aprv_Names, req_info, req_Aprv " &
                    "WHERE Req_Info.SysI_ID_Num = @sysID" &
                    " and APRQ_Status = 'O' AND RQAP_approved = 0 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key " &
                    "AND Aprv_Names.APRV_AutoInc_Key = @UserReviewer" &
                    " AND Req_Aprv.APRQ_AutoInc_Key NOT IN (SELECT Req_Aprv.APRQ_AutoInc_Key FROM Aprv_Names, req_info, req_Aprv " &
                    "WHERE Req_Info.Sysi_ID_Num = @sysID" &
                    " and APRQ_Status = 'O' AND Aprv_Names.APRV_AutoInc_Key <> @UserReviewer" &
                    " AND RQAP_approved <> 1 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND (APRV_Mando_Rev = 0 OR (APRV_Mando_Type > 2 and aprv_mando_type <> @RevLevel and aprv_mando_type > @RevLevel)) AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key)"
            End If
            sqlParams = New String() {"@sysID", CStr(GlobalVars.SysIdNum),
                                      "@UserReviewer", CStr(GlobalVars.UserReviewer),
                                      "@RevLevel", CStr(CInt(GlobalVars.UserRevLevel))}
        ElseIf GlobalVars.UserRevFrm > 0 Then
            ' Here only other unapproved reviewers with a mandatory-from value above the user's
            ' block the req.
            SQLString = "Select * from Aprv_Names, req_info, req_Aprv " &
                "WHERE Req_Info.SysI_ID_Num = @sysID" &
                " and APRQ_Status = 'O' AND RQAP_approved = 0 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key " &
                "AND Aprv_Names.APRV_AutoInc_Key = @UserReviewer" &
                " AND Req_Aprv.APRQ_AutoInc_Key NOT IN (SELECT Req_Aprv.APRQ_AutoInc_Key FROM Aprv_Names, req_info, req_Aprv " &
                "WHERE Req_Info.Sysi_ID_Num = @sysID" &
                " and APRQ_Status = 'O' AND Aprv_Names.APRV_AutoInc_Key <> @UserReviewer" &
                " AND APRV_Mando_From > @RevFrom" &
                " AND RQAP_approved <> 1 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key)"
            sqlParams = New String() {"@sysID", CStr(GlobalVars.SysIdNum),
                                      "@UserReviewer", CStr(GlobalVars.UserReviewer),
                                      "@RevFrom", CStr(CInt(GlobalVars.UserRevFrm))}
        Else
            'Most users will have the following query run for them
            SQLString = "Select * from Aprv_Names, req_info, req_Aprv " &
                "WHERE Req_Info.SysI_ID_Num = @sysID" &
                " and APRQ_Status = 'O' AND RQAP_approved = 0 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key " &
                "AND Aprv_Names.APRV_AutoInc_Key = @UserReviewer" &
                " AND Req_Aprv.APRQ_AutoInc_Key NOT IN (SELECT Req_Aprv.APRQ_AutoInc_Key FROM Aprv_Names, req_info, req_Aprv " &
                "WHERE Req_Info.Sysi_ID_Num = @sysID" &
                " and APRQ_Status = 'O' AND Aprv_Names.APRV_AutoInc_Key <> @UserReviewer" &
                " AND RQAP_approved <> 1 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key AND APRV_Level = 'R' AND Req_Aprv.Aprv_autoinc_key = Aprv_Names.Aprv_Autoinc_key)"
            sqlParams = New String() {"@sysID", CStr(GlobalVars.SysIdNum),
                                      "@UserReviewer", CStr(GlobalVars.UserReviewer)}
        End If

        Using dt As DataTable = DataAccess.GetDataTable(SQLString, sqlParams, 600)
            Return dt?.Rows?.Count > 0
        End Using
    End Function

    ' check to see if there are purchase orders that need to be done
    Private Function ChkPOStatus() As Boolean
        Dim pendingApprovals As Boolean = False
        Dim SQLString As String

        SQLString = "Select APRQ_Status from Req_Info, Req_Aprv"

        'getting the primary info for the currently logged on user.
        'and the req has not been rejected(status = "O") and the req has not been pulled into the purchase order process
        SQLString &= " WHERE Req_Info.SysI_ID_Num = @sysID and APRQ_Status = 'O'"

        'and the user has not signed off on it
        SQLString &= " AND RQAP_approved = 0 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key"

        'and the user is the assigned reviewer for the req          
        SQLString &= " AND APRV_AutoInc_Key = @UserApprover AND Req_Aprv.APRQ_AutoInc_Key NOT IN" &
            " (SELECT Req_Aprv.APRQ_AutoInc_Key FROM req_info, req_Aprv" &
            " WHERE Req_Info.SysI_ID_Num = @sysID and APRQ_Status = 'O'" &
            " AND RQAP_approved <> 1 and Req_Info.APRQ_AutoInc_Key = req_Aprv.APRQ_AutoInc_Key" &
            " AND APRV_AutoInc_Key <> @UserApprover)"

        ' Read returns True only when the result has at least one row. This check matches on
        ' UserApprover rather than UserReviewer.
        If DataAccess.GetDataTable(
            SQLString,
            New String() {"@sysID", CStr(GlobalVars.SysIdNum),
                          "@UserApprover", CStr(GlobalVars.UserApprover)}, 600).CreateDataReader().Read() Then
            ' user has new purchase order to review - show the alert
            pendingApprovals = True
        End If
        Return pendingApprovals
    End Function

#End Region 'checks for if user has reqs

End Class
