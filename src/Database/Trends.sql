-- Tables and columns that MainMenu's statements read and write (SQL Server).
-- Tables the program creates itself when missing (AchAccount, AchSplit) are left out.

CREATE TABLE SYS_INFO (
    SYSI_id_num                 int NOT NULL,
    SYSI_Guid                   varchar(36) NULL,
    SYSI_name                   varchar(60) NOT NULL DEFAULT '',
    SYSI_district               varchar(10) NOT NULL DEFAULT '',
    SYSI_addr1                  varchar(60) NULL,
    SYSI_addr2                  varchar(60) NULL,
    SYSI_city                   varchar(40) NULL,
    SYSI_zip_code               varchar(10) NULL,
    COUN_num                    int NULL,
    SYSI_Email_Addr             varchar(100) NULL,
    SYSI_smtp_from              varchar(100) NULL,
    SYSI_w2_contact_name        varchar(60) NULL,
    SYSI_w2_contact_email       varchar(100) NULL,
    SYSI_w2_contact_phone       varchar(20) NULL,
    SYSI_w2_pin                 varchar(20) NULL,
    SYSI_logo                   varchar(255) NULL,
    SYSI_FriendlyName           varchar(60) NOT NULL DEFAULT '',
    SYSI_fisyr                  int NOT NULL,
    SYSI_engine_type            int NOT NULL DEFAULT 0,
    SYSI_Database_Path          varchar(255) NOT NULL DEFAULT '',
    SYSI_Server_Name            varchar(100) NOT NULL DEFAULT '',
    SYSI_WRKSTATION_BACKUP_PATH varchar(255) NULL,
    SYSI_dist_letter            varchar(1) NULL,
    SYSI_notaschool             int NOT NULL DEFAULT 0,
    SYSI_mfa_mandatory          int NOT NULL DEFAULT 0,
    SYSI_Treasury_Sw            smallint NOT NULL DEFAULT 0,
    SYSI_FTP_Log                int NOT NULL DEFAULT 0,
    SYSI_SERVICE_SW             int NOT NULL DEFAULT 0,
    SYSI_CmdMod_Running         int NOT NULL DEFAULT 0,
    SYSI_CmdMod_Update          int NOT NULL DEFAULT 0,
    SYSI_Last_FTP_Update        datetime NULL,
    SYSI_fwusername             datetime NULL,
    SYSI_last_offsite           datetime NULL,
    SYSI_testingmultiuse        int NOT NULL DEFAULT 0,
    SYSI_TableCheckVersion      int NOT NULL DEFAULT 0
)
GO
CREATE TABLE Trends_Settings (
    Set_ComputerName varchar(100) NOT NULL,
    Set_AppName      varchar(100) NOT NULL,
    Set_Section      varchar(100) NOT NULL,
    Set_Key          varchar(100) NOT NULL,
    Set_Value        varchar(4000) NULL
)
GO
CREATE TABLE passwrds (
    PASS_autoinc_key          int IDENTITY(1,1) PRIMARY KEY,
    PASS_name                 varchar(30) NOT NULL,
    PASS_password             varchar(50) NOT NULL,
    EMPL_autoinc_key          int NOT NULL DEFAULT 0,
    PASS_grp_autoinc_key      int NOT NULL DEFAULT 0,
    PASS_acct_grp_autoinc_key int NOT NULL DEFAULT 0,
    PASS_All_Acct_Codes       int NOT NULL DEFAULT 0,
    PASS_BackupConverter      int NOT NULL DEFAULT 0,
    PASS_LstMsg               varchar(255) NULL,
    PASS_UserBadLoginAttempts int NOT NULL DEFAULT 0,
    PASS_UserLocked           int NOT NULL DEFAULT 0,
    PASS_UserLastLogin        datetime NULL,
    PASS_Locked_PONum         int NOT NULL DEFAULT 0,
    PASS_Locked_ReqNum        int NOT NULL DEFAULT 0,
    MFA_Method                int NULL DEFAULT 0,
    MFA_Phone                 varchar(20) NULL,
    MFA_Secret                varchar(64) NULL
)
GO
CREATE TABLE EMPL_Recs (
    EMPL_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    EMPL_fname       varchar(50) NOT NULL DEFAULT '',
    EMPL_lname       varchar(50) NOT NULL DEFAULT '',
    EMPL_mi          varchar(5) NULL,
    EMPL_ssn         varchar(50) NULL,
    EMPL_sex         varchar(1) NULL,
    EMPL_addr        varchar(60) NULL,
    EMPL_Addr2       varchar(60) NULL,
    EMPL_city        varchar(40) NULL,
    EMPL_state       varchar(2) NULL,
    EMPL_zip_code    varchar(10) NULL,
    EMPL_phone1      varchar(20) NULL,
    EMPL_phone2      varchar(20) NULL,
    VEND_id_num      int NOT NULL DEFAULT 0,
    RACE_code        int NOT NULL DEFAULT 0,
    EMPL_race_new    varchar(10) NOT NULL DEFAULT '000000',
    EMPL_Archived    int NOT NULL DEFAULT 0
)
GO
CREATE TABLE EMPL_Private (
    EMPL_autoinc_key      int NOT NULL,
    EMPV_birth_date       datetime NULL,
    EMPV_DD_transnum1     varchar(50) NULL,
    EMPV_DD_acctnum1      varchar(50) NULL,
    EMPV_DD_acctname1     varchar(50) NULL,
    EMPV_DD_accttype1     varchar(1) NULL,
    EMPV_DD_transnum2     varchar(50) NULL,
    EMPV_DD_acctnum2      varchar(50) NULL,
    EMPV_DD_acctname2     varchar(50) NULL,
    EMPV_DD_accttype2     varchar(1) NULL,
    EMPV_DD_transnum3     varchar(50) NULL,
    EMPV_DD_acctnum3      varchar(50) NULL,
    EMPV_DD_acctname3     varchar(50) NULL,
    EMPV_DD_accttype3     varchar(1) NULL,
    EMPV_DD_amt2          decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_martl_stat       varchar(1) NULL,
    EMPV_num_deps         int NOT NULL DEFAULT 0,
    EMPV_Use_Okla_W4      int NOT NULL DEFAULT 0,
    EMPV_Okla_Martl_Stat  varchar(1) NULL,
    EMPV_Okla_Num_Deps    int NOT NULL DEFAULT 0,
    EMPV_Use_Fed_W4       int NOT NULL DEFAULT 0,
    EMPV_Fed_W4_Amount    decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_Fed_W4_Deduct    decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_Fed_W4_Dependent decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_Fed_W4_Step1     int NOT NULL DEFAULT 0,
    EMPV_last_user        varchar(20) NULL
)
GO
CREATE TABLE empl_by_year (
    EMPL_autoinc_key int NOT NULL,
    EMBY_Fis_Year    int NOT NULL,
    EMBY_rtmt_code   varchar(5) NULL,
    EMBY_frac_day    decimal(7,4) NOT NULL DEFAULT 0,
    EMBY_Last_User   varchar(20) NULL
)
GO
CREATE TABLE race_codes (
    RACE_code  int NOT NULL,
    RACE_descr varchar(40) NOT NULL DEFAULT ''
)
GO
CREATE TABLE User_Status (
    PASS_autoinc_key   int NOT NULL,
    USER_Logged_In     int NOT NULL DEFAULT 0,
    USER_Computer_Name varchar(100) NOT NULL DEFAULT '',
    TMNU_autoinc_key   int NOT NULL DEFAULT 0,
    MMNU_autoinc_key   int NOT NULL DEFAULT 0,
    BMNU_autoinc_key   int NOT NULL DEFAULT 0,
    SMNU_autoinc_key   int NOT NULL DEFAULT 0,
    USER_login         datetime NOT NULL DEFAULT getdate()
)
GO
CREATE TABLE Payr_info (
    SYSI_id_num      int NOT NULL,
    PRIN_in_progress int NOT NULL DEFAULT 0
)
GO
CREATE TABLE Tax_Limits (
    TXLM_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    TXLM_year        int NOT NULL DEFAULT 0
)
GO
CREATE TABLE license_info (
    DLL_name  varchar(100) NOT NULL,
    LICENSED  int NOT NULL DEFAULT 0,
    MANDATORY int NOT NULL DEFAULT 0
)
GO
CREATE TABLE dba_Menu_Top (
    TMNU_autoinc_key       int NOT NULL,
    TMNU_descr             varchar(60) NOT NULL DEFAULT '',
    TMNU_order             int NOT NULL DEFAULT 0,
    TMNU_icon              varchar(100) NULL,
    TMNU_mandatory         int NOT NULL DEFAULT 0,
    TMNU_show_modal        int NOT NULL DEFAULT 0,
    TMNU_action_name_one   varchar(100) NOT NULL DEFAULT '',
    TMNU_action_type       int NOT NULL DEFAULT 0,
    TMNU_user_log_id       int NOT NULL DEFAULT 0,
    TMNU_Width             int NOT NULL DEFAULT 0,
    TMNU_allow_multi_chk   int NOT NULL DEFAULT 0,
    TMNU_action_name_two   varchar(100) NOT NULL DEFAULT '',
    TMNU_action_name_three varchar(100) NOT NULL DEFAULT '',
    TMNU_action_var_one    varchar(100) NULL,
    TMNU_action_var_two    varchar(100) NULL,
    TMNU_action_var_three  varchar(100) NULL,
    TMNU_State             int NOT NULL DEFAULT 0,
    TMNU_FundsReq          int NOT NULL DEFAULT 0,
    TMNU_ReadOnlyAccess    int NOT NULL DEFAULT 0,
    TMNU_WriteOnlyAccess   int NOT NULL DEFAULT 0
)
GO
-- The parent key comes first: CleanMenuRecords unions SELECT * of Mid, Btm and Sub
-- with the named columns of Top, so the column order of the four tables lines up.
CREATE TABLE dba_Menu_Mid (
    TMNU_autoinc_key       int NOT NULL,
    MMNU_autoinc_key       int NOT NULL,
    MMNU_descr             varchar(60) NOT NULL DEFAULT '',
    MMNU_order             int NOT NULL DEFAULT 0,
    MMNU_icon              varchar(100) NULL,
    MMNU_mandatory         int NOT NULL DEFAULT 0,
    MMNU_show_modal        int NOT NULL DEFAULT 0,
    MMNU_action_name_one   varchar(100) NOT NULL DEFAULT '',
    MMNU_action_type       int NOT NULL DEFAULT 0,
    MMNU_user_log_id       int NOT NULL DEFAULT 0,
    MMNU_Width             int NOT NULL DEFAULT 0,
    MMNU_allow_multi_chk   int NOT NULL DEFAULT 0,
    MMNU_action_name_two   varchar(100) NOT NULL DEFAULT '',
    MMNU_action_name_three varchar(100) NOT NULL DEFAULT '',
    MMNU_action_var_one    varchar(100) NULL,
    MMNU_action_var_two    varchar(100) NULL,
    MMNU_action_var_three  varchar(100) NULL,
    MMNU_State             int NOT NULL DEFAULT 0,
    MMNU_FundsReq          int NOT NULL DEFAULT 0,
    MMNU_ReadOnlyAccess    int NOT NULL DEFAULT 0,
    MMNU_WriteOnlyAccess   int NOT NULL DEFAULT 0
)
GO
CREATE TABLE dba_Menu_Btm (
    MMNU_autoinc_key       int NOT NULL,
    BMNU_autoinc_key       int NOT NULL,
    BMNU_descr             varchar(60) NOT NULL DEFAULT '',
    BMNU_order             int NOT NULL DEFAULT 0,
    BMNU_icon              varchar(100) NULL,
    BMNU_mandatory         int NOT NULL DEFAULT 0,
    BMNU_show_modal        int NOT NULL DEFAULT 0,
    BMNU_action_name_one   varchar(100) NOT NULL DEFAULT '',
    BMNU_action_type       int NOT NULL DEFAULT 0,
    BMNU_user_log_id       int NOT NULL DEFAULT 0,
    BMNU_Width             int NOT NULL DEFAULT 0,
    BMNU_allow_multi_chk   int NOT NULL DEFAULT 0,
    BMNU_action_name_two   varchar(100) NOT NULL DEFAULT '',
    BMNU_action_name_three varchar(100) NOT NULL DEFAULT '',
    BMNU_action_var_one    varchar(100) NULL,
    BMNU_action_var_two    varchar(100) NULL,
    BMNU_action_var_three  varchar(100) NULL,
    BMNU_State             int NOT NULL DEFAULT 0,
    BMNU_FundsReq          int NOT NULL DEFAULT 0,
    BMNU_ReadOnlyAccess    int NOT NULL DEFAULT 0,
    BMNU_WriteOnlyAccess   int NOT NULL DEFAULT 0
)
GO
CREATE TABLE dba_Menu_Sub (
    BMNU_autoinc_key       int NOT NULL,
    SMNU_autoinc_key       int NOT NULL,
    SMNU_descr             varchar(60) NOT NULL DEFAULT '',
    SMNU_order             int NOT NULL DEFAULT 0,
    SMNU_icon              varchar(100) NULL,
    SMNU_mandatory         int NOT NULL DEFAULT 0,
    SMNU_show_modal        int NOT NULL DEFAULT 0,
    SMNU_action_name_one   varchar(100) NOT NULL DEFAULT '',
    SMNU_action_type       int NOT NULL DEFAULT 0,
    SMNU_user_log_id       int NOT NULL DEFAULT 0,
    SMNU_Width             int NOT NULL DEFAULT 0,
    SMNU_allow_multi_chk   int NOT NULL DEFAULT 0,
    SMNU_action_name_two   varchar(100) NOT NULL DEFAULT '',
    SMNU_action_name_three varchar(100) NOT NULL DEFAULT '',
    SMNU_action_var_one    varchar(100) NULL,
    SMNU_action_var_two    varchar(100) NULL,
    SMNU_action_var_three  varchar(100) NULL,
    SMNU_State             int NOT NULL DEFAULT 0,
    SMNU_FundsReq          int NOT NULL DEFAULT 0,
    SMNU_ReadOnlyAccess    int NOT NULL DEFAULT 0,
    SMNU_WriteOnlyAccess   int NOT NULL DEFAULT 0
)
GO
CREATE TABLE Group_Menus (
    GRP_autoinc_key      int NOT NULL,
    GPMN_tmnu_autoinckey int NOT NULL DEFAULT 0,
    GPMN_mmnu_autoinckey int NOT NULL DEFAULT 0,
    GPMN_bmnu_autoinckey int NOT NULL DEFAULT 0,
    GPMN_smnu_autoinckey int NOT NULL DEFAULT 0,
    GPMN_access          int NOT NULL DEFAULT 0
)
GO
CREATE TABLE Menu_Access (
    PASS_autoinc_key     int NOT NULL,
    MNAC_tmnu_autoinckey int NOT NULL DEFAULT 0,
    MNAC_mmnu_autoinckey int NOT NULL DEFAULT 0,
    MNAC_bmnu_autoinckey int NOT NULL DEFAULT 0,
    MNAC_smnu_autoinckey int NOT NULL DEFAULT 0,
    MNAC_access          int NOT NULL DEFAULT 0
)
GO
CREATE TABLE APRV_Names (
    APRV_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    PASS_autoinc_key int NOT NULL DEFAULT 0,
    APRV_Level       varchar(1) NOT NULL DEFAULT '',
    APRV_Mando_Rev   smallint NOT NULL DEFAULT 0,
    APRV_Mando_Type  smallint NOT NULL DEFAULT 0,
    APRV_Mando_From  smallint NOT NULL DEFAULT 0
)
GO
CREATE TABLE req_info (
    APRQ_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    SYSI_id_num      int NOT NULL,
    APRQ_reqnum      int NOT NULL DEFAULT 0,
    APRQ_status      varchar(1) NOT NULL DEFAULT ''
)
GO
CREATE TABLE Req_Aprv (
    APRQ_autoinc_key int NOT NULL,
    APRV_autoinc_key int NOT NULL,
    RQAP_approved    int NOT NULL DEFAULT 0
)
GO
CREATE TABLE req_detl (
    APRQ_autoinc_key int NOT NULL,
    RQDT_acct_key    int NOT NULL DEFAULT 0,
    RQDT_status      varchar(1) NOT NULL DEFAULT '',
    RQDT_totalp      decimal(13,2) NOT NULL DEFAULT 0
)
GO
CREATE TABLE Chk_Reg (
    CKRG_autoinc_key    int IDENTITY(1,1) PRIMARY KEY,
    CKRG_Common         int NOT NULL DEFAULT 0,
    CKRG_fund           varchar(2) NULL,
    CKRG_datetime       datetime NULL,
    CKRG_Treas_Passkey  smallint NOT NULL DEFAULT 0,
    CKRG_Treas_Ftp_Sw   smallint NOT NULL DEFAULT 0,
    CKRG_Treas_Datetime datetime NULL
)
GO
CREATE TABLE Checks (
    CHKS_autoinc_key         int IDENTITY(1,1) PRIMARY KEY,
    CHKS_fisyr               int NOT NULL,
    CHKS_fund                varchar(2) NULL,
    CHKS_fund_descr          varchar(60) NULL,
    CHKS_number              int NOT NULL DEFAULT 0,
    CHKS_date                datetime NULL,
    CHKS_amount              decimal(13,2) NOT NULL DEFAULT 0,
    CHKS_po_num              int NOT NULL DEFAULT 0,
    CHKS_remarks             varchar(255) NULL,
    CHKS_payee_name          varchar(100) NULL,
    CHKS_addr_line1          varchar(60) NULL,
    CHKS_addr_line2          varchar(60) NULL,
    CHKS_addr_line3          varchar(60) NULL,
    CHKS_vend_id_num         int NOT NULL DEFAULT 0,
    CHKS_paye_key            int NOT NULL DEFAULT 0,
    CHKS_printed_sw          int NOT NULL DEFAULT 0,
    CHKS_cur_period          int NOT NULL DEFAULT 0,
    ORIG_code                varchar(2) NULL,
    CHKS_dirdep_sw           int NOT NULL DEFAULT 0,
    CHKS_void_sw             int NOT NULL DEFAULT 0,
    CHKS_datetime            datetime NULL,
    CHKS_printed_on_rpt      int NOT NULL DEFAULT 0,
    CHKS_printed_on_void_rpt int NOT NULL DEFAULT 0,
    CKRG_autoinc_key         int NOT NULL DEFAULT 0,
    BNAC_autoinc_key         int NOT NULL DEFAULT 0
)
GO
CREATE TABLE Chks_DETL (
    CHKS_autoinc_key         int NOT NULL,
    CKDT_encnum              varchar(5) NULL,
    CKDT_amount              decimal(13,2) NOT NULL DEFAULT 0,
    CKDT_acct_classification int NOT NULL DEFAULT 0
)
GO
CREATE TABLE BoldCodeGM_updates (
    BCGM_UPDT_Fisyr      int NOT NULL,
    BCGM_UPDT_Update_Sw  int NOT NULL DEFAULT 0,
    BCGM_UPDT_LastUpdate datetime NULL,
    BCGM_UPDT_dimnum     int NOT NULL DEFAULT 0
)
GO
CREATE TABLE acct_dims (
    SYSI_id_num     int NOT NULL,
    ADIM_year       int NOT NULL,
    ADIM_col_number int NOT NULL,
    ADIM_varname    varchar(20) NULL,
    ADIM_name       varchar(30) NULL,
    ADIM_abrev      varchar(10) NULL,
    ADIM_size       int NOT NULL DEFAULT 0,
    ADIM_sort_order int NOT NULL DEFAULT 0,
    ADIM_used_YN    int NOT NULL DEFAULT 0,
    ADIM_bused_YN   int NOT NULL DEFAULT 0,
    ADIM_acct_type  varchar(1) NOT NULL DEFAULT ''
)
GO
CREATE TABLE acct_info (
    SYSI_id_num        int NOT NULL,
    ACCT_year          int NOT NULL,
    ACID_id_number     varchar(5) NULL,
    BANK_autoinc_key   int NOT NULL DEFAULT 0,
    ACCT_next_encnum   int NOT NULL DEFAULT 0,
    ACCT_next_warnum   int NOT NULL DEFAULT 0,
    ACCT_next_jenum    int NOT NULL DEFAULT 0,
    ACCT_tot_approp    decimal(13,2) NOT NULL DEFAULT 0,
    ACCT_tot_encumb    decimal(13,2) NOT NULL DEFAULT 0,
    ACCT_tot_expend    decimal(13,2) NOT NULL DEFAULT 0,
    ACCT_tot_estimated decimal(13,2) NOT NULL DEFAULT 0,
    ACCT_cash_bbal     decimal(13,2) NOT NULL DEFAULT 0,
    ACCT_inv_bbal      decimal(13,2) NOT NULL DEFAULT 0
)
GO
CREATE TABLE acct_ids (
    ACID_id_number varchar(5) NOT NULL,
    ACID_descr     varchar(60) NOT NULL DEFAULT ''
)
GO
CREATE TABLE acct_trans (
    ACTR_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    SYSI_id_num      int NOT NULL,
    ACTR_year        int NOT NULL,
    ACTR_id_num      varchar(50) NOT NULL DEFAULT '',
    ACTR_type        varchar(1) NOT NULL DEFAULT '',
    ACTR_acct_name   varchar(60) NULL,
    ACTR_est_rev_amt decimal(13,2) NOT NULL DEFAULT 0,
    ACTR_archived    int NOT NULL DEFAULT 0,
    DMV1_number      varchar(5) NULL,
    DMV2_number      varchar(5) NULL,
    DMV3_number      varchar(5) NULL,
    DMV4_number      varchar(5) NULL,
    DMV5_number      varchar(5) NULL,
    DMV6_number      varchar(5) NULL,
    DMV7_number      varchar(5) NULL,
    DMV8_number      varchar(5) NULL,
    DMV9_number      varchar(5) NULL,
    DMV10_number     varchar(5) NULL,
    DMV11_number     varchar(5) NULL,
    DMV12_number     varchar(5) NULL,
    BUDG_autoinc_key int NULL DEFAULT 0,
    ACTR_datetime    datetime NULL,
    ACTR_last_user   varchar(20) NULL
)
GO
CREATE TABLE atsc_keys (
    ACTR_autoinc_key int NOT NULL,
    GRP_autoinc_key  int NOT NULL DEFAULT 0,
    PASS_autoinc_key int NOT NULL DEFAULT 0
)
GO
CREATE TABLE genl_trans (
    GLTR_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    SYSI_id_num      int NOT NULL,
    GLTR_fisyr       int NOT NULL,
    GLTR_fund        varchar(2) NULL,
    GLTR_type        varchar(1) NOT NULL DEFAULT '',
    GLTR_date        datetime NULL,
    GLTR_encnum      varchar(5) NULL,
    GLTR_net_amount  decimal(13,2) NOT NULL DEFAULT 0,
    GLTR_gen_code    varchar(2) NULL,
    GLTR_code        varchar(10) NULL,
    GLTR_void_YN     int NOT NULL DEFAULT 0,
    GLTR_visible_YN  int NOT NULL DEFAULT 0,
    GLTR_remark1     varchar(60) NULL,
    GLTR_descr       varchar(255) NULL,
    GLTR_acct_key    int NOT NULL DEFAULT 0,
    GLTR_fin_period  int NOT NULL DEFAULT 0,
    VEND_id_num      int NOT NULL DEFAULT 0,
    PODT_autoinc_key int NOT NULL DEFAULT 0,
    PAYE_autoinc_key int NOT NULL DEFAULT 0,
    PRAT_autoinc_key int NOT NULL DEFAULT 0
)
GO
CREATE TABLE budg_info (
    BUDG_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    SYSI_id_num      int NOT NULL,
    BUDG_year        int NOT NULL,
    BUDG_id_num      varchar(50) NOT NULL DEFAULT '',
    DMV1_number      varchar(5) NULL,
    DMV2_number      varchar(5) NULL,
    DMV3_number      varchar(5) NULL,
    DMV4_number      varchar(5) NULL,
    DMV5_number      varchar(5) NULL,
    DMV6_number      varchar(5) NULL,
    DMV7_number      varchar(5) NULL,
    DMV8_number      varchar(5) NULL,
    DMV9_number      varchar(5) NULL,
    DMV10_number     varchar(5) NULL,
    DMV11_number     varchar(5) NULL,
    DMV12_number     varchar(5) NULL,
    PMLV_code        varchar(2) NULL,
    SCLV_code        varchar(2) NULL,
    BUDG_descr       varchar(60) NULL,
    BUDG_amount      decimal(13,2) NOT NULL DEFAULT 0,
    BUDG_reqamt      decimal(13,2) NOT NULL DEFAULT 0,
    BUDG_encamt      decimal(13,2) NOT NULL DEFAULT 0,
    BUDG_waramt      decimal(13,2) NOT NULL DEFAULT 0,
    BUDG_exc_amt     decimal(13,2) NOT NULL DEFAULT 0,
    BUDG_exc_perc    decimal(7,2) NOT NULL DEFAULT 0,
    BUDG_Shared      int NOT NULL DEFAULT 0,
    BUDG_datetime    datetime NULL,
    BUDG_last_user   varchar(20) NULL
)
GO
CREATE TABLE dim1_vals (
    DMV1_year            int NOT NULL,
    DMV1_number          varchar(5) NOT NULL,
    DMV1_descr           varchar(60) NOT NULL DEFAULT '',
    DMV1_rev_exp         varchar(1) NULL,
    DMV1_type            varchar(1) NULL,
    DMV1_invalid_YN      int NOT NULL DEFAULT 0,
    DMV1_federal_YN      int NOT NULL DEFAULT 0,
    DMV1_omit_YN         int NOT NULL DEFAULT 0,
    DMV1_fed_salonly     int NOT NULL DEFAULT 0,
    DMV1_non_standard_YN int NOT NULL DEFAULT 0,
    DMV1_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim2_vals (
    DMV2_year            int NOT NULL,
    DMV2_number          varchar(5) NOT NULL,
    DMV2_descr           varchar(60) NOT NULL DEFAULT '',
    DMV2_rev_exp         varchar(1) NULL,
    DMV2_type            varchar(1) NULL,
    DMV2_invalid_YN      int NOT NULL DEFAULT 0,
    DMV2_federal_YN      int NOT NULL DEFAULT 0,
    DMV2_omit_YN         int NOT NULL DEFAULT 0,
    DMV2_fed_salonly     int NOT NULL DEFAULT 0,
    DMV2_non_standard_YN int NOT NULL DEFAULT 0,
    DMV2_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim3_vals (
    DMV3_year            int NOT NULL,
    DMV3_number          varchar(5) NOT NULL,
    DMV3_descr           varchar(60) NOT NULL DEFAULT '',
    DMV3_rev_exp         varchar(1) NULL,
    DMV3_type            varchar(1) NULL,
    DMV3_invalid_YN      int NOT NULL DEFAULT 0,
    DMV3_federal_YN      int NOT NULL DEFAULT 0,
    DMV3_omit_YN         int NOT NULL DEFAULT 0,
    DMV3_bdg_indcst_amt  decimal(13,2) NOT NULL DEFAULT 0,
    DMV3_rpt_indcst_amt  decimal(13,2) NOT NULL DEFAULT 0,
    DMV3_fed_salonly     int NOT NULL DEFAULT 0,
    DMV3_non_standard_YN int NOT NULL DEFAULT 0,
    DMV3_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim4_vals (
    DMV4_year            int NOT NULL,
    DMV4_number          varchar(5) NOT NULL,
    DMV4_descr           varchar(60) NOT NULL DEFAULT '',
    DMV4_rev_exp         varchar(1) NULL,
    DMV4_type            varchar(1) NULL,
    DMV4_invalid_YN      int NOT NULL DEFAULT 0,
    DMV4_federal_YN      int NOT NULL DEFAULT 0,
    DMV4_omit_YN         int NOT NULL DEFAULT 0,
    DMV4_fed_salonly     int NOT NULL DEFAULT 0,
    DMV4_non_standard_YN int NOT NULL DEFAULT 0,
    DMV4_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim5_vals (
    DMV5_year            int NOT NULL,
    DMV5_number          varchar(5) NOT NULL,
    DMV5_descr           varchar(60) NOT NULL DEFAULT '',
    DMV5_rev_exp         varchar(1) NULL,
    DMV5_type            varchar(1) NULL,
    DMV5_invalid_YN      int NOT NULL DEFAULT 0,
    DMV5_federal_YN      int NOT NULL DEFAULT 0,
    DMV5_omit_YN         int NOT NULL DEFAULT 0,
    DMV5_cert_YN         int NOT NULL DEFAULT 0,
    DMV5_non_standard_YN int NOT NULL DEFAULT 0,
    DMV5_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim6_vals (
    DMV6_year            int NOT NULL,
    DMV6_number          varchar(5) NOT NULL,
    DMV6_descr           varchar(60) NOT NULL DEFAULT '',
    DMV6_rev_exp         varchar(1) NULL,
    DMV6_type            varchar(1) NULL,
    DMV6_invalid_YN      int NOT NULL DEFAULT 0,
    DMV6_federal_YN      int NOT NULL DEFAULT 0,
    DMV6_omit_YN         int NOT NULL DEFAULT 0,
    DMV6_fed_salonly     int NOT NULL DEFAULT 0,
    DMV6_non_standard_YN int NOT NULL DEFAULT 0,
    DMV6_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim7_vals (
    DMV7_year            int NOT NULL,
    DMV7_number          varchar(5) NOT NULL,
    DMV7_descr           varchar(60) NOT NULL DEFAULT '',
    DMV7_rev_exp         varchar(1) NULL,
    DMV7_type            varchar(1) NULL,
    DMV7_invalid_YN      int NOT NULL DEFAULT 0,
    DMV7_federal_YN      int NOT NULL DEFAULT 0,
    DMV7_omit_YN         int NOT NULL DEFAULT 0,
    DMV7_fed_salonly     int NOT NULL DEFAULT 0,
    DMV7_non_standard_YN int NOT NULL DEFAULT 0,
    DMV7_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim8_vals (
    DMV8_year            int NOT NULL,
    DMV8_number          varchar(5) NOT NULL,
    DMV8_descr           varchar(60) NOT NULL DEFAULT '',
    DMV8_rev_exp         varchar(1) NULL,
    DMV8_type            varchar(1) NULL,
    DMV8_invalid_YN      int NOT NULL DEFAULT 0,
    DMV8_federal_YN      int NOT NULL DEFAULT 0,
    DMV8_omit_YN         int NOT NULL DEFAULT 0,
    DMV8_fed_salonly     int NOT NULL DEFAULT 0,
    DMV8_non_standard_YN int NOT NULL DEFAULT 0,
    DMV8_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim9_vals (
    DMV9_year            int NOT NULL,
    DMV9_number          varchar(5) NOT NULL,
    DMV9_descr           varchar(60) NOT NULL DEFAULT '',
    DMV9_rev_exp         varchar(1) NULL,
    DMV9_type            varchar(1) NULL,
    DMV9_invalid_YN      int NOT NULL DEFAULT 0,
    DMV9_federal_YN      int NOT NULL DEFAULT 0,
    DMV9_omit_YN         int NOT NULL DEFAULT 0,
    DMV9_fed_salonly     int NOT NULL DEFAULT 0,
    DMV9_non_standard_YN int NOT NULL DEFAULT 0,
    DMV9_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim10_vals (
    DMV10_year            int NOT NULL,
    DMV10_number          varchar(5) NOT NULL,
    DMV10_descr           varchar(60) NOT NULL DEFAULT '',
    DMV10_rev_exp         varchar(1) NULL,
    DMV10_type            varchar(1) NULL,
    DMV10_invalid_YN      int NOT NULL DEFAULT 0,
    DMV10_federal_YN      int NOT NULL DEFAULT 0,
    DMV10_omit_YN         int NOT NULL DEFAULT 0,
    DMV10_fed_salonly     int NOT NULL DEFAULT 0,
    DMV10_non_standard_YN int NOT NULL DEFAULT 0,
    DMV10_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim11_vals (
    DMV11_year            int NOT NULL,
    DMV11_number          varchar(5) NOT NULL,
    DMV11_descr           varchar(60) NOT NULL DEFAULT '',
    DMV11_rev_exp         varchar(1) NULL,
    DMV11_type            varchar(1) NULL,
    DMV11_invalid_YN      int NOT NULL DEFAULT 0,
    DMV11_federal_YN      int NOT NULL DEFAULT 0,
    DMV11_omit_YN         int NOT NULL DEFAULT 0,
    DMV11_fed_salonly     int NOT NULL DEFAULT 0,
    DMV11_non_standard_YN int NOT NULL DEFAULT 0,
    DMV11_Last_User       varchar(20) NULL
)
GO
CREATE TABLE dim12_vals (
    DMV12_year            int NOT NULL,
    DMV12_number          varchar(5) NOT NULL,
    DMV12_descr           varchar(60) NOT NULL DEFAULT '',
    DMV12_rev_exp         varchar(1) NULL,
    DMV12_type            varchar(1) NULL,
    DMV12_invalid_YN      int NOT NULL DEFAULT 0,
    DMV12_federal_YN      int NOT NULL DEFAULT 0,
    DMV12_omit_YN         int NOT NULL DEFAULT 0,
    DMV12_fed_salonly     int NOT NULL DEFAULT 0,
    DMV12_non_standard_YN int NOT NULL DEFAULT 0,
    DMV12_Last_User       varchar(20) NULL
)
GO
CREATE TABLE ap_info (
    APIN_req_restrict_fisyr int NOT NULL DEFAULT 0,
    APIN_po_restrict_fisyr  int NOT NULL DEFAULT 0
)
GO
CREATE TABLE invoice (
    INVC_acct_key int NOT NULL DEFAULT 0,
    INVC_amt_paid decimal(13,2) NOT NULL DEFAULT 0,
    INVC_status   varchar(1) NOT NULL DEFAULT ''
)
GO
CREATE TABLE vend_info (
    VEND_id_num            int IDENTITY(1,1) PRIMARY KEY,
    VEND_name              varchar(100) NOT NULL DEFAULT '',
    VEND_addr1             varchar(60) NULL,
    VEND_addr2             varchar(60) NULL,
    VEND_city              varchar(40) NULL,
    VEND_state             varchar(2) NULL,
    VEND_zip_code          varchar(10) NULL,
    VEND_zip_code_ext      varchar(4) NULL,
    VEND_country           varchar(40) NULL,
    VEND_foreign_zipcode   varchar(20) NULL,
    VEND_phone             varchar(20) NULL,
    VEND_fax               varchar(20) NULL,
    VEND_email_addr        varchar(100) NULL,
    VEND_tax_idnum         varchar(50) NULL,
    VEND_acct_number       varchar(30) NULL,
    VEND_Remit_Name        varchar(100) NULL,
    VEND_remit_addr        varchar(60) NULL,
    VEND_remit_addr2       varchar(60) NULL,
    VEND_remit_city        varchar(40) NULL,
    VEND_remit_state       varchar(2) NULL,
    VEND_remit_zipcode     varchar(10) NULL,
    VEND_remit_zipcode_ext varchar(4) NULL,
    VEND_REMARKS           varchar(255) NULL,
    VEND_1099_YN           int NOT NULL DEFAULT 0,
    VEND_1099_Type         int NOT NULL DEFAULT 0,
    VEND_3rdParty_admin    int NOT NULL DEFAULT 0,
    VEND_Archived          int NOT NULL DEFAULT 0,
    VEND_USE_DOCUMENT      int NOT NULL DEFAULT 0,
    VEND_INACTIVE          int NOT NULL DEFAULT 0,
    VEND_EIN_SW            int NOT NULL DEFAULT 0,
    VEND_ArvestEPay        int NOT NULL DEFAULT 0,
    VEND_EPay              int NOT NULL DEFAULT 0,
    VEND_PCMP_FLAG         int NOT NULL DEFAULT 0,
    ORIG_code              varchar(2) NULL,
    VEND_created           datetime NULL,
    VEND_datetime          datetime NULL,
    VEND_last_user         varchar(20) NULL
)
GO
CREATE TABLE Vend_Audit (
    Vend_id_num                int NOT NULL DEFAULT 0,
    Vend_Name                  varchar(100) NULL,
    Vend_Addr1                 varchar(100) NULL,
    Vend_Addr2                 varchar(100) NULL,
    Vend_City                  varchar(100) NULL,
    Vend_State                 varchar(100) NULL,
    Vend_Zip_Code              varchar(100) NULL,
    Vend_Zip_Code_Ext          varchar(100) NULL,
    Vend_Country               varchar(100) NULL,
    Vend_Phone                 varchar(100) NULL,
    Vend_fax                   varchar(100) NULL,
    Vend_email_addr            varchar(100) NULL,
    Vend_Acct_Number           varchar(100) NULL,
    Vend_Remit_Name            varchar(100) NULL,
    Vend_Remit_Addr            varchar(100) NULL,
    Vend_Remit_Addr2           varchar(100) NULL,
    Vend_Remit_City            varchar(100) NULL,
    Vend_Remit_State           varchar(100) NULL,
    Vend_Remit_ZipCode         varchar(100) NULL,
    Vend_Remit_ZipCode_Ext     varchar(100) NULL,
    Old_Vend_Name              varchar(100) NULL,
    Old_Vend_Addr1             varchar(100) NULL,
    Old_Vend_Addr2             varchar(100) NULL,
    Old_Vend_City              varchar(100) NULL,
    Old_Vend_State             varchar(100) NULL,
    Old_Vend_Zip_Code          varchar(100) NULL,
    Old_Vend_Zip_Code_Ext      varchar(100) NULL,
    Old_Vend_Country           varchar(100) NULL,
    Old_Vend_Phone             varchar(100) NULL,
    Old_Vend_fax               varchar(100) NULL,
    Old_Vend_email_addr        varchar(100) NULL,
    Old_Vend_Acct_Number       varchar(100) NULL,
    Old_Vend_Remit_Name        varchar(100) NULL,
    Old_Vend_Remit_Addr        varchar(100) NULL,
    Old_Vend_Remit_Addr2       varchar(100) NULL,
    Old_Vend_Remit_City        varchar(100) NULL,
    Old_Vend_Remit_State       varchar(100) NULL,
    Old_Vend_Remit_ZipCode     varchar(100) NULL,
    Old_Vend_Remit_ZipCode_Ext varchar(100) NULL,
    ChangeDate                 int NOT NULL DEFAULT 0,
    ChangeTime                 varchar(20) NULL,
    Last_User                  int NOT NULL DEFAULT 0,
    Vend_Datetime              datetime NULL
)
GO
CREATE TABLE purc_info (
    APPO_autoinc_key         int IDENTITY(1,1) PRIMARY KEY,
    SYSI_id_num              int NOT NULL,
    APPO_fisyr               int NOT NULL,
    APPO_fund                varchar(2) NULL,
    APPO_encnum              varchar(5) NULL,
    APPO_status              varchar(1) NOT NULL DEFAULT '',
    POTY_id_num              int NOT NULL DEFAULT 0,
    VEND_id_num              int NOT NULL DEFAULT 0,
    APPO_date                datetime NULL,
    APPO_gendesc             varchar(255) NULL,
    APPO_attn                varchar(60) NULL,
    APPO_ven_attn            varchar(60) NULL,
    APPO_remarks             varchar(255) NULL,
    ORIG_code                varchar(2) NULL,
    SHTO_id_num              int NOT NULL DEFAULT 0,
    BTO_id_num               int NOT NULL DEFAULT 0,
    APRQ_autoinc_key         int NOT NULL DEFAULT 0,
    APPO_nonkickrecieved     int NOT NULL DEFAULT 0,
    PRAT_autoinc_key         int NOT NULL DEFAULT 0,
    APPO_pr_type             int NOT NULL DEFAULT 0,
    APPO_PR_ACTR_autoinc_key int NOT NULL DEFAULT 0,
    APPO_datetime            datetime NULL,
    APPO_last_user           varchar(20) NULL
)
GO
CREATE TABLE purc_detl (
    PODT_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    APPO_autoinc_key int NOT NULL,
    PODT_sequence    int NOT NULL DEFAULT 0,
    PODT_status      varchar(1) NOT NULL DEFAULT '',
    PODT_descr       varchar(255) NULL,
    PODT_acct_key    int NOT NULL DEFAULT 0,
    PODT_qty         decimal(11,2) NOT NULL DEFAULT 0,
    PODT_unitp       decimal(13,2) NOT NULL DEFAULT 0,
    PODT_totalp      decimal(13,2) NOT NULL DEFAULT 0,
    PRAT_autoinc_key int NOT NULL DEFAULT 0,
    EMPL_autoinc_key int NOT NULL DEFAULT 0,
    PAYE_autoinc_key int NOT NULL DEFAULT 0
)
GO
CREATE TABLE pyrl_grps (
    PRGP_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    PRGP_Fiscal_Year int NOT NULL
)
GO
CREATE TABLE pyrl_auth (
    PRAT_autoinc_key  int IDENTITY(1,1) PRIMARY KEY,
    EMPL_autoinc_key  int NOT NULL,
    PRGP_autoinc_key  int NOT NULL DEFAULT 0,
    ACTR_autoinc_key  int NOT NULL DEFAULT 0,
    PRAT_encnum       varchar(5) NULL,
    PRAT_cont_or_hour varchar(1) NOT NULL DEFAULT '',
    PRAT_num_months   int NOT NULL DEFAULT 0,
    PRAT_yearly_amt   decimal(13,2) NOT NULL DEFAULT 0,
    PRAT_datetime     datetime NULL,
    PRAT_last_user    varchar(20) NULL
)
GO
CREATE TABLE pyrl_auth_detl (
    PRAT_autoinc_key    int NOT NULL,
    EMPL_autoinc_key    int NOT NULL DEFAULT 0,
    APPO_autoinc_key    int NOT NULL DEFAULT 0,
    ACTR_autoinc_key    int NOT NULL DEFAULT 0,
    PRDT_num_of_periods int NOT NULL DEFAULT 0,
    PRDT_cur_period     int NOT NULL DEFAULT 0,
    PRDT_annual_amt     decimal(13,2) NOT NULL DEFAULT 0
)
GO
CREATE TABLE pyee_comps (
    PYCP_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    PYCP_type        varchar(1) NOT NULL DEFAULT '',
    PYCP_notax       int NOT NULL DEFAULT 0,
    PYCP_nofica      int NOT NULL DEFAULT 0
)
GO
CREATE TABLE pyrl_payees (
    PAYE_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    PYCP_autoinc_key int NOT NULL DEFAULT 0,
    VEND_id_num      int NOT NULL DEFAULT 0,
    PAYE_dr_or_cr    varchar(1) NOT NULL DEFAULT '',
    PAYE_genled_code int NOT NULL DEFAULT 0,
    PAYE_temp_YN     int NOT NULL DEFAULT 0
)
GO
CREATE TABLE empl_payees (
    EMPL_autoinc_key     int NOT NULL,
    PRAT_autoinc_key     int NOT NULL DEFAULT 0,
    PAYE_autoinc_key     int NOT NULL DEFAULT 0,
    EMPY_amount          decimal(13,2) NOT NULL DEFAULT 0,
    EMPY_monthly_amount  decimal(13,2) NOT NULL DEFAULT 0,
    EMPY_temp_adj_amount decimal(13,2) NOT NULL DEFAULT 0,
    EMPY_datetime        datetime NULL,
    EMPY_last_user       varchar(20) NULL
)
GO
CREATE TABLE pyrl_email (
    PEML_email       varchar(100) NULL,
    PEML_displayname varchar(100) NULL
)
GO
CREATE TABLE Trtmt_Eyear_Prat (
    TReyPR_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    TReyPR_Fisyr       int NOT NULL,
    EMPL_autoinc_key   int NOT NULL DEFAULT 0,
    PRAT_autoinc_key   int NOT NULL DEFAULT 0,
    TReyer_autoinc_key int NOT NULL DEFAULT 0,
    TReyPR_Type        varchar(2) NULL,
    TReyPR_Hours       decimal(9,2) NOT NULL DEFAULT 0
)
GO
CREATE TABLE Trtmt_Job_Info (
    TRJOB_autoinc_key   int IDENTITY(1,1) PRIMARY KEY,
    EMPL_autoinc_key    int NOT NULL,
    TRJOB_FisYR         int NOT NULL,
    TRJOB_POSCODE       varchar(10) NULL,
    TRPOS_Code          varchar(10) NULL,
    TRJOB_Ftime         decimal(5,2) NOT NULL DEFAULT 0,
    TRJOB_Descr         varchar(60) NULL,
    TRJOB_Hrs_pw        decimal(5,2) NOT NULL DEFAULT 0,
    TRJOB_Firstday      datetime NULL,
    TRJOB_Lastday       datetime NULL,
    TRJOB_Status        varchar(1) NULL,
    TRJOB_Class         varchar(10) NULL,
    TRJOB_DAYS_REQUIRED int NOT NULL DEFAULT 0,
    TRJOB_DAYS_WORKED   int NOT NULL DEFAULT 0
)
GO
CREATE TABLE Trtmt_Job_Detl (
    TRJD_autoinc_key  int IDENTITY(1,1) PRIMARY KEY,
    TRJD_Fisyr        int NOT NULL,
    EMPL_autoinc_key  int NOT NULL DEFAULT 0,
    PRAT_autoinc_key  int NOT NULL DEFAULT 0,
    TRJOB_autoinc_key int NOT NULL DEFAULT 0,
    TRJD_Hist_Sw      int NOT NULL DEFAULT 0
)
GO
CREATE TABLE bank_info (
    BANK_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    BANK_rteno       varchar(50) NULL,
    BANK_name        varchar(60) NULL
)
GO
CREATE TABLE bank_accts (
    BNAC_autoinc_key int IDENTITY(1,1) PRIMARY KEY,
    BNAC_acctno      varchar(50) NULL
)
GO
CREATE TABLE EmployeeBankHistory (
    EMPL_autoinc_key      int NOT NULL,
    EMPV_DD_transnum1From varchar(50) NULL,
    EMPV_DD_transnum1To   varchar(50) NULL,
    EMPV_DD_acctnum1From  varchar(50) NULL,
    EMPV_DD_acctnum1To    varchar(50) NULL,
    EMPV_DD_accttype1From varchar(1) NULL,
    EMPV_DD_accttype1To   varchar(1) NULL,
    EMPV_DD_acctname1From varchar(50) NULL,
    EMPV_DD_acctname1To   varchar(50) NULL,
    EMPV_DD_transnum2From varchar(50) NULL,
    EMPV_DD_transnum2To   varchar(50) NULL,
    EMPV_DD_acctnum2From  varchar(50) NULL,
    EMPV_DD_acctnum2To    varchar(50) NULL,
    EMPV_DD_accttype2From varchar(1) NULL,
    EMPV_DD_accttype2To   varchar(1) NULL,
    EMPV_DD_acctname2From varchar(50) NULL,
    EMPV_DD_acctname2To   varchar(50) NULL,
    EMPV_DD_amt2From      decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_DD_amt2To        decimal(13,2) NOT NULL DEFAULT 0,
    DateTimeStamp         datetime NULL,
    EMPV_last_user        varchar(20) NULL
)
GO
CREATE TABLE EmployeeW4History (
    EMPL_autoinc_key           int NOT NULL,
    EMPV_martl_statFrom        varchar(1) NULL,
    EMPV_martl_statTo          varchar(1) NULL,
    EMPV_num_depsFrom          int NOT NULL DEFAULT 0,
    EMPV_num_depsTo            int NOT NULL DEFAULT 0,
    EMPV_use_okla_w4From       int NOT NULL DEFAULT 0,
    EMPV_use_okla_w4To         int NOT NULL DEFAULT 0,
    EMPV_okla_martl_statusFrom varchar(1) NULL,
    EMPV_okla_martl_statusTo   varchar(1) NULL,
    EMPV_okla_num_depsFrom     int NOT NULL DEFAULT 0,
    EMPV_okla_num_depsTo       int NOT NULL DEFAULT 0,
    EMPV_use_fed_w4From        int NOT NULL DEFAULT 0,
    EMPV_use_fed_w4To          int NOT NULL DEFAULT 0,
    EMPV_fed_w4_amountFrom     decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_fed_w4_amountTo       decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_fed_w4_deductFrom     decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_fed_w4_deductTo       decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_fed_w4_dependentFrom  decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_fed_w4_dependentTo    decimal(13,2) NOT NULL DEFAULT 0,
    EMPV_fed_w4_step1From      int NOT NULL DEFAULT 0,
    EMPV_fed_w4_step1To        int NOT NULL DEFAULT 0,
    EMPV_last_user             varchar(20) NULL,
    DateTimeStamp              datetime NULL
)
GO
CREATE TABLE TRSOffsetChangeHistory (
    EMPL_autoinc_key    int NOT NULL,
    EMBY_Fis_Year       int NOT NULL DEFAULT 0,
    EMBY_rtmt_code_From varchar(5) NULL,
    EMBY_rtmt_code_To   varchar(5) NULL,
    EMBY_frac_day_From  decimal(7,4) NOT NULL DEFAULT 0,
    EMBY_frac_day_To    decimal(7,4) NOT NULL DEFAULT 0,
    EMBY_Last_User      varchar(20) NULL,
    DateTimeStamp       datetime NULL
)
GO
CREATE TABLE DetailEditHistory (
    EMPL_autoinc_key     int NOT NULL,
    PRAT_autoinc_key     int NOT NULL DEFAULT 0,
    PAYE_autoinc_key     int NOT NULL DEFAULT 0,
    EMPY_amount          decimal(13,2) NOT NULL DEFAULT 0,
    EMPY_temp_adj_amount decimal(13,2) NOT NULL DEFAULT 0,
    EMPY_monthly_amount  decimal(13,2) NOT NULL DEFAULT 0,
    EMPY_last_user       varchar(20) NULL,
    EMPY_datetime        datetime NULL,
    AddedOnAction        varchar(10) NULL
)
GO
CREATE TABLE PayrollAdditionalWithholdingsOrTempAdjustmentHistory (
    EMPL_autoinc_key int NOT NULL,
    PRAT_autoinc_key int NOT NULL DEFAULT 0,
    PAYE_autoinc_key int NOT NULL DEFAULT 0,
    Amount           decimal(13,2) NOT NULL DEFAULT 0,
    DateChanged      datetime NULL,
    Last_User        varchar(20) NULL,
    AddedOnAction    varchar(10) NULL
)
GO
CREATE TABLE PayrollAuthorizationSalaryHistory (
    EMPL_autoinc_key     int NOT NULL,
    PRAT_autoinc_key     int NOT NULL DEFAULT 0,
    ACTR_autoinc_keyFrom int NOT NULL DEFAULT 0,
    ACTR_autoinc_keyTo   int NOT NULL DEFAULT 0,
    PRAT_yearly_amtFrom  decimal(13,2) NOT NULL DEFAULT 0,
    PRAT_yearly_amtTo    decimal(13,2) NOT NULL DEFAULT 0,
    PRAT_last_user       varchar(20) NULL,
    PRAT_datetime        datetime NULL
)
GO
