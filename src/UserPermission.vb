' Decides which menu items the signed-in user may see, using the database's per-group or per-user
' menu rights and the license table. The constructor loads the license rows first and the menu
' rights second. Assigning MenuAccessTable turns each row into a permission entry named after the
' level enums, adds unlicensed placeholder entries for empty sections plus reviewer or approver
' items, and publishes the list to GlobalVars.menuPermissions. RemoveMenuItems then matches each
' candidate menu item by name against that list, returns the items to keep and sets the global
' access flags for payroll processing, checks and purchase orders.
Imports CYBELIO.Trends.Data
Imports Serilog

Public Class UserPermission
    ''' <summary>
    ''' Holds permission entries built from menu rows, followed by placeholders. Lookups take the
    ''' first entry with a matching name, so rows added earlier win over later entries with the same
    ''' name.
    ''' </summary>
    Private menuList As New List(Of TrendsGlobals.GlobalVars.TrendsMenuPermissionItem)
    ''' <summary>
    ''' Set only when UserID is 32. In that case no tables are read, and RemoveMenuItems hands back
    ''' the input list untouched.
    ''' </summary>
    Private fullAccess As Boolean
    ''' <summary>
    ''' True when the menu query returns no rows. removeBlankMenus then skips its scan and hides
    ''' every section.
    ''' </summary>
    Private noAccess As Boolean
    Private errorRetrieivingData As Boolean
    Private p_MenuAccessTable As DataTable
    Private p_LicenseInfoTable As DataTable
    Private _Logger As ILogger

#Region " Restricted Enums "
    ''' <summary>
    ''' Enum values are the level IDs stored in the menu tables, and getItemName turns an ID into
    ''' the member name. That name is what gets compared with license DLL names and menu action
    ''' names, so renaming or renumbering a member changes which items match.
    ''' </summary>
    Private Enum TopLevelMenus As Short
        TrendsUpdates = 0
        Applications = 4
        Reports = 5
        Utilities = 6
    End Enum

    Private Enum MiddleLevelMenus As Short
        TrendsUpdates = 0
        AccountsPayable = 1
        Payroll = 2
        TrendsFinancialReports = 6
        SystemSetup = 7
        Logoff = 10
        TrendsPayrollReports = 13
        ChangePassword = 14
        TrendsInventory = 17
        TrendsInventoryReports = 18
        SuperFrm = 20
        CYBELIOBackupfrm = 21
        TrendsOffSiteBackup = 22
    End Enum

    Private Enum SubLevelMenus
        NotUsing = 0
    End Enum

    ''' <summary>
    ''' IDs 7, 8 and 9 are the bottom levels that removeBlankMenus ignores when deciding whether any
    ''' payroll entry exists.
    ''' </summary>
    Private Enum BottomLevelMenus
        TrendsChecks = 1
        TrendsRequisition = 2
        TrendsReqConv = 3
        TrendsPurcOrdr = 4
        TrendsAuthPymt = 5
        TrendsEmpInfo = 6
        TrendsDimSetup = 15
        TrendsGblSetup = 16
        TrendsBudget = 18
        TrendsUserSetup = 21
        TrendsReqReviewer = 22
        TrendsVoidChk = 33
        ChangeOrders = 37   'Don't chagne...OCAS Codes...relates to TrendsOCAScodes dll name
        TrendsVoidPayChk = 38
        TrendsVendor = 39
        JournalEntries = 42  'Don't change...Jrnl Entires...relates to TrendsOCAScodes dll name
        TrendsPayrollMaint = 47
        TrendsPyrlSetup = 54
        TrendsNewPayrollAuth = 60
        TrendsNewPyrlProc = 61
        TrendsNewQuikPayroll = 62
        TrendsNewPayrPurcOrdr = 63
        TrendsPersonnel = 64
        TrendsStaffDevelopment = 65
        TrendsContracts = 66
        TrendsPyrlDDEmail = 67
        TrendsRollover = 68

        'Current Code
        TrendsPayrollAuth = 7
        TrendsQuikPayroll = 8
        TrendsPyrlProc = 9
    End Enum

#End Region

    ''' <summary>
    ''' License rows must be loaded before menu rights, because building permission entries calls
    ''' isLicensed, which reads p_LicenseInfoTable. If license loading fails, the menu query never
    ''' runs, menuList stays empty and errorRetrieivingData is set.
    ''' </summary>
    Public Sub New()
        If TrendsGlobals.GlobalVars.UserID = 32 Then
            fullAccess = True
        Else
            If getLicenseInfo() = False Then
                errorRetrieivingData = True
                Return
            End If
            If getMenuAccess() = False Then
                errorRetrieivingData = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Assigning this property is what builds menuList from the rows and publishes it globally.
    ''' getMenuAccess sets it only when its query returned rows.
    ''' </summary>
    Private Property MenuAccessTable() As DataTable
        Get
            Return p_MenuAccessTable
        End Get
        Set(ByVal value As DataTable)
            p_MenuAccessTable = value
            GetMenuItemData()
            TrendsGlobals.GlobalVars.menuPermissions = menuList
        End Set
    End Property

    ''' <summary>
    ''' Created on first use from GlobalVars.Logger, which Program.Main assigns before the app runs.
    ''' Its entries carry UserPermission as their source context.
    ''' </summary>
    Private ReadOnly Property Logger As ILogger
        Get
            If _Logger Is Nothing Then _Logger = TrendsGlobals.GlobalVars.Logger.ForContext(Of UserPermission)()
            Return _Logger
        End Get
    End Property

#Region " Private methods "

    ''' <summary>
    ''' A positive UserGrpID reads the group's rights from GROUP_MENUS; otherwise the user's own
    ''' rights come from MENU_ACCESS, keyed on UserID. Both queries return top, middle, bottom and
    ''' sub IDs plus the access code, in the column order GetMenuItemData reads. The function
    ''' returns True only when rows were found, and an exception is logged and returns False.
    ''' </summary>
    Private Function getMenuAccess() As Boolean
        Dim returnVAlue As Boolean
        Dim cmdString As String
        Dim KeyValue As Integer
        Dim dt As New DataTable

        Try

            Using da As New DataAccess(Logger)
                If TrendsGlobals.GlobalVars.UserGrpID > 0 Then
                    KeyValue = TrendsGlobals.GlobalVars.UserGrpID
                    cmdString = "SELECT GPMN_TMNU_AUTOINCKEY, GPMN_MMNU_AUTOINCKEY, "
                    cmdString &= "GPMN_BMNU_AUTOINCKEY, GPMN_SMNU_AUTOINCKEY, GPMN_ACCESS FROM GROUP_MENUS "
                    cmdString &= "WHERE GRP_AUTOINC_KEY = @Key ORDER BY  GPMN_TMNU_AUTOINCKEY"
                Else
                    KeyValue = TrendsGlobals.GlobalVars.UserID

                    cmdString = "SELECT MNAC_TMNU_AUTOINCKEY, MNAC_MMNU_AUTOINCKEY, "
                    cmdString &= "MNAC_BMNU_AUTOINCKEY, MNAC_SMNU_AUTOINCKEY, MNAC_ACCESS FROM MENU_ACCESS "
                    cmdString &= "WHERE PASS_AUTOINC_KEY = @Key  ORDER BY  MNAC_TMNU_AUTOINCKEY"
                End If
                Using myDataReader = da.GetDataTable(cmdString, {"@Key", KeyValue.ToString}, 120).CreateDataReader
                    If myDataReader.HasRows Then
                        dt.Load(myDataReader)
                        Me.MenuAccessTable = dt
                        returnVAlue = True
                    Else
                        ' With no rows, menuList is never published to GlobalVars.menuPermissions,
                        ' and removeBlankMenus adds a blocking entry for every section.
                        noAccess = True
                        removeBlankMenus()
                    End If
                End Using
            End Using
        Catch ex As Exception
            Logger.Here().Error(ex, "Error getting Menu Access dataset.")
        End Try

        Return returnVAlue
    End Function

    Private Function getLicenseInfo() As Boolean
        Dim returnVAlue As Boolean
        Dim cmdString As String
        Dim dt As New DataTable

        Try

            Using da As New DataAccess(Logger)
                ' LEFT with LEN minus 4 drops the last four characters, so a DLL_NAME such as
                ' TrendsVendor.dll comes back as TrendsVendor. That form compares directly with
                ' the names from getItemName and getNameForComparison.
                cmdString = "SELECT LEFT(DLL_NAME, LEN(DLL_NAME) -4), LICENSED FROM LICENSE_INFO"

                Using myDataReader = da.GetDataTable(cmdString, Nothing, 120).CreateDataReader
                    ' An empty license table counts as a failure, so the constructor stops before
                    ' reading menu rights.
                    If myDataReader.HasRows Then
                        dt.Load(myDataReader)
                        Me.p_LicenseInfoTable = dt
                        returnVAlue = True
                    End If
                End Using
            End Using
        Catch ex As Exception
            Logger.Here().Error("Error getting License Information dataset.", ex)
        End Try

        Return returnVAlue
    End Function

#End Region

    ''' <summary>
    ''' Returns the subset of tempList to show, without changing tempList itself. Items whose action
    ''' is a Trends DLL need a matching entry that is licensed. Other items are kept unless their
    ''' name matches an unlicensed entry, such as a section placeholder. An exception returns the
    ''' items kept so far and skips the final flag assignments.
    ''' </summary>
    Public Function RemoveMenuItems(ByRef tempList As List(Of TrendsMenuItem)) As List(Of TrendsMenuItem)
        Dim returnVAlue As New List(Of TrendsMenuItem)
        Dim showChecksNode As TrendsMenuItem = Nothing
        Dim showPayrollProcessing As Boolean = False
        Dim showAPChecks As Boolean = False
        Dim showPRPurchaseOrders As Boolean = False
        Dim showAPPurchaseOrders As Boolean = False
        Try
            If fullAccess = True Then
                Return tempList
            End If
            For Each menuItem In tempList
                Dim foundItem As Boolean = False
                Dim notLicensed As Boolean = False
                Dim trendsDll As Boolean = False
                Dim allowItem As Boolean = False

                Dim comparisonName As String = getNameForComparison(trendsDll, menuItem.ActionNameOne, menuItem.ActionNameTwo)
                ' Only the first entry with the comparison name is used, and its Licensed flag
                ' alone decides notLicensed.
                For Each menuPermission In menuList
                    If menuPermission.ItemName = comparisonName Then
                        'first menuPermission item that comes back shouldn't have ReadOnly...should be object items
                        foundItem = True
                        If trendsDll = True Then
                            ' Records the matched DLL file on the entry, so TrendsVendor becomes
                            ' TrendsVendor.dll.
                            menuPermission.TrendsDLLName = String.Format("{0}.dll", comparisonName)
                        End If
                        If menuPermission.Licensed = True Then
                            Exit For
                        Else
                            notLicensed = True
                            'possible though for the object not to be licensed i.e. (TrendsPyrlDDEmail)
                            'Payroll Auth but TrendsPyrlDDEmail is not licensed
                            'Break because data for this MenuPermission item is not relevant
                            Exit For
                        End If
                    End If
                Next
                ' Traced case by case: a DLL item that is not found, or found but unlicensed,
                ' passes only if titled TrendsUpdates or Trends Rollover, while a found and
                ' licensed DLL item is kept. A non-DLL item is kept unless it is found unlicensed,
                ' in which case the same two titles apply.
                If foundItem = False OrElse notLicensed OrElse trendsDll = False Then
                    'within the given menu item object we can view it for the llicensed accepted or possibly unlicensed dll
                    If trendsDll OrElse notLicensed Then
                        Select Case menuItem.Text
                            Case "TrendsUpdates", "Trends Rollover"
                                allowItem = True
                            Case Else
                                allowItem = False
                        End Select
                    Else
                        allowItem = True
                    End If
                Else
                    allowItem = True
                End If
                ' A blocked TrendsPyrlDDEmail item is held back rather than dropped. It is
                ' appended after the loop only if TrendsNewPyrlProc was allowed, so it ends up
                ' last in the result.
                Select Case comparisonName
                    Case "TrendsPyrlDDEmail"
                        If allowItem = False Then
                            showChecksNode = menuItem
                        End If
                    Case "TrendsNewPyrlProc"
                        If allowItem Then
                            showPayrollProcessing = True
                            TrendsGlobals.GlobalVars.PayrollProcessingAccess = True
                        End If
                    Case "TrendsChecks"
                        If allowItem Then
                            showAPChecks = True
                            TrendsGlobals.GlobalVars.APChecksAccess = True
                        End If
                    Case "TrendsNewPayrPurcOrdr"
                        If allowItem Then
                            showPRPurchaseOrders = True
                            TrendsGlobals.GlobalVars.PRPurchaseOrdersAccess = True
                        End If
                    Case "TrendsPurcOrdr"
                        If allowItem Then
                            showAPPurchaseOrders = True
                            TrendsGlobals.GlobalVars.APPurchaseOrdersAccess = True
                        End If
                End Select
                If allowItem Then returnVAlue.Add(menuItem)
            Next
            If showPayrollProcessing AndAlso showChecksNode IsNot Nothing Then
                returnVAlue.Add(showChecksNode)
            End If
            ' These overwrite the global flags, so a flag left True by an earlier call is reset
            ' when this call allows no matching item.
            TrendsGlobals.GlobalVars.PayrollProcessingAccess = showPayrollProcessing
            TrendsGlobals.GlobalVars.APChecksAccess = showAPChecks
            TrendsGlobals.GlobalVars.PRPurchaseOrdersAccess = showPRPurchaseOrders
            TrendsGlobals.GlobalVars.APPurchaseOrdersAccess = showAPPurchaseOrders
        Catch ex As Exception
            Logger.Here().Error(ex, "Error Removing Menu Items based on permissions datasets.")
            Return returnVAlue
        End Try

        Return returnVAlue
    End Function

    ''' <summary>
    ''' Reads each row's columns 0 to 4 as the top, middle, bottom and sub IDs and the access code.
    ''' The name comes from the IDs just set, and licensing comes from that name. A DBNull or
    ''' non-numeric value makes CInt throw, which keeps the entries added so far, skips the
    ''' placeholders and reviewer items, and leaves MICRlic unchanged.
    ''' </summary>
    Private Sub GetMenuItemData()
        Try
            For Each dr As DataRow In p_MenuAccessTable.Rows
                Me.menuList.Add(New TrendsGlobals.GlobalVars.TrendsMenuPermissionItem With
                                {.ItemTopLevelID = CInt(dr(0)),
                                .ItemMidLevelID = CInt(dr(1)),
                                .ItemBottomLevelID = CInt(dr(2)),
                                .ItemSubLevelID = CInt(dr(3)),
                                .ItemName = getItemName(.ItemTopLevelID, .ItemMidLevelID, .ItemBottomLevelID),
                                .ItemReadOnly = getReadOnlyValue(CInt(dr(4))),
                                .Licensed = isLicensed(.ItemName)})

            Next
            ' Sections and reviewer items are added only after all rows are in, because
            ' removeBlankMenus scans the whole list.
            removeBlankMenus()
            AddReviewerConverterMenuItems()
            TrendsGlobals.GlobalVars.MICRlic = True
        Catch ex As Exception
            Logger.Here().Error(ex, "Error building TrendsMenuPermissionItem list.")
            Return
        End Try
    End Sub

    ''' <summary>
    ''' The deepest non-zero level decides: a middle of 0 names the top level, a bottom of 0 names
    ''' the middle level, and anything else names the bottom level. For (4, 1, 22) the bottom enum
    ''' gives TrendsReqReviewer, and for (5, 0, 0) the top enum gives Reports. An ID with no enum
    ''' member yields Nothing from Enum.GetName.
    ''' </summary>
    Private Function getItemName(ByVal top As Integer, ByVal middle As Integer, ByVal bottom As Integer) As String
        Dim returnVAlue As String

        If middle = 0 Then
            returnVAlue = System.Enum.GetName(GetType(TopLevelMenus), CType(top, TopLevelMenus))
        ElseIf bottom = 0 Then
            returnVAlue = System.Enum.GetName(GetType(MiddleLevelMenus), CType(middle, MiddleLevelMenus))
        Else
            returnVAlue = System.Enum.GetName(GetType(BottomLevelMenus), CType(bottom, BottomLevelMenus))
        End If

        Return returnVAlue
    End Function

    ''' <summary>
    ''' Access code 3 marks an entry as read-only; every other code, including 0, does not.
    ''' </summary>
    Private Function getReadOnlyValue(ByVal value As Integer) As Boolean
        If value = 3 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ChangeOrders and JournalEntries are both checked against the TrendsOCAScodes row. A name
    ''' absent from the license table counts as licensed. A present name is licensed when any
    ''' matching row has LICENSED equal to -1, or when licensedOverride is set. With the override,
    ''' the result is therefore True unless an exception occurs, which returns False.
    ''' </summary>
    Private Function isLicensed(ByVal name As String, Optional ByVal licensedOverride As Boolean = False) As Boolean
        Dim foundName As Boolean

        Try
            If name = "ChangeOrders" Or name = "JournalEntries" Then
                'Trying to change name to TrendsOCAScodes allows you to reuase TrendsOCAScodes.dll as a matched item in my menu object
                name = "TrendsOCAScodes"
            End If
            For Each drRow As DataRow In p_LicenseInfoTable.Rows
                If name = CStr(drRow(0)) Then
                    foundName = True

                    If CInt(drRow(1)) = -1 Or licensedOverride = True Then
                        Return True
                    End If
                End If
            Next
            If foundName = False Then Return True
        Catch ex As Exception
            Logger.Here().Error("Error checking licensing information.", ex)
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Records which sections have at least one permission entry, then adds an unlicensed
    ''' placeholder named after each section that has none, which makes RemoveMenuItems drop the
    ''' menu item with that name. Payroll counts only entries under middle ID 2 whose bottom ID is
    ''' not 7, 8 or 9. When noAccess is set, the scan is skipped, so every placeholder is added.
    ''' </summary>
    Private Sub removeBlankMenus()
        Dim adminMenu As Boolean
        Dim appMenu As Boolean
        Dim repMenu As Boolean
        Dim apMenu As Boolean
        Dim pyrlMenu As Boolean
        Dim sysMenu As Boolean
        Dim superUsrMenu As Boolean
        Dim backupMenu As Boolean

        If noAccess = False Then
            For Each dt In menuList
                If dt.ItemTopLevelID = 0 Then adminMenu = True
                If dt.ItemTopLevelID = 4 Then appMenu = True
                If dt.ItemTopLevelID = 5 Then repMenu = True
                If dt.ItemMidLevelID = 1 Then apMenu = True
                If dt.ItemMidLevelID = 2 And dt.ItemBottomLevelID <> 7 And dt.ItemBottomLevelID <> 8 And dt.ItemBottomLevelID <> 9 Then pyrlMenu = True
                If dt.ItemMidLevelID = 7 Then sysMenu = True
                If dt.ItemMidLevelID = 20 Then superUsrMenu = True
                If dt.ItemMidLevelID = 21 Then backupMenu = True
            Next
        End If
        If adminMenu = False Then removeItemManually("Trends Update")
        If repMenu = False Then removeItemManually("Reports")
        If appMenu = False Then removeItemManually("Applications")
        If apMenu = False Then removeItemManually("AccountsPayable")
        If pyrlMenu = False Then removeItemManually("Payroll")
        If sysMenu = False Then removeItemManually("SystemSetup")
        If superUsrMenu = False Then removeItemManually("SuperFrm")
        If backupMenu = False Then removeItemManually("CYBELIOBackupfrm")

        ' A missing backup entry hides both the CYBELIOBackupfrm name and the Backups name.
        If backupMenu = False Then removeItemManually("Backups")

    End Sub

    ''' <summary>
    ''' An IsUserRevApprv of R adds the entry (4, 1, 22), and A adds (4, 1, 3), both named through
    ''' getItemName. Any other value adds nothing.
    ''' </summary>
    Private Sub AddReviewerConverterMenuItems()
        If TrendsGlobals.GlobalVars.IsUserRevApprv = "R" Then
            addItemManually(getItemName(4, 1, 22), 4, 1, 22, 0)
        ElseIf TrendsGlobals.GlobalVars.IsUserRevApprv = "A" Then
            addItemManually(getItemName(4, 1, 3), 4, 1, 3, 0)
        End If
    End Sub

    ''' <summary>
    ''' Adds rather than removes: the entry has only a name and Licensed set to False, which hides
    ''' any menu item whose comparison name matches it.
    ''' </summary>
    Private Sub removeItemManually(ByVal name As String)
        Me.menuList.Add(New TrendsGlobals.GlobalVars.TrendsMenuPermissionItem With
                                {.ItemName = name,
                                .Licensed = False})
    End Sub

    Private Sub addItemManually(ByVal name As String, ByVal topl As Integer, ByVal midl As Integer,
                                ByVal bottoml As Integer, ByVal subl As Integer)
        Dim tempItem As New TrendsGlobals.GlobalVars.TrendsMenuPermissionItem
        tempItem.ItemTopLevelID = topl
        tempItem.ItemMidLevelID = midl
        tempItem.ItemBottomLevelID = bottoml
        tempItem.ItemSubLevelID = subl
        tempItem.ItemName = name
        ' isLicensed is called with the override, so these entries come out licensed unless the
        ' check throws.
        tempItem.Licensed = isLicensed(tempItem.ItemName, True)
        Me.menuList.Add(tempItem)
    End Sub

    ''' <summary>
    ''' Maps a menu action to the name used in permission entries and sets TrendsDLL when the action
    ''' is a DLL. TrendsUpdatesNew gives TrendsUpdates. TrendsOCAScodes.dll with Journal gives
    ''' JournalEntries, and with any other second name falls through to the generic rule.
    ''' TrendsVendor.dll gives TrendsVendor. Names of six characters or fewer are returned unchanged
    ''' with TrendsDLL left as it was.
    ''' </summary>
    Private Function getNameForComparison(ByRef TrendsDLL As Boolean, ActionName As String, ActionNameTwo As String) As String
        If ActionName.Length > 6 Then
            Select Case ActionName
                Case "TrendsUpdates"
                    TrendsDLL = True
                    Return ActionName
                Case "TrendsUpdatesNew"
                    TrendsDLL = True
                    Return "TrendsUpdates"
                Case "TrendsOCAScodes.dll"
                    Select Case ActionNameTwo
                        Case "Change"
                            TrendsDLL = True
                            Return "ChangeOrders"
                        Case "Journal"
                            TrendsDLL = True
                            Return "JournalEntries"
                    End Select
            End Select
            If ActionName.StartsWith("Trends") AndAlso ActionName.EndsWith(".dll") Then
                TrendsDLL = True
                Return ActionName.Substring(0, ActionName.Length - 4)
            End If
        End If

        Return ActionName
    End Function

    ''' <summary>
    ''' Carries one menu permission: the level IDs, the derived name, the read-only and license
    ''' flags, and, once matched to a DLL item, the DLL file name.
    ''' </summary>
    Public Class TrendsMenuPermissionItem
        Friend Property ItemTopLevelID As Integer
        Friend Property ItemMidLevelID As Integer
        Friend Property ItemBottomLevelID As Integer
        Friend Property ItemSubLevelID As Integer
        Friend Property ItemName As String
        Friend Property ItemReadOnly As Boolean
        Friend Property Licensed As Boolean
        Friend Property TrendsDLLName As String
    End Class

End Class
