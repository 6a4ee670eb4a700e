-- Example data for a first start: school 001, one user "demo" (password "demo"), no module licensed, and
-- the backup service switched on for this catalog: SYSI_SERVICE_SW is its key (1, the first row of a
-- fresh CYBELIOService catalog, which is loaded before this file) in the service's CATALOGS, listed last.
INSERT INTO SYS_INFO (SYSI_id_num, SYSI_name, SYSI_district, SYSI_addr1, SYSI_city, SYSI_zip_code, SYSI_FriendlyName,
    SYSI_fisyr, SYSI_engine_type, SYSI_Database_Path, SYSI_Server_Name, SYSI_dist_letter, SYSI_notaschool, SYSI_mfa_mandatory,
    SYSI_Treasury_Sw, SYSI_FTP_Log, SYSI_SERVICE_SW, SYSI_CmdMod_Running, SYSI_CmdMod_Update,
    SYSI_Last_FTP_Update, SYSI_fwusername, SYSI_last_offsite)
VALUES (1, 'Example Public Schools', '001', '100 School Street', 'Sampleton', '12345', 'Example Schools',
    2027, 0, '.\', 'localhost', 'D', 0, 0,
    0, 0, 1, 0, 0,
    '2026-12-01 06:00:00', '2026-12-13 23:00:00', '2026-12-06 22:00:00')
GO
INSERT INTO EMPL_Recs (EMPL_fname, EMPL_lname, EMPL_sex, EMPL_Archived) VALUES ('DEMO', 'USER', 'F', 0)
GO
INSERT INTO EMPL_Private (EMPL_autoinc_key, EMPV_birth_date) VALUES (1, NULL)
GO
INSERT INTO passwrds (PASS_name, PASS_password, EMPL_autoinc_key, PASS_grp_autoinc_key, PASS_acct_grp_autoinc_key,
    PASS_All_Acct_Codes, PASS_BackupConverter, PASS_UserBadLoginAttempts, PASS_UserLocked, MFA_Method)
VALUES ('demo', 'demo', 1, 0, 0, 0, 0, 0, 0, 0)
GO
INSERT INTO Payr_info (SYSI_id_num, PRIN_in_progress) VALUES (1, 0)
GO
INSERT INTO acct_info (SYSI_id_num, ACCT_year, ACID_id_number) VALUES (1, 2027, '11')
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsAuthPymt.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsBudget.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsChecks.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsContracts.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsDimSetup.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsEmpInfo.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsFinancialReports.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsGblSetup.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsInventory.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsInventoryReports.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsNewPayrPurcOrdr.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsNewPayrollAuth.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsNewPyrlProc.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsNewQuikPayroll.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsOCAScodes.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsOffSiteBackup.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsPayrollMaint.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsPayrollReports.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsPersonnel.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsPurcOrdr.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsPyrlDDEmail.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsPyrlSetup.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsReqConv.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsReqReviewer.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsRequisition.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsRollover.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsStaffDevelopment.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsUserSetup.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsVendor.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsVoidChk.dll', 0, 0)
GO
INSERT INTO license_info (DLL_name, LICENSED, MANDATORY) VALUES ('TrendsVoidPayChk.dll', 0, 0)
GO
DECLARE @catalog nvarchar(128) = DB_NAME()
EXEC sp_executesql N'USE CYBELIOService; INSERT INTO CATALOGS (CAT_NAME) VALUES (@catalog)', N'@catalog nvarchar(128)', @catalog
GO
