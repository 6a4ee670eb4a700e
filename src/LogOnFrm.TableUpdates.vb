' Startup maintenance routines for the log-on form that bring the SQL Server schema and seed data
' up to date, and that keep a local log file from growing. Each database routine opens its own
' DataAccess with the form's logger and runs raw SQL. Most changes are guarded by a check, such as
' IF NOT EXISTS, a probe SELECT, a sentinel value or an existing-row lookup, so the routine can
' run on every start without repeating work. The routines share no state beyond GlobalVars,
' modSettings and the form's logger and businessLogic. None calls another, so their relative order
' is set by the caller. CheckForMandatoryUpdate is the one routine that reaches outside the
' database, comparing the local build with the update service.
#Region "Imports"

Imports System.Data.SqlClient
Imports CYBELIO.Trends.Common.Models
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Winforms
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports Serilog
Imports System.IO
Imports System.Security.Permissions

#End Region

Partial Friend Class LogOnFrm
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Deletes the events log in the working directory once it grows past 512000 bytes, so the file
    ''' starts over rather than being trimmed. A missing file returns at once. Any exception is
    ''' caught and ignored, so a failure here is not reported.
    ''' </summary>
    Private Async Sub Events1033_Check()
        Try
            Dim filePath As String = GlobalVars.WrkDir & "\1033.eventslog.txt"
            Dim fileSize As Integer
            If File.Exists(filePath) Then
                fileSize = CInt(FileLen(filePath))
            Else
                Return
            End If
            ' The test is strictly greater, so a file of exactly 512000 bytes is kept.
            If fileSize > (512000) Then
                Kill(filePath)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' I'm going to keep this open-ended so that it can change in the future to be more easily implemented, as needed
    ''' </summary>
    Private Async Sub CheckForMandatoryUpdate()
        ' Compares the build recorded locally with the latest mandatory build reported by the
        ' update service. When the local BuildId is lower, it constructs an UpdateClass with
        ' businessLogic. Each outcome, including a failed request, is written to the log, and
        ' exceptions do not leave the method.
        Try
            ' Or does not short-circuit, so all three conditions are evaluated. Any true one skips
            ' the check: cloud installs, the named machine, or a UserProfile below 1 (for example
            ' 0).
            If modSettings.IsOnCloud Or (Environment.MachineName = "UNIVERSALDEV") Or GlobalVars.UserProfile < 1 Then
                Return
            End If
            Dim clientUpdater As New UpdateClient.Services.Helpers.TrendsUpdater
            Dim updateLoc As New UpdateClient.Services.Models.UpdateLocation
            Dim apiHelper As New UpdateClient.Services.Helpers.ClientApiHelper
            Dim updateSettings As New UpdateClient.Services.Models.ClientSettings
            updateLoc.BaseUri = "https://updates.example"
            updateSettings.SiteCode = 50
            updateSettings.InstitutionCode = CInt(GlobalVars.School_ID)
            updateSettings.ProductId = 3
            ' The service address reaches the client only through this list, so the location has
            ' to be added before the settings are passed to InitializeClient.
            updateSettings.UpdateLocations.Add(updateLoc)
            ' InitializeClient receives the logger and the finished settings before either build
            ' query below runs.
            UpdateClient.Services.Helpers.ClientApiHelper.InitializeClient(logger, updateSettings)
            Dim currentBuild = Await clientUpdater.GetCurrentBuildFromFile
            Dim latestMandatoryBuild = Await UpdateClient.Services.Helpers.ClientApiHelper.GetLatestMandatoryBuildInfo
            ' Example: a local BuildId of 40 against a mandatory 42 takes the update branch. An
            ' equal or higher local ID only logs that no update is needed.
            If currentBuild.BuildId < latestMandatoryBuild.BuildId Then
                Console.WriteLine("Update needed")
                logger.Here.Information($"Update needed. Current Build:{currentBuild.BuildId} Latest Mandatory Build:{latestMandatoryBuild.BuildId}")
                Dim update As New UpdateClass(businessLogic, False)
            Else
                Console.WriteLine("Update not needed")
                logger.Here.Information($"Update not needed. Current Build:{currentBuild.BuildId} Latest Mandatory Build:{latestMandatoryBuild.BuildId}")
            End If
        Catch ex As Exception
            ' Failures are logged at Information level with the message only, not the exception.
            logger.Here.Information($"Issue checking for mandatory update. {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the AchAccount and AchSplit tables when absent and blanks NULL direct-deposit fields
    ''' in EMPL_PRIVATE. On the run that creates AchAccount, it also seeds one account per employee
    ''' from slot 1 of those fields. Only ArgumentException is caught here, so any other exception
    ''' leaves the method.
    ''' </summary>
    Private Async Sub Add_AchAccount_Table()
        Try
            Using da As New DataAccess(logger)
                Dim ssql As String
                ' This is read before the CREATE below, so it is True only on the run in which
                ' AchAccount is first created. That flag alone decides whether the seeding insert
                ' executes.
                Dim isNewTable As Boolean = da.GetDataTable("SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'AchAccount'", Nothing, 120).Rows.Count = 0
                ssql = "IF NOT EXISTS (SELECT * from dbo.sysobjects " & _
                                    "WHERE id = object_id(N'[dbo].[AchAccount]') " & _
                                    "AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " & _
                "CREATE TABLE [dbo].[AchAccount] ( " & _
                                    "[ID] [int] identity(1,1), " & _
                                    "[Empl_autoinc_key] [int] NOT NULL, " & _
                                    "[AccountType] [varchar](1) NOT NULL DEFAULT 'C', " & _
                                    "[Priority] [smallint] NOT NULL DEFAULT 0, " & _
                                    "[Amount] [decimal] (12, 2) NOT NULL DEFAULT (0.0), " & _
                                    "[BankName] [varchar](50) NOT NULL DEFAULT '', " & _
                                    "[RoutingNum] [varchar](9) NOT NULL, " & _
                                    "[AccountNum] [varchar](20) NOT NULL, " & _
                                    "[CreatedBy] [int] not null, " & _
                                    "[CreatedDate] [datetime] NOT NULL DEFAULT getdate(), " & _
                                    "[ModifiedBy] [int] NOT NULL, " & _
                                    "[ModifiedDate] [datetime] NOT NULL DEFAULT getdate())"
                da.ExecuteCommand(ssql, Nothing, 120)
                ' The seed copies AccountType, BankName and AccountNum from the slot-1 fields into
                ' NOT NULL columns, and an explicit NULL there would make the insert fail, so
                ' NULLs are blanked first. Slots 2 and 3 get the same treatment even though only
                ' slot 1 is copied. Each statement touches only rows that are still NULL, so
                ' repeating it on later runs changes nothing.
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Transnum1 = '' WHERE EMPV_DD_Transnum1 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Acctnum1 = '' WHERE EMPV_DD_Acctnum1 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Acctname1 = '' WHERE EMPV_DD_Acctname1 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Accttype1 = '' WHERE EMPV_DD_Accttype1 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)

                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Transnum2 = '' WHERE EMPV_DD_Transnum2 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Acctnum2 = '' WHERE EMPV_DD_Acctnum2 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Acctname2 = '' WHERE EMPV_DD_Acctname2 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Accttype2 = '' WHERE EMPV_DD_Accttype2 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)

                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Transnum3 = '' WHERE EMPV_DD_Transnum3 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Acctnum3 = '' WHERE EMPV_DD_Acctnum3 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Acctname3 = '' WHERE EMPV_DD_Acctname3 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)
                ssql = "UPDATE EMPL_PRIVATE SET EMPV_DD_Accttype3 = '' WHERE EMPV_DD_Accttype3 IS NULL"
                da.ExecuteCommand(ssql, Nothing, 120)

                ' Every seeded account gets Priority 1 and one shared timestamp for both its
                ' created and modified dates, with the current UserID as creator and modifier.
                Dim priority As Int16 = 1
                Dim dtm = Now


                ' Only the slot-1 direct-deposit fields are copied; Amount takes its default of 0.
                ' The copy runs only when the table was made above, so accounts a user deleted
                ' later do not come back; the LEFT JOIN with IS NULL skips any employee who already
                ' has an AchAccount row. Rows need a slot-1 transit number of at least 9
                ' characters.
                ssql = "INSERT AchAccount(Empl_autoinc_key, " & _
                                "AccountType, " & _
                                "[Priority], " & _
                                "BankName, " & _
                                "RoutingNum, " & _
                                "AccountNum, " & _
                                "CreatedBy, " & _
                                "CreatedDate, " & _
                                "ModifiedBy, " & _
                                "ModifiedDate) " & _
                    "SELECT  " & _
                        vbTab & "e.Empl_autoinc_key,  " & _
                        vbTab & "p.Empv_DD_Accttype1, " & _
                        vbTab & "@Priority, " & _
                        vbTab & "p.Empv_DD_Acctname1, " & _
                        vbTab & "p.Empv_DD_Transnum1, " & _
                        vbTab & "p.Empv_DD_Acctnum1, " & _
                        vbTab & "@CreatedBy, " & _
                        vbTab & "@CreatedDate, " & _
                        vbTab & "@ModifiedBy, " & _
                        vbTab & "@ModifiedDate "
                ssql &= "FROM  " & _
                        vbTab & "Empl_Private p " & _
                        vbTab & "JOIN Empl_Recs e ON e.EMPL_autoinc_key=p.EMPL_autoinc_key " & _
                        vbTab & "LEFT JOIN AchAccount ach ON ach.Empl_autoinc_key=p.EMPL_autoinc_key " & _
                    "WHERE  " & _
                        vbTab & "ach.Empl_autoinc_key IS NULL " & _
                        vbTab & "AND LEN(EMPV_DD_transnum1 ) >= 9" & vbTab & _
                    " ORDER BY e.Empl_autoinc_key "

                ' Parameters are passed as one flat array that alternates name and string value.
                ' Priority and the date are turned into strings with CStr before binding.
                If isNewTable Then da.ExecuteCommand(ssql, _
                                  {"@Priority", CStr(priority), _
                                   "@CreatedBy", CStr(GlobalVars.UserID), _
                                   "@CreatedDate", CStr(dtm), _
                                   "@ModifiedBy", CStr(GlobalVars.UserID), _
                                   "@ModifiedDate", CStr(dtm)}, 120)

                ' Creating AchSplit does not depend on isNewTable, so it happens on whichever run
                ' first finds the table missing.
                ssql = "IF NOT EXISTS (SELECT * " & _
                                      "from dbo.sysobjects " & _
                                      "WHERE id = object_id(N'[dbo].[AchSplit]') " & _
                                      "AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " & _
                        "CREATE TABLE [dbo].[AchSplit] ( " & _
                            "[Id] [int] identity, " & _
                            "[AchAccount_Id] [int], " & _
                            "[Chks_autoinc_key] [int], " & _
                            "[Amount] [decimal] (12,2), " & _
                            "[RoutingNum] [varchar](9) NOT NULL, " & _
                            "[AccountNum] [varchar](20) NOT NULL, " & _
                            "[CreatedDate] [datetime] NOT NULL DEFAULT getdate())"
                da.ExecuteCommand(ssql, Nothing, 120)
            End Using
        Catch ex As ArgumentException
        End Try
    End Sub

    ''' <summary>
    ''' Adds a PCMP vendor row to VEND_INFO unless one with VEND_PCMP_FLAG = 1 already exists, so
    ''' repeated starts do not add duplicates. Failures are logged as errors and do not reach the
    ''' caller.
    ''' </summary>
    Private Async Sub addPCMPPayees()

        Try
            Using da As New DataAccess(logger)
                Dim ssql As String = "SELECT * FROM VEND_INFO WHERE VEND_NAME = 'PCMP' and VEND_PCMP_FLAG = 1"
                ' Reading the first row of the returned table only tests whether any match exists.
                ' The empty True branch means nothing is done when one does.
                If (da.GetDataTable(ssql, Nothing, 120).CreateDataReader.Read = True) Then

                Else
                    ' Values follow the column list position by position: country 'USA', a zeroed
                    ' phone number, ORIG_code 'PR', VEND_last_user 'UPLOAD', the descriptive text
                    ' in VEND_REMARKS, getdate() for both VEND_datetime and VEND_created, and
                    ' VEND_PCMP_FLAG '1', which is what the lookup above matches on. The other
                    ' fields get '' or '0'. Adding or removing a column means changing both lists
                    ' at the same position.
                    ssql = "INSERT INTO [dbo].[VEND_INFO] " & _
                               "           ([VEND_name] " & _
                               "           ,[VEND_addr1] " & _
                               "           ,[VEND_addr2] " & _
                               "           ,[VEND_city] " & _
                               "           ,[VEND_state] " & _
                               "           ,[VEND_zip_code] " & _
                               "           ,[VEND_zip_code_ext] " & _
                               "           ,[VEND_country] " & _
                               "           ,[VEND_foreign_zipcode] "
                    ssql &= "           ,[VEND_phone] " & _
                               "           ,[VEND_1099_YN] " & _
                               "           ,[VEND_tax_idnum] " & _
                               "           ,[VEND_fax] " & _
                               "           ,[VEND_remit_addr] " & _
                               "           ,[VEND_remit_city] " & _
                               "           ,[VEND_remit_state] " & _
                               "           ,[VEND_remit_zipcode] " & _
                               "           ,[VEND_remit_zipcode_ext] " & _
                               "           ,[VEND_datetime] "
                    ssql &= "           ,[ORIG_code] " & _
                               "           ,[VEND_last_user] " & _
                               "           ,[VEND_email_addr] " & _
                               "           ,[Vend_3rdParty_admin] " & _
                               "           ,[VEND_acct_number] " & _
                               "           ,[Vend_Remit_Name] " & _
                               "           ,[VEND_Archived] " & _
                               "           ,[VEND_remit_addr2] " & _
                               "           ,[VEND_1099_Type] " & _
                               "           ,[VEND_USE_DOCUMENT] "
                    ssql &= "           ,[VEND_INACTIVE] " & _
                               "           ,[VEND_REMARKS] " & _
                               "           ,[VEND_EIN_SW] " & _
                               "           ,[VEND_created] " & _
                               "           ,[VEND_ArvestEPay] " & _
                               "           ,[VEND_EPay] " & _
                               "           ,[VEND_PCMP_FLAG]) " & _
                                        "     VALUES " & _
                               "           ('PCMP' " & _
                               "           ,'' "
                    ssql &= "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,'USA' " & _
                               "           ,'' " & _
                               "           ,'(000) 000-0000' " & _
                               "           ,'0' " & _
                               "           ,'' "
                    ssql &= "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,'' " & _
                               "           ,getdate() " & _
                               "           ,'PR' " & _
                               "           ,'UPLOAD' " & _
                               "           ,'' "
                    ssql &= "           ,'0' " & _
                               "           ,'0' " & _
                               "           ,'' " & _
                               "           ,'0' " & _
                               "           ,'' " & _
                               "           ,'0' " & _
                               "           ,'0' " & _
                               "           ,'0' " & _
                               "           ,'PCMP Program Empower' " & _
                               "           ,'0' "
                    ssql &= "           ,getdate() " & _
                               "           ,'0' " & _
                               "           ,'0' " & _
                               "           ,'1') "
                    da.ExecuteCommand(ssql, Nothing, 120)
                End If
            End Using

        Catch ex As Exception
            logger.Here.Error(ex, "Adding the PCMP payee failed.")
        End Try


    End Sub

    ''' <summary>
    ''' Adds two PAYR_INFO flag columns and two Tax_Limits rate columns if they are missing, then
    ''' fills the flags for this installation. There is no Try here, so a failing statement ends the
    ''' method with an exception.
    ''' </summary>
    Private Async Sub Alter_PayrInfo_Supplemental()
        Using da As New DataAccess(logger)
            Dim ssql As String

            ' The default of 10 is a marker. New columns arrive with 10 in every existing row, and
            ' the check below uses it to find rows whose flags have not been set yet.
            ssql = "IF NOT EXISTS (SELECT * " & _
            "From INFORMATION_SCHEMA.Columns " & _
            "WHERE TABLE_NAME = 'PAYR_INFO' " & _
            "AND COLUMN_NAME = 'PRIN_SPC_PAYR') " & _
            "ALTER TABLE [DBO].PAYR_INFO " & _
            "ADD PRIN_SPC_PAYR tinyint NOT NULL default 10"
            da.ExecuteCommand(ssql, Nothing, 120)

            ssql = "IF NOT EXISTS (SELECT * " & _
            "From INFORMATION_SCHEMA.Columns " & _
            "WHERE TABLE_NAME = 'PAYR_INFO' " & _
            "AND COLUMN_NAME = 'PRIN_SUPL_TAX') " & _
            "ALTER TABLE [DBO].PAYR_INFO " & _
            "ADD PRIN_SUPL_TAX tinyint NOT NULL default 10"
            da.ExecuteCommand(ssql, Nothing, 120)

            ssql = "Select * " & _
           "from payr_info " & _
           "where prin_spc_payr = 10 " & _
           "or prin_Supl_tax = 10"
            ' This block runs when any row still has 10 in either flag. The updates have no WHERE,
            ' so every PAYR_INFO row is set. Afterwards no 10 remains, so later starts skip the
            ' block.
            If (da.GetDataTable(ssql, Nothing, 120).CreateDataReader.Read() = True) Then
                ' prin_spc_payr becomes 1 when SysIdNum appears in SpecialPayrollSchools, and 0
                ' otherwise.
                If (GlobalVars.SpecialPayrollSchools.Where(Function(s) s.Equals(GlobalVars.SysIdNum)).Count > 0) Then
                    ssql = "UPDATE Payr_info set prin_spc_payr = 1"
                Else
                    ssql = "UPDATE Payr_info set prin_spc_payr = 0"
                End If
                da.ExecuteCommand(ssql, Nothing, 120)

                'Supplemental Taxes
                Select Case GlobalVars.SysIdNum
                    ' SysIdNum picks the value: for example 30 gives 2, 14 gives 1, and any id in
                    ' neither list gives 0.
                    Case 14, 142, 170, 187, 312, 355, 460, 488, 808
                        ssql = "UPDATE Payr_info set prin_Supl_tax = 1"
                    Case 30, 280, 338, 361
                        ssql = "UPDATE Payr_info set prin_Supl_tax = 2"
                    Case Else
                        ssql = "UPDATE Payr_info set prin_Supl_tax = 0"
                End Select
                da.ExecuteCommand(ssql, Nothing, 120)
            End If

            ' When these columns are added, existing Tax_Limits rows take the column defaults.
            ' Later runs skip the ALTER because the column already exists.
            ssql = "IF NOT EXISTS (SELECT * " &
                "From INFORMATION_SCHEMA.Columns " &
                "WHERE TABLE_NAME = 'Tax_Limits' " &
                "AND COLUMN_NAME = 'TXLM_SUPL_FTax') " &
                "ALTER TABLE [DBO].Tax_Limits " &
                "ADD TXLM_SUPL_FTax [decimal] (9,5) NOT NULL default (.25)"
            da.ExecuteCommand(ssql, Nothing, 120)

            ssql = "IF NOT EXISTS (SELECT * " &
                "From INFORMATION_SCHEMA.Columns " &
                "WHERE TABLE_NAME = 'Tax_Limits' " &
                "AND COLUMN_NAME = 'TXLM_SUPL_STax') " &
                "ALTER TABLE [DBO].Tax_Limits " &
                "ADD TXLM_SUPL_STax [decimal] (9,5) NOT NULL default (.0525)"
            da.ExecuteCommand(ssql, Nothing, 120)
        End Using
    End Sub

    ''' <summary>
    ''' Brings the race-code lookup and the employee race field to the newer layout. It adds code 6
    ''' and rewrites the descriptions once, then adds empl_race_new and fills it from race_code if
    ''' that column is absent.
    ''' </summary>
    Private Async Sub RaceCode_ConfigCheck()
        'Updates to start using a new 6 bit race codes field: empl_race_new [varchar(10)] 
        Dim ssql As String
        Using da As New DataAccess(logger)
            Try
                'updated race codes
                ssql = "Select * from race_codes where race_code = 6"
                ' A missing code 6 is the marker that the descriptions are still old. Once code 6
                ' is inserted, later runs skip the whole block.
                If da.GetDataTable(ssql, Nothing, 120).CreateDataReader().Read() = False Then
                    ssql = "insert race_codes(race_code, race_descr) values(6,'Pacific Islander/Hawaiian')"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update race_codes set race_descr = 'Black (African Amer.)' where race_code = 1"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update race_codes set race_descr = 'Amer. Indian/Alaskan Native' where race_code = 2"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update race_codes set race_descr = 'Hispanic' where race_code = 3"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update race_codes set race_descr = 'Asian (Oriental)' where race_code = 4"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update race_codes set race_descr = 'White (Caucasian)' where race_code = 5"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update race_codes set race_descr = 'Pacific Islander/Hawaiian' where race_code = 6"
                    da.ExecuteCommand(ssql, Nothing, 120)
                End If


                'empl_recs, update to new empl_race_new [varchar(10)], keep race_code old/depreciated until we can be sure the
                'new field is working correctly
                ssql = "Select top 1 empl_race_new from Empl_recs"
                ' This select is a probe: it throws when the column does not exist, and the catch
                ' turns that error into the migration. Once the column exists, the select succeeds
                ' and nothing more happens.
                da.GetDataTable(ssql, Nothing, 120).CreateDataReader().Read()
            Catch ex As Exception
                ' The first 35 characters of the error text, upper-cased, must equal this message,
                ' which is exactly 35 characters long. Any other error, including one from the
                ' race_codes block above, is ignored.
                If (Mid(Err.Description, 1, 35).ToUpper() = "INVALID COLUMN NAME 'EMPL_RACE_NEW'") Then
                    ' NOT NULL with a default fills every existing employee with '000000' before
                    ' the mappings run.
                    ssql = "alter table empl_recs add empl_race_new varchar(10) not null default '000000'"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ' Each old code sets a single '1' at its own position: for example, race_code
                    ' 3 becomes '100000' and 5 becomes '000001'. Codes without a mapping,
                    ' including 6, keep '000000'.
                    ssql = "update empl_recs set empl_race_new = '000100' where race_code = 1"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update empl_recs set empl_race_new = '010000' where race_code = 2"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update empl_recs set empl_race_new = '100000' where race_code = 3"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update empl_recs set empl_race_new = '001000' where race_code = 4"
                    da.ExecuteCommand(ssql, Nothing, 120)

                    ssql = "update empl_recs set empl_race_new = '000001' where race_code = 5"
                    da.ExecuteCommand(ssql, Nothing, 120)
                End If
            End Try

        End Using
    End Sub

#End Region

End Class
