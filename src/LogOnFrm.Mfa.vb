Imports System.Net
Imports System.Security.Cryptography
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports OtpNet

Partial Friend Class LogOnFrm

    ''' <summary>
    ''' Holds the last user name passed to LookupMFA so repeated calls for the same name return
    ''' early; because VB's string = treats Nothing as "", an empty user name matches the initial
    ''' value and no lookup or reset happens.
    ''' </summary>
    Dim MFA_LookedUpName As String = Nothing

#Region "Sign-in helpers"

    ''' <summary>
    ''' Tester login: signs in as the selected user with the password stored for that user.
    ''' </summary>
    Private Sub CYBELIOLogin(ByVal userName As String)
        ' Reads the stored password for the chosen user; a missing user leaves an empty table and
        ' the password box stays blank.
        Dim dt As DataTable = dataAccess.GetDataTable("SELECT Pass_Password FROM passwrds WHERE Pass_Name = @Pass_Name",
                                                      {"@Pass_Name", userName}, 120)
        txtC1Username.Text = userName
        ' LookupMFA must run before the password is filled in, because it clears txtC1Password;
        ' forcing MFA_Method to 0 afterwards makes the login handler treat the box as a password
        ' even when the user has a code method.
        LookupMFA()
        MFA_Method = 0
        GlobalVars.CYBELIOLoggedInAsUser = True
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then txtC1Password.Text = dt.Rows(0)("Pass_Password").ToString
        btnC1Login_Click(btnC1Login, EventArgs.Empty)
    End Sub

    Private Sub LoadLastTheme()
        ' The saved theme name is read from the Trends settings, and GlobalVars.ThemeName is
        ' passed as the fallback.
        LoadTheme(modSettings.GetSettingDB("Trends", "Settings", "ThemeName", GlobalVars.ThemeName))
    End Sub

    ''' <summary>
    ''' Checks a time-based one-time code (RFC 6238, 30-second steps) against a Base32 secret,
    ''' accepting codes up to windowSeconds before or after now.
    ''' </summary>
    Private Function VerifyTOTP(ByVal secret As String, ByVal code As String, ByVal windowSeconds As Integer) As Boolean
        ' Only exactly six-character numeric codes reach the check; an empty or blank secret
        ' rejects every code.
        If String.IsNullOrWhiteSpace(secret) OrElse code.Length <> 6 OrElse Not IsNumeric(code) Then Return False
        ' Converts the allowed drift into whole 30-second steps, rounding up: 30 gives 1 step and
        ' 45 gives Ceiling(1.5) = 2, so codes from two steps before to two steps after now are
        ' accepted.
        Dim steps As Integer = CInt(Math.Ceiling(windowSeconds / 30))
        Dim matched As Long
        Return New Totp(Base32Encoding.ToBytes(secret.Trim)).VerifyTotp(code, matched, New VerificationWindow(steps, steps))
    End Function

    ''' <summary>
    ''' Reads the server's product version and stores the SQL Server release name it belongs to.
    ''' </summary>
    Private Sub checkSQLVersion()
        ' SERVERPROPERTY('ProductVersion') returns a dotted string such as "15.0.2000.5", cast so
        ' it can be split on dots.
        Dim dt As DataTable = dataAccess.GetDataTable("SELECT CAST(SERVERPROPERTY('ProductVersion') AS varchar(30)) AS Ver", Nothing, 120)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub
        Dim parts() As String = dt.Rows(0)("Ver").ToString.Split("."c)
        ' The major number selects the release, and any major number not listed, including newer
        ' ones, falls to "2022".
        Select Case Val(parts(0))
            Case 8 : ActualSQLEngineVersion = "2000"
            Case 9 : ActualSQLEngineVersion = "2005"
            ' Major 10 covers two releases: "10.50.1600" gives a minor of 50 and "2008R2", while
            ' "10.0.1600" gives "2008".
            Case 10 : ActualSQLEngineVersion = If(parts.Length > 1 AndAlso Val(parts(1)) >= 50, "2008R2", "2008")
            Case 11 : ActualSQLEngineVersion = "2012"
            Case 12 : ActualSQLEngineVersion = "2014"
            Case 13 : ActualSQLEngineVersion = "2016"
            Case 14 : ActualSQLEngineVersion = "2017"
            Case 15 : ActualSQLEngineVersion = "2019"
            Case Else : ActualSQLEngineVersion = "2022"
        End Select
        logger.Here().Information("SQL Server " & ActualSQLEngineVersion)
    End Sub

    ''' <summary>
    ''' Archive databases keep the archived flag on account transactions.
    ''' </summary>
    Private Sub ArchiveTableChecks()
        ' IF NOT EXISTS keeps this safe to run at every sign-in, and the default of 0 fills the
        ' new column for rows already present.
        dataAccess.ExecuteCommand("IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = 'acct_trans' AND COLUMN_NAME = 'ACTR_Archived') ALTER TABLE [DBO].acct_trans ADD ACTR_Archived int NOT NULL default 0", Nothing, 600)
    End Sub

    ''' <summary>
    ''' The automatic treasury transmittal reads these columns of Sys_Info and Chk_Reg.
    ''' </summary>
    Private Sub Check_AutoFTPTreasury()
        ' Each of these three statements adds its column only when it is missing, so running them
        ' again changes nothing.
        dataAccess.ExecuteCommand("IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = 'sys_info' AND COLUMN_NAME = 'Sysi_Treasury_Sw') ALTER TABLE [DBO].sys_info ADD Sysi_Treasury_Sw smallint NOT NULL default 0", Nothing, 600)
        dataAccess.ExecuteCommand("IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = 'chk_reg' AND COLUMN_NAME = 'Ckrg_Treas_Ftp_Sw') ALTER TABLE [DBO].chk_reg ADD Ckrg_Treas_Ftp_Sw smallint NOT NULL default 0", Nothing, 600)
        dataAccess.ExecuteCommand("IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = 'chk_reg' AND COLUMN_NAME = 'Ckrg_Treas_Passkey') ALTER TABLE [DBO].chk_reg ADD Ckrg_Treas_Passkey smallint NOT NULL default 0", Nothing, 600)
    End Sub

#End Region

#Region "MFA"

    ''' <summary>
    ''' Looks up the MFA method of the user name entered and switches the form to it:
    ''' 0 password, 1 text message code, 3 authenticator app code.
    ''' </summary>
    Private Sub LookupMFA()
        Dim name As String = txtC1Username.Text.Trim
        ' Skips the query and the form reset while the name is unchanged, so timer ticks and key
        ' presses for the same user cost nothing.
        If name = MFA_LookedUpName Then Exit Sub
        MFA_LookedUpName = name
        ' Clears all MFA state first, so an unknown or empty name leaves method 0 (password) with
        ' no phone, secret, pending code or key.
        MFA_Method = 0 : MFA_Phone = "" : MFA_Secret = "" : MFA_Code = "" : MFA_Pass_Autoinc_key = 0
        Dim dt As DataTable = If(name = "", Nothing, dataAccess.GetDataTable("SELECT Pass_Autoinc_Key, MFA_Method, MFA_Phone, MFA_Secret FROM passwrds WHERE Pass_Name = @Pass_Name", {"@Pass_Name", name}, 120))
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim row As DataRow = dt.Rows(0)
            MFA_Pass_Autoinc_key = CInt(row("Pass_Autoinc_Key"))
            ' A NULL method in the row also means password sign-in.
            MFA_Method = If(IsDBNull(row("MFA_Method")), 0, CInt(row("MFA_Method")))
            MFA_Phone = row("MFA_Phone").ToString
            MFA_Secret = row("MFA_Secret").ToString
        End If
        lblAuth.Text = If(MFA_Method = 1, "Text Code:", If(MFA_Method = 3, "     App Code:", "Password:"))
        pbTOTPSecure.Visible = (MFA_Method = 3)
        btnSendSMSVerification.Visible = (MFA_Method = 1)
        lblSMSInfo.Visible = (MFA_Method = 1)
        ' Only the last four digits of the phone are shown, e.g. "5551234567" gives "Phone ending
        ' 4567"; shorter numbers show nothing.
        lblSMSInfo.Text = If(MFA_Phone.Length >= 4, "Phone ending " & Strings.Right(MFA_Phone, 4), "")
        ' Passwords may be up to 20 characters, while both code methods use six-digit codes,
        ' matching the length VerifyTOTP requires.
        txtC1Password.MaxLength = If(MFA_Method = 0, 20, 6)
        txtC1Password.Text = ""
    End Sub

    Private Sub loginTimer_Tick(sender As Object, e As EventArgs) Handles loginTimer.Tick
        ' Looks up the user only once focus has left the user name box, so partial names typed so
        ' far are not queried.
        If Not txtC1Username.Focused Then LookupMFA()
    End Sub

    Private Sub txtC1Username_KeyDown(sender As Object, e As KeyEventArgs) Handles txtC1Username.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then LookupMFA()
    End Sub

    Private Sub txtC1Password_KeyDown(sender As Object, e As KeyEventArgs) Handles txtC1Password.KeyDown
        ' The code or password belongs to the user named above, so that user's method is used.
        LookupMFA()
    End Sub

    ''' <summary>
    ''' Sends a new one-time code to the user's phone through the SMS gateway and holds the
    ''' button back for 60 seconds.
    ''' </summary>
    Private Sub btnSendSMSVerification_Click(sender As Object, e As EventArgs) Handles btnSendSMSVerification.Click
        ' Refreshes the lookup first, so the code goes to the phone of the name currently entered,
        ' and nothing is sent unless that user's method is 1.
        LookupMFA()
        If MFA_Method <> 1 Then Exit Sub
        Dim bytes(3) As Byte
        Using rng = RandomNumberGenerator.Create()
            rng.GetBytes(bytes)
        End Using
        ' Four random bytes form an unsigned 32-bit number, and taking it Mod 1,000,000 gives six
        ' digits with leading zeros, e.g. 42 gives "000042".
        MFA_Code = (BitConverter.ToUInt32(bytes, 0) Mod 1000000UI).ToString("000000")
        Try
            Using client As New WebClient
                client.UploadValues(GetSettingXml("Trends", "Settings", "SMSGateway", ""),
                                    New Specialized.NameValueCollection From {{"phone", MFA_Phone}, {"message", "Your Trends sign-in code is " & MFA_Code}})
            End Using
            ' The count rises only after the gateway accepted the request.
            MFA_Phone_Sent_Count += 1
        Catch ex As Exception
            ' Clearing the code on failure means no previously sent code stays pending.
            MFA_Code = ""
            logger.Here().Error(ex, "SMS gateway")
            MsgBox("The text message could not be sent.", MsgBoxStyle.Exclamation, "Trends Login")
            Exit Sub
        End Try
        ' The button stays disabled until smsButtonTimer counts the value below down to zero.
        btnSendSMSVerification.Enabled = False
        smsButtonTimerCounter = 60
        lbltimer.Text = smsButtonTimerCounter.ToString
        lbltimer.Visible = True
        smsButtonTimer.Start()
        txtC1Password.Focus()
    End Sub

    Private Sub smsButtonTimer_Tick(sender As Object, e As EventArgs) Handles smsButtonTimer.Tick
        ' Each tick lowers the counter by one and shows it, and at zero or below the timer stops
        ' and the send button is enabled again.
        smsButtonTimerCounter -= 1
        lbltimer.Text = smsButtonTimerCounter.ToString
        If smsButtonTimerCounter <= 0 Then
            smsButtonTimer.Stop()
            lbltimer.Visible = False
            btnSendSMSVerification.Enabled = True
        End If
    End Sub

#End Region

End Class
