' Builds the application's main context menu from a flat list of entries whose parent codes form a
' tree. GetTrendsMenuItems picks entries from global session state: school or not, user id,
' profile level, MFA flags, cloud mode, database name, the current date and marker files.
' GetTrendsMenu passes that list through a permission filter into a module field.
' BuildTrendsContextMenu then walks that field recursively from the root to create ToolStrip
' items. Every leaf entry shares one click handler and carries its entry in Tag, while sub-menu
' entries get their children instead. The icon properties turn each icon into a resource name
' chosen by the current theme's icon colour, looked up when items are built.
Imports System.IO
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data

Public Module MenuBuilder
    Private Const MENU_LEVELS As Integer = 3
    ''' <summary>
    ''' Entry list that BuildTrendsContextMenu reads at every level of its recursion. GetTrendsMenu
    ''' must assign it before the first call, and each later GetTrendsMenu call replaces it for the
    ''' whole process, since module fields are shared.
    ''' </summary>
    Private _trendsMenuItems As List(Of TrendsMenuItem)
    ''' <summary>
    ''' The menu most recently returned by GetTrendsMenu. Each call creates a new strip and
    ''' overwrites this reference rather than reusing the old one.
    ''' </summary>
    Private _trendsContextMenu As ContextMenuStrip = Nothing

    ''' <summary>
    ''' Returns a newly built context menu for the current session state. The handler passed in is
    ''' attached to every leaf entry, so the caller decides what a click does by reading the clicked
    ''' item's Tag.
    ''' </summary>
    Public Function GetTrendsMenu(itemClickAction As EventHandler, Optional backgroundImage As Image = Nothing) As ContextMenuStrip

        Dim usrPermissionMenuItems = New UserPermission

        ' The entry list is rebuilt from the current global state on each call, then passed
        ' through RemoveMenuItems, and only the list it returns is stored. Any entry missing from
        ' that list disappears together with everything below it, because children are reached
        ' only by walking down from the root.
        _trendsMenuItems = usrPermissionMenuItems.RemoveMenuItems(GetTrendsMenuItems())

        ' Build ContextMenu.
        _trendsContextMenu = New ContextMenuStrip()

        ' Keeps the default font family and changes only the size, to 13 points in regular style.
        _trendsContextMenu.Font = New Font(_trendsContextMenu.Font.FontFamily, 13, FontStyle.Regular)
        ' Item images are scaled to 32 by 32 pixels whatever size the resource image has.
        _trendsContextMenu.ImageScalingSize = New Size With {.Width = 32, .Height = 32}
        _trendsContextMenu.Renderer = New MenuStripRenderer()
        ' Both margins are shown, so space is reserved on the left for images and check marks even
        ' on rows that have neither.
        _trendsContextMenu.ShowImageMargin = True
        _trendsContextMenu.ShowCheckMargin = True
        _trendsContextMenu.DropShadowEnabled = True

        ' Starts the recursive build at the root. The default empty parent code selects the
        ' entries whose ParentCode is empty, and these become the top-level rows.
        _trendsContextMenu.Items.AddRange(BuildTrendsContextMenu(itemClickAction))


        Return _trendsContextMenu
    End Function

    ''' <summary>
    ''' Builds the items for one menu level: the entries whose ParentCode equals parentCode, sorted
    ''' by Order. Each sub-menu entry calls this again with its own Code, so the depth follows the
    ''' parent links in the data with no fixed limit. The links must form a tree, because a chain of
    ''' codes leading back to itself would recurse without end. An entry whose parent is never
    ''' reached from the root is not shown.
    ''' </summary>
    Private Function BuildTrendsContextMenu(itemClickAction As EventHandler, Optional parentCode As String = "") As ToolStripItem()
        ' OrderBy is stable, so entries with equal Order keep the order the list has when it
        ' reaches here. For example, under System Setup in the school branch, the system setup
        ' entry, the Rollover entry and its separator all have Order 1 and appear in the order
        ' they were added. In the other branch the Rollover pair is added first, so it comes
        ' before the system setup entry.
        Dim menuItems = (From m In _trendsMenuItems Where m.ParentCode = parentCode Order By m.Order).ToList()
        Dim element As ToolStripMenuItem

        Dim toolStripItems = New List(Of ToolStripItem)()

        For Each mi As TrendsMenuItem In menuItems
            ' An entry without text is skipped entirely. Anything that names it as parent is never
            ' reached, because its Code is never used for a recursive call.
            If (mi.Text Is Nothing) Then Continue For

            ' The menu item is created before the kind of entry is known. For a separator entry it
            ' is built and may get an image, but it is never added to the result.
            element = New ToolStripMenuItem(mi.Text)


            ' A Nothing IconKey is replaced by an empty string before the lookup. GetObject
            ' returns Nothing for a name that is not in the resources, and the cast keeps Nothing,
            ' so a missing icon only leaves the item without an image. A resource under that key
            ' that is not an Image would make CType throw.
            Dim img = CType(My.Resources.Resources.ResourceManager.GetObject(If(mi.IconKey, ""), My.Resources.Resources.Culture), Image)
            If img IsNot Nothing Then
                element.Image = img
            End If


            ' Any text made only of dashes, such as "-" or "---", becomes a disabled separator,
            ' and so does an empty text. The entry's Code is not followed for a separator, and it
            ' gets no Tag or handler.
            If (mi.Text.Replace("-", "") = "") Then
                toolStripItems.Add(New ToolStripSeparator With {.Enabled = False})
            ElseIf mi.ActionType = TrendsMenuType.ContextMenu Then
                ' A sub-menu entry gets its children from a recursive call with its own Code, and
                ' it receives no click handler or Tag, so clicking it only opens the drop-down. If
                ' no entry names it as parent, it is still added, with an empty drop-down.
                element.DropDownItems.AddRange(BuildTrendsContextMenu(itemClickAction, mi.Code))
                toolStripItems.Add(element)

            Else
                ' Every other entry is a leaf, and all leaves share the same handler. Tag holds
                ' the whole entry so the handler can tell leaves apart. This matters because
                ' several entries share a Code: Export Screen and User Status both use
                ' DisplayCurrentUsers, and up to three Utilities entries use ChangeLoginPassword.
                AddHandler element.Click, itemClickAction
                element.Tag = mi

                toolStripItems.Add(element)
            End If

        Next


        ' Returns the items in sorted order, separators included and skipped entries left out. If
        ' no entry has this parent, it returns an empty array.
        Return toolStripItems.ToArray
    End Function

    ''' <summary>
    ''' Builds the full, unfiltered entry list for the session. NotASchool picks one of two layouts
    ''' that overlap but differ in which entries they add and in their gates on user id, profile
    ''' level, MFA state and dates. In each constructor call the first argument is the text, the
    ''' second the Code, the third the parent code matched against other Codes, and the sixth the
    ''' Order used for sorting.
    ''' </summary>
    Private Function GetTrendsMenuItems() As List(Of TrendsMenuItem)
        ' The marker file in the working directory turns on extra entries in the non-school
        ' branch: Purchase Orders, an AdminTools separator, and the Rollover pair within its date
        ' window.
        Dim IsTestingMenu As Boolean = IO.File.Exists(Path.Combine(GlobalVars.WrkDir, "TestingReqs.CYBELIOTester"))

        ' Local MFA flag. It starts from whether the user has MFA set up and is forced True for
        ' School_ID "568". In the school branch it gates the Payroll sub-menu, Payroll Reports and
        ' Payroll Setup. It is separate from GlobalVars.InstMFAMandatory, which is the flag the
        ' later block test reads.
        Dim InstMFAMandatory As Boolean = GlobalVars.UserMFASetup

        If GlobalVars.School_ID = "568" Then InstMFAMandatory = True


        Dim menuItems = New List(Of TrendsMenuItem)()

        ' NotASchool = False selects the school layout, and the Else branch builds the other
        ' layout.
        If GlobalVars.NotASchool = False Then

            ' The entries from here down to Exit come before the MFA check, so the school branch
            ' adds them whatever the MFA state is.
            menuItems.Add(New TrendsMenuItem("System Setup", Enums.MidMenus.SystemSetup, Enums.TopMenus.Utilities, 0, 0, 1, False, SystemSetupIcon, 0, 0, "SystemSetup", "", "", ""))
            ' The first child of System Setup is added here, ahead of the MFA check, so in this
            ' branch the System Setup sub-menu always has at least this entry.
            menuItems.Add(New TrendsMenuItem("Trends System Setup", Enums.BtmMenus.TrendsSystemSetup, Enums.MidMenus.SystemSetup, TrendsMenuType.StreamLineMenu, 998008, 1, False, TrendsSystemSetupIcon, 0, 1, "TrendsGblSetup.dll", "", "", Nothing))

            menuItems.Add(New TrendsMenuItem("Utilities", Enums.TopMenus.Utilities, "", 0, 0, 3, False, UtilitiesIcon, 0, 0, "Utilities", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Log Off", Enums.MidMenus.LogOff, Enums.TopMenus.Utilities, 0, 0, 20, False, LogoffIcon, 0, 2, "LogOnFrm", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Setup Multi Factor Authentication", Enums.MidMenus.ChangeLoginPassword, Enums.TopMenus.Utilities, 0, 0, 6, False, SetupMFAIcon, 0, 2, "SetupMFA", "", "", ""))
            ' The feedback entry is added only for UserID 32. It shares Order 6 and the
            ' ChangeLoginPassword code with its neighbours, so it sorts between the MFA setup
            ' entry and the password entry by insertion order.
            If GlobalVars.UserID = 32 Then
                menuItems.Add(New TrendsMenuItem("Trends Feedback", Enums.MidMenus.ChangeLoginPassword, Enums.TopMenus.Utilities, 0, 0, 6, False, FeedBackIcon, 0, 2, "GiveFeedback", "", "", ""))
            End If

            menuItems.Add(New TrendsMenuItem("Change Login Password", Enums.MidMenus.ChangeLoginPassword, Enums.TopMenus.Utilities, 0, 0, 6, False, ChangeLoginPasswordIcon, 0, 2, "ChgLoginPassFrm", "", "", ""))
            ' Top-level Order values give: Applications 1, Reports 2, Utilities 3, separator 9,
            ' Customize Trends Bar and CYBELIO Tools 10, this separator 11, File Locations and
            ' Trends Update 20, Help 21, About 22, Exit 23. Entries that are left out just leave
            ' gaps.
            menuItems.Add(New TrendsMenuItem("-", "", "", 0, 0, 11, False, "", 0, 0, "", "", "", ""))

            If Not IsOnCloud Then    ' Requires access to server file structure.
                menuItems.Add(New TrendsMenuItem("File Locations", "FilesMenu", "", 0, 0, 20, False, FileLocationsIcon, 0, 0, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Trends Files", "TrendsFiles", Enums.TopMenus.FilesMenu, 0, 999010, 1, False, "", 0, 1, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("CYBELIO Files", "CYBELIOFiles", Enums.TopMenus.FilesMenu, 0, 999011, 2, False, "", 0, 1, "", "", "", ""))

                menuItems.Add(New TrendsMenuItem("Trends Update", Enums.TopMenus.TrendsUpdate, "", 0, 400000, 20, False, TrendsUpdateIcon, 32, 1, "TrendsUpdatesNew", "", "", ""))

                ' The help entry is listed only when the help file exists in the working
                ' directory, and only in this branch. The path is joined by plain concatenation,
                ' so WrkDir is expected to end with a directory separator.
                If System.IO.File.Exists(GlobalVars.WrkDir & "Trends2000.chm") Then menuItems.Add(New TrendsMenuItem("Trends Help", Enums.TopMenus.TrendsHelp, "", 0, 100000, 21, False, TrendsHelpIcon, 32, 1, "", "", "", ""))

                If (GlobalVars.UserProfile >= 1) Then
                    ' The parent is the literal "FilesMenu", the same string File Locations uses
                    ' as its Code, so this entry lands in that sub-menu. Order 3 puts it after the
                    ' two file entries, and it needs UserProfile 1 or higher.
                    menuItems.Add(New TrendsMenuItem("Warrant (Treasury Files)", "WarrantFiles", "FilesMenu", 0, 999015, 3, False, "", 0, 1, "", "", "", ""))
                End If
            End If

            ' About and Exit are added outside the cloud check, with Orders 22 and 23, which make
            ' them the last top-level rows.
            menuItems.Add(New TrendsMenuItem("About Trends", Enums.TopMenus.TrendsAbout, "", 0, 200000, 22, False, AboutTrendsIcon, 32, 1, "", "", "", ""))

            menuItems.Add(New TrendsMenuItem("Exit Trends", Enums.TopMenus.TrendsExit, "", 0, 300000, 23, False, ExitIcon, 32, 1, "", "", "", ""))

            ' If Institution has MFA Mandadatory and it's not set up yet .. remove certain menu items from the Bar.
            If GlobalVars.InstMFAMandatory = True And GlobalVars.UserMFASetup = False Then
            Else

                ' Everything from here to the end of the school branch is skipped when the global
                ' mandatory flag is set and the user has no MFA yet. The user then sees only the
                ' entries added above: Utilities with System Setup, Log Off, MFA setup and
                ' password change, plus the file entries, About and Exit.
                menuItems.Add(New TrendsMenuItem("Applications", Enums.TopMenus.Applications, "", 0, 0, 1, False, ApplicationsIcon, 0, 0, "Applications", "", "", ""))
                ' Both Inventory entries use the Inventory code. Order 4 puts the beta entry after
                ' the regular one at Order 3 under Applications.
                menuItems.Add(New TrendsMenuItem("Inventory New (Beta)", Enums.MidMenus.Inventory, Enums.TopMenus.Applications, 0, 998009, 4, False, InventoryIcon, 0, 1, "TrendsInventory.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Inventory", Enums.MidMenus.Inventory, Enums.TopMenus.Applications, 0, 0, 3, False, InventoryIcon, 0, 1, "TrendsInventory.dll", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Accounts Payable", Enums.MidMenus.AccountsPayable, Enums.TopMenus.Applications, 0, 0, 1, False, AccountsPayableIcon, 0, 0, "AccountsPayable", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Checks", Enums.BtmMenus.Checks, Enums.MidMenus.AccountsPayable, 0, 0, 6, False, "", 0, 1, "TrendsChecks.dll", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Requisitions", Enums.BtmMenus.Requisitions, Enums.MidMenus.AccountsPayable, TrendsMenuType.StreamLineMenu, 998024, 1, False, "", 0, 1, "TrendsRequisition.dll", "", "", Nothing))

                menuItems.Add(New TrendsMenuItem("Payroll Authorization", Enums.BtmMenus.NewPayrollAuthorization, Enums.MidMenus.Payroll, TrendsMenuType.StreamLineMenu, 998011, 3, False, "", 0, 1, "TrendsNewPayrollAuth.dll", "", "", Nothing))

                menuItems.Add(New TrendsMenuItem("Convert Requisitions", Enums.BtmMenus.ConvertReqstoPOs, Enums.MidMenus.AccountsPayable, TrendsMenuType.StreamLineMenu, 998025, 3, False, "", 0, 1, "TrendsReqConv.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Review Requisitions", Enums.BtmMenus.ReviewRequisitions, Enums.MidMenus.AccountsPayable, TrendsMenuType.StreamLineMenu, 998026, 4, False, "", 0, 1, "TrendsReqReviewer.dll", "", "", Nothing))

                menuItems.Add(New TrendsMenuItem("Purchase Orders", Enums.BtmMenus.PurchaseOrders, Enums.MidMenus.AccountsPayable, 0, 998018, 4, False, "", 0, 1, "TrendsPurcOrdr.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Payments", Enums.BtmMenus.Payments, Enums.MidMenus.AccountsPayable, 0, 998001, 5, False, "", 0, 1, "TrendsAuthPymt.dll", "", "", Nothing))

                menuItems.Add(New TrendsMenuItem("Void Accounts Payable Check", Enums.BtmMenus.VoidAccountsPayableCheck, Enums.MidMenus.AccountsPayable, 0, 0, 7, False, "", 0, 1, "TrendsVoidChk.dll", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Change &Orders", Enums.BtmMenus.ChangeOrders, Enums.MidMenus.AccountsPayable, 0, 0, 8, False, "", 0, 1, "TrendsOCAScodes.dll", "Change", "", ""))
                menuItems.Add(New TrendsMenuItem("Journal &Entries", Enums.BtmMenus.JournalEntries, Enums.MidMenus.AccountsPayable, 0, 0, 9, False, "", 0, 1, "TrendsOCAScodes.dll", "Journal", "", ""))

                ' The Payroll parent is added only when the local MFA flag is True. Its children,
                ' including Payroll Authorization added earlier, are added regardless, and without
                ' this parent they are never reached from the root and do not show.
                If InstMFAMandatory = True Then
                    menuItems.Add(New TrendsMenuItem("Payroll", Enums.MidMenus.Payroll, Enums.TopMenus.Applications, 0, 0, 2, False, PayrollIcon, 0, 0, "Payroll", "", "", ""))
                End If

                menuItems.Add(New TrendsMenuItem("Employee Information", Enums.BtmMenus.EmployeeInformation, Enums.MidMenus.Payroll, 0, 998006, 2, False, "", 0, 1, "TrendsEmpInfo.dll", "", "", Nothing))

                menuItems.Add(New TrendsMenuItem("Payroll Quick Entry", Enums.BtmMenus.NewPayrollQuickEntry, Enums.MidMenus.Payroll, 0, 998014, 3, False, "", 0, 1, "TrendsNewQuikPayroll.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Payroll Processing", Enums.BtmMenus.NewPayrollProcessing, Enums.MidMenus.Payroll, 0, 0, 4, False, "", 0, 1, "TrendsNewPyrlProc.dll", "", "", ""))

                menuItems.Add(New TrendsMenuItem("Payroll Purchase Orders", Enums.BtmMenus.NewPayrollPurchaseOrders, Enums.MidMenus.Payroll, 0, 998013, 5, False, "", 0, 1, "TrendsNewPayrPurcOrdr.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Payroll Email", Enums.BtmMenus.NewPayrollEMailDDeposit, Enums.MidMenus.Payroll, 0, 998019, 6, False, "", 0, 1, "TrendsPyrlDDEmail.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Void Payroll Check", Enums.BtmMenus.VoidPayrollCheck, Enums.MidMenus.Payroll, 0, 0, 7, False, "", 0, 1, "TrendsVoidPayChk.dll", "", "", ""))

                menuItems.Add(New TrendsMenuItem("Payroll Maintenance", Enums.BtmMenus.PayrollMaintenance, Enums.MidMenus.Payroll, 0, 998020, 8, False, "", 0, 1, "TrendsPayrollMaint.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("Personnel", Enums.BtmMenus.Personnel, Enums.MidMenus.Payroll, 0, 0, 11, False, "", 0, 1, "TrendsPersonnel.dll", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Staff Development", Enums.BtmMenus.StaffDevelopment, Enums.MidMenus.Payroll, 0, 0, 12, False, "", 0, 1, "TrendsStaffDevelopment.dll", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Contracts", Enums.BtmMenus.TrendsContracts, Enums.MidMenus.Payroll, 0, 0, 13, False, "", 0, 1, "TrendsContracts.dll", "", "", ""))

                menuItems.Add(New TrendsMenuItem("Reports", Enums.TopMenus.Reports, "", 0, 0, 2, False, ReportsIcon, 0, 0, "Reports", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Financial Reports", Enums.MidMenus.FinancialReports, Enums.TopMenus.Reports, TrendsMenuType.StreamLineMenu, 998007, 1, False, FinancialReportsIcon, 0, 1, "TrendsFinancialReports.dll", "", "", Nothing))

                If InstMFAMandatory = True Then
                    ' Payroll Reports follows the same local MFA flag. Order 3 places it between
                    ' Financial Reports at 1 and Inventory Reports at 4.
                    menuItems.Add(New TrendsMenuItem("Payroll Reports", Enums.MidMenus.PayrollReports, Enums.TopMenus.Reports, 0, 0, 3, False, PayrollReportsIcon, 0, 1, "TrendsPayrollReports.dll", "", "", ""))
                End If
                menuItems.Add(New TrendsMenuItem("Inventory Reports New (Beta)", Enums.MidMenus.InventoryReports, Enums.TopMenus.Reports, 0, 998010, 5, False, InventoryReportsIcon, 0, 1, "TrendsInventoryReports.dll", "", "", Nothing))


                menuItems.Add(New TrendsMenuItem("Inventory Reports", Enums.MidMenus.InventoryReports, Enums.TopMenus.Reports, 0, 0, 4, False, InventoryReportsIcon, 0, 1, "TrendsInventoryReports.dll", "", "", ""))

                ' Under Utilities in this branch, the Orders sort the children as follows. System
                ' Setup 1, Superintendent Screen 3, then the three Order 6 entries in insertion
                ' order, Backups 8, More Options 9, and Log Off 20 last.
                menuItems.Add(New TrendsMenuItem("Superintendent Screen", Enums.MidMenus.SuperintendentScreen, Enums.TopMenus.Utilities, 0, 0, 3, False, SuperintendentScreenIcon, 0, 1, "SuperFrm", "", "", ""))


                ' More Options and its two children need UserProfile 1 or higher. Both children
                ' share one code and differ only in the entry carried in Tag.
                If GlobalVars.UserProfile >= 1 Then
                    menuItems.Add(New TrendsMenuItem("More Options", Enums.MidMenus.MoreOptions, Enums.TopMenus.Utilities, 0, 0, 9, False, OtherOptionsIcon, 0, 0, "Other", "", "", ""))

                    menuItems.Add(New TrendsMenuItem("Export Screen", Enums.MidMenus.DisplayCurrentUsers, Enums.MidMenus.MoreOptions, 0, 9600000, 3, False, ReportsIcon, 0, 1, "ExportScreen", "", "", ""))

                    menuItems.Add(New TrendsMenuItem("User Status", Enums.MidMenus.DisplayCurrentUsers, Enums.MidMenus.MoreOptions, 0, 0, 4, False, PayrollReportsIcon, 0, 2, "FrmUserStatus", "", "", ""))

                End If
                ' Backups appears only when DBName does not contain "TRNDS". Contains is
                ' case-sensitive, so a lower-case occurrence does not hide it.
                If GlobalVars.DBName.Contains("TRNDS") = False Then
                    menuItems.Add(New TrendsMenuItem("Backups", Enums.MidMenus.Backups, Enums.TopMenus.Utilities, 0, 0, 8, False, ADPCSQLQueryAnalyzerIcon, 0, 0, "Backups", "", "", ""))
                    menuItems.Add(New TrendsMenuItem("Perform Local Backup", Enums.MidMenus.PerformWorkstationBackup, Enums.MidMenus.Backups, 0, 0, 8, False, PreformLocalBackupIcon, 0, 1, "CYBELIOBackupfrm", "", "", ""))
                    menuItems.Add(New TrendsMenuItem("Send Offsite Backup", Enums.MidMenus.SendOffsiteBackup, Enums.MidMenus.Backups, 0, 0, 9, False, SendOffsiteBackupIcon, 0, 1, "TrendsOffSiteBackup.dll", "", "", ""))

                    ' Restore Database also needs ServiceCatalog above 0 and UserProfile of at
                    ' least 3. Because it sits inside Backups, it is shown only when the DBName
                    ' condition above also holds.
                    If (GlobalVars.ServiceCatalog > 0 And GlobalVars.UserProfile >= 3) Then
                        menuItems.Add(New TrendsMenuItem("Restore Database", Enums.MidMenus.RestoreDatabase, Enums.MidMenus.Backups, 0, 9500000, 9, False, RestoreDatabaseIcon, 0, 1, "RestoreDB", "", "", ""))
                    End If
                End If

                menuItems.Add(New TrendsMenuItem("Accounts Payable Setup", Enums.BtmMenus.AccountsPayableSetup, Enums.MidMenus.SystemSetup, 0, 998005, 2, False, AccountsPayableSetupIcon, 0, 1, "TrendsDimSetup.dll", "", "", Nothing))

                ' This window runs from 1 March 00:00 to 1 September 00:00 of the current year. The
                ' comparison below is inclusive, so only the first instant of 1 September still
                ' counts.
                Dim startDate As DateTime = New DateTime(DateTime.Now.Year, 3, 1)
                Dim endDate As DateTime = New DateTime(DateTime.Now.Year, 9, 1)

                ' Example: on 15 June with UserProfile 1, the Rollover entry and a separator are
                ' added to System Setup. On 15 October, or with profile 0, neither is added. The
                ' separator also has Order 1 and follows the Rollover entry by insertion.
                If ((GlobalVars.UserProfile >= 1) And (DateTime.Now >= startDate) And (DateTime.Now <= endDate)) Then

                    menuItems.Add(New TrendsMenuItem("Trends Rollover", Enums.BtmMenus.TrendsRollover, Enums.MidMenus.SystemSetup, TrendsMenuType.StreamLineMenu, 998031, 1, False, RestoreDatabaseIcon, 0, 1, "TrendsRollover.dll", "", "", Nothing))
                    menuItems.Add(New TrendsMenuItem("-", "", Enums.MidMenus.SystemSetup, 0, 0, 1, False, "", 0, 0, "", "", "", ""))

                End If
                menuItems.Add(New TrendsMenuItem("Budgeting Setup", Enums.BtmMenus.BudgetingSetup, Enums.MidMenus.SystemSetup, 0, 998002, 6, False, BudgetingSetupIcon, 0, 1, "TrendsBudget.dll", "", "", Nothing))

                menuItems.Add(New TrendsMenuItem("User Setup", Enums.BtmMenus.UserSetup, Enums.MidMenus.SystemSetup, 0, 998028, 4, False, UserSetupIcon, 0, 1, "TrendsUserSetup.dll", "", "", Nothing))


                ' Under System Setup the Orders sort the children as follows. The Order 1 group
                ' first, then Accounts Payable Setup 2, Payroll Setup 3 when present, User Setup
                ' 4, Vendor Setup 5 and Budgeting Setup 6.
                menuItems.Add(New TrendsMenuItem("Vendor Setup", Enums.BtmMenus.VendorSetup, Enums.MidMenus.SystemSetup, 0, 0, 5, False, VendorSetupIcon, 0, 1, "TrendsVendor.dll", "", "", ""))
                If InstMFAMandatory = True Then
                    menuItems.Add(New TrendsMenuItem("Payroll Setup", Enums.BtmMenus.PayrollSetup, Enums.MidMenus.SystemSetup, 0, 0, 3, False, PayrollSetupIcon, 0, 1, "TrendsPyrlSetup.dll", "", "", ""))
                End If
                ' This top-level separator at Order 9 sits between Utilities at 3 and the Order 10
                ' entries. It is added only when the MFA block runs, while the Order 11 separator
                ' is added in every case.
                menuItems.Add(New TrendsMenuItem("-", "", "", 0, 0, 9, False, "", 0, 0, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Customize Trends Bar", "MainMenuSettings", "", 0, 999030, 10, False, TrendsBarSettingsIcon, 32, 1, "", "", "", ""))

                If GlobalVars.UserID = 32 Then
                    ' In the school branch CYBELIO Tools is a leaf entry using the QueryAnalyzer
                    ' code. In the other branch it is a sub-menu holding SQL Tool.
                    menuItems.Add(New TrendsMenuItem("CYBELIO Tools", Enums.MidMenus.QueryAnalyzer, "", 0, 500000, 10, False, CYBELIOAdministratorToolsIcon, 32, 1, "", "", "", ""))

                    If GlobalVars.UserID = 32 Or IsTestingMenu = True Then

                    End If
                End If
            End If
        Else

            ' Non-school layout. There is no MFA gate, so Payroll, Payroll Reports and Payroll
            ' Setup are always added. Several Orders differ from the school branch, and there are
            ' no Superintendent Screen, MFA setup, help or feedback entries.
            menuItems.Add(New TrendsMenuItem("Applications", Enums.TopMenus.Applications, "", 0, 0, 1, False, ApplicationsIcon, 0, 0, "Applications", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Inventory", Enums.MidMenus.Inventory, Enums.TopMenus.Applications, 0, 0, 3, False, InventoryIcon, 0, 1, "TrendsInventory.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Accounts Payable", Enums.MidMenus.AccountsPayable, Enums.TopMenus.Applications, 0, 0, 1, False, AccountsPayableIcon, 0, 0, "AccountsPayable", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Checks", Enums.BtmMenus.Checks, Enums.MidMenus.AccountsPayable, 0, 0, 6, False, "", 0, 1, "TrendsChecks.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Requisitions", Enums.BtmMenus.Requisitions, Enums.MidMenus.AccountsPayable, TrendsMenuType.StreamLineMenu, 998024, 1, False, "", 0, 1, "TrendsRequisition.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Payroll Authorization", Enums.BtmMenus.NewPayrollAuthorization, Enums.MidMenus.Payroll, TrendsMenuType.StreamLineMenu, 998011, 3, False, "", 0, 1, "TrendsNewPayrollAuth.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Requisitions Convert", Enums.BtmMenus.ConvertReqstoPOs, Enums.MidMenus.AccountsPayable, TrendsMenuType.StreamLineMenu, 998025, 3, False, "", 0, 1, "TrendsReqConv.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Requisitions Review", Enums.BtmMenus.ReviewRequisitions, Enums.MidMenus.AccountsPayable, TrendsMenuType.StreamLineMenu, 998026, 4, False, "", 0, 1, "TrendsReqReviewer.dll", "", "", Nothing))

            If GlobalVars.UserID = 32 Or IsTestingMenu = True Then
                ' This separator's parent is AdminTools, which is added further down only for
                ' UserID 32, so for a tester with another id nothing reaches it. Purchase Orders
                ' needs UserID 32 or the marker file.
                menuItems.Add(New TrendsMenuItem("-", "", Enums.TopMenus.AdminTools, 0, 0, 7, False, "", 0, 0, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Purchase Orders", Enums.BtmMenus.PurchaseOrders, Enums.MidMenus.AccountsPayable, 0, 998018, 4, False, "", 0, 1, "TrendsPurcOrdr.dll", "", "", Nothing))
            End If

            menuItems.Add(New TrendsMenuItem("Payments", Enums.BtmMenus.Payments, Enums.MidMenus.AccountsPayable, 0, 998001, 5, False, "", 0, 1, "TrendsAuthPymt.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Void Accounts Payable Check", Enums.BtmMenus.VoidAccountsPayableCheck, Enums.MidMenus.AccountsPayable, 0, 0, 7, False, "", 0, 1, "TrendsVoidChk.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Change &Orders", Enums.BtmMenus.ChangeOrders, Enums.MidMenus.AccountsPayable, 0, 0, 8, False, "", 0, 1, "TrendsOCAScodes.dll", "Change", "", ""))
            menuItems.Add(New TrendsMenuItem("Journal &Entries", Enums.BtmMenus.JournalEntries, Enums.MidMenus.AccountsPayable, 0, 0, 9, False, "", 0, 1, "TrendsOCAScodes.dll", "Journal", "", ""))

            menuItems.Add(New TrendsMenuItem("Payroll", Enums.MidMenus.Payroll, Enums.TopMenus.Applications, 0, 0, 2, False, PayrollIcon, 0, 0, "Payroll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Employee Information", Enums.BtmMenus.EmployeeInformation, Enums.MidMenus.Payroll, 0, 998006, 2, False, "", 0, 1, "TrendsEmpInfo.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Payroll Quick Entry", Enums.BtmMenus.PayrollQuickEntry, Enums.MidMenus.Payroll, 0, 998014, 3, False, "", 0, 1, "TrendsNewQuikPayroll.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Payroll Processing", Enums.BtmMenus.NewPayrollProcessing, Enums.MidMenus.Payroll, 0, 0, 4, False, "", 0, 1, "TrendsNewPyrlProc.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Payroll Purchase Orders", Enums.BtmMenus.NewPayrollPurchaseOrders, Enums.MidMenus.Payroll, 0, 998013, 5, False, "", 0, 1, "TrendsNewPayrPurcOrdr.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Payroll Email", Enums.BtmMenus.NewPayrollEMailDDeposit, Enums.MidMenus.Payroll, 0, 998019, 6, False, "", 0, 1, "TrendsPyrlDDEmail.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Void Payroll Check", Enums.BtmMenus.VoidPayrollCheck, Enums.MidMenus.Payroll, 0, 0, 7, False, "", 0, 1, "TrendsVoidPayChk.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Payroll Maintenance", Enums.BtmMenus.PayrollMaintenance, Enums.MidMenus.Payroll, 0, 998020, 8, False, "", 0, 1, "TrendsPayrollMaint.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Personnel", Enums.BtmMenus.Personnel, Enums.MidMenus.Payroll, 0, 0, 11, False, "", 0, 1, "TrendsPersonnel.dll", "", "", ""))

            menuItems.Add(New TrendsMenuItem("Reports", Enums.TopMenus.Reports, "", 0, 0, 2, False, ReportsIcon, 0, 0, "Reports", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Financial Reports", Enums.MidMenus.FinancialReports, Enums.TopMenus.Reports, TrendsMenuType.StreamLineMenu, 998007, 1, False, FinancialReportsIcon, 0, 1, "TrendsFinancialReports.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Payroll Reports", Enums.MidMenus.PayrollReports, Enums.TopMenus.Reports, 0, 0, 3, False, PayrollReportsIcon, 0, 1, "TrendsPayrollReports.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Inventory Reports", Enums.MidMenus.InventoryReports, Enums.TopMenus.Reports, 0, 0, 4, False, InventoryReportsIcon, 0, 1, "TrendsInventoryReports.dll", "", "", ""))

            menuItems.Add(New TrendsMenuItem("Utilities", Enums.TopMenus.Utilities, "", 0, 0, 3, False, UtilitiesIcon, 0, 0, "Utilities", "", "", ""))
            ' Under Utilities here the Orders sort the children as follows. System Setup 1, More
            ' Options 3, Log Off 4, Change Login Password 6, then Backups 8.
            menuItems.Add(New TrendsMenuItem("Log Off", Enums.MidMenus.LogOff, Enums.TopMenus.Utilities, 0, 0, 4, False, LogoffIcon, 0, 2, "LogOnFrm", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Change Login Password", Enums.MidMenus.ChangeLoginPassword, Enums.TopMenus.Utilities, 0, 0, 6, False, ChangeLoginPasswordIcon, 0, 2, "ChgLoginPassFrm", "", "", ""))

            If GlobalVars.UserProfile >= 1 Then
                menuItems.Add(New TrendsMenuItem("More Options", Enums.MidMenus.MoreOptions, Enums.TopMenus.Utilities, 0, 0, 3, False, OtherOptionsIcon, 0, 0, "Other", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Export Screen", Enums.MidMenus.DisplayCurrentUsers, Enums.MidMenus.MoreOptions, 0, 9600000, 3, False, ReportsIcon, 0, 1, "ExportScreen", "", "", ""))
                menuItems.Add(New TrendsMenuItem("User Status", Enums.MidMenus.DisplayCurrentUsers, Enums.MidMenus.MoreOptions, 0, 0, 4, False, PayrollReportsIcon, 0, 2, "FrmUserStatus", "", "", ""))
            End If

            If GlobalVars.DBName.Contains("TRNDS") = False Then
                menuItems.Add(New TrendsMenuItem("Backups", Enums.MidMenus.Backups, Enums.TopMenus.Utilities, 0, 0, 8, False, ADPCSQLQueryAnalyzerIcon, 0, 0, "Backups", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Perform Local Backup", Enums.MidMenus.PerformWorkstationBackup, Enums.MidMenus.Backups, 0, 0, 8, False, PreformLocalBackupIcon, 0, 1, "CYBELIOBackupfrm", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Send Offsite Backup", Enums.MidMenus.SendOffsiteBackup, Enums.MidMenus.Backups, 0, 0, 9, False, SendOffsiteBackupIcon, 0, 1, "TrendsOffSiteBackup.dll", "", "", ""))

                If (GlobalVars.ServiceCatalog > 0 And GlobalVars.UserProfile >= 3) Then
                    menuItems.Add(New TrendsMenuItem("Restore Database", Enums.MidMenus.RestoreDatabase, Enums.MidMenus.Backups, 0, 9500000, 9, False, RestoreDatabaseIcon, 0, 1, "RestoreDB", "", "", ""))
                End If
            End If

            menuItems.Add(New TrendsMenuItem("System Setup", Enums.MidMenus.SystemSetup, Enums.TopMenus.Utilities, 0, 0, 1, False, SystemSetupIcon, 0, 0, "SystemSetup", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Accounts Payable Setup", Enums.BtmMenus.AccountsPayableSetup, Enums.MidMenus.SystemSetup, 0, 998005, 2, False, AccountsPayableSetupIcon, 0, 1, "TrendsDimSetup.dll", "", "", Nothing))

            ' Here the window is 1 January 00:00 to 1 August 00:00. The
            ' Rollover entry also needs the testing marker file.
            Dim startDate As DateTime = New DateTime(DateTime.Now.Year, 1, 1)
            Dim endDate As DateTime = New DateTime(DateTime.Now.Year, 8, 1)

            ' Unlike the school branch, this check also needs the marker file. Example: on 15 June
            ' with UserProfile 1 but no marker file, the Rollover pair is not added.
            If ((GlobalVars.UserProfile >= 1) And (DateTime.Now >= startDate) And (DateTime.Now <= endDate) And IsTestingMenu) Then
                menuItems.Add(New TrendsMenuItem("Trends Rollover", Enums.BtmMenus.TrendsRollover, Enums.MidMenus.SystemSetup, TrendsMenuType.StreamLineMenu, 998031, 1, False, RestoreDatabaseIcon, 0, 1, "TrendsRollover.dll", "", "", Nothing))
                menuItems.Add(New TrendsMenuItem("-", "", Enums.MidMenus.SystemSetup, 0, 0, 1, False, "", 0, 0, "", "", "", ""))
            End If

            menuItems.Add(New TrendsMenuItem("Trends System Setup", Enums.BtmMenus.TrendsSystemSetup, Enums.MidMenus.SystemSetup, TrendsMenuType.StreamLineMenu, 998008, 1, False, TrendsSystemSetupIcon, 0, 1, "TrendsGblSetup.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("Budgeting Setup", Enums.BtmMenus.BudgetingSetup, Enums.MidMenus.SystemSetup, 0, 998002, 6, False, BudgetingSetupIcon, 0, 1, "TrendsBudget.dll", "", "", Nothing))
            menuItems.Add(New TrendsMenuItem("User Setup", Enums.BtmMenus.UserSetup, Enums.MidMenus.SystemSetup, 0, 0, 4, False, UserSetupIcon, 0, 1, "TrendsUserSetup.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Vendor Setup", Enums.BtmMenus.VendorSetup, Enums.MidMenus.SystemSetup, 0, 0, 5, False, VendorSetupIcon, 0, 1, "TrendsVendor.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Payroll Setup", Enums.BtmMenus.PayrollSetup, Enums.MidMenus.SystemSetup, 0, 0, 3, False, PayrollSetupIcon, 0, 1, "TrendsPyrlSetup.dll", "", "", ""))
            menuItems.Add(New TrendsMenuItem("-", "", "", 0, 0, 9, False, "", 0, 0, "", "", "", ""))
            menuItems.Add(New TrendsMenuItem("Customize Trends Bar", "MainMenuSettings", "", 0, 999030, 10, False, TrendsBarSettingsIcon, 32, 1, "", "", "", ""))

            If GlobalVars.UserID = 32 Then
                menuItems.Add(New TrendsMenuItem("CYBELIO Tools", Enums.TopMenus.AdminTools, "", 0, 450000, 10, False, CYBELIOAdministratorToolsIcon, 32, 0, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("SQL Tool", Enums.MidMenus.QueryAnalyzer, Enums.TopMenus.AdminTools, 0, 500000, 1, False, ADPCSQLQueryAnalyzerIcon, 16, 1, "", "", "", ""))

                If GlobalVars.UserID = 32 Or IsTestingMenu = True Then

                End If
            End If
            ' This top-level separator at Order 11 is added whatever the user id. Its position
            ' among the Add calls does not matter, since no neighbour shares its Order.
            menuItems.Add(New TrendsMenuItem("-", "", "", 0, 0, 11, False, "", 0, 0, "", "", "", ""))

            If Not IsOnCloud Then    ' Requires access to server file structure.
                menuItems.Add(New TrendsMenuItem("File Locations", "FilesMenu", "", 0, 0, 20, False, FileLocationsIcon, 0, 0, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("Trends Files", "TrendsFiles", Enums.TopMenus.FilesMenu, 0, 999010, 1, False, "", 0, 1, "", "", "", ""))
                menuItems.Add(New TrendsMenuItem("CYBELIO Files", "CYBELIOFiles", Enums.TopMenus.FilesMenu, 0, 999011, 2, False, "", 0, 1, "", "", "", ""))

                menuItems.Add(New TrendsMenuItem("Trends Update", Enums.TopMenus.TrendsUpdate, "", 0, 400000, 20, False, TrendsUpdateIcon, 32, 1, "TrendsUpdatesNew", "", "", ""))

                If GlobalVars.UserProfile >= 1 Then
                    ' Uses the same literal "FilesMenu" parent as the school branch, under a
                    ' different label.
                    menuItems.Add(New TrendsMenuItem("Treasury Files", "WarrantFiles", "FilesMenu", 0, 999015, 3, False, "", 0, 1, "", "", "", ""))
                End If
            End If

            menuItems.Add(New TrendsMenuItem("About Trends", Enums.TopMenus.TrendsAbout, "", 0, 200000, 22, False, AboutTrendsIcon, 32, 1, "", "", "", ""))

            menuItems.Add(New TrendsMenuItem("Exit Trends", Enums.TopMenus.TrendsExit, "", 0, 300000, 23, False, ExitIcon, 32, 1, "", "", "", ""))
        End If


        ' The list is returned unsorted and unfiltered. GetTrendsMenu filters it, and
        ' BuildTrendsContextMenu sorts each level.
        Return menuItems

    End Function

#Region "Icons"

    ''' <summary>
    ''' Each icon property maps to a resource key by the current theme. A White icon colour gives
    ''' the _White name and any other value gives the _Black one. The theme is read when
    ''' GetTrendsMenuItems runs, so a theme change shows up only on the next GetTrendsMenu call. A
    ''' key with no matching resource gives an item without an image rather than an error.
    ''' </summary>
    Private ReadOnly Property ExitIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "ExitTrends_White" Else Return "ExitTrends_Black"

        End Get

    End Property

    Private ReadOnly Property VendorSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "VendorSetup_White" Else Return "VendorSetup_Black"

        End Get

    End Property
    Private ReadOnly Property UtilitiesIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "Utilities_White" Else Return "Utilities_Black"

        End Get

    End Property

    Private ReadOnly Property UserSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "UserSetup_White" Else Return "UserSetup_Black"

        End Get

    End Property
    Private ReadOnly Property TrendsUpdateIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "TrendsUpdate_White" Else Return "TrendsUpdate_Black"

        End Get

    End Property
    Private ReadOnly Property TrendsSystemSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "TrendsSystemSetup_White" Else Return "TrendsSystemSetup_Black"

        End Get

    End Property
    Private ReadOnly Property TrendsHelpIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "TrendsHelp_White" Else Return "TrendsHelp_Black"

        End Get

    End Property
    Private ReadOnly Property TrendsBarSettingsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "TrendsBarSettings_White" Else Return "TrendsBarSettings_Black"

        End Get

    End Property
    Private ReadOnly Property SystemSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "SystemSetup_White" Else Return "SystemSetup_Black"

        End Get

    End Property
    Private ReadOnly Property SuperintendentScreenIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "SuperintendentScreen_White" Else Return "SuperintendentScreen_Black"

        End Get

    End Property
    Private ReadOnly Property SendOffsiteBackupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "SendOffsiteBackup_White" Else Return "SendOffsiteBackup_Black"

        End Get

    End Property
    ''' <summary>
    ''' Also used for both Rollover entries, not only for Restore Database.
    ''' </summary>
    Private ReadOnly Property RestoreDatabaseIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "RestoreDatabase_White" Else Return "RestoreDatabase_Black"

        End Get

    End Property
    ''' <summary>
    ''' Also used for Export Screen as well as for the Reports parent.
    ''' </summary>
    Private ReadOnly Property ReportsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "Reports_White" Else Return "Reports_Black"

        End Get

    End Property

    Private ReadOnly Property PayrollSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "PayrollSetup_White" Else Return "PayrollSetup_Black"

        End Get

    End Property
    Private ReadOnly Property PreformLocalBackupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "PreformLocalBackup_White" Else Return "PreformLocalBackup_Black"

        End Get

    End Property
    ''' <summary>
    ''' Keys here follow a different naming pattern from the _White and _Black names but use the
    ''' same theme rule.
    ''' </summary>
    Private ReadOnly Property OtherOptionsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "MenuVertical32White_32" Else Return "MenuVertical32Black_32"

        End Get

    End Property
    ''' <summary>
    ''' Also used for User Status as well as for Payroll Reports.
    ''' </summary>
    Private ReadOnly Property PayrollReportsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "PayrollReports_White" Else Return "PayrollReports_Black"

        End Get

    End Property
    Private ReadOnly Property PayrollIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "Payroll_White" Else Return "Payroll_Black"

        End Get

    End Property
    Private ReadOnly Property LogoffIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "Logoff_White" Else Return "Logoff_Black"

        End Get

    End Property

    Private ReadOnly Property LoadTrendsorMainMenuIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "LoadTrendsorMainMenu_White" Else Return "LoadTrendsorMainMenu_Black"

        End Get

    End Property
    Private ReadOnly Property InventoryReportsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "InventoryReports_White" Else Return "InventoryReports_Black"

        End Get

    End Property

    Private ReadOnly Property InventoryIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "Inventory_White" Else Return "Inventory_Black"

        End Get

    End Property
    Private ReadOnly Property GetFileFromCYBELIOIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "GetFileFromCYBELIO_White" Else Return "GetFileFromCYBELIO_Black"

        End Get

    End Property
    Private ReadOnly Property GetDBfromCYBELIOIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "GetDBfromCYBELIO_White" Else Return "GetDBfromCYBELIO_Black"

        End Get

    End Property
    Private ReadOnly Property FTPDBtoCYBELIOIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "FTPDBtoCYBELIO_White" Else Return "FTPDBtoCYBELIO_Black"

        End Get

    End Property

    Private ReadOnly Property FinancialReportsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "FinancialReports_White" Else Return "FinancialReports_Black"

        End Get

    End Property

    Private ReadOnly Property FileLocationsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "FileLocations_White" Else Return "FileLocations_Black"

        End Get

    End Property

    Private ReadOnly Property DatabaseRepairIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "DatabaseRepair_White" Else Return "DatabaseRepair_Black"

        End Get

    End Property

    Private ReadOnly Property ChangeLoginPasswordIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "ChangeLoginPassword_White" Else Return "ChangeLoginPassword_Black"

        End Get

    End Property
    ''' <summary>
    ''' Keys here follow a different naming pattern from the others, with the theme choice made in
    ''' the same way.
    ''' </summary>
    Private ReadOnly Property SetupMFAIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "icons8_Key32_white_32" Else Return "icons8_Key32_black_32"

        End Get

    End Property
    Private ReadOnly Property BudgetingSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "BudgetingSetup_Whtie" Else Return "BudgetingSetup_Black"

        End Get

    End Property

    Private ReadOnly Property ApplicationsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "Applications_White" Else Return "Applications_Black"

        End Get

    End Property
    ''' <summary>
    ''' Also used for the Backups parent in both branches and for the SQL Tool entry.
    ''' </summary>
    Private ReadOnly Property ADPCSQLQueryAnalyzerIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "ADPCSQLQueryAnalyzer_White" Else Return "ADPCSQLQueryAnalyzer_Black"

        End Get

    End Property
    Private ReadOnly Property CYBELIOAdministratorToolsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "CYBELIOAdministratorTools_White" Else Return "CYBELIOAdministratorTools_Black"

        End Get

    End Property

    Private ReadOnly Property AccountsPayableSetupIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "AccountsPayableSetup_White" Else Return "AccountsPayableSetup_Black"

        End Get

    End Property

    Private ReadOnly Property AccountsPayableIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "AccountsPayable_White" Else Return "AccountsPayable_Black"

        End Get

    End Property
    Private ReadOnly Property AboutTrendsIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "AboutTrends_White" Else Return "AboutTrends_Black"

        End Get

    End Property
    Private ReadOnly Property FeedBackIcon As String
        Get
            If Themes.CurrentTheme.IconColor = Themes.ThemeIconColor.White Then Return "FeedBack_White" Else Return "FeedBack_Black"

        End Get

    End Property



#End Region
End Module
