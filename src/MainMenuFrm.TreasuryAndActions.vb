' Keeps the main menu bar pinned and laid out at the top of the primary screen, uploads the next
' pending check register to the treasury as a fixed-width warrant file over SFTP, and turns menu
' codes into access checks and module launches. DoAction resolves a code's access level, calls
' checkMenusMDBValues to fill the action names and funds requirement through ByRef arguments,
' writes session settings, then either shells out to an executable or hands off to ModuleControl.
' Transmit_TreasuryFile counts its calls in transmitCallCount. It moves each register's
' Ckrg_Treas_Ftp_Sw from 0 to 1 while building the file and to 2 after a successful upload.
' AddModButtonToBar puts a button in the open-modules panel before loading the module and removes
' it again if loading fails.
Imports System.IO
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Trends.Common
Imports CYBELIO.Winforms
Imports CYBELIO.Trends.Winforms
Imports CYBELIO.Utils.SFTP
Imports System.Text

Partial Friend Class MainMenuFrm
    Inherits Form

    ''' <summary>
    ''' Sizes the bar to a percentage of the primary working area, never below the absolute minimum,
    ''' and centres it at the working area's top. It then lays the child controls out left to right:
    ''' main button, optional notification button, left scroll button, the open-modules container
    ''' filling what is left, and the right scroll button.
    ''' </summary>
    Private Sub RefreshBar()
        ' Example: a 1920-pixel working area at 50 percent gives 960; with a minimum of 1000 the
        ' result is 1000, and the centring below then puts Left at (1920 - 1000) \ 2 = 460.
        Dim desiredWidth As Integer = Math.Max(MainMenuSettings.BarAbsoluteMinWidth, CInt(Screen.PrimaryScreen.WorkingArea.Width * (MainMenuSettings.BarPreferredWidthPercent / 100)))
        If Me.Width <> desiredWidth Then
            ' TopMost, size and centring are reapplied only when the width differs, so a bar
            ' already at the right width keeps its left position unless the edge check below
            ' catches it. On cloud sessions the bar is never made topmost.
            Me.TopMost = Not IsOnCloud AndAlso MainMenuSettings.AlwaysOnTop
            Me.Width = desiredWidth
            Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - desiredWidth) \ 2
            Me.Height = btnMain.Height
        End If

        Dim desiredTop = Screen.PrimaryScreen.WorkingArea.Top
        ' The bar is pinned to the working area's top on every call, independent of the width
        ' check.
        If Me.Top <> desiredTop Then Me.Top = desiredTop

        ' Recentres a bar that sits at or past the left screen edge even when its width was
        ' already correct.
        If Me.Left <= 0 Then
            Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - desiredWidth) \ 2
        End If

        btnNotificationButton.Left = btnMain.Left + btnMain.Width
        Me.btnScrollLeft.BringToFront()
        ' The left scroll button starts right after the notification button when that is visible,
        ' otherwise right after the main button; BringToFront keeps it above the container it
        ' adjoins.
        Me.btnScrollLeft.Left = If(btnNotificationButton.Visible, btnNotificationButton.Left + btnNotificationButton.Width, btnMain.Left + btnMain.Width)
        Me.OpenModulesFlpContainer.Left = Me.btnScrollLeft.Left + Me.btnScrollLeft.Width
        ' The container takes all the width between the left scroll button and room reserved for
        ' the right scroll button, which is then placed at its right edge; each Left depends on
        ' the one computed before it, so the order matters.
        Me.OpenModulesFlpContainer.Width = Me.Width - Me.OpenModulesFlpContainer.Left - Me.btnScrollRight.Width
        Me.btnScrollRight.Left = Me.OpenModulesFlpContainer.Left + Me.OpenModulesFlpContainer.Width
    End Sub

    ''' <summary>
    ''' Counts calls to Transmit_TreasuryFile. Work is done only once it reaches 3, and it is reset
    ''' to 0 whenever no register is pending, file creation fails, or an upload attempt ends. So
    ''' with registers waiting, the first two calls return False and the third builds and sends a
    ''' file.
    ''' </summary>
    Private transmitCallCount As Short

    ''' <summary>
    ''' Picks the oldest check register row still flagged 0 and claims every row of that register by
    ''' setting the flag to 1. It writes one fixed-width line per check, printed or voided, to
    ''' warrfle_&lt;system&gt;_&lt;register&gt;.txt in the docs folder, uploads it, and sets the
    ''' flag to 2. Returns False when skipped, when nothing is pending, or when the file cannot be
    ''' built.
    ''' </summary>
    Private Function Transmit_TreasuryFile() As Boolean
        Dim SQLStmt As String
        Dim trDT As DataTable

        Dim chkEncID As String
        Dim chkAcctNum As String
        Dim chkPayee As String
        Dim chkVoid As String
        Dim chkVoidFlag As String
        Dim chkDate As String
        Dim chkNum As String
        Dim chkAmt As Decimal

        Dim FileLine As String
        Dim FileSpace35 As String
        Dim FilePayee As String
        Dim FileEncNum As String
        Dim FileVoid As String
        Dim FileVoidFlag As String
        Dim FileLine1 As String
        Dim FileLine2 As String
        Dim FileLine3 As String
        Dim FileLine4 As String
        Dim FileLine5 As String

        Dim FileName As String = ""
        Dim FilePath As String = ""
        Dim DirDepFlag As String

        Dim ChkReg As Short

        Dim FileType As modSettings.ExportFileType = modSettings.ExportFileType.Text
        Dim ValidationOptions As modSettings.ValidationOptions = modSettings.ValidationOptions.CreateIfMissing
        Dim InvalidPath As modSettings.InvalidPathOptions = modSettings.InvalidPathOptions.None

        Dim PrevNum As String
        Dim PrevFund As String
        Dim fSize As Integer
        Dim FTPFileSpace As String

        ' User ID 32 never transmits and never advances the counter, so the function returns False
        ' for that user every time.
        If CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserID <> 32 Then
            transmitCallCount += 1
            If transmitCallCount >= 3 Then
                Try
                    'Check to see if records are present before processing
                    SQLStmt = "SELECT TOP 1 * FROM Chk_Reg WHERE Ckrg_Treas_Ftp_Sw = 0 ORDER BY Ckrg_autoinc_key"
                    trDT = DataAccess.GetDataTable(SQLStmt, Nothing, 600)

                    Dim ckrgAutoincKey As Integer
                    Dim ckrgDateTime As Date
                    Dim ckrgTreasPasskey As Short
                    Dim ckrgTreasFtpSw As Short
                    ' The TOP 1 row ordered by Ckrg_autoinc_key is the oldest pending register
                    ' row; its CKRG_Common value becomes the register number used in every later
                    ' query and in the file name.
                    Using trDR As DataTableReader = DataAccess.GetDataTable(SQLStmt, Nothing, 600).CreateDataReader
                        If trDR.Read Then
                            ckrgAutoincKey = trDR("ckrg_autoinc_key").ToString
                            ChkReg = CType(trDR("CKRG_Common").ToString, Short)
                            ckrgDateTime = trDR("Ckrg_datetime").ToString
                            ckrgTreasPasskey = trDR("Ckrg_Treas_Passkey").ToString
                            ckrgTreasFtpSw = trDR("Ckrg_Treas_Ftp_Sw").ToString
                        Else
                            ' With nothing pending the counter restarts, so the next check waits
                            ' for another three calls.
                            transmitCallCount = 0
                            Exit Function
                        End If
                    End Using

                    ' Flags every row sharing this register number before the file is built, so
                    ' the pending query above stops returning it; if a later step fails the flag
                    ' stays at 1 and that query does not pick this register up again.
                    SQLStmt = "UPDATE Chk_Reg SET Ckrg_Treas_Ftp_Sw = 1, Ckrg_Treas_Datetime = @treasDate WHERE Ckrg_Common = @chkReg"
                    DataAccess.ExecuteCommand(SQLStmt, {"@treasDate", CStr(Now), "@chkReg", CStr(ChkReg)}, 600)

                    ' The first half selects checks printed on this register, forcing the void
                    ' switch to 0; the second selects checks voided on it, with void switch -1.
                    ' Only detail lines with a positive account classification join in, one row
                    ' per detail line. Ordering by fiscal year, fund, number and account id keeps
                    ' all rows of one check adjacent, which the duplicate skip in the write loop
                    ' relies on.
                    SQLStmt = "SELECT Chks_fisyr, CHKS_fund, CHKS_fund_descr, CHKS_Payee_Name, " _
                        & "CKDT_Encnum, CHKS_Number, CHKS_Date, CHKS_Amount, CKDT_amount, " _
                        & "Actr_Id_Num, Chks_Dirdep_Sw, 0 AS 'CHKS_Void_SW'  " _
                        & "FROM Chk_Reg as CR " _
                        & "INNER JOIN Checks AS C ON C.CHKS_printed_on_rpt = CR.ckrg_common and c.chks_fund = cr.ckrg_fund " _
                        & "INNER JOIN Chks_DETL AS CD ON CD.CHKS_autoinc_key = C.CHKS_autoinc_key " _
                        & "INNER JOIN ACCT_TRANS AS ACT ON ACT.actr_autoinc_key = CD.CKDT_acct_classification " _
                        & "WHERE CD.CKDT_acct_classification > 0 AND CR.CKRG_Common = @chkReg " _
                        & "union " _
                        & "SELECT Chks_fisyr, CHKS_fund, CHKS_fund_descr, CHKS_Payee_Name, " _
                        & "CKDT_Encnum, CHKS_Number, CHKS_Date, CHKS_Amount, CKDT_amount, " _
                        & "Actr_Id_Num, Chks_Dirdep_Sw, chks_void_sw  "
                    SQLStmt &= "FROM Chk_Reg as CR " _
                        & "INNER JOIN Checks AS C ON C.CHKS_printed_on_rpt = CR.ckrg_common and c.chks_fund = cr.ckrg_fund " _
                        & "INNER JOIN Chks_DETL AS CD ON CD.CHKS_autoinc_key = C.CHKS_autoinc_key " _
                        & "INNER JOIN ACCT_TRANS AS ACT ON ACT.actr_autoinc_key = CD.CKDT_acct_classification " _
                        & "WHERE CD.CKDT_acct_classification > 0  and C.CHKS_printed_on_void_rpt = @chkReg AND CHKS_Void_SW = -1 " _
                        & "ORDER BY C.Chks_Fisyr, C.Chks_Fund, C.Chks_Number, ACT.Actr_id_num "

                    trDT = DataAccess.GetDataTable(SQLStmt, {"@chkReg", ChkReg}, 120)
                    ' Example: SysIdNum 7 and register 123 give warrfle_007_00123.txt.
                    FileName = "warrfle_" & Format(CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.SysIdNum, "000") & "_" & Format(ChkReg, "00000") & ".txt"
                    FilePath = modSettings.GetDocsFolder(FileType, ValidationOptions, InvalidPath, "").DocPath & FileName

                    If File.Exists(FilePath) Then
                        Kill(FilePath)
                    End If

                    PrevNum = ""
                    PrevFund = ""

                    ' File number 1 is fixed here and closed both after the loop and in the Catch
                    ' below.
                    FileOpen(1, FilePath, OpenMode.Output)

                    Using drACT As DataTableReader = trDT.CreateDataReader()
                        While drACT.Read
                            chkAcctNum = drACT("ACTR_id_num").ToString
                            chkEncID = Trim$(drACT("Ckdt_Encnum").ToString)

                            chkPayee = Trim$(drACT("chks_payee_name").ToString)
                            chkNum = Trim$(drACT("chks_number").ToString)
                            ' The line carries the check's total amount, not the detail line's
                            ' CKDT_amount.
                            chkAmt = CType(drACT("chks_amount").ToString, Decimal)
                            ' chkDate is a String, so the date round-trips through its text form
                            ' and is parsed again with CDate when formatted.
                            chkDate = CType(drACT("chks_date").ToString, Date)

                            ' A row whose fund and check number match the previous row belongs to
                            ' a check already written. So only the first detail row of each check
                            ' produces a line, carrying the first Actr_id_num in the query's
                            ' ordering. Fiscal year is not part of this comparison.
                            If drACT("chks_Fund").ToString = PrevFund And chkNum = PrevNum Then
                            Else

                                ' A void switch of -1 marks a voided check: the amount sign
                                ' becomes - and the void flag V; anything else gives + and a
                                ' blank.
                                If drACT("chks_void_sw").ToString = -1 Then
                                    chkVoid = "-"
                                Else
                                    chkVoid = "+"
                                End If

                                If drACT("chks_void_sw").ToString = -1 Then
                                    chkVoidFlag = "V"
                                Else
                                    chkVoidFlag = " "
                                End If

                                ' Direct-deposit checks end with D; others end with nothing, so
                                ' their lines are one character shorter.
                                If drACT("Chks_Dirdep_Sw").ToString = -1 Then
                                    DirDepFlag = "D"
                                Else
                                    DirDepFlag = ""
                                End If

                                ' Alt Bank Record Specifier
                                FileSpace35 = "3"
                                ' Alt Bank Customer - Company Name
                                FilePayee = Strings.Left(chkPayee & Space(25), 25)
                                ' Alt Bank Warrant Date
                                FileLine3 = Strings.Right(Space(5) & Format(CDate(chkDate), "MMdd") & Strings.Right(Format(CDate(chkDate), "yyyy"), 1), 5)
                                ' Encumbrance Number
                                FileEncNum = Strings.Right("00000" & chkEncID, 5)
                                ' Alt Bank Warrant Number
                                FileLine4 = Strings.Right("00000000" & chkNum, 8)
                                ' Alt Bank Warrant Amount
                                FileLine5 = Strings.Right("000000000" & Format(chkAmt * 100, "000000000"), 9)
                                ' Worked values: a check dated 7 March 2024 gives 0307 plus the
                                ' year's last digit, 03074; 1234.56 becomes 123456 cents, written
                                ' 000123456; check number 1234 becomes 00001234; encumbrance 42
                                ' becomes 00042. Each padded Right or Left also truncates, so
                                ' longer values keep only their rightmost or leftmost characters.
                                FileVoid = chkVoid
                                ' Account Number
                                FileLine1 = Strings.Left(chkAcctNum & Space(26), 26)
                                ' End of Line Information 3 Character Fund Number
                                FileLine2 = Strings.Right("000" & CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.SysIdNum, 3)
                                FileVoidFlag = chkVoidFlag
                                FileLine = DirDepFlag

                                ' Record layout: 1 record type, 25 payee, 5 date, 5 encumbrance, 8
                                ' check number, 9 amount, 1 sign, 26 account, 3 system id, 1 void
                                ' flag, then the optional D. That gives 84 characters, or 85 for
                                ' direct deposit.
                                FTPFileSpace = FileSpace35 + FilePayee + FileLine3 + FileEncNum + FileLine4 + FileLine5 + FileVoid + FileLine1 + FileLine2 + FileVoidFlag + FileLine
                                PrintLine(1, FTPFileSpace)

                            End If

                            ' Updated on every row, skipped ones included, so the comparison
                            ' always looks at the row just before.
                            PrevFund = drACT("chks_Fund").ToString
                            PrevNum = chkNum
                        End While
                    End Using

                    FileClose(1)

                    ' Lets the form process pending messages between building the file and the
                    ' upload.
                    Application.DoEvents()

                Catch ex As Exception
                    ' A creation failure resets the counter, closes file 1 and returns False
                    ' without uploading; the register keeps flag 1.
                    transmitCallCount = 0
                    logger.Here().Error(ex, "Error in method(Creation Side)")
                    FileClose(1)
                    Exit Function
                End Try

                Try
                    fSize = GetFileSize(FilePath)

                    logger.Here().Information($"Transmit register #{ChkReg} With File Size= {fSize}.")

                    Dim ftp As SFTPClass
                    ' Connects with the batch-warrant login to the FTPDirectory.Test location,
                    ' identified by the system number and ADPCGUID, and uploads the file under a
                    ' lower-case name.
                    ftp = New SFTPClass(
                                SFTPClass.LoginAs.BatchWarrants,
                                SFTPClass.FTPDirectory.Test,
                                CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.SysIdNum,
                                CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.ADPCGUID,
                                False)
                    ftp.uploadFileSingle(FilePath, LCase(FileName))

                    logger.Here().Information($"Transmittal for register #{ChkReg} successful.")

                    ' Flag 2 is set only when the upload returned without throwing; this timestamp
                    ' comes from the database server's GETDATE, while the flag-1 timestamp used
                    ' the client clock.
                    SQLStmt = "UPDATE Chk_Reg SET Ckrg_Treas_Ftp_Sw = 2, " _
                        & "Ckrg_Treas_Datetime = Getdate() WHERE Ckrg_Common = @chkReg"
                    DataAccess.ExecuteCommand(SQLStmt, {"@chkReg", CStr(ChkReg)}, 600)

                Catch ex As Exception
                    ' An upload failure is logged and leaves the register at flag 1.
                    transmitCallCount = 0
                    logger.Here().Error(ex, "Error in method(FTP Side)")
                Finally
                    transmitCallCount = 0
                    ' Any call that reaches this point returns True, whether or not the file was
                    ' uploaded.
                    Transmit_TreasuryFile = True
                End Try
            End If
        End If

    End Function

    ''' <summary>
    ''' True when at least one aprv_names row has approver level A and links through passwrds to an
    ''' empl_recs row; the inner joins drop approver entries missing either link.
    ''' </summary>
    Private Function ApproverExists() As Boolean
        Dim SQLStmt = New StringBuilder()
        SQLStmt.Append("SELECT 1 FROM aprv_names ")
        SQLStmt.Append("INNER JOIN passwrds ON passwrds.pass_autoinc_key = aprv_names.pass_autoinc_key ")
        SQLStmt.Append("INNER JOIN empl_recs ON empl_recs.empl_autoinc_key = passwrds.empl_autoinc_key ")
        SQLStmt.Append("WHERE aprv_level = 'A'")
        Using dtApprovers As DataTable = DataAccess.GetDataTable(SQLStmt.ToString, Nothing, 600)
            Return dtApprovers.Rows.Count > 0
        End Using
    End Function

    ''' <summary>
    ''' The key's first letter picks the menu table (T top, M mid, B bottom, S sub) and Val of the
    ''' rest gives the row key, so M22 reads dba_Menu_Mid row 22. From that row it fills LogID,
    ''' LoadName from action name one, Action1 from two and Action2 from three, and returns
    ''' FundsReq. Null columns leave the caller's values untouched. With no row found it returns 1,
    ''' which DoAction treats as requiring funds.
    ''' </summary>
    Private Function checkMenusMDBValues(key As String, ByRef LogID As Integer, ByRef Action1 As String, ByRef Action2 As String, ByRef LoadName As String) As Short

        Dim qry As String = ""
        Dim menuLevel As String = Strings.Left(key, 1)

        Select Case menuLevel
            Case "T"
                ' Val reads only the leading number (T5x gives 5, T alone gives 0), so the
                ' concatenated key is always numeric text.
                qry = "SELECT * FROM dba_Menu_Top WHERE TMNU_autoinc_key = " & Val(Mid(key, 2))
            Case "M"
                qry = "SELECT * FROM dba_Menu_Mid WHERE MMNU_autoinc_key = " & Val(Mid(key, 2))
            Case "B"
                qry = "SELECT * FROM dba_Menu_Btm WHERE BMNU_autoinc_key = " & Val(Mid(key, 2))
            Case "S"
                qry = "SELECT * FROM dba_Menu_Sub WHERE SMNU_autoinc_key = " & Val(Mid(key, 2))
        End Select

        Using dtData = DataAccess.GetMenuDataTable(qry, Nothing, 30)
            If dtData IsNot Nothing AndAlso dtData.Rows.Count > 0 Then

                Select Case menuLevel
                    Case "T"
                        If Not IsDBNull(dtData.Rows(0)("TMNU_user_log_id")) Then
                            ' A non-numeric log id makes TryParse set LogID to 0.
                            Integer.TryParse(dtData.Rows(0)("TMNU_user_log_id").ToString(), LogID)
                        End If
                        If Not IsDBNull(dtData.Rows(0)("TMNU_Action_Name_One")) Then
                            LoadName = dtData.Rows(0)("TMNU_Action_Name_One").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("TMNU_Action_Name_Two")) Then
                            Action1 = dtData.Rows(0)("TMNU_Action_Name_Two").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("TMNU_Action_Name_Three")) Then
                            Action2 = dtData.Rows(0)("TMNU_Action_Name_Three").ToString
                        End If
                        ' A null or non-numeric FundsReq makes this conversion throw; DoAction's
                        ' Catch logs it and the action stops.
                        Return CType(dtData.Rows(0)("TMNU_FundsReq").ToString, Short)

                    Case "M"

                        If Not IsDBNull(dtData.Rows(0)("MMNU_user_log_id")) Then
                            Integer.TryParse(dtData.Rows(0)("MMNU_user_log_id").ToString(), LogID)
                        End If
                        If Not IsDBNull(dtData.Rows(0)("MMNU_Action_Name_One")) Then
                            LoadName = dtData.Rows(0)("MMNU_Action_Name_One").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("MMNU_Action_Name_Two")) Then
                            Action1 = dtData.Rows(0)("MMNU_Action_Name_Two").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("MMNU_Action_Name_Three")) Then
                            Action2 = dtData.Rows(0)("MMNU_Action_Name_Three").ToString
                        End If
                        Return CType(dtData.Rows(0)("MMNU_FundsReq").ToString, Short)

                    Case "B"

                        If Not IsDBNull(dtData.Rows(0)("BMNU_user_log_id")) Then
                            Integer.TryParse(dtData.Rows(0)("BMNU_user_log_id").ToString(), LogID)
                        End If
                        If Not IsDBNull(dtData.Rows(0)("BMNU_Action_Name_One")) Then
                            LoadName = dtData.Rows(0)("BMNU_Action_Name_One").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("BMNU_Action_Name_Two")) Then
                            Action1 = dtData.Rows(0)("BMNU_Action_Name_Two").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("BMNU_Action_Name_Three")) Then
                            Action2 = dtData.Rows(0)("BMNU_Action_Name_Three").ToString
                        End If
                        Return CType(dtData.Rows(0)("BMNU_FundsReq").ToString, Short)

                    Case "S"

                        If Not IsDBNull(dtData.Rows(0)("SMNU_user_log_id")) Then
                            Integer.TryParse(dtData.Rows(0)("SMNU_user_log_id").ToString(), LogID)
                        End If
                        If Not IsDBNull(dtData.Rows(0)("SMNU_Action_Name_One")) Then
                            LoadName = dtData.Rows(0)("SMNU_Action_Name_One").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("SMNU_Action_Name_Two")) Then
                            Action1 = dtData.Rows(0)("SMNU_Action_Name_Two").ToString
                        End If
                        If Not IsDBNull(dtData.Rows(0)("SMNU_Action_Name_Three")) Then
                            Action2 = dtData.Rows(0)("SMNU_Action_Name_Three").ToString
                        End If
                        Return CType(dtData.Rows(0)("SMNU_FundsReq").ToString, Short)

                End Select

            End If
        End Using

        Return 1
    End Function

    ''' <summary>
    ''' Resolves the user's access level for the menu code and applies the access and funds checks.
    ''' It then saves the session settings and either starts an executable named by the menu row or
    ''' records a User_Status row and opens the module through ModuleControl.
    ''' </summary>
    Private Sub DoAction(trendsMenuItem As TrendsMenuItem, code As String, ToolTipText As String)
        Dim LogID As Integer
        Dim SQLSTMT As String
        Dim Action1 As String = ""
        Dim Action2 As String = ""
        Dim UA As Short = 0
        Dim menuLevel As String = Strings.Left(code, 1)

        Try
            Dim Req As Short

            Select Case menuLevel
                Case "T"
                    UA = TopItemAccess(Val(Mid(code, 2)))
                Case "M"
                    ' Mid-menu 3 for approvers and mid-menu 22 for reviewers get level 5
                    ' regardless of MidItemAccess.
                    If Val(Mid(code, 2)) = 3 And CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserApprover > 0 Then
                        UA = 5
                    ElseIf Val(Mid(code, 2)) = 22 And CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserReviewer > 0 Then
                        UA = 5
                    Else
                        UA = MidItemAccess(Val(Mid(code, 2)))
                    End If
                Case "B"
                    UA = BtmItemAccess(Val(Mid(code, 2)))
                Case "S"
                    UA = SubItemAccess(Val(Mid(code, 2)))
            End Select

            ' GodMode overrides every lookup, including the special cases above, with level 10.
            If CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.GodMode Then
                UA = 10
            End If

            ' Level 0 blocks every code except B67 and B68; B67 is still allowed when the user has
            ' payroll processing access, and B68 passes with level 0 unconditionally.
            If UA = 0 And code <> "B67" And code <> "B68" Then
                MsgBox("You don't have access to the selected module, please ask an admin for assistance.", MsgBoxStyle.Information, "Trends Main Menu")
                Exit Sub
            ElseIf UA = 0 And code = "B67" And Not CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.PayrollProcessingAccess Then
                MsgBox("You don't have access to the selected module, please ask an admin for assistance.", MsgBoxStyle.Information, "Trends Main Menu")
                Exit Sub
            End If

            LoadName = Nothing ' Not the last action's name: the caption stands in when the row has none.
            Req = checkMenusMDBValues(code, LogID, Action1, Action2, LoadName)

            If LoadName Is Nothing Then
                LoadName = trendsMenuItem.Text
            End If

            ' Req is nonzero both when the menu row demands funds and when no row was found, so
            ' either case blocks users with no funds.
            If Req <> 0 And CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.TotFunds = 0 Then
                MsgBox("The Selected Menu Option Requires That The Current User Have Funds Assigned To Them!" & Chr(13) & Chr(13) &
                        "You Currently Have No Funds Assigned!", MsgBoxStyle.Exclamation, "Trends")
                Exit Sub
            End If

            ' Settings are written before either launch branch, with the password cleared and the
            ' access level stored under both g_int_UserAccess and AccessLvl.
            SaveSettingDB("Trends", "Settings", "UserName", Trim(CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserName))
            SaveSettingDB("Trends", "Settings", "UserPassword", "")
            SaveSettingDB("Trends", "Settings", "g_int_UserID", CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserID)
            SaveSettingDB("Trends", "Settings", "g_int_UserAccess", UA)
            SaveSettingDB("Trends", "Settings", "g_int_UserAcctGrpID", CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.GrpAcctKey)
            SaveSettingDB("Trends", "Settings", "Key", LoadName)
            SaveSettingDB("Trends", "Settings", "AccessLvl", UA)
            SaveSettingDB("Trends", "Settings", "g_int_UserGrpID", CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserGrpID)

            ' The extension test is case-insensitive. The executable path is WrkDir joined
            ' directly to LoadName, so WrkDir needs its trailing separator; style 1 opens the
            ' window normally with focus.
            If LCase(Strings.Right(LoadName, 4)) = ".exe" Then
                Shell(CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.WrkDir & LoadName, 1)
                Exit Sub
            Else

                ' The executable branch returns before this splash is shown; AddModButtonToBar
                ' closes it after a successful module load.
                SplashFrm.ShowSplash(False)

                SQLSTMT = "INSERT INTO User_Status (Pass_Autoinc_Key, User_Computer_Name, "

                ' Only the column for the menu level receives the numeric screen id; the other
                ' three menu keys are written as 0.
                SQLSTMT &= "TMNU_Autoinc_Key, MMNU_Autoinc_Key, BMNU_Autoinc_Key, SMNU_Autoinc_Key) "
                Select Case menuLevel
                    Case "T"
                        SQLSTMT &= "VALUES (@userID, @pcName , @screen , 0, 0, 0)"
                    Case "M"
                        SQLSTMT &= "VALUES (@userID, @pcName , 0 , @screen, 0, 0)"
                    Case "B"
                        SQLSTMT &= "VALUES (@userID, @pcName , 0 , 0, @screen, 0)"
                    Case "S"
                        SQLSTMT &= "VALUES (@userID, @pcName , 0 , 0, 0, @screen)"
                End Select

                If SQLSTMT <> "" Then
                    DataAccess.ExecuteCommand(SQLSTMT, {"@userID", CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.UserID, "@pcName", CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.ComputerNM, "@screen", Val(Mid(code, 2))}, 600)
                End If

                ModuleControl(trendsMenuItem, LoadName, True, 0, trendsMenuItem.ActionNameTwo)
            End If

        Catch ex As Exception
            ' Any failure, such as a bad FundsReq conversion or a failed insert, is logged and the
            ' action is abandoned.
            logger.Here().Error(ex, "Error Performing Action.")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the bar button for the item and adds it to the open-modules panel before loading, so
    ''' it shows during the load. Returns True only when LoadModule succeeds. A failed load removes
    ''' the button again and returns False, as does a failed initialisation, which never touches the
    ''' panel.
    ''' </summary>
    Private Function AddModButtonToBar(trendsMenuItem As TrendsMenuItem) As Boolean

        ' Initialize the button for the given trendsMenuItem
        Dim moduleButton As Button = InitializeModuleButton(trendsMenuItem)

        ' Check if button initialization was successful
        If moduleButton Is Nothing Then Return False

        ' Add button to FlowLayoutPanel and handle the load operation
        Try
            OpenModulesFlowLayoutPanel.Controls.Add(moduleButton)
            Console.WriteLine($"Button named '{moduleButton.Name}' added to bar.")

            ' Update the FlowLayoutPanel after adding the button to ensure correct display
            AdjustFlowLayoutPanel()
            OpenModulesFlowLayoutPanel.Refresh()

            ' Attempt to load the module; if successful, finalize the button state
            If LoadModule(trendsMenuItem, moduleButton) Then
                ' Module loaded successfully
                moduleButton.Enabled = True
                ' Closes the splash DoAction shows before opening a module, only on this success
                ' path.
                SplashFrm.CloseSplash()
                Return True
            Else
                ' If loading fails, remove the button from the panel
                OpenModulesFlowLayoutPanel.Controls.Remove(moduleButton)
                Return False
            End If

        Catch ex As Exception
            ' Log any errors that occur during button creation or module loading
            Console.WriteLine("Error adding module button: " & ex.Message)
            ' Exceptions here go to the console rather than to the logger used elsewhere in this
            ' form.
            Return False
        End Try

    End Function


End Class
